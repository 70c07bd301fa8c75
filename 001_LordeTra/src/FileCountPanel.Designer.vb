<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileCountPanel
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_opt_FileDirCount = New System.Windows.Forms.Label()
        Me.lbl_opt_FileFileCount = New System.Windows.Forms.Label()
        Me.ctl__DropShadow1 = New ColorPanel()
        Me.SuspendLayout()
        '
        'lbl_opt_FileDirCount
        '
        Me.lbl_opt_FileDirCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(103, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.lbl_opt_FileDirCount.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_opt_FileDirCount.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_opt_FileDirCount.Location = New System.Drawing.Point(34, 5)
        Me.lbl_opt_FileDirCount.Name = "lbl_opt_FileDirCount"
        Me.lbl_opt_FileDirCount.Size = New System.Drawing.Size(129, 18)
        Me.lbl_opt_FileDirCount.TabIndex = 20
        Me.lbl_opt_FileDirCount.Text = "Files & Folders:"
        Me.lbl_opt_FileDirCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_opt_FileFileCount
        '
        Me.lbl_opt_FileFileCount.AutoSize = True
        Me.lbl_opt_FileFileCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(103, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.lbl_opt_FileFileCount.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_opt_FileFileCount.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_opt_FileFileCount.Location = New System.Drawing.Point(179, 5)
        Me.lbl_opt_FileFileCount.Name = "lbl_opt_FileFileCount"
        Me.lbl_opt_FileFileCount.Size = New System.Drawing.Size(39, 18)
        Me.lbl_opt_FileFileCount.TabIndex = 21
        Me.lbl_opt_FileFileCount.Text = "(10)"
        '
        'ctl__DropShadow1
        '
        Me.ctl__DropShadow1.BackColor = System.Drawing.Color.Gray
        Me.ctl__DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctl__DropShadow1.Location = New System.Drawing.Point(0, 0)
        Me.ctl__DropShadow1.Name = "ctl__DropShadow1"
        Me.ctl__DropShadow1.Size = New System.Drawing.Size(292, 37)
        Me.ctl__DropShadow1.TabIndex = 4
        '
        'FileCountPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lbl_opt_FileFileCount)
        Me.Controls.Add(Me.lbl_opt_FileDirCount)
        Me.Controls.Add(Me.ctl__DropShadow1)
        Me.Name = "FileCountPanel"
        Me.Size = New System.Drawing.Size(292, 37)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ctl__DropShadow1 As ColorPanel
    Friend WithEvents lbl_opt_FileDirCount As System.Windows.Forms.Label
    Friend WithEvents lbl_opt_FileFileCount As System.Windows.Forms.Label

End Class
