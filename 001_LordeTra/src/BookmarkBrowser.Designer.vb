<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BookmarkBrowser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.mnu_Web_Bookmarks = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_Bookmark_NewTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Bookmarks_Activate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Bookmarks_Downgrade = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Bookmarks_Create = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Bookmarks_Modify = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Bookmark_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Bookmark_Refresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.sp_Bookmark_WebBook = New System.Windows.Forms.SplitContainer()
        Me.Pan_Bookm_1 = New RoundedPanel()
        Me.lvwTopic = New HitTestFilteredListView()
        Me.mnu_Topic = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_CreateTopic = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifyTopic = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_deleteTopic = New System.Windows.Forms.ToolStripMenuItem()
        Me.pan_bookm_2 = New RoundedPanel()
        Me.lvw_bookmarks = New HitTestFilteredListView()
        Me.mnu_Web_Bookmarks.SuspendLayout()
        Me.sp_Bookmark_WebBook.Panel1.SuspendLayout()
        Me.sp_Bookmark_WebBook.Panel2.SuspendLayout()
        Me.sp_Bookmark_WebBook.SuspendLayout()
        Me.Pan_Bookm_1.SuspendLayout()
        Me.mnu_Topic.SuspendLayout()
        Me.pan_bookm_2.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu_Web_Bookmarks
        '
        Me.mnu_Web_Bookmarks.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Bookmark_NewTab, Me.mnu_Bookmarks_Activate, Me.mnu_Bookmarks_Downgrade, Me.ToolStripSeparator3, Me.mnu_Bookmarks_Create, Me.mnu_Bookmarks_Modify, Me.mnu_Bookmark_Delete, Me.ToolStripSeparator2, Me.mnu_Bookmark_Refresh})
        Me.mnu_Web_Bookmarks.Name = "mnu_Web_Bookmarks"
        Me.mnu_Web_Bookmarks.Size = New System.Drawing.Size(227, 170)
        '
        'mnu_Bookmark_NewTab
        '
        Me.mnu_Bookmark_NewTab.Name = "mnu_Bookmark_NewTab"
        Me.mnu_Bookmark_NewTab.ShortcutKeyDisplayString = "CRTL+ENTER"
        Me.mnu_Bookmark_NewTab.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Bookmark_NewTab.Text = "Open in &New Tab"
        '
        'mnu_Bookmarks_Activate
        '
        Me.mnu_Bookmarks_Activate.Name = "mnu_Bookmarks_Activate"
        Me.mnu_Bookmarks_Activate.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Bookmarks_Activate.Text = "Resume"
        '
        'mnu_Bookmarks_Downgrade
        '
        Me.mnu_Bookmarks_Downgrade.Name = "mnu_Bookmarks_Downgrade"
        Me.mnu_Bookmarks_Downgrade.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Bookmarks_Downgrade.Text = "Temporarily Remove from Bookmarks"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(223, 6)
        '
        'mnu_Bookmarks_Create
        '
        Me.mnu_Bookmarks_Create.Name = "mnu_Bookmarks_Create"
        Me.mnu_Bookmarks_Create.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnu_Bookmarks_Create.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Bookmarks_Create.Text = "&Create Bookmark"
        '
        'mnu_Bookmarks_Modify
        '
        Me.mnu_Bookmarks_Modify.Name = "mnu_Bookmarks_Modify"
        Me.mnu_Bookmarks_Modify.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.mnu_Bookmarks_Modify.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Bookmarks_Modify.Text = "&Modify Bookmark"
        '
        'mnu_Bookmark_Delete
        '
        Me.mnu_Bookmark_Delete.Name = "mnu_Bookmark_Delete"
        Me.mnu_Bookmark_Delete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.mnu_Bookmark_Delete.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Bookmark_Delete.Text = "&Delete Bookmark"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(223, 6)
        '
        'mnu_Bookmark_Refresh
        '
        Me.mnu_Bookmark_Refresh.Name = "mnu_Bookmark_Refresh"
        Me.mnu_Bookmark_Refresh.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.mnu_Bookmark_Refresh.Size = New System.Drawing.Size(226, 22)
        Me.mnu_Bookmark_Refresh.Text = "Refresh Bookmark"
        '
        'sp_Bookmark_WebBook
        '
        Me.sp_Bookmark_WebBook.BackColor = System.Drawing.Color.Transparent
        Me.sp_Bookmark_WebBook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Bookmark_WebBook.Location = New System.Drawing.Point(0, 0)
        Me.sp_Bookmark_WebBook.Name = "sp_Bookmark_WebBook"
        Me.sp_Bookmark_WebBook.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sp_Bookmark_WebBook.Panel1
        '
        Me.sp_Bookmark_WebBook.Panel1.BackColor = System.Drawing.Color.Silver
        Me.sp_Bookmark_WebBook.Panel1.Controls.Add(Me.Pan_Bookm_1)
        '
        'sp_Bookmark_WebBook.Panel2
        '
        Me.sp_Bookmark_WebBook.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.sp_Bookmark_WebBook.Panel2.Controls.Add(Me.pan_bookm_2)
        Me.sp_Bookmark_WebBook.Size = New System.Drawing.Size(261, 567)
        Me.sp_Bookmark_WebBook.SplitterDistance = 135
        Me.sp_Bookmark_WebBook.TabIndex = 78
        '
        'Pan_Bookm_1
        '
        Me.Pan_Bookm_1.BackColor = System.Drawing.Color.Silver
        Me.Pan_Bookm_1.Controls.Add(Me.lvwTopic)
        Me.Pan_Bookm_1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_Bookm_1.Location = New System.Drawing.Point(0, 0)
        Me.Pan_Bookm_1.Name = "Pan_Bookm_1"
        Me.Pan_Bookm_1.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.Pan_Bookm_1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.Pan_Bookm_1.GradientEnd = System.Drawing.Color.Silver
        Me.Pan_Bookm_1.GradientStart = System.Drawing.Color.White
        Me.Pan_Bookm_1.BackgroundImage = Nothing
        Me.Pan_Bookm_1.ImageOffset = New System.Drawing.Point(4, 4)
        Me.Pan_Bookm_1.CornerRadius = 8
        Me.Pan_Bookm_1.GlowColor = System.Drawing.Color.Black
        Me.Pan_Bookm_1.Size = New System.Drawing.Size(261, 135)
        Me.Pan_Bookm_1.TabIndex = 79
        '
        'lvwTopic
        '
        Me.lvwTopic.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.lvwTopic.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwTopic.ContextMenuStrip = Me.mnu_Topic
        Me.lvwTopic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwTopic.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lvwTopic.FullRowSelect = True
        Me.lvwTopic.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwTopic.Location = New System.Drawing.Point(0, 0)
        Me.lvwTopic.MultiSelect = False
        Me.lvwTopic.Name = "lvwTopic"
        Me.lvwTopic.Size = New System.Drawing.Size(255, 129)
        Me.lvwTopic.TabIndex = 78
        Me.lvwTopic.UseCompatibleStateImageBehavior = False
        '
        'mnu_Topic
        '
        Me.mnu_Topic.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_CreateTopic, Me.mnu_ModifyTopic, Me.ToolStripSeparator1, Me.mnu_deleteTopic})
        Me.mnu_Topic.Name = "mnu_Web_Bookmarks"
        Me.mnu_Topic.Size = New System.Drawing.Size(165, 76)
        '
        'mnu_CreateTopic
        '
        Me.mnu_CreateTopic.Name = "mnu_CreateTopic"
        Me.mnu_CreateTopic.Size = New System.Drawing.Size(164, 22)
        Me.mnu_CreateTopic.Text = "Create Topic"
        '
        'mnu_ModifyTopic
        '
        Me.mnu_ModifyTopic.Name = "mnu_ModifyTopic"
        Me.mnu_ModifyTopic.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.mnu_ModifyTopic.Size = New System.Drawing.Size(164, 22)
        Me.mnu_ModifyTopic.Text = "Modify Topic"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(161, 6)
        '
        'mnu_deleteTopic
        '
        Me.mnu_deleteTopic.Name = "mnu_deleteTopic"
        Me.mnu_deleteTopic.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.mnu_deleteTopic.Size = New System.Drawing.Size(164, 22)
        Me.mnu_deleteTopic.Text = "Delete Topic"
        '
        'pan_bookm_2
        '
        Me.pan_bookm_2.BackColor = System.Drawing.Color.Silver
        Me.pan_bookm_2.Controls.Add(Me.lvw_bookmarks)
        Me.pan_bookm_2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_bookm_2.Location = New System.Drawing.Point(0, 0)
        Me.pan_bookm_2.Name = "pan_bookm_2"
        Me.pan_bookm_2.Padding = New System.Windows.Forms.Padding(0, 0, 6, 11)
        Me.pan_bookm_2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.pan_bookm_2.GradientEnd = System.Drawing.Color.Silver
        Me.pan_bookm_2.GradientStart = System.Drawing.Color.White
        Me.pan_bookm_2.BackgroundImage = Nothing
        Me.pan_bookm_2.ImageOffset = New System.Drawing.Point(4, 4)
        Me.pan_bookm_2.CornerRadius = 8
        Me.pan_bookm_2.GlowColor = System.Drawing.Color.Black
        Me.pan_bookm_2.Size = New System.Drawing.Size(261, 428)
        Me.pan_bookm_2.TabIndex = 79
        '
        'lvw_bookmarks
        '
        Me.lvw_bookmarks.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.lvw_bookmarks.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvw_bookmarks.ContextMenuStrip = Me.mnu_Web_Bookmarks
        Me.lvw_bookmarks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvw_bookmarks.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lvw_bookmarks.FullRowSelect = True
        Me.lvw_bookmarks.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvw_bookmarks.Location = New System.Drawing.Point(0, 0)
        Me.lvw_bookmarks.MultiSelect = False
        Me.lvw_bookmarks.Name = "lvw_bookmarks"
        Me.lvw_bookmarks.Size = New System.Drawing.Size(255, 417)
        Me.lvw_bookmarks.TabIndex = 79
        Me.lvw_bookmarks.UseCompatibleStateImageBehavior = False
        '
        'BookmarkBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.Controls.Add(Me.sp_Bookmark_WebBook)
        Me.Name = "BookmarkBrowser"
        Me.Size = New System.Drawing.Size(261, 567)
        Me.mnu_Web_Bookmarks.ResumeLayout(False)
        Me.sp_Bookmark_WebBook.Panel1.ResumeLayout(False)
        Me.sp_Bookmark_WebBook.Panel2.ResumeLayout(False)
        Me.sp_Bookmark_WebBook.ResumeLayout(False)
        Me.Pan_Bookm_1.ResumeLayout(False)
        Me.mnu_Topic.ResumeLayout(False)
        Me.pan_bookm_2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnu_Web_Bookmarks As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu_Bookmark_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Bookmarks_Modify As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sp_Bookmark_WebBook As System.Windows.Forms.SplitContainer
    Friend WithEvents mnu_Topic As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu_ModifyTopic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_deleteTopic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Bookmarks_Activate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Bookmarks_Downgrade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Bookmarks_Create As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_CreateTopic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Bookmark_Refresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pan_Bookm_1 As RoundedPanel
    Friend WithEvents pan_bookm_2 As RoundedPanel
    Public WithEvents lvwTopic As HitTestFilteredListView
    Public WithEvents lvw_bookmarks As HitTestFilteredListView
    Friend WithEvents mnu_Bookmark_NewTab As System.Windows.Forms.ToolStripMenuItem

End Class
