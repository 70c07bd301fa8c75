Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RenameFilePanel
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.RenameTextBox = New System.Windows.Forms.TextBox
        Me.CancelButton = New HoverButtonControl
        Me.RenameButton = New HoverButtonControl
        Me.Separator8 = New DividerLine
        Me.TopButtonsSeparator = New DividerLine
        Me.Separator6 = New DividerLine
        Me.BottomSeparator = New DividerLine
        Me.TopSeparator = New DividerLine
        Me.Separator4 = New DividerLine
        Me.Separator3 = New DividerLine
        Me.Separator1 = New DividerLine
        Me.DropShadow = New ColorPanel
        Me.SuspendLayout()
        '
        'RenameTextBox
        '
        Me.RenameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.RenameTextBox.Location = New System.Drawing.Point(18, 44)
        Me.RenameTextBox.Multiline = True
        Me.RenameTextBox.Name = "__N0456"
        Me.RenameTextBox.Size = New System.Drawing.Size(211, 42)
        Me.RenameTextBox.TabIndex = 0
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.CancelButton.BackGroundControl(ImageResources.GetBitmapResource45())
        Me.CancelButton.Location = New System.Drawing.Point(148, 198)
        Me.CancelButton.Name = "cmd_File_CancelIt"
        Me.CancelButton.Size = New System.Drawing.Size(70, 28)
        Me.CancelButton.TabIndex = 2
        '
        'RenameButton
        '
        Me.RenameButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.RenameButton.BackGroundControl(ImageResources.GetBitmapResource44())
        Me.RenameButton.Location = New System.Drawing.Point(36, 198)
        Me.RenameButton.Name = "cmd_File_RenameIt"
        Me.RenameButton.Size = New System.Drawing.Size(70, 28)
        Me.RenameButton.TabIndex = 1
        '
        'Separator8
        '
        Me.Separator8.SetColorA(System.Drawing.SystemColors.ControlLight)
        Me.Separator8.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.Separator8.Location = New System.Drawing.Point(235, 109)
        Me.Separator8.Name = "Ctl__Separator2"
        Me.Separator8.SetSeparatorStyle(DividerLine.SeparatorStyle.Vertical)
        Me.Separator8.Size = New System.Drawing.Size(2, 79)
        Me.Separator8.TabIndex = 51
        '
        'TopButtonsSeparator
        '
        Me.TopButtonsSeparator.SetColorA(System.Drawing.SystemColors.ControlLight)
        Me.TopButtonsSeparator.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.TopButtonsSeparator.Location = New System.Drawing.Point(10, 189)
        Me.TopButtonsSeparator.Name = "ctl_Sep_TopButtons"
        Me.TopButtonsSeparator.SetSeparatorStyle(DividerLine.SeparatorStyle.Horizontal)
        Me.TopButtonsSeparator.Size = New System.Drawing.Size(227, 2)
        Me.TopButtonsSeparator.TabIndex = 50
        '
        'Separator6
        '
        Me.Separator6.SetColorA(System.Drawing.SystemColors.ControlDarkDark)
        Me.Separator6.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.Separator6.Location = New System.Drawing.Point(10, 109)
        Me.Separator6.Name = "Ctl__Separator4"
        Me.Separator6.SetSeparatorStyle(DividerLine.SeparatorStyle.Vertical)
        Me.Separator6.Size = New System.Drawing.Size(2, 79)
        Me.Separator6.TabIndex = 49
        '
        'BottomSeparator
        '
        Me.BottomSeparator.SetColorA(System.Drawing.SystemColors.ControlDarkDark)
        Me.BottomSeparator.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.BottomSeparator.Location = New System.Drawing.Point(10, 109)
        Me.BottomSeparator.Name = "sep_bottom"
        Me.BottomSeparator.SetSeparatorStyle(DividerLine.SeparatorStyle.Horizontal)
        Me.BottomSeparator.Size = New System.Drawing.Size(227, 2)
        Me.BottomSeparator.TabIndex = 48
        '
        'TopSeparator
        '
        Me.TopSeparator.SetColorA(System.Drawing.SystemColors.ControlLight)
        Me.TopSeparator.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.TopSeparator.Location = New System.Drawing.Point(10, 92)
        Me.TopSeparator.Name = "Ctl__Separator5"
        Me.TopSeparator.SetSeparatorStyle(DividerLine.SeparatorStyle.Horizontal)
        Me.TopSeparator.Size = New System.Drawing.Size(227, 2)
        Me.TopSeparator.TabIndex = 47
        '
        'Separator4
        '
        Me.Separator4.SetColorA(System.Drawing.SystemColors.ControlDarkDark)
        Me.Separator4.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.Separator4.Location = New System.Drawing.Point(10, 36)
        Me.Separator4.Name = "Ctl__Separator1"
        Me.Separator4.SetSeparatorStyle(DividerLine.SeparatorStyle.Vertical)
        Me.Separator4.Size = New System.Drawing.Size(2, 54)
        Me.Separator4.TabIndex = 46
        '
        'Separator3
        '
        Me.Separator3.SetColorA(System.Drawing.SystemColors.ControlLight)
        Me.Separator3.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.Separator3.Location = New System.Drawing.Point(235, 36)
        Me.Separator3.Name = "sep_Top"
        Me.Separator3.SetSeparatorStyle(DividerLine.SeparatorStyle.Vertical)
        Me.Separator3.Size = New System.Drawing.Size(2, 58)
        Me.Separator3.TabIndex = 45
        '
        'Separator1
        '
        Me.Separator1.SetColorA(System.Drawing.SystemColors.ControlDarkDark)
        Me.Separator1.SetColorB(System.Drawing.SystemColors.ControlDark)
        Me.Separator1.Location = New System.Drawing.Point(10, 36)
        Me.Separator1.Name = "Ctl__Separator7"
        Me.Separator1.SetSeparatorStyle(DividerLine.SeparatorStyle.Horizontal)
        Me.Separator1.Size = New System.Drawing.Size(227, 2)
        Me.Separator1.TabIndex = 44
        '
        'DropShadow
        '
        Me.DropShadow.BackColor = System.Drawing.Color.Silver
        Me.DropShadow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DropShadow.Location = New System.Drawing.Point(0, 0)
        Me.DropShadow.Name = "Ctl_DropShadow1"
        Me.DropShadow.Size = New System.Drawing.Size(247, 235)
        Me.DropShadow.TabIndex = 54
        '
        'RenameFilePanel
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Silver
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.RenameButton)
        Me.Controls.Add(Me.Separator8)
        Me.Controls.Add(Me.TopButtonsSeparator)
        Me.Controls.Add(Me.Separator6)
        Me.Controls.Add(Me.BottomSeparator)
        Me.Controls.Add(Me.TopSeparator)
        Me.Controls.Add(Me.Separator4)
        Me.Controls.Add(Me.Separator3)
        Me.Controls.Add(Me.Separator1)
        Me.Controls.Add(Me.RenameTextBox)
        Me.Controls.Add(Me.DropShadow)
        Me.Name = "ctl_Rename"
        Me.Size = New System.Drawing.Size(247, 235)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RenameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Separator4 As DividerLine
    Friend WithEvents Separator3 As DividerLine
    Friend WithEvents Separator1 As DividerLine
    Friend WithEvents TopSeparator As DividerLine
    Friend WithEvents Separator8 As DividerLine
    Friend WithEvents TopButtonsSeparator As DividerLine
    Friend WithEvents Separator6 As DividerLine
    Friend WithEvents BottomSeparator As DividerLine
    Friend WithEvents DropShadow As ColorPanel
    Friend WithEvents RenameButton As HoverButtonControl
    Friend WithEvents CancelButton As HoverButtonControl

End Class
