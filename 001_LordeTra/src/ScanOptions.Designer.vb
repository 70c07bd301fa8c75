<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class ScanOptions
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
        Me.components = New System.ComponentModel.Container()
        Me.ctl__DropShadow1 = New ColorPanel()
        Me.chk_Scan_ExecAuto = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.grp_Sep_TOP = New DividerLine()
        Me.SuspendLayout()
        '
        'ctl__DropShadow1
        '
        Me.ctl__DropShadow1.BackColor = System.Drawing.Color.DarkGray
        Me.ctl__DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctl__DropShadow1.Location = New System.Drawing.Point(0, 0)
        Me.ctl__DropShadow1.Margin = New System.Windows.Forms.Padding(0)
        Me.ctl__DropShadow1.Name = "ctl__DropShadow1"
        Me.ctl__DropShadow1.Size = New System.Drawing.Size(356, 98)
        Me.ctl__DropShadow1.TabIndex = 3
        Me.ctl__DropShadow1.TabStop = False
        '
        'chk_Scan_ExecAuto
        '
        Me.chk_Scan_ExecAuto.AutoSize = True
        Me.chk_Scan_ExecAuto.BackColor = System.Drawing.Color.FromArgb(CType(CType(94, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.chk_Scan_ExecAuto.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.chk_Scan_ExecAuto.Location = New System.Drawing.Point(14, 34)
        Me.chk_Scan_ExecAuto.Name = "chk_Scan_ExecAuto"
        Me.chk_Scan_ExecAuto.Size = New System.Drawing.Size(149, 17)
        Me.chk_Scan_ExecAuto.TabIndex = 9
        Me.chk_Scan_ExecAuto.Text = "Auto-Execute on Start"
        Me.ToolTip1.SetToolTip(Me.chk_Scan_ExecAuto, "Automatically execute your scraping prodecures on application start.")
        Me.chk_Scan_ExecAuto.UseVisualStyleBackColor = False
        '
        'grp_Sep_TOP
        '
        Me.grp_Sep_TOP.Location = New System.Drawing.Point(3, 21)
        Me.grp_Sep_TOP.Name = "grp_Sep_TOP"
        Me.grp_Sep_TOP.LineStyle = DividerLine.SeparatorStyle.Horizontal
        Me.grp_Sep_TOP.Size = New System.Drawing.Size(345, 2)
        Me.grp_Sep_TOP.TabIndex = 76
        '
        'MainOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grp_Sep_TOP)
        Me.Controls.Add(Me.chk_Scan_ExecAuto)
        Me.Controls.Add(Me.ctl__DropShadow1)
        Me.Name = "MainOptions"
        Me.Size = New System.Drawing.Size(356, 98)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ctl__DropShadow1 As ColorPanel
    Friend WithEvents chk_Scan_ExecAuto As CheckBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents grp_Sep_TOP As DividerLine
End Class
