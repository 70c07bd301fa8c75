<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BrowserOptionsPanel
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chk_Horizontal = New System.Windows.Forms.CheckBox
        Me.txt_Homepage = New System.Windows.Forms.TextBox
        Me.chk_StickTabs = New System.Windows.Forms.CheckBox
        Me.Pan_Scoop_Options = New RoundedPanel
        Me.Label3 = New System.Windows.Forms.Label
        Me.ctl_Sep_Top_Top = New DividerLine
        Me.Pan_Scoop_Options.SuspendLayout()
        Me.SuspendLayout()
        '
        'chk_Horizontal
        '
        Me.chk_Horizontal.AutoSize = True
        Me.chk_Horizontal.BackColor = System.Drawing.Color.Transparent
        Me.chk_Horizontal.ForeColor = System.Drawing.Color.Black
        Me.chk_Horizontal.Location = New System.Drawing.Point(3, 30)
        Me.chk_Horizontal.Name = "chk_Horizontal"
        Me.chk_Horizontal.Size = New System.Drawing.Size(113, 17)
        Me.chk_Horizontal.TabIndex = 1
        Me.chk_Horizontal.Text = "Horizontal Tabs"
        Me.ToolTip1.SetToolTip(Me.chk_Horizontal, "Use the Horizontal TabStrip Interface" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "")
        Me.chk_Horizontal.UseVisualStyleBackColor = False
        '
        'txt_Homepage
        '
        Me.txt_Homepage.Location = New System.Drawing.Point(71, 83)
        Me.txt_Homepage.Name = "txt_Homepage"
        Me.txt_Homepage.ShortcutsEnabled = False
        Me.txt_Homepage.Size = New System.Drawing.Size(229, 20)
        Me.txt_Homepage.TabIndex = 123
        Me.ToolTip1.SetToolTip(Me.txt_Homepage, "The Homepage of the default scoop." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "You can enter a custom URL if you prefe" & _
                "r too!")
        '
        'chk_StickTabs
        '
        Me.chk_StickTabs.AutoSize = True
        Me.chk_StickTabs.BackColor = System.Drawing.Color.Transparent
        Me.chk_StickTabs.ForeColor = System.Drawing.Color.Black
        Me.chk_StickTabs.Location = New System.Drawing.Point(3, 53)
        Me.chk_StickTabs.Name = "chk_StickTabs"
        Me.chk_StickTabs.Size = New System.Drawing.Size(82, 17)
        Me.chk_StickTabs.TabIndex = 139
        Me.chk_StickTabs.Text = "Stick Tabs"
        Me.ToolTip1.SetToolTip(Me.chk_StickTabs, "Sticks the WebTab interface to a specific" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "table/div/span or element. Creates " & _
                "two tabs." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & """Highli" & _
                "ghting"" removes all borders around the element now too!")
        Me.chk_StickTabs.UseVisualStyleBackColor = False
        '
        'Pan_Scoop_Options
        '
        Me.Pan_Scoop_Options.BackColor = System.Drawing.Color.Transparent
        Me.Pan_Scoop_Options.Controls.Add(Me.chk_StickTabs)
        Me.Pan_Scoop_Options.Controls.Add(Me.txt_Homepage)
        Me.Pan_Scoop_Options.Controls.Add(Me.Label3)
        Me.Pan_Scoop_Options.Controls.Add(Me.chk_Horizontal)
        Me.Pan_Scoop_Options.Controls.Add(Me.ctl_Sep_Top_Top)
        Me.Pan_Scoop_Options.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_Scoop_Options.Location = New System.Drawing.Point(0, 0)
        Me.Pan_Scoop_Options.Name = "Pan_Scoop_Options"
        Me.Pan_Scoop_Options.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.Pan_Scoop_Options.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.Pan_Scoop_Options.GradientEnd = System.Drawing.Color.Silver
        Me.Pan_Scoop_Options.GradientStart = System.Drawing.Color.White
        Me.Pan_Scoop_Options.BackgroundImage = Nothing
        Me.Pan_Scoop_Options.ImageOffset = New System.Drawing.Point(4, 4)
        Me.Pan_Scoop_Options.CornerRadius = 1
        Me.Pan_Scoop_Options.GlowColor = System.Drawing.Color.Black
        Me.Pan_Scoop_Options.Size = New System.Drawing.Size(443, 193)
        Me.Pan_Scoop_Options.TabIndex = 132
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(2, 86)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 137
        Me.Label3.Text = "Homepage:"
        '
        'ctl_Sep_Top_Top
        '
        Me.ctl_Sep_Top_Top.SetColorA(System.Drawing.Color.Black)
        Me.ctl_Sep_Top_Top.SetColorB(System.Drawing.Color.Black)
        Me.ctl_Sep_Top_Top.Location = New System.Drawing.Point(3, 22)
        Me.ctl_Sep_Top_Top.Name = "ctl_Sep_Top_Top"
        Me.ctl_Sep_Top_Top.Size = New System.Drawing.Size(431, 2)
        Me.ctl_Sep_Top_Top.TabIndex = 122
        '
        'BrowserOptionsPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Pan_Scoop_Options)
        Me.Name = "BrowserOptionsPanel"
        Me.Size = New System.Drawing.Size(443, 193)
        Me.Pan_Scoop_Options.ResumeLayout(False)
        Me.Pan_Scoop_Options.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chk_Horizontal As System.Windows.Forms.CheckBox
    Friend WithEvents Pan_Scoop_Options As RoundedPanel
    Friend WithEvents ctl_Sep_Top_Top As DividerLine
    Friend WithEvents txt_Homepage As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chk_StickTabs As System.Windows.Forms.CheckBox

End Class
