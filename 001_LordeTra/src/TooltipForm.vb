' Shows a 400 by 20 pixel tooltip window whose outline is clipped to a path with rounded corners
' and whose background is painted in one of three gradient styles. Three private flags pick the
' style. Each public property resets all the flags through rstfilebuttons before setting its own,
' so at most one style is active. The Paint handler reads the flags in a fixed priority order.
Imports System.Drawing.Drawing2D

Public Class TooltipForm

    ''' <summary>
    ''' Style flags read by the Paint handler; the property setters keep at most one of them True.
    ''' </summary>
    Dim IsOk As Boolean = False
    Dim IsErr As Boolean = False
    Dim IsMove As Boolean = False

    Sub New()

        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.Height = 20
            Me.Width = 400
            ' The path traces the form edge with 10 by 10 pixel corner arcs built from the Width
            ' and Height set just above, so a later size change would not reshape the region.
            Dim shapePath As GraphicsPath = New GraphicsPath
            Try
                With shapePath
                    .StartFigure()
                    'Top left arc
                    shapePath.AddArc(New Rectangle(0, 0, 10, 10), 180, 90)
                    'Top edge, left to right
                    shapePath.AddLine(10, 0, Me.Width - 10, 0)
                    'Top right arc
                    shapePath.AddArc(New Rectangle(Me.Width - 10, 0, 10, 10), -90, 90)
                    'Right edge, top to bottom
                    shapePath.AddLine(Me.Width, 10, Me.Width, Me.Height - 10)
                    'Bottom right arc
                    shapePath.AddArc(New Rectangle(Me.Width - 10, Me.Height - 10, 10, 10), 0, 90)
                    'Bottom edge, right to left
                    shapePath.AddLine(Me.Width - 10, Me.Height, 40, Me.Height)
                    'Bottom left arc
                    shapePath.AddArc(New Rectangle(0, Me.Height - 10, 10, 10), 90, 90)
                    .CloseFigure()

                    Me.BackColor = AppSettings.ColorFrameBack
                    lblTT.BackColor = Color.Transparent
                    ' Clipping the window to the path hides everything outside the outline,
                    ' including the squared-off corner areas.
                    Me.Region = New Region(shapePath)
                End With
            Catch ex As Exception
            Finally
                ' Runs whether or not building the shape failed, so the path is disposed either
                ' way.
                shapePath.Dispose()
                shapePath = Nothing
            End Try

        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmTT_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try

            ' IsMove wins over IsOk, and IsOk over IsErr, although the setters never leave more
            ' than one of them True. With none set, nothing is filled and the plain BackColor
            ' shows.
            If IsMove = True Then
                Dim lgBrush As Drawing2D.LinearGradientBrush
                lgBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, AppSettings.ColorFrameBack, AppSettings.ColorDivider, Drawing2D.LinearGradientMode.Vertical)
                Try
                    e.Graphics.FillRectangle(lgBrush, Me.ClientRectangle)
                Catch ex As Exception
                Finally
                    lgBrush.Dispose()
                    lgBrush = Nothing
                End Try

                ' BackColor is set to the same color each branch uses as the starting color of its
                ' vertical gradient.
                Me.BackColor = AppSettings.ColorFrameBack
            ElseIf IsOk = True Then
                Dim lgBrush As Drawing2D.LinearGradientBrush
                lgBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, AppSettings.ColorErrorBack, AppSettings.ColorFooterBack, Drawing2D.LinearGradientMode.Vertical)
                Try
                    e.Graphics.FillRectangle(lgBrush, Me.ClientRectangle)
                Catch ex As Exception
                Finally
                    lgBrush.Dispose()
                    lgBrush = Nothing
                End Try

                Me.BackColor = AppSettings.ColorErrorBack
            ElseIf IsErr = True Then
                Dim lgBrush As Drawing2D.LinearGradientBrush
                lgBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, AppSettings.ColorWarningBack, AppSettings.ColorNoticeBack, Drawing2D.LinearGradientMode.Vertical)
                Try
                    e.Graphics.FillRectangle(lgBrush, Me.ClientRectangle)
                Catch ex As Exception
                Finally
                    lgBrush.Dispose()
                    lgBrush = Nothing
                End Try

                Me.BackColor = AppSettings.ColorWarningBack
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Setting True selects the IsOk style. Setting False still clears every flag: for example,
    ''' assigning False right after Dir_PasteMove = True leaves no gradient at all. The setter
    ''' itself does not repaint the form.
    ''' </summary>
    Public Property Dir_PasteDisabled() As Boolean
        Get

        End Get
        Set(ByVal value As Boolean)
            Try
                rstfilebuttons()
                IsOk = value
            Catch ex As Exception
            End Try
        End Set
    End Property
    Public Property Dir_PasteCopy() As Boolean
        Get

        End Get
        Set(ByVal value As Boolean)
            Try
                rstfilebuttons()
                IsErr = value
            Catch ex As Exception
            End Try
        End Set
    End Property
    Public Property Dir_PasteMove() As Boolean
        Get

        End Get
        Set(ByVal value As Boolean)
            Try
                rstfilebuttons()
                IsMove = value
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Clears all three style flags; each setter calls this first so the styles never combine.
    ''' </summary>
    Private Sub rstfilebuttons()
        Try
            IsOk = False
            IsMove = False
            IsErr = False
        Catch ex As Exception
        End Try
    End Sub
End Class
