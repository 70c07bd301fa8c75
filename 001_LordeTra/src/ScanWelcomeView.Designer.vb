<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScanWelcomeView
    Inherits System.Windows.Forms.UserControl

    'UserControl forms überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScanWelcomeView))
        Me.a_ctl__DropShadow1 = New ColorPanel()
        Me.pan_Offline = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pb_LordeTra = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pan_Init = New System.Windows.Forms.Panel()
        Me.pb_Wait = New System.Windows.Forms.PictureBox()
        Me.lbl_init = New System.Windows.Forms.Label()
        Me.web_Welcome = New System.Windows.Forms.WebBrowser()
        Me.cmd_StartScan = New HoverButtonControl()
        Me.cmd_ScanLater = New HoverButtonControl()
        Me.pan_Offline.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pb_LordeTra, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pan_Init.SuspendLayout()
        CType(Me.pb_Wait, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'a_ctl__DropShadow1
        '
        Me.a_ctl__DropShadow1.BackColor = System.Drawing.Color.Transparent
        Me.a_ctl__DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.a_ctl__DropShadow1.Location = New System.Drawing.Point(0, 0)
        Me.a_ctl__DropShadow1.Name = "a_ctl__DropShadow1"
        Me.a_ctl__DropShadow1.Size = New System.Drawing.Size(678, 421)
        Me.a_ctl__DropShadow1.TabIndex = 1
        '
        'pan_Offline
        '
        Me.pan_Offline.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.pan_Offline.Controls.Add(Me.PictureBox1)
        Me.pan_Offline.Controls.Add(Me.pb_LordeTra)
        Me.pan_Offline.Controls.Add(Me.Label3)
        Me.pan_Offline.Controls.Add(Me.Label2)
        Me.pan_Offline.Location = New System.Drawing.Point(15, 35)
        Me.pan_Offline.Name = "pan_Offline"
        Me.pan_Offline.Size = New System.Drawing.Size(646, 337)
        Me.pan_Offline.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(118, Byte), Integer))
        Me.PictureBox1.BackgroundImage = ImageResources.GetBitmapResource13()
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(13, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(148, 67)
        Me.PictureBox1.TabIndex = 21
        Me.PictureBox1.TabStop = False
        '
        'pb_LordeTra
        '
        Me.pb_LordeTra.BackColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(118, Byte), Integer))
        Me.pb_LordeTra.BackgroundImage = ImageResources.GetBitmapResource173()
        Me.pb_LordeTra.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pb_LordeTra.InitialImage = Nothing
        Me.pb_LordeTra.Location = New System.Drawing.Point(548, 0)
        Me.pb_LordeTra.Name = "pb_LordeTra"
        Me.pb_LordeTra.Size = New System.Drawing.Size(98, 83)
        Me.pb_LordeTra.TabIndex = 37
        Me.pb_LordeTra.TabStop = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label3.Location = New System.Drawing.Point(183, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(327, 53)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Welcome to Track The Links."
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label2.Location = New System.Drawing.Point(29, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(600, 216)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'pan_Init
        '
        Me.pan_Init.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.pan_Init.Controls.Add(Me.pb_Wait)
        Me.pan_Init.Controls.Add(Me.lbl_init)
        Me.pan_Init.Location = New System.Drawing.Point(211, 212)
        Me.pan_Init.Name = "pan_Init"
        Me.pan_Init.Size = New System.Drawing.Size(233, 100)
        Me.pan_Init.TabIndex = 38
        Me.pan_Init.Visible = False
        '
        'pb_Wait
        '
        Me.pb_Wait.BackColor = System.Drawing.Color.FromArgb(CType(CType(108, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(138, Byte), Integer))
        Me.pb_Wait.Image = ImageResources.GetBitmapResource121()
        Me.pb_Wait.Location = New System.Drawing.Point(94, 56)
        Me.pb_Wait.Name = "pb_Wait"
        Me.pb_Wait.Size = New System.Drawing.Size(29, 29)
        Me.pb_Wait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb_Wait.TabIndex = 125
        Me.pb_Wait.TabStop = False
        '
        'lbl_init
        '
        Me.lbl_init.AutoSize = True
        Me.lbl_init.BackColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.lbl_init.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_init.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_init.Location = New System.Drawing.Point(40, 17)
        Me.lbl_init.Name = "lbl_init"
        Me.lbl_init.Size = New System.Drawing.Size(161, 18)
        Me.lbl_init.TabIndex = 124
        Me.lbl_init.Text = "Initializing TrackTheLinks"
        Me.lbl_init.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'web_Welcome
        '
        Me.web_Welcome.AllowWebBrowserDrop = False
        Me.web_Welcome.IsWebBrowserContextMenuEnabled = False
        Me.web_Welcome.Location = New System.Drawing.Point(18, 40)
        Me.web_Welcome.MinimumSize = New System.Drawing.Size(20, 20)
        Me.web_Welcome.Name = "web_Welcome"
        Me.web_Welcome.ScrollBarsEnabled = False
        Me.web_Welcome.Size = New System.Drawing.Size(626, 332)
        Me.web_Welcome.TabIndex = 38
        Me.web_Welcome.Url = New System.Uri("", System.UriKind.Relative)
        Me.web_Welcome.WebBrowserShortcutsEnabled = False
        '
        'cmd_StartScan
        '
        Me.cmd_StartScan.BackColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(147, Byte), Integer))
        Me.cmd_StartScan.CausesValidation = False
        Me.cmd_StartScan.BackGroundControl(ImageResources.GetBitmapResource172())
        Me.cmd_StartScan.Location = New System.Drawing.Point(284, 378)
        Me.cmd_StartScan.Name = "cmd_StartScan"
        Me.cmd_StartScan.Size = New System.Drawing.Size(98, 34)
        Me.cmd_StartScan.TabIndex = 0
        '
        'cmd_ScanLater
        '
        Me.cmd_ScanLater.BackColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(147, Byte), Integer))
        Me.cmd_ScanLater.CausesValidation = False
        Me.cmd_ScanLater.BackGroundControl(ImageResources.GetBitmapResource171())
        Me.cmd_ScanLater.Location = New System.Drawing.Point(563, 378)
        Me.cmd_ScanLater.Name = "cmd_ScanLater"
        Me.cmd_ScanLater.Size = New System.Drawing.Size(98, 34)
        Me.cmd_ScanLater.TabIndex = 39
        '
        'ScanWelcomeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmd_ScanLater)
        Me.Controls.Add(Me.cmd_StartScan)
        Me.Controls.Add(Me.pan_Offline)
        Me.Controls.Add(Me.web_Welcome)
        Me.Controls.Add(Me.pan_Init)
        Me.Controls.Add(Me.a_ctl__DropShadow1)
        Me.Name = "ScanWelcomeView"
        Me.Size = New System.Drawing.Size(678, 421)
        Me.pan_Offline.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pb_LordeTra, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pan_Init.ResumeLayout(False)
        Me.pan_Init.PerformLayout()
        CType(Me.pb_Wait, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents a_ctl__DropShadow1 As ColorPanel
    Friend WithEvents pan_Offline As System.Windows.Forms.Panel
    Friend WithEvents cmd_StartScan As HoverButtonControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pb_LordeTra As System.Windows.Forms.PictureBox
    Friend WithEvents web_Welcome As System.Windows.Forms.WebBrowser
    Friend WithEvents cmd_ScanLater As HoverButtonControl
    Friend WithEvents pan_Init As System.Windows.Forms.Panel
    Friend WithEvents lbl_init As System.Windows.Forms.Label
    Friend WithEvents pb_Wait As System.Windows.Forms.PictureBox
End Class
