<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class EmailListPanel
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

   'Required by the Component Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Component Designer
   '  Do not modify it using the code editor.
   Public WithEvents lvw As System.Windows.Forms.ListView
   Friend WithEvents EmailHeaderMenu As System.Windows.Forms.ContextMenuStrip
   Friend WithEvents EmailHoverItem As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents DetailPanel As RoundedPanel
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container
      Me.lvw = New System.Windows.Forms.ListView
      Me.EmailHeaderMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
      Me.EmailHoverItem = New System.Windows.Forms.ToolStripMenuItem
      Me.DetailPanel = New RoundedPanel
      Me.EmailHeaderMenu.SuspendLayout()
      Me.DetailPanel.SuspendLayout()
      Me.SuspendLayout()
      '
      'lstBxeMails
      '
      Me.lvw.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
      Me.lvw.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
      Me.lvw.BackgroundImageTiled = True
      Me.lvw.BorderStyle = System.Windows.Forms.BorderStyle.None
      Me.lvw.Dock = System.Windows.Forms.DockStyle.Fill
      Me.lvw.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lvw.FullRowSelect = True
      Me.lvw.HideSelection = False
      Me.lvw.Location = New System.Drawing.Point(0, 0)
      Me.lvw.Name = "lstBxeMails"
      Me.lvw.Size = New System.Drawing.Size(240, 415)
      Me.lvw.TabIndex = 76
      Me.lvw.UseCompatibleStateImageBehavior = False
      '
      'mnu_Email_Header
      '
      Me.EmailHeaderMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EmailHoverItem})
      Me.EmailHeaderMenu.Name = "mnu_Email_Header"
      Me.EmailHeaderMenu.Size = New System.Drawing.Size(189, 26)
      '
      'mnu_Email_Hover
      '
      Me.EmailHoverItem.CheckOnClick = True
      Me.EmailHoverItem.Image = ImageResources.GetBitmapResource102()
      Me.EmailHoverItem.Name = "mnu_Email_Hover"
      Me.EmailHoverItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
      Me.EmailHoverItem.Size = New System.Drawing.Size(188, 22)
      Me.EmailHoverItem.Text = "Hover Quick Email View"
      '
      'Pan_eDetail
      '
      Me.DetailPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
      Me.DetailPanel.Controls.Add(Me.lvw)
      Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
      Me.DetailPanel.Location = New System.Drawing.Point(0, 0)
      Me.DetailPanel.Name = "Pan_eDetail"
      Me.DetailPanel.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
      Me.DetailPanel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
      Me.DetailPanel.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(77, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
      Me.DetailPanel.GradientStart = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
      Me.DetailPanel.BackgroundImage = Nothing
      Me.DetailPanel.ImageOffset = New System.Drawing.Point(4, 4)
      Me.DetailPanel.CornerRadius = 8
      Me.DetailPanel.GlowColor = System.Drawing.Color.Black
      Me.DetailPanel.Size = New System.Drawing.Size(246, 421)
      Me.DetailPanel.TabIndex = 82
      '
      'UC_Bookmarks
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
      Me.Controls.Add(Me.DetailPanel)
      Me.Name = "UC_Bookmarks"
      Me.Size = New System.Drawing.Size(246, 421)
      Me.EmailHeaderMenu.ResumeLayout(False)
      Me.DetailPanel.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub

End Class
