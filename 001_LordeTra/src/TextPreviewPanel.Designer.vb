<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextPreviewPanel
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
        Me.TextSplitter = New System.Windows.Forms.SplitContainer()
        Me.OutputBox = New System.Windows.Forms.RichTextBox()
        Me.TextContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenWithMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindNextMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindPrevMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveAsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintPreviewMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineNumberLabel = New System.Windows.Forms.Label()
        Me.CaptionLabelOne = New System.Windows.Forms.Label()
        Me.FileLabel = New System.Windows.Forms.Label()
        Me.SizeLabel = New System.Windows.Forms.Label()
        Me.CaptionLabelTwo = New System.Windows.Forms.Label()
        Me.CaptionLabelThree = New System.Windows.Forms.Label()
        Me.DateLabel = New System.Windows.Forms.Label()
        Me.CaptionLabelFour = New System.Windows.Forms.Label()
        Me.CaptionLabelFive = New System.Windows.Forms.Label()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.FileStats = New ShadowBackdrop()
        Me.TextSplitter.Panel1.SuspendLayout()
        Me.TextSplitter.Panel2.SuspendLayout()
        Me.TextSplitter.SuspendLayout()
        Me.TextContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextSplitter
        '
        Me.TextSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextSplitter.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.TextSplitter.IsSplitterFixed = True
        Me.TextSplitter.Location = New System.Drawing.Point(0, 0)
        Me.TextSplitter.Name = "sp_ctl_text"
        Me.TextSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'TextSplitter.Panel1
        '
        Me.TextSplitter.Panel1.Controls.Add(Me.OutputBox)
        '
        'TextSplitter.Panel2
        '
        Me.TextSplitter.Panel2.Controls.Add(Me.LineNumberLabel)
        Me.TextSplitter.Panel2.Controls.Add(Me.CaptionLabelOne)
        Me.TextSplitter.Panel2.Controls.Add(Me.FileLabel)
        Me.TextSplitter.Panel2.Controls.Add(Me.SizeLabel)
        Me.TextSplitter.Panel2.Controls.Add(Me.CaptionLabelTwo)
        Me.TextSplitter.Panel2.Controls.Add(Me.CaptionLabelThree)
        Me.TextSplitter.Panel2.Controls.Add(Me.DateLabel)
        Me.TextSplitter.Panel2.Controls.Add(Me.CaptionLabelFour)
        Me.TextSplitter.Panel2.Controls.Add(Me.CaptionLabelFive)
        Me.TextSplitter.Panel2.Controls.Add(Me.PathLabel)
        Me.TextSplitter.Panel2.Controls.Add(Me.FileStats)
        Me.TextSplitter.Size = New System.Drawing.Size(764, 525)
        Me.TextSplitter.SplitterDistance = 445
        Me.TextSplitter.TabIndex = 0
        '
        'OutputBox
        '
        Me.OutputBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.OutputBox.ContextMenuStrip = Me.TextContextMenu
        Me.OutputBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutputBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OutputBox.Location = New System.Drawing.Point(0, 0)
        Me.OutputBox.Name = "txt_out"
        Me.OutputBox.Size = New System.Drawing.Size(764, 445)
        Me.OutputBox.TabIndex = 0
        Me.OutputBox.Text = String.Empty
        '
        'TextContextMenu
        '
        Me.TextContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenWithMenuItem, Me.FindMenuItem, Me.FindNextMenuItem, Me.FindPrevMenuItem, Me.Separator, Me.SaveAsMenuItem, Me.CopyMenuItem, Me.PrintPreviewMenuItem, Me.PrintMenuItem})
        Me.TextContextMenu.Name = "mnu_TextBox"
        Me.TextContextMenu.Size = New System.Drawing.Size(221, 186)
        '
        'OpenWithMenuItem
        '
        Me.OpenWithMenuItem.Image = ImageResources.GetBitmapResource78()
        Me.OpenWithMenuItem.Name = "mnu_textbox_openwith"
        Me.OpenWithMenuItem.ShortcutKeyDisplayString = "CTRL+AMP"
        Me.OpenWithMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.OpenWithMenuItem.Text = "Open With..."
        '
        'FindMenuItem
        '
        Me.FindMenuItem.Image = ImageResources.GetBitmapResource67()
        Me.FindMenuItem.Name = "mnu_text_Find"
        Me.FindMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.FindMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.FindMenuItem.Text = "&Find"
        '
        'FindNextMenuItem
        '
        Me.FindNextMenuItem.Image = ImageResources.GetBitmapResource131()
        Me.FindNextMenuItem.Name = "mnu_TextBox_FindNext"
        Me.FindNextMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.FindNextMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.FindNextMenuItem.Text = "F&ind next"
        '
        'FindPrevMenuItem
        '
        Me.FindPrevMenuItem.Image = ImageResources.GetBitmapResource132()
        Me.FindPrevMenuItem.Name = "mnu_TextBox_FindPrev"
        Me.FindPrevMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.FindPrevMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.FindPrevMenuItem.Text = "Find pre&vious"
        '
        'Separator
        '
        Me.Separator.Name = "ToolStripSeparator1"
        Me.Separator.Size = New System.Drawing.Size(217, 6)
        '
        'SaveAsMenuItem
        '
        Me.SaveAsMenuItem.Image = ImageResources.GetBitmapResource138()
        Me.SaveAsMenuItem.Name = "mnu_TextBox_Saveas"
        Me.SaveAsMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveAsMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.SaveAsMenuItem.Text = "Save changes"
        '
        'CopyMenuItem
        '
        Me.CopyMenuItem.Image = ImageResources.GetBitmapResource59()
        Me.CopyMenuItem.Name = "mnu_TextBox_Copy"
        Me.CopyMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.CopyMenuItem.Text = "Cop&y"
        '
        'PrintPreviewMenuItem
        '
        Me.PrintPreviewMenuItem.Image = ImageResources.GetBitmapResource136()
        Me.PrintPreviewMenuItem.Name = "mnu_TextBox_PrintPreview"
        Me.PrintPreviewMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintPreviewMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.PrintPreviewMenuItem.Text = "Print Preview"
        '
        'PrintMenuItem
        '
        Me.PrintMenuItem.Image = ImageResources.GetBitmapResource135()
        Me.PrintMenuItem.Name = "mnu_TextBox_Print"
        Me.PrintMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.PrintMenuItem.Text = "Save as.."
        '
        'LineNumberLabel
        '
        Me.LineNumberLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.LineNumberLabel.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LineNumberLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.LineNumberLabel.Location = New System.Drawing.Point(297, 49)
        Me.LineNumberLabel.Name = "lbl_LineNo"
        Me.LineNumberLabel.Size = New System.Drawing.Size(45, 20)
        Me.LineNumberLabel.TabIndex = 104
        Me.LineNumberLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CaptionLabelOne
        '
        Me.CaptionLabelOne.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.CaptionLabelOne.Font = New System.Drawing.Font("Arial Unicode MS", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelOne.ForeColor = System.Drawing.Color.Black
        Me.CaptionLabelOne.Location = New System.Drawing.Point(258, 49)
        Me.CaptionLabelOne.Name = "lbl_txt1"
        Me.CaptionLabelOne.Size = New System.Drawing.Size(41, 20)
        Me.CaptionLabelOne.TabIndex = 103
        Me.CaptionLabelOne.Text = "Size:"
        Me.CaptionLabelOne.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FileLabel
        '
        Me.FileLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.FileLabel.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.FileLabel.Location = New System.Drawing.Point(69, 28)
        Me.FileLabel.Name = "lbl_File"
        Me.FileLabel.Size = New System.Drawing.Size(443, 22)
        Me.FileLabel.TabIndex = 99
        Me.FileLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SizeLabel
        '
        Me.SizeLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.SizeLabel.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SizeLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.SizeLabel.Location = New System.Drawing.Point(69, 49)
        Me.SizeLabel.Name = "lbl_Size"
        Me.SizeLabel.Size = New System.Drawing.Size(39, 20)
        Me.SizeLabel.TabIndex = 100
        Me.SizeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CaptionLabelTwo
        '
        Me.CaptionLabelTwo.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.CaptionLabelTwo.Font = New System.Drawing.Font("Arial Unicode MS", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelTwo.ForeColor = System.Drawing.Color.Black
        Me.CaptionLabelTwo.Location = New System.Drawing.Point(-1, 48)
        Me.CaptionLabelTwo.Name = "lbl_txt2"
        Me.CaptionLabelTwo.Size = New System.Drawing.Size(65, 22)
        Me.CaptionLabelTwo.TabIndex = 98
        Me.CaptionLabelTwo.Text = "Current:"
        Me.CaptionLabelTwo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CaptionLabelThree
        '
        Me.CaptionLabelThree.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.CaptionLabelThree.Font = New System.Drawing.Font("Arial Unicode MS", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelThree.ForeColor = System.Drawing.Color.Black
        Me.CaptionLabelThree.Location = New System.Drawing.Point(-1, 27)
        Me.CaptionLabelThree.Name = "lbl_txt3"
        Me.CaptionLabelThree.Size = New System.Drawing.Size(65, 22)
        Me.CaptionLabelThree.TabIndex = 97
        Me.CaptionLabelThree.Text = "Path:"
        Me.CaptionLabelThree.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DateLabel
        '
        Me.DateLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.DateLabel.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.DateLabel.Location = New System.Drawing.Point(151, 49)
        Me.DateLabel.Name = "lbl_Date"
        Me.DateLabel.Size = New System.Drawing.Size(110, 20)
        Me.DateLabel.TabIndex = 102
        Me.DateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CaptionLabelFour
        '
        Me.CaptionLabelFour.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.CaptionLabelFour.Font = New System.Drawing.Font("Arial Unicode MS", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelFour.ForeColor = System.Drawing.Color.Black
        Me.CaptionLabelFour.Location = New System.Drawing.Point(105, 49)
        Me.CaptionLabelFour.Name = "lbl_txt4"
        Me.CaptionLabelFour.Size = New System.Drawing.Size(46, 20)
        Me.CaptionLabelFour.TabIndex = 101
        Me.CaptionLabelFour.Text = "Date:"
        Me.CaptionLabelFour.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CaptionLabelFive
        '
        Me.CaptionLabelFive.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.CaptionLabelFive.Font = New System.Drawing.Font("Arial Unicode MS", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelFive.ForeColor = System.Drawing.Color.Black
        Me.CaptionLabelFive.Location = New System.Drawing.Point(-1, 5)
        Me.CaptionLabelFive.Name = "lbl_txt5"
        Me.CaptionLabelFive.Size = New System.Drawing.Size(65, 25)
        Me.CaptionLabelFive.TabIndex = 96
        Me.CaptionLabelFive.Text = "Current:"
        Me.CaptionLabelFive.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PathLabel
        '
        Me.PathLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.PathLabel.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PathLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.PathLabel.Location = New System.Drawing.Point(69, 5)
        Me.PathLabel.Name = "lbl_Path"
        Me.PathLabel.Size = New System.Drawing.Size(443, 23)
        Me.PathLabel.TabIndex = 95
        Me.PathLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FileStats
        '
        Me.FileStats.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileStats.Location = New System.Drawing.Point(0, 0)
        Me.FileStats.Name = "ctl_FileStats"
        Me.FileStats.Size = New System.Drawing.Size(764, 76)
        Me.FileStats.TabIndex = 0
        '
        'TextPreviewPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TextSplitter)
        Me.Name = "TextPreviewPanel"
        Me.Size = New System.Drawing.Size(764, 525)
        Me.TextSplitter.Panel1.ResumeLayout(False)
        Me.TextSplitter.Panel2.ResumeLayout(False)
        Me.TextSplitter.ResumeLayout(False)
        Me.TextContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TextSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents OutputBox As System.Windows.Forms.RichTextBox
    Friend WithEvents FileStats As ShadowBackdrop
    Friend WithEvents TextContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenWithMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CaptionLabelTwo As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelThree As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelFive As System.Windows.Forms.Label
    Friend WithEvents PathLabel As System.Windows.Forms.Label
    Friend WithEvents DateLabel As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelFour As System.Windows.Forms.Label
    Friend WithEvents SizeLabel As System.Windows.Forms.Label
    Friend WithEvents FileLabel As System.Windows.Forms.Label
    Friend WithEvents FindMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindNextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindPrevMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintPreviewMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineNumberLabel As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelOne As System.Windows.Forms.Label

End Class
