<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindPanel2
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean-up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FindPanel2))
        Me.lbl_NoMatches = New System.Windows.Forms.Label
        Me.txt_Find = New System.Windows.Forms.TextBox
        Me.cmd_Find_All = New HoverButtonControl
        Me.cmd_Find_Prev = New HoverButtonControl
        Me.cmd_Find_Cancel = New HoverButtonControl
        Me.cmd_Find_Find = New HoverButtonControl
        Me.ctl_Sep_Top_Top = New DividerLine
        Me.ctl__DropShadow1 = New ColorPanel
        Me.SuspendLayout()
        '
        'lbl_NoMatches
        '
        Me.lbl_NoMatches.AutoSize = True
        Me.lbl_NoMatches.BackColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.lbl_NoMatches.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NoMatches.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_NoMatches.Location = New System.Drawing.Point(102, 61)
        Me.lbl_NoMatches.Name = "lbl_NoMatches"
        Me.lbl_NoMatches.Size = New System.Drawing.Size(134, 20)
        Me.lbl_NoMatches.TabIndex = 123
        Me.lbl_NoMatches.Text = "No Matches Found"
        Me.lbl_NoMatches.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_NoMatches.Visible = False
        '
        'txt_Find
        '
        Me.txt_Find.BackColor = System.Drawing.SystemColors.Window
        Me.txt_Find.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Find.Location = New System.Drawing.Point(8, 34)
        Me.txt_Find.Name = "txt_Find"
        Me.txt_Find.Size = New System.Drawing.Size(305, 24)
        Me.txt_Find.TabIndex = 0
        '
        'cmd_Find_All
        '
        Me.cmd_Find_All.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_Find_All.Image = CType(resources.GetObject("cmd_Find_All.Image"), System.Drawing.Bitmap)
        Me.cmd_Find_All.Location = New System.Drawing.Point(166, 84)
        Me.cmd_Find_All.Name = "cmd_Find_All"
        Me.cmd_Find_All.Size = New System.Drawing.Size(64, 29)
        Me.cmd_Find_All.TabIndex = 3
        '
        'cmd_Find_Prev
        '
        Me.cmd_Find_Prev.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_Find_Prev.Image = CType(resources.GetObject("cmd_Find_Prev.Image"), System.Drawing.Bitmap)
        Me.cmd_Find_Prev.Location = New System.Drawing.Point(92, 84)
        Me.cmd_Find_Prev.Name = "cmd_Find_Prev"
        Me.cmd_Find_Prev.Size = New System.Drawing.Size(64, 29)
        Me.cmd_Find_Prev.TabIndex = 2
        '
        'cmd_Find_Cancel
        '
        Me.cmd_Find_Cancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_Find_Cancel.Image = ImageResources.GetBitmapResource55()
        Me.cmd_Find_Cancel.Location = New System.Drawing.Point(241, 84)
        Me.cmd_Find_Cancel.Name = "cmd_Find_Cancel"
        Me.cmd_Find_Cancel.Size = New System.Drawing.Size(64, 29)
        Me.cmd_Find_Cancel.TabIndex = 4
        '
        'cmd_Find_Find
        '
        Me.cmd_Find_Find.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_Find_Find.Image = ImageResources.GetBitmapResource37()
        Me.cmd_Find_Find.Location = New System.Drawing.Point(19, 83)
        Me.cmd_Find_Find.Name = "cmd_Find_Find"
        Me.cmd_Find_Find.Size = New System.Drawing.Size(64, 29)
        Me.cmd_Find_Find.TabIndex = 1
        '
        'ctl_Sep_Top_Top
        '
        Me.ctl_Sep_Top_Top.Location = New System.Drawing.Point(3, 26)
        Me.ctl_Sep_Top_Top.Name = "ctl_Sep_Top_Top"
        Me.ctl_Sep_Top_Top.Style = DividerLine.SeparatorStyle.Horizontal
        Me.ctl_Sep_Top_Top.Size = New System.Drawing.Size(315, 2)
        Me.ctl_Sep_Top_Top.TabIndex = 3
        '
        'ctl__DropShadow1
        '
        Me.ctl__DropShadow1.BackColor = System.Drawing.Color.Transparent
        Me.ctl__DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctl__DropShadow1.Location = New System.Drawing.Point(0, 0)
        Me.ctl__DropShadow1.Name = "ctl__DropShadow1"
        Me.ctl__DropShadow1.Size = New System.Drawing.Size(325, 121)
        Me.ctl__DropShadow1.TabIndex = 119
        '
        'FindPanel2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmd_Find_All)
        Me.Controls.Add(Me.cmd_Find_Prev)
        Me.Controls.Add(Me.txt_Find)
        Me.Controls.Add(Me.lbl_NoMatches)
        Me.Controls.Add(Me.cmd_Find_Cancel)
        Me.Controls.Add(Me.cmd_Find_Find)
        Me.Controls.Add(Me.ctl_Sep_Top_Top)
        Me.Controls.Add(Me.ctl__DropShadow1)
        Me.Name = "FindPanel2"
        Me.Size = New System.Drawing.Size(325, 121)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ctl__DropShadow1 As ColorPanel
    Friend WithEvents ctl_Sep_Top_Top As DividerLine
    Friend WithEvents cmd_Find_Find As HoverButtonControl
    Friend WithEvents cmd_Find_Cancel As HoverButtonControl
    Friend WithEvents lbl_NoMatches As System.Windows.Forms.Label
    Friend WithEvents txt_Find As System.Windows.Forms.TextBox
    Friend WithEvents cmd_Find_Prev As HoverButtonControl
    Friend WithEvents cmd_Find_All As HoverButtonControl

End Class
