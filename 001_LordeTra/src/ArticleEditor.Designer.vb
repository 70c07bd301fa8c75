<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArticleEditor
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
        Me.EditBodySplit = New System.Windows.Forms.SplitContainer
        Me.ThirdEditSplit = New System.Windows.Forms.SplitContainer
        Me.EditBodyPanel = New RoundedPanel
        Me.ImportButton = New System.Windows.Forms.Button
        Me.ExportButton = New System.Windows.Forms.Button
        Me.CmsNavigateButton = New System.Windows.Forms.Button
        Me.CmsLoginButton = New System.Windows.Forms.Button
        Me.CountLabel = New System.Windows.Forms.Label
        Me.PostCmsButton = New System.Windows.Forms.Button
        Me.StopAlertsButton = New System.Windows.Forms.Button
        Me.CopyAllButton = New System.Windows.Forms.Button
        Me.CopySingleButton = New System.Windows.Forms.Button
        Me.EditHeaderPanel = New RoundedPanel
        Me.HeadlineTextBox = New System.Windows.Forms.RichTextBox
        Me.HeadContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.HeadCopyItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HeadCutItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HeadPasteItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HeadSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.HeadUndoItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditWithLinkSplit = New System.Windows.Forms.SplitContainer
        Me.DropShadowPanel1 = New RoundedPanel
        Me.BodyTextBox = New System.Windows.Forms.RichTextBox
        Me.BodyContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BodyCopyItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BodyCutItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BodyPasteItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BodySeparator = New System.Windows.Forms.ToolStripSeparator
        Me.BodyUndoItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DropShadowPanel2 = New RoundedPanel
        Me.CopyButton = New System.Windows.Forms.Button
        Me.LinkLabel = New System.Windows.Forms.Label
        Me.EditBodyPanel1 = New RoundedPanel
        Me.HintTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.EditBodyTopSplit = New System.Windows.Forms.SplitContainer
        Me.HeadTopicPanel = New RoundedPanel
        Me.ScoopDetailList = New HitTestFilteredListView
        Me.NoRestLabel = New System.Windows.Forms.Label
        Me.ScratchTextBox = New System.Windows.Forms.RichTextBox
        Me.SecondTextBox = New System.Windows.Forms.RichTextBox
        Me.EditBodySplit.Panel1.SuspendLayout()
        Me.EditBodySplit.Panel2.SuspendLayout()
        Me.EditBodySplit.SuspendLayout()
        Me.ThirdEditSplit.Panel1.SuspendLayout()
        Me.ThirdEditSplit.Panel2.SuspendLayout()
        Me.ThirdEditSplit.SuspendLayout()
        Me.EditBodyPanel.SuspendLayout()
        Me.EditHeaderPanel.SuspendLayout()
        Me.HeadContextMenu.SuspendLayout()
        Me.EditWithLinkSplit.Panel1.SuspendLayout()
        Me.EditWithLinkSplit.Panel2.SuspendLayout()
        Me.EditWithLinkSplit.SuspendLayout()
        Me.DropShadowPanel1.SuspendLayout()
        Me.BodyContextMenu.SuspendLayout()
        Me.DropShadowPanel2.SuspendLayout()
        Me.EditBodyTopSplit.Panel1.SuspendLayout()
        Me.EditBodyTopSplit.Panel2.SuspendLayout()
        Me.EditBodyTopSplit.SuspendLayout()
        Me.HeadTopicPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'EditBodySplit
        '
        Me.EditBodySplit.BackColor = System.Drawing.Color.Transparent
        Me.EditBodySplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditBodySplit.Location = New System.Drawing.Point(0, 0)
        Me.EditBodySplit.Name = "sp_Edit_Body"
        Me.EditBodySplit.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'EditBodySplit.Panel1
        '
        Me.EditBodySplit.Panel1.Controls.Add(Me.ThirdEditSplit)
        '
        'EditBodySplit.Panel2
        '
        Me.EditBodySplit.Panel2.Controls.Add(Me.EditWithLinkSplit)
        Me.EditBodySplit.Panel2.Controls.Add(Me.EditBodyPanel1)
        Me.EditBodySplit.Size = New System.Drawing.Size(533, 656)
        Me.EditBodySplit.SplitterDistance = 120
        Me.EditBodySplit.TabIndex = 0
        '
        'ThirdEditSplit
        '
        Me.ThirdEditSplit.BackColor = System.Drawing.Color.Transparent
        Me.ThirdEditSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ThirdEditSplit.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.ThirdEditSplit.Location = New System.Drawing.Point(0, 0)
        Me.ThirdEditSplit.Name = "sp_Edit_Body3_40"
        Me.ThirdEditSplit.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'ThirdEditSplit.Panel1
        '
        Me.ThirdEditSplit.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.ThirdEditSplit.Panel1.Controls.Add(Me.EditBodyPanel)
        '
        'ThirdEditSplit.Panel2
        '
        Me.ThirdEditSplit.Panel2.Controls.Add(Me.EditHeaderPanel)
        Me.ThirdEditSplit.Size = New System.Drawing.Size(533, 120)
        Me.ThirdEditSplit.SplitterDistance = 40
        Me.ThirdEditSplit.TabIndex = 2
        '
        'EditBodyPanel
        '
        Me.EditBodyPanel.BackColor = System.Drawing.Color.Transparent
        Me.EditBodyPanel.Controls.Add(Me.ImportButton)
        Me.EditBodyPanel.Controls.Add(Me.ExportButton)
        Me.EditBodyPanel.Controls.Add(Me.CmsNavigateButton)
        Me.EditBodyPanel.Controls.Add(Me.CmsLoginButton)
        Me.EditBodyPanel.Controls.Add(Me.CountLabel)
        Me.EditBodyPanel.Controls.Add(Me.PostCmsButton)
        Me.EditBodyPanel.Controls.Add(Me.StopAlertsButton)
        Me.EditBodyPanel.Controls.Add(Me.CopyAllButton)
        Me.EditBodyPanel.Controls.Add(Me.CopySingleButton)
        Me.EditBodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditBodyPanel.Location = New System.Drawing.Point(0, 0)
        Me.EditBodyPanel.Name = "Pan_EditBody"
        Me.EditBodyPanel.Padding = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.EditBodyPanel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.EditBodyPanel.GradientEnd = System.Drawing.Color.Silver
        Me.EditBodyPanel.GradientStart = System.Drawing.Color.White
        Me.EditBodyPanel.BackgroundImage = Nothing
        Me.EditBodyPanel.ImageOffset = New System.Drawing.Point(4, 4)
        Me.EditBodyPanel.CornerRadius = 10
        Me.EditBodyPanel.GlowColor = System.Drawing.Color.Black
        Me.EditBodyPanel.Size = New System.Drawing.Size(533, 40)
        Me.EditBodyPanel.TabIndex = 80
        '
        'ImportButton
        '
        Me.ImportButton.BackColor = System.Drawing.Color.Gainsboro
        Me.ImportButton.BackgroundImage = ImageResources.GetBitmapResource20()
        Me.ImportButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ImportButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ImportButton.ForeColor = System.Drawing.Color.Gainsboro
        Me.ImportButton.Location = New System.Drawing.Point(214, 4)
        Me.ImportButton.Name = "cmd_Import"
        Me.ImportButton.Size = New System.Drawing.Size(17, 18)
        Me.ImportButton.TabIndex = 113
        Me.HintTooltip.SetToolTip(Me.ImportButton, "Import List")
        Me.ImportButton.UseVisualStyleBackColor = False
        '
        'ExportButton
        '
        Me.ExportButton.BackColor = System.Drawing.Color.Gainsboro
        Me.ExportButton.BackgroundImage = ImageResources.GetBitmapResource19()
        Me.ExportButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ExportButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ExportButton.ForeColor = System.Drawing.Color.Gainsboro
        Me.ExportButton.Location = New System.Drawing.Point(189, 4)
        Me.ExportButton.Name = "cmd_Export"
        Me.ExportButton.Size = New System.Drawing.Size(17, 18)
        Me.ExportButton.TabIndex = 112
        Me.HintTooltip.SetToolTip(Me.ExportButton, "Export to Excel/File")
        Me.ExportButton.UseVisualStyleBackColor = False
        '
        'CmsNavigateButton
        '
        Me.CmsNavigateButton.BackColor = System.Drawing.Color.Gainsboro
        Me.CmsNavigateButton.BackgroundImage = ImageResources.GetBitmapResource31()
        Me.CmsNavigateButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmsNavigateButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmsNavigateButton.ForeColor = System.Drawing.Color.Gainsboro
        Me.CmsNavigateButton.Location = New System.Drawing.Point(76, 2)
        Me.CmsNavigateButton.Name = "cmd_CMS_Navigate"
        Me.CmsNavigateButton.Size = New System.Drawing.Size(33, 18)
        Me.CmsNavigateButton.TabIndex = 111
        Me.HintTooltip.SetToolTip(Me.CmsNavigateButton, "Navigate to URL To Post")
        Me.CmsNavigateButton.UseVisualStyleBackColor = False
        '
        'CmsLoginButton
        '
        Me.CmsLoginButton.BackColor = System.Drawing.Color.Gainsboro
        Me.CmsLoginButton.BackgroundImage = ImageResources.GetBitmapResource30()
        Me.CmsLoginButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmsLoginButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmsLoginButton.ForeColor = System.Drawing.Color.Gainsboro
        Me.CmsLoginButton.Location = New System.Drawing.Point(146, 2)
        Me.CmsLoginButton.Name = "cmd_CMS_Login"
        Me.CmsLoginButton.Size = New System.Drawing.Size(33, 18)
        Me.CmsLoginButton.TabIndex = 110
        Me.HintTooltip.SetToolTip(Me.CmsLoginButton, "Login to CMS")
        Me.CmsLoginButton.UseVisualStyleBackColor = False
        '
        'CountLabel
        '
        Me.CountLabel.AutoSize = True
        Me.CountLabel.ForeColor = System.Drawing.Color.Black
        Me.CountLabel.Location = New System.Drawing.Point(248, 6)
        Me.CountLabel.Name = "lbl_Count"
        Me.CountLabel.Size = New System.Drawing.Size(0, 13)
        Me.CountLabel.TabIndex = 109
        '
        'PostCmsButton
        '
        Me.PostCmsButton.BackColor = System.Drawing.Color.Gainsboro
        Me.PostCmsButton.BackgroundImage = ImageResources.GetBitmapResource32()
        Me.PostCmsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PostCmsButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PostCmsButton.ForeColor = System.Drawing.Color.Gainsboro
        Me.PostCmsButton.Location = New System.Drawing.Point(109, 2)
        Me.PostCmsButton.Name = "cmd_Post_CMS"
        Me.PostCmsButton.Size = New System.Drawing.Size(33, 18)
        Me.PostCmsButton.TabIndex = 8
        Me.HintTooltip.SetToolTip(Me.PostCmsButton, "Post to CMS")
        Me.PostCmsButton.UseVisualStyleBackColor = False
        '
        'StopAlertsButton
        '
        Me.StopAlertsButton.BackColor = System.Drawing.Color.Gainsboro
        Me.StopAlertsButton.BackgroundImage = ImageResources.GetBitmapResource129()
        Me.StopAlertsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.StopAlertsButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.StopAlertsButton.ForeColor = System.Drawing.Color.Gainsboro
        Me.StopAlertsButton.Location = New System.Drawing.Point(52, 4)
        Me.StopAlertsButton.Name = "cmd_StopAlerts"
        Me.StopAlertsButton.Size = New System.Drawing.Size(15, 16)
        Me.StopAlertsButton.TabIndex = 7
        Me.HintTooltip.SetToolTip(Me.StopAlertsButton, "Check Sequence")
        Me.StopAlertsButton.UseVisualStyleBackColor = False
        '
        'CopyAllButton
        '
        Me.CopyAllButton.BackColor = System.Drawing.Color.Gainsboro
        Me.CopyAllButton.BackgroundImage = ImageResources.GetBitmapResource53()
        Me.CopyAllButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CopyAllButton.ForeColor = System.Drawing.Color.Gainsboro
        Me.CopyAllButton.Location = New System.Drawing.Point(28, 4)
        Me.CopyAllButton.Name = "cmd_Copy_All"
        Me.CopyAllButton.Size = New System.Drawing.Size(15, 16)
        Me.CopyAllButton.TabIndex = 6
        Me.HintTooltip.SetToolTip(Me.CopyAllButton, "Copy All")
        Me.CopyAllButton.UseVisualStyleBackColor = False
        '
        'CopySingleButton
        '
        Me.CopySingleButton.BackColor = System.Drawing.Color.Gainsboro
        Me.CopySingleButton.BackgroundImage = ImageResources.GetBitmapResource59()
        Me.CopySingleButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CopySingleButton.ForeColor = System.Drawing.Color.Gainsboro
        Me.CopySingleButton.Location = New System.Drawing.Point(4, 4)
        Me.CopySingleButton.Name = "cmd_copy_single"
        Me.CopySingleButton.Size = New System.Drawing.Size(15, 16)
        Me.CopySingleButton.TabIndex = 5
        Me.HintTooltip.SetToolTip(Me.CopySingleButton, "Copy")
        Me.CopySingleButton.UseVisualStyleBackColor = False
        '
        'EditHeaderPanel
        '
        Me.EditHeaderPanel.BackColor = System.Drawing.Color.Transparent
        Me.EditHeaderPanel.Controls.Add(Me.HeadlineTextBox)
        Me.EditHeaderPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditHeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.EditHeaderPanel.Name = "Pan_EditHeadr"
        Me.EditHeaderPanel.Padding = New System.Windows.Forms.Padding(1, 3, 6, 6)
        Me.EditHeaderPanel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.EditHeaderPanel.GradientEnd = System.Drawing.Color.Silver
        Me.EditHeaderPanel.GradientStart = System.Drawing.Color.White
        Me.EditHeaderPanel.BackgroundImage = Nothing
        Me.EditHeaderPanel.ImageOffset = New System.Drawing.Point(4, 4)
        Me.EditHeaderPanel.CornerRadius = 8
        Me.EditHeaderPanel.GlowColor = System.Drawing.Color.Black
        Me.EditHeaderPanel.Size = New System.Drawing.Size(533, 76)
        Me.EditHeaderPanel.TabIndex = 79
        '
        'HeadlineTextBox
        '
        Me.HeadlineTextBox.AcceptsTab = True
        Me.HeadlineTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.HeadlineTextBox.ContextMenuStrip = Me.HeadContextMenu
        Me.HeadlineTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeadlineTextBox.Location = New System.Drawing.Point(1, 3)
        Me.HeadlineTextBox.Name = "txt_HeadLine"
        Me.HeadlineTextBox.Size = New System.Drawing.Size(526, 67)
        Me.HeadlineTextBox.TabIndex = 1
        Me.HeadlineTextBox.Text = ""
        '
        'HeadContextMenu
        '
        Me.HeadContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HeadCopyItem, Me.HeadCutItem, Me.HeadPasteItem, Me.HeadSeparator, Me.HeadUndoItem})
        Me.HeadContextMenu.Name = "mnu_head_context"
        Me.HeadContextMenu.Size = New System.Drawing.Size(145, 98)
        '
        'HeadCopyItem
        '
        Me.HeadCopyItem.Name = "mnu_head_copy"
        Me.HeadCopyItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.HeadCopyItem.Size = New System.Drawing.Size(144, 22)
        Me.HeadCopyItem.Text = "Copy"
        '
        'HeadCutItem
        '
        Me.HeadCutItem.Name = "mnu_head_cut"
        Me.HeadCutItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.HeadCutItem.Size = New System.Drawing.Size(144, 22)
        Me.HeadCutItem.Text = "Cut"
        '
        'HeadPasteItem
        '
        Me.HeadPasteItem.Name = "mnu_head_paste"
        Me.HeadPasteItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.HeadPasteItem.Size = New System.Drawing.Size(144, 22)
        Me.HeadPasteItem.Text = "Paste"
        '
        'HeadSeparator
        '
        Me.HeadSeparator.Name = "ToolStripSeparator1"
        Me.HeadSeparator.Size = New System.Drawing.Size(141, 6)
        '
        'HeadUndoItem
        '
        Me.HeadUndoItem.Name = "mnu_head_undo"
        Me.HeadUndoItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.HeadUndoItem.Size = New System.Drawing.Size(144, 22)
        Me.HeadUndoItem.Text = "Undo"
        '
        'EditWithLinkSplit
        '
        Me.EditWithLinkSplit.BackColor = System.Drawing.Color.Transparent
        Me.EditWithLinkSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditWithLinkSplit.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.EditWithLinkSplit.IsSplitterFixed = True
        Me.EditWithLinkSplit.Location = New System.Drawing.Point(0, 0)
        Me.EditWithLinkSplit.Name = "sp_edit_with_link"
        Me.EditWithLinkSplit.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'EditWithLinkSplit.Panel1
        '
        Me.EditWithLinkSplit.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.EditWithLinkSplit.Panel1.Controls.Add(Me.DropShadowPanel1)
        '
        'EditWithLinkSplit.Panel2
        '
        Me.EditWithLinkSplit.Panel2.Controls.Add(Me.DropShadowPanel2)
        Me.EditWithLinkSplit.Size = New System.Drawing.Size(533, 532)
        Me.EditWithLinkSplit.SplitterDistance = 503
        Me.EditWithLinkSplit.TabIndex = 9
        '
        'DropShadowPanel1
        '
        Me.DropShadowPanel1.BackColor = System.Drawing.Color.Transparent
        Me.DropShadowPanel1.Controls.Add(Me.BodyTextBox)
        Me.DropShadowPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DropShadowPanel1.Location = New System.Drawing.Point(0, 0)
        Me.DropShadowPanel1.Name = "Ctl_DropShadowPanel1"
        Me.DropShadowPanel1.Padding = New System.Windows.Forms.Padding(1, 3, 6, 6)
        Me.DropShadowPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.DropShadowPanel1.GradientEnd = System.Drawing.Color.Silver
        Me.DropShadowPanel1.GradientStart = System.Drawing.Color.White
        Me.DropShadowPanel1.BackgroundImage = Nothing
        Me.DropShadowPanel1.ImageOffset = New System.Drawing.Point(4, 4)
        Me.DropShadowPanel1.CornerRadius = 10
        Me.DropShadowPanel1.GlowColor = System.Drawing.Color.Black
        Me.DropShadowPanel1.Size = New System.Drawing.Size(533, 503)
        Me.DropShadowPanel1.TabIndex = 80
        '
        'BodyTextBox
        '
        Me.BodyTextBox.AcceptsTab = True
        Me.BodyTextBox.AutoWordSelection = True
        Me.BodyTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.BodyTextBox.ContextMenuStrip = Me.BodyContextMenu
        Me.BodyTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyTextBox.HideSelection = False
        Me.BodyTextBox.Location = New System.Drawing.Point(1, 3)
        Me.BodyTextBox.Name = "txt_Body"
        Me.BodyTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.BodyTextBox.Size = New System.Drawing.Size(526, 494)
        Me.BodyTextBox.TabIndex = 0
        Me.BodyTextBox.Text = ""
        '
        'BodyContextMenu
        '
        Me.BodyContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BodyCopyItem, Me.BodyCutItem, Me.BodyPasteItem, Me.BodySeparator, Me.BodyUndoItem})
        Me.BodyContextMenu.Name = "mnu_head_context"
        Me.BodyContextMenu.Size = New System.Drawing.Size(145, 98)
        '
        'BodyCopyItem
        '
        Me.BodyCopyItem.Name = "mnu_body_copy"
        Me.BodyCopyItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.BodyCopyItem.Size = New System.Drawing.Size(144, 22)
        Me.BodyCopyItem.Text = "Copy"
        '
        'BodyCutItem
        '
        Me.BodyCutItem.Name = "mnu_body_cut"
        Me.BodyCutItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.BodyCutItem.Size = New System.Drawing.Size(144, 22)
        Me.BodyCutItem.Text = "Cut"
        '
        'BodyPasteItem
        '
        Me.BodyPasteItem.Name = "mnu_body_Paste"
        Me.BodyPasteItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.BodyPasteItem.Size = New System.Drawing.Size(144, 22)
        Me.BodyPasteItem.Text = "Paste"
        '
        'BodySeparator
        '
        Me.BodySeparator.Name = "ToolStripSeparator2"
        Me.BodySeparator.Size = New System.Drawing.Size(141, 6)
        '
        'BodyUndoItem
        '
        Me.BodyUndoItem.Name = "mnu_body_Undo"
        Me.BodyUndoItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.BodyUndoItem.Size = New System.Drawing.Size(144, 22)
        Me.BodyUndoItem.Text = "Undo"
        '
        'DropShadowPanel2
        '
        Me.DropShadowPanel2.BackColor = System.Drawing.Color.Transparent
        Me.DropShadowPanel2.Controls.Add(Me.CopyButton)
        Me.DropShadowPanel2.Controls.Add(Me.LinkLabel)
        Me.DropShadowPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DropShadowPanel2.Font = New System.Drawing.Font(StringTable.GetString(-1894314774), 8.0!)
        Me.DropShadowPanel2.Location = New System.Drawing.Point(0, 0)
        Me.DropShadowPanel2.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.DropShadowPanel2.Name = "Ctl_DropShadowPanel2"
        Me.DropShadowPanel2.Padding = New System.Windows.Forms.Padding(1, 1, 6, 3)
        Me.DropShadowPanel2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.DropShadowPanel2.GradientEnd = System.Drawing.Color.Silver
        Me.DropShadowPanel2.GradientStart = System.Drawing.Color.White
        Me.DropShadowPanel2.BackgroundImage = Nothing
        Me.DropShadowPanel2.ImageOffset = New System.Drawing.Point(4, 4)
        Me.DropShadowPanel2.CornerRadius = 2
        Me.DropShadowPanel2.GlowRadius = 4
        Me.DropShadowPanel2.GlowColor = System.Drawing.Color.Black
        Me.DropShadowPanel2.Size = New System.Drawing.Size(533, 25)
        Me.DropShadowPanel2.TabIndex = 79
        '
        'CopyButton
        '
        Me.CopyButton.BackColor = System.Drawing.Color.DimGray
        Me.CopyButton.BackgroundImage = ImageResources.GetBitmapResource52()
        Me.CopyButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CopyButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CopyButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CopyButton.Location = New System.Drawing.Point(509, 1)
        Me.CopyButton.Name = "cmdCopy"
        Me.CopyButton.Size = New System.Drawing.Size(18, 21)
        Me.CopyButton.TabIndex = 8
        Me.HintTooltip.SetToolTip(Me.CopyButton, "Copy URL To Post")
        Me.CopyButton.UseVisualStyleBackColor = False
        '
        'LinkLabel
        '
        Me.LinkLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LinkLabel.ForeColor = System.Drawing.Color.Black
        Me.LinkLabel.Location = New System.Drawing.Point(1, 1)
        Me.LinkLabel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 2)
        Me.LinkLabel.Name = "lblLInk"
        Me.LinkLabel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LinkLabel.Size = New System.Drawing.Size(526, 21)
        Me.LinkLabel.TabIndex = 0
        Me.LinkLabel.Text = StringTable.GetString(-1894310219)
        Me.LinkLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'EditBodyPanel1
        '
        Me.EditBodyPanel1.BackColor = System.Drawing.Color.Transparent
        Me.EditBodyPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditBodyPanel1.Location = New System.Drawing.Point(0, 0)
        Me.EditBodyPanel1.Name = "pan_EditBody1"
        Me.EditBodyPanel1.Padding = New System.Windows.Forms.Padding(1, 3, 6, 6)
        Me.EditBodyPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(115, Byte), Integer))
        Me.EditBodyPanel1.GradientEnd = System.Drawing.Color.Silver
        Me.EditBodyPanel1.GradientStart = System.Drawing.Color.White
        Me.EditBodyPanel1.BackgroundImage = Nothing
        Me.EditBodyPanel1.ImageOffset = New System.Drawing.Point(4, 4)
        Me.EditBodyPanel1.CornerRadius = 8
        Me.EditBodyPanel1.GlowColor = System.Drawing.Color.Black
        Me.EditBodyPanel1.Size = New System.Drawing.Size(533, 532)
        Me.EditBodyPanel1.TabIndex = 8
        '
        'EditBodyTopSplit
        '
        Me.EditBodyTopSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditBodyTopSplit.Location = New System.Drawing.Point(0, 0)
        Me.EditBodyTopSplit.Name = "sp_Edit_Body1"
        Me.EditBodyTopSplit.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'EditBodyTopSplit.Panel1
        '
        Me.EditBodyTopSplit.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.EditBodyTopSplit.Panel1.Controls.Add(Me.HeadTopicPanel)
        '
        'EditBodyTopSplit.Panel2
        '
        Me.EditBodyTopSplit.Panel2.Controls.Add(Me.EditBodySplit)
        Me.EditBodyTopSplit.Size = New System.Drawing.Size(533, 832)
        Me.EditBodyTopSplit.SplitterDistance = 172
        Me.EditBodyTopSplit.TabIndex = 1
        '
        'HeadTopicPanel
        '
        Me.HeadTopicPanel.BackColor = System.Drawing.Color.Transparent
        Me.HeadTopicPanel.Controls.Add(Me.ScoopDetailList)
        Me.HeadTopicPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeadTopicPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeadTopicPanel.Name = "SpHeadTopic"
        Me.HeadTopicPanel.Padding = New System.Windows.Forms.Padding(0, 3, 6, 6)
        Me.HeadTopicPanel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.HeadTopicPanel.GradientEnd = System.Drawing.Color.Silver
        Me.HeadTopicPanel.GradientStart = System.Drawing.Color.White
        Me.HeadTopicPanel.BackgroundImage = Nothing
        Me.HeadTopicPanel.ImageOffset = New System.Drawing.Point(4, 4)
        Me.HeadTopicPanel.CornerRadius = 4
        Me.HeadTopicPanel.GlowRadius = 6
        Me.HeadTopicPanel.GlowColor = System.Drawing.Color.Black
        Me.HeadTopicPanel.Size = New System.Drawing.Size(533, 172)
        Me.HeadTopicPanel.TabIndex = 79
        '
        'ScoopDetailList
        '
        Me.ScoopDetailList.Alignment = System.Windows.Forms.ListViewAlignment.Default
        Me.ScoopDetailList.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ScoopDetailList.BackgroundImageTiled = True
        Me.ScoopDetailList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScoopDetailList.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScoopDetailList.FullRowSelect = True
        Me.ScoopDetailList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ScoopDetailList.HideSelection = False
        Me.ScoopDetailList.Location = New System.Drawing.Point(0, 3)
        Me.ScoopDetailList.MultiSelect = False
        Me.ScoopDetailList.Name = "lvwScoopDetail"
        Me.ScoopDetailList.OwnerDraw = True
        Me.ScoopDetailList.Size = New System.Drawing.Size(527, 163)
        Me.ScoopDetailList.TabIndex = 77
        Me.ScoopDetailList.UseCompatibleStateImageBehavior = False
        '
        'NoRestLabel
        '
        Me.NoRestLabel.AutoSize = True
        Me.NoRestLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NoRestLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.NoRestLabel.Location = New System.Drawing.Point(0, 0)
        Me.NoRestLabel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 5)
        Me.NoRestLabel.Name = "lb_no_rest"
        Me.NoRestLabel.Size = New System.Drawing.Size(156, 13)
        Me.NoRestLabel.TabIndex = 1
        Me.NoRestLabel.Text = "Results retrieved: 0 "
        '
        'ScratchTextBox
        '
        Me.ScratchTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScratchTextBox.Location = New System.Drawing.Point(0, 0)
        Me.ScratchTextBox.Name = "RichTextBox1"
        Me.ScratchTextBox.Size = New System.Drawing.Size(517, 36)
        Me.ScratchTextBox.TabIndex = 2
        Me.ScratchTextBox.Text = ""
        '
        'SecondTextBox
        '
        Me.SecondTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecondTextBox.Location = New System.Drawing.Point(6, 6)
        Me.SecondTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.SecondTextBox.Name = "RichTextBox2"
        Me.SecondTextBox.Size = New System.Drawing.Size(515, 550)
        Me.SecondTextBox.TabIndex = 2
        Me.SecondTextBox.Text = ""
        '
        'ArticleEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.Controls.Add(Me.EditBodyTopSplit)
        Me.Name = "ctlScoops"
        Me.Size = New System.Drawing.Size(533, 832)
        Me.EditBodySplit.Panel1.ResumeLayout(False)
        Me.EditBodySplit.Panel2.ResumeLayout(False)
        Me.EditBodySplit.ResumeLayout(False)
        Me.ThirdEditSplit.Panel1.ResumeLayout(False)
        Me.ThirdEditSplit.Panel2.ResumeLayout(False)
        Me.ThirdEditSplit.ResumeLayout(False)
        Me.EditBodyPanel.ResumeLayout(False)
        Me.EditBodyPanel.PerformLayout()
        Me.EditHeaderPanel.ResumeLayout(False)
        Me.HeadContextMenu.ResumeLayout(False)
        Me.EditWithLinkSplit.Panel1.ResumeLayout(False)
        Me.EditWithLinkSplit.Panel2.ResumeLayout(False)
        Me.EditWithLinkSplit.ResumeLayout(False)
        Me.DropShadowPanel1.ResumeLayout(False)
        Me.BodyContextMenu.ResumeLayout(False)
        Me.DropShadowPanel2.ResumeLayout(False)
        Me.EditBodyTopSplit.Panel1.ResumeLayout(False)
        Me.EditBodyTopSplit.Panel2.ResumeLayout(False)
        Me.EditBodyTopSplit.ResumeLayout(False)
        Me.HeadTopicPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditBodySplit As System.Windows.Forms.SplitContainer
    Friend WithEvents EditBodyTopSplit As System.Windows.Forms.SplitContainer
    Friend WithEvents ScratchTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents NoRestLabel As System.Windows.Forms.Label
    Friend WithEvents ThirdEditSplit As System.Windows.Forms.SplitContainer
    Friend WithEvents SecondTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents EditBodyPanel1 As RoundedPanel
    Friend WithEvents BodyTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents EditBodyPanel As RoundedPanel
    Friend WithEvents EditHeaderPanel As RoundedPanel
    Friend WithEvents HeadlineTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents HeadTopicPanel As RoundedPanel
    Public WithEvents ScoopDetailList As HitTestFilteredListView
    Friend WithEvents HeadContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents HeadCopyItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeadPasteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeadUndoItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BodyContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents BodyCopyItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BodyPasteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BodyUndoItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeadCutItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeadSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BodyCutItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BodySeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopySingleButton As System.Windows.Forms.Button
    Friend WithEvents CopyAllButton As System.Windows.Forms.Button
    Friend WithEvents HintTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents StopAlertsButton As System.Windows.Forms.Button
    Friend WithEvents PostCmsButton As System.Windows.Forms.Button
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents EditWithLinkSplit As System.Windows.Forms.SplitContainer
    Friend WithEvents DropShadowPanel1 As RoundedPanel
    Friend WithEvents DropShadowPanel2 As RoundedPanel
    Friend WithEvents CopyButton As System.Windows.Forms.Button
    Friend WithEvents LinkLabel As System.Windows.Forms.Label
    Friend WithEvents CmsNavigateButton As System.Windows.Forms.Button
    Friend WithEvents CmsLoginButton As System.Windows.Forms.Button
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents ImportButton As System.Windows.Forms.Button

End Class
