Imports System.Windows.Forms
Imports LordeTra

''' <summary>
''' The Web and Alerts tabs' tool strips as the program starts them: the bookmark toolbar, the tab
''' switch, the link strip's age filters and its Read/Clear buttons, and the background alert
''' check with its stop-alerts button.
''' </summary>
<Collection("MainWindow")>
Public Class WebToolbarTests

    <Fact>
    Public Sub BookmarkToolbarShowsOnTheWebAndAlertsTabs()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            ' On a fresh start and again on the next, with the layout that closing saved.
            For Each restart As Boolean In {False, True}
                If restart Then form = program.Restart()
                ShowTab(form, 0)
                Assert.True(form.RetryCount.GetTopicsButton.Visible)
                Assert.True(form.RetryCount.GetBookmarkButton.Visible)
                Assert.True(form.RetryCount.GetUpdateButton.Visible)
                Assert.False(form.RetryCount.GetAlertButton.Visible)
                ShowTab(form, 1)
                Assert.True(form.TimeoutValue.GetTopicsButton.Visible)
                Assert.True(form.TimeoutValue.GetBookmarkButton.Visible)
                Assert.True(form.TimeoutValue.GetAlertButton.Visible)
                Assert.False(form.TimeoutValue.GetUpdateButton.Visible)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TabSwitchRecordsThePreviousView()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            ShowTab(form, 1)
            Assert.Equal(1, CInt(form.PreviousView))
            ShowTab(form, 0)
            Assert.Equal(0, CInt(form.PreviousView))
        End Using
    End Sub

    <Fact>
    Public Sub AlertCheckRunsFromTheStartRequestsTheAlertPageAndPausesOnTheStopAlertsButton()
        Using server As New LocalPages(), program As New TestProgram(alertCheck:=True)
            Dim form As frmMain = program.Form
            Dim paused As String = StringTable.GetString(-1894253980)
            Assert.True(form.BookmarkStore.WorkerThread.IsAlive)
            ' An alert as the alert editor writes it (AddAlertControl.cmd_SaveIt_Click).
            Dim alerts As FeedEntry = form.Session2.EntryList
            alerts.Counters.AddRow()
            alerts.SetValue(0, form.Session2.NextItemId(alerts))
            alerts.SetValue(1, server.Url & "alert.html")
            alerts.SetValue(2, "Local alert")
            alerts.SetValue(3, AppSettings.CheckMode.Alert.ToString)
            alerts.SetValue(5, "15")
            alerts.SetValue(11, ChrW(178))
            ShowTab(form, 1)
            ' Pressed before the check, the button pauses the worker after its next check.
            form.StopAlertsButton.PerformClick()
            Assert.True(WaitFor(Function() server.Requests.Contains("GET /alert.html"), 30))
            Assert.True(WaitFor(Function() form.BookmarkStore.StatusText = paused, 10))
            form.StopAlertsButton.PerformClick()
            Assert.True(WaitFor(Function() form.BookmarkStore.SkipWaitRequested = 0, 10))
        End Using
    End Sub

    <Fact>
    Public Sub AgeButtonsListTheirOwnTabAgain()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            ' A bookmark listed and selected on the Web tab, as LoadAllViews lists it.
            ShowTab(form, 0)
            form.ResumeBox.ItemStates = New ArrayList From {AppSettings.ItemState.Initial}
            form.ResumeBox.lvw_bookmarks.Items.Add("1").Selected = True
            Application.DoEvents()
            ' The Web strip's 3d lists the Web tab again through its bookmark selection (the
            ' scan's merge reads this box); the Alerts list is not rebuilt.
            form.StatusLabel.Text = String.Empty
            form.CookieJar.Days3Button.PerformClick()
            Assert.Equal("1 Web Sites...", form.StatusLabel.Text)
            Assert.Equal(72D, form.CookieJar.GetNumberBox().Value)
            Assert.Equal(0D, form.SecureBox.GetNumberBox().Value)
            Assert.Null(form.CertificateList.RowStates)
            ' The Alerts strip's 22h rebuilds the Alerts list, not the Web tab's.
            ShowTab(form, 1)
            form.StatusLabel.Text = String.Empty
            form.SecureBox.Hours22Button.PerformClick()
            Assert.Equal(22D, form.SecureBox.GetNumberBox().Value)
            Assert.Equal(72D, form.CookieJar.GetNumberBox().Value)
            Assert.NotNull(form.CertificateList.RowStates)
            Assert.Equal(String.Empty, form.StatusLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ReadRecordsEveryLinkAsReadAndClearClearsTheSelection()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            ShowTab(form, 0)
            ' Two links of a scanned page, one new (column 4 empty), as LoadPageList leaves them.
            form.Session2.Links = New ScoopTable
            For Each title As String In {"One", "Two"}
                form.Session2.Links.Counters.AddRow()
                form.Session2.Links.SetValue(2, title)
            Next
            form.AgentBox.RowStates = New ArrayList From {AppSettings.ItemState.Selected, AppSettings.ItemState.Initial}
            form.AgentBox.lvw.Items.Add("0").Selected = True
            form.AgentBox.lvw.Items.Add("1")
            form.CookieJar.MarkReadButton.PerformClick()
            For idx As Integer = 0 To 1
                form.Session2.Links.SelectRecord(idx)
                Assert.Equal("Y", form.Session2.Links.GetValue(4))
            Next
            form.CookieJar.ClearButton.PerformClick()
            Assert.Empty(form.AgentBox.lvw.SelectedItems)
            Assert.Equal(New Object() {AppSettings.ItemState.wasSelected, AppSettings.ItemState.wasSelected}, form.AgentBox.RowStates.ToArray())
            Assert.Equal(2, form.AgentBox.lvw.Items.Count)
            ' On the Alerts tab a link's stored article gets column 8 (its alert's count of new
            ' links drops where the key look-up finds the alert; its key format is hidden).
            ShowTab(form, 1)
            form.Session2.AllArticles = New ArticleTable
            form.Session2.AllArticles.Counters.AddRow()
            form.Session2.AllArticles.SetValue(0, "4")
            form.Session2.SelectedLinks = New ScoopTable
            form.Session2.SelectedLinks.Counters.AddRow()
            form.Session2.SelectedLinks.SetValue(0, "0")
            form.Session2.HistoryView = New FeedEntry
            form.SecureBox.MarkReadButton.PerformClick()
            Assert.Equal("Y", form.Session2.AllArticles.GetValue(8))
        End Using
    End Sub

    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim deadline As DateTime = Now.AddSeconds(seconds)
        While Not condition() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return condition()
    End Function

    Private Shared Sub ShowTab(ByVal form As frmMain, ByVal index As Integer)
        form.ResultTabs.SelectedIndex = index
        Application.DoEvents()
    End Sub

End Class
