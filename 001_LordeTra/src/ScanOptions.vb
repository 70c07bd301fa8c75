''' <summary>
''' Keeps a main-form reference that SetMainForm supplies after construction. Paints the drop-shadow
''' control's shadow with _captionText across the form's width, and ignores any drawing error.
''' </summary>
Public NotInheritable Class ScanOptions

    Friend _captionText As String = ""
    Private ScrapeTab As LordeTra.frmMain
    Friend _tabPage As TabPage = Nothing
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public Sub SetMainForm(ByVal main As LordeTra.frmMain)
        ScrapeTab = main
    End Sub
    Private Shadows Sub Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ctl__DropShadow1.Paint
        Try
            ColorPanel.DropShadow(e, _captionText, Me.Width, 12)
        Catch : End Try
    End Sub

End Class
