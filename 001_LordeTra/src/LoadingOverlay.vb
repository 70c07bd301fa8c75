' A user control that shows a wait message over part of the main form. The message lives in
' _overlayText and is drawn each time the pan_Wait panel paints. To place it, a caller sets
' HostTab and then calls AttachToControl. That call parents the control to that tab, moves it to
' the point PaintHelper.centerControl computes from a given control, and brings it to the front.
' The region's aliases read and write the same two fields or forward to AttachToControl.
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
        ' Making the form the parent puts the overlay on it; AttachToControl later replaces this
        ' parent with _hostTab.
        Me.Parent = Me.Main
    End Sub

    Private Sub pan_Wait_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pan_Wait.Paint
        Try
            ' An exception while drawing is caught and dropped, so a failed draw leaves the panel
            ' without its text.
            ColorPanel.writeline(e, _overlayText, Me.Width, 10)
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub AttachToControl(ByVal sourcectrl As System.Windows.Forms.Control)
        ' If HostTab was never set, _hostTab is Nothing and the overlay is taken off any parent,
        ' so set HostTab first.
        Me.Parent = _hostTab

        Me.Location = New Point(PaintHelper.centerControl(sourcectrl))

        Me.BringToFront()
        Me.Invalidate()
    End Sub

#Region "Other Names"

    ' The panels that cover a tab with this overlay name its tab, its text and its steps their
    ' own way; each is the field or step declared above.

    Friend Property HostTab() As System.Windows.Forms.TabPage
        Get
            Return _hostTab
        End Get
        Set(ByVal value As System.Windows.Forms.TabPage)
            _hostTab = value
        End Set
    End Property
    Friend Property ParentTab() As System.Windows.Forms.TabPage
        Get
            Return _hostTab
        End Get
        Set(ByVal value As System.Windows.Forms.TabPage)
            _hostTab = value
        End Set
    End Property
    Friend Property SingleTooltip() As System.Windows.Forms.TabPage
        Get
            Return _hostTab
        End Get
        Set(ByVal value As System.Windows.Forms.TabPage)
            _hostTab = value
        End Set
    End Property
    Friend Property Caption() As String
        Get
            Return _overlayText
        End Get
        Set(ByVal value As String)
            ' Setting the text does not repaint; the new text shows at the next paint of pan_Wait.
            _overlayText = value
        End Set
    End Property
    Friend Property StatusText() As String
        Get
            Return _overlayText
        End Get
        Set(ByVal value As String)
            _overlayText = value
        End Set
    End Property
    Friend Property ToolTip() As String
        Get
            Return _overlayText
        End Get
        Set(ByVal value As String)
            _overlayText = value
        End Set
    End Property
    Friend Sub CoverControl(ByVal sourcectrl As System.Windows.Forms.Control)
        AttachToControl(sourcectrl)
    End Sub

    Friend Sub CenterOn(ByVal sourcectrl As System.Windows.Forms.Control)
        AttachToControl(sourcectrl)
    End Sub

    Friend Sub ShowOver(ByVal sourcectrl As System.Windows.Forms.Control)
        AttachToControl(sourcectrl)
    End Sub

    Friend Sub Init(ByVal sourcectrl As System.Windows.Forms.Control)
        AttachToControl(sourcectrl)
    End Sub

#End Region
End Class
