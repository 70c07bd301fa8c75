<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BookmarkEditor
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
        Me.lbl_NoMatches = New System.Windows.Forms.Label
        Me.txt_Description = New System.Windows.Forms.TextBox
        Me.lbl_addbok1 = New System.Windows.Forms.Label
        Me.txt_WebAddress = New System.Windows.Forms.TextBox
        Me.cmd_SaveIt = New HoverButtonControl
        Me.cmd_CancelIt = New HoverButtonControl
        Me.lbl_Key = New System.Windows.Forms.Label
        Me.cbx_Topic = New System.Windows.Forms.ComboBox
        Me.lbl_topic = New System.Windows.Forms.Label
        Me.cmd_TestURL = New HoverButtonControl
        Me.pan_AddBookmark = New RoundedPanel
        Me.ctl_Sep_Top_Top = New DividerLine
        Me.pan_AddBookmark.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_NoMatches
        '
        Me.lbl_NoMatches.AutoSize = True
        Me.lbl_NoMatches.BackColor = System.Drawing.Color.Transparent
        Me.lbl_NoMatches.Font = New System.Drawing.Font("Arial Rounded MT Bold", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NoMatches.ForeColor = System.Drawing.Color.Black
        Me.lbl_NoMatches.Location = New System.Drawing.Point(3, 38)
        Me.lbl_NoMatches.Name = "lbl_NoMatches"
        Me.lbl_NoMatches.Size = New System.Drawing.Size(103, 18)
        Me.lbl_NoMatches.TabIndex = 132
        Me.lbl_NoMatches.Text = "Description:"
        Me.lbl_NoMatches.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Description
        '
        Me.txt_Description.ForeColor = System.Drawing.Color.Black
        Me.txt_Description.Location = New System.Drawing.Point(83, 37)
        Me.txt_Description.Name = "txt_Description"
        Me.txt_Description.Size = New System.Drawing.Size(312, 20)
        Me.txt_Description.TabIndex = 0
        '
        'lbl_addbok1
        '
        Me.lbl_addbok1.AutoSize = True
        Me.lbl_addbok1.BackColor = System.Drawing.Color.Transparent
        Me.lbl_addbok1.Font = New System.Drawing.Font("Arial Rounded MT Bold", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_addbok1.ForeColor = System.Drawing.Color.Black
        Me.lbl_addbok1.Location = New System.Drawing.Point(3, 64)
        Me.lbl_addbok1.Name = "lbl_addbok1"
        Me.lbl_addbok1.Size = New System.Drawing.Size(96, 18)
        Me.lbl_addbok1.TabIndex = 135
        Me.lbl_addbok1.Text = "Web Address:"
        Me.lbl_addbok1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_WebAddress
        '
        Me.txt_WebAddress.ForeColor = System.Drawing.Color.Black
        Me.txt_WebAddress.Location = New System.Drawing.Point(83, 63)
        Me.txt_WebAddress.Name = "txt_WebAddress"
        Me.txt_WebAddress.Size = New System.Drawing.Size(312, 20)
        Me.txt_WebAddress.TabIndex = 1
        '
        'cmd_SaveIt
        '
        Me.cmd_SaveIt.BackColor = System.Drawing.Color.Silver
        Me.cmd_SaveIt.Image = ImageResources.GetBitmapResource48()
        Me.cmd_SaveIt.Location = New System.Drawing.Point(34, 124)
        Me.cmd_SaveIt.Name = "cmd_SaveIt"
        Me.cmd_SaveIt.Size = New System.Drawing.Size(65, 27)
        Me.cmd_SaveIt.TabIndex = 3
        '
        'cmd_CancelIt
        '
        Me.cmd_CancelIt.BackColor = System.Drawing.Color.Gainsboro
        Me.cmd_CancelIt.Image = ImageResources.GetBitmapResource46()
        Me.cmd_CancelIt.Location = New System.Drawing.Point(260, 124)
        Me.cmd_CancelIt.Name = "cmd_CancelIt"
        Me.cmd_CancelIt.Size = New System.Drawing.Size(65, 27)
        Me.cmd_CancelIt.TabIndex = 4
        '
        'lbl_Key
        '
        Me.lbl_Key.AutoSize = True
        Me.lbl_Key.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Key.ForeColor = System.Drawing.Color.Black
        Me.lbl_Key.Location = New System.Drawing.Point(21, 86)
        Me.lbl_Key.Name = "lbl_Key"
        Me.lbl_Key.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Key.TabIndex = 136
        Me.lbl_Key.Visible = False
        '
        'cbx_Topic
        '
        Me.cbx_Topic.ForeColor = System.Drawing.Color.Black
        Me.cbx_Topic.FormattingEnabled = True
        Me.cbx_Topic.Location = New System.Drawing.Point(221, 87)
        Me.cbx_Topic.Name = "cbx_Topic"
        Me.cbx_Topic.Size = New System.Drawing.Size(174, 21)
        Me.cbx_Topic.TabIndex = 137
        '
        'lbl_topic
        '
        Me.lbl_topic.AutoSize = True
        Me.lbl_topic.BackColor = System.Drawing.Color.Transparent
        Me.lbl_topic.Font = New System.Drawing.Font("Arial Rounded MT Bold", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_topic.ForeColor = System.Drawing.Color.Black
        Me.lbl_topic.Location = New System.Drawing.Point(170, 91)
        Me.lbl_topic.Name = "lbl_topic"
        Me.lbl_topic.Size = New System.Drawing.Size(45, 18)
        Me.lbl_topic.TabIndex = 138
        Me.lbl_topic.Text = "Topic"
        Me.lbl_topic.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmd_TestURL
        '
        Me.cmd_TestURL.BackColor = System.Drawing.Color.Transparent
        Me.cmd_TestURL.ForeColor = System.Drawing.Color.Gainsboro
        Me.cmd_TestURL.Image = ImageResources.GetBitmapResource51()
        Me.cmd_TestURL.Location = New System.Drawing.Point(150, 124)
        Me.cmd_TestURL.Name = "cmd_TestURL"
        Me.cmd_TestURL.Size = New System.Drawing.Size(65, 27)
        Me.cmd_TestURL.TabIndex = 139
        '
        'pan_AddBookmark
        '
        Me.pan_AddBookmark.BackColor = System.Drawing.Color.DimGray
        Me.pan_AddBookmark.Controls.Add(Me.ctl_Sep_Top_Top)
        Me.pan_AddBookmark.Controls.Add(Me.lbl_NoMatches)
        Me.pan_AddBookmark.Controls.Add(Me.txt_Description)
        Me.pan_AddBookmark.Controls.Add(Me.cmd_TestURL)
        Me.pan_AddBookmark.Controls.Add(Me.lbl_addbok1)
        Me.pan_AddBookmark.Controls.Add(Me.txt_WebAddress)
        Me.pan_AddBookmark.Controls.Add(Me.cmd_SaveIt)
        Me.pan_AddBookmark.Controls.Add(Me.cmd_CancelIt)
        Me.pan_AddBookmark.Controls.Add(Me.lbl_Key)
        Me.pan_AddBookmark.Controls.Add(Me.cbx_Topic)
        Me.pan_AddBookmark.Controls.Add(Me.lbl_topic)
        Me.pan_AddBookmark.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_AddBookmark.Location = New System.Drawing.Point(0, 0)
        Me.pan_AddBookmark.Name = "pan_AddBookmark"
        Me.pan_AddBookmark.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.pan_AddBookmark.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.pan_AddBookmark.GradientEnd = System.Drawing.Color.Silver
        Me.pan_AddBookmark.GradientStart = System.Drawing.Color.White
        Me.pan_AddBookmark.BackgroundImage = Nothing
        Me.pan_AddBookmark.ImageOffset = New System.Drawing.Point(4, 4)
        Me.pan_AddBookmark.CornerRadius = 1
        Me.pan_AddBookmark.GlowColor = System.Drawing.Color.Black
        Me.pan_AddBookmark.Size = New System.Drawing.Size(406, 166)
        Me.pan_AddBookmark.TabIndex = 140
        '
        'ctl_Sep_Top_Top
        '
        Me.ctl_Sep_Top_Top.LineBackColor = System.Drawing.Color.Transparent
        Me.ctl_Sep_Top_Top.LineForeColor = System.Drawing.Color.Black
        Me.ctl_Sep_Top_Top.Location = New System.Drawing.Point(3, 29)
        Me.ctl_Sep_Top_Top.Name = "ctl_Sep_Top_Top"
        Me.ctl_Sep_Top_Top.Size = New System.Drawing.Size(397, 2)
        Me.ctl_Sep_Top_Top.TabIndex = 140
        '
        'BookmarkEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pan_AddBookmark)
        Me.Name = "BookmarkEditor"
        Me.Size = New System.Drawing.Size(406, 166)
        Me.pan_AddBookmark.ResumeLayout(False)
        Me.pan_AddBookmark.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbl_NoMatches As System.Windows.Forms.Label
    Friend WithEvents txt_Description As System.Windows.Forms.TextBox
    Friend WithEvents lbl_addbok1 As System.Windows.Forms.Label
    Friend WithEvents txt_WebAddress As System.Windows.Forms.TextBox
    Friend WithEvents cmd_SaveIt As HoverButtonControl
    Friend WithEvents cmd_CancelIt As HoverButtonControl
    Friend WithEvents lbl_Key As System.Windows.Forms.Label
    Friend WithEvents cbx_Topic As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_topic As System.Windows.Forms.Label
    Friend WithEvents cmd_TestURL As HoverButtonControl
    Friend WithEvents pan_AddBookmark As RoundedPanel
    Friend WithEvents ctl_Sep_Top_Top As DividerLine

End Class
