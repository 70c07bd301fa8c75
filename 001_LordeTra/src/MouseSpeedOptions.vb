''' <summary>
''' Gives one slider, tb_Mouse_Speed, several field names and a read-only property, all of which
''' start out referring to the same TrackBar. The drop-shadow control's Paint event draws its shadow
''' across the form's width through ColorPanel.DropShadow, and any drawing error is ignored.
''' </summary>
Friend NotInheritable Class MouseSpeedOptions
    Public Sub New()

        InitializeComponent()
        ' This must follow InitializeComponent, which creates tb_Mouse_Speed; assigning the
        ' aliases earlier would leave them Nothing.
        DelayUpDown = tb_Mouse_Speed : RedirectWaitTime = tb_Mouse_Speed
        HoverDelay = tb_Mouse_Speed : trkPreviewWait = tb_Mouse_Speed

    End Sub

    Private Shadows Sub Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ctl__DropShadow1.Paint
        Try
            ColorPanel.DropShadow(e, Ribbon1Title, Me.Width, 12)
        Catch : End Try
    End Sub

    Dim Ribbon1Title As String = ""

    ' The hover-delay slider under the names the list controllers and the settings store use.
    Friend DelayUpDown, RedirectWaitTime, HoverDelay, trkPreviewWait As System.Windows.Forms.TrackBar
    Friend ReadOnly Property trkHoverDelay() As System.Windows.Forms.TrackBar
        Get
            Return tb_Mouse_Speed
        End Get
    End Property

    Private Sub tb_Mouse_Speed_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb_Mouse_Speed.Scroll

    End Sub

    Private Sub CloseMe(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctl__DropShadow1.Load


    End Sub


End Class
