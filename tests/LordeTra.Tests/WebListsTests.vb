Imports System.Net
Imports System.Windows.Forms
Imports LordeTra

''' <summary>
''' The Web and Alerts tabs' lists as a user fills them through the tabs' toolbars (WebBookToolbar:
''' Topics, Bookmarks, Alerts) and the editors' OK buttons, with bookmarks and alerts pointing at
''' pages of a web server on 127.0.0.1. The tables' sorts fail here on the hidden row-suffix format,
''' so the lists show the rows in the order they were added.
''' </summary>
<Collection("MainWindow")>
Public Class WebListsTests

    <Fact>
    Public Sub TopicsAreCreatedAndListedAndAnEmptyNameIsRefused()
        Using program As New TestProgram(), messages As New MessageAnswers(program.Form)
            Dim form As frmMain = program.Form
            form.ResultTabs.SelectedIndex = 0

            SaveTopic(form, form.RetryCount, String.Empty)
            Assert.True(form.CookieEditor.Visible)
            Assert.Equal({"You must enter a name to save the topic."}, messages.Seen)

            SaveTopic(form, form.RetryCount, "News")
            SaveTopic(form, form.RetryCount, "Sports")
            Assert.False(form.CookieEditor.Visible)
            Assert.Equal({"News", "Sports"}, ListedNames(form.ResumeBox.lv_MainTopic, form.Session2.TopicList).Skip(1))
        End Using
    End Sub

    <Fact>
    Public Sub BookmarksAreAddedUnderATopicAndTheirPagesRequestedOnEachSelectionFindAndUpdate()
        Using server As New LocalPages(), program As New TestProgram()
            Dim form As frmMain = program.Form
            form.ResultTabs.SelectedIndex = 0
            SaveTopic(form, form.RetryCount, "News")

            SaveBookmark(form, "Page one", server.Url & "one.html", 1)
            SaveBookmark(form, "Page two", server.Url & "two.html", 1)

            Assert.False(form.AboutBox.Visible)
            Assert.Equal({"Page one", "Page two"}, ListedNames(form.ResumeBox.lvw, form.Session2.ItemList, 2))
            form.Session2.TopicList.SelectRecord(1)
            form.Session2.ItemList.SelectRecord(1)
            Assert.Equal(form.Session2.TopicList.GetValue(0), form.Session2.ItemList.GetValue(9))
            ' The save selects the saved bookmark in the list, which fetches its page for the link list.
            Assert.Contains("GET /one.html", server.Requests)

            ' Each selection fetches a page and gives the connection back, so two bookmarks
            ' selected in turn, five times each, request a page every time without waiting out the
            ' fetch's 10-second timeout.
            For i As Integer = 0 To 9
                Dim before As Integer = server.Requests.Count
                Dim started As DateTime = Now
                form.ResumeBox.lvw.SelectedItems.Clear()
                form.ResumeBox.lvw.Items(i Mod 2).Selected = True
                Application.DoEvents()
                Assert.Equal(before + 1, server.Requests.Count)
                Assert.True(Now - started < TimeSpan.FromSeconds(8))
            Next

            ' The key look-up (hidden format) leaves the table on its first row: Page one. Twice
            ' the find, then Update's refresh of both bookmarks, then a selection: each gives its
            ' connection back, or the next fetch would wait out its timeout.
            Dim found As Integer = server.Requests.Count
            form.GetHistoryStore.cmd_Find_FindIt.PerformClick()
            Assert.Equal(found + 1, server.Requests.Count)
            Assert.Equal("GET /one.html", server.Requests.Last())
            form.GetHistoryStore.cmd_Find_FindIt.PerformClick()
            Using messages As New MessageAnswers(form)
                form.RetryCount.GetUpdateButton.PerformClick()
            End Using
            Assert.Equal(found + 4, server.Requests.Count)
            form.ResumeBox.lvw.SelectedItems.Clear()
            form.ResumeBox.lvw.Items(0).Selected = True
            Application.DoEvents()
            Assert.Equal(found + 5, server.Requests.Count)

            ' A topic that holds bookmarks is not deleted: Delete names its bookmark and stops.
            form.ResumeBox.lv_MainTopic.Items(1).Selected = True
            Using messages As New MessageAnswers(form)
                form.ResumeBox.mnu_deleteTopic.PerformClick()
                Assert.Contains("Page one", Assert.Single(messages.Seen))
            End Using
            form.Session2.TopicList.SelectRecord(1)
            Assert.Equal(String.Empty, form.Session2.TopicList.GetValue(2))
        End Using
    End Sub

    <Fact>
    Public Sub EnterInTheFindBoxFindsAfterARestartAndAfterTheBookmarkEditorClosedAndSavesInTheOpenEditor()
        Using server As New LocalPages(), program As New TestProgram()
            program.Form.ResultTabs.SelectedIndex = 0
            SaveTopic(program.Form, program.Form.RetryCount, "News")
            SaveBookmark(program.Form, "Page one", server.Url & "one.html", 1)
            SaveBookmark(program.Form, "Page two", server.Url & "two.html", 1)

            ' The second start leaves the form's AcceptButton on the find button of a tab page the
            ' start removed.
            Dim form As frmMain = program.Restart()
            form.ResultTabs.SelectedIndex = 0
            Assert.False(form.Contains(CType(form.AcceptButton, Control)))
            Dim box As TextBox = form.GetHistoryStore.txt_Find_Text
            form.ResumeBox.lvw.Items(1).Selected = True
            Application.DoEvents()
            Dim before As Integer = server.Requests.Count
            box.Focus()
            PressKey(form, Keys.Enter)
            Assert.Equal(before + 1, server.Requests.Count)

            ' The closed editor's hidden save button stays the AcceptButton.
            form.RetryCount.GetBookmarkButton.PerformClick()
            form.AboutBox.cmd_CancelIt.InnerButton.PerformClick()
            box.Focus()
            PressKey(form, Keys.Enter)
            Assert.True(box.Focused)
            Assert.Equal(before + 2, server.Requests.Count)

            ' In the open editor Enter saves: its save button is the AcceptButton then.
            form.RetryCount.GetBookmarkButton.PerformClick()
            form.AboutBox.TitleBox.Text = "Page three"
            form.AboutBox.UrlBox.Text = server.Url & "three.html"
            form.AboutBox.TopicCombo.SelectedIndex = 1
            PressKey(form, Keys.Enter)
            Assert.False(form.AboutBox.Visible)
            Assert.Equal(3, form.ResumeBox.lvw.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AlertsAreAddedOnTheAlertsTabListedAndOneDeletedInTheAlertsPanel()
        Using server As New LocalPages(), program As New TestProgram()
            Dim form As frmMain = program.Form
            form.ResultTabs.SelectedIndex = 1
            SaveTopic(form, form.TimeoutValue, "Watch")

            SaveAlert(form, "Alert one", server.Url & "alert1.html", 1)
            SaveAlert(form, "Alert two", server.Url & "alert2.html", 1)

            Assert.False(form.GetPageHost.Visible)
            Dim alerts As List(Of String) = ListedNames(form.RedirectBox.lvw, form.Session2.EntryList, 2)
            Assert.Equal({"Alert one", "Alert two"}, alerts.Skip(alerts.Count - 2))
            form.TimeoutValue.GetAlertButton.PerformClick()
            Assert.True(form.GetSessionState.Visible)
            Dim panel As AlertsPanel = form.GetSessionState
            Assert.Equal({"Alert one", "Alert two"}, AlertNames(panel))

            ' The panel's Delete button (its designer names the buttons in a ring) marks the
            ' alert's row deleted, after the OK of its question.
            Using messages As New MessageAnswers(form)
                For Each item As ListViewItem In panel.AlertsList.Items
                    item.Selected = item.SubItems(1).Text = "Alert one"
                Next
                CType(GetType(AlertsPanel).GetProperty("cmd_Delete", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(panel), HoverButtonControl).ListCell_Item.PerformClick()
                Assert.Single(messages.Seen)
            End Using
            Assert.Equal({"Alert two"}, AlertNames(panel))

            ' Its Add button opens the alert editor with no alert selected too.
            panel.AlertsList.SelectedItems.Clear()
            CType(GetType(AlertsPanel).GetProperty("cmd_Add", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(panel), HoverButtonControl).ListCell_Item.PerformClick()
            Assert.True(form.GetPageHost.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TopicsBookmarksAndAlertsComeBackAfterARestart()
        Using server As New LocalPages(), program As New TestProgram()
            Dim form As frmMain = program.Form
            form.ResultTabs.SelectedIndex = 0
            SaveTopic(form, form.RetryCount, "News")
            SaveBookmark(form, "Page one", server.Url & "one.html", 1)
            form.ResultTabs.SelectedIndex = 1
            SaveTopic(form, form.TimeoutValue, "Watch")
            SaveAlert(form, "Alert one", server.Url & "alert1.html", 1)

            form = program.Restart()

            ' The start's loading ran past the topic sorts to its later steps (MatchList is made
            ' near its end).
            Assert.NotNull(form.Session2.MatchList)
            Assert.Equal("News", ListedNames(form.ResumeBox.lv_MainTopic, form.Session2.TopicList).Last())
            Assert.Equal("Watch", ListedNames(form.RedirectBox.lv_MainTopic, form.Session2.SubtopicList).Last())
            form.ResumeBox.lv_MainTopic.Items(1).Selected = True
            Assert.Equal({"Page one"}, ListedNames(form.ResumeBox.lvw, form.Session2.ItemList, 2))
            form.RedirectBox.lv_MainTopic.Items(1).Selected = True
            Assert.Equal("Alert one", ListedNames(form.RedirectBox.lvw, form.Session2.EntryList, 2).Last())
        End Using
    End Sub

    <Fact>
    Public Sub TheBookmarkAndAlertEditorsRefuseAnEmptyDescriptionABadAddressAndNoTopic()
        Using server As New LocalPages(), program As New TestProgram(), messages As New MessageAnswers(program.Form)
            Dim form As frmMain = program.Form
            form.ResultTabs.SelectedIndex = 0
            SaveTopic(form, form.RetryCount, "News")
            Dim bookmarks As Integer = form.Session2.ItemList.GetCursor()
            SaveBookmark(form, String.Empty, server.Url & "one.html", 1)
            SaveBookmark(form, "Page one", "ftp://127.0.0.1/one.html", 1)
            SaveBookmark(form, "Page one", server.Url & "one.html", -1)
            Assert.True(form.AboutBox.Visible)
            ' The missing topic ends the save with its error shown.
            Assert.Equal(3, messages.Seen.Count)
            Assert.Equal(bookmarks, form.Session2.ItemList.GetCursor())
            Assert.Equal(0, form.ResumeBox.lvw.Items.Count)
            ' A secure address is taken.
            SaveBookmark(form, "Secure page", "https://localhost:1/one.html", 1)
            Assert.Equal(bookmarks + 1, form.Session2.ItemList.GetCursor())

            form.ResultTabs.SelectedIndex = 1
            SaveTopic(form, form.TimeoutValue, "Watch")
            Dim entries As Integer = form.Session2.EntryList.GetCursor()
            SaveAlert(form, String.Empty, server.Url & "alert1.html", 1)
            SaveAlert(form, "Alert one", "ftp://127.0.0.1/alert1.html", 1)
            SaveAlert(form, "Alert one", server.Url & "alert1.html", -1)
            Assert.True(form.GetPageHost.Visible)
            Dim alertMessages As List(Of String) = messages.Seen.Skip(messages.Seen.Count - 3).ToList()
            Assert.Equal({"Please enter a 'Description' for this alert.", "Please enter a valid 'Web Address'."}, alertMessages.Take(2))
            ' The missing topic ends the save with its error shown.
            Assert.NotEmpty(alertMessages(2))
            Assert.Equal(entries, form.Session2.EntryList.GetCursor())
        End Using
    End Sub

    ''' <summary>The bookmark editor's OK button lights up under the pointer and looks as before once it leaves.</summary>
    <Fact>
    Public Sub AnEditorButtonLooksAsBeforeEachTimeThePointerLeaves()
        Using program As New TestProgram()
            Dim button As HoverButtonControl = program.Form.AboutBox.cmd_SaveIt
            Dim image As New Drawing.Bitmap(4, 4)
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(image)
                g.Clear(Drawing.Color.FromArgb(250, 100, 0))
            End Using
            button.BackGroundControl(image)
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            For i As Integer = 1 To 3
                GetType(Control).GetMethod("OnMouseEnter", flags).Invoke(button.InnerButton, {EventArgs.Empty})
                Assert.NotEqual(Drawing.Color.FromArgb(250, 100, 0).ToArgb(), image.GetPixel(1, 1).ToArgb())
                GetType(Control).GetMethod("OnMouseLeave", flags).Invoke(button.InnerButton, {EventArgs.Empty})
                Assert.Equal(Drawing.Color.FromArgb(250, 100, 0).ToArgb(), image.GetPixel(1, 1).ToArgb())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TheAlertEditorRefusesAnAlertBeyondTheCapOf120()
        Using server As New LocalPages(), program As New TestProgram(), messages As New MessageAnswers(program.Form)
            Dim form As frmMain = program.Form
            form.ResultTabs.SelectedIndex = 1
            SaveTopic(form, form.TimeoutValue, "Watch")
            SaveAlert(form, "Alert one", server.Url & "alert1.html", 1)
            ' 119 more alerts that are checked in the background (column 11 set), as the editor
            ' stores them.
            form.Session2.EntryList.SelectRecord(form.Session2.EntryList.GetCursor() - 1)
            Dim alert As String = form.Session2.EntryList.GetValue(11)
            Assert.NotEqual(String.Empty, alert)
            For i As Integer = 2 To 120
                form.Session2.EntryList.Counters.AppendRowFromCurrent()
                form.Session2.EntryList.SetValue(0, form.Session2.NextItemId(form.Session2.EntryList))
                form.Session2.EntryList.SetValue(11, alert)
            Next
            Dim entries As Integer = form.Session2.EntryList.GetCursor()

            ' The editor asks the maker's server (absent here) about the cap and refuses.
            SaveAlert(form, "Alert two", server.Url & "alert2.html", 1)

            Assert.True(form.GetPageHost.Visible)
            Assert.Equal(1, messages.Seen.Count)
            Assert.Equal(entries, form.Session2.EntryList.GetCursor())
            Assert.DoesNotContain("GET /alert2.html", server.Requests)
        End Using
    End Sub

    ''' <summary>
    ''' A key press as the message loop hands it on: the key-down goes through the focused
    ''' control's pre-processing, where the form takes its dialog keys, and the key-up to the
    ''' control that has the focus then.
    ''' </summary>
    Private Shared Sub PressKey(ByVal form As Form, ByVal key As Keys)
        Dim target As Control = FocusedControl(form)
        Dim down As Message = Message.Create(target.Handle, &H100, New IntPtr(key), IntPtr.Zero)
        target.PreProcessControlMessage(down)
        target = FocusedControl(form)
        Dim up As Message = Message.Create(target.Handle, &H101, New IntPtr(key), IntPtr.Zero)
        GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {up})
        Application.DoEvents()
    End Sub

    Private Shared Function FocusedControl(ByVal parent As Control) As Control
        For Each child As Control In parent.Controls
            If child.Focused Then Return child
            Dim inner As Control = FocusedControl(child)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Shared Function AlertNames(ByVal panel As AlertsPanel) As IEnumerable(Of String)
        Return panel.AlertsList.Items.Cast(Of ListViewItem).Select(Function(item) item.SubItems(1).Text).Where(Function(text) text <> String.Empty).ToList()
    End Function

    ''' <summary>Opens the topic editor with the toolbar's Topics button and presses its OK button.</summary>
    Private Shared Sub SaveTopic(ByVal form As frmMain, ByVal toolbar As WebBookToolbar, ByVal name As String)
        toolbar.GetTopicsButton.PerformClick()
        form.CookieEditor.NameBox.Text = name
        form.CookieEditor.cmd_SaveIt.ListCell_Item.PerformClick()
    End Sub

    ''' <summary>Opens the bookmark editor with the Web tab's Bookmarks button, fills it and presses OK.</summary>
    Private Shared Sub SaveBookmark(ByVal form As frmMain, ByVal title As String, ByVal url As String, ByVal topic As Integer)
        form.RetryCount.GetBookmarkButton.PerformClick()
        form.AboutBox.TitleBox.Text = title
        form.AboutBox.UrlBox.Text = url
        form.AboutBox.TopicCombo.SelectedIndex = topic
        form.AboutBox.cmd_SaveIt.InnerButton.PerformClick()
    End Sub

    ''' <summary>Opens the alert editor with the Alerts tab's Bookmarks button, fills it and presses OK.</summary>
    Private Shared Sub SaveAlert(ByVal form As frmMain, ByVal title As String, ByVal url As String, ByVal topic As Integer)
        form.TimeoutValue.GetBookmarkButton.PerformClick()
        form.GetPageHost.TitleBox.Text = title
        form.GetPageHost.UrlBox.Text = url
        form.GetPageHost.TopicCombo.SelectedIndex = topic
        form.GetPageHost.cmd_SaveIt.ListCell_Item.PerformClick()
    End Sub

    ''' <summary>
    ''' The column of the rows a list shows: each item's text is a row id (column 0), looked up
    ''' here by a plain scan, since the table's own look-up needs the hidden key format.
    ''' </summary>
    Private Shared Function ListedNames(ByVal list As ListView, ByVal table As Table, Optional ByVal column As Integer = 1) As List(Of String)
        Dim names As New List(Of String)
        For Each item As ListViewItem In list.Items
            For row As Integer = 0 To table.GetCursor() - 1
                table.SelectRecord(row)
                If table.GetValue(0) = item.Text Then names.Add(table.GetValue(column)) : Exit For
            Next
        Next
        Return names
    End Function

End Class

''' <summary>
''' Answers the main window's message bar (MessageBar.ShowMessageCore waits for a click) with its
''' default button, OK or Yes, and keeps each message's text.
''' </summary>
Public NotInheritable Class MessageAnswers
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private WithEvents timer As New Timer With {.Interval = 50}
    Private ReadOnly bar As MessageBar

    Public Sub New(ByVal form As frmMain)
        bar = form.Archive
        timer.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        If Not bar.Visible Then Return
        Seen.Add(bar.lbl_msg.Text)
        If bar.cmd2.Visible Then bar.cmd2.ListCell_Item.PerformClick() Else bar.cmd1.ListCell_Item.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
