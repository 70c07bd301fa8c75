<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaveOptionsPanel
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
    Friend WithEvents DropShadow As ColorPanel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.FileSaveLabel = New System.Windows.Forms.Label()
        Me.UseSuffixCheck = New System.Windows.Forms.CheckBox()
        Me.AlwaysAskCheck = New System.Windows.Forms.CheckBox()
        Me.NumFilesLabel = New System.Windows.Forms.Label()
        Me.PreviousFolderCheck = New System.Windows.Forms.CheckBox()
        Me.SkipDuplicatesCheck = New System.Windows.Forms.CheckBox()
        Me.BottomSeparator = New DividerLine()
        Me.RightSeparator = New DividerLine()
        Me.MiddleSeparator = New DividerLine()
        Me.LeftSeparator = New DividerLine()
        Me.TopSeparator = New DividerLine()
        Me.DropShadow = New ColorPanel()
        Me.SaveButton = New HoverButtonControl()
        Me.CancelButton = New HoverButtonControl()
        Me.PathButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PathLabel
        '
        Me.PathLabel.BackColor = System.Drawing.Color.FromArgb(86, 97, 116)
        Me.PathLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.PathLabel.Location = New System.Drawing.Point(21, 65)
        Me.PathLabel.Name = StringTable.GetString(-1894308414)
        Me.PathLabel.Size = New System.Drawing.Size(387, 50)
        Me.PathLabel.TabIndex = 72
        '
        'FileSaveLabel
        '
        Me.FileSaveLabel.BackColor = System.Drawing.Color.FromArgb(81, 92, 111)
        Me.FileSaveLabel.Font = New System.Drawing.Font(StringTable.GetString(-1894314774), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileSaveLabel.ForeColor = System.Drawing.Color.FromArgb(237, 240, 247)
        Me.FileSaveLabel.Location = New System.Drawing.Point(21, 38)
        Me.FileSaveLabel.Name = StringTable.GetString(-1894308557)
        Me.FileSaveLabel.Size = New System.Drawing.Size(120, 17)
        Me.FileSaveLabel.TabIndex = 77
        Me.FileSaveLabel.Text = StringTable.GetString(-1894308579)
        '
        'UseSuffixCheck
        '
        Me.UseSuffixCheck.AutoSize = True
        Me.UseSuffixCheck.BackColor = System.Drawing.Color.FromArgb(101, 112, 131)
        Me.UseSuffixCheck.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.UseSuffixCheck.Location = New System.Drawing.Point(323, 126)
        Me.UseSuffixCheck.Name = StringTable.GetString(-1894308601)
        Me.UseSuffixCheck.Size = New System.Drawing.Size(148, 17)
        Me.UseSuffixCheck.TabIndex = 4
        Me.UseSuffixCheck.Text = StringTable.GetString(-1894308493)
        Me.UseSuffixCheck.UseVisualStyleBackColor = False
        '
        'AlwaysAskCheck
        '
        Me.AlwaysAskCheck.AutoSize = True
        Me.AlwaysAskCheck.BackColor = System.Drawing.Color.FromArgb(101, 112, 131)
        Me.AlwaysAskCheck.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.AlwaysAskCheck.Location = New System.Drawing.Point(24, 126)
        Me.AlwaysAskCheck.Name = StringTable.GetString(-1894308525)
        Me.AlwaysAskCheck.Size = New System.Drawing.Size(130, 17)
        Me.AlwaysAskCheck.TabIndex = 2
        Me.AlwaysAskCheck.Text = StringTable.GetString(-1894308161)
        Me.AlwaysAskCheck.UseVisualStyleBackColor = False
        '
        'NumFilesLabel
        '
        Me.NumFilesLabel.BackColor = System.Drawing.Color.FromArgb(106, 117, 136)
        Me.NumFilesLabel.Font = New System.Drawing.Font(StringTable.GetString(-1894314774), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumFilesLabel.ForeColor = System.Drawing.Color.FromArgb(237, 240, 247)
        Me.NumFilesLabel.Location = New System.Drawing.Point(124, 163)
        Me.NumFilesLabel.Name = StringTable.GetString(-1894308189)
        Me.NumFilesLabel.Size = New System.Drawing.Size(235, 16)
        Me.NumFilesLabel.TabIndex = 89
        Me.NumFilesLabel.Text = StringTable.GetString(-1894308212)
        Me.NumFilesLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PreviousFolderCheck
        '
        Me.PreviousFolderCheck.BackColor = System.Drawing.Color.FromArgb(81, 92, 111)
        Me.PreviousFolderCheck.Font = New System.Drawing.Font(StringTable.GetString(-1894314774), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PreviousFolderCheck.ForeColor = System.Drawing.Color.FromArgb(237, 240, 247)
        Me.PreviousFolderCheck.Location = New System.Drawing.Point(335, 38)
        Me.PreviousFolderCheck.Name = StringTable.GetString(-1894308106)
        Me.PreviousFolderCheck.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.PreviousFolderCheck.Size = New System.Drawing.Size(136, 24)
        Me.PreviousFolderCheck.TabIndex = 0
        Me.PreviousFolderCheck.Text = StringTable.GetString(-1894308135)
        Me.PreviousFolderCheck.UseVisualStyleBackColor = False
        '
        'SkipDuplicatesCheck
        '
        Me.SkipDuplicatesCheck.AutoSize = True
        Me.SkipDuplicatesCheck.BackColor = System.Drawing.Color.FromArgb(101, 112, 131)
        Me.SkipDuplicatesCheck.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.SkipDuplicatesCheck.Location = New System.Drawing.Point(178, 126)
        Me.SkipDuplicatesCheck.Name = StringTable.GetString(-1894308157)
        Me.SkipDuplicatesCheck.Size = New System.Drawing.Size(130, 17)
        Me.SkipDuplicatesCheck.TabIndex = 3
        Me.SkipDuplicatesCheck.Text = StringTable.GetString(-1894308310)
        Me.SkipDuplicatesCheck.UseVisualStyleBackColor = False
        '
        'BottomSeparator
        '
        Me.BottomSeparator.SetColorA(System.Drawing.SystemColors.ControlLight)
        Me.BottomSeparator.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.BottomSeparator.Location = New System.Drawing.Point(13, 183)
        Me.BottomSeparator.Name = StringTable.GetString(-1894308344)
        Me.BottomSeparator.Size = New System.Drawing.Size(476, 2)
        Me.BottomSeparator.TabIndex = 80
        '
        'RightSeparator
        '
        Me.RightSeparator.SetColorA(System.Drawing.SystemColors.ControlLight)
        Me.RightSeparator.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.RightSeparator.Location = New System.Drawing.Point(487, 29)
        Me.RightSeparator.Name = StringTable.GetString(-1894308240)
        Me.RightSeparator.SetSeparatorStyle(DividerLine.SeparatorStyle.Vertical)
        Me.RightSeparator.Size = New System.Drawing.Size(2, 156)
        Me.RightSeparator.TabIndex = 76
        '
        'MiddleSeparator
        '
        Me.MiddleSeparator.SetColorA(System.Drawing.SystemColors.ControlLight)
        Me.MiddleSeparator.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.MiddleSeparator.Location = New System.Drawing.Point(13, 118)
        Me.MiddleSeparator.Name = StringTable.GetString(-1894308780)
        Me.MiddleSeparator.Size = New System.Drawing.Size(476, 2)
        Me.MiddleSeparator.TabIndex = 75
        '
        'LeftSeparator
        '
        Me.LeftSeparator.SetColorA(System.Drawing.SystemColors.ControlDarkDark)
        Me.LeftSeparator.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.LeftSeparator.Location = New System.Drawing.Point(13, 29)
        Me.LeftSeparator.Name = StringTable.GetString(-1894308263)
        Me.LeftSeparator.SetSeparatorStyle(DividerLine.SeparatorStyle.Vertical)
        Me.LeftSeparator.Size = New System.Drawing.Size(2, 156)
        Me.LeftSeparator.TabIndex = 74
        '
        'TopSeparator
        '
        Me.TopSeparator.SetColorA(System.Drawing.SystemColors.ControlDarkDark)
        Me.TopSeparator.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.TopSeparator.Location = New System.Drawing.Point(13, 29)
        Me.TopSeparator.Name = StringTable.GetString(-1894308763)
        Me.TopSeparator.Size = New System.Drawing.Size(476, 2)
        Me.TopSeparator.TabIndex = 73
        '
        'DropShadow
        '
        Me.DropShadow.BackColor = System.Drawing.SystemColors.ControlDark
        Me.DropShadow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DropShadow.Location = New System.Drawing.Point(0, 0)
        Me.DropShadow.Name = StringTable.GetString(-1894308476)
        Me.DropShadow.Size = New System.Drawing.Size(501, 226)
        Me.DropShadow.TabIndex = 6
        '
        'SaveButton
        '
        Me.SaveButton.BackColor = System.Drawing.Color.FromArgb(113, 125, 143)
        Me.SaveButton.BackGroundControl(ImageResources.GetBitmapResource48())
        Me.SaveButton.Location = New System.Drawing.Point(115, 190)
        Me.SaveButton.Name = StringTable.GetString(-1894317701)
        Me.SaveButton.Size = New System.Drawing.Size(80, 31)
        Me.SaveButton.TabIndex = 6
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(113, 125, 143)
        Me.CancelButton.BackGroundControl(ImageResources.GetBitmapResource46())
        Me.CancelButton.Location = New System.Drawing.Point(278, 190)
        Me.CancelButton.Name = StringTable.GetString(-1894317810)
        Me.CancelButton.Size = New System.Drawing.Size(80, 31)
        Me.CancelButton.TabIndex = 7
        '
        'PathButton
        '
        Me.PathButton.Image = ImageResources.GetBitmapResource120()
        Me.PathButton.Location = New System.Drawing.Point(448, 76)
        Me.PathButton.Name = StringTable.GetString(-1894308282)
        Me.PathButton.Size = New System.Drawing.Size(33, 32)
        Me.PathButton.TabIndex = 1
        Me.PathButton.UseVisualStyleBackColor = True
        '
        'SaveOptionsPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SkipDuplicatesCheck)
        Me.Controls.Add(Me.PreviousFolderCheck)
        Me.Controls.Add(Me.NumFilesLabel)
        Me.Controls.Add(Me.AlwaysAskCheck)
        Me.Controls.Add(Me.UseSuffixCheck)
        Me.Controls.Add(Me.BottomSeparator)
        Me.Controls.Add(Me.FileSaveLabel)
        Me.Controls.Add(Me.RightSeparator)
        Me.Controls.Add(Me.MiddleSeparator)
        Me.Controls.Add(Me.LeftSeparator)
        Me.Controls.Add(Me.TopSeparator)
        Me.Controls.Add(Me.PathLabel)
        Me.Controls.Add(Me.PathButton)
        Me.Controls.Add(Me.DropShadow)
        Me.Name = StringTable.GetString(-1894307913)
        Me.Size = New System.Drawing.Size(501, 226)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents PathLabel As System.Windows.Forms.Label
    Friend WithEvents PathButton As System.Windows.Forms.Button
    Friend WithEvents TopSeparator As DividerLine
    Friend WithEvents LeftSeparator As DividerLine
    Friend WithEvents MiddleSeparator As DividerLine
    Friend WithEvents RightSeparator As DividerLine
    Friend WithEvents FileSaveLabel As System.Windows.Forms.Label
    Friend WithEvents BottomSeparator As DividerLine
    Friend WithEvents UseSuffixCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AlwaysAskCheck As System.Windows.Forms.CheckBox
    Friend WithEvents NumFilesLabel As System.Windows.Forms.Label
    Friend WithEvents PreviousFolderCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SkipDuplicatesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CancelButton As HoverButtonControl
    Friend WithEvents SaveButton As HoverButtonControl
End Class
