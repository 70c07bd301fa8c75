''' <summary>
''' A browser with tabs: an address line over a TabControl whose pages each hold one WebBrowser.
''' frmMain has three (web_WebBrowser_Manual, web_WebBrowser_Alert, email_WebBrowser) and the CMS
''' editor two; frmMain.ActiveView points at the one on the selected tab. The code reaches the
''' WebBrowser of the selected page under several names (MainWebBrowser, BrowserControl, ...).
''' </summary>
Public Class TabbedBrowser
    Inherits UserControl

    Private _mainForm As frmMain
    Private _browser As WebBrowser
    Private _currentUrl As String = String.Empty

    Friend WithEvents AddressLabel As Label
    Private WithEvents _tabs As TabControl

    ''' <summary>True once the host has laid out and shown this browser (frmMain.RefreshLayout).</summary>
    Friend IsLoadingPage As Boolean
    ''' <summary>Set while the page shown is the offline placeholder rather than the address asked for.</summary>
    Friend ShowsPlaceholder As Boolean
    ''' <summary>Set when the email view has written its records into the document.</summary>
    Friend RecordsSetup As Boolean

    Public Sub New()
        AddressLabel = New Label()
        AddressLabel.Dock = DockStyle.Top
        AddressLabel.AutoEllipsis = True
        AddressLabel.Height = 18
        _tabs = New TabControl()
        _tabs.Dock = DockStyle.Fill
        Controls.Add(_tabs)
        Controls.Add(AddressLabel)
        AddTab(Nothing, Nothing)
    End Sub

    Friend Sub AttachMainForm(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    Friend Function BrowserTabs() As TabControl
        Return _tabs
    End Function

    ''' <summary>The WebBrowser of the selected tab.</summary>
    Friend ReadOnly Property MainWebBrowser() As WebBrowser
        Get
            Return _browser
        End Get
    End Property

    Friend ReadOnly Property BrowserControl() As WebBrowser
        Get
            Return _browser
        End Get
    End Property

    Friend ReadOnly Property WebBrowserControl() As WebBrowser
        Get
            Return _browser
        End Get
    End Property

    Friend ReadOnly Property DocumentBrowser() As WebBrowser
        Get
            Return _browser
        End Get
    End Property

    Friend ReadOnly Property WebView() As WebBrowser
        Get
            Return _browser
        End Get
    End Property

    Friend ReadOnly Property BrowserB() As WebBrowser
        Get
            Return _browser
        End Get
    End Property

    Friend ReadOnly Property Browser() As WebBrowser
        Get
            Return _browser
        End Get
    End Property

    Friend ReadOnly Property __n98b20ba67a7a6f5178bf47f3() As WebBrowser
        Get
            Return _browser
        End Get
    End Property

    ''' <summary>Makes a browser the one of the selected tab (WebCacheManager replaces it this way).</summary>
    Friend Sub SetMainWebBrowser(ByVal br As WebBrowser)
        _browser = br
    End Sub

    ''' <summary>Opens a new tab with its own browser and selects it.</summary>
    Friend Sub AddTab(ByVal sender As Object, ByVal e As EventArgs)
        Dim br As New WebBrowser()
        br.Dock = DockStyle.Fill
        br.ScriptErrorsSuppressed = True
        AddHandler br.DocumentCompleted, AddressOf OnDocumentCompleted
        AddHandler br.Navigated, AddressOf OnNavigated
        Dim page As New TabPage(String.Empty)
        page.Controls.Add(br)
        _tabs.TabPages.Add(page)
        _browser = br
        _tabs.SelectedTab = page
    End Sub

    Friend Sub OpenNewTab(ByVal sender As Object, ByVal e As EventArgs)
        AddTab(sender, e)
    End Sub

    Friend Sub SetNavigatedFlag(ByVal sender As Object, ByVal e As EventArgs)
        AddTab(sender, e)
    End Sub

    ''' <summary>Records the address the next navigation goes to and shows it above the tabs.</summary>
    Friend Sub SetCurrentUrl(ByVal url As String)
        _currentUrl = url
        AddressLabel.Text = url
        ShowsPlaceholder = False
        ShowAddressOnForm()
    End Sub

    ''' <summary>
    ''' The browser of the selected main tab keeps the form's CurrentUrl (Browser > Homepage and
    ''' the options' home page take it from there).
    ''' </summary>
    Private Sub ShowAddressOnForm()
        If _mainForm IsNot Nothing AndAlso _mainForm.ActiveView Is Me Then _mainForm.CurrentUrl = _currentUrl
    End Sub

    Friend Sub AssignUrl(ByVal url As String)
        SetCurrentUrl(url)
    End Sub

    Friend Sub SetAddress(ByVal url As String)
        SetCurrentUrl(url)
    End Sub

    ''' <summary>The address line (the article editor writes the article's link into it).</summary>
    Friend ReadOnly Property LinkCaption() As Label
        Get
            Return AddressLabel
        End Get
    End Property

    Friend Sub dfp(ByVal url As String)
        SetCurrentUrl(url)
    End Sub

    Friend Sub GotoURL_SelectionChange(ByVal url As String)
        SetCurrentUrl(url)
    End Sub

    ''' <summary>The address last asked for or reached in the selected tab.</summary>
    Friend Function GetCurrentUrl() As String
        Return _currentUrl
    End Function

    Friend Function GetUrl() As String
        Return _currentUrl
    End Function

    Friend Function FetchURL() As String
        Return _currentUrl
    End Function

    ''' <summary>Records the address and opens it in the selected tab.</summary>
    Friend Sub Navigate(ByVal url As String)
        SetCurrentUrl(url)
        _browser.Navigate(url)
    End Sub

    Friend Sub Reload(ByVal sender As Object, ByVal e As EventArgs)
        _browser.Refresh()
    End Sub

    ''' <summary>Lays the tabs out again after the host changed size.</summary>
    Friend Sub OnHostResized(ByVal sender As Object, ByVal e As EventArgs)
        PerformLayout()
        _tabs.PerformLayout()
        _tabs.Refresh()
    End Sub

    Friend Sub OnNavigated(ByVal sender As Object, ByVal e As WebBrowserNavigatedEventArgs)
        If sender Is _browser AndAlso e.Url IsNot Nothing Then
            _currentUrl = e.Url.ToString()
            AddressLabel.Text = _currentUrl
            ShowAddressOnForm()
        End If
    End Sub

    ''' <summary>Names the page's tab after the document title once it has loaded.</summary>
    Friend Sub OnDocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
        Dim br As WebBrowser = TryCast(sender, WebBrowser)
        If br Is Nothing OrElse br.Parent Is Nothing Then Return
        Dim title As String = br.DocumentTitle
        If title = String.Empty AndAlso e.Url IsNot Nothing Then title = e.Url.Host
        br.Parent.Text = title
    End Sub

    Private Sub _tabs_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _tabs.SelectedIndexChanged
        If _tabs.SelectedTab Is Nothing Then Return
        For Each c As Control In _tabs.SelectedTab.Controls
            If TypeOf c Is WebBrowser Then
                _browser = DirectCast(c, WebBrowser)
                If _browser.Url IsNot Nothing Then _currentUrl = _browser.Url.ToString()
                AddressLabel.Text = _currentUrl
                ShowAddressOnForm()
            End If
        Next
    End Sub

End Class
