<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AlertsPanel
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
        Me.AlertsSplit = New System.Windows.Forms.SplitContainer
        Me.ManageShadow = New RoundedPanel
        Me.cmdClose1 = New HoverButtonControl
        Me.cmd_Add = New HoverButtonControl
        Me.cmd_Delete = New HoverButtonControl
        Me.cmd_Modify = New HoverButtonControl
        Me.AlertToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdClose = New HoverButtonControl
        Me.ManageLabel = New System.Windows.Forms.Label
        Me.DropShadowPanel = New RoundedPanel
        Me.AlertsList = New System.Windows.Forms.ListView
        Me.AlertsContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ModifyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SecondaryShadow = New RoundedPanel
        Me.AlertsSplit.Panel1.SuspendLayout()
        Me.AlertsSplit.Panel2.SuspendLayout()
        Me.AlertsSplit.SuspendLayout()
        Me.ManageShadow.SuspendLayout()
        Me.DropShadowPanel.SuspendLayout()
        Me.AlertsContextMenu.SuspendLayout()
        Me.SecondaryShadow.SuspendLayout()
        Me.SuspendLayout()
        '
        'AlertsSplit
        '
        Me.AlertsSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AlertsSplit.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.AlertsSplit.IsSplitterFixed = True
        Me.AlertsSplit.Location = New System.Drawing.Point(0, 0)
        Me.AlertsSplit.Name = "sp_Manage_alerts"
        Me.AlertsSplit.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'AlertsSplit.Panel1
        '
        Me.AlertsSplit.Panel1.Controls.Add(Me.ManageShadow)
        Me.AlertsSplit.Panel1.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        '
        'AlertsSplit.Panel2
        '
        Me.AlertsSplit.Panel2.Controls.Add(Me.DropShadowPanel)
        Me.AlertsSplit.Panel2.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        Me.AlertsSplit.Size = New System.Drawing.Size(937, 807)
        Me.AlertsSplit.SplitterDistance = 38
        Me.AlertsSplit.TabIndex = 0
        '
        'ManageShadow
        '
        Me.ManageShadow.BackColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.ManageShadow.Controls.Add(Me.cmdClose1)
        Me.ManageShadow.Controls.Add(Me.cmd_Add)
        Me.ManageShadow.Controls.Add(Me.cmd_Delete)
        Me.ManageShadow.Controls.Add(Me.cmd_Modify)
        Me.ManageShadow.Controls.Add(Me.cmdClose)
        Me.ManageShadow.Controls.Add(Me.ManageLabel)
        Me.ManageShadow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ManageShadow.Location = New System.Drawing.Point(0, 4)
        Me.ManageShadow.Name = "shad_Manage"
        Me.ManageShadow.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.ManageShadow.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.ManageShadow.GradientEnd = System.Drawing.Color.Silver
        Me.ManageShadow.GradientStart = System.Drawing.Color.White
        Me.ManageShadow.BackgroundImage = Nothing
        Me.ManageShadow.ImageOffset = New System.Drawing.Point(4, 4)
        Me.ManageShadow.CornerRadius = 1
        Me.ManageShadow.GlowColor = System.Drawing.Color.Black
        Me.ManageShadow.Size = New System.Drawing.Size(937, 34)
        Me.ManageShadow.TabIndex = 82
        '
        'cmdClose1
        '
        Me.cmdClose1.BackColor = System.Drawing.Color.Transparent
        Me.cmdClose1.SourceImage = ImageResources.GetBitmapResource160()
        Me.cmdClose1.Location = New System.Drawing.Point(6, 3)
        Me.cmdClose1.Name = "cmdClose"
        Me.cmdClose1.Size = New System.Drawing.Size(22, 18)
        Me.cmdClose1.TabIndex = 128
        Me.AlertToolTip.SetToolTip(Me.cmdClose1, "Minimize the page")
        '
        'cmd_Add
        '
        Me.cmd_Add.BackColor = System.Drawing.Color.Transparent
        Me.cmd_Add.SourceImage = ImageResources.GetBitmapResource159()
        Me.cmd_Add.Location = New System.Drawing.Point(174, 4)
        Me.cmd_Add.Name = "cmd_Delete"
        Me.cmd_Add.Size = New System.Drawing.Size(20, 17)
        Me.cmd_Add.TabIndex = 127
        Me.AlertToolTip.SetToolTip(Me.cmd_Add, "delete Selected alert")
        '
        'cmd_Delete
        '
        Me.cmd_Delete.BackColor = System.Drawing.Color.Transparent
        Me.cmd_Delete.SourceImage = ImageResources.GetBitmapResource162()
        Me.cmd_Delete.Location = New System.Drawing.Point(203, 4)
        Me.cmd_Delete.Name = "cmd_Modify"
        Me.cmd_Delete.Size = New System.Drawing.Size(20, 16)
        Me.cmd_Delete.TabIndex = 126
        Me.AlertToolTip.SetToolTip(Me.cmd_Delete, "modify selected alert")
        '
        'cmd_Modify
        '
        Me.cmd_Modify.BackColor = System.Drawing.Color.Transparent
        Me.cmd_Modify.SourceImage = ImageResources.GetBitmapResource164()
        Me.cmd_Modify.Location = New System.Drawing.Point(147, 4)
        Me.cmd_Modify.Name = "cmd_Add"
        Me.cmd_Modify.Size = New System.Drawing.Size(20, 16)
        Me.cmd_Modify.TabIndex = 125
        Me.AlertToolTip.SetToolTip(Me.cmd_Modify, "Add new alert")
        Me.cmd_Modify.ToolTip = Me.AlertToolTip
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.Transparent
        Me.cmdClose.SourceImage = ImageResources.GetBitmapResource160()
        Me.cmdClose.Location = New System.Drawing.Point(885, 3)
        Me.cmdClose.Name = "cmdClose1"
        Me.cmdClose.Size = New System.Drawing.Size(22, 18)
        Me.cmdClose.TabIndex = 122
        Me.AlertToolTip.SetToolTip(Me.cmdClose, "Minimize the page")
        '
        'ManageLabel
        '
        Me.ManageLabel.AutoSize = True
        Me.ManageLabel.BackColor = System.Drawing.Color.Transparent
        Me.ManageLabel.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ManageLabel.ForeColor = System.Drawing.Color.Black
        Me.ManageLabel.Location = New System.Drawing.Point(28, 1)
        Me.ManageLabel.Name = "lblManage"
        Me.ManageLabel.Size = New System.Drawing.Size(112, 20)
        Me.ManageLabel.TabIndex = 0
        Me.ManageLabel.Text = "Manage alerts "
        '
        'DropShadowPanel
        '
        Me.DropShadowPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.DropShadowPanel.Controls.Add(Me.AlertsList)
        Me.DropShadowPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DropShadowPanel.Location = New System.Drawing.Point(6, 0)
        Me.DropShadowPanel.Name = "Ctl_DropShadowPanel1"
        Me.DropShadowPanel.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.DropShadowPanel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.DropShadowPanel.GradientEnd = System.Drawing.Color.Silver
        Me.DropShadowPanel.GradientStart = System.Drawing.Color.White
        Me.DropShadowPanel.BackgroundImage = Nothing
        Me.DropShadowPanel.ImageOffset = New System.Drawing.Point(4, 4)
        Me.DropShadowPanel.CornerRadius = 1
        Me.DropShadowPanel.GlowColor = System.Drawing.Color.Black
        Me.DropShadowPanel.Size = New System.Drawing.Size(931, 765)
        Me.DropShadowPanel.TabIndex = 82
        '
        'AlertsList
        '
        Me.AlertsList.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.AlertsList.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.AlertsList.BackgroundImageTiled = True
        Me.AlertsList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.AlertsList.ContextMenuStrip = Me.AlertsContextMenu
        Me.AlertsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AlertsList.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlertsList.FullRowSelect = True
        Me.AlertsList.HideSelection = False
        Me.AlertsList.Location = New System.Drawing.Point(0, 0)
        Me.AlertsList.Name = "lvw"
        Me.AlertsList.Size = New System.Drawing.Size(925, 759)
        Me.AlertsList.TabIndex = 78
        Me.AlertsList.UseCompatibleStateImageBehavior = False
        '
        'AlertsContextMenu
        '
        Me.AlertsContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ModifyMenuItem, Me.AddMenuItem, Me.DeleteMenuItem})
        Me.AlertsContextMenu.Name = "mnu_Alerts"
        Me.AlertsContextMenu.Size = New System.Drawing.Size(168, 70)
        '
        'ModifyMenuItem
        '
        Me.ModifyMenuItem.Name = "mnu_Modify"
        Me.ModifyMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.ModifyMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ModifyMenuItem.Text = "Modify"
        '
        'AddMenuItem
        '
        Me.AddMenuItem.Name = "mnu_Add"
        Me.AddMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.AddMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.AddMenuItem.Text = "Create alert"
        '
        'DeleteMenuItem
        '
        Me.DeleteMenuItem.Name = "mnu_Delete"
        Me.DeleteMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.DeleteMenuItem.Text = "Delete"
        '
        'SecondaryShadow
        '
        Me.SecondaryShadow.BackColor = System.Drawing.Color.Black
        Me.SecondaryShadow.Controls.Add(Me.AlertsSplit)
        Me.SecondaryShadow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecondaryShadow.Location = New System.Drawing.Point(0, 0)
        Me.SecondaryShadow.Name = "DropShadowPanel1"
        Me.SecondaryShadow.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.SecondaryShadow.GradientEnd = System.Drawing.Color.Black
        Me.SecondaryShadow.GradientStart = System.Drawing.Color.White
        Me.SecondaryShadow.BackgroundImage = Nothing
        Me.SecondaryShadow.ImageOffset = New System.Drawing.Point(4, 4)
        Me.SecondaryShadow.CornerRadius = 1
        Me.SecondaryShadow.GlowColor = System.Drawing.Color.Black
        Me.SecondaryShadow.Size = New System.Drawing.Size(937, 807)
        Me.SecondaryShadow.TabIndex = 81
        '
        'AlertsPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.SecondaryShadow)
        Me.Name = "AlertsPanel"
        Me.Size = New System.Drawing.Size(937, 807)
        Me.AlertsSplit.Panel1.ResumeLayout(False)
        Me.AlertsSplit.Panel2.ResumeLayout(False)
        Me.AlertsSplit.ResumeLayout(False)
        Me.ManageShadow.ResumeLayout(False)
        Me.ManageShadow.PerformLayout()
        Me.DropShadowPanel.ResumeLayout(False)
        Me.AlertsContextMenu.ResumeLayout(False)
        Me.SecondaryShadow.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AlertsSplit As System.Windows.Forms.SplitContainer
    Friend WithEvents ManageShadow As RoundedPanel
    Friend WithEvents SecondaryShadow As RoundedPanel
    Public WithEvents AlertsList As System.Windows.Forms.ListView
    Friend WithEvents ManageLabel As System.Windows.Forms.Label
    Friend WithEvents DropShadowPanel As RoundedPanel
    Private WithEvents cmdClose As HoverButtonControl
    Friend WithEvents AlertToolTip As System.Windows.Forms.ToolTip
    Private WithEvents cmd_Delete As HoverButtonControl
    Private WithEvents cmd_Modify As HoverButtonControl
    Private WithEvents cmd_Add As HoverButtonControl
    Friend WithEvents AlertsContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ModifyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmdClose1 As HoverButtonControl

End Class
