''' <summary>
''' The strip over a tabbed browser (frmMain ts_WebBrowser_Man/ProxyList,
''' ts_WebBrowser_Alert/CookieStore, TS_Email_Webbrowser/ProxyAuth, and the CMS editor's): back,
''' forward, stop, reload and home buttons for frmMain.ActiveView, a heading, and a find box.
''' </summary>
Public Class BrowserHostPanel
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents Splitter As SplitContainer
    Friend WithEvents Strip As ToolStrip
    Friend HeadingLabel As ToolStripLabel
    Friend WithEvents BackButton, ForwardButton, StopButton, ReloadButton, HomepageButton, RemoveButton, LoginButton As ToolStripButton
    Friend WithEvents ctl_Find1 As SearchBoxControl

    Public Sub New()
        Splitter = New SplitContainer()
        Splitter.Dock = DockStyle.Fill
        Strip = New ToolStrip()
        Strip.Dock = DockStyle.Fill
        Strip.GripStyle = ToolStripGripStyle.Hidden
        HeadingLabel = New ToolStripLabel()
        BackButton = New ToolStripButton("<") : ForwardButton = New ToolStripButton(">")
        StopButton = New ToolStripButton("Stop") : ReloadButton = New ToolStripButton("Reload")
        HomepageButton = New ToolStripButton("Home") : RemoveButton = New ToolStripButton("Close tab")
        LoginButton = New ToolStripButton("Login")
        Strip.Items.AddRange(New ToolStripItem() {HeadingLabel, BackButton, ForwardButton, StopButton, ReloadButton, HomepageButton, RemoveButton, LoginButton})
        ctl_Find1 = New SearchBoxControl()
        ctl_Find1.Dock = DockStyle.Fill
        Splitter.Panel1.Controls.Add(Strip)
        Splitter.Panel2.Controls.Add(ctl_Find1)
        Controls.Add(Splitter)
    End Sub

    Friend Sub InitList(ByVal frm As frmMain)
        _mainForm = frm
        ctl_Find1.SetMainForm(frm)
    End Sub

    ''' <summary>Lays the strip out again after its tab changed size or was shown.</summary>
    Friend Sub OnLayoutChanged(ByVal sender As Object, ByVal e As EventArgs)
        Splitter.PerformLayout()
        Strip.PerformLayout()
        Invalidate(True)
    End Sub

    Private Sub BackButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BackButton.Click
        _mainForm.ActiveView.MainWebBrowser.GoBack()
    End Sub

    Private Sub ForwardButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ForwardButton.Click
        _mainForm.ActiveView.MainWebBrowser.GoForward()
    End Sub

    Private Sub StopButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopButton.Click
        _mainForm.ActiveView.MainWebBrowser.Stop()
    End Sub

    Private Sub ReloadButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReloadButton.Click
        _mainForm.ActiveView.Reload(sender, e)
    End Sub

    ''' <summary>Opens the home page set in the browser options.</summary>
    Private Sub HomepageButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HomepageButton.Click
        _mainForm.ActiveView.Navigate(_mainForm.ScoopGeneralOptionsField.GetHomepageBox.Text)
    End Sub

    ''' <summary>Closes the selected browser tab, keeping at least one.</summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        Dim tabs As TabControl = _mainForm.ActiveView.BrowserTabs()
        If tabs.TabPages.Count > 1 Then tabs.TabPages.Remove(tabs.SelectedTab)
    End Sub

End Class
