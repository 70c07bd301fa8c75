<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal e As Boolean)
        Try
            If e AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(e)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutBox))
        Me.MainPanel = New RoundedPanel
        Me.About1Label = New System.Windows.Forms.Label
        Me.DouScoopPictureBox = New System.Windows.Forms.PictureBox
        Me.About2Label = New System.Windows.Forms.Label
        Me.LordeTraLink = New System.Windows.Forms.LinkLabel
        Me.OkButton = New HoverButtonControl
        Me.AboutPanel = New System.Windows.Forms.Panel
        Me.LicenseLabel = New System.Windows.Forms.Label
        Me.VersionLabel = New System.Windows.Forms.Label
        Me.CopyrightLabel = New System.Windows.Forms.Label
        Me.MainPanel.SuspendLayout()
        CType(Me.DouScoopPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AboutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.BackColor = System.Drawing.Color.Transparent
        Me.MainPanel.Controls.Add(Me.About1Label)
        Me.MainPanel.Controls.Add(Me.DouScoopPictureBox)
        Me.MainPanel.Controls.Add(Me.About2Label)
        Me.MainPanel.Controls.Add(Me.LordeTraLink)
        Me.MainPanel.Controls.Add(Me.OkButton)
        Me.MainPanel.Controls.Add(Me.AboutPanel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "Pan_About1"
        Me.MainPanel.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.MainPanel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.MainPanel.GradientEnd = System.Drawing.Color.Silver
        Me.MainPanel.GradientStart = System.Drawing.Color.White
        Me.MainPanel.BackgroundImage = Nothing
        Me.MainPanel.ImageOffset = New System.Drawing.Point(4, 4)
        Me.MainPanel.CornerRadius = 1
        Me.MainPanel.GlowColor = System.Drawing.Color.Black
        Me.MainPanel.Size = New System.Drawing.Size(483, 469)
        Me.MainPanel.TabIndex = 80
        '
        'About1Label
        '
        Me.About1Label.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.About1Label.BackColor = System.Drawing.Color.Transparent
        Me.About1Label.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.About1Label.ForeColor = System.Drawing.Color.Black
        Me.About1Label.Location = New System.Drawing.Point(202, 347)
        Me.About1Label.Name = "Copyright"
        Me.About1Label.Size = New System.Drawing.Size(235, 15)
        Me.About1Label.TabIndex = 12
        Me.About1Label.Text = "Copyright © SelbeDor 2004-2010"
        Me.About1Label.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DouScoopPictureBox
        '
        Me.DouScoopPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.DouScoopPictureBox.BackgroundImage = ImageResources.GetBitmapResource173()
        Me.DouScoopPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.DouScoopPictureBox.InitialImage = Nothing
        Me.DouScoopPictureBox.Location = New System.Drawing.Point(161, 39)
        Me.DouScoopPictureBox.Name = "pb_DouScoop"
        Me.DouScoopPictureBox.Size = New System.Drawing.Size(151, 134)
        Me.DouScoopPictureBox.TabIndex = 1
        Me.DouScoopPictureBox.TabStop = False
        '
        'About2Label
        '
        Me.About2Label.BackColor = System.Drawing.Color.Transparent
        Me.About2Label.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.About2Label.ForeColor = System.Drawing.Color.Black
        Me.About2Label.Location = New System.Drawing.Point(9, 382)
        Me.About2Label.Name = "lbl_about_version"
        Me.About2Label.Size = New System.Drawing.Size(426, 48)
        Me.About2Label.TabIndex = 6
        Me.About2Label.Text = "Version:"
        '
        'LordeTraLink
        '
        Me.LordeTraLink.AutoSize = True
        Me.LordeTraLink.BackColor = System.Drawing.Color.Transparent
        Me.LordeTraLink.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LordeTraLink.LinkColor = System.Drawing.Color.DarkTurquoise
        Me.LordeTraLink.Location = New System.Drawing.Point(17, 198)
        Me.LordeTraLink.Name = "lbl_about2"
        Me.LordeTraLink.Size = New System.Drawing.Size(124, 18)
        Me.LordeTraLink.TabIndex = 11
        Me.LordeTraLink.TabStop = True
        Me.LordeTraLink.Text = "Website:www.DouScoop.com"
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.Gainsboro
        Me.OkButton.CausesValidation = False
        Me.OkButton.ButtonImage = ImageResources.GetBitmapResource107()
        Me.OkButton.Location = New System.Drawing.Point(188, 433)
        Me.OkButton.Name = "cmd_OK"
        Me.OkButton.Size = New System.Drawing.Size(63, 28)
        Me.OkButton.TabIndex = 0
        '
        'AboutPanel
        '
        Me.AboutPanel.BackColor = System.Drawing.Color.Transparent
        Me.AboutPanel.Controls.Add(Me.LicenseLabel)
        Me.AboutPanel.Controls.Add(Me.VersionLabel)
        Me.AboutPanel.Controls.Add(Me.CopyrightLabel)
        Me.AboutPanel.Location = New System.Drawing.Point(14, 219)
        Me.AboutPanel.Name = "panAbout1"
        Me.AboutPanel.Size = New System.Drawing.Size(423, 97)
        Me.AboutPanel.TabIndex = 14
        '
        'LicenseLabel
        '
        Me.LicenseLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LicenseLabel.BackColor = System.Drawing.Color.Transparent
        Me.LicenseLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseLabel.ForeColor = System.Drawing.Color.Black
        Me.LicenseLabel.Location = New System.Drawing.Point(3, 39)
        Me.LicenseLabel.Name = "lbl_License"
        Me.LicenseLabel.Size = New System.Drawing.Size(418, 85)
        Me.LicenseLabel.TabIndex = 10
        Me.LicenseLabel.Text = resources.GetString("lbl_License.Text")
        '
        'VersionLabel
        '
        Me.VersionLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.VersionLabel.BackColor = System.Drawing.Color.Transparent
        Me.VersionLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersionLabel.ForeColor = System.Drawing.Color.Black
        Me.VersionLabel.Location = New System.Drawing.Point(312, -2)
        Me.VersionLabel.Name = "lnk_LordeTra"
        Me.VersionLabel.Size = New System.Drawing.Size(108, 20)
        Me.VersionLabel.TabIndex = 4
        Me.VersionLabel.Text = "Credits & Thanks"
        Me.VersionLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CopyrightLabel
        '
        Me.CopyrightLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CopyrightLabel.BackColor = System.Drawing.Color.Transparent
        Me.CopyrightLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CopyrightLabel.ForeColor = System.Drawing.Color.Black
        Me.CopyrightLabel.Location = New System.Drawing.Point(0, -2)
        Me.CopyrightLabel.Name = "lbl_about1"
        Me.CopyrightLabel.Size = New System.Drawing.Size(309, 41)
        Me.CopyrightLabel.TabIndex = 3
        Me.CopyrightLabel.Text = "DouScoop"
        '
        'AboutBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.MainPanel)
        Me.Name = "AboutBox"
        Me.Size = New System.Drawing.Size(483, 469)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        CType(Me.DouScoopPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AboutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DouScoopPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents CopyrightLabel As System.Windows.Forms.Label
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents About2Label As System.Windows.Forms.Label
    Friend WithEvents LicenseLabel As System.Windows.Forms.Label
    Friend WithEvents LordeTraLink As System.Windows.Forms.LinkLabel
    Friend WithEvents About1Label As System.Windows.Forms.Label
    Friend WithEvents OkButton As HoverButtonControl
    Friend WithEvents AboutPanel As System.Windows.Forms.Panel
    Friend WithEvents MainPanel As RoundedPanel
End Class
