<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateSizeFilterPanel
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
        Me.ctl_Sep_Top_Top = New DividerLine
        Me.ctl__DropShadow1 = New ColorPanel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.num_size = New System.Windows.Forms.NumericUpDown
        Me.dt_From = New System.Windows.Forms.DateTimePicker
        Me.chk_MaxDate = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.num_size, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ctl_Sep_Top_Top
        '
        Me.ctl_Sep_Top_Top.Location = New System.Drawing.Point(5, 21)
        Me.ctl_Sep_Top_Top.Name = "ctl_Sep_Top_Top"
        Me.ctl_Sep_Top_Top.SetSeparatorStyle(DividerLine.SeparatorStyle.Horizontal)
        Me.ctl_Sep_Top_Top.Size = New System.Drawing.Size(293, 2)
        Me.ctl_Sep_Top_Top.TabIndex = 98
        '
        'ctl__DropShadow1
        '
        Me.ctl__DropShadow1.BackColor = System.Drawing.Color.Gray
        Me.ctl__DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctl__DropShadow1.Location = New System.Drawing.Point(0, 0)
        Me.ctl__DropShadow1.Name = "ctl__DropShadow1"
        Me.ctl__DropShadow1.Size = New System.Drawing.Size(299, 93)
        Me.ctl__DropShadow1.TabIndex = 2
        '
        'ToolTip1
        '
        '
        'num_size
        '
        Me.num_size.Location = New System.Drawing.Point(90, 30)
        Me.num_size.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.num_size.Name = "num_size"
        Me.num_size.Size = New System.Drawing.Size(47, 20)
        Me.num_size.TabIndex = 107
        Me.ToolTip1.SetToolTip(Me.num_size, "Choose from how many pages back to show the links too")
        Me.num_size.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'dt_From
        '
        Me.dt_From.Location = New System.Drawing.Point(105, 57)
        Me.dt_From.Name = "dt_From"
        Me.dt_From.Size = New System.Drawing.Size(182, 20)
        Me.dt_From.TabIndex = 110
        Me.ToolTip1.SetToolTip(Me.dt_From, "Select the From date")
        Me.dt_From.Value = New Date(2011, 11, 8, 0, 0, 0, 0)
        '
        'chk_MaxDate
        '
        Me.chk_MaxDate.AutoSize = True
        Me.chk_MaxDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.chk_MaxDate.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_MaxDate.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.chk_MaxDate.Location = New System.Drawing.Point(7, 57)
        Me.chk_MaxDate.Name = "chk_MaxDate"
        Me.chk_MaxDate.Size = New System.Drawing.Size(115, 22)
        Me.chk_MaxDate.TabIndex = 111
        Me.chk_MaxDate.Text = "From date :"
        Me.ToolTip1.SetToolTip(Me.chk_MaxDate, "Max date to iterate ")
        Me.chk_MaxDate.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(121, Byte), Integer))
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label3.Location = New System.Drawing.Point(139, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 20)
        Me.Label3.TabIndex = 108
        Me.Label3.Text = "Row"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(121, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label2.Location = New System.Drawing.Point(3, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 18)
        Me.Label2.TabIndex = 106
        Me.Label2.Text = "Uses last"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DateSizeFilterPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chk_MaxDate)
        Me.Controls.Add(Me.dt_From)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.num_size)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ctl_Sep_Top_Top)
        Me.Controls.Add(Me.ctl__DropShadow1)
        Me.Name = "DateSizeFilterPanel"
        Me.Size = New System.Drawing.Size(299, 93)
        CType(Me.num_size, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ctl__DropShadow1 As ColorPanel
    Friend WithEvents ctl_Sep_Top_Top As DividerLine
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents num_size As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dt_From As System.Windows.Forms.DateTimePicker
    Friend WithEvents chk_MaxDate As System.Windows.Forms.CheckBox

End Class
