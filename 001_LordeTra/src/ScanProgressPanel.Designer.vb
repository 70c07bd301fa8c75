<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScanProgressPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pbar_Status = New System.Windows.Forms.ProgressBar
        Me.lbl_Parent_Progress = New System.Windows.Forms.Label
        Me.lbl_Found = New System.Windows.Forms.Label
        Me.lbl_ScanStep = New System.Windows.Forms.Label
        Me.cmd_Resume = New HoverButtonControl
        Me.cmd_Cancel = New HoverButtonControl
        Me.cmd_Pause = New HoverButtonControl
        Me.Ctl_DropShadow1 = New ColorPanel
        Me.lbl_SearchAvail = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lbl_Curr_Dir = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'pbar_Status
        '
        Me.pbar_Status.Location = New System.Drawing.Point(90, 66)
        Me.pbar_Status.Name = "pbar_Status"
        Me.pbar_Status.Size = New System.Drawing.Size(337, 18)
        Me.pbar_Status.TabIndex = 93
        '
        'lbl_Parent_Progress
        '
        Me.lbl_Parent_Progress.BackColor = System.Drawing.Color.FromArgb(CType(CType(93, Byte), Integer), CType(CType(104, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lbl_Parent_Progress.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Parent_Progress.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_Parent_Progress.Location = New System.Drawing.Point(90, 24)
        Me.lbl_Parent_Progress.Name = "lbl_Parent_Progress"
        Me.lbl_Parent_Progress.Size = New System.Drawing.Size(337, 16)
        Me.lbl_Parent_Progress.TabIndex = 95
        Me.lbl_Parent_Progress.Text = "Now searching: "
        Me.lbl_Parent_Progress.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_Found
        '
        Me.lbl_Found.BackColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(137, Byte), Integer))
        Me.lbl_Found.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Found.ForeColor = System.Drawing.Color.Black
        Me.lbl_Found.Location = New System.Drawing.Point(90, 45)
        Me.lbl_Found.Name = "lbl_Found"
        Me.lbl_Found.Size = New System.Drawing.Size(337, 16)
        Me.lbl_Found.TabIndex = 97
        Me.lbl_Found.Text = "lbl_Found"
        Me.lbl_Found.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_ScanStep
        '
        Me.lbl_ScanStep.BackColor = System.Drawing.Color.FromArgb(CType(CType(93, Byte), Integer), CType(CType(104, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lbl_ScanStep.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ScanStep.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_ScanStep.Location = New System.Drawing.Point(3, 24)
        Me.lbl_ScanStep.Name = "lbl_ScanStep"
        Me.lbl_ScanStep.Size = New System.Drawing.Size(81, 60)
        Me.lbl_ScanStep.TabIndex = 101
        Me.lbl_ScanStep.Text = "Now searching: "
        Me.lbl_ScanStep.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmd_Resume
        '
        Me.cmd_Resume.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_Resume.DisplayImage = ImageResources.GetBitmapResource125()
        Me.cmd_Resume.Location = New System.Drawing.Point(433, 20)
        Me.cmd_Resume.Name = "cmd_Resume"
        Me.cmd_Resume.Size = New System.Drawing.Size(39, 31)
        Me.cmd_Resume.TabIndex = 102
        Me.ToolTip1.SetToolTip(Me.cmd_Resume, "Resume the worklist files scan")
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_Cancel.DisplayImage = ImageResources.GetBitmapResource127()
        Me.cmd_Cancel.Location = New System.Drawing.Point(431, 54)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(39, 31)
        Me.cmd_Cancel.TabIndex = 100
        Me.ToolTip1.SetToolTip(Me.cmd_Cancel, "Stop/Cancel the worklist files scan")
        '
        'cmd_Pause
        '
        Me.cmd_Pause.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.cmd_Pause.DisplayImage = ImageResources.GetBitmapResource124()
        Me.cmd_Pause.Location = New System.Drawing.Point(431, 20)
        Me.cmd_Pause.Name = "cmd_Pause"
        Me.cmd_Pause.Size = New System.Drawing.Size(39, 31)
        Me.cmd_Pause.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.cmd_Pause, "Pause the worklist files scan")
        '
        'Ctl_DropShadow1
        '
        Me.Ctl_DropShadow1.BackColor = System.Drawing.Color.Silver
        Me.Ctl_DropShadow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Ctl_DropShadow1.Location = New System.Drawing.Point(0, 0)
        Me.Ctl_DropShadow1.Name = "Ctl_DropShadow1"
        Me.Ctl_DropShadow1.Size = New System.Drawing.Size(480, 90)
        Me.Ctl_DropShadow1.TabIndex = 57
        '
        'lbl_SearchAvail
        '
        Me.lbl_SearchAvail.BackColor = System.Drawing.Color.FromArgb(CType(CType(93, Byte), Integer), CType(CType(104, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lbl_SearchAvail.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SearchAvail.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_SearchAvail.Location = New System.Drawing.Point(87, 4)
        Me.lbl_SearchAvail.Name = "lbl_SearchAvail"
        Me.lbl_SearchAvail.Size = New System.Drawing.Size(337, 16)
        Me.lbl_SearchAvail.TabIndex = 103
        Me.lbl_SearchAvail.Text = "Currently searching ..."
        Me.lbl_SearchAvail.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_Curr_Dir
        '
        Me.lbl_Curr_Dir.BackColor = System.Drawing.Color.FromArgb(CType(CType(93, Byte), Integer), CType(CType(104, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lbl_Curr_Dir.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Curr_Dir.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_Curr_Dir.Location = New System.Drawing.Point(87, 4)
        Me.lbl_Curr_Dir.Name = "lbl_Curr_Dir"
        Me.lbl_Curr_Dir.Size = New System.Drawing.Size(337, 16)
        Me.lbl_Curr_Dir.TabIndex = 104
        Me.lbl_Curr_Dir.Text = "Currently searching ..."
        '
        'ucdS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lbl_Curr_Dir)
        Me.Controls.Add(Me.lbl_SearchAvail)
        Me.Controls.Add(Me.cmd_Resume)
        Me.Controls.Add(Me.lbl_ScanStep)
        Me.Controls.Add(Me.cmd_Cancel)
        Me.Controls.Add(Me.cmd_Pause)
        Me.Controls.Add(Me.lbl_Found)
        Me.Controls.Add(Me.lbl_Parent_Progress)
        Me.Controls.Add(Me.pbar_Status)
        Me.Controls.Add(Me.Ctl_DropShadow1)
        Me.Name = "ucdS"
        Me.Size = New System.Drawing.Size(480, 90)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Ctl_DropShadow1 As ColorPanel
    Friend WithEvents pbar_Status As System.Windows.Forms.ProgressBar
    Friend WithEvents lbl_Parent_Progress As System.Windows.Forms.Label
    Friend WithEvents lbl_Found As System.Windows.Forms.Label
    Friend WithEvents cmd_Pause As HoverButtonControl
    Friend WithEvents cmd_Cancel As HoverButtonControl
    Friend WithEvents lbl_ScanStep As System.Windows.Forms.Label
    Friend WithEvents cmd_Resume As HoverButtonControl
    Friend WithEvents lbl_SearchAvail As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lbl_Curr_Dir As System.Windows.Forms.Label

End Class
