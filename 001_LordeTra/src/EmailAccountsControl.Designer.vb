<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailAccountsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me.AccountsList = New System.Windows.Forms.ListView
        Me.TopSeparator = New DividerLine
        Me.NewButton = New HoverButtonControl
        Me.ModifyButton = New HoverButtonControl
        Me.DeleteButton = New HoverButtonControl
        Me.EmailGroupPanel = New RoundedPanel
        Me.EmailGroupPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'AccountsList
        '
        Me.AccountsList.Alignment = System.Windows.Forms.ListViewAlignment.Default
        Me.AccountsList.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.AccountsList.BackgroundImageTiled = True
        Me.AccountsList.Font = New System.Drawing.Font(StringTable.GetString(-1894316748), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AccountsList.FullRowSelect = True
        Me.AccountsList.GridLines = True
        Me.AccountsList.HideSelection = False
        Me.AccountsList.Location = New System.Drawing.Point(3, 30)
        Me.AccountsList.MultiSelect = False
        Me.AccountsList.Name = StringTable.GetString(-1894304682)
        Me.AccountsList.OwnerDraw = True
        Me.AccountsList.Size = New System.Drawing.Size(128, 114)
        Me.AccountsList.TabIndex = 117
        Me.AccountsList.UseCompatibleStateImageBehavior = False
        '
        'TopSeparator
        '
        Me.TopSeparator.SetColorA(System.Drawing.Color.Black)
        Me.TopSeparator.SetColorB(System.Drawing.Color.Black)
        Me.TopSeparator.Location = New System.Drawing.Point(3, 22)
        Me.TopSeparator.Name = StringTable.GetString(-1894316985)
        Me.TopSeparator.Size = New System.Drawing.Size(183, 2)
        Me.TopSeparator.TabIndex = 123
        '
        'NewButton
        '
        Me.NewButton.BackColor = System.Drawing.Color.Transparent
        Me.NewButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.NewButton.BackGroundControl(ImageResources.GetBitmapResource113())
        Me.NewButton.Location = New System.Drawing.Point(136, 30)
        Me.NewButton.Name = StringTable.GetString(-1894303527)
        Me.NewButton.Size = New System.Drawing.Size(46, 26)
        Me.NewButton.TabIndex = 124
        '
        'ModifyButton
        '
        Me.ModifyButton.BackColor = System.Drawing.Color.Transparent
        Me.ModifyButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ModifyButton.BackGroundControl(ImageResources.GetBitmapResource112())
        Me.ModifyButton.Location = New System.Drawing.Point(136, 60)
        Me.ModifyButton.Name = StringTable.GetString(-1894303537)
        Me.ModifyButton.Size = New System.Drawing.Size(46, 26)
        Me.ModifyButton.TabIndex = 125
        '
        'DeleteButton
        '
        Me.DeleteButton.BackColor = System.Drawing.Color.Transparent
        Me.DeleteButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.DeleteButton.BackGroundControl(ImageResources.GetBitmapResource111())
        Me.DeleteButton.Location = New System.Drawing.Point(136, 92)
        Me.DeleteButton.Name = StringTable.GetString(-1894303682)
        Me.DeleteButton.Size = New System.Drawing.Size(46, 26)
        Me.DeleteButton.TabIndex = 126
        '
        'EmailGroupPanel
        '
        Me.EmailGroupPanel.BackColor = System.Drawing.Color.Transparent
        Me.EmailGroupPanel.Controls.Add(Me.AccountsList)
        Me.EmailGroupPanel.Controls.Add(Me.NewButton)
        Me.EmailGroupPanel.Controls.Add(Me.TopSeparator)
        Me.EmailGroupPanel.Controls.Add(Me.ModifyButton)
        Me.EmailGroupPanel.Controls.Add(Me.DeleteButton)
        Me.EmailGroupPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmailGroupPanel.Location = New System.Drawing.Point(0, 0)
        Me.EmailGroupPanel.Name = StringTable.GetString(-1894304322)
        Me.EmailGroupPanel.Padding = New System.Windows.Forms.Padding(0, 0, 6, 6)
        Me.EmailGroupPanel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.EmailGroupPanel.GradientEnd = System.Drawing.Color.Silver
        Me.EmailGroupPanel.GradientStart = System.Drawing.Color.White
        Me.EmailGroupPanel.BackgroundImage = Nothing
        Me.EmailGroupPanel.ImageOffset = New System.Drawing.Point(4, 4)
        Me.EmailGroupPanel.CornerRadius = 1
        Me.EmailGroupPanel.GlowColor = System.Drawing.Color.Black
        Me.EmailGroupPanel.Size = New System.Drawing.Size(200, 158)
        Me.EmailGroupPanel.TabIndex = 127
        '
        'EmailAccountsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.EmailGroupPanel)
        Me.Name = StringTable.GetString(-1894304348)
        Me.Size = New System.Drawing.Size(200, 158)
        Me.EmailGroupPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents AccountsList As System.Windows.Forms.ListView
    Friend WithEvents TopSeparator As DividerLine
    Friend WithEvents NewButton As HoverButtonControl
    Friend WithEvents ModifyButton As HoverButtonControl
    Friend WithEvents DeleteButton As HoverButtonControl
    Friend WithEvents EmailGroupPanel As RoundedPanel

End Class
