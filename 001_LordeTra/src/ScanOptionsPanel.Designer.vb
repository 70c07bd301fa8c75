<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScanOptionsPanel
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("n")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Root", New System.Windows.Forms.TreeNode() {TreeNode1})
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Root", New System.Windows.Forms.TreeNode() {TreeNode2})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScanOptionsPanel))
        Me.OptionsPanel = New System.Windows.Forms.Panel
        Me.FileOnlyRadio = New System.Windows.Forms.RadioButton
        Me.AllFilesRadio = New System.Windows.Forms.RadioButton
        Me.AllUsersRadio = New System.Windows.Forms.RadioButton
        Me.cmd_Refresh = New System.Windows.Forms.Button
        Me.FolderTree = New System.Windows.Forms.TreeView
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmd_Help = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.SeparatorTop = New DividerLine
        Me.DropShadow = New ColorPanel
        Me.SyncButton = New HoverButtonControl
        Me.ScanInitButton = New HoverButtonControl
        Me.OptionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'OptionsPanel
        '
        Me.OptionsPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(78, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(107, Byte), Integer))
        Me.OptionsPanel.Controls.Add(Me.FileOnlyRadio)
        Me.OptionsPanel.Controls.Add(Me.AllFilesRadio)
        Me.OptionsPanel.Controls.Add(Me.AllUsersRadio)
        Me.OptionsPanel.Location = New System.Drawing.Point(6, 24)
        Me.OptionsPanel.Name = "Panel1"
        Me.OptionsPanel.Size = New System.Drawing.Size(284, 51)
        Me.OptionsPanel.TabIndex = 2
        '
        'FileOnlyRadio
        '
        Me.FileOnlyRadio.AutoSize = True
        Me.FileOnlyRadio.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.FileOnlyRadio.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.FileOnlyRadio.Location = New System.Drawing.Point(13, 0)
        Me.FileOnlyRadio.Name = "rb_Scan_AllFiles"
        Me.FileOnlyRadio.Size = New System.Drawing.Size(148, 17)
        Me.FileOnlyRadio.TabIndex = 0
        Me.FileOnlyRadio.TabStop = True
        Me.FileOnlyRadio.Text = "All folders && subfolders"
        Me.FileOnlyRadio.UseVisualStyleBackColor = True
        '
        'AllFilesRadio
        '
        Me.AllFilesRadio.AutoSize = True
        Me.AllFilesRadio.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.AllFilesRadio.Location = New System.Drawing.Point(13, 32)
        Me.AllFilesRadio.Name = "rb_Scan_FileOnly"
        Me.AllFilesRadio.Size = New System.Drawing.Size(161, 17)
        Me.AllFilesRadio.TabIndex = 2
        Me.AllFilesRadio.TabStop = True
        Me.AllFilesRadio.Text = "Only all users ................."
        Me.AllFilesRadio.UseVisualStyleBackColor = True
        '
        'AllUsersRadio
        '
        Me.AllUsersRadio.AutoSize = True
        Me.AllUsersRadio.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.AllUsersRadio.Location = New System.Drawing.Point(13, 16)
        Me.AllUsersRadio.Name = "rb_Scan_FileAllUsers"
        Me.AllUsersRadio.Size = New System.Drawing.Size(151, 17)
        Me.AllUsersRadio.TabIndex = 1
        Me.AllUsersRadio.TabStop = True
        Me.AllUsersRadio.Text = "Top-folders only .............."
        Me.AllUsersRadio.UseVisualStyleBackColor = True
        '
        'cmd_Refresh
        '
        Me.cmd_Refresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cmd_Refresh.BackgroundImage = CType(ImageResources.GetBitmapResource110(), System.Drawing.Image)
        Me.cmd_Refresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmd_Refresh.FlatAppearance.BorderSize = 0
        Me.cmd_Refresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_Refresh.Location = New System.Drawing.Point(276, 3)
        Me.cmd_Refresh.Name = "cmd_Refresh"
        Me.cmd_Refresh.Size = New System.Drawing.Size(14, 14)
        Me.cmd_Refresh.TabIndex = 101
        Me.ToolTip.SetToolTip(Me.cmd_Refresh, "Refresh")
        Me.cmd_Refresh.UseVisualStyleBackColor = False
        '
        'FolderTree
        '
        Me.FolderTree.BackColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(94, Byte), Integer), CType(CType(113, Byte), Integer))
        Me.FolderTree.CheckBoxes = True
        Me.FolderTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderTree.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.FolderTree.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.FolderTree.Location = New System.Drawing.Point(6, 81)
        Me.FolderTree.Name = "tv_Folders"
        TreeNode1.Name = ""
        TreeNode1.Text = "n"
        TreeNode2.Name = ""
        TreeNode2.Text = "Root"
        TreeNode3.Name = ""
        TreeNode3.Text = "Root"
        Me.FolderTree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode3})
        Me.FolderTree.Size = New System.Drawing.Size(284, 313)
        Me.FolderTree.TabIndex = 0
        '
        'ToolTip
        '
        Me.ToolTip.IsBalloon = True
        '
        'cmd_Help
        '
        Me.cmd_Help.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cmd_Help.BackgroundImage = CType(resources.GetObject("cmd_Help.BackgroundImage"), System.Drawing.Image)
        Me.cmd_Help.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmd_Help.FlatAppearance.BorderSize = 0
        Me.cmd_Help.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_Help.Location = New System.Drawing.Point(6, 3)
        Me.cmd_Help.Name = "cmd_Help"
        Me.cmd_Help.Size = New System.Drawing.Size(14, 14)
        Me.cmd_Help.TabIndex = 104
        Me.ToolTip.SetToolTip(Me.cmd_Help, "Help")
        Me.cmd_Help.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 397)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(257, 31)
        Me.Label2.TabIndex = 107
        Me.Label2.Text = "Use the arrows to expand the tree. Click on a subfolder to check or uncheck it an" & _
            "d its children."
        '
        'SeparatorTop
        '
        Me.SeparatorTop.Location = New System.Drawing.Point(0, 21)
        Me.SeparatorTop.Name = "ctl_Sep_Top_Top"
        Me.SeparatorTop.Opacity = DividerLine.SeparatorStyle.NoTransparent
        Me.SeparatorTop.Size = New System.Drawing.Size(290, 2)
        Me.SeparatorTop.TabIndex = 97
        '
        'DropShadow
        '
        Me.DropShadow.BackColor = System.Drawing.Color.Gray
        Me.DropShadow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DropShadow.Location = New System.Drawing.Point(0, 0)
        Me.DropShadow.Name = "ctl__DropShadow1"
        Me.DropShadow.Size = New System.Drawing.Size(304, 465)
        Me.DropShadow.TabIndex = 1
        '
        'SyncButton
        '
        Me.SyncButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.SyncButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.SyncButton.ButtonImage = ImageResources.GetBitmapResource143()
        Me.SyncButton.Location = New System.Drawing.Point(33, 431)
        Me.SyncButton.Name = "cmd_Sync"
        Me.SyncButton.Size = New System.Drawing.Size(72, 30)
        Me.SyncButton.TabIndex = 108
        '
        'ScanInitButton
        '
        Me.ScanInitButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.ScanInitButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ScanInitButton.ButtonImage = ImageResources.GetBitmapResource117()
        Me.ScanInitButton.Location = New System.Drawing.Point(163, 431)
        Me.ScanInitButton.Name = "cmd_Scan_Init"
        Me.ScanInitButton.Size = New System.Drawing.Size(72, 30)
        Me.ScanInitButton.TabIndex = 109
        '
        'ScanOptionsPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ScanInitButton)
        Me.Controls.Add(Me.SyncButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmd_Help)
        Me.Controls.Add(Me.FolderTree)
        Me.Controls.Add(Me.cmd_Refresh)
        Me.Controls.Add(Me.SeparatorTop)
        Me.Controls.Add(Me.OptionsPanel)
        Me.Controls.Add(Me.DropShadow)
        Me.Name = "Dialog_FileSystem"
        Me.Size = New System.Drawing.Size(304, 465)
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DropShadow As ColorPanel
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents AllFilesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AllUsersRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SeparatorTop As DividerLine
    Private WithEvents cmd_Refresh As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Private WithEvents cmd_Help As System.Windows.Forms.Button
    Friend WithEvents FileOnlyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SyncButton As HoverButtonControl
    Friend WithEvents ScanInitButton As HoverButtonControl
    Friend WithEvents FolderTree As System.Windows.Forms.TreeView

End Class
