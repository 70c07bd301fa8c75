<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TrialControl
    Inherits System.Windows.Forms.UserControl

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

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TrialControl))
        Me.sp_Trial_1_152 = New System.Windows.Forms.SplitContainer()
        Me.pan_Trial_NumDays = New System.Windows.Forms.Panel()
        Me.cmd_Activate = New HoverButtonControl()
        Me.lbl_Days = New System.Windows.Forms.Label()
        Me.lbl_trial_DaysRemaining = New System.Windows.Forms.Label()
        Me.sp_Trial_2_670 = New System.Windows.Forms.SplitContainer()
        Me.cmd_close = New System.Windows.Forms.Button()
        Me.pan_Trial_Message = New System.Windows.Forms.Panel()
        Me.lbl_Trial_Message = New System.Windows.Forms.Label()
        Me.lbl_Trial_Main = New System.Windows.Forms.Label()
        Me.web_Trial = New System.Windows.Forms.WebBrowser()
        Me.cmd_Act_Buy = New HoverButtonControl()
        Me.Pan_Trial = New RoundedPanel()
        Me.sp_Trial_1_152.Panel1.SuspendLayout()
        Me.sp_Trial_1_152.Panel2.SuspendLayout()
        Me.sp_Trial_1_152.SuspendLayout()
        Me.pan_Trial_NumDays.SuspendLayout()
        Me.sp_Trial_2_670.Panel1.SuspendLayout()
        Me.sp_Trial_2_670.Panel2.SuspendLayout()
        Me.sp_Trial_2_670.SuspendLayout()
        Me.pan_Trial_Message.SuspendLayout()
        Me.Pan_Trial.SuspendLayout()
        Me.SuspendLayout()
        '
        'sp_Trial_1_152
        '
        Me.sp_Trial_1_152.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Trial_1_152.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.sp_Trial_1_152.IsSplitterFixed = True
        Me.sp_Trial_1_152.Location = New System.Drawing.Point(0, 0)
        Me.sp_Trial_1_152.Name = "sp_Trial_1_152"
        Me.sp_Trial_1_152.Panel1.Controls.Add(Me.pan_Trial_NumDays)
        Me.sp_Trial_1_152.Panel1.Padding = New System.Windows.Forms.Padding(6, 12, 3, 12)
        Me.sp_Trial_1_152.Panel2.Controls.Add(Me.sp_Trial_2_670)
        Me.sp_Trial_1_152.Size = New System.Drawing.Size(957, 122)
        Me.sp_Trial_1_152.SplitterDistance = 152
        Me.sp_Trial_1_152.TabIndex = 0
        '
        'pan_Trial_NumDays
        '
        Me.pan_Trial_NumDays.BackColor = System.Drawing.Color.Transparent
        Me.pan_Trial_NumDays.Controls.Add(Me.cmd_Activate)
        Me.pan_Trial_NumDays.Controls.Add(Me.lbl_Days)
        Me.pan_Trial_NumDays.Controls.Add(Me.lbl_trial_DaysRemaining)
        Me.pan_Trial_NumDays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_Trial_NumDays.Location = New System.Drawing.Point(6, 12)
        Me.pan_Trial_NumDays.Name = "pan_Trial_NumDays"
        Me.pan_Trial_NumDays.Size = New System.Drawing.Size(143, 98)
        Me.pan_Trial_NumDays.TabIndex = 6
        '
        'cmd_Activate
        '
        Me.cmd_Activate.BackColor = System.Drawing.Color.Transparent
        Me.cmd_Activate.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmd_Activate.Image_Set = ImageResources.GetBitmapResource25()
        Me.cmd_Activate.Location = New System.Drawing.Point(13, 24)
        Me.cmd_Activate.Name = "_Form_Title"
        Me.cmd_Activate.Size = New System.Drawing.Size(77, 30)
        Me.cmd_Activate.TabIndex = 20
        '
        'lbl_Days
        '
        Me.lbl_Days.Font = New System.Drawing.Font("Verdana", 48.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Days.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_Days.Location = New System.Drawing.Point(-3, 2)
        Me.lbl_Days.Name = "Lbl_Crash"
        Me.lbl_Days.Size = New System.Drawing.Size(128, 63)
        Me.lbl_Days.TabIndex = 0
        Me.lbl_Days.Text = "Oh No"
        Me.lbl_Days.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_trial_DaysRemaining
        '
        Me.lbl_trial_DaysRemaining.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbl_trial_DaysRemaining.BackColor = System.Drawing.Color.Transparent
        Me.lbl_trial_DaysRemaining.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_trial_DaysRemaining.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_trial_DaysRemaining.Location = New System.Drawing.Point(10, 74)
        Me.lbl_trial_DaysRemaining.Name = "lbl_State"
        Me.lbl_trial_DaysRemaining.Size = New System.Drawing.Size(124, 17)
        Me.lbl_trial_DaysRemaining.TabIndex = 19
        Me.lbl_trial_DaysRemaining.Text = "No connection"
        Me.lbl_trial_DaysRemaining.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'sp_Trial_2_670
        '
        Me.sp_Trial_2_670.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Trial_2_670.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.sp_Trial_2_670.IsSplitterFixed = True
        Me.sp_Trial_2_670.Location = New System.Drawing.Point(0, 0)
        Me.sp_Trial_2_670.Name = "sp_Trial_2_670"
        Me.sp_Trial_2_670.Panel1.Controls.Add(Me.cmd_close)
        Me.sp_Trial_2_670.Panel1.Controls.Add(Me.pan_Trial_Message)
        Me.sp_Trial_2_670.Panel1.Controls.Add(Me.web_Trial)
        Me.sp_Trial_2_670.Panel1.Margin = New System.Windows.Forms.Padding(3)
        Me.sp_Trial_2_670.Panel1.Padding = New System.Windows.Forms.Padding(3, 12, 3, 12)
        Me.sp_Trial_2_670.Panel2.Controls.Add(Me.cmd_Act_Buy)
        Me.sp_Trial_2_670.Panel2.Padding = New System.Windows.Forms.Padding(3, 12, 6, 12)
        Me.sp_Trial_2_670.Size = New System.Drawing.Size(801, 122)
        Me.sp_Trial_2_670.SplitterDistance = 664
        Me.sp_Trial_2_670.TabIndex = 1
        '
        'cmd_close
        '
        Me.cmd_close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd_close.BackColor = System.Drawing.Color.Transparent
        Me.cmd_close.BackgroundImage = CType(ImageResources.GetBitmapResource57(), System.Drawing.Image)
        Me.cmd_close.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmd_close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_close.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_close.Location = New System.Drawing.Point(635, 0)
        Me.cmd_close.Name = "cmd_close"
        Me.cmd_close.Size = New System.Drawing.Size(23, 20)
        Me.cmd_close.TabIndex = 22
        Me.cmd_close.UseVisualStyleBackColor = False
        '
        'pan_Trial_Message
        '
        Me.pan_Trial_Message.BackColor = System.Drawing.Color.Transparent
        Me.pan_Trial_Message.Controls.Add(Me.lbl_Trial_Message)
        Me.pan_Trial_Message.Controls.Add(Me.lbl_Trial_Main)
        Me.pan_Trial_Message.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_Trial_Message.Location = New System.Drawing.Point(3, 12)
        Me.pan_Trial_Message.Name = "pan_Trial_Message"
        Me.pan_Trial_Message.Size = New System.Drawing.Size(658, 98)
        Me.pan_Trial_Message.TabIndex = 5
        '
        'lbl_Trial_Message
        '
        Me.lbl_Trial_Message.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbl_Trial_Message.BackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.lbl_Trial_Message.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Trial_Message.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_Trial_Message.Location = New System.Drawing.Point(17, 37)
        Me.lbl_Trial_Message.Name = "lbl_Trial_Message"
        Me.lbl_Trial_Message.Size = New System.Drawing.Size(644, 54)
        Me.lbl_Trial_Message.TabIndex = 21
        Me.lbl_Trial_Message.Text = resources.GetString("lbl_Trial_Message.Text")
        '
        'lbl_Trial_Main
        '
        Me.lbl_Trial_Main.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbl_Trial_Main.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Trial_Main.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Trial_Main.ForeColor = System.Drawing.Color.White
        Me.lbl_Trial_Main.Location = New System.Drawing.Point(141, 2)
        Me.lbl_Trial_Main.Name = "lbl_Trial_Main"
        Me.lbl_Trial_Main.Size = New System.Drawing.Size(331, 22)
        Me.lbl_Trial_Main.TabIndex = 20
        Me.lbl_Trial_Main.Text = AppSettings.ConfigFileName & " ends in 30 days"
        '
        'web_Trial
        '
        Me.web_Trial.AllowWebBrowserDrop = False
        Me.web_Trial.Dock = System.Windows.Forms.DockStyle.Fill
        Me.web_Trial.IsWebBrowserContextMenuEnabled = False
        Me.web_Trial.Location = New System.Drawing.Point(3, 12)
        Me.web_Trial.MinimumSize = New System.Drawing.Size(20, 20)
        Me.web_Trial.Name = "web_Trial"
        Me.web_Trial.ScrollBarsEnabled = False
        Me.web_Trial.Size = New System.Drawing.Size(658, 98)
        Me.web_Trial.TabIndex = 4
        Me.web_Trial.Url = New System.Uri("", System.UriKind.Relative)
        Me.web_Trial.WebBrowserShortcutsEnabled = False
        '
        'cmd_Act_Buy
        '
        Me.cmd_Act_Buy.BackColor = System.Drawing.Color.Transparent
        Me.cmd_Act_Buy.CausesValidation = False
        Me.cmd_Act_Buy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmd_Act_Buy.Image_Set = ImageResources.GetBitmapResource18()
        Me.cmd_Act_Buy.Location = New System.Drawing.Point(3, 12)
        Me.cmd_Act_Buy.Name = "cmd_Act_Buy"
        Me.cmd_Act_Buy.Size = New System.Drawing.Size(124, 98)
        Me.cmd_Act_Buy.TabIndex = 24
        '
        'Pan_Trial
        '
        Me.Pan_Trial.BackColor = System.Drawing.Color.Transparent
        Me.Pan_Trial.Controls.Add(Me.sp_Trial_1_152)
        Me.Pan_Trial.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_Trial.Location = New System.Drawing.Point(0, 0)
        Me.Pan_Trial.Name = "Pan_Trial"
        Me.Pan_Trial.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.Pan_Trial.BorderColor = System.Drawing.Color.FromArgb(37, 60, 88)
        Me.Pan_Trial.GradientEnd = System.Drawing.Color.FromArgb(77, 88, 128)
        Me.Pan_Trial.GradientStart = System.Drawing.Color.FromArgb(37, 60, 88)
        Me.Pan_Trial.BackgroundImage = Nothing
        Me.Pan_Trial.ImageOffset = New System.Drawing.Point(4, 4)
        Me.Pan_Trial.CornerRadius = 8
        Me.Pan_Trial.GlowColor = System.Drawing.Color.Black
        Me.Pan_Trial.Size = New System.Drawing.Size(963, 128)
        Me.Pan_Trial.TabIndex = 80
        '
        'TrialControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.Pan_Trial)
        Me.Name = "TrialControl"
        Me.Size = New System.Drawing.Size(963, 128)
        Me.sp_Trial_1_152.Panel1.ResumeLayout(False)
        Me.sp_Trial_1_152.Panel2.ResumeLayout(False)
        Me.sp_Trial_1_152.ResumeLayout(False)
        Me.pan_Trial_NumDays.ResumeLayout(False)
        Me.sp_Trial_2_670.Panel1.ResumeLayout(False)
        Me.sp_Trial_2_670.Panel2.ResumeLayout(False)
        Me.sp_Trial_2_670.ResumeLayout(False)
        Me.pan_Trial_Message.ResumeLayout(False)
        Me.Pan_Trial.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sp_Trial_1_152 As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_Trial_2_670 As System.Windows.Forms.SplitContainer
    Friend WithEvents cmd_Act_Buy As HoverButtonControl
    Friend WithEvents web_Trial As System.Windows.Forms.WebBrowser
    Friend WithEvents pan_Trial_Message As System.Windows.Forms.Panel
    Friend WithEvents pan_Trial_NumDays As System.Windows.Forms.Panel
    Friend WithEvents lbl_Days As System.Windows.Forms.Label
    Friend WithEvents lbl_trial_DaysRemaining As System.Windows.Forms.Label
    Friend WithEvents lbl_Trial_Message As System.Windows.Forms.Label
    Friend WithEvents lbl_Trial_Main As System.Windows.Forms.Label
    Friend WithEvents cmd_close As System.Windows.Forms.Button
    Friend WithEvents cmd_Activate As HoverButtonControl
    Friend WithEvents Pan_Trial As RoundedPanel

End Class
