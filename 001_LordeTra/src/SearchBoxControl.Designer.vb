<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchBoxControl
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
        Me.txt_Find_Text = New System.Windows.Forms.TextBox
        Me.cmd_Find_FindIt = New System.Windows.Forms.Button
        Me.A_ctl__DropShadow1 = New ColorPanel
        Me.SuspendLayout()
        '
        'txt_Find_Text
        '
        Me.txt_Find_Text.BackColor = System.Drawing.SystemColors.Window
        Me.txt_Find_Text.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_Find_Text.Font = New System.Drawing.Font("Consolas", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Find_Text.Location = New System.Drawing.Point(0, 4)
        Me.txt_Find_Text.Name = "txt_Find_Text"
        Me.txt_Find_Text.Size = New System.Drawing.Size(428, 29)
        Me.txt_Find_Text.TabIndex = 118
        '
        'cmd_Find_FindIt
        '
        Me.cmd_Find_FindIt.Image = ImageResources.GetBitmapResource67()
        Me.cmd_Find_FindIt.Location = New System.Drawing.Point(393, 1)
        Me.cmd_Find_FindIt.Name = "cmd_Find_FindIt"
        Me.cmd_Find_FindIt.Size = New System.Drawing.Size(36, 33)
        Me.cmd_Find_FindIt.TabIndex = 119
        Me.cmd_Find_FindIt.UseVisualStyleBackColor = True
        '
        'A_ctl__DropShadow1
        '
        Me.A_ctl__DropShadow1.BackColor = System.Drawing.Color.Transparent
        Me.A_ctl__DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.A_ctl__DropShadow1.Location = New System.Drawing.Point(0, 4)
        Me.A_ctl__DropShadow1.Name = "A_ctl__DropShadow1"
        Me.A_ctl__DropShadow1.Size = New System.Drawing.Size(428, 29)
        Me.A_ctl__DropShadow1.TabIndex = 120
        '
        'ctl_Find
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmd_Find_FindIt)
        Me.Controls.Add(Me.txt_Find_Text)
        Me.Controls.Add(Me.A_ctl__DropShadow1)
        Me.Name = "ctl_Find"
        Me.Padding = New System.Windows.Forms.Padding(0, 4, 22, 0)
        Me.Size = New System.Drawing.Size(450, 33)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_Find_Text As System.Windows.Forms.TextBox
    Friend WithEvents cmd_Find_FindIt As System.Windows.Forms.Button
    Friend WithEvents A_ctl__DropShadow1 As ColorPanel

End Class
