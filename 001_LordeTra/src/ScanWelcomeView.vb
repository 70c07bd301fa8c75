Public NotInheritable Class ScanWelcomeView

#Region " Declarations "
    Private _title As String = Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & "TrackTheLinks beta-1 "

    Private _frmMain As LordeTra.frmMain

    Private __initializedcore As Boolean = False

#End Region

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Call before the control becomes visible; until then the engine checks are skipped and clicks
    ''' fail silently in their Catch.
    ''' </summary>
    Public Sub SetMainForm(ByVal _cntrl As LordeTra.frmMain)
        _frmMain = _cntrl
    End Sub

    Private Sub ctl__Welcome_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            'While header text its not that great having it on the same control
            ColorPanel.DrawCaption(e, _title, Me.Width, 14)

        Catch ex As Exception
            Return
        End Try

    End Sub

    Private Sub ctl__Welcome_Paint(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            web_Welcome.Visible = False
            pan_Init.Visible = True

            pan_Init.BringToFront()
            pan_Init.Refresh()

            pan_Offline.Visible = False
            ' DoEvents lets the "initializing" panel paint before the engine check below blocks
            ' the UI thread.
            Application.DoEvents()

            'this needs to come last, it can block for a long time or even hang
            If _frmMain Is Nothing = False And Me.Visible = True Then

                If _frmMain.Browser.WelcomePageLoads() = False Then

                    'not initialized, it either has no internet or takes too long to initialize for whatever reason
                    pan_Offline.Visible = True
                    pan_Init.Visible = False
                    web_Welcome.Visible = False

                Else
                    ' The web view stays hidden here and is shown only once its document finishes
                    ' loading.
                    pan_Init.Visible = False
                    pan_Offline.Visible = False

                End If

                ' While OfferStartOnly is True only the start button is offered.
                If _frmMain.Browser.OfferStartOnly = True Then
                    Me.cmd_ScanLater.Visible = False
                Else
                    Me.cmd_ScanLater.Visible = True
                End If

                Me.Refresh()

            End If


        Catch ex As Exception
            Return
        End Try

    End Sub

    Private Sub web_Welcome_DocumentCompleted(sender As System.Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles web_Welcome.DocumentCompleted
        Try

            web_Welcome.Visible = True


        Catch ex As Exception
            Return
        End Try
    End Sub

    Private Sub cmd_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_StartScan.Click
        Try
            _frmMain.Browser.EnableMainUi()
            ' Hiding the control raises VisibleChanged again, and the Me.Visible check there skips
            ' the engine check while hidden.
            Me.Visible = False
            ' When OfferStartOnly is set, the click only clears it and skips the results refresh.
            If _frmMain.Browser.OfferStartOnly = True Then
                _frmMain.Browser.OfferStartOnly = False
                Return
            End If
            _frmMain.RefreshScanResults(Nothing, Nothing)

        Catch ex As Exception
            Return
        End Try


    End Sub

    Private Sub cmd_ScanLater_Click(sender As System.Object, e As System.EventArgs) Handles cmd_ScanLater.Click
        Try
            _frmMain.Browser.EnableMainUi()
            Me.Visible = False
            If _frmMain.Browser.OfferStartOnly = True Then
                _frmMain.Browser.OfferStartOnly = False
                Return
            End If

        Catch ex As Exception
            Return
        End Try

    End Sub

    Private Sub ctl__Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles pan_Offline.Paint

    End Sub

    ' The main form hides the welcome text for a registered copy under this name.
    Friend ReadOnly Property InfoPanel() As System.Windows.Forms.Panel
        Get
            Return pan_Offline
        End Get
    End Property
End Class
