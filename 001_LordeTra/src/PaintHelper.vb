Imports System.Drawing.Drawing2D

''' <summary>
''' Shared painting and placement helpers for the panels of the main window. HostForm is the main
''' window (set by frmMain.New); positions are given in its client coordinates, which is where the
''' callers place their pop-up panels.
''' </summary>
Friend NotInheritable Class PaintHelper

    Private Sub New()
    End Sub

    Friend Shared HostForm As Form

    ''' <summary>The address of the update service: the maker's server setting.</summary>
    Friend Shared ReadOnly Property REF_WK_API() As String
        Get
            Return AppSettings.ServerBaseUrl
        End Get
    End Property

    ''' <summary>The surface the main window draws on (the form itself).</summary>
    Friend Shared ReadOnly Property Surface() As Control
        Get
            Return HostForm
        End Get
    End Property

    ''' <summary>The working area of the screen that shows the main window.</summary>
    Friend Shared ReadOnly Property WorkArea() As Rectangle
        Get
            If HostForm Is Nothing Then Return Screen.PrimaryScreen.WorkingArea
            Return Screen.FromControl(HostForm).WorkingArea
        End Get
    End Property

#Region "Backgrounds"

    ''' <summary>
    ''' Fills a panel with the program's vertical frame gradient (ColorFrameBack to ColorDivider).
    ''' </summary>
    Friend Shared Sub DrawBackground(ByVal g As Graphics, ByVal ctl As Control)
        Dim area As Rectangle = ctl.ClientRectangle
        If area.Width <= 0 OrElse area.Height <= 0 Then Return
        Using brush As New LinearGradientBrush(area, AppSettings.ColorFrameBack, AppSettings.ColorDivider, LinearGradientMode.Vertical)
            g.FillRectangle(brush, area)
        End Using
    End Sub

    ' The names the toolbars and panels use for the same background.
    Friend Shared Sub DrawScene(ByVal g As Graphics, ByVal ctl As Control)
        DrawBackground(g, ctl)
    End Sub
    Friend Shared Sub DrawGradient(ByVal g As Graphics, ByVal ctl As Control)
        DrawBackground(g, ctl)
    End Sub
    Friend Shared Sub GraphicDrawControl(ByVal g As Graphics, ByVal ctl As Control)
        DrawBackground(g, ctl)
    End Sub
    Friend Shared Sub DrawStringH(ByVal g As Graphics, ByVal ctl As Control)
        DrawBackground(g, ctl)
    End Sub

#End Region

#Region "Positions"

    ''' <summary>
    ''' The top-left corner of ctl in HostForm's client coordinates (its screen position when no
    ''' host is set).
    ''' </summary>
    Friend Shared Function PointOnScreen(ByVal ctl As Control) As Point
        Dim onScreen As Point = ctl.PointToScreen(Point.Empty)
        If HostForm Is Nothing Then Return onScreen
        Return HostForm.PointToClient(onScreen)
    End Function

    ' The names the panels use for the same position.
    Friend Shared Function GetAbsolutePosition(ByVal ctl As Control) As Point
        Return PointOnScreen(ctl)
    End Function
    Friend Shared Function GetRelativeLocation(ByVal ctl As Control) As Point
        Return PointOnScreen(ctl)
    End Function
    Friend Shared Function GetOffset(ByVal ctl As Control) As Point
        Return PointOnScreen(ctl)
    End Function

    ''' <summary>
    ''' The centre of ctl within its parent, as the offset from the parent's origin.
    ''' </summary>
    Friend Shared Function centerControl(ByVal ctl As Control) As Size
        Return New Size(ctl.Left + ctl.Width \ 2, ctl.Top + ctl.Height \ 2)
    End Function

    ''' <summary>
    ''' Where the text caret of the panel's active text box stands, in the host form's client
    ''' coordinates; the panel's own corner when it has no active text box.
    ''' </summary>
    Friend Shared Function GetCaretPosition(ByVal host As Form, ByVal panel As Control) As Point
        Dim active As Control = panel
        Dim container As ContainerControl = TryCast(panel, ContainerControl)
        If container IsNot Nothing AndAlso container.ActiveControl IsNot Nothing Then active = container.ActiveControl
        Dim box As TextBoxBase = TryCast(active, TextBoxBase)
        Dim onScreen As Point
        If box Is Nothing Then
            onScreen = panel.PointToScreen(Point.Empty)
        Else
            onScreen = box.PointToScreen(box.GetPositionFromCharIndex(box.SelectionStart))
        End If
        Return host.PointToClient(onScreen)
    End Function

#End Region

End Class
