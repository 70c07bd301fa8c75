''' <summary>
''' Slider value stays within 1 to 500, the designer's Minimum and Maximum.
''' </summary>
Friend NotInheritable Class MouseSpeedOptions
    Public Sub New()

        InitializeComponent()

    End Sub

    Private Shadows Sub Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ctl__DropShadow1.Paint
        ' Drawing errors are swallowed so Paint never throws.
        Try
            ColorPanel.DropShadow(e, Ribbon1Title, Me.Width, 12)
        Catch : End Try
    End Sub

    Dim Ribbon1Title As String = ""

    Private Sub tb_Mouse_Speed_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb_Mouse_Speed.Scroll

    End Sub

    Private Sub CloseMe(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctl__DropShadow1.Load


    End Sub



#Region "Other Names"

    ' The list and preview hover code read this one slider as the wait before a hover selects
    ' (in milliseconds); the options file stores it under the hashed name.

    Friend ReadOnly Property __n947166f8c9e72430993bb319() As TrackBar
        Get
            Return tb_Mouse_Speed
        End Get
    End Property
    Friend ReadOnly Property DelayUpDown() As TrackBar
        Get
            Return tb_Mouse_Speed
        End Get
    End Property
    Friend ReadOnly Property trkHoverDelay() As TrackBar
        Get
            Return tb_Mouse_Speed
        End Get
    End Property
    Friend ReadOnly Property RedirectWaitTime() As TrackBar
        Get
            Return tb_Mouse_Speed
        End Get
    End Property
    Friend ReadOnly Property HoverDelay() As TrackBar
        Get
            Return tb_Mouse_Speed
        End Get
    End Property
    Friend ReadOnly Property trkPreviewWait() As TrackBar
        Get
            Return tb_Mouse_Speed
        End Get
    End Property

#End Region
End Class
