<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MouseSpeedOptions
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
        Me.tb_Mouse_Speed = New System.Windows.Forms.TrackBar()
        Me.lbl_hover2 = New System.Windows.Forms.Label()
        Me.lbl_hover1 = New System.Windows.Forms.Label()
        Me.ctl_Sep_Top_Top = New DividerLine()
        Me.ctl__DropShadow1 = New ColorPanel()
        CType(Me.tb_Mouse_Speed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tb_Mouse_Speed
        '
        Me.tb_Mouse_Speed.AutoSize = False
        Me.tb_Mouse_Speed.BackColor = System.Drawing.Color.FromArgb(CType(CType(95, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.tb_Mouse_Speed.LargeChange = 1000
        Me.tb_Mouse_Speed.Location = New System.Drawing.Point(7, 36)
        Me.tb_Mouse_Speed.Maximum = 500
        Me.tb_Mouse_Speed.Minimum = 1
        Me.tb_Mouse_Speed.Name = "tb_Mouse_Speed"
        Me.tb_Mouse_Speed.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tb_Mouse_Speed.Size = New System.Drawing.Size(291, 23)
        Me.tb_Mouse_Speed.SmallChange = 250
        Me.tb_Mouse_Speed.TabIndex = 0
        Me.tb_Mouse_Speed.TickStyle = System.Windows.Forms.TickStyle.None
        Me.tb_Mouse_Speed.Value = 1
        '
        'lbl_hover2
        '
        Me.lbl_hover2.AutoSize = True
        Me.lbl_hover2.BackColor = System.Drawing.Color.FromArgb(CType(CType(95, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lbl_hover2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_hover2.Location = New System.Drawing.Point(261, 23)
        Me.lbl_hover2.Name = "lbl_hover2"
        Me.lbl_hover2.Size = New System.Drawing.Size(36, 13)
        Me.lbl_hover2.TabIndex = 101
        Me.lbl_hover2.Text = "Slow"
        '
        'lbl_hover1
        '
        Me.lbl_hover1.AutoSize = True
        Me.lbl_hover1.BackColor = System.Drawing.Color.FromArgb(CType(CType(95, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lbl_hover1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_hover1.Location = New System.Drawing.Point(5, 23)
        Me.lbl_hover1.Name = "lbl_hover1"
        Me.lbl_hover1.Size = New System.Drawing.Size(39, 13)
        Me.lbl_hover1.TabIndex = 102
        Me.lbl_hover1.Text = "Quick"
        '
        'ctl_Sep_Top_Top
        '
        Me.ctl_Sep_Top_Top.BackColor1 = System.Drawing.Color.Black
        Me.ctl_Sep_Top_Top.BackColor2 = System.Drawing.Color.Black
        Me.ctl_Sep_Top_Top.Location = New System.Drawing.Point(3, 21)
        Me.ctl_Sep_Top_Top.Name = "ctl_Sep_Top_Top"
        Me.ctl_Sep_Top_Top.Size = New System.Drawing.Size(296, 2)
        Me.ctl_Sep_Top_Top.TabIndex = 99
        '
        'ctl__DropShadow1
        '
        Me.ctl__DropShadow1.BackColor = System.Drawing.Color.Gray
        Me.ctl__DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctl__DropShadow1.Location = New System.Drawing.Point(0, 0)
        Me.ctl__DropShadow1.Name = "ctl__DropShadow1"
        Me.ctl__DropShadow1.Size = New System.Drawing.Size(308, 67)
        Me.ctl__DropShadow1.TabIndex = 2
        '
        'MainFooter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lbl_hover1)
        Me.Controls.Add(Me.lbl_hover2)
        Me.Controls.Add(Me.tb_Mouse_Speed)
        Me.Controls.Add(Me.ctl_Sep_Top_Top)
        Me.Controls.Add(Me.ctl__DropShadow1)
        Me.Name = "MainFooter"
        Me.Size = New System.Drawing.Size(308, 67)
        CType(Me.tb_Mouse_Speed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ctl__DropShadow1 As ColorPanel
    Friend WithEvents ctl_Sep_Top_Top As DividerLine
    Friend WithEvents tb_Mouse_Speed As System.Windows.Forms.TrackBar
    Friend WithEvents lbl_hover2 As System.Windows.Forms.Label
    Friend WithEvents lbl_hover1 As System.Windows.Forms.Label

End Class
