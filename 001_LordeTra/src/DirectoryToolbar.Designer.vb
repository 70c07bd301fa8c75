<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DirectoryToolbar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DirectoryToolbar))
        Me.ts = New System.Windows.Forms.ToolStrip
        Me.ts_Dir_MouseHover = New System.Windows.Forms.ToolStripButton
        Me.ts_Dir_Separator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ts_Dir_Expand = New System.Windows.Forms.ToolStripButton
        Me.ts_Dir_Find = New System.Windows.Forms.ToolStripButton
        Me.ts_Dir_Save = New System.Windows.Forms.ToolStripButton
        Me.ts_Dir_Separator = New System.Windows.Forms.ToolStripSeparator
        Me.ts_Dir_Cut = New System.Windows.Forms.ToolStripButton
        Me.ts_Dir_Project = New System.Windows.Forms.ToolStripComboBox
        Me.ts.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts
        '
        Me.ts.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.ts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ts.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_Dir_MouseHover, Me.ts_Dir_Separator1, Me.ts_Dir_Expand, Me.ts_Dir_Find, Me.ts_Dir_Save, Me.ts_Dir_Separator, Me.ts_Dir_Cut, Me.ts_Dir_Project})
        Me.ts.Location = New System.Drawing.Point(4, 4)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(386, 40)
        Me.ts.TabIndex = 31
        Me.ts.Text = "ToolStrip1"
        '
        'ts_Dir_MouseHover
        '
        Me.ts_Dir_MouseHover.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_Dir_MouseHover.Image = CType(resources.GetObject("ts_Dir_MouseHover.Image"), System.Drawing.Image)
        Me.ts_Dir_MouseHover.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ts_Dir_MouseHover.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_Dir_MouseHover.Name = "ts_Dir_MouseHover"
        Me.ts_Dir_MouseHover.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.ts_Dir_MouseHover.Size = New System.Drawing.Size(24, 37)
        Me.ts_Dir_MouseHover.Text = "Soft expand"
        '
        'ts_Dir_Separator1
        '
        Me.ts_Dir_Separator1.Name = "ts_Dir_Separator1"
        Me.ts_Dir_Separator1.Size = New System.Drawing.Size(6, 40)
        '
        'ts_Dir_Expand
        '
        Me.ts_Dir_Expand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_Dir_Expand.Image = CType(resources.GetObject("ts_Dir_Expand.Image"), System.Drawing.Image)
        Me.ts_Dir_Expand.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ts_Dir_Expand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_Dir_Expand.Name = "ts_Dir_Expand"
        Me.ts_Dir_Expand.Size = New System.Drawing.Size(24, 37)
        Me.ts_Dir_Expand.Text = "Expand"
        '
        'ts_Dir_Find
        '
        Me.ts_Dir_Find.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_Dir_Find.Image = ImageResources.GetBitmapResource67()
        Me.ts_Dir_Find.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_Dir_Find.Name = "ts_Dir_Find"
        Me.ts_Dir_Find.Size = New System.Drawing.Size(28, 37)
        Me.ts_Dir_Find.Text = "Find text"
        Me.ts_Dir_Find.ToolTipText = "Find text"
        '
        'ts_Dir_Save
        '
        Me.ts_Dir_Save.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_Dir_Save.Image = ImageResources.GetBitmapResource138()
        Me.ts_Dir_Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_Dir_Save.Name = "ts_Dir_Save"
        Me.ts_Dir_Save.Size = New System.Drawing.Size(28, 37)
        Me.ts_Dir_Save.Text = "Save Tree"
        Me.ts_Dir_Save.ToolTipText = "Save current links to a file. Later the links might be re-import back. To re-imp" & _
            "ort click in the 'Latest' on the top of the current page."
        '
        'ts_Dir_Separator
        '
        Me.ts_Dir_Separator.Name = "ts_Dir_Separator"
        Me.ts_Dir_Separator.Size = New System.Drawing.Size(6, 40)
        '
        'ts_Dir_Cut
        '
        Me.ts_Dir_Cut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_Dir_Cut.Image = CType(resources.GetObject("ts_Dir_Cut.Image"), System.Drawing.Image)
        Me.ts_Dir_Cut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_Dir_Cut.Name = "ts_Dir_Cut"
        Me.ts_Dir_Cut.Size = New System.Drawing.Size(28, 37)
        Me.ts_Dir_Cut.Text = "Clear"
        '
        'ts_Dir_Project
        '
        Me.ts_Dir_Project.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ts_Dir_Project.Name = "ts_Dir_Project"
        '
        'DirectoryToolbar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.Controls.Add(Me.ts)
        Me.Name = "DirectoryToolbar"
        Me.Padding = New System.Windows.Forms.Padding(4)
        Me.Size = New System.Drawing.Size(394, 48)
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents ts_Dir_MouseHover As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Dir_Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_Dir_Expand As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Dir_Cut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Dir_Save As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Dir_Find As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Dir_Separator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_Dir_Project As System.Windows.Forms.ToolStripComboBox

End Class
