<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShadowBackdrop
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
        Me.Backdrop = New ColorPanel
        Me.SuspendLayout()
        '
        'Backdrop
        '
        Me.Backdrop.BackColor = System.Drawing.Color.Gray
        Me.Backdrop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Backdrop.Location = New System.Drawing.Point(0, 0)
        Me.Backdrop.Name = "ctl__DropShadow1"
        Me.Backdrop.Size = New System.Drawing.Size(571, 79)
        Me.Backdrop.TabIndex = 5
        '
        'ShadowBackdrop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Backdrop)
        Me.Name = "ctl_WarningDialog"
        Me.Size = New System.Drawing.Size(571, 79)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Backdrop As ColorPanel

End Class
