<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressOverlay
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
        Me.pbar_Status = New System.Windows.Forms.ProgressBar
        Me.lbl_Parent_Progress = New System.Windows.Forms.Label
        Me._ctl__Separator2 = New DividerLine
        Me._ctl__Separator1 = New DividerLine
        Me.cmd_CancelIt = New HoverButtonControl
        Me.Ctl_DropShadow1 = New ColorPanel
        Me.SuspendLayout()
        '
        'pbar_Status
        '
        Me.pbar_Status.Location = New System.Drawing.Point(14, 48)
        Me.pbar_Status.Name = "pbar_Status"
        Me.pbar_Status.Size = New System.Drawing.Size(328, 23)
        Me.pbar_Status.TabIndex = 94
        '
        'lbl_Parent_Progress
        '
        Me.lbl_Parent_Progress.BackColor = System.Drawing.Color.FromArgb(CType(CType(93, Byte), Integer), CType(CType(104, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lbl_Parent_Progress.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Parent_Progress.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_Parent_Progress.Location = New System.Drawing.Point(11, 74)
        Me.lbl_Parent_Progress.Name = "lbl_Parent_Progress"
        Me.lbl_Parent_Progress.Size = New System.Drawing.Size(334, 42)
        Me.lbl_Parent_Progress.TabIndex = 104
        Me.lbl_Parent_Progress.Text = "Processing....... Please wait........ "
        Me.lbl_Parent_Progress.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_ctl__Separator2
        '
        Me._ctl__Separator2.Location = New System.Drawing.Point(6, 30)
        Me._ctl__Separator2.Name = "_ctl__Separator2"
        Me._ctl__Separator2.SetSeparatorStyle(DividerLine.SeparatorStyle.Horizontal)
        Me._ctl__Separator2.Size = New System.Drawing.Size(342, 2)
        Me._ctl__Separator2.TabIndex = 103
        '
        '_ctl__Separator1
        '
        Me._ctl__Separator1.Location = New System.Drawing.Point(6, 127)
        Me._ctl__Separator1.Name = "_ctl__Separator1"
        Me._ctl__Separator1.SetSeparatorStyle(DividerLine.SeparatorStyle.Horizontal)
        Me._ctl__Separator1.Size = New System.Drawing.Size(342, 2)
        Me._ctl__Separator1.TabIndex = 102
        '
        'cmd_CancelIt
        '
        Me.cmd_CancelIt.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_CancelIt.SetImage(ImageResources.GetBitmapResource27())
        Me.cmd_CancelIt.Location = New System.Drawing.Point(138, 135)
        Me.cmd_CancelIt.Name = "cmd_CancelIt"
        Me.cmd_CancelIt.Size = New System.Drawing.Size(77, 33)
        Me.cmd_CancelIt.TabIndex = 0
        '
        'Ctl_DropShadow1
        '
        Me.Ctl_DropShadow1.BackColor = System.Drawing.Color.Silver
        Me.Ctl_DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Ctl_DropShadow1.Location = New System.Drawing.Point(0, 0)
        Me.Ctl_DropShadow1.Name = "Ctl_DropShadow1"
        Me.Ctl_DropShadow1.Size = New System.Drawing.Size(355, 181)
        Me.Ctl_DropShadow1.TabIndex = 105
        '
        'ProgressOverlay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lbl_Parent_Progress)
        Me.Controls.Add(Me._ctl__Separator2)
        Me.Controls.Add(Me._ctl__Separator1)
        Me.Controls.Add(Me.cmd_CancelIt)
        Me.Controls.Add(Me.pbar_Status)
        Me.Controls.Add(Me.Ctl_DropShadow1)
        Me.Name = "ProgressOverlay"
        Me.Size = New System.Drawing.Size(355, 181)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbar_Status As System.Windows.Forms.ProgressBar
    Friend WithEvents cmd_CancelIt As HoverButtonControl
    Friend WithEvents _ctl__Separator1 As DividerLine
    Friend WithEvents _ctl__Separator2 As DividerLine
    Friend WithEvents lbl_Parent_Progress As System.Windows.Forms.Label
    Friend WithEvents Ctl_DropShadow1 As ColorPanel

End Class
