<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DirectoryPanel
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
        Me.DirImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.DirTimer = New System.Windows.Forms.Timer(Me.components)
        Me.DirListView = New System.Windows.Forms.ListView
        Me.DirContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.HoverItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SuspendItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FindItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveFolderItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExpandSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ExpandTreeItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExpandSingleItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SelectSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.SelectAllItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CutItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CommandsSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.RenameItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewDirItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnableItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.DirContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'DirImageList
        '
        Me.DirImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.DirImageList.ImageSize = New System.Drawing.Size(120, 100)
        Me.DirImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'DirTimer
        '
        Me.DirTimer.Interval = 250
        '
        'DirListView
        '
        Me.DirListView.AllowDrop = True
        Me.DirListView.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.DirListView.BackgroundImageTiled = True
        Me.DirListView.ContextMenuStrip = Me.DirContextMenu
        Me.DirListView.Cursor = System.Windows.Forms.Cursors.Default
        Me.DirListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DirListView.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DirListView.FullRowSelect = True
        Me.DirListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.DirListView.HideSelection = False
        Me.DirListView.Location = New System.Drawing.Point(4, 4)
        Me.DirListView.MultiSelect = False
        Me.DirListView.Name = "lvw_Dir"
        Me.DirListView.Size = New System.Drawing.Size(460, 382)
        Me.DirListView.SmallImageList = Me.DirImageList
        Me.DirListView.TabIndex = 3
        Me.DirListView.Tag = ""
        Me.DirListView.UseCompatibleStateImageBehavior = False
        Me.DirListView.View = System.Windows.Forms.View.SmallIcon
        '
        'DirContextMenu
        '
        Me.DirContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HoverItem, Me.SuspendItem, Me.FindItem, Me.SaveItem, Me.SaveFolderItem, Me.ExpandSeparator, Me.ExpandTreeItem, Me.ExpandSingleItem, Me.SelectSeparator, Me.SelectAllItem, Me.CutItem, Me.CopyItem, Me.PasteItem, Me.CommandsSeparator, Me.RenameItem, Me.NewDirItem, Me.DeleteItem, Me.EnableItem, Me.DeleteSeparator})
        Me.DirContextMenu.Name = "mnu_Dir"
        Me.DirContextMenu.Size = New System.Drawing.Size(312, 380)
        '
        'HoverItem
        '
        Me.HoverItem.CheckOnClick = True
        Me.HoverItem.Image = ImageResources.GetBitmapResource102()
        Me.HoverItem.Name = "mnu_Dir_Hover"
        Me.HoverItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.HoverItem.Size = New System.Drawing.Size(311, 22)
        Me.HoverItem.Text = "expand &hover links in tree (Ctrl+H)"
        '
        'SuspendItem
        '
        Me.SuspendItem.Image = ImageResources.GetBitmapResource103()
        Me.SuspendItem.Name = "mnu_Dir_Temp_Suspend"
        Me.SuspendItem.Size = New System.Drawing.Size(311, 22)
        Me.SuspendItem.Text = "rename folder"
        '
        'FindItem
        '
        Me.FindItem.Image = ImageResources.GetBitmapResource67()
        Me.FindItem.Name = "mnu_dir_Find"
        Me.FindItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.FindItem.Size = New System.Drawing.Size(311, 22)
        Me.FindItem.Text = "&find links on current tab..."
        '
        'SaveItem
        '
        Me.SaveItem.Image = ImageResources.GetBitmapResource138()
        Me.SaveItem.Name = "mnu_Dir_Save"
        Me.SaveItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveItem.Size = New System.Drawing.Size(311, 22)
        Me.SaveItem.Text = "save hover item  (&Source) as..."
        '
        'SaveFolderItem
        '
        Me.SaveFolderItem.Name = "mnu_Dir_SaveFolder"
        Me.SaveFolderItem.ShortcutKeyDisplayString = ""
        Me.SaveFolderItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveFolderItem.Size = New System.Drawing.Size(311, 22)
        Me.SaveFolderItem.Text = "save hover item  (&Text) as..."
        Me.SaveFolderItem.Visible = False
        '
        'ExpandSeparator
        '
        Me.ExpandSeparator.Name = "mnu_Dir_Sep_Expand"
        Me.ExpandSeparator.Size = New System.Drawing.Size(308, 6)
        '
        'ExpandTreeItem
        '
        Me.ExpandTreeItem.CheckOnClick = True
        Me.ExpandTreeItem.Image = ImageResources.GetBitmapResource64()
        Me.ExpandTreeItem.Name = "mnu_Dir_ExpandTree"
        Me.ExpandTreeItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Insert), System.Windows.Forms.Keys)
        Me.ExpandTreeItem.Size = New System.Drawing.Size(311, 22)
        Me.ExpandTreeItem.Text = "expand &hover links (Ctrl+Insert)"
        '
        'ExpandSingleItem
        '
        Me.ExpandSingleItem.Name = "mnu_Dir_ExpandSingle"
        Me.ExpandSingleItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ExpandSingleItem.Size = New System.Drawing.Size(311, 22)
        Me.ExpandSingleItem.Text = "&export links in active tab to folder..."
        '
        'SelectSeparator
        '
        Me.SelectSeparator.Name = "mnu_Dir_Sep_Select"
        Me.SelectSeparator.Size = New System.Drawing.Size(308, 6)
        Me.SelectSeparator.Visible = False
        '
        'SelectAllItem
        '
        Me.SelectAllItem.Name = "mnu_Dir_SelAll"
        Me.SelectAllItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.SelectAllItem.Size = New System.Drawing.Size(311, 22)
        Me.SelectAllItem.Text = "Select &All"
        '
        'CutItem
        '
        Me.CutItem.Image = ImageResources.GetBitmapResource62()
        Me.CutItem.ImageTransparentColor = System.Drawing.Color.White
        Me.CutItem.Name = "mnu_Dir_Cut"
        Me.CutItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutItem.Size = New System.Drawing.Size(311, 22)
        Me.CutItem.Text = "Cu&t"
        Me.CutItem.Visible = False
        '
        'CopyItem
        '
        Me.CopyItem.Image = ImageResources.GetBitmapResource54()
        Me.CopyItem.Name = "mnu_Dir_Copy"
        Me.CopyItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyItem.Size = New System.Drawing.Size(311, 22)
        Me.CopyItem.Text = "Co&py"
        '
        'PasteItem
        '
        Me.PasteItem.Image = ImageResources.GetBitmapResource72()
        Me.PasteItem.Name = "mnu_Dir_Paste"
        Me.PasteItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteItem.Size = New System.Drawing.Size(311, 22)
        Me.PasteItem.Text = "paste"
        Me.PasteItem.Visible = False
        '
        'CommandsSeparator
        '
        Me.CommandsSeparator.Name = "mnu_Dir_Sep_Commands"
        Me.CommandsSeparator.Size = New System.Drawing.Size(308, 6)
        Me.CommandsSeparator.Visible = False
        '
        'RenameItem
        '
        Me.RenameItem.Image = ImageResources.GetBitmapResource73()
        Me.RenameItem.Name = "mnu_Dir_Rename"
        Me.RenameItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.RenameItem.Size = New System.Drawing.Size(311, 22)
        Me.RenameItem.Text = "FindBrokenLinks"
        Me.RenameItem.Visible = False
        '
        'NewDirItem
        '
        Me.NewDirItem.Image = ImageResources.GetBitmapResource71()
        Me.NewDirItem.Name = "mnu_Dir_NewDir"
        Me.NewDirItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewDirItem.Size = New System.Drawing.Size(311, 22)
        Me.NewDirItem.Text = "search &across multiple tabs & windows (Ctrl+N)"
        Me.NewDirItem.Visible = False
        '
        'DeleteItem
        '
        Me.DeleteItem.Image = ImageResources.GetBitmapResource57()
        Me.DeleteItem.Name = "mnu__Dir_Delete"
        Me.DeleteItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteItem.Size = New System.Drawing.Size(311, 22)
        Me.DeleteItem.Text = "delete link from page"
        Me.DeleteItem.Visible = False
        '
        'EnableItem
        '
        Me.EnableItem.Image = ImageResources.GetBitmapResource63()
        Me.EnableItem.Name = "mnu_Dir_Enable"
        Me.EnableItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.EnableItem.Size = New System.Drawing.Size(311, 22)
        Me.EnableItem.Text = "wor&d frequency list"
        Me.EnableItem.Visible = False
        '
        'DeleteSeparator
        '
        Me.DeleteSeparator.Name = "ToolStripSeparator1"
        Me.DeleteSeparator.Size = New System.Drawing.Size(308, 6)
        Me.DeleteSeparator.Visible = False
        '
        'DirectoryPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.Controls.Add(Me.DirListView)
        Me.Name = "DirectoryPanel"
        Me.Padding = New System.Windows.Forms.Padding(4)
        Me.Size = New System.Drawing.Size(468, 390)
        Me.DirContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DirListView As System.Windows.Forms.ListView
    Friend WithEvents DirTimer As System.Windows.Forms.Timer
    Friend WithEvents DirImageList As System.Windows.Forms.ImageList
    Friend WithEvents DirContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExpandTreeItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RenameItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpandSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HoverItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpandSingleItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAllItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommandsSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnableItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewDirItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuspendItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFolderItem As System.Windows.Forms.ToolStripMenuItem

End Class
