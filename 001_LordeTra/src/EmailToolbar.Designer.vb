<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Partial Class EmailToolbar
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
        Me.ts = New System.Windows.Forms.ToolStrip
        Me.ts_Email_Size = New System.Windows.Forms.ToolStripButton
        Me.Pan_TsEmailHead = New RoundedPanel
        Me.ts.SuspendLayout()
        Me.Pan_TsEmailHead.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts
        '
        Me.ts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ts.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_Email_Size})
        Me.ts.Location = New System.Drawing.Point(0, 0)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(344, 33)
        Me.ts.TabIndex = 33
        Me.ts.Text = "ToolStrip1"
        '
        'ts_Email_Size
        '
        Me.ts_Email_Size.CheckOnClick = True
        Me.ts_Email_Size.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_Email_Size.Image = ImageResources.GetBitmapResource184()
        Me.ts_Email_Size.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_Email_Size.Name = "ts_Email_Size"
        Me.ts_Email_Size.Size = New System.Drawing.Size(28, 30)
        Me.ts_Email_Size.Text = "Expand"
        '
        'Pan_TsEmailHead
        '
        Me.Pan_TsEmailHead.BackColor = System.Drawing.Color.Transparent
        Me.Pan_TsEmailHead.Controls.Add(Me.ts)
        Me.Pan_TsEmailHead.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_TsEmailHead.Location = New System.Drawing.Point(0, 0)
        Me.Pan_TsEmailHead.Name = "Pan_TsEmailHead"
        Me.Pan_TsEmailHead.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.Pan_TsEmailHead.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.Pan_TsEmailHead.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(77, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Pan_TsEmailHead.GradientStart = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.Pan_TsEmailHead.BackgroundImage = Nothing
        Me.Pan_TsEmailHead.ImageOffset = New System.Drawing.Point(4, 4)
        Me.Pan_TsEmailHead.CornerRadius = 8
        Me.Pan_TsEmailHead.GlowColor = System.Drawing.Color.Black
        Me.Pan_TsEmailHead.Size = New System.Drawing.Size(350, 39)
        Me.Pan_TsEmailHead.TabIndex = 81
        '
        'EmailToolbar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Pan_TsEmailHead)
        Me.Name = "EmailToolbar"
        Me.Size = New System.Drawing.Size(350, 39)
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.Pan_TsEmailHead.ResumeLayout(False)
        Me.Pan_TsEmailHead.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents ts_Email_Size As System.Windows.Forms.ToolStripButton
    Friend WithEvents Pan_TsEmailHead As RoundedPanel

End Class
