<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TopicEditorControl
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
        Me.txt_Topic = New System.Windows.Forms.TextBox
        Me.cmd_SaveIt = New HoverButtonControl
        Me.cmd_CancelIt = New HoverButtonControl
        Me.lbl_Topic = New System.Windows.Forms.Label
        Me.lbl_Key = New System.Windows.Forms.Label
        Me.Pan_AddTopic = New RoundedPanel
        Me.Pan_AddTopic.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctl_Sep_Top_Top
        '
        Me.ctl_Sep_Top_Top.Color_End = System.Drawing.Color.Black
        Me.ctl_Sep_Top_Top.Color_Start = System.Drawing.Color.Black
        Me.ctl_Sep_Top_Top.Location = New System.Drawing.Point(3, 25)
        Me.ctl_Sep_Top_Top.Name = "ctl_Sep_Top_Top"
        Me.ctl_Sep_Top_Top.Size = New System.Drawing.Size(255, 2)
        Me.ctl_Sep_Top_Top.TabIndex = 118
        '
        'txt_Topic
        '
        Me.txt_Topic.ForeColor = System.Drawing.Color.Black
        Me.txt_Topic.Location = New System.Drawing.Point(37, 32)
        Me.txt_Topic.Name = "txt_Topic"
        Me.txt_Topic.Size = New System.Drawing.Size(221, 20)
        Me.txt_Topic.TabIndex = 119
        '
        'cmd_SaveIt
        '
        Me.cmd_SaveIt.BackColor = System.Drawing.Color.Silver
        Me.cmd_SaveIt.ButtonImage = ImageResources.GetBitmapResource48()
        Me.cmd_SaveIt.Location = New System.Drawing.Point(17, 59)
        Me.cmd_SaveIt.Name = "cmd_SaveIt"
        Me.cmd_SaveIt.Size = New System.Drawing.Size(65, 27)
        Me.cmd_SaveIt.TabIndex = 120
        '
        'cmd_CancelIt
        '
        Me.cmd_CancelIt.BackColor = System.Drawing.Color.Gainsboro
        Me.cmd_CancelIt.ButtonImage = ImageResources.GetBitmapResource46()
        Me.cmd_CancelIt.Location = New System.Drawing.Point(181, 59)
        Me.cmd_CancelIt.Name = "cmd_CancelIt"
        Me.cmd_CancelIt.Size = New System.Drawing.Size(65, 27)
        Me.cmd_CancelIt.TabIndex = 121
        '
        'lbl_Topic
        '
        Me.lbl_Topic.AutoSize = True
        Me.lbl_Topic.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Topic.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Topic.ForeColor = System.Drawing.Color.Black
        Me.lbl_Topic.Location = New System.Drawing.Point(3, 33)
        Me.lbl_Topic.Name = "lbl_Topic"
        Me.lbl_Topic.Size = New System.Drawing.Size(45, 18)
        Me.lbl_Topic.TabIndex = 136
        Me.lbl_Topic.Text = "Topic :"
        Me.lbl_Topic.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Key
        '
        Me.lbl_Key.AutoSize = True
        Me.lbl_Key.BackColor = System.Drawing.Color.Black
        Me.lbl_Key.Location = New System.Drawing.Point(139, 16)
        Me.lbl_Key.Name = "lbl_Key"
        Me.lbl_Key.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Key.TabIndex = 137
        Me.lbl_Key.Visible = False
        '
        'Pan_AddTopic
        '
        Me.Pan_AddTopic.BackColor = System.Drawing.Color.DarkGray
        Me.Pan_AddTopic.Controls.Add(Me.lbl_Key)
        Me.Pan_AddTopic.Controls.Add(Me.lbl_Topic)
        Me.Pan_AddTopic.Controls.Add(Me.cmd_CancelIt)
        Me.Pan_AddTopic.Controls.Add(Me.cmd_SaveIt)
        Me.Pan_AddTopic.Controls.Add(Me.txt_Topic)
        Me.Pan_AddTopic.Controls.Add(Me.ctl_Sep_Top_Top)
        Me.Pan_AddTopic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_AddTopic.Location = New System.Drawing.Point(0, 0)
        Me.Pan_AddTopic.Name = "Pan_AddTopic"
        Me.Pan_AddTopic.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.Pan_AddTopic.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.Pan_AddTopic.GradientEnd = System.Drawing.Color.Silver
        Me.Pan_AddTopic.GradientStart = System.Drawing.Color.White
        Me.Pan_AddTopic.BackgroundImage = Nothing
        Me.Pan_AddTopic.ImageOffset = New System.Drawing.Point(4, 4)
        Me.Pan_AddTopic.CornerRadius = 1
        Me.Pan_AddTopic.GlowColor = System.Drawing.Color.Black
        Me.Pan_AddTopic.Size = New System.Drawing.Size(279, 90)
        Me.Pan_AddTopic.TabIndex = 138
        '
        'TopicEditorControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.Pan_AddTopic)
        Me.Name = "AddATopic"
        Me.Size = New System.Drawing.Size(279, 90)
        Me.Pan_AddTopic.ResumeLayout(False)
        Me.Pan_AddTopic.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ctl_Sep_Top_Top As DividerLine
    Friend WithEvents txt_Topic As System.Windows.Forms.TextBox
    Friend WithEvents cmd_SaveIt As HoverButtonControl
    Friend WithEvents cmd_CancelIt As HoverButtonControl
    Friend WithEvents lbl_Topic As System.Windows.Forms.Label
    Friend WithEvents lbl_Key As System.Windows.Forms.Label
    Friend WithEvents Pan_AddTopic As RoundedPanel

End Class
