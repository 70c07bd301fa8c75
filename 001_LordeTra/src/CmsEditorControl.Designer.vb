<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CmsEditorControl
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
        Me.pan_Edit_CMS = New RoundedPanel
        Me.sp_Editor_CMS = New System.Windows.Forms.SplitContainer
        Me.agg_webbrowser = New BrowserHostPanel
        Me.TabCMS = New System.Windows.Forms.TabControl
        Me.Tab_Browser = New System.Windows.Forms.TabPage
        Me.cmsWeb_Browser = New TabbedBrowser
        Me.Tab_CMS = New System.Windows.Forms.TabPage
        Me.cmsWebbrowser_CMS = New TabbedBrowser
        Me.pan_Edit_CMS.SuspendLayout()
        Me.sp_Editor_CMS.Panel1.SuspendLayout()
        Me.sp_Editor_CMS.Panel2.SuspendLayout()
        Me.sp_Editor_CMS.SuspendLayout()
        Me.TabCMS.SuspendLayout()
        Me.Tab_Browser.SuspendLayout()
        Me.Tab_CMS.SuspendLayout()
        Me.SuspendLayout()
        '
        'pan_Edit_CMS
        '
        Me.pan_Edit_CMS.BackColor = System.Drawing.Color.Transparent
        Me.pan_Edit_CMS.Controls.Add(Me.sp_Editor_CMS)
        Me.pan_Edit_CMS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_Edit_CMS.Location = New System.Drawing.Point(0, 0)
        Me.pan_Edit_CMS.Name = "pan_Edit_CMS"
        Me.pan_Edit_CMS.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.pan_Edit_CMS.BorderColor = System.Drawing.Color.Silver
        Me.pan_Edit_CMS.GradientEnd = System.Drawing.Color.Silver
        Me.pan_Edit_CMS.GradientStart = System.Drawing.Color.White
        Me.pan_Edit_CMS.BackgroundImage = Nothing
        Me.pan_Edit_CMS.ImageOffset = New System.Drawing.Point(4, 4)
        Me.pan_Edit_CMS.CornerRadius = 8
        Me.pan_Edit_CMS.GlowColor = System.Drawing.Color.Black
        Me.pan_Edit_CMS.Size = New System.Drawing.Size(648, 639)
        Me.pan_Edit_CMS.TabIndex = 80
        '
        'sp_Editor_CMS
        '
        Me.sp_Editor_CMS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.sp_Editor_CMS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Editor_CMS.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.sp_Editor_CMS.Location = New System.Drawing.Point(0, 0)
        Me.sp_Editor_CMS.Name = "sp_Editor_CMS"
        Me.sp_Editor_CMS.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sp_Editor_CMS.Panel1
        '
        Me.sp_Editor_CMS.Panel1.Controls.Add(Me.agg_webbrowser)
        '
        'sp_Editor_CMS.Panel2
        '
        Me.sp_Editor_CMS.Panel2.Controls.Add(Me.TabCMS)
        Me.sp_Editor_CMS.Size = New System.Drawing.Size(642, 633)
        Me.sp_Editor_CMS.SplitterDistance = 52
        Me.sp_Editor_CMS.TabIndex = 0
        '
        'agg_webbrowser
        '
        Me.agg_webbrowser.BackColor = System.Drawing.Color.Transparent
        Me.agg_webbrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.agg_webbrowser.Location = New System.Drawing.Point(0, 0)
        Me.agg_webbrowser.Name = "agg_webbrowser"
        Me.agg_webbrowser.Padding = New System.Windows.Forms.Padding(1, 4, 1, 1)
        Me.agg_webbrowser.Size = New System.Drawing.Size(638, 48)
        Me.agg_webbrowser.TabIndex = 0
        '
        'TabCMS
        '
        Me.TabCMS.Controls.Add(Me.Tab_Browser)
        Me.TabCMS.Controls.Add(Me.Tab_CMS)
        Me.TabCMS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCMS.Location = New System.Drawing.Point(0, 0)
        Me.TabCMS.Name = "TabCMS"
        Me.TabCMS.SelectedIndex = 0
        Me.TabCMS.Size = New System.Drawing.Size(638, 573)
        Me.TabCMS.TabIndex = 1
        '
        'Tab_Browser
        '
        Me.Tab_Browser.Controls.Add(Me.cmsWeb_Browser)
        Me.Tab_Browser.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Browser.Name = "Tab_Browser"
        Me.Tab_Browser.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_Browser.Size = New System.Drawing.Size(630, 547)
        Me.Tab_Browser.TabIndex = 0
        Me.Tab_Browser.Text = "Browse"
        Me.Tab_Browser.UseVisualStyleBackColor = True
        '
        'cmsWeb_Browser
        '
        Me.cmsWeb_Browser.BackColor = System.Drawing.Color.Silver
        Me.cmsWeb_Browser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmsWeb_Browser.Location = New System.Drawing.Point(3, 3)
        Me.cmsWeb_Browser.Name = "cmsWeb_Browser"
        Me.cmsWeb_Browser.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.cmsWeb_Browser.Size = New System.Drawing.Size(624, 541)
        Me.cmsWeb_Browser.TabIndex = 0
        '
        'Tab_CMS
        '
        Me.Tab_CMS.Controls.Add(Me.cmsWebbrowser_CMS)
        Me.Tab_CMS.Location = New System.Drawing.Point(4, 22)
        Me.Tab_CMS.Name = "Tab_CMS"
        Me.Tab_CMS.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_CMS.Size = New System.Drawing.Size(630, 547)
        Me.Tab_CMS.TabIndex = 1
        Me.Tab_CMS.Text = "CMS"
        Me.Tab_CMS.UseVisualStyleBackColor = True
        '
        'cmsWebbrowser_CMS
        '
        Me.cmsWebbrowser_CMS.BackColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(161, Byte), Integer))
        Me.cmsWebbrowser_CMS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmsWebbrowser_CMS.Location = New System.Drawing.Point(3, 3)
        Me.cmsWebbrowser_CMS.Name = "cmsWebbrowser_CMS"
        Me.cmsWebbrowser_CMS.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.cmsWebbrowser_CMS.Size = New System.Drawing.Size(624, 541)
        Me.cmsWebbrowser_CMS.TabIndex = 1
        '
        'Edit_CMS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.Controls.Add(Me.pan_Edit_CMS)
        Me.Name = "Edit_CMS"
        Me.Size = New System.Drawing.Size(648, 639)
        Me.pan_Edit_CMS.ResumeLayout(False)
        Me.sp_Editor_CMS.Panel1.ResumeLayout(False)
        Me.sp_Editor_CMS.Panel2.ResumeLayout(False)
        Me.sp_Editor_CMS.ResumeLayout(False)
        Me.TabCMS.ResumeLayout(False)
        Me.Tab_Browser.ResumeLayout(False)
        Me.Tab_CMS.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sp_Editor_CMS As System.Windows.Forms.SplitContainer
    Friend WithEvents pan_Edit_CMS As RoundedPanel
    Friend WithEvents cmsWeb_Browser As TabbedBrowser
    Friend WithEvents agg_webbrowser As BrowserHostPanel
    Friend WithEvents TabCMS As System.Windows.Forms.TabControl
    Friend WithEvents Tab_Browser As System.Windows.Forms.TabPage
    Friend WithEvents Tab_CMS As System.Windows.Forms.TabPage
    Friend WithEvents cmsWebbrowser_CMS As TabbedBrowser
End Class
