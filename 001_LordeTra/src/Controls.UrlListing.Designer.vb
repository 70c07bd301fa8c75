<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StatusOverlay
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
        Me.StatusBar = New System.Windows.Forms.ProgressBar
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.FileLabel = New System.Windows.Forms.Label
        Me.ActionPicture = New System.Windows.Forms.PictureBox
        Me.CancelButton = New HoverButtonControl
        Me.Ctl__Sep_Left = New DividerLine
        Me.SeparatorFour = New DividerLine
        Me.MiddleSeparator = New DividerLine
        Me.OverwriteSeparator = New DividerLine
        Me.SeparatorOne = New DividerLine
        Me.SeparatorTop = New DividerLine
        Me.DropShadow = New ColorPanel
        CType(Me.ActionPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(12, 119)
        Me.StatusBar.Name = "pbar_Status"
        Me.StatusBar.Size = New System.Drawing.Size(421, 23)
        Me.StatusBar.TabIndex = 92
        '
        'StatusLabel
        '
        Me.StatusLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.StatusLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.StatusLabel.Location = New System.Drawing.Point(9, 145)
        Me.StatusLabel.Name = "lbl_Status"
        Me.StatusLabel.Size = New System.Drawing.Size(424, 16)
        Me.StatusLabel.TabIndex = 93
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FileLabel
        '
        Me.FileLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(103, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.FileLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.FileLabel.Location = New System.Drawing.Point(9, 165)
        Me.FileLabel.Name = "lbl_File"
        Me.FileLabel.Size = New System.Drawing.Size(424, 16)
        Me.FileLabel.TabIndex = 94
        Me.FileLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ActionPicture
        '
        Me.ActionPicture.BackColor = System.Drawing.Color.FromArgb(CType(CType(108, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(138, Byte), Integer))
        Me.ActionPicture.Image = ImageResources.GetBitmapResource121()
        Me.ActionPicture.Location = New System.Drawing.Point(194, 184)
        Me.ActionPicture.Name = "pb_Action"
        Me.ActionPicture.Size = New System.Drawing.Size(29, 29)
        Me.ActionPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ActionPicture.TabIndex = 73
        Me.ActionPicture.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.CancelButton.Image = ImageResources.GetBitmapResource27()
        Me.CancelButton.Location = New System.Drawing.Point(172, 227)
        Me.CancelButton.Name = "cmd_CancelIt"
        Me.CancelButton.Size = New System.Drawing.Size(67, 27)
        Me.CancelButton.TabIndex = 0
        '
        'Ctl__Sep_Left
        '
        Me.Ctl__Sep_Left.Add_BottomLeft = System.Drawing.SystemColors.ControlLight
        Me.Ctl__Sep_Left.Add_TopRight = System.Drawing.SystemColors.ControlDark
        Me.Ctl__Sep_Left.Location = New System.Drawing.Point(434, 66)
        Me.Ctl__Sep_Left.Name = "_ctl__Separator1"
        Me.Ctl__Sep_Left.Orientation = DividerLine.SeparatorStyle.Vertical
        Me.Ctl__Sep_Left.Size = New System.Drawing.Size(2, 47)
        Me.Ctl__Sep_Left.TabIndex = 91
        '
        'SeparatorFour
        '
        Me.SeparatorFour.Add_BottomLeft = System.Drawing.SystemColors.ControlDarkDark
        Me.SeparatorFour.Add_TopRight = System.Drawing.SystemColors.ControlDark
        Me.SeparatorFour.Location = New System.Drawing.Point(12, 66)
        Me.SeparatorFour.Name = "grp_Sep_TOP"
        Me.SeparatorFour.Orientation = DividerLine.SeparatorStyle.Vertical
        Me.SeparatorFour.Size = New System.Drawing.Size(2, 47)
        Me.SeparatorFour.TabIndex = 90
        '
        'MiddleSeparator
        '
        Me.MiddleSeparator.Add_BottomLeft = System.Drawing.SystemColors.ControlDarkDark
        Me.MiddleSeparator.Add_TopRight = System.Drawing.SystemColors.ControlDark
        Me.MiddleSeparator.Location = New System.Drawing.Point(12, 66)
        Me.MiddleSeparator.Name = "ctl_Sep_Overwrite_Placeholder"
        Me.MiddleSeparator.Orientation = DividerLine.SeparatorStyle.Horizontal
        Me.MiddleSeparator.Size = New System.Drawing.Size(424, 2)
        Me.MiddleSeparator.TabIndex = 89
        '
        'OverwriteSeparator
        '
        Me.OverwriteSeparator.Location = New System.Drawing.Point(12, 111)
        Me.OverwriteSeparator.Name = "ctl__Sep_Middle"
        Me.OverwriteSeparator.Orientation = DividerLine.SeparatorStyle.Horizontal
        Me.OverwriteSeparator.Size = New System.Drawing.Size(424, 2)
        Me.OverwriteSeparator.TabIndex = 74
        '
        'SeparatorOne
        '
        Me.SeparatorOne.Location = New System.Drawing.Point(0, 219)
        Me.SeparatorOne.Name = "Ctl__Separator41"
        Me.SeparatorOne.Orientation = DividerLine.SeparatorStyle.Horizontal
        Me.SeparatorOne.Size = New System.Drawing.Size(445, 2)
        Me.SeparatorOne.TabIndex = 72
        '
        'SeparatorTop
        '
        Me.SeparatorTop.Location = New System.Drawing.Point(3, 30)
        Me.SeparatorTop.Name = "Ctl__Sep_Left"
        Me.SeparatorTop.Orientation = DividerLine.SeparatorStyle.Horizontal
        Me.SeparatorTop.Size = New System.Drawing.Size(442, 2)
        Me.SeparatorTop.TabIndex = 70
        '
        'DropShadow
        '
        Me.DropShadow.BackColor = System.Drawing.Color.Silver
        Me.DropShadow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DropShadow.Location = New System.Drawing.Point(0, 0)
        Me.DropShadow.Name = "Ctl_DropShadow1"
        Me.DropShadow.Size = New System.Drawing.Size(448, 262)
        Me.DropShadow.TabIndex = 56
        '
        'StatusOverlay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.FileLabel)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.Ctl__Sep_Left)
        Me.Controls.Add(Me.SeparatorFour)
        Me.Controls.Add(Me.MiddleSeparator)
        Me.Controls.Add(Me.OverwriteSeparator)
        Me.Controls.Add(Me.ActionPicture)
        Me.Controls.Add(Me.SeparatorOne)
        Me.Controls.Add(Me.SeparatorTop)
        Me.Controls.Add(Me.DropShadow)
        Me.Name = "ctl_UrlListing"
        Me.Size = New System.Drawing.Size(448, 262)
        CType(Me.ActionPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DropShadow As ColorPanel
    Friend WithEvents SeparatorTop As DividerLine
    Friend WithEvents SeparatorOne As DividerLine
    Friend WithEvents ActionPicture As System.Windows.Forms.PictureBox
    Friend WithEvents OverwriteSeparator As DividerLine
    Friend WithEvents MiddleSeparator As DividerLine
    Friend WithEvents SeparatorFour As DividerLine
    Friend WithEvents Ctl__Sep_Left As DividerLine
    Friend WithEvents StatusBar As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents FileLabel As System.Windows.Forms.Label
    Friend WithEvents CancelButton As HoverButtonControl

End Class
