<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateCheckPanel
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
        Me.components = New System.ComponentModel.Container()
        Me.web_Update = New System.Windows.Forms.WebBrowser()
        Me.pan_Ckup1 = New System.Windows.Forms.Panel()
        Me.sp_Update = New System.Windows.Forms.SplitContainer()
        Me.lbl_Connecting = New System.Windows.Forms.Label()
        Me.cmd_Close = New HoverButtonControl()
        Me.pan_chkUpdate = New RoundedPanel()
        Me.pan_Ckup1.SuspendLayout()
        Me.sp_Update.Panel1.SuspendLayout()
        Me.sp_Update.Panel2.SuspendLayout()
        Me.sp_Update.SuspendLayout()
        Me.pan_chkUpdate.SuspendLayout()
        Me.SuspendLayout()
        '
        'web_Update
        '
        Me.web_Update.AllowWebBrowserDrop = False
        Me.web_Update.Dock = System.Windows.Forms.DockStyle.Fill
        Me.web_Update.IsWebBrowserContextMenuEnabled = False
        Me.web_Update.Location = New System.Drawing.Point(3, 3)
        Me.web_Update.Margin = New System.Windows.Forms.Padding(0)
        Me.web_Update.MinimumSize = New System.Drawing.Size(20, 20)
        Me.web_Update.Name = "web_Update"
        Me.web_Update.ScrollBarsEnabled = False
        Me.web_Update.Size = New System.Drawing.Size(597, 132)
        Me.web_Update.TabIndex = 5
        Me.web_Update.Url = New System.Uri("", System.UriKind.Relative)
        Me.web_Update.Visible = False
        Me.web_Update.WebBrowserShortcutsEnabled = False
        '
        'pan_Ckup1
        '
        Me.pan_Ckup1.BackColor = System.Drawing.Color.Transparent
        Me.pan_Ckup1.Controls.Add(Me.sp_Update)
        Me.pan_Ckup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_Ckup1.Location = New System.Drawing.Point(0, 0)
        Me.pan_Ckup1.Name = "pan_Ckup1"
        Me.pan_Ckup1.Padding = New System.Windows.Forms.Padding(8)
        Me.pan_Ckup1.Size = New System.Drawing.Size(619, 196)
        Me.pan_Ckup1.TabIndex = 6
        '
        'sp_Update
        '
        Me.sp_Update.BackColor = System.Drawing.Color.Transparent
        Me.sp_Update.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Update.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.sp_Update.IsSplitterFixed = True
        Me.sp_Update.Location = New System.Drawing.Point(8, 8)
        Me.sp_Update.Name = "sp_Update"
        Me.sp_Update.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sp_Update.Panel1
        '
        Me.sp_Update.Panel1.Controls.Add(Me.lbl_Connecting)
        Me.sp_Update.Panel1.Controls.Add(Me.web_Update)
        Me.sp_Update.Panel1.Margin = New System.Windows.Forms.Padding(3)
        Me.sp_Update.Panel1.Padding = New System.Windows.Forms.Padding(3)
        '
        'sp_Update.Panel2
        '
        Me.sp_Update.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.sp_Update.Panel2.Controls.Add(Me.cmd_Close)
        Me.sp_Update.Panel2.Padding = New System.Windows.Forms.Padding(3, 12, 6, 12)
        Me.sp_Update.Size = New System.Drawing.Size(603, 180)
        Me.sp_Update.SplitterDistance = 138
        Me.sp_Update.TabIndex = 118
        '
        'lbl_Connecting
        '
        Me.lbl_Connecting.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbl_Connecting.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Connecting.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Connecting.ForeColor = System.Drawing.Color.White
        Me.lbl_Connecting.Location = New System.Drawing.Point(0, 38)
        Me.lbl_Connecting.Name = "lbl_Connecting"
        Me.lbl_Connecting.Size = New System.Drawing.Size(600, 71)
        Me.lbl_Connecting.TabIndex = 20
        Me.lbl_Connecting.Text = "Loading slideCloud Premium Services..."
        Me.lbl_Connecting.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmd_Close
        '
        Me.cmd_Close.BackColor = System.Drawing.Color.Transparent
        Me.cmd_Close.BackGroundControl(ImageResources.GetBitmapResource28())
        Me.cmd_Close.Location = New System.Drawing.Point(250, 1)
        Me.cmd_Close.Name = "cmd_Close"
        Me.cmd_Close.Size = New System.Drawing.Size(86, 34)
        Me.cmd_Close.TabIndex = 0
        '
        'pan_chkUpdate
        '
        Me.pan_chkUpdate.BackColor = System.Drawing.Color.Transparent
        Me.pan_chkUpdate.Controls.Add(Me.pan_Ckup1)
        Me.pan_chkUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_chkUpdate.Location = New System.Drawing.Point(0, 0)
        Me.pan_chkUpdate.Name = "pan_chkUpdate"
        Me.pan_chkUpdate.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.pan_chkUpdate.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.pan_chkUpdate.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(77, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.pan_chkUpdate.GradientStart = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.pan_chkUpdate.BackgroundImage = Nothing
        Me.pan_chkUpdate.ImageOffset = New System.Drawing.Point(4, 4)
        Me.pan_chkUpdate.CornerRadius = 8
        Me.pan_chkUpdate.GlowColor = System.Drawing.Color.Black
        Me.pan_chkUpdate.Size = New System.Drawing.Size(625, 202)
        Me.pan_chkUpdate.TabIndex = 80
        '
        'TooltipTransparent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pan_chkUpdate)
        Me.Name = "TooltipTransparent"
        Me.Size = New System.Drawing.Size(625, 202)
        Me.pan_Ckup1.ResumeLayout(False)
        Me.sp_Update.Panel1.ResumeLayout(False)
        Me.sp_Update.Panel2.ResumeLayout(False)
        Me.sp_Update.ResumeLayout(False)
        Me.pan_chkUpdate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents web_Update As System.Windows.Forms.WebBrowser
    Friend WithEvents pan_Ckup1 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Connecting As System.Windows.Forms.Label
    Friend WithEvents cmd_Close As HoverButtonControl
    Friend WithEvents sp_Update As System.Windows.Forms.SplitContainer
    Friend WithEvents pan_chkUpdate As RoundedPanel

End Class
