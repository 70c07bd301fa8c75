<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileConflictDialog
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
        Me.AlwaysCheckBox = New System.Windows.Forms.CheckBox
        Me.FilenameLabel = New System.Windows.Forms.Label
        Me.OverwriteSelectLabel = New System.Windows.Forms.Label
        Me.SkipButton = New HoverButtonControl
        Me.SuffixButton = New HoverButtonControl
        Me.OverwriteButton = New HoverButtonControl
        Me.BottomSeparator = New DividerLine
        Me.DropShadow = New ColorPanel
        Me.TopSeparator = New DividerLine
        Me.SuspendLayout()
        '
        'AlwaysCheckBox
        '
        Me.AlwaysCheckBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(106, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.AlwaysCheckBox.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlwaysCheckBox.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.AlwaysCheckBox.Location = New System.Drawing.Point(7, 136)
        Me.AlwaysCheckBox.Name = "chk_Always"
        Me.AlwaysCheckBox.Size = New System.Drawing.Size(224, 22)
        Me.AlwaysCheckBox.TabIndex = 0
        Me.AlwaysCheckBox.Text = "Always do this by default"
        Me.AlwaysCheckBox.UseVisualStyleBackColor = False
        '
        'FilenameLabel
        '
        Me.FilenameLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.FilenameLabel.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilenameLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.FilenameLabel.Location = New System.Drawing.Point(4, 37)
        Me.FilenameLabel.Name = "lbl_Filename_Exists"
        Me.FilenameLabel.Size = New System.Drawing.Size(345, 71)
        Me.FilenameLabel.TabIndex = 76
        '
        'OverwriteSelectLabel
        '
        Me.OverwriteSelectLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.OverwriteSelectLabel.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OverwriteSelectLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.OverwriteSelectLabel.Location = New System.Drawing.Point(3, 115)
        Me.OverwriteSelectLabel.Name = "lbl_Overwrite_Select"
        Me.OverwriteSelectLabel.Size = New System.Drawing.Size(346, 18)
        Me.OverwriteSelectLabel.TabIndex = 77
        Me.OverwriteSelectLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'SkipButton
        '
        Me.SkipButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.SkipButton.SetImage(ImageResources.GetBitmapResource49())
        Me.SkipButton.Location = New System.Drawing.Point(256, 171)
        Me.SkipButton.Name = "ctl__FlatButton3"
        Me.SkipButton.Size = New System.Drawing.Size(80, 30)
        Me.SkipButton.TabIndex = 3
        '
        'SuffixButton
        '
        Me.SuffixButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.SuffixButton.SetImage(ImageResources.GetBitmapResource50())
        Me.SuffixButton.Location = New System.Drawing.Point(135, 171)
        Me.SuffixButton.Name = "ctl__FlatButton2"
        Me.SuffixButton.Size = New System.Drawing.Size(80, 30)
        Me.SuffixButton.TabIndex = 2
        '
        'OverwriteButton
        '
        Me.OverwriteButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.OverwriteButton.SetImage(ImageResources.GetBitmapResource47())
        Me.OverwriteButton.Location = New System.Drawing.Point(17, 171)
        Me.OverwriteButton.Name = "ctl__FlatButton1"
        Me.OverwriteButton.Size = New System.Drawing.Size(80, 30)
        Me.OverwriteButton.TabIndex = 1
        '
        'BottomSeparator
        '
        Me.BottomSeparator.Location = New System.Drawing.Point(3, 163)
        Me.BottomSeparator.Name = "ctl__Separator3"
        Me.BottomSeparator.SetSeparatorStyle(DividerLine.SeparatorStyle.HorizontalBottomOnly)
        Me.BottomSeparator.Size = New System.Drawing.Size(349, 2)
        Me.BottomSeparator.TabIndex = 80
        '
        'DropShadow
        '
        Me.DropShadow.BackColor = System.Drawing.Color.DarkGray
        Me.DropShadow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DropShadow.Location = New System.Drawing.Point(0, 0)
        Me.DropShadow.Margin = New System.Windows.Forms.Padding(0)
        Me.DropShadow.Name = "ctl__DropShadow1"
        Me.DropShadow.Size = New System.Drawing.Size(359, 212)
        Me.DropShadow.TabIndex = 75
        '
        'TopSeparator
        '
        Me.TopSeparator.Location = New System.Drawing.Point(0, 30)
        Me.TopSeparator.Name = "A_ctl__Separator1"
        Me.TopSeparator.SetSeparatorStyle(DividerLine.SeparatorStyle.HorizontalBottomOnly)
        Me.TopSeparator.Size = New System.Drawing.Size(349, 2)
        Me.TopSeparator.TabIndex = 95
        '
        'FileConflictDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TopSeparator)
        Me.Controls.Add(Me.SkipButton)
        Me.Controls.Add(Me.SuffixButton)
        Me.Controls.Add(Me.OverwriteButton)
        Me.Controls.Add(Me.BottomSeparator)
        Me.Controls.Add(Me.OverwriteSelectLabel)
        Me.Controls.Add(Me.FilenameLabel)
        Me.Controls.Add(Me.AlwaysCheckBox)
        Me.Controls.Add(Me.DropShadow)
        Me.Name = "ctl_OverwriteFile"
        Me.Size = New System.Drawing.Size(359, 212)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DropShadow As ColorPanel
    Friend WithEvents FilenameLabel As System.Windows.Forms.Label
    Friend WithEvents OverwriteSelectLabel As System.Windows.Forms.Label
    Friend WithEvents BottomSeparator As DividerLine
    Friend WithEvents AlwaysCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OverwriteButton As HoverButtonControl
    Friend WithEvents SuffixButton As HoverButtonControl
    Friend WithEvents SkipButton As HoverButtonControl
    Friend WithEvents TopSeparator As DividerLine

End Class
