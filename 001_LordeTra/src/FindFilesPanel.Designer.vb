<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindFilesPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal e As Boolean)
        Try
            If e AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(e)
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
        Me.find_dropShad = New ColorPanel()
        Me.pan_Find = New System.Windows.Forms.Panel()
        Me.txt_FileName = New System.Windows.Forms.TextBox()
        Me.cmd_Find_FindIt = New HoverButtonControl()
        Me.lbl_Files = New System.Windows.Forms.Label()
        Me.lbl_find1 = New System.Windows.Forms.Label()
        Me.dt_From = New System.Windows.Forms.DateTimePicker()
        Me.dt_To = New System.Windows.Forms.DateTimePicker()
        Me.lbl_rind4 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.num_size = New System.Windows.Forms.NumericUpDown()
        Me.lbl_find3 = New System.Windows.Forms.Label()
        Me.lbl_find4 = New System.Windows.Forms.Label()
        Me.pan_Find.SuspendLayout()
        CType(Me.num_size, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'find_dropShad
        '
        Me.find_dropShad.BackColor = System.Drawing.Color.Transparent
        Me.find_dropShad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.find_dropShad.Location = New System.Drawing.Point(0, 0)
        Me.find_dropShad.Name = "find_dropShad"
        Me.find_dropShad.Size = New System.Drawing.Size(359, 154)
        Me.find_dropShad.TabIndex = 0
        '
        'pan_Find
        '
        Me.pan_Find.BackColor = System.Drawing.SystemColors.Window
        Me.pan_Find.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pan_Find.Controls.Add(Me.txt_FileName)
        Me.pan_Find.Location = New System.Drawing.Point(81, 33)
        Me.pan_Find.Margin = New System.Windows.Forms.Padding(0)
        Me.pan_Find.Name = "pan_Find"
        Me.pan_Find.Size = New System.Drawing.Size(174, 20)
        Me.pan_Find.TabIndex = 80
        '
        'txt_FileName
        '
        Me.txt_FileName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_FileName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_FileName.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FileName.Location = New System.Drawing.Point(0, 0)
        Me.txt_FileName.Margin = New System.Windows.Forms.Padding(0)
        Me.txt_FileName.Name = "txt_FileName"
        Me.txt_FileName.Size = New System.Drawing.Size(170, 19)
        Me.txt_FileName.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.txt_FileName, "Enter a search term")
        '
        'cmd_Find_FindIt
        '
        Me.cmd_Find_FindIt.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_Find_FindIt.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmd_Find_FindIt.Image = ImageResources.GetBitmapResource36()
        Me.cmd_Find_FindIt.Location = New System.Drawing.Point(258, 29)
        Me.cmd_Find_FindIt.Name = "cmd_Find_FindIt"
        Me.cmd_Find_FindIt.Size = New System.Drawing.Size(65, 29)
        Me.cmd_Find_FindIt.TabIndex = 82
        Me.ToolTip1.SetToolTip(Me.cmd_Find_FindIt, "Find it")
        '
        'lbl_Files
        '
        Me.lbl_Files.AutoSize = True
        Me.lbl_Files.BackColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(111, Byte), Integer))
        Me.lbl_Files.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Files.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_Files.Location = New System.Drawing.Point(3, 33)
        Me.lbl_Files.Name = "lbl_Files"
        Me.lbl_Files.Size = New System.Drawing.Size(75, 18)
        Me.lbl_Files.TabIndex = 83
        Me.lbl_Files.Text = "Search terms:"
        Me.lbl_Files.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_find1
        '
        Me.lbl_find1.AutoSize = True
        Me.lbl_find1.BackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.lbl_find1.Font = New System.Drawing.Font("Segoe UI", 11.25!)
        Me.lbl_find1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_find1.Location = New System.Drawing.Point(3, 59)
        Me.lbl_find1.Name = "lbl_find1"
        Me.lbl_find1.Size = New System.Drawing.Size(79, 18)
        Me.lbl_find1.TabIndex = 84
        Me.lbl_find1.Text = "From Date:"
        Me.lbl_find1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dt_From
        '
        Me.dt_From.Location = New System.Drawing.Point(81, 59)
        Me.dt_From.Name = "dt_From"
        Me.dt_From.Size = New System.Drawing.Size(174, 20)
        Me.dt_From.TabIndex = 85
        Me.ToolTip1.SetToolTip(Me.dt_From, "When the file was created")
        Me.dt_From.Value = New Date(2011, 11, 8, 0, 0, 0, 0)
        '
        'dt_To
        '
        Me.dt_To.Location = New System.Drawing.Point(81, 86)
        Me.dt_To.Name = "dt_To"
        Me.dt_To.Size = New System.Drawing.Size(174, 20)
        Me.dt_To.TabIndex = 86
        Me.ToolTip1.SetToolTip(Me.dt_To, "When the file was created")
        '
        'lbl_rind4
        '
        Me.lbl_rind4.AutoSize = True
        Me.lbl_rind4.BackColor = System.Drawing.Color.FromArgb(CType(CType(106, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.lbl_rind4.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_rind4.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_rind4.Location = New System.Drawing.Point(3, 112)
        Me.lbl_rind4.Name = "lbl_rind4"
        Me.lbl_rind4.Size = New System.Drawing.Size(64, 18)
        Me.lbl_rind4.TabIndex = 87
        Me.lbl_rind4.Text = "What size:"
        Me.lbl_rind4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'num_size
        '
        Me.num_size.Location = New System.Drawing.Point(81, 112)
        Me.num_size.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.num_size.Name = "num_size"
        Me.num_size.Size = New System.Drawing.Size(64, 20)
        Me.num_size.TabIndex = 88
        Me.ToolTip1.SetToolTip(Me.num_size, "The maximum size of the displayed images to return")
        Me.num_size.Value = New Decimal(New Integer() {99, 0, 0, 0})
        '
        'lbl_find3
        '
        Me.lbl_find3.AutoSize = True
        Me.lbl_find3.BackColor = System.Drawing.Color.FromArgb(CType(CType(106, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.lbl_find3.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_find3.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_find3.Location = New System.Drawing.Point(156, 112)
        Me.lbl_find3.Name = "lbl_find3"
        Me.lbl_find3.Size = New System.Drawing.Size(31, 20)
        Me.lbl_find3.TabIndex = 89
        Me.lbl_find3.Text = " MB"
        '
        'lbl_find4
        '
        Me.lbl_find4.AutoSize = True
        Me.lbl_find4.BackColor = System.Drawing.Color.FromArgb(CType(CType(97, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.lbl_find4.Font = New System.Drawing.Font("Segoe UI", 11.25!)
        Me.lbl_find4.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_find4.Location = New System.Drawing.Point(3, 86)
        Me.lbl_find4.Name = "lbl_find4"
        Me.lbl_find4.Size = New System.Drawing.Size(61, 18)
        Me.lbl_find4.TabIndex = 90
        Me.lbl_find4.Text = "To Date:"
        Me.lbl_find4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FindFilesPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.Controls.Add(Me.lbl_find4)
        Me.Controls.Add(Me.lbl_find3)
        Me.Controls.Add(Me.num_size)
        Me.Controls.Add(Me.lbl_rind4)
        Me.Controls.Add(Me.dt_To)
        Me.Controls.Add(Me.dt_From)
        Me.Controls.Add(Me.lbl_find1)
        Me.Controls.Add(Me.lbl_Files)
        Me.Controls.Add(Me.cmd_Find_FindIt)
        Me.Controls.Add(Me.pan_Find)
        Me.Controls.Add(Me.find_dropShad)
        Me.Name = "FindFilesPanel"
        Me.Size = New System.Drawing.Size(359, 154)
        Me.pan_Find.ResumeLayout(False)
        Me.pan_Find.PerformLayout()
        CType(Me.num_size, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents find_dropShad As ColorPanel
    Friend WithEvents pan_Find As System.Windows.Forms.Panel
    Friend WithEvents txt_FileName As System.Windows.Forms.TextBox
    Friend WithEvents cmd_Find_FindIt As HoverButtonControl
    Friend WithEvents lbl_Files As System.Windows.Forms.Label
    Friend WithEvents lbl_find1 As System.Windows.Forms.Label
    Friend WithEvents dt_From As System.Windows.Forms.DateTimePicker
    Friend WithEvents dt_To As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbl_rind4 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents num_size As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_find3 As System.Windows.Forms.Label
    Friend WithEvents lbl_find4 As System.Windows.Forms.Label

End Class
