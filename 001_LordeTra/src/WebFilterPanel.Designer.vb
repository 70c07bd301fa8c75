<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial NotInheritable Class WebFilterPanel
    Inherits System.Windows.Forms.UserControl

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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents txt_Find_Text As System.Windows.Forms.TextBox
    Friend WithEvents cmd_Find_FindIt As System.Windows.Forms.Button

    Friend WithEvents sp_Filter As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_Filter1 As System.Windows.Forms.SplitContainer

    Friend WithEvents lbl_filter As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txt_Find_Text = New System.Windows.Forms.TextBox
        Me.sp_Filter = New System.Windows.Forms.SplitContainer
        Me.lbl_filter = New System.Windows.Forms.Label
        Me.sp_Filter1 = New System.Windows.Forms.SplitContainer
        Me.cmd_Find_FindIt = New System.Windows.Forms.Button
        Me.sp_Filter.Panel1.SuspendLayout()
        Me.sp_Filter.Panel2.SuspendLayout()
        Me.sp_Filter.SuspendLayout()
        Me.sp_Filter1.Panel1.SuspendLayout()
        Me.sp_Filter1.Panel2.SuspendLayout()
        Me.sp_Filter1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_Find_Text
        '
        Me.txt_Find_Text.BackColor = System.Drawing.Color.White
        Me.txt_Find_Text.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_Find_Text.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Find_Text.Location = New System.Drawing.Point(0, 3)
        Me.txt_Find_Text.Name = "txt_Find_Text"
        Me.txt_Find_Text.Size = New System.Drawing.Size(265, 22)
        Me.txt_Find_Text.TabIndex = 119
        '
        'sp_Filter
        '
        Me.sp_Filter.BackColor = System.Drawing.Color.Transparent
        Me.sp_Filter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Filter.IsSplitterFixed = True
        Me.sp_Filter.Location = New System.Drawing.Point(0, 0)
        Me.sp_Filter.Name = "sp_Filter"
        '
        'sp_Filter.Panel1
        '
        Me.sp_Filter.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.sp_Filter.Panel1.Controls.Add(Me.lbl_filter)
        Me.sp_Filter.Panel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        '
        'sp_Filter.Panel2
        '
        Me.sp_Filter.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.sp_Filter.Panel2.Controls.Add(Me.sp_Filter1)
        Me.sp_Filter.Size = New System.Drawing.Size(369, 28)
        Me.sp_Filter.SplitterDistance = 67
        Me.sp_Filter.SplitterWidth = 1
        Me.sp_Filter.TabIndex = 121
        '
        'lbl_filter
        '
        Me.lbl_filter.AutoSize = True
        Me.lbl_filter.BackColor = System.Drawing.Color.Transparent
        Me.lbl_filter.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_filter.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_filter.ForeColor = System.Drawing.Color.Black
        Me.lbl_filter.Location = New System.Drawing.Point(27, 5)
        Me.lbl_filter.Name = "lbl_filter"
        Me.lbl_filter.Size = New System.Drawing.Size(40, 18)
        Me.lbl_filter.TabIndex = 138
        Me.lbl_filter.Text = "Find:"
        Me.lbl_filter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sp_Filter1
        '
        Me.sp_Filter1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Filter1.IsSplitterFixed = True
        Me.sp_Filter1.Location = New System.Drawing.Point(0, 0)
        Me.sp_Filter1.Name = "sp_Filter1"
        '
        'sp_Filter1.Panel1
        '
        Me.sp_Filter1.Panel1.Controls.Add(Me.txt_Find_Text)
        Me.sp_Filter1.Panel1.Margin = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.sp_Filter1.Panel1.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        '
        'sp_Filter1.Panel2
        '
        Me.sp_Filter1.Panel2.Controls.Add(Me.cmd_Find_FindIt)
        Me.sp_Filter1.Panel2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.sp_Filter1.Panel2.Padding = New System.Windows.Forms.Padding(0, 3, 0, 4)
        Me.sp_Filter1.Size = New System.Drawing.Size(301, 28)
        Me.sp_Filter1.SplitterDistance = 265
        Me.sp_Filter1.TabIndex = 122
        '
        'cmd_Find_FindIt
        '
        Me.cmd_Find_FindIt.Image = CType(ImageResources.GetBitmapResource67(), System.Drawing.Image)
        Me.cmd_Find_FindIt.Location = New System.Drawing.Point(0, 0)
        Me.cmd_Find_FindIt.Name = "cmd_Find_FindIt"
        Me.cmd_Find_FindIt.Size = New System.Drawing.Size(30, 26)
        Me.cmd_Find_FindIt.TabIndex = 120
        Me.cmd_Find_FindIt.UseVisualStyleBackColor = True
        '
        'WebFilterPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.sp_Filter)
        Me.Name = "WebFilterPanel"
        Me.Size = New System.Drawing.Size(369, 28)
        Me.sp_Filter.Panel1.ResumeLayout(False)
        Me.sp_Filter.Panel1.PerformLayout()
        Me.sp_Filter.Panel2.ResumeLayout(False)
        Me.sp_Filter.ResumeLayout(False)
        Me.sp_Filter1.Panel1.ResumeLayout(False)
        Me.sp_Filter1.Panel1.PerformLayout()
        Me.sp_Filter1.Panel2.ResumeLayout(False)
        Me.sp_Filter1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
