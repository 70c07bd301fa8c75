<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailOptionsControl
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
    Me.ctl_Sep_Top_Top = New DividerLine
    Me.lbl_NoMatches = New System.Windows.Forms.Label
    Me.lbl_emain3 = New System.Windows.Forms.Label
    Me.lbl_email2 = New System.Windows.Forms.Label
    Me.lbl_email1 = New System.Windows.Forms.Label
    Me.chk_SSL = New System.Windows.Forms.CheckBox
    Me.txt_PopServer = New System.Windows.Forms.TextBox
    Me.txt_eMail = New System.Windows.Forms.TextBox
    Me.txt_Password = New System.Windows.Forms.TextBox
    Me.txt_Port = New System.Windows.Forms.TextBox
    Me.lbl_email4 = New System.Windows.Forms.Label
    Me.num_Minutes = New System.Windows.Forms.NumericUpDown
    Me.lbl_email5 = New System.Windows.Forms.Label
    Me.cmd_Test = New System.Windows.Forms.Button
    Me.cmd_SaveIt = New HoverButtonControl
    Me.cmd_CancelIt = New HoverButtonControl
    Me.lbl_email6 = New System.Windows.Forms.Label
    Me.Pan_EmailOpt = New RoundedPanel
    CType(Me.num_Minutes, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Pan_EmailOpt.SuspendLayout()
    Me.SuspendLayout()
    '
    'ctl_Sep_Top_Top
    '
    Me.ctl_Sep_Top_Top.VerticalGradientBottom = System.Drawing.Color.Black
    Me.ctl_Sep_Top_Top.VerticalGradientTop = System.Drawing.Color.Black
    Me.ctl_Sep_Top_Top.Location = New System.Drawing.Point(4, 26)
    Me.ctl_Sep_Top_Top.Name = "ctl_Sep_Top_Top"
    Me.ctl_Sep_Top_Top.Size = New System.Drawing.Size(234, 2)
    Me.ctl_Sep_Top_Top.TabIndex = 116
    '
    'lbl_NoMatches
    '
    Me.lbl_NoMatches.AutoSize = True
    Me.lbl_NoMatches.BackColor = System.Drawing.Color.Transparent
    Me.lbl_NoMatches.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_NoMatches.ForeColor = System.Drawing.Color.Black
    Me.lbl_NoMatches.Location = New System.Drawing.Point(3, 31)
    Me.lbl_NoMatches.Name = "lbl_NoMatches"
    Me.lbl_NoMatches.Size = New System.Drawing.Size(76, 18)
    Me.lbl_NoMatches.TabIndex = 131
    Me.lbl_NoMatches.Text = "SMTP Email"
    Me.lbl_NoMatches.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lbl_emain3
    '
    Me.lbl_emain3.AutoSize = True
    Me.lbl_emain3.BackColor = System.Drawing.Color.Transparent
    Me.lbl_emain3.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_emain3.ForeColor = System.Drawing.Color.Black
    Me.lbl_emain3.Location = New System.Drawing.Point(32, 57)
    Me.lbl_emain3.Name = "lbl_emain3"
    Me.lbl_emain3.Size = New System.Drawing.Size(43, 18)
    Me.lbl_emain3.TabIndex = 132
    Me.lbl_emain3.Text = "E-Mail"
    Me.lbl_emain3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lbl_email2
    '
    Me.lbl_email2.AutoSize = True
    Me.lbl_email2.BackColor = System.Drawing.Color.Transparent
    Me.lbl_email2.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_email2.ForeColor = System.Drawing.Color.Black
    Me.lbl_email2.Location = New System.Drawing.Point(0, 81)
    Me.lbl_email2.Name = "lbl_email2"
    Me.lbl_email2.Size = New System.Drawing.Size(75, 18)
    Me.lbl_email2.TabIndex = 133
    Me.lbl_email2.Text = "Password"
    Me.lbl_email2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lbl_email1
    '
    Me.lbl_email1.AutoSize = True
    Me.lbl_email1.BackColor = System.Drawing.Color.Transparent
    Me.lbl_email1.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_email1.ForeColor = System.Drawing.Color.Black
    Me.lbl_email1.Location = New System.Drawing.Point(27, 104)
    Me.lbl_email1.Name = "lbl_email1"
    Me.lbl_email1.Size = New System.Drawing.Size(48, 18)
    Me.lbl_email1.TabIndex = 134
    Me.lbl_email1.Text = "Server"
    Me.lbl_email1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'chk_SSL
    '
    Me.chk_SSL.AutoSize = True
    Me.chk_SSL.BackColor = System.Drawing.Color.Transparent
    Me.chk_SSL.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chk_SSL.ForeColor = System.Drawing.Color.Black
    Me.chk_SSL.Location = New System.Drawing.Point(145, 103)
    Me.chk_SSL.Name = "chk_SSL"
    Me.chk_SSL.Size = New System.Drawing.Size(86, 22)
    Me.chk_SSL.TabIndex = 13
    Me.chk_SSL.Text = "Use SSL"
    Me.chk_SSL.UseVisualStyleBackColor = False
    '
    'txt_PopServer
    '
    Me.txt_PopServer.Location = New System.Drawing.Point(75, 31)
    Me.txt_PopServer.Name = "txt_PopServer"
    Me.txt_PopServer.Size = New System.Drawing.Size(159, 20)
    Me.txt_PopServer.TabIndex = 9
    '
    'txt_eMail
    '
    Me.txt_eMail.Location = New System.Drawing.Point(75, 56)
    Me.txt_eMail.Name = "txt_eMail"
    Me.txt_eMail.Size = New System.Drawing.Size(159, 20)
    Me.txt_eMail.TabIndex = 10
    '
    'txt_Password
    '
    Me.txt_Password.Location = New System.Drawing.Point(75, 80)
    Me.txt_Password.Name = "txt_Password"
    Me.txt_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.txt_Password.Size = New System.Drawing.Size(159, 20)
    Me.txt_Password.TabIndex = 11
    '
    'txt_Port
    '
    Me.txt_Port.Location = New System.Drawing.Point(75, 104)
    Me.txt_Port.Name = "txt_Port"
    Me.txt_Port.Size = New System.Drawing.Size(45, 20)
    Me.txt_Port.TabIndex = 12
    '
    'lbl_email4
    '
    Me.lbl_email4.AutoSize = True
    Me.lbl_email4.BackColor = System.Drawing.Color.Transparent
    Me.lbl_email4.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.lbl_email4.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_email4.ForeColor = System.Drawing.Color.Black
    Me.lbl_email4.Location = New System.Drawing.Point(1, 131)
    Me.lbl_email4.Name = "lbl_email4"
    Me.lbl_email4.Size = New System.Drawing.Size(92, 18)
    Me.lbl_email4.TabIndex = 135
    Me.lbl_email4.Text = "Test Interval"
    Me.lbl_email4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lbl_email4.Visible = False
    '
    'num_Minutes
    '
    Me.num_Minutes.Location = New System.Drawing.Point(97, 130)
    Me.num_Minutes.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
    Me.num_Minutes.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.num_Minutes.Name = "num_Minutes"
    Me.num_Minutes.Size = New System.Drawing.Size(47, 20)
    Me.num_Minutes.TabIndex = 14
    Me.num_Minutes.Value = New Decimal(New Integer() {2, 0, 0, 0})
    Me.num_Minutes.Visible = False
    '
    'lbl_email5
    '
    Me.lbl_email5.AutoSize = True
    Me.lbl_email5.BackColor = System.Drawing.Color.Transparent
    Me.lbl_email5.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_email5.ForeColor = System.Drawing.Color.Black
    Me.lbl_email5.Location = New System.Drawing.Point(143, 130)
    Me.lbl_email5.Name = "lbl_email5"
    Me.lbl_email5.Size = New System.Drawing.Size(32, 18)
    Me.lbl_email5.TabIndex = 137
    Me.lbl_email5.Text = "Min"
    Me.lbl_email5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lbl_email5.Visible = False
    '
    'cmd_Test
    '
    Me.cmd_Test.BackColor = System.Drawing.Color.Transparent
    Me.cmd_Test.BackgroundImage = ImageResources.GetBitmapResource110()
    Me.cmd_Test.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.cmd_Test.FlatAppearance.BorderSize = 0
    Me.cmd_Test.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.cmd_Test.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmd_Test.ForeColor = System.Drawing.SystemColors.Control
    Me.cmd_Test.Location = New System.Drawing.Point(177, 126)
    Me.cmd_Test.Name = "cmd_Test"
    Me.cmd_Test.Size = New System.Drawing.Size(57, 27)
    Me.cmd_Test.TabIndex = 0
    Me.cmd_Test.Text = "Test"
    Me.cmd_Test.UseVisualStyleBackColor = False
    '
    'cmd_SaveIt
    '
    Me.cmd_SaveIt.BackColor = System.Drawing.Color.Transparent
    Me.cmd_SaveIt.ButtonImage = ImageResources.GetBitmapResource48()
    Me.cmd_SaveIt.Location = New System.Drawing.Point(35, 159)
    Me.cmd_SaveIt.Name = "cmd_SaveIt"
    Me.cmd_SaveIt.Size = New System.Drawing.Size(65, 27)
    Me.cmd_SaveIt.TabIndex = 138
    '
    'cmd_CancelIt
    '
    Me.cmd_CancelIt.BackColor = System.Drawing.Color.Transparent
    Me.cmd_CancelIt.ButtonImage = ImageResources.GetBitmapResource46()
    Me.cmd_CancelIt.Location = New System.Drawing.Point(132, 159)
    Me.cmd_CancelIt.Name = "cmd_CancelIt"
    Me.cmd_CancelIt.Size = New System.Drawing.Size(65, 27)
    Me.cmd_CancelIt.TabIndex = 139
    '
    'lbl_email6
    '
    Me.lbl_email6.AutoSize = True
    Me.lbl_email6.BackColor = System.Drawing.Color.Transparent
    Me.lbl_email6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_email6.ForeColor = System.Drawing.Color.Black
    Me.lbl_email6.Location = New System.Drawing.Point(8, 182)
    Me.lbl_email6.Name = "lbl_email6"
    Me.lbl_email6.Size = New System.Drawing.Size(217, 45)
    Me.lbl_email6.TabIndex = 140
    Me.lbl_email6.Text = "In order to send e-mail, you must set up your email client, like Outlook to auto" & _
        "mate the process of e-mail sending."
    Me.lbl_email6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Pan_EmailOpt
    '
    Me.Pan_EmailOpt.BackColor = System.Drawing.Color.Transparent
    Me.Pan_EmailOpt.Controls.Add(Me.chk_SSL)
    Me.Pan_EmailOpt.Controls.Add(Me.txt_PopServer)
    Me.Pan_EmailOpt.Controls.Add(Me.txt_eMail)
    Me.Pan_EmailOpt.Controls.Add(Me.lbl_email1)
    Me.Pan_EmailOpt.Controls.Add(Me.lbl_email2)
    Me.Pan_EmailOpt.Controls.Add(Me.lbl_emain3)
    Me.Pan_EmailOpt.Controls.Add(Me.lbl_NoMatches)
    Me.Pan_EmailOpt.Controls.Add(Me.ctl_Sep_Top_Top)
    Me.Pan_EmailOpt.Controls.Add(Me.txt_Password)
    Me.Pan_EmailOpt.Controls.Add(Me.lbl_email4)
    Me.Pan_EmailOpt.Controls.Add(Me.txt_Port)
    Me.Pan_EmailOpt.Controls.Add(Me.num_Minutes)
    Me.Pan_EmailOpt.Controls.Add(Me.lbl_email5)
    Me.Pan_EmailOpt.Controls.Add(Me.cmd_Test)
    Me.Pan_EmailOpt.Controls.Add(Me.cmd_SaveIt)
    Me.Pan_EmailOpt.Controls.Add(Me.cmd_CancelIt)
    Me.Pan_EmailOpt.Controls.Add(Me.lbl_email6)
    Me.Pan_EmailOpt.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Pan_EmailOpt.Location = New System.Drawing.Point(0, 0)
    Me.Pan_EmailOpt.Name = "Pan_EmailOpt"
    Me.Pan_EmailOpt.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
    Me.Pan_EmailOpt.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
    Me.Pan_EmailOpt.GradientEnd = System.Drawing.Color.Silver
    Me.Pan_EmailOpt.GradientStart = System.Drawing.Color.White
    Me.Pan_EmailOpt.BackgroundImage = Nothing
    Me.Pan_EmailOpt.ImageOffset = New System.Drawing.Point(4, 4)
    Me.Pan_EmailOpt.CornerRadius = 1
    Me.Pan_EmailOpt.GlowColor = System.Drawing.Color.Black
    Me.Pan_EmailOpt.Size = New System.Drawing.Size(245, 236)
    Me.Pan_EmailOpt.TabIndex = 141
    '
    'EmailOptionsControl
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.BackColor = System.Drawing.Color.Transparent
    Me.Controls.Add(Me.Pan_EmailOpt)
    Me.DoubleBuffered = True
    Me.Name = "EmailOptionsControl"
    Me.Size = New System.Drawing.Size(245, 236)
    CType(Me.num_Minutes, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Pan_EmailOpt.ResumeLayout(False)
    Me.Pan_EmailOpt.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents ctl_Sep_Top_Top As DividerLine
  Friend WithEvents lbl_NoMatches As System.Windows.Forms.Label
  Friend WithEvents lbl_emain3 As System.Windows.Forms.Label
  Friend WithEvents lbl_email2 As System.Windows.Forms.Label
  Friend WithEvents lbl_email1 As System.Windows.Forms.Label
  Friend WithEvents chk_SSL As System.Windows.Forms.CheckBox
  Friend WithEvents txt_PopServer As System.Windows.Forms.TextBox
  Friend WithEvents txt_eMail As System.Windows.Forms.TextBox
  Friend WithEvents txt_Password As System.Windows.Forms.TextBox
  Friend WithEvents txt_Port As System.Windows.Forms.TextBox
  Friend WithEvents lbl_email4 As System.Windows.Forms.Label
  Friend WithEvents num_Minutes As System.Windows.Forms.NumericUpDown
  Friend WithEvents lbl_email5 As System.Windows.Forms.Label
  Private WithEvents cmd_Test As System.Windows.Forms.Button
  Friend WithEvents cmd_SaveIt As HoverButtonControl
  Friend WithEvents cmd_CancelIt As HoverButtonControl
  Friend WithEvents lbl_email6 As System.Windows.Forms.Label
  Friend WithEvents Pan_EmailOpt As RoundedPanel

End Class
