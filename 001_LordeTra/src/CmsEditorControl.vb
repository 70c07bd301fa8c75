''' <summary>
''' Hosts a tab control with two browsers and reports the visible one to the main form as its active
''' view. The control is transparent and double-buffered. Choosing the first tab shows
''' cmsWeb_Browser and hides the find bar in agg_webbrowser. Choosing the second tab shows
''' cmsWebbrowser_CMS and the find bar, unless the capture design setting is enabled. SetMainForm
''' must run before any tab change, because the handler reads _mainForm. Resizing refreshes both
''' browsers. Read-only Friend properties hand out the same three controls under several names.
''' </summary>
Public NotInheritable Class CmsEditorControl
    Friend _mainForm As LordeTra.frmMain
    Sub New()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.DoubleBuffered = True
        UpdateStyles()
        BackColor = Color.Transparent
    End Sub

    Public Sub SetMainForm(ByVal agg_Parent As LordeTra.frmMain)
        _mainForm = agg_Parent
    End Sub

    Private Sub Edit_CMS_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub TabCMS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabCMS.SelectedIndexChanged
        Try
            Select Case TabCMS.SelectedIndex
                Case 0
                    _mainForm.ActiveView = cmsWeb_Browser
                    agg_webbrowser.ctl_Find1.Visible = False
                Case 1
                    ' When this exits, the tab page still switches, but ActiveView and the find
                    ' bar keep their state from the previous tab.
                    If _mainForm.GetSettingsModel().CaptureDesign_Enabled = True Then Exit Sub
                    _mainForm.ActiveView = cmsWebbrowser_CMS
                    agg_webbrowser.ctl_Find1.Visible = True
            End Select
        Catch ex As Exception

        End Try
    End Sub


    Private Sub cms_Browser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsWeb_Browser.Load

    End Sub

    Private Sub pan_Edit_CMS_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        cmsWebbrowser_CMS.Refresh()
        cmsWeb_Browser.Refresh()
    End Sub
#Region "Other Names"

    ' The article editor and the main form reach this panel's tabs and browsers through these
    ' names: the browser tab shows the article's page, the CMS tab the posting site.

    Friend ReadOnly Property Tabs() As TabControl
        Get
            Return TabCMS
        End Get
    End Property

    Friend ReadOnly Property BrowserTab() As TabPage
        Get
            Return Tab_Browser
        End Get
    End Property

    Friend ReadOnly Property AuthPanel() As BrowserHostPanel
        Get
            Return agg_webbrowser
        End Get
    End Property

    ''' <summary>
    ''' AuthPanel and QueueStrip return the same panel, so a change made through either name affects
    ''' both.
    ''' </summary>
    Friend ReadOnly Property QueueStrip() As BrowserHostPanel
        Get
            Return agg_webbrowser
        End Get
    End Property

    Friend ReadOnly Property ListBrowser() As TabbedBrowser
        Get
            Return cmsWeb_Browser
        End Get
    End Property

    Friend ReadOnly Property QueueBrowser() As TabbedBrowser
        Get
            Return cmsWeb_Browser
        End Get
    End Property

    Friend ReadOnly Property CompleteView() As TabbedBrowser
        Get
            Return cmsWeb_Browser
        End Get
    End Property

    ''' <summary>
    ''' DetailBrowser and HandleView share cmsWebbrowser_CMS, just as the three names above share
    ''' cmsWeb_Browser.
    ''' </summary>
    Friend ReadOnly Property DetailBrowser() As TabbedBrowser
        Get
            Return cmsWebbrowser_CMS
        End Get
    End Property

    Friend ReadOnly Property HandleView() As TabbedBrowser
        Get
            Return cmsWebbrowser_CMS
        End Get
    End Property

#End Region
End Class
