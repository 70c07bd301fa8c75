Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports LordeTra

''' <summary>
''' The Bookmarks menu of frmMain: Export writes the topics and bookmarks to a project file the
''' user picks, Clear Bookmarks exports them first and empties them, Import merges a project file
''' back, New and Delete run the Web tab's bookmark list menu.
''' The file dialogs are modal: a timer answers them as the user would, typing the path into
''' Mono's file name box and pressing its Save/Open button; MessageAnswers answers the message
''' bar's questions with their default button (Yes/OK).
''' </summary>
<Collection("MainWindow")>
Public Class BookmarkFileTests

    ' The table engine joins a file's folder and name with the hidden path separator, so a file
    ' chosen as folder/name.xml is written as folder & Separator & name.xml.
    Private Const Separator As String = "-1894306900"

    <Fact>
    Public Sub ExportWritesTopicsAndBookmarksToTheChosenProjectFile()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            AddTopicWithBookmark(form)
            Dim chosen As String = Path.Combine(program.Root, "export", "bookmarks.xml")

            Dim dialog As Timer = AnswerFileDialog(form.BookMark_Save, chosen)
            form.mnu_Book_Export.PerformClick()
            dialog.Stop()

            Dim topics As New TopicSubscription(), items As New FeedEntry()
            ReadProjectFile(chosen, topics, New TopicSubscription(), items)
            Assert.Contains("News", Column(topics, 1))
            Assert.Equal({"http://127.0.0.1/news|Local news|2"}, Rows(items, 1, 2, 9))
        End Using
    End Sub

    <Fact>
    Public Sub ClearBookmarksExportsThemFirstAndEmptiesThem()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            AddTopicWithBookmark(form)
            Dim chosen As String = Path.Combine(program.Root, "before-clear.xml")

            Using messages As New MessageAnswers(form)
                Dim dialog As Timer = AnswerFileDialog(form.BookMark_Save, chosen)
                form.mnu_Clear_Bookmarks.PerformClick()
                dialog.Stop()
            End Using

            Assert.DoesNotContain("News", Column(form.Session2.TopicList, 1))
            Assert.Equal(0, form.Session2.ItemList.GetCursor)
            Assert.DoesNotContain("2", ListTexts(form.ResumeBox.lvwTopic))
            Assert.Empty(ListTexts(form.ResumeBox.lvw_bookmarks))
            Dim items As New FeedEntry()
            ReadProjectFile(chosen, New TopicSubscription(), New TopicSubscription(), items)
            Assert.Equal({"http://127.0.0.1/news|Local news|2"}, Rows(items, 1, 2, 9))
        End Using
    End Sub

    <Fact>
    Public Sub ImportMergesAProjectFileBack()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            Dim chosen As String = Path.Combine(program.Root, "import", "bookmarks.xml")
            WriteProjectFile(chosen)
            ' The open dialog takes only a file that exists, while the import reads the file the
            ' hidden separator names: the user's file stands at both places.
            File.Copy(WrittenPath(chosen), chosen)

            Dim dialog As Timer = AnswerFileDialog(form.BookMark_Restore, chosen)
            form.mnu_Book_Import.PerformClick()
            dialog.Stop()

            Dim topics As List(Of String) = Column(form.Session2.TopicList, 1)
            Assert.Contains("News", topics)
            Dim newsId As String = Column(form.Session2.TopicList, 0)(topics.IndexOf("News"))
            Assert.Equal({"http://127.0.0.1/news|Local news|" & newsId}, Rows(form.Session2.ItemList, 1, 2, 9))
            ' The merge saves the state and fills the Web tab's topic list again.
            Assert.Contains(newsId, ListTexts(form.ResumeBox.lvwTopic))
        End Using
    End Sub

    <Fact>
    Public Sub NewOpensTheWebTabsBookmarkEditor()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            AddTopicWithBookmark(form)
            form.Session2.LoadAllViews()

            form.mnu_Book_New.PerformClick()

            Assert.True(form.AboutBox.Visible)
            Assert.Same(form.ProxyTab, form.AboutBox.Parent)
            Assert.Equal("BOOK", form.AboutBox.kwrd)
            ' One entry per topic of the Web tab's list (each reads its name through a find by key,
            ' which the hidden key format limits).
            Assert.Equal(form.ResumeBox.lvwTopic.Items.Count, form.AboutBox.Cmb_WebTopics.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteMarksTheSelectedBookmarkOfTheWebTabDeleted()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            AddTopicWithBookmark(form)
            ' Delete finds the topic and the bookmark by key, which the hidden key format limits to
            ' the first row of each: the bookmark sits in the first topic (All Topics, id 1).
            form.Session2.ItemList.SelectRecord(0)
            form.Session2.ItemList.SetValue(9, "1")
            form.Session2.LoadAllViews()
            form.ResumeBox.lvwTopic.Items(0).Selected = True
            form.ResumeBox.lvw_bookmarks.Items(0).Selected = True

            Using messages As New MessageAnswers(form)
                form.mnu_Book_Delete.PerformClick()
            End Using

            form.Session2.ItemList.SelectRecord(0)
            Assert.NotEqual(String.Empty, form.Session2.ItemList.GetValue(8))
            Assert.Equal(0, form.ResumeBox.lvw_bookmarks.Items.Count)
        End Using
    End Sub

    ''' <summary>A topic "News" (id 2) holding one bookmark, as the topic and bookmark editors store them.</summary>
    Private Shared Sub AddTopicWithBookmark(ByVal form As frmMain)
        Dim topics As TopicSubscription = form.Session2.TopicList
        topics.Counters.AppendRowFromCurrent()
        topics.SetValue(0, "2")
        topics.SetValue(1, "News")
        Dim items As FeedEntry = form.Session2.ItemList
        items.Counters.AppendRowFromCurrent()
        items.SetValue(0, "1")
        items.SetValue(1, "http://127.0.0.1/news")
        items.SetValue(2, "Local news")
        items.SetValue(3, "Manual")
        items.SetValue(9, "2")
    End Sub

    Private Shared Function WrittenPath(ByVal chosen As String) As String
        Return Path.GetDirectoryName(chosen) & Separator & Path.GetFileName(chosen)
    End Function

    ''' <summary>Writes the topic "News" with its bookmark as PromptSaveFile does (topics, alert topics, bookmarks, alerts).</summary>
    Private Shared Sub WriteProjectFile(ByVal chosen As String)
        Directory.CreateDirectory(Path.GetDirectoryName(chosen))
        Dim topics As New TopicSubscription(), items As New FeedEntry()
        topics.Counters.AppendRowFromCurrent()
        topics.SetValue(0, "2")
        topics.SetValue(1, "News")
        items.Counters.AppendRowFromCurrent()
        items.SetValue(0, "1")
        items.SetValue(1, "http://127.0.0.1/news")
        items.SetValue(2, "Local news")
        items.SetValue(9, "2")
        Dim project As New ProjectFile()
        project.FileInfo.AssignPath(chosen)
        project.AttachAndRefresh(topics)
        project.AttachAndRefresh(New TopicSubscription())
        project.AttachAndRefresh(items)
        project.AttachAndRefresh(New FeedEntry())
        Assert.True(project.DetachParent())
    End Sub

    ''' <summary>Reads the project file chosen as MergeProjectFile does: topics, alert topics, bookmarks.</summary>
    Private Shared Sub ReadProjectFile(ByVal chosen As String, ByVal topics As Table, ByVal alertTopics As Table, ByVal items As Table)
        Assert.True(File.Exists(WrittenPath(chosen)))
        Dim project As New ProjectFile()
        project.FileInfo.AssignPath(chosen)
        Assert.NotEqual(-1, project.AttachParent(topics))
        Assert.NotEqual(-1, project.AttachParent(alertTopics))
        Assert.NotEqual(-1, project.AttachParent(items))
        project.CloseFile()
    End Sub

    Private Shared Function Column(ByVal table As Table, ByVal index As Integer) As List(Of String)
        Dim values As New List(Of String)
        For row As Integer = 0 To table.GetCursor - 1
            table.SelectRecord(row)
            values.Add(table.GetValue(index))
        Next
        Return values
    End Function

    Private Shared Function ListTexts(ByVal list As ListView) As List(Of String)
        Return list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()
    End Function

    Private Shared Function Rows(ByVal table As Table, ByVal ParamArray columns() As Integer) As List(Of String)
        Dim values As New List(Of String)
        For row As Integer = 0 To table.GetCursor - 1
            table.SelectRecord(row)
            values.Add(String.Join("|", columns.Select(Function(c) table.GetValue(c))))
        Next
        Return values
    End Function

    Private Shared Function DialogField(ByVal dialog As FileDialog, ByVal name As String) As Object
        Return GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
    End Function

    ''' <summary>Answers the next showing of the dialog with the path, as the user types it and presses Save/Open.</summary>
    Private Shared Function AnswerFileDialog(ByVal dialog As FileDialog, ByVal chosen As String) As Timer
        Directory.CreateDirectory(Path.GetDirectoryName(chosen))
        Dim answer As New Timer() With {.Interval = 200}
        ' The dialog opens in the chosen folder: from its default folder (the desktop, which a
        ' fresh machine lacks) Mono's dialog may stop with a message box while it lists it.
        dialog.InitialDirectory = Path.GetDirectoryName(chosen)
        AddHandler answer.Tick, Sub()
                                    Dim shown As Form = CType(DialogField(dialog, "form"), Form)
                                    If shown Is Nothing OrElse Not shown.Visible Then Return
                                    answer.Stop()
                                    CType(DialogField(dialog, "fileNameComboBox"), ComboBox).Text = chosen
                                    CType(DialogField(dialog, "openSaveButton"), Button).PerformClick()
                                End Sub
        answer.Start()
        Return answer
    End Function

End Class
