''' <summary>
''' Drives a progress overlay on the main form: it positions, shows and hides the form's Scheduler
''' panel, paints a header and word-wrapped option text, and records a cancel request. AttachTo must
''' run first, because every other method reads theMainWindow, and without it each call fails inside
''' its own Try and does nothing. Callers start a run with ResetOverlay or InitProgressbar, re-show
''' the panel with RevealOverlay, and poll StopProgress, which the cancel click sets before the
''' panel goes back to the options tab. Every method swallows its exceptions, so no failure reaches
''' a caller.
''' </summary>
Friend NotInheritable Class StatusOverlay

    Private theMainWindow As LordeTra.frmMain
    Friend _headerText As String = String.Empty
    Friend _progressValue As Int32 = 0
    Friend _detailText As String = String.Empty
    ''' <summary>
    ''' Set by the cancel click and cleared by ResetOverlay; StopProgress reads and writes it.
    ''' </summary>
    Friend _isCancelled As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Sub AttachTo(ByVal frmInstance As LordeTra.frmMain)
        theMainWindow = frmInstance
        Me.Parent = theMainWindow
    End Sub

    Private Sub SetControlDimensions()

        Try

            ' The division yields a Double that is rounded to Int32 on assignment, so a 900 by 600
            ' window puts the Scheduler's corner at (300, 200), and the Scheduler keeps its own
            ' size.
            Dim iX As Int32 = theMainWindow.Width / 3
            Dim iY As Int32 = theMainWindow.Height / 3

            theMainWindow.Scheduler.SetBounds( _
                        iX, _
                        iY, _
                        theMainWindow.Scheduler.Size.Width, _
                        theMainWindow.Scheduler.Size.Height _
                        )

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ShowMe()
        Try
            ' Form.CancelButton makes the Escape key click the scheduler's inner cancel button
            ' while the overlay is up.
            theMainWindow.CancelButton = theMainWindow.Scheduler.CancelButton.InnerButton
            theMainWindow.Scheduler.Invalidate()

            Me.Parent = theMainWindow
            Me.theMainWindow.Scheduler.StatusBar.Invalidate()
            Me.theMainWindow.Scheduler.StatusBar.Update()
            ' DoEvents lets the status bar repaint at once and lets queued input, including a
            ' cancel click, run before the caller continues.
            System.Windows.Forms.Application.DoEvents()

            ' The panel is raised above its sibling controls before it is made visible, so it is
            ' not drawn beneath them.
            theMainWindow.Scheduler.BringToFront()
            theMainWindow.Scheduler.Visible = True
            theMainWindow.Scheduler.Refresh()
            theMainWindow.Scheduler.Update()
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub PaintControlMain(ByVal sender As Object, ByVal e As PaintEventArgs) Handles DropShadow.Paint

        Try

            Dim fntBase As New Font("Tahoma", 10, FontStyle.Bold)

            Try
                ColorPanel.CreateHatchBrushFileInfoBackground(e, Me._headerText, Me.Width, 14)
                Dim SF As System.Drawing.SizeF = e.Graphics.MeasureString(_headerText, fntBase)
                Dim X As Single = (Me.Width - SF.Width) / 2
                Dim Y As Single = 3
                Try
                    Dim strOutPut As String = AppSettings.ResourceText48
                    ' The font is swapped for the caption, and the Finally disposes it even when
                    ' drawing fails.
                    fntBase.Dispose()
                    fntBase = New Font("Tahoma", 8, FontStyle.Bold)
                    SF = e.Graphics.MeasureString(strOutPut, fntBase)
                    X = 20
                    Y = Me.MiddleSeparator.Location.Y + 3
                    e.Graphics.DrawString(strOutPut, fntBase, Brushes.Black, X, Y)
                Catch ex As Exception

                Finally
                    fntBase.Dispose()
                    fntBase = Nothing
                End Try

                fntBase = New Font("Tahoma", 8, FontStyle.Regular)
                X = 20
                Dim strBuffer As String = String.Empty
                Dim strWorder As String = String.Empty
                Dim strStringToDraw As String = theMainWindow.SACL_PopulateTextBasedOnUSerOptions.DisplayText

                ' Wrapping works one character at a time. If the current line plus the next
                ' character reaches Ctl__Sep_Left.Left - 26, the line ends with a CRLF and that
                ' character starts a new one. For example, a separator at 226 gives a 200 px
                ' limit, so a 195 px line whose next character would make it 203 px is broken.
                ' Words can split mid-word.
                For iIndx As Int32 = 0 To strStringToDraw.Length - 1
                    Dim theNextSize As SizeF = e.Graphics.MeasureString(strWorder & strStringToDraw.Substring(iIndx, 1), fntBase)
                    If theNextSize.Width >= Me.Ctl__Sep_Left.Left - 26 Then 'Out Of Bounds; reset the guy and buffer
                        strBuffer &= strWorder & vbCrLf
                        strWorder = String.Empty
                    End If
                    strWorder &= strStringToDraw.Substring(iIndx, 1)
                Next

                ' Flushes the last partial line; empty display text draws an empty string.
                If strWorder <> String.Empty Then strBuffer &= strWorder

                Y = theMainWindow.Scheduler.MiddleSeparator.Location.Y + 16
                e.Graphics.DrawString(strBuffer, fntBase, Brushes.Black, X, Y)

            Catch ex As Exception

            Finally
                fntBase.Dispose()
                fntBase = Nothing
            End Try

        Catch ex As Exception

        End Try

    End Sub

    Friend Sub ResetOverlay()
        Try

            ' Clears a cancel left over from the previous run, before ShowMe pumps messages, so a
            ' cancel clicked while the overlay shows is kept.
            _isCancelled = False
            ' The position is set before ShowMe so the panel appears already in place.
            SetControlDimensions()
            ShowMe()

            ' The labels are cleared after showing, so no text from a previous run remains.
            theMainWindow.Scheduler.StatusLabel.Text = gstrReady
            theMainWindow.Scheduler.FileLabel.Text = String.Empty

            Me.Refresh()

        Catch ex As Exception

        End Try

    End Sub

    Friend Sub RevealOverlay()
        Try
            ShowMe()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ReturnToMainArea_ctl_txtBox_url()
        Try

            theMainWindow.Browser.RefreshCurrentBrowserViewByCurrentVisualBrowser()
            ' Moving the panel back under OptionsTab2 and hiding it returns it to where it stays
            ' between runs.
            theMainWindow.Scheduler.Parent = theMainWindow.OptionsTab2
            theMainWindow.Scheduler.Visible = False
            ' IsChecked is true only while Focus runs, so handlers raised by that focus change see
            ' it set.
            theMainWindow.IsChecked = True
            theMainWindow.LeftListView.Focus()
            theMainWindow.IsChecked = False
            theMainWindow.LeftListView.Select()
            theMainWindow.LeftListView.Invalidate()
            theMainWindow.LeftListView.Refresh()
            theMainWindow.Browser.RefreshBrowserState()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub CancelIt(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        Try
            ' The flag is set before the return steps, so a polling caller sees the cancel even if
            ' those steps fail.
            Me._isCancelled = True
            ReturnToMainArea_ctl_txtBox_url()
        Catch ex As Exception

        End Try
    End Sub

#Region "Other Names"

    ' The download and save code drive this overlay through these names; each is the field or
    ' control declared here.

    Friend Property ProgressStatus() As Integer
        Get
            Return _progressValue
        End Get
        Set(ByVal value As Integer)
            ' Only stores the number; nothing here changes StatusBar's value.
            _progressValue = value
        End Set
    End Property
    Friend Property ProgressType() As String
        Get
            Return _headerText
        End Get
        Set(ByVal value As String)
            _headerText = value
        End Set
    End Property
    Friend Property ProgressItem() As String
        Get
            Return _detailText
        End Get
        Set(ByVal value As String)
            _detailText = value
        End Set
    End Property
    Friend Property StopProgress() As Boolean
        Get
            Return _isCancelled
        End Get
        Set(ByVal value As Boolean)
            _isCancelled = value
        End Set
    End Property
    Friend ReadOnly Property ProgressBar() As System.Windows.Forms.ProgressBar
        Get
            Return StatusBar
        End Get
    End Property

    Friend ReadOnly Property lblDescription() As Label
        Get
            Return StatusLabel
        End Get
    End Property

    Friend ReadOnly Property LblItem() As Label
        Get
            Return FileLabel
        End Get
    End Property

    Friend ReadOnly Property ctl__TextBoxButton1() As HoverButtonControl
        Get
            Return CancelButton
        End Get
    End Property

    ''' <summary>
    ''' Returns the same CancelButton as ctl__TextBoxButton1.
    ''' </summary>
    Friend ReadOnly Property btn_Down() As HoverButtonControl
        Get
            Return CancelButton
        End Get
    End Property

    Friend Function ProgressGroup() As System.Windows.Forms.ProgressBar
        Return StatusBar
    End Function

    Friend Sub InitProgressbar()
        ' Does a full reset: it clears the cancel, repositions and shows the panel, and clears the
        ' labels.
        ResetOverlay()
    End Sub

    Friend Sub DoProgressByItem()
        ' Only re-shows the panel; the cancel flag and the labels stay as they are.
        RevealOverlay()
    End Sub

#End Region
End Class
