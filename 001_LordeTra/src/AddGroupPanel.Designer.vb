<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddGroupPanel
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
        Me.pan_Add_Grp = New RoundedPanel
        Me.GetKeyLabel = New System.Windows.Forms.Label
        Me.GetGroupLabel = New System.Windows.Forms.Label
        Me.cmd_CancelIt = New HoverButtonControl
        Me.GetSaveButton = New HoverButtonControl
        Me.GetTopicBox = New System.Windows.Forms.TextBox
        Me.GetSeparator = New DividerLine
        Me.pan_Add_Grp.SuspendLayout()
        Me.SuspendLayout()
        '
        'pan_Add_Grp
        '
        Me.pan_Add_Grp.BackColor = System.Drawing.Color.DarkGray
        Me.pan_Add_Grp.Controls.Add(Me.GetKeyLabel)
        Me.pan_Add_Grp.Controls.Add(Me.GetGroupLabel)
        Me.pan_Add_Grp.Controls.Add(Me.cmd_CancelIt)
        Me.pan_Add_Grp.Controls.Add(Me.GetSaveButton)
        Me.pan_Add_Grp.Controls.Add(Me.GetTopicBox)
        Me.pan_Add_Grp.Controls.Add(Me.GetSeparator)
        Me.pan_Add_Grp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_Add_Grp.Location = New System.Drawing.Point(0, 0)
        Me.pan_Add_Grp.Name = "pan_Add_Grp"
        Me.pan_Add_Grp.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.pan_Add_Grp.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.pan_Add_Grp.GradientEnd = System.Drawing.Color.Silver
        Me.pan_Add_Grp.GradientStart = System.Drawing.Color.White
        Me.pan_Add_Grp.BackgroundImage = Nothing
        Me.pan_Add_Grp.ImageOffset = New System.Drawing.Point(4, 4)
        Me.pan_Add_Grp.CornerRadius = 1
        Me.pan_Add_Grp.GlowColor = System.Drawing.Color.Black
        Me.pan_Add_Grp.Size = New System.Drawing.Size(283, 97)
        Me.pan_Add_Grp.TabIndex = 139
        '
        'lbl_Key
        '
        Me.GetKeyLabel.AutoSize = True
        Me.GetKeyLabel.BackColor = System.Drawing.Color.Transparent
        Me.GetKeyLabel.Location = New System.Drawing.Point(139, 16)
        Me.GetKeyLabel.Name = "lbl_Key"
        Me.GetKeyLabel.Size = New System.Drawing.Size(0, 13)
        Me.GetKeyLabel.TabIndex = 137
        Me.GetKeyLabel.Visible = False
        '
        'lbl_Group
        '
        Me.GetGroupLabel.AutoSize = True
        Me.GetGroupLabel.BackColor = System.Drawing.Color.Transparent
        Me.GetGroupLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GetGroupLabel.ForeColor = System.Drawing.Color.Black
        Me.GetGroupLabel.Location = New System.Drawing.Point(3, 33)
        Me.GetGroupLabel.Name = "lbl_Group"
        Me.GetGroupLabel.Size = New System.Drawing.Size(50, 18)
        Me.GetGroupLabel.TabIndex = 136
        Me.GetGroupLabel.Text = "Topic:"
        Me.GetGroupLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmd_CancelIt
        '
        Me.cmd_CancelIt.BackColor = System.Drawing.Color.Transparent
        Me.cmd_CancelIt.ButtonImage = ImageResources.GetBitmapResource46()
        Me.cmd_CancelIt.Location = New System.Drawing.Point(169, 61)
        Me.cmd_CancelIt.Name = "cmd_CancelIt"
        Me.cmd_CancelIt.Size = New System.Drawing.Size(65, 27)
        Me.cmd_CancelIt.TabIndex = 121
        '
        'cmd_SaveIt
        '
        Me.GetSaveButton.BackColor = System.Drawing.Color.Transparent
        Me.GetSaveButton.ButtonImage = ImageResources.GetBitmapResource48()
        Me.GetSaveButton.Location = New System.Drawing.Point(37, 61)
        Me.GetSaveButton.Name = "cmd_SaveIt"
        Me.GetSaveButton.Size = New System.Drawing.Size(65, 27)
        Me.GetSaveButton.TabIndex = 120
        '
        'txt_Topic
        '
        Me.GetTopicBox.Location = New System.Drawing.Point(54, 32)
        Me.GetTopicBox.Name = "txt_Topic"
        Me.GetTopicBox.Size = New System.Drawing.Size(221, 20)
        Me.GetTopicBox.TabIndex = 119
        '
        'ctl_Sep_Top_Top
        '
        Me.GetSeparator.StartColor = System.Drawing.Color.Black
        Me.GetSeparator.EndColor = System.Drawing.Color.Black
        Me.GetSeparator.Location = New System.Drawing.Point(3, 25)
        Me.GetSeparator.Name = "ctl_Sep_Top_Top"
        Me.GetSeparator.Size = New System.Drawing.Size(272, 2)
        Me.GetSeparator.TabIndex = 118
        '
        'AddGroupPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pan_Add_Grp)
        Me.Name = "AddGroupPanel"
        Me.Size = New System.Drawing.Size(283, 97)
        Me.pan_Add_Grp.ResumeLayout(False)
        Me.pan_Add_Grp.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pan_Add_Grp As RoundedPanel
    Friend WithEvents GetKeyLabel As System.Windows.Forms.Label
    Friend WithEvents GetGroupLabel As System.Windows.Forms.Label
    Friend WithEvents cmd_CancelIt As HoverButtonControl
    Friend WithEvents GetSaveButton As HoverButtonControl
    Friend WithEvents GetTopicBox As System.Windows.Forms.TextBox
    Friend WithEvents GetSeparator As DividerLine

End Class
