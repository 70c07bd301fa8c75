Partial Friend Class LoadingOverlay
    Inherits System.Windows.Forms.UserControl
    Friend _overlayText As String = "Loading please wait ..."
    Dim Main As LordeTra.frmMain
    Friend _hostTab As System.Windows.Forms.TabPage = Nothing

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Friend Sub AttachToForm(ByVal Main As LordeTra.frmMain)
        Me.Main = Main
        Me.Parent = Me.Main
    End Sub

    Private Sub pan_Wait_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pan_Wait.Paint
        Try
            ColorPanel.writeline(e, _overlayText, Me.Width, 10)
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub AttachToControl(ByVal sourcectrl As System.Windows.Forms.Control)
        ' _hostTab must be set before this call; if it is Nothing, the overlay is removed from its
        ' parent instead of shown.
        Me.Parent = _hostTab

        Me.Location = New Point(PaintHelper.centerControl(sourcectrl))

        ' Keeps the overlay drawn above the tab's other controls.
        Me.BringToFront()
        Me.Invalidate()
    End Sub

End Class
