<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoadingOverlay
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
        Me.pb_Action = New System.Windows.Forms.PictureBox
        Me.grp_Sep_TOP = New DividerLine
        Me.pan_Wait = New RoundedPanel
        CType(Me.pb_Action, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pan_Wait.SuspendLayout()
        Me.SuspendLayout()
        '
        'pb_Action
        '
        Me.pb_Action.BackColor = System.Drawing.Color.Transparent
        Me.pb_Action.Image = ImageResources.GetBitmapResource121()
        Me.pb_Action.Location = New System.Drawing.Point(121, 36)
        Me.pb_Action.Name = "pb_Action"
        Me.pb_Action.Size = New System.Drawing.Size(29, 29)
        Me.pb_Action.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb_Action.TabIndex = 74
        Me.pb_Action.TabStop = False
        '
        'grp_Sep_TOP
        '
        Me.grp_Sep_TOP.BackColor2 = System.Drawing.Color.Transparent
        Me.grp_Sep_TOP.BackColor3 = System.Drawing.Color.Black
        Me.grp_Sep_TOP.Location = New System.Drawing.Point(6, 28)
        Me.grp_Sep_TOP.Name = "grp_Sep_TOP"
        Me.grp_Sep_TOP.Size = New System.Drawing.Size(243, 2)
        Me.grp_Sep_TOP.TabIndex = 75
        '
        'pan_Wait
        '
        Me.pan_Wait.BackColor = System.Drawing.Color.Transparent
        Me.pan_Wait.Controls.Add(Me.grp_Sep_TOP)
        Me.pan_Wait.Controls.Add(Me.pb_Action)
        Me.pan_Wait.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_Wait.Location = New System.Drawing.Point(0, 0)
        Me.pan_Wait.Name = "pan_Wait"
        Me.pan_Wait.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.pan_Wait.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.pan_Wait.GradientEnd = System.Drawing.Color.Silver
        Me.pan_Wait.GradientStart = System.Drawing.Color.White
        Me.pan_Wait.BackgroundImage = Nothing
        Me.pan_Wait.ImageOffset = New System.Drawing.Point(4, 4)
        Me.pan_Wait.CornerRadius = 1
        Me.pan_Wait.GlowColor = System.Drawing.Color.Black
        Me.pan_Wait.Size = New System.Drawing.Size(273, 106)
        Me.pan_Wait.TabIndex = 80
        '
        'LoadingOverlay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pan_Wait)
        Me.Name = "ccontrol"
        Me.Size = New System.Drawing.Size(273, 106)
        CType(Me.pb_Action, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pan_Wait.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pb_Action As System.Windows.Forms.PictureBox
    Friend WithEvents grp_Sep_TOP As DividerLine
    Friend WithEvents pan_Wait As RoundedPanel

End Class
