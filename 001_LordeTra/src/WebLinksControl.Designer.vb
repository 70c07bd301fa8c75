<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebLinksControl
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mnu_email_detail = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_weblinks_AllHead = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_weblinks_3d = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_weblinks_22h = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_weblinks_8h = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_weblinks_3h = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_weblinks_1h = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_weblinks_15m = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_sep_listview = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_weblinks_MarkRead = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_weblinks_Clear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_weblinks_Multiline = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_weblinks_refresh = New System.Windows.Forms.ToolStripMenuItem
        Me.Pan_Link = New RoundedPanel
        Me.lvw = New HitTestFilteredListView
        Me.mnu_weblinks_newtab = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_email_detail.SuspendLayout()
        Me.Pan_Link.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu_email_detail
        '
        Me.mnu_email_detail.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_weblinks_newtab, Me.ToolStripSeparator2, Me.mnu_weblinks_AllHead, Me.mnu_weblinks_3d, Me.mnu_weblinks_22h, Me.mnu_weblinks_8h, Me.mnu_weblinks_3h, Me.mnu_weblinks_1h, Me.mnu_weblinks_15m, Me.mnu_sep_listview, Me.mnu_weblinks_MarkRead, Me.mnu_weblinks_Clear, Me.ToolStripSeparator1, Me.mnu_weblinks_Multiline, Me.mnu_weblinks_refresh})
        Me.mnu_email_detail.Name = "mnu_email_detail"
        Me.mnu_email_detail.Size = New System.Drawing.Size(238, 308)
        '
        'mnu_weblinks_AllHead
        '
        Me.mnu_weblinks_AllHead.Image = ImageResources.GetBitmapResource153()
        Me.mnu_weblinks_AllHead.Name = "mnu_weblinks_AllHead"
        Me.mnu_weblinks_AllHead.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnu_weblinks_AllHead.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_AllHead.Text = "Identify All Header"
        '
        'mnu_weblinks_3d
        '
        Me.mnu_weblinks_3d.Image = ImageResources.GetBitmapResource150()
        Me.mnu_weblinks_3d.Name = "mnu_weblinks_3d"
        Me.mnu_weblinks_3d.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D3), System.Windows.Forms.Keys)
        Me.mnu_weblinks_3d.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_3d.Text = "Identify Red 3 Days Headlines"
        '
        'mnu_weblinks_22h
        '
        Me.mnu_weblinks_22h.Image = ImageResources.GetBitmapResource149()
        Me.mnu_weblinks_22h.Name = "mnu_weblinks_22h"
        Me.mnu_weblinks_22h.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnu_weblinks_22h.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_22h.Text = "Identify Red 1 Day Headlines"
        '
        'mnu_weblinks_8h
        '
        Me.mnu_weblinks_8h.Image = ImageResources.GetBitmapResource152()
        Me.mnu_weblinks_8h.Name = "mnu_weblinks_8h"
        Me.mnu_weblinks_8h.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D8), System.Windows.Forms.Keys)
        Me.mnu_weblinks_8h.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_8h.Text = "Identify Red 12 Hours Headlines"
        '
        'mnu_weblinks_3h
        '
        Me.mnu_weblinks_3h.Image = ImageResources.GetBitmapResource151()
        Me.mnu_weblinks_3h.Name = "mnu_weblinks_3h"
        Me.mnu_weblinks_3h.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.D3), System.Windows.Forms.Keys)
        Me.mnu_weblinks_3h.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_3h.Text = "Identify Red 3 Hours Headlines"
        '
        'mnu_weblinks_1h
        '
        Me.mnu_weblinks_1h.Image = ImageResources.GetBitmapResource148()
        Me.mnu_weblinks_1h.Name = "mnu_weblinks_1h"
        Me.mnu_weblinks_1h.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D1), System.Windows.Forms.Keys)
        Me.mnu_weblinks_1h.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_1h.Text = "Identify Red 1 Hours Headlines"
        '
        'mnu_weblinks_15m
        '
        Me.mnu_weblinks_15m.Image = ImageResources.GetBitmapResource147()
        Me.mnu_weblinks_15m.Name = "mnu_weblinks_15m"
        Me.mnu_weblinks_15m.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.mnu_weblinks_15m.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_15m.Text = "Identify Red 15 Minutes Headlines"
        '
        'mnu_sep_listview
        '
        Me.mnu_sep_listview.Name = "mnu_sep_listview"
        Me.mnu_sep_listview.Size = New System.Drawing.Size(234, 6)
        '
        'mnu_weblinks_MarkRead
        '
        Me.mnu_weblinks_MarkRead.Image = ImageResources.GetBitmapResource182()
        Me.mnu_weblinks_MarkRead.Name = "mnu_weblinks_MarkRead"
        Me.mnu_weblinks_MarkRead.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnu_weblinks_MarkRead.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_MarkRead.Text = "Mark All Headlines As Read"
        '
        'mnu_weblinks_Clear
        '
        Me.mnu_weblinks_Clear.Image = ImageResources.GetBitmapResource181()
        Me.mnu_weblinks_Clear.Name = "mnu_weblinks_Clear"
        Me.mnu_weblinks_Clear.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnu_weblinks_Clear.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_Clear.Text = "Clear All Headlines"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(234, 6)
        '
        'mnu_weblinks_Multiline
        '
        Me.mnu_weblinks_Multiline.Image = ImageResources.GetBitmapResource183()
        Me.mnu_weblinks_Multiline.Name = "mnu_weblinks_Multiline"
        Me.mnu_weblinks_Multiline.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.mnu_weblinks_Multiline.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_Multiline.Text = "Toggle to fit width"
        '
        'mnu_weblinks_refresh
        '
        Me.mnu_weblinks_refresh.Image = ImageResources.GetBitmapResource110()
        Me.mnu_weblinks_refresh.Name = "mnu_weblinks_refresh"
        Me.mnu_weblinks_refresh.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.mnu_weblinks_refresh.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_refresh.Text = "Refresh Headlines"
        '
        'Pan_Link
        '
        Me.Pan_Link.BackColor = System.Drawing.Color.Silver
        Me.Pan_Link.Controls.Add(Me.lvw)
        Me.Pan_Link.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_Link.Location = New System.Drawing.Point(0, 0)
        Me.Pan_Link.Name = "Pan_Link"
        Me.Pan_Link.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.Pan_Link.BorderColor = System.Drawing.Color.White
        Me.Pan_Link.GradientEnd = System.Drawing.Color.Silver
        Me.Pan_Link.GradientStart = System.Drawing.Color.White
        Me.Pan_Link.BackgroundImage = Nothing
        Me.Pan_Link.ImageOffset = New System.Drawing.Point(4, 4)
        Me.Pan_Link.CornerRadius = 12
        Me.Pan_Link.GlowRadius = 8
        Me.Pan_Link.GlowColor = System.Drawing.Color.Black
        Me.Pan_Link.Size = New System.Drawing.Size(220, 365)
        Me.Pan_Link.TabIndex = 80
        '
        'lvw
        '
        Me.lvw.Alignment = System.Windows.Forms.ListViewAlignment.Default
        Me.lvw.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.lvw.BackgroundImageTiled = True
        Me.lvw.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvw.ContextMenuStrip = Me.mnu_email_detail
        Me.lvw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvw.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvw.FullRowSelect = True
        Me.lvw.HideSelection = False
        Me.lvw.Location = New System.Drawing.Point(0, 0)
        Me.lvw.MultiSelect = False
        Me.lvw.Name = "lvw"
        Me.lvw.Size = New System.Drawing.Size(214, 359)
        Me.lvw.TabIndex = 78
        Me.lvw.UseCompatibleStateImageBehavior = False
        '
        'mnu_weblinks_newtab
        '
        Me.mnu_weblinks_newtab.Name = "mnu_weblinks_newtab"
        Me.mnu_weblinks_newtab.ShortcutKeyDisplayString = ""
        Me.mnu_weblinks_newtab.Size = New System.Drawing.Size(237, 22)
        Me.mnu_weblinks_newtab.Text = "Open the selected link in new tab"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(234, 6)
        '
        'WebLinksControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.Controls.Add(Me.Pan_Link)
        Me.Name = "UC_Headline"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 2, 2)
        Me.Size = New System.Drawing.Size(222, 367)
        Me.mnu_email_detail.ResumeLayout(False)
        Me.Pan_Link.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnu_email_detail As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu_weblinks_AllHead As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_weblinks_3d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_weblinks_22h As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_weblinks_8h As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_weblinks_3h As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_weblinks_1h As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_weblinks_15m As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_sep_listview As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_weblinks_MarkRead As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_weblinks_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_weblinks_Multiline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Pan_Link As RoundedPanel
    Public WithEvents lvw As HitTestFilteredListView
    Friend WithEvents mnu_weblinks_refresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_weblinks_newtab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

End Class
