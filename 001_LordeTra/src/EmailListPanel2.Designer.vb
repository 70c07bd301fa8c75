<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailListPanel2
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
        Me.components = New System.ComponentModel.Container
        Me.EmailListView = New System.Windows.Forms.ListView
        Me.EmailContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.HoverMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SuspendHoverMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Separator2 = New System.Windows.Forms.ToolStripSeparator
        Me.UnreadMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MarkAsReadMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Separator1 = New System.Windows.Forms.ToolStripSeparator
        Me.FileSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.HeaderPanel = New RoundedPanel
        Me.EmailContextMenu.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'EmailListView
        '
        Me.EmailListView.Alignment = System.Windows.Forms.ListViewAlignment.Default
        Me.EmailListView.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.EmailListView.BackgroundImageTiled = True
        Me.EmailListView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.EmailListView.ContextMenuStrip = Me.EmailContextMenu
        Me.EmailListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmailListView.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailListView.FullRowSelect = True
        Me.EmailListView.HideSelection = False
        Me.EmailListView.Location = New System.Drawing.Point(0, 0)
        Me.EmailListView.Name = "lvw"
        Me.EmailListView.Size = New System.Drawing.Size(281, 471)
        Me.EmailListView.TabIndex = 75
        Me.EmailListView.UseCompatibleStateImageBehavior = False
        '
        'EmailContextMenu
        '
        Me.EmailContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HoverMenuItem, Me.SuspendHoverMenuItem, Me.Separator2, Me.UnreadMenuItem, Me.MarkAsReadMenuItem, Me.Separator1, Me.FileSeparator3})
        Me.EmailContextMenu.Name = "mnu_Email_Header"
        Me.EmailContextMenu.Size = New System.Drawing.Size(262, 132)
        '
        'HoverMenuItem
        '
        Me.HoverMenuItem.CheckOnClick = True
        Me.HoverMenuItem.Image = ImageResources.GetBitmapResource102()
        Me.HoverMenuItem.Name = "mnu_Email_Hover"
        Me.HoverMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.HoverMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.HoverMenuItem.Text = "Hover Select Me&ssages Now"
        '
        'SuspendHoverMenuItem
        '
        Me.SuspendHoverMenuItem.Image = ImageResources.GetBitmapResource103()
        Me.SuspendHoverMenuItem.Name = "mnu_Email_Suspend_Hover"
        Me.SuspendHoverMenuItem.ShortcutKeyDisplayString = "All on Page"
        Me.SuspendHoverMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.SuspendHoverMenuItem.Text = "Suspend Hover Select All"
        '
        'Separator2
        '
        Me.Separator2.Name = "ToolStripSeparator2"
        Me.Separator2.Size = New System.Drawing.Size(258, 6)
        '
        'UnreadMenuItem
        '
        Me.UnreadMenuItem.Name = "mnu_email_unread"
        Me.UnreadMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.UnreadMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.UnreadMenuItem.Text = "Mark Unread or Read"
        '
        'MarkAsReadMenuItem
        '
        Me.MarkAsReadMenuItem.Name = "mnu_Email_MarkasRead"
        Me.MarkAsReadMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.MarkAsReadMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.MarkAsReadMenuItem.Text = "Mark All as Read on Page"
        '
        'Separator1
        '
        Me.Separator1.Name = "ToolStripSeparator1"
        Me.Separator1.Size = New System.Drawing.Size(258, 6)
        '
        'FileSeparator3
        '
        Me.FileSeparator3.Name = "mnu_File_Sep_3"
        Me.FileSeparator3.Size = New System.Drawing.Size(258, 6)
        Me.FileSeparator3.Visible = False
        '
        'HeaderPanel
        '
        Me.HeaderPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.HeaderPanel.Controls.Add(Me.EmailListView)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "Pan_EHead"
        Me.HeaderPanel.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.HeaderPanel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.HeaderPanel.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(77, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.HeaderPanel.GradientStart = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.HeaderPanel.BackgroundImage = Nothing
        Me.HeaderPanel.ImageOffset = New System.Drawing.Point(4, 4)
        Me.HeaderPanel.CornerRadius = 8
        Me.HeaderPanel.GlowColor = System.Drawing.Color.Black
        Me.HeaderPanel.Size = New System.Drawing.Size(287, 477)
        Me.HeaderPanel.TabIndex = 81
        '
        'EmailListPanel2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.Controls.Add(Me.HeaderPanel)
        Me.DoubleBuffered = True
        Me.Name = "TabListView"
        Me.Size = New System.Drawing.Size(287, 477)
        Me.EmailContextMenu.ResumeLayout(False)
        Me.HeaderPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents EmailListView As System.Windows.Forms.ListView
    Friend WithEvents EmailContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents HoverMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuspendHoverMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FileSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UnreadMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkAsReadMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeaderPanel As RoundedPanel

End Class
