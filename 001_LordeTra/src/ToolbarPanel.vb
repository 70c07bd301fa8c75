' Paints its own background through PaintHelper.DrawGradient on every Paint event, with user
' painting and double buffering turned on to cut flicker. SetMainForm stores the owning frmMain,
' which nothing here reads.
Imports System.Drawing
Imports System.Windows.Forms
Imports System, System.IO, System.Drawing.Imaging, System.Text

Partial Public NotInheritable Class ToolbarPanel
    Inherits System.Windows.Forms.UserControl

    Friend _mainForm As frmMain

    Public Sub New()
        Try
            InitializeComponent()

            ' This style must be set before BackColor is assigned Color.Transparent below, since a
            ' control without it rejects a transparent back color.
            SetStyle(System.Windows.Forms.ControlStyles.SupportsTransparentBackColor, True)
            ' Set optimized double buffer to reduce flickering
            SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, True)

            SetStyle(System.Windows.Forms.ControlStyles.UserPaint, True)

            SetStyle(System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer, True)
            DoubleBuffered = True
            UpdateStyles()
            Me.BackColor = Color.Transparent
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SetMainForm(ByVal mainForm As frmMain)
        _mainForm = mainForm
    End Sub

    Private Sub ToolbarPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            PaintHelper.DrawGradient(e.Graphics, Me)
        Catch ex As Exception
        End Try
    End Sub

End Class
