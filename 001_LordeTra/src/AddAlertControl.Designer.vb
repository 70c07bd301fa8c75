<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddAlertControl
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
        Me.lbl_topic = New System.Windows.Forms.Label
        Me.cbx_Topic = New System.Windows.Forms.ComboBox
        Me.txt_WebAddress = New System.Windows.Forms.TextBox
        Me.lbl_alert1 = New System.Windows.Forms.Label
        Me.txt_Description = New System.Windows.Forms.TextBox
        Me.lbl_NoMatches = New System.Windows.Forms.Label
        Me.num_Scan = New System.Windows.Forms.NumericUpDown
        Me.lblA1 = New System.Windows.Forms.Label
        Me.lblm3 = New System.Windows.Forms.Label
        Me.chk_Newswire = New System.Windows.Forms.CheckBox
        Me.chk_PopUp = New System.Windows.Forms.CheckBox
        Me.lblWarning = New System.Windows.Forms.Label
        Me.lbl_Key = New System.Windows.Forms.Label
        Me.chk_Idle = New System.Windows.Forms.CheckBox
        Me.chk_AlwaysDisplay = New System.Windows.Forms.CheckBox
        Me.cmd_TestURL = New HoverButtonControl
        Me.cmd_CancelIt = New HoverButtonControl
        Me.cmd_SaveIt = New HoverButtonControl
        Me.ctl_Sep_Top_Top = New DividerLine
        Me.Pan_AddAlert = New RoundedPanel
        CType(Me.num_Scan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_AddAlert.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_topic
        '
        Me.lbl_topic.AutoSize = True
        Me.lbl_topic.BackColor = System.Drawing.Color.Transparent
        Me.lbl_topic.Font = New System.Drawing.Font("Trebuchet MS", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_topic.ForeColor = System.Drawing.Color.Black
        Me.lbl_topic.Location = New System.Drawing.Point(169, 89)
        Me.lbl_topic.Name = "lbl_topic"
        Me.lbl_topic.Size = New System.Drawing.Size(45, 18)
        Me.lbl_topic.TabIndex = 145
        Me.lbl_topic.Text = "Topic:"
        Me.lbl_topic.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbx_Topic
        '
        Me.cbx_Topic.ForeColor = System.Drawing.Color.Black
        Me.cbx_Topic.FormattingEnabled = True
        Me.cbx_Topic.Location = New System.Drawing.Point(220, 85)
        Me.cbx_Topic.Name = "cbx_Topic"
        Me.cbx_Topic.Size = New System.Drawing.Size(174, 21)
        Me.cbx_Topic.TabIndex = 144
        '
        'txt_WebAddress
        '
        Me.txt_WebAddress.ForeColor = System.Drawing.Color.Black
        Me.txt_WebAddress.Location = New System.Drawing.Point(82, 61)
        Me.txt_WebAddress.Name = "txt_WebAddress"
        Me.txt_WebAddress.Size = New System.Drawing.Size(312, 20)
        Me.txt_WebAddress.TabIndex = 140
        '
        'lbl_alert1
        '
        Me.lbl_alert1.AutoSize = True
        Me.lbl_alert1.BackColor = System.Drawing.Color.Transparent
        Me.lbl_alert1.Font = New System.Drawing.Font("Trebuchet MS", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_alert1.ForeColor = System.Drawing.Color.Black
        Me.lbl_alert1.Location = New System.Drawing.Point(2, 62)
        Me.lbl_alert1.Name = "lbl_alert1"
        Me.lbl_alert1.Size = New System.Drawing.Size(96, 18)
        Me.lbl_alert1.TabIndex = 143
        Me.lbl_alert1.Text = "Web Address:"
        Me.lbl_alert1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Description
        '
        Me.txt_Description.ForeColor = System.Drawing.Color.Black
        Me.txt_Description.Location = New System.Drawing.Point(82, 35)
        Me.txt_Description.Name = "txt_Description"
        Me.txt_Description.Size = New System.Drawing.Size(312, 20)
        Me.txt_Description.TabIndex = 139
        '
        'lbl_NoMatches
        '
        Me.lbl_NoMatches.AutoSize = True
        Me.lbl_NoMatches.BackColor = System.Drawing.Color.Transparent
        Me.lbl_NoMatches.Font = New System.Drawing.Font("Trebuchet MS", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NoMatches.ForeColor = System.Drawing.Color.Black
        Me.lbl_NoMatches.Location = New System.Drawing.Point(2, 36)
        Me.lbl_NoMatches.Name = "lbl_NoMatches"
        Me.lbl_NoMatches.Size = New System.Drawing.Size(103, 18)
        Me.lbl_NoMatches.TabIndex = 142
        Me.lbl_NoMatches.Text = "Description:"
        Me.lbl_NoMatches.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'num_Scan
        '
        Me.num_Scan.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_Scan.ForeColor = System.Drawing.Color.Black
        Me.num_Scan.Location = New System.Drawing.Point(287, 110)
        Me.num_Scan.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.num_Scan.Name = "num_Scan"
        Me.num_Scan.Size = New System.Drawing.Size(47, 22)
        Me.num_Scan.TabIndex = 148
        Me.num_Scan.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'lblA1
        '
        Me.lblA1.AutoSize = True
        Me.lblA1.BackColor = System.Drawing.Color.Transparent
        Me.lblA1.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblA1.ForeColor = System.Drawing.Color.Black
        Me.lblA1.Location = New System.Drawing.Point(213, 112)
        Me.lblA1.Name = "lblA1"
        Me.lblA1.Size = New System.Drawing.Size(76, 16)
        Me.lblA1.TabIndex = 149
        Me.lblA1.Text = "Check Every"
        Me.lblA1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblm3
        '
        Me.lblm3.AutoSize = True
        Me.lblm3.BackColor = System.Drawing.Color.Transparent
        Me.lblm3.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblm3.ForeColor = System.Drawing.Color.Black
        Me.lblm3.Location = New System.Drawing.Point(340, 112)
        Me.lblm3.Name = "lblm3"
        Me.lblm3.Size = New System.Drawing.Size(54, 16)
        Me.lblm3.TabIndex = 150
        Me.lblm3.Text = "Minutes"
        Me.lblm3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk_Newswire
        '
        Me.chk_Newswire.AutoSize = True
        Me.chk_Newswire.BackColor = System.Drawing.Color.Transparent
        Me.chk_Newswire.Font = New System.Drawing.Font("Trebuchet MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_Newswire.ForeColor = System.Drawing.Color.Black
        Me.chk_Newswire.Location = New System.Drawing.Point(5, 88)
        Me.chk_Newswire.Name = "chk_Newswire"
        Me.chk_Newswire.Size = New System.Drawing.Size(117, 19)
        Me.chk_Newswire.TabIndex = 151
        Me.chk_Newswire.Text = "Anchor Newswire"
        Me.chk_Newswire.UseVisualStyleBackColor = False
        '
        'chk_PopUp
        '
        Me.chk_PopUp.AutoSize = True
        Me.chk_PopUp.BackColor = System.Drawing.Color.Transparent
        Me.chk_PopUp.Font = New System.Drawing.Font("Trebuchet MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_PopUp.ForeColor = System.Drawing.Color.Black
        Me.chk_PopUp.Location = New System.Drawing.Point(5, 109)
        Me.chk_PopUp.Name = "chk_PopUp"
        Me.chk_PopUp.Size = New System.Drawing.Size(95, 19)
        Me.chk_PopUp.TabIndex = 152
        Me.chk_PopUp.Text = "PopUp Results"
        Me.chk_PopUp.UseVisualStyleBackColor = False
        '
        'lblWarning
        '
        Me.lblWarning.AutoSize = True
        Me.lblWarning.BackColor = System.Drawing.Color.Transparent
        Me.lblWarning.ForeColor = System.Drawing.Color.Black
        Me.lblWarning.Location = New System.Drawing.Point(12, 209)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(382, 13)
        Me.lblWarning.TabIndex = 153
        Me.lblWarning.Text = "Attention: In order to preserve valuable resources, a limited number of web pages" & _
            " can be watched."
        '
        'lbl_Key
        '
        Me.lbl_Key.AutoSize = True
        Me.lbl_Key.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Key.ForeColor = System.Drawing.Color.Black
        Me.lbl_Key.Location = New System.Drawing.Point(206, 111)
        Me.lbl_Key.Name = "lbl_Key"
        Me.lbl_Key.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Key.TabIndex = 154
        Me.lbl_Key.Visible = False
        '
        'chk_Idle
        '
        Me.chk_Idle.AutoSize = True
        Me.chk_Idle.BackColor = System.Drawing.Color.Transparent
        Me.chk_Idle.Font = New System.Drawing.Font("Trebuchet MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_Idle.ForeColor = System.Drawing.Color.Black
        Me.chk_Idle.Location = New System.Drawing.Point(5, 148)
        Me.chk_Idle.Name = "chk_Idle"
        Me.chk_Idle.Size = New System.Drawing.Size(67, 19)
        Me.chk_Idle.TabIndex = 156
        Me.chk_Idle.Text = "When Idle"
        Me.chk_Idle.UseVisualStyleBackColor = False
        '
        'chk_AlwaysDisplay
        '
        Me.chk_AlwaysDisplay.AutoSize = True
        Me.chk_AlwaysDisplay.BackColor = System.Drawing.Color.Transparent
        Me.chk_AlwaysDisplay.Font = New System.Drawing.Font("Trebuchet MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_AlwaysDisplay.ForeColor = System.Drawing.Color.Black
        Me.chk_AlwaysDisplay.Location = New System.Drawing.Point(21, 129)
        Me.chk_AlwaysDisplay.Name = "chk_AlwaysDisplay"
        Me.chk_AlwaysDisplay.Size = New System.Drawing.Size(204, 19)
        Me.chk_AlwaysDisplay.TabIndex = 157
        Me.chk_AlwaysDisplay.Text = "Make Page Idle Only (No Alert Needed)"
        Me.chk_AlwaysDisplay.UseVisualStyleBackColor = False
        '
        'cmd_TestURL
        '
        Me.cmd_TestURL.BackColor = System.Drawing.Color.Transparent
        Me.cmd_TestURL.BackGroundControl(ImageResources.GetBitmapResource51())
        Me.cmd_TestURL.Location = New System.Drawing.Point(149, 178)
        Me.cmd_TestURL.Name = "cmd_TestURL"
        Me.cmd_TestURL.Size = New System.Drawing.Size(65, 27)
        Me.cmd_TestURL.TabIndex = 155
        '
        'cmd_CancelIt
        '
        Me.cmd_CancelIt.BackColor = System.Drawing.Color.Transparent
        Me.cmd_CancelIt.BackGroundControl(ImageResources.GetBitmapResource46())
        Me.cmd_CancelIt.Location = New System.Drawing.Point(256, 178)
        Me.cmd_CancelIt.Name = "cmd_CancelIt"
        Me.cmd_CancelIt.Size = New System.Drawing.Size(65, 27)
        Me.cmd_CancelIt.TabIndex = 147
        '
        'cmd_SaveIt
        '
        Me.cmd_SaveIt.BackColor = System.Drawing.Color.Transparent
        Me.cmd_SaveIt.BackGroundControl(ImageResources.GetBitmapResource48())
        Me.cmd_SaveIt.Location = New System.Drawing.Point(40, 178)
        Me.cmd_SaveIt.Name = "cmd_SaveIt"
        Me.cmd_SaveIt.Size = New System.Drawing.Size(65, 27)
        Me.cmd_SaveIt.TabIndex = 146
        '
        'ctl_Sep_Top_Top
        '
        Me.ctl_Sep_Top_Top.SetColorA(System.Drawing.Color.Transparent)
        Me.ctl_Sep_Top_Top.SetColorB(System.Drawing.Color.Black)
        Me.ctl_Sep_Top_Top.Location = New System.Drawing.Point(3, 27)
        Me.ctl_Sep_Top_Top.Name = "ctl_Sep_Top_Top"
        Me.ctl_Sep_Top_Top.Size = New System.Drawing.Size(400, 2)
        Me.ctl_Sep_Top_Top.TabIndex = 136
        '
        'Pan_AddAlert
        '
        Me.Pan_AddAlert.BackColor = System.Drawing.Color.DarkGray
        Me.Pan_AddAlert.Controls.Add(Me.chk_Idle)
        Me.Pan_AddAlert.Controls.Add(Me.cmd_TestURL)
        Me.Pan_AddAlert.Controls.Add(Me.lbl_Key)
        Me.Pan_AddAlert.Controls.Add(Me.lblWarning)
        Me.Pan_AddAlert.Controls.Add(Me.chk_PopUp)
        Me.Pan_AddAlert.Controls.Add(Me.chk_Newswire)
        Me.Pan_AddAlert.Controls.Add(Me.lblm3)
        Me.Pan_AddAlert.Controls.Add(Me.lblA1)
        Me.Pan_AddAlert.Controls.Add(Me.num_Scan)
        Me.Pan_AddAlert.Controls.Add(Me.cmd_CancelIt)
        Me.Pan_AddAlert.Controls.Add(Me.cmd_SaveIt)
        Me.Pan_AddAlert.Controls.Add(Me.lbl_topic)
        Me.Pan_AddAlert.Controls.Add(Me.cbx_Topic)
        Me.Pan_AddAlert.Controls.Add(Me.txt_WebAddress)
        Me.Pan_AddAlert.Controls.Add(Me.lbl_alert1)
        Me.Pan_AddAlert.Controls.Add(Me.txt_Description)
        Me.Pan_AddAlert.Controls.Add(Me.lbl_NoMatches)
        Me.Pan_AddAlert.Controls.Add(Me.ctl_Sep_Top_Top)
        Me.Pan_AddAlert.Controls.Add(Me.chk_AlwaysDisplay)
        Me.Pan_AddAlert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_AddAlert.Location = New System.Drawing.Point(0, 0)
        Me.Pan_AddAlert.Name = "Pan_AddAlert"
        Me.Pan_AddAlert.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.Pan_AddAlert.BorderColor = System.Drawing.Color.Transparent
        Me.Pan_AddAlert.GradientEnd = System.Drawing.Color.Silver
        Me.Pan_AddAlert.GradientStart = System.Drawing.Color.White
        Me.Pan_AddAlert.BackgroundImage = Nothing
        Me.Pan_AddAlert.ImageOffset = New System.Drawing.Point(4, 4)
        Me.Pan_AddAlert.CornerRadius = 1
        Me.Pan_AddAlert.GlowColor = System.Drawing.Color.Black
        Me.Pan_AddAlert.Size = New System.Drawing.Size(413, 235)
        Me.Pan_AddAlert.TabIndex = 158
        '
        'AddAlertControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.Pan_AddAlert)
        Me.Name = "go"
        Me.Size = New System.Drawing.Size(413, 235)
        CType(Me.num_Scan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_AddAlert.ResumeLayout(False)
        Me.Pan_AddAlert.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ctl_Sep_Top_Top As DividerLine
    Friend WithEvents lbl_topic As System.Windows.Forms.Label
    Friend WithEvents cbx_Topic As System.Windows.Forms.ComboBox
    Friend WithEvents txt_WebAddress As System.Windows.Forms.TextBox
    Friend WithEvents lbl_alert1 As System.Windows.Forms.Label
    Friend WithEvents txt_Description As System.Windows.Forms.TextBox
    Friend WithEvents lbl_NoMatches As System.Windows.Forms.Label
    Friend WithEvents cmd_CancelIt As HoverButtonControl
    Friend WithEvents cmd_SaveIt As HoverButtonControl
    Friend WithEvents num_Scan As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblA1 As System.Windows.Forms.Label
    Friend WithEvents lblm3 As System.Windows.Forms.Label
    Friend WithEvents chk_Newswire As System.Windows.Forms.CheckBox
    Friend WithEvents chk_PopUp As System.Windows.Forms.CheckBox
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents lbl_Key As System.Windows.Forms.Label
    Friend WithEvents cmd_TestURL As HoverButtonControl
    Friend WithEvents chk_Idle As System.Windows.Forms.CheckBox
    Friend WithEvents chk_AlwaysDisplay As System.Windows.Forms.CheckBox
    Friend WithEvents Pan_AddAlert As RoundedPanel

End Class
