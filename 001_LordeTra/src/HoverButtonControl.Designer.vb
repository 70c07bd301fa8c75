<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HoverButtonControl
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
        Me.cmd_UserControl = New System.Windows.Forms.Button
        Me.ToolTipcmd = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'cmd_UserControl
        '
        Me.cmd_UserControl.BackColor = System.Drawing.Color.Transparent
        Me.cmd_UserControl.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmd_UserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmd_UserControl.FlatAppearance.BorderSize = 0
        Me.cmd_UserControl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_UserControl.Location = New System.Drawing.Point(0, 0)
        Me.cmd_UserControl.Name = "cmd_UserControl"
        Me.cmd_UserControl.Size = New System.Drawing.Size(63, 28)
        Me.cmd_UserControl.TabIndex = 113
        Me.cmd_UserControl.UseVisualStyleBackColor = False
        '
        'cmd_userControlButtoon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.cmd_UserControl)
        Me.Name = "cmd_userControlButtoon"
        Me.Size = New System.Drawing.Size(63, 28)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmd_UserControl As System.Windows.Forms.Button
    Friend WithEvents ToolTipcmd As System.Windows.Forms.ToolTip

End Class
