<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageBar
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
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lbl_msg As System.Windows.Forms.Label
    Friend WithEvents ctl__Sep_Middle As DividerLine
    Friend WithEvents ctl_Sep_right As DividerLine
    Friend WithEvents ctl_sep_Bottom As DividerLine
    Friend WithEvents Ctl__Sep_Left As DividerLine
    Friend WithEvents ctl_Sep_Top_Top As DividerLine
    Friend WithEvents cmd1 As HoverButtonControl
    Friend WithEvents cmd2 As HoverButtonControl
    Friend WithEvents cmd3 As HoverButtonControl
    Friend WithEvents Pan_Msg As RoundedPanel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lbl_msg = New System.Windows.Forms.Label
        Me.cmd3 = New HoverButtonControl
        Me.cmd2 = New HoverButtonControl
        Me.cmd1 = New HoverButtonControl
        Me.ctl_Sep_Top_Top = New DividerLine
        Me.Ctl__Sep_Left = New DividerLine
        Me.ctl_sep_Bottom = New DividerLine
        Me.ctl_Sep_right = New DividerLine
        Me.ctl__Sep_Middle = New DividerLine
        Me.Pan_Msg = New RoundedPanel
        Me.Pan_Msg.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_msg
        '
        Me.lbl_msg.BackColor = System.Drawing.Color.Transparent
        Me.lbl_msg.Font = New System.Drawing.Font(StringTable.GetString(-1894314774), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_msg.ForeColor = System.Drawing.Color.Black
        Me.lbl_msg.Location = New System.Drawing.Point(15, 52)
        Me.lbl_msg.Name = StringTable.GetString(-1894301945)
        Me.lbl_msg.Size = New System.Drawing.Size(384, 56)
        Me.lbl_msg.TabIndex = 82
        Me.lbl_msg.Text = StringTable.GetString(-1894301835)
        '
        'cmd3
        '
        Me.cmd3.BackColor = System.Drawing.Color.Transparent
        Me.cmd3.BackGroundControl(ImageResources.GetBitmapResource108())
        Me.cmd3.Location = New System.Drawing.Point(153, 129)
        Me.cmd3.Name = StringTable.GetString(-1894301848)
        Me.cmd3.Size = New System.Drawing.Size(70, 28)
        Me.cmd3.TabIndex = 0
        '
        'cmd2
        '
        Me.cmd2.BackColor = System.Drawing.Color.Transparent
        Me.cmd2.BackGroundControl(ImageResources.GetBitmapResource106())
        Me.cmd2.Location = New System.Drawing.Point(243, 129)
        Me.cmd2.Name = StringTable.GetString(-1894301859)
        Me.cmd2.Size = New System.Drawing.Size(70, 28)
        Me.cmd2.TabIndex = 1
        '
        'cmd1
        '
        Me.cmd1.BackColor = System.Drawing.Color.Transparent
        Me.cmd1.BackGroundControl(ImageResources.GetBitmapResource105())
        Me.cmd1.Location = New System.Drawing.Point(337, 129)
        Me.cmd1.Name = StringTable.GetString(-1894301866)
        Me.cmd1.Size = New System.Drawing.Size(70, 28)
        Me.cmd1.TabIndex = 2
        '
        'ctl_Sep_Top_Top
        '
        Me.ctl_Sep_Top_Top.SetColorA(System.Drawing.Color.Transparent)
        Me.ctl_Sep_Top_Top.SetColorB(System.Drawing.Color.Black)
        Me.ctl_Sep_Top_Top.Location = New System.Drawing.Point(8, 30)
        Me.ctl_Sep_Top_Top.Name = StringTable.GetString(-1894316985)
        Me.ctl_Sep_Top_Top.Size = New System.Drawing.Size(399, 2)
        Me.ctl_Sep_Top_Top.TabIndex = 96
        '
        'Ctl__Sep_Left
        '
        Me.Ctl__Sep_Left.SetColorA(System.Drawing.Color.Transparent)
        Me.Ctl__Sep_Left.SetColorB(System.Drawing.Color.Transparent)
        Me.Ctl__Sep_Left.Location = New System.Drawing.Point(405, 43)
        Me.Ctl__Sep_Left.Name = StringTable.GetString(-1894309683)
        Me.Ctl__Sep_Left.SetSeparatorStyle(DividerLine.SeparatorStyle.Vertical)
        Me.Ctl__Sep_Left.Size = New System.Drawing.Size(2, 70)
        Me.Ctl__Sep_Left.TabIndex = 95
        '
        'ctl_sep_Bottom
        '
        Me.ctl_sep_Bottom.SetColorA(System.Drawing.Color.Transparent)
        Me.ctl_sep_Bottom.SetColorB(System.Drawing.Color.Black)
        Me.ctl_sep_Bottom.Location = New System.Drawing.Point(8, 111)
        Me.ctl_sep_Bottom.Name = StringTable.GetString(-1894301877)
        Me.ctl_sep_Bottom.Size = New System.Drawing.Size(399, 2)
        Me.ctl_sep_Bottom.TabIndex = 94
        '
        'ctl_Sep_right
        '
        Me.ctl_Sep_right.SetColorA(System.Drawing.Color.Transparent)
        Me.ctl_Sep_right.SetColorB(System.Drawing.Color.Transparent)
        Me.ctl_Sep_right.Location = New System.Drawing.Point(7, 43)
        Me.ctl_Sep_right.Name = StringTable.GetString(-1894303562)
        Me.ctl_Sep_right.SetSeparatorStyle(DividerLine.SeparatorStyle.Vertical)
        Me.ctl_Sep_right.Size = New System.Drawing.Size(2, 70)
        Me.ctl_Sep_right.TabIndex = 92
        '
        'ctl__Sep_Middle
        '
        Me.ctl__Sep_Middle.SetColorA(System.Drawing.Color.Transparent)
        Me.ctl__Sep_Middle.SetColorB(System.Drawing.Color.Transparent)
        Me.ctl__Sep_Middle.Location = New System.Drawing.Point(8, 43)
        Me.ctl__Sep_Middle.Name = StringTable.GetString(-1894309831)
        Me.ctl__Sep_Middle.Size = New System.Drawing.Size(399, 2)
        Me.ctl__Sep_Middle.TabIndex = 91
        '
        'Pan_Msg
        '
        Me.Pan_Msg.BackColor = System.Drawing.Color.Transparent
        Me.Pan_Msg.Controls.Add(Me.cmd3)
        Me.Pan_Msg.Controls.Add(Me.cmd2)
        Me.Pan_Msg.Controls.Add(Me.cmd1)
        Me.Pan_Msg.Controls.Add(Me.ctl_Sep_Top_Top)
        Me.Pan_Msg.Controls.Add(Me.Ctl__Sep_Left)
        Me.Pan_Msg.Controls.Add(Me.ctl_sep_Bottom)
        Me.Pan_Msg.Controls.Add(Me.ctl_Sep_right)
        Me.Pan_Msg.Controls.Add(Me.ctl__Sep_Middle)
        Me.Pan_Msg.Controls.Add(Me.lbl_msg)
        Me.Pan_Msg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Pan_Msg.Name = StringTable.GetString(-1894303582)
        Me.Pan_Msg.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.Pan_Msg.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.Pan_Msg.GradientEnd = System.Drawing.Color.Silver
        Me.Pan_Msg.GradientStart = System.Drawing.Color.White
        Me.Pan_Msg.BackgroundImage = Nothing
        Me.Pan_Msg.ImageOffset = New System.Drawing.Point(4, 4)
        Me.Pan_Msg.CornerRadius = 1
        Me.Pan_Msg.GlowColor = System.Drawing.Color.Black
        Me.Pan_Msg.Size = New System.Drawing.Size(421, 169)
        Me.Pan_Msg.TabIndex = 97
        '
        'MessageBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.Pan_Msg)
        Me.Name = StringTable.GetString(-1894303600)
        Me.Size = New System.Drawing.Size(421, 169)
        Me.Pan_Msg.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
