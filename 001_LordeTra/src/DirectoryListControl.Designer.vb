<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DirectoryListControl
    Inherits System.Windows.Forms.UserControl

    'DirectoryListControl overrides dispose to clean up the component list.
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
        Me.DirImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.DirTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MoveListView = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'DirImageList
        '
        Me.DirImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.DirImageList.ImageSize = New System.Drawing.Size(120, 100)
        Me.DirImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'DirTimer
        '
        Me.DirTimer.Interval = 250
        '
        'MoveListView
        '
        Me.MoveListView.AllowDrop = True
        Me.MoveListView.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.MoveListView.BackgroundImageTiled = True
        Me.MoveListView.Cursor = System.Windows.Forms.Cursors.Default
        Me.MoveListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MoveListView.Font = New System.Drawing.Font("ar_destine", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MoveListView.FullRowSelect = True
        Me.MoveListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.MoveListView.HideSelection = False
        Me.MoveListView.Location = New System.Drawing.Point(0, 0)
        Me.MoveListView.MultiSelect = False
        Me.MoveListView.Name = "lvw_Move"
        Me.MoveListView.Size = New System.Drawing.Size(468, 390)
        Me.MoveListView.SmallImageList = Me.DirImageList
        Me.MoveListView.TabIndex = 3
        Me.MoveListView.Tag = String.Empty
        Me.MoveListView.UseCompatibleStateImageBehavior = False
        Me.MoveListView.View = System.Windows.Forms.View.SmallIcon
        '
        'Move
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.Controls.Add(Me.MoveListView)
        Me.Name = "Move"
        Me.Size = New System.Drawing.Size(468, 390)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MoveListView As System.Windows.Forms.ListView
    Friend WithEvents DirTimer As System.Windows.Forms.Timer
    Friend WithEvents DirImageList As System.Windows.Forms.ImageList

End Class
