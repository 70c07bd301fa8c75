<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebBookToolbar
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
        Me.GetBookPanel = New RoundedPanel
        Me.GetSideBySideButton = New HoverButtonControl
        Me.GetBookToolStrip = New System.Windows.Forms.ToolStrip
        Me.GetTopicsButton = New System.Windows.Forms.ToolStripButton
        Me.GetBookmarkButton = New System.Windows.Forms.ToolStripButton
        Me.GetToolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.GetUpdateButton = New System.Windows.Forms.ToolStripButton
        Me.GetAlertButton = New System.Windows.Forms.ToolStripButton
        Me.GetToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GetBookPanel.SuspendLayout()
        Me.GetBookToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'GetBookPanel
        '
        Me.GetBookPanel.BackColor = System.Drawing.Color.Transparent
        Me.GetBookPanel.Controls.Add(Me.GetSideBySideButton)
        Me.GetBookPanel.Controls.Add(Me.GetBookToolStrip)
        Me.GetBookPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GetBookPanel.Location = New System.Drawing.Point(0, 0)
        Me.GetBookPanel.Name = "Pan_TsWebBook"
        Me.GetBookPanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 2)
        Me.GetBookPanel.BorderColor = System.Drawing.Color.FromArgb(37, 60, 88)
        Me.GetBookPanel.GradientEnd = System.Drawing.Color.Silver
        Me.GetBookPanel.GradientStart = System.Drawing.Color.White
        Me.GetBookPanel.BackgroundImage = Nothing
        Me.GetBookPanel.ImageOffset = New System.Drawing.Point(4, 4)
        Me.GetBookPanel.CornerRadius = 8
        Me.GetBookPanel.GlowColor = System.Drawing.Color.Black
        Me.GetBookPanel.Size = New System.Drawing.Size(208, 35)
        Me.GetBookPanel.TabIndex = 80
        '
        'GetSideBySideButton
        '
        Me.GetSideBySideButton.BackColor = System.Drawing.Color.Transparent
        Me.GetSideBySideButton.Image = ImageResources.GetBitmapResource122()
        Me.GetSideBySideButton.Location = New System.Drawing.Point(178, 3)
        Me.GetSideBySideButton.Name = "cmd_SideBySide"
        Me.GetSideBySideButton.Size = New System.Drawing.Size(23, 22)
        Me.GetSideBySideButton.TabIndex = 36
        Me.GetToolTip.SetToolTip(Me.GetSideBySideButton, "Hide and Restore the Topics pane")
        '
        'GetBookToolStrip
        '
        Me.GetBookToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GetBookToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.GetBookToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GetTopicsButton, Me.GetBookmarkButton, Me.GetToolStripSeparator, Me.GetUpdateButton, Me.GetAlertButton})
        Me.GetBookToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.GetBookToolStrip.Name = "ts_web_booktop"
        Me.GetBookToolStrip.Size = New System.Drawing.Size(204, 33)
        Me.GetBookToolStrip.TabIndex = 35
        Me.GetBookToolStrip.Text = "3"
        '
        'GetTopicsButton
        '
        Me.GetTopicsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GetTopicsButton.Image = ImageResources.GetBitmapResource169()
        Me.GetTopicsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GetTopicsButton.Name = "Ts_WebTopics"
        Me.GetTopicsButton.Size = New System.Drawing.Size(28, 30)
        Me.GetTopicsButton.Text = "&Topics"
        '
        'GetBookmarkButton
        '
        Me.GetBookmarkButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GetBookmarkButton.Image = ImageResources.GetBitmapResource154()
        Me.GetBookmarkButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GetBookmarkButton.Name = "ts_WebBookmark"
        Me.GetBookmarkButton.Size = New System.Drawing.Size(28, 30)
        Me.GetBookmarkButton.Text = "Book&marks"
        '
        'GetToolStripSeparator
        '
        Me.GetToolStripSeparator.Name = "ToolStripSeparator1"
        Me.GetToolStripSeparator.Size = New System.Drawing.Size(6, 33)
        '
        'GetUpdateButton
        '
        Me.GetUpdateButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GetUpdateButton.Image = ImageResources.GetBitmapResource170()
        Me.GetUpdateButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GetUpdateButton.Name = "mnu_webBookmark_Update"
        Me.GetUpdateButton.Size = New System.Drawing.Size(28, 30)
        Me.GetUpdateButton.Text = "Update Tab"
        Me.GetUpdateButton.ToolTipText = "Update Tab"
        '
        'GetAlertButton
        '
        Me.GetAlertButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GetAlertButton.Image = ImageResources.GetBitmapResource158()
        Me.GetAlertButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GetAlertButton.Name = "mnu_Alert_Manage"
        Me.GetAlertButton.Size = New System.Drawing.Size(28, 30)
        Me.GetAlertButton.Text = "M&ail"
        Me.GetAlertButton.ToolTipText = "Mail"
        '
        'WebBookToolbar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.Controls.Add(Me.GetBookPanel)
        Me.Name = "WebTabStrip"
        Me.Size = New System.Drawing.Size(208, 35)
        Me.GetBookPanel.ResumeLayout(False)
        Me.GetBookPanel.PerformLayout()
        Me.GetBookToolStrip.ResumeLayout(False)
        Me.GetBookToolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GetBookPanel As RoundedPanel
    Friend WithEvents GetBookToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents GetTopicsButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GetBookmarkButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GetToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GetUpdateButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GetAlertButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GetSideBySideButton As HoverButtonControl
    Friend WithEvents GetToolTip As System.Windows.Forms.ToolTip

End Class
