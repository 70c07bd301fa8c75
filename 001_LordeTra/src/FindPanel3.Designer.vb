<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindPanel3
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
    Friend WithEvents txt_Find_Text As System.Windows.Forms.TextBox
    Friend WithEvents cmd_Find_FindIt As HoverButtonControl
    Friend WithEvents ctl__DropShadow1 As ColorPanel
    Friend WithEvents pan_Find As System.Windows.Forms.Panel
    Friend WithEvents lbl_Index As System.Windows.Forms.Label
    Friend WithEvents lbl_Step As System.Windows.Forms.Label
    Friend WithEvents pbar_Status As System.Windows.Forms.ProgressBar
    Friend WithEvents lbl_Warning As System.Windows.Forms.Label
    Friend WithEvents lbl_WordCount As System.Windows.Forms.Label
    Friend WithEvents lbl_TotalWords As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.txt_Find_Text = New System.Windows.Forms.TextBox
        Me.cmd_Find_FindIt = New HoverButtonControl
        Me.ctl__DropShadow1 = New ColorPanel
        Me.pan_Find = New System.Windows.Forms.Panel
        Me.lbl_Index = New System.Windows.Forms.Label
        Me.lbl_Step = New System.Windows.Forms.Label
        Me.pbar_Status = New System.Windows.Forms.ProgressBar
        Me.lbl_Warning = New System.Windows.Forms.Label
        Me.lbl_WordCount = New System.Windows.Forms.Label
        Me.lbl_TotalWords = New System.Windows.Forms.Label
        Me.pan_Find.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_Find_Text
        '
        Me.txt_Find_Text.AcceptsReturn = True
        Me.txt_Find_Text.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_Find_Text.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_Find_Text.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Find_Text.Location = New System.Drawing.Point(0, 0)
        Me.txt_Find_Text.Margin = New System.Windows.Forms.Padding(0)
        Me.txt_Find_Text.Name = "txt_Find_Text"
        Me.txt_Find_Text.Size = New System.Drawing.Size(633, 28)
        Me.txt_Find_Text.TabIndex = 0
        '
        'cmd_Find_FindIt
        '
        Me.cmd_Find_FindIt.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_Find_FindIt.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmd_Find_FindIt.ButtonImage = ImageResources.GetBitmapResource39()
        Me.cmd_Find_FindIt.Location = New System.Drawing.Point(646, 42)
        Me.cmd_Find_FindIt.Name = "cmd_Find_FindIt"
        Me.cmd_Find_FindIt.Size = New System.Drawing.Size(77, 30)
        Me.cmd_Find_FindIt.TabIndex = 1
        '
        'ctl__DropShadow1
        '
        Me.ctl__DropShadow1.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctl__DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctl__DropShadow1.Location = New System.Drawing.Point(0, 0)
        Me.ctl__DropShadow1.Margin = New System.Windows.Forms.Padding(0)
        Me.ctl__DropShadow1.Name = "ctl__DropShadow1"
        Me.ctl__DropShadow1.Size = New System.Drawing.Size(735, 175)
        Me.ctl__DropShadow1.TabIndex = 2
        Me.ctl__DropShadow1.TabStop = False
        '
        'pan_Find
        '
        Me.pan_Find.BackColor = System.Drawing.SystemColors.Window
        Me.pan_Find.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pan_Find.Controls.Add(Me.txt_Find_Text)
        Me.pan_Find.Location = New System.Drawing.Point(6, 37)
        Me.pan_Find.Margin = New System.Windows.Forms.Padding(0)
        Me.pan_Find.Name = "pan_Find"
        Me.pan_Find.Size = New System.Drawing.Size(637, 35)
        Me.pan_Find.TabIndex = 79
        '
        'lbl_Index
        '
        Me.lbl_Index.BackColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(103, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.lbl_Index.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_Index.Location = New System.Drawing.Point(23, 72)
        Me.lbl_Index.Name = "lbl_Index"
        Me.lbl_Index.Size = New System.Drawing.Size(309, 13)
        Me.lbl_Index.TabIndex = 80
        Me.lbl_Index.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Step
        '
        Me.lbl_Step.BackColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(137, Byte), Integer))
        Me.lbl_Step.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_Step.Location = New System.Drawing.Point(3, 114)
        Me.lbl_Step.Margin = New System.Windows.Forms.Padding(8, 0, 8, 3)
        Me.lbl_Step.Name = "lbl_Step"
        Me.lbl_Step.Padding = New System.Windows.Forms.Padding(3, 0, 8, 3)
        Me.lbl_Step.Size = New System.Drawing.Size(229, 16)
        Me.lbl_Step.TabIndex = 81
        Me.lbl_Step.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbar_Status
        '
        Me.pbar_Status.Location = New System.Drawing.Point(26, 88)
        Me.pbar_Status.Name = "pbar_Status"
        Me.pbar_Status.Size = New System.Drawing.Size(407, 23)
        Me.pbar_Status.TabIndex = 93
        Me.pbar_Status.Visible = False
        '
        'lbl_Warning
        '
        Me.lbl_Warning.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.lbl_Warning.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_Warning.Location = New System.Drawing.Point(3, 130)
        Me.lbl_Warning.Name = "lbl_Warning"
        Me.lbl_Warning.Size = New System.Drawing.Size(372, 18)
        Me.lbl_Warning.TabIndex = 94
        Me.lbl_Warning.Text = "warning"
        Me.lbl_Warning.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_WordCount
        '
        Me.lbl_WordCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(147, Byte), Integer))
        Me.lbl_WordCount.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_WordCount.Location = New System.Drawing.Point(3, 149)
        Me.lbl_WordCount.Margin = New System.Windows.Forms.Padding(8, 0, 8, 3)
        Me.lbl_WordCount.Name = "lbl_WordCount"
        Me.lbl_WordCount.Padding = New System.Windows.Forms.Padding(3, 0, 8, 3)
        Me.lbl_WordCount.Size = New System.Drawing.Size(193, 16)
        Me.lbl_WordCount.TabIndex = 95
        Me.lbl_WordCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_TotalWords
        '
        Me.lbl_TotalWords.BackColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(147, Byte), Integer))
        Me.lbl_TotalWords.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_TotalWords.Location = New System.Drawing.Point(195, 149)
        Me.lbl_TotalWords.Margin = New System.Windows.Forms.Padding(8, 0, 8, 3)
        Me.lbl_TotalWords.Name = "lbl_TotalWords"
        Me.lbl_TotalWords.Padding = New System.Windows.Forms.Padding(3, 0, 8, 3)
        Me.lbl_TotalWords.Size = New System.Drawing.Size(176, 16)
        Me.lbl_TotalWords.TabIndex = 96
        Me.lbl_TotalWords.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FindPanel3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lbl_TotalWords)
        Me.Controls.Add(Me.pbar_Status)
        Me.Controls.Add(Me.lbl_WordCount)
        Me.Controls.Add(Me.lbl_Warning)
        Me.Controls.Add(Me.lbl_Step)
        Me.Controls.Add(Me.lbl_Index)
        Me.Controls.Add(Me.pan_Find)
        Me.Controls.Add(Me.cmd_Find_FindIt)
        Me.Controls.Add(Me.ctl__DropShadow1)
        Me.Margin = New System.Windows.Forms.Padding(3, 3, 8, 6)
        Me.Name = "ucFind"
        Me.Size = New System.Drawing.Size(735, 175)
        Me.pan_Find.ResumeLayout(False)
        Me.pan_Find.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
