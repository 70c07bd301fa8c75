<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindPanel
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
        Me.GetFindListView = New System.Windows.Forms.ListView
        Me.GetResultHeader = New System.Windows.Forms.ColumnHeader
        Me.GetDropShadow = New ColorPanel
        Me.GetDropShadowAlt = New ColorPanel
        Me.SuspendLayout()
        '
        'lvw_find
        '
        Me.GetFindListView.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.GetFindListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.GetResultHeader})
        Me.GetFindListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GetFindListView.FullRowSelect = True
        Me.GetFindListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.GetFindListView.HideSelection = False
        Me.GetFindListView.Location = New System.Drawing.Point(3, 3)
        Me.GetFindListView.MultiSelect = False
        Me.GetFindListView.Name = "lvw_find"
        Me.GetFindListView.Size = New System.Drawing.Size(212, 358)
        Me.GetFindListView.TabIndex = 71
        Me.GetFindListView.UseCompatibleStateImageBehavior = False
        Me.GetFindListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.GetResultHeader.Width = 200
        '
        'ctl__DropShadow1
        '
        Me.GetDropShadow.BackColor = System.Drawing.Color.Transparent
        Me.GetDropShadow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GetDropShadow.Location = New System.Drawing.Point(3, 3)
        Me.GetDropShadow.Name = "ctl__DropShadow1"
        Me.GetDropShadow.Size = New System.Drawing.Size(212, 358)
        Me.GetDropShadow.TabIndex = 72
        '
        'A_ctl__DropShadow1
        '
        Me.GetDropShadowAlt.BackColor = System.Drawing.Color.Transparent
        Me.GetDropShadowAlt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GetDropShadowAlt.Location = New System.Drawing.Point(3, 3)
        Me.GetDropShadowAlt.Name = "A_ctl__DropShadow1"
        Me.GetDropShadowAlt.Size = New System.Drawing.Size(212, 358)
        Me.GetDropShadowAlt.TabIndex = 76
        '
        'FindPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GetFindListView)
        Me.Controls.Add(Me.GetDropShadow)
        Me.Controls.Add(Me.GetDropShadowAlt)
        Me.DoubleBuffered = True
        Me.Name = "FindPanel"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(218, 364)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GetFindListView As System.Windows.Forms.ListView
    Friend WithEvents GetResultHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents GetDropShadow As ColorPanel
    Friend WithEvents GetDropShadowAlt As ColorPanel

End Class
