<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgramEditPanel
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
        Me.txt_Extension = New System.Windows.Forms.TextBox()
        Me.lbl_NoMatches = New System.Windows.Forms.Label()
        Me.lbl_openw1 = New System.Windows.Forms.Label()
        Me.lbl_openw2 = New System.Windows.Forms.Label()
        Me.txt_path = New System.Windows.Forms.TextBox()
        Me.cmd_Path = New System.Windows.Forms.Button()
        Me.chk_Active = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbx_ProgramName = New System.Windows.Forms.ComboBox()
        Me.cmd_CancelIt = New HoverButtonControl()
        Me.cmd_SaveIt = New HoverButtonControl()
        Me.ctl_Sep_Top_Top = New DividerLine()
        Me.Ctl_DropShadow1 = New ColorPanel()
        Me.SuspendLayout()
        '
        'txt_Extension
        '
        Me.txt_Extension.BackColor = System.Drawing.SystemColors.Window
        Me.txt_Extension.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Extension.Location = New System.Drawing.Point(5, 50)
        Me.txt_Extension.Name = "txt_Extension"
        Me.txt_Extension.Size = New System.Drawing.Size(70, 20)
        Me.txt_Extension.TabIndex = 116
        '
        'lbl_NoMatches
        '
        Me.lbl_NoMatches.AutoSize = True
        Me.lbl_NoMatches.BackColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.lbl_NoMatches.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NoMatches.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_NoMatches.Location = New System.Drawing.Point(4, 31)
        Me.lbl_NoMatches.Name = "lbl_NoMatches"
        Me.lbl_NoMatches.Size = New System.Drawing.Size(100, 18)
        Me.lbl_NoMatches.TabIndex = 120
        Me.lbl_NoMatches.Text = "File Extension"
        Me.lbl_NoMatches.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_openw1
        '
        Me.lbl_openw1.AutoSize = True
        Me.lbl_openw1.BackColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.lbl_openw1.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_openw1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_openw1.Location = New System.Drawing.Point(2, 73)
        Me.lbl_openw1.Name = "lbl_openw1"
        Me.lbl_openw1.Size = New System.Drawing.Size(110, 18)
        Me.lbl_openw1.TabIndex = 121
        Me.lbl_openw1.Text = "Program Name"
        Me.lbl_openw1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_openw2
        '
        Me.lbl_openw2.AutoSize = True
        Me.lbl_openw2.BackColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.lbl_openw2.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_openw2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_openw2.Location = New System.Drawing.Point(3, 114)
        Me.lbl_openw2.Name = "lbl_openw2"
        Me.lbl_openw2.Size = New System.Drawing.Size(112, 18)
        Me.lbl_openw2.TabIndex = 123
        Me.lbl_openw2.Text = "Complete Path"
        Me.lbl_openw2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_path
        '
        Me.txt_path.BackColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.txt_path.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.txt_path.Location = New System.Drawing.Point(6, 136)
        Me.txt_path.Name = "txt_path"
        Me.txt_path.ReadOnly = True
        Me.txt_path.Size = New System.Drawing.Size(236, 20)
        Me.txt_path.TabIndex = 124
        '
        'cmd_Path
        '
        Me.cmd_Path.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.cmd_Path.Image = ImageResources.GetBitmapResource120()
        Me.cmd_Path.Location = New System.Drawing.Point(249, 128)
        Me.cmd_Path.Name = "cmd_Path"
        Me.cmd_Path.Size = New System.Drawing.Size(33, 32)
        Me.cmd_Path.TabIndex = 125
        Me.cmd_Path.UseVisualStyleBackColor = True
        '
        'chk_Active
        '
        Me.chk_Active.AutoSize = True
        Me.chk_Active.BackColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.chk_Active.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_Active.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.chk_Active.Location = New System.Drawing.Point(7, 161)
        Me.chk_Active.Name = "chk_Active"
        Me.chk_Active.Size = New System.Drawing.Size(74, 22)
        Me.chk_Active.TabIndex = 126
        Me.chk_Active.Text = "Active"
        Me.chk_Active.UseVisualStyleBackColor = False
        '
        'cbx_ProgramName
        '
        Me.cbx_ProgramName.FormattingEnabled = True
        Me.cbx_ProgramName.Location = New System.Drawing.Point(3, 91)
        Me.cbx_ProgramName.Name = "cbx_ProgramName"
        Me.cbx_ProgramName.Size = New System.Drawing.Size(276, 21)
        Me.cbx_ProgramName.TabIndex = 130
        '
        'cmd_CancelIt
        '
        Me.cmd_CancelIt.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_CancelIt.SetButtonImage(ImageResources.GetBitmapResource46())
        Me.cmd_CancelIt.Location = New System.Drawing.Point(163, 192)
        Me.cmd_CancelIt.Name = "cmd_CancelIt"
        Me.cmd_CancelIt.Size = New System.Drawing.Size(65, 27)
        Me.cmd_CancelIt.TabIndex = 128
        '
        'cmd_SaveIt
        '
        Me.cmd_SaveIt.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_SaveIt.SetButtonImage(ImageResources.GetBitmapResource48())
        Me.cmd_SaveIt.Location = New System.Drawing.Point(55, 192)
        Me.cmd_SaveIt.Name = "cmd_SaveIt"
        Me.cmd_SaveIt.Size = New System.Drawing.Size(65, 27)
        Me.cmd_SaveIt.TabIndex = 127
        '
        'ctl_Sep_Top_Top
        '
        Me.ctl_Sep_Top_Top.SetColorA(System.Drawing.Color.Black)
        Me.ctl_Sep_Top_Top.SetColorB(System.Drawing.Color.Black)
        Me.ctl_Sep_Top_Top.Location = New System.Drawing.Point(0, 26)
        Me.ctl_Sep_Top_Top.Name = "ctl_Sep_Top_Top"
        Me.ctl_Sep_Top_Top.Size = New System.Drawing.Size(291, 2)
        Me.ctl_Sep_Top_Top.TabIndex = 115
        '
        'Ctl_DropShadow1
        '
        Me.Ctl_DropShadow1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Ctl_DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Ctl_DropShadow1.Location = New System.Drawing.Point(0, 0)
        Me.Ctl_DropShadow1.Name = "Ctl_DropShadow1"
        Me.Ctl_DropShadow1.Size = New System.Drawing.Size(297, 227)
        Me.Ctl_DropShadow1.TabIndex = 129
        '
        'ProgramEditPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbx_ProgramName)
        Me.Controls.Add(Me.cmd_CancelIt)
        Me.Controls.Add(Me.cmd_SaveIt)
        Me.Controls.Add(Me.chk_Active)
        Me.Controls.Add(Me.cmd_Path)
        Me.Controls.Add(Me.txt_path)
        Me.Controls.Add(Me.lbl_openw2)
        Me.Controls.Add(Me.lbl_openw1)
        Me.Controls.Add(Me.lbl_NoMatches)
        Me.Controls.Add(Me.txt_Extension)
        Me.Controls.Add(Me.ctl_Sep_Top_Top)
        Me.Controls.Add(Me.Ctl_DropShadow1)
        Me.Name = "ProgramEditPanel"
        Me.Size = New System.Drawing.Size(297, 227)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ctl_Sep_Top_Top As DividerLine
    Friend WithEvents txt_Extension As System.Windows.Forms.TextBox
    Friend WithEvents lbl_NoMatches As System.Windows.Forms.Label
    Friend WithEvents lbl_openw1 As System.Windows.Forms.Label
    Friend WithEvents lbl_openw2 As System.Windows.Forms.Label
    Friend WithEvents txt_path As System.Windows.Forms.TextBox
    Friend WithEvents cmd_Path As System.Windows.Forms.Button
    Friend WithEvents chk_Active As System.Windows.Forms.CheckBox
    Friend WithEvents cmd_SaveIt As HoverButtonControl
    Friend WithEvents cmd_CancelIt As HoverButtonControl
    Friend WithEvents Ctl_DropShadow1 As ColorPanel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cbx_ProgramName As System.Windows.Forms.ComboBox
End Class
