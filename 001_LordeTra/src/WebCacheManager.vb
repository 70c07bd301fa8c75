' Monitors topic web pages and turns their links into the link, article and clipping lists that
' the main form shows. StartWorkerThread starts a background thread that runs WorkerLoop. Every
' five seconds that loop walks the topics and picks those due for an alert check. For each one it
' asks CheckPageForUpdate whether the fetch is permitted, and FetchTopicPage then downloads the
' page, cuts out its links with ParseAnchor and inserts unseen ones into PageArticles and
' AllArticles. On the UI thread, LoadPageList parses feed or browser HTML into Session2.Links and,
' for feeds, reconciles it with stored articles in MergeArticles; RebuildItemList fills
' SelectedLinks from stored articles; CaptureBrowserContent turns the browser page into a clipping
' on the clipboard. The threads share frmMain.Session2 and coordinate through the Byte flags
' IsRefreshing and IsUiBusy.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports mshtml

''' <summary>
''' Enthält die Funktionen für die Überwachung der Webseiten
''' </summary>
Public NotInheritable Class WebCacheManager
    ''' <summary>
    ''' Most methods reach the session tables and panels through this form, so the constructor must
    ''' be given the running main form before any of them is called.
    ''' </summary>
    Private frmMain As LordeTra.frmMain
    ''' <summary>
    ''' Last clipping number handed out. CaptureBrowserContent increments it before storing it in
    ''' field 0 of a new Clippings row, so starting from 0 the first new clipping is numbered 1.
    ''' </summary>
    Friend ItemCounter As Integer
    ''' <summary>
    ''' Counts MergeArticles calls. The session is saved when the count is a multiple of six before
    ''' it is incremented, so the 1st, 7th and 13th merges save and the five merges between each
    ''' pair do not.
    ''' </summary>
    Private Rithmus As Integer = 0
    ''' <summary>
    ''' Holds the cutoff date chosen by the most recent MergeArticles, as text produced by
    ''' DateTime.ToString.
    ''' </summary>
    Friend LastRefreshText As String
    ''' <summary>
    ''' A date string consumed by the next MergeArticles call in Timed mode, which takes it as the
    ''' cutoff and then clears it. Empty means no override. A value CDate cannot parse throws inside
    ''' that merge, and its Catch ends the merge early.
    ''' </summary>
    Friend PendingRefreshDate As String = String.Empty
    ''' <summary>
    ''' Set to 1 while FetchTopicPage runs. Its outer Finally sets it back to 0 even when the
    ''' download or the merge fails.
    ''' </summary>
    Friend IsFetching As Byte = 0
    ''' <summary>
    ''' Starts at -1. In this class it is read and written only through the CurrentId property.
    ''' </summary>
    Friend PendingRowIndex As Integer = -1
    Friend RetryCount As Integer
    Friend ErrorCount As Integer
    Friend SkipCount As Integer
    Friend MatchCount As Integer
    Private ViewMode As ViewModeState
    Friend IsCancelled As Boolean = False
    ''' <summary>
    ''' When True, RebuildItemList and MergeArticles pass their results through FilterByText and
    ''' mark the list panel as filtered. LoadPageList sets it back to False in its Finally, so the
    ''' filter applies to one load only. It has to be set again, for example through Navigating,
    ''' before each filtered load.
    ''' </summary>
    Friend IsTreeMode As Boolean = False
    ''' <summary>
    ''' Status text written by the worker. While a check runs it holds a constant followed by the
    ''' topic's field 2. During the prompt pause it holds another constant, and it is empty between
    ''' checks.
    ''' </summary>
    Friend StatusText As String = String.Empty
    ''' <summary>
    ''' FetchTopicPage sets this to 1 when it has added rows and copied the new count to the
    ''' matching mirror topic. No member here resets it.
    ''' </summary>
    Friend HasPendingUpdates As Byte = 0
    Private LastOpenTime As DateTime = Now
    ''' <summary>
    ''' Set by the UI to make the worker pause after its current check. The worker clears it when
    ''' the pause starts and again when the pause ends.
    ''' </summary>
    Friend ShowPromptRequested As Byte = 0
    ''' <summary>
    ''' Setting this to 1 ends the worker's prompt pause early. The worker clears it once the pause
    ''' is over.
    ''' </summary>
    Friend SkipWaitRequested As Byte = 0
    ''' <summary>
    ''' Worker side of the handshake: 1 while the worker checks and fetches a topic. UI code that
    ''' reads the shared lists pumps messages until this reads 0. The Byte flags are accessed with
    ''' Thread.VolatileRead and VolatileWrite because both threads use them.
    ''' </summary>
    Friend IsRefreshing As Byte = 0
    ''' <summary>
    ''' UI side of the handshake: 1 while RebuildItemList or CaptureBrowserContent works on the
    ''' lists. The worker waits for 0 before its check. After 10 000 ms of waiting, the worker
    ''' clears the flag itself and goes on.
    ''' </summary>
    Friend IsUiBusy As Byte = 0
    ''' <summary>
    ''' The current WorkerLoop thread. StartWorkerThread aborts and joins any previous thread before
    ''' it replaces this reference.
    ''' </summary>
    Friend WorkerThread As Thread = Nothing
    ''' <summary>
    ''' Set to True by CaptureBrowserContent when it starts scanning the page's elements for text to
    ''' collect and highlight.
    ''' </summary>
    Friend IsScanningDocument As Boolean = False
    ''' <summary>
    ''' Written before and after each collected element's inner text when CaptureBrowserContent
    ''' highlights the captured text in the live page.
    ''' </summary>
    Private HighlightPrefix As String = StringTable.GetString(-1894252545)
    Private HighlightSuffix As String = StringTable.GetString(-1894252598)

    ''' <summary>
    ''' Initialisiert die Klasse
    ''' </summary>
    Public Sub New(ByVal mainForm As LordeTra.frmMain)
        frmMain = mainForm
    End Sub

#Region "ETR"

    ''' <summary>
    ''' Decides whether a page URL may be fetched by reading a text resource at the URL's host and
    ''' matching its lines against the rest of the URL. True means the page may be fetched. The
    ''' method also returns True for URLs shorter than eight characters and whenever the resource
    ''' cannot be requested or read. It returns False when the lines refuse the path, or when an
    ''' exception reaches the outer Catch; a Nothing URL, for instance, throws on Length and gives
    ''' False. WorkerLoop fetches a topic only when this returns True.
    ''' </summary>
    Friend Function CheckPageForUpdate(ByVal URl As String) As Boolean
        Dim back As Boolean = True
        Try
            Dim ValidSite As Boolean = False

            ' In either of the two agent modes chosen in the export panel, no check is made and
            ' every URL is allowed. GetUserAgent and AllowsIndexing test the same two modes.
            If frmMain.GetExportService().GetAgentModeBox().Text = FormStatePersistence.DecodeText(StringTable.GetString(-1894252744)) Then
                Return True
            ElseIf frmMain.GetExportService().GetAgentModeBox().Text = FormStatePersistence.DecodeText(StringTable.GetString(-1894252791)) Then
                Return True
            End If

            If URl.Length >= 8 Then
                Dim sUrl As String = URl.ToUpper
                ' Starting the search at index 7 ignores any separator in the first seven
                ' characters. Example: for a 30-character URL whose separator is found at index
                ' 18, sUrl becomes the first 18 characters uppercased and nfURl the last 12. If no
                ' separator is found, i is -1, sUrl stays the whole URL and nfURl stays empty.
                Dim i As Integer = URl.IndexOf(StringTable.GetString(-1894296219), 7)
                If i > 0 Then
                    sUrl = sUrl.Substring(0, i)
                End If
                Dim nfURl As String = String.Empty
                ' The rest of the URL is taken only when at least two characters follow the host
                ' part. A URL whose separator is its last character therefore gets an empty nfURl,
                ' which the matching below handles as a separate case.
                If sUrl.Length + 1 < URl.Length Then
                    nfURl = URl.Substring(i, URl.Length - i).ToUpper
                End If

                Dim wRe As System.Net.HttpWebRequest = Nothing

                Try
                    ' The request goes to the host part plus a fixed suffix, not to the page
                    ' itself. A failure to build the request, get the response or open its stream
                    ' returns True, so an unreachable or missing resource never blocks the fetch.
                    wRe = CType(System.Net.WebRequest.Create(sUrl.ToString & StringTable.GetString(-1894252706)), System.Net.HttpWebRequest)
                Catch ex As Exception
                    Return True
                End Try
                wRe.KeepAlive = False
                ' These limits bound how long a check can take. WorkerLoop runs it while
                ' IsRefreshing is raised, and UI code may be waiting on that flag meanwhile.
                wRe.Timeout = 10000
                wRe.ContentType = StringTable.GetString(-1894295938)
                wRe.ReadWriteTimeout = 4000
                wRe.UserAgent = GetUserAgent()
                Dim ServerTestRespone As HttpWebResponse = Nothing

                Try
                    ServerTestRespone = CType(wRe.GetResponse, HttpWebResponse)
                Catch ex As Exception
                    Return True
                End Try

                Dim sLine As String = String.Empty
                Dim swRobot As StreamReader = Nothing
                Try
                    swRobot = New System.IO.StreamReader(ServerTestRespone.GetResponseStream)
                Catch ex As Exception
                    Return True
                End Try
                back = True

                ' o collects the values of the 6-character-prefix lines for the second pass.
                ' AllowCount starts at 0 and is set to 1 when a line equal to the first constant
                ' is read.
                Dim o As New ArrayList
                Dim AllowCount As Integer = 0
                Try
                ' Each non-empty line is classified by its uppercased start. Every prefix test
                ' checks the line length first so that Substring cannot run past the end; for
                ' example, the 11-character prefix is taken only from lines longer than 13
                ' characters.
                Do Until swRobot.EndOfStream

                    sLine = swRobot.ReadLine()
                    If sLine <> String.Empty Then

                        ' A line equal to this constant on its own sets the result to False. Only
                        ' the second pass over o can turn it back to True.
                        If sLine.ToUpper = StringTable.GetString(-1894252728) Then
                            back = False
                            AllowCount = 1
                        ElseIf sLine.Length > 13 AndAlso sLine.Substring(0, 11).ToUpper = StringTable.GetString(-1894254406) Then
                            If sLine.Substring(12, sLine.Length - 12).Trim.ToUpper = StringTable.GetString(-1894254428) Then
                                back = False
                                Exit Do
                            Else
                                If sLine.Substring(12, sLine.Length - 12).Trim = StringTable.GetString(-1894309233) Then
                                    Continue Do
                                End If
                                Exit Do
                            End If
                        ElseIf sLine.Length > 9 AndAlso sLine.Substring(0, 9).ToUpper = StringTable.GetString(-1894254438) Then

                            Dim s As String = sLine.Substring(9, sLine.Length - 9).Trim.ToUpper
                            ' A value refuses the URL when nfURl begins with it. With an empty
                            ' nfURl, only a value equal to the separator refuses. In VB, And binds
                            ' tighter than Or, so this reads (starts with s And s non-empty) Or
                            ' (nfURl empty And s is the separator). The And operator does not
                            ' short-circuit.
                            If nfURl.StartsWith(s) And s <> String.Empty Or (nfURl = String.Empty And s = StringTable.GetString(-1894296219)) Then
                                back = False

                                Dim split() As String = s.Split("/"c)
                                If split.Length < AllowCount Then
                                    AllowCount = split.Length
                                End If
                            End If
                        ElseIf sLine.Length > 6 AndAlso sLine.Substring(0, 6).ToUpper = StringTable.GetString(-1894254454) Then
                            ' Values of the 6-character-prefix lines are kept uppercased. The pass
                            ' after the loop can use them to allow a refused URL again.
                            Dim s As String = sLine.Substring(6, sLine.Length - 6).Trim.ToUpper
                            o.Add(s)

                        End If
                    End If
                Loop
                Catch ex As Exception
                    ' A read error returns True, as the earlier failures do, after the reader and
                    ' the response are released.
                    swRobot.Dispose()
                    ServerTestRespone.Close()
                    Return True
                End Try

                ' The second pass runs only when the result is False. A collected value that nfURl
                ' begins with and that has more '/'-parts than AllowCount sets the result back to
                ' True. Example: with AllowCount 1, a matching value "/A/B" splits into three
                ' parts, and 3 > 1 allows the URL again.
                If o.Count > 0 And Not back Then
                    For idx As Integer = 0 To o.Count - 1
                        If nfURl.StartsWith(CStr(o(idx))) Then
                            Dim Split() As String = o(idx).ToString.Split("/"c)
                            If Split.Length > AllowCount Then
                                back = True
                            End If
                        End If
                    Next
                End If

                o = Nothing

                If Not swRobot Is Nothing Then
                    swRobot.Dispose()
                    swRobot = Nothing
                End If

                Return back

            Else
                Return True
            End If
        Catch ex As Exception
            'Fehler in URL
            Return False
        End Try
        Return back
    End Function

    ''' <summary>
    ''' Gibt den allgemeinen User-Agent für Httpwebrequest zurück
    ''' </summary>
    Friend Function GetUserAgent() As String
        ' Returns the first decoded user-agent string in the normal mode. It returns the second
        ' when the agent mode box shows either of the two special modes that CheckPageForUpdate
        ' and AllowsIndexing also test. An exception leaves the empty string, and callers assign
        ' that as the request's user agent.
        Dim Back As String = String.Empty
        Try
            Dim ok As Boolean = True
            If frmMain.GetExportService().GetAgentModeBox().Text = FormStatePersistence.DecodeText(StringTable.GetString(-1894252744)) Then
                ok = False
            ElseIf frmMain.GetExportService().GetAgentModeBox().Text = FormStatePersistence.DecodeText(StringTable.GetString(-1894252791)) Then
                ok = False
            End If
            If ok = True Then
                Back = FormStatePersistence.DecodeText(StringTable.GetString(-1894254343))
            Else
                Back = FormStatePersistence.DecodeText(StringTable.GetString(-1894254532))
            End If

        Catch
        End Try
        Return Back
    End Function

    ''' <summary>
    ''' Rebuilds SelectedLinks, the list of result tab 1, from stored articles. It takes either the
    ''' articles of the topic called Name or, when the selected topic has a parent rule, the
    ''' articles of the topics listed in the topic panel that pass that rule. Rows can be limited by
    ''' age and by filter text. They are sorted on field 3, copied into SelectedLinks and
    ''' SelectedKeys, and the row matching the topic's field 16 is selected.
    ''' </summary>
    Friend Sub RebuildItemList(ByVal Name As String, ByVal forceRefresh As Boolean)
        Dim InProcess As Boolean = False
        Dim remember As New ArrayList

        frmMain.Cursor = Cursors.WaitCursor
        frmMain.RedirectBox().GetTopicList().Cursor = Cursors.WaitCursor
        ' With an age limit set, the UI raises IsUiBusy and pumps messages until the worker's
        ' IsRefreshing drops. This keeps the loop below from reading PageArticles while a fetch
        ' inserts rows into it.
        If frmMain.SecureBox().GetNumberBox().Value > 0 Then
            Thread.VolatileWrite(IsUiBusy, 1)
            If Thread.VolatileRead(IsRefreshing) <> 0 Then
                While Thread.VolatileRead(IsRefreshing) <> 0
                    Application.DoEvents()
                End While
            End If
        End If

        Try

            Dim parenttopic As String = String.Empty
            Dim ParentState As String = String.Empty
            Dim parentinterval As String = String.Empty
            ' The parent context comes from the topic selected in the topic panel. Its field 13
            ' names the parent rule, and the group record found through its field 9 gives
            ' ParentState (field 3) and parentinterval (field 0). With nothing selected, all three
            ' stay empty and Name alone decides.
            If frmMain.RedirectBox().GetTopicList().SelectedItems.Count > 0 Then
                If frmMain.Session2.Topics.Cursors.Find(frmMain.RedirectBox().GetTopicList().SelectedItems(0).Text) = True Then

                    parenttopic = frmMain.Session2.Topics.GetValue(13)

                    If frmMain.Session2.Groups.Cursors.Find(frmMain.Session2.Topics.GetValue(9)) = True Then
                        ParentState = frmMain.Session2.Groups.GetValue(3)
                        parentinterval = frmMain.Session2.Groups.GetValue(0)
                    End If
                End If

            End If

            If IsTreeMode Then
                frmMain.CertificateList().BusyText = StringTable.GetString(-1894254298)
            Else
                frmMain.CertificateList().BusyText = StringTable.GetString(-1894254317)
            End If
            frmMain.CertificateList().IsRefreshPending = True

            If Not frmMain.Session2.SelectedLinks Is Nothing Then
                frmMain.Session2.SelectedLinks.Counters.Clear(False)
                frmMain.Session2.SelectedLinks.Close()
                frmMain.Session2.SelectedLinks = Nothing
            End If

            If Not frmMain.Session2.SelectedKeys Is Nothing Then
                frmMain.Session2.SelectedKeys.Counters.Clear(False)
                frmMain.Session2.SelectedKeys.Close()
                frmMain.Session2.SelectedKeys = Nothing
            End If

            ' For an empty Name both tables stay Nothing. The Finally still clears the busy text,
            ' restores the cursors and clears IsUiBusy.
            If Name = String.Empty Then Exit Sub

            Dim cd As String = Now.ToString(StringTable.GetString(-1894268084))
            Dim anow As DateTime = Now

            frmMain.Session2.SelectedLinks = New ScoopTable
            frmMain.Session2.SelectedKeys = New KeyRecord
            ' SelectedKeys is bound to the tab-1 list view. Below, each key row holds only the
            ' index of its SelectedLinks row, as text.
            frmMain.Session2.SelectedKeys.Buffers.Bind(CType(frmMain.CertificateList().GetLinkList(), ListView))

            If Not frmMain.CertificateList().RowStates Is Nothing Then
                frmMain.CertificateList().RowStates = Nothing
            End If
            If Not frmMain.CertificateList().SavedStates Is Nothing Then
                frmMain.CertificateList().SavedStates = Nothing
            End If

            ' RowStates and SavedStates each receive one Initial entry per copied row below, so
            ' their counts match the number of SelectedLinks rows.
            frmMain.CertificateList().RowStates = New ArrayList
            frmMain.CertificateList().SavedStates = New ArrayList

            ' With a positive age limit, PageArticles is scanned instead of AllArticles.
            Dim la As ArticleTable = frmMain.Session2.AllArticles
            If frmMain.SecureBox().GetNumberBox().Value > 0 Then
                la = frmMain.Session2.PageArticles
            End If
            Dim ue As New ArticleTable

            frmMain.CertificateList().LastDateText = String.Empty
            ' remember holds the names of all topics listed in the panel, sorted so that
            ' BinarySearch can test membership. It is filled only when a parent topic is set,
            ' which is the only case in which it is searched.
            If parenttopic <> String.Empty Then

                For idx As Integer = 0 To frmMain.RedirectBox().GetTopicList().Items.Count - 1
                    remember.Add(frmMain.RedirectBox().GetTopicList().Items(idx).Text)
                Next
                remember.Sort()

            End If

            If parenttopic = StringTable.GetString(-1894289836) Then
                InProcess = True
            End If

            For idx As Integer = 0 To la.GetCursor() - 1

                la.SelectRecord(idx)
                Dim test3 As Boolean = False
                ' Without a parent topic, an article qualifies when its field 0 equals Name and
                ' its fields 1 and 3 are non-empty.
                If la.GetValue(0) = Name And la.GetValue(1) <> String.Empty And la.GetValue(3) <> String.Empty And parenttopic = String.Empty Then
                    test3 = True
                End If
                ' Two of the parent rules qualify an article whose own topic has a non-empty field
                ' 10 (first rule) or field 7 (second rule). The article's fields 1 and 3 must be
                ' set in both cases.
                If parenttopic = StringTable.GetString(-1894297346) Then

                    frmMain.Session2.Topics.Cursors.Reset()
                    If frmMain.Session2.Topics.Cursors.Find(la.GetValue(0)) Then
                        If frmMain.Session2.Topics.GetValue(10) <> String.Empty Then

                            If la.GetValue(1) <> String.Empty And la.GetValue(3) <> String.Empty Then
                                test3 = True
                            End If

                        End If
                    End If

                ElseIf parenttopic = StringTable.GetString(-1894297354) Then

                    frmMain.Session2.Topics.Cursors.Reset()

                    If frmMain.Session2.Topics.Cursors.Find(la.GetValue(0)) Then
                        If frmMain.Session2.Topics.GetValue(7) <> String.Empty Then

                            If la.GetValue(1) <> String.Empty And la.GetValue(3) <> String.Empty Then
                                test3 = True
                            End If

                        End If
                    End If
                End If

                ' The third rule is the one that also sets InProcess. It works only in tree mode
                ' with filter text present. Any article with fields 1 and 3 qualifies when the
                ' parent group has a state; otherwise only articles whose topic's field 9 equals
                ' parentinterval qualify.
                If parenttopic = StringTable.GetString(-1894289836) And frmMain.GetHistoryStore().GetFilterBox().Text <> String.Empty And test3 = False And IsTreeMode Then

                    If la.GetValue(1) <> String.Empty And la.GetValue(3) <> String.Empty Then
                        If ParentState <> String.Empty Then
                            test3 = True
                        Else
                            frmMain.Session2.Topics.Cursors.Reset()

                            If frmMain.Session2.Topics.Cursors.Find(la.GetValue(0)) Then
                                If parentinterval = frmMain.Session2.Topics.GetValue(9) Then
                                    test3 = True
                                End If
                            End If
                        End If

                    End If
                End If

                ' With a parent topic set, a qualified article is kept only when its field 0 names
                ' a topic listed in the panel. BinarySearch returns a negative number for names
                ' not in the sorted list.
                If test3 And parenttopic <> String.Empty Then

                    test3 = False
                    If remember.BinarySearch(la.GetValue(0)) > -1 Then
                        test3 = True
                    End If
                End If

                If test3 = True Then

                    frmMain.Session2.Topics.Cursors.Reset()
                    ' A qualified article is still skipped when its topic is found, that topic's
                    ' field 9 differs from parentinterval, and ParentState is empty. With no
                    ' parent selected, parentinterval is empty as well, so an article whose topic
                    ' has a non-empty field 9 is skipped in that case too.
                    If frmMain.Session2.Topics.Cursors.Find(la.GetValue(0)) AndAlso parentinterval <> frmMain.Session2.Topics.GetValue(9) AndAlso ParentState = String.Empty Then
                        Continue For
                    End If

                    Dim updated As Boolean = True
                    ' The age in hours is anow minus the article's field 3 date. Example: with a
                    ' limit of 24, an article stamped 30 hours ago gives 30 > 24 and is dropped,
                    ' while one stamped 10 hours ago stays. A field 3 that CDate cannot parse
                    ' skips the article.
                    If frmMain.SecureBox().GetNumberBox().Value > 0 Then
                        Try
                            If (anow - CDate(la.GetValue(3))).TotalHours > frmMain.SecureBox().GetNumberBox().Value Then
                                updated = False
                            End If
                        Catch
                            Continue For
                        End Try
                    End If
                    ' The kept copy stores the article's index in the source table in field 6 and
                    ' its own index in ue in field 5. Field 6 becomes SelectedLinks field 0 below.
                    If updated Then
                        ue.Counters.AddRow()
                        ue.Counters.AddRow(la)
                        ue.SetValue(6, idx.ToString)
                        ue.SetValue(5, ue.GetRecordIndex().ToString)
                    End If

                End If

            Next
            frmMain.CertificateList().IsFiltered = False
            If IsTreeMode Then
                frmMain.CertificateList().IsFiltered = True

                ue = Me.FilterByText(ue)

            End If

            ' ue is sorted on field 3, the date that the age test reads. The first dated row in
            ' this order sets LastDateText below.
            ue.Sorter.Clear()
            ue.Sorter.AddKey(3, 20)
            ue.Sorter.Sort()
            Dim goposition As Integer = -1
            ' Positions the topic record on the item selected in BookmarkState's topic list; its
            ' fields 2 and 16 are read for every row below. With nothing selected,
            ' SelectedItems(0) throws, the empty Catch ends the rebuild, and the Finally still
            ' runs.
            frmMain.Session2.Topics.Cursors.Find(frmMain.BookmarkState.GetTopicList().SelectedItems(0).Text)

            ' Fields are copied from ue into SelectedLinks as follows: 0 from 6 (the source
            ' index), 1 from 3, 2 from 1, 3 from 2, 4 from 8, 5 from the topic's field 2, and 6
            ' from 0.
            For i As Integer = 0 To ue.GetCursor() - 1

                ue.SelectRecord(i)
                frmMain.Session2.SelectedLinks.Counters.AddRow()
                frmMain.Session2.SelectedLinks.SetValue(0, ue.GetValue(6))
                frmMain.Session2.SelectedLinks.SetValue(2, ue.GetValue(1))
                frmMain.Session2.SelectedLinks.SetValue(3, ue.GetValue(2))
                frmMain.Session2.SelectedLinks.SetValue(5, frmMain.Session2.Topics.GetValue(2))
                ' goposition keeps the first row whose ue field 1 equals the topic's field 16. If
                ' it stays -1, no row is selected later.
                If frmMain.Session2.Topics.GetValue(16) = ue.GetValue(1) And goposition = -1 Then
                    goposition = frmMain.Session2.SelectedLinks.GetRecordIndex()
                End If

                frmMain.Session2.SelectedLinks.SetValue(5, frmMain.Session2.Topics.GetValue(2))
                frmMain.Session2.SelectedLinks.SetValue(4, ue.GetValue(8))
                frmMain.Session2.SelectedLinks.SetValue(6, ue.GetValue(0))
                ' LastDateText comes from the first row with a date, in sort order, and the panel
                ' is refreshed once. Later rows leave it alone because it is no longer empty.
                If frmMain.CertificateList().LastDateText = String.Empty And ue.GetValue(3) <> String.Empty Then
                    frmMain.CertificateList().LastDateText = CDate(ue.GetValue(3)).ToString()
                    frmMain.SecureBox().Refresh()
                End If

                frmMain.Session2.SelectedLinks.SetValue(1, ue.GetValue(3))

                frmMain.Session2.SelectedKeys.Counters.AddRow()
                ' The key row stores GetCursor() - 1 as text, which is the index of the
                ' SelectedLinks row just added.
                frmMain.Session2.SelectedKeys.SetValue(0, CStr(frmMain.Session2.SelectedLinks.GetCursor() - 1))
                frmMain.CertificateList().RowStates.Add(AppSettings.ItemState.Initial)

                frmMain.CertificateList().SavedStates.Add(AppSettings.ItemState.Initial)

            Next

            ' The list view is refreshed and a row selected only when tab 1 is showing. Otherwise
            ' IsRefreshPending stays True from above.
            If frmMain.ResultTabs().SelectedIndex = 1 Then

                frmMain.Session2.SelectedKeys.Buffers.Refresh()
                frmMain.CertificateList().IsRefreshPending = False

                frmMain.Session2.SelectedKeys.Buffers.GetListView().Refresh()

                ' goposition is checked against LinkState's item count before the certificate list
                ' is indexed. When that list is not visible, the index is also stored in
                ' HoverDelay.
                If goposition > -1 And goposition < frmMain.LinkState.GetLinkList().Items.Count Then
                    frmMain.CertificateList().GetLinkList().Items(goposition).Selected = True

                    frmMain.CertificateList().GetLinkList().Items(goposition).EnsureVisible()
                    If Not frmMain.CertificateList().Visible Then
                        frmMain.HoverDelay = goposition
                    End If
                End If
            End If

        Catch
        Finally
            ' This runs on every exit, including the empty-Name return and any swallowed
            ' exception, so the busy text, the wait cursors and IsUiBusy do not stay set. IsUiBusy
            ' is cleared even when this call did not raise it.
            frmMain.CertificateList().BusyText = String.Empty
            frmMain.CertificateList().Refresh()

            frmMain.Cursor = Cursors.Arrow
            frmMain.RedirectBox().GetTopicList().Cursor = Cursors.Arrow
            remember = Nothing

            Thread.VolatileWrite(IsUiBusy, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Parses a page's HTML into a fresh Session2.Links table and shows it. For a feed (fromBrowser
    ''' False), MergeArticles reconciles the links with stored articles and the feed's field 6 is
    ''' stamped. For a browser page, StampLinks marks the links instead. When result tab 1 is
    ''' selected, the links are also copied into SelectedLinks and SelectedKeys. Exceptions are
    ''' swallowed, and the function returns True in every case.
    ''' </summary>
    Friend Function LoadPageList(ByVal html As String, ByVal fromBrowser As Boolean) As Boolean
        Dim result As Boolean = True
        Try
            Try
                If Not frmMain.Session2.Links Is Nothing Then
                    frmMain.Session2.Links.Counters.Clear(False)
                    frmMain.Session2.Links.Close()
                    frmMain.Session2.Links = Nothing
                End If

                If Not frmMain.Session2.LinkKeys Is Nothing Then
                    frmMain.Session2.LinkKeys.Counters.Clear(False)
                    frmMain.Session2.LinkKeys.Close()
                    frmMain.Session2.LinkKeys = Nothing
                End If

                ' The feed's record index is saved here as text and reselected near the end, so
                ' the time stamp is written to the record that was loaded.
                Dim feedIndex As String = CStr(frmMain.Session2.CurrentFeed.GetRecordIndex())
                If Not fromBrowser Then
                    If IsTreeMode Then
                        frmMain.AgentBox().BusyText = StringTable.GetString(-1894254298)
                    Else
                        frmMain.AgentBox().BusyText = StringTable.GetString(-1894254334) & frmMain.Session2.CurrentFeed.GetValue(2)
                    End If
                Else
                    ' A browser load shows the page URL in LinkState's busy text. A feed load
                    ' shows the feed's field 2 in AgentBox, or a fixed text in tree mode.
                    frmMain.LinkState.BusyText = StringTable.GetString(-1894252959) & frmMain.ActiveView.MainWebBrowser().Url.ToString()
                End If
                frmMain.LinkState.Refresh()

                Dim cd As String = Now.ToString(StringTable.GetString(-1894268084))

                frmMain.Session2.Links = New ScoopTable
                frmMain.Session2.LinkKeys = New KeyRecord
                frmMain.Session2.LinkKeys.Buffers.Bind(CType(frmMain.AgentBox().GetLinkList(), ListView))

                Dim feed As FeedEntry = frmMain.Session2.CurrentFeed
                ' In URL mode, links are resolved against the browser's current URL. A temporary
                ' single-row FeedEntry holding that URL in field 1 replaces the current feed as
                ' the base that ParseAnchor uses.
                If frmMain.LinkState.IsUrlMode Then
                    feed = New FeedEntry
                    feed.Counters.AddRow()
                    feed.SetValue(1, frmMain.ActiveView.MainWebBrowser().Url.ToString())
                End If

                ' Links are extracted only from non-empty HTML that AllowsIndexing accepts and
                ' whose feed URL BookmarkStore.IsAllowed accepts. Otherwise Links stays empty and
                ' the rest of the method still runs. AllowsIndexing returns Object, so CBool is
                ' needed.
                If html <> String.Empty AndAlso CBool(AllowsIndexing(html)) AndAlso frmMain.BookmarkStore.IsAllowed(feed.GetValue(1)) Then

                    Dim tbx As String = String.Empty
                    Dim oKip As String = String.Empty
                    Dim by As String = String.Empty
                    Dim tempv As Integer = 0

                    ' open is three less than the length, so the 2-character test at v never reads
                    ' past the end. The 4-character end test runs for y up to open - 2, and that
                    ' slice ends at the second-to-last character.
                    Dim open As Integer = html.Length - 3
                    Dim v As Integer = 0
                    Dim x As Integer = 0

                    Dim s As String = html.ToUpper

                    ' Wherever the 2-character start marker appears, a search begins for the
                    ' nearest 4-character end marker. The slice from the start through the end
                    ' marker goes to ParseAnchor together with its uppercase copy, and scanning
                    ' resumes after the slice. A start marker with no later end marker adds
                    ' nothing.
                    While v < open

                        If s.Substring(v, 2) = StringTable.GetString(-1894268190) Then

                            For y As Integer = v To open - 1

                                If s.Substring(y, 4) = StringTable.GetString(-1894268203) Then

                                    x = y

                                    ' A tag starting at 100 whose end marker begins at 140 gives a
                                    ' 44-character slice (100 to 143). v then moves to 143, and
                                    ' the increment below moves it to 144.
                                    by = html.Substring(v, y - v + 4)
                                    ParseAnchor(by, html.Substring(v, y - v + 4).ToUpper, v, x, feed, frmMain.Session2.Links, frmMain.Session2.MailRules)
                                    v = v + by.Length - 1
                                    y = y + by.Length

                                    Exit For

                                End If

                            Next

                        End If
                        v += 1

                    End While

                End If

                ' The panel's per-row state lists are dropped here and rebuilt below only when
                ' there are links, so an empty result leaves them Nothing.
                If Not frmMain.AgentBox().RowStates Is Nothing Then
                    frmMain.AgentBox().RowStates = Nothing
                End If
                If Not frmMain.AgentBox().SavedStates Is Nothing Then
                    frmMain.AgentBox().SavedStates = Nothing
                End If
                If Not frmMain.AgentBox().RowLookup Is Nothing Then
                    frmMain.AgentBox().RowLookup = Nothing
                End If

                If frmMain.Session2.Links.GetCursor() = 0 Then
                    frmMain.ResumeBox().IsEmpty = True
                End If

                ' A feed load merges into Session2.Articles in Manual mode, and that merge also
                ' reduces Links to the new or recent entries. A browser load keeps every parsed
                ' link.
                If Not fromBrowser Then
                    MergeArticles(frmMain.Session2.Articles, AppSettings.RefreshMode.Manual)
                Else
                    StampLinks()
                End If

                If frmMain.Session2.Links.GetCursor() > 0 Then
                    frmMain.AgentBox().RowStates = New ArrayList
                    frmMain.AgentBox().SavedStates = New ArrayList
                    frmMain.AgentBox().RowLookup = New Hashtable

                    ' LinkKeys gets one row per link holding the link's field 0, the running
                    ' number ParseAnchor gave it. Each panel state list gets one Initial entry per
                    ' link, so the counts stay equal.
                    For idx As Integer = 0 To frmMain.Session2.Links.GetCursor() - 1
                        frmMain.Session2.Links.SelectRecord(idx)
                        frmMain.Session2.LinkKeys.Counters.AddRow()
                        frmMain.Session2.LinkKeys.SetValue(0, frmMain.Session2.Links.GetValue(0))
                        frmMain.AgentBox().RowStates.Add(AppSettings.ItemState.Initial)
                        frmMain.AgentBox().SavedStates.Add(AppSettings.ItemState.Initial)
                    Next
                End If

                ' In URL mode no feed was loaded, so nothing is stamped. Otherwise field 6 of the
                ' feed in both CurrentFeed and FeedMirror gets the current time, with IsUpdating
                ' raised before the mirror write and lowered after it.
                If Not frmMain.LinkState.IsUrlMode Then
                    frmMain.Session2.CurrentFeed.SelectRecord(CInt(feedIndex))
                    frmMain.Session2.CurrentFeed.SetValue(6, Now.ToString(StringTable.GetString(-1894268084)))
                    frmMain.ResumeBox().IsUpdating = True
                    frmMain.Session2.FeedMirror.SelectRecord(CInt(feedIndex))
                    frmMain.Session2.FeedMirror.SetValue(6, Now.ToString(StringTable.GetString(-1894268084)))
                End If
                frmMain.ResumeBox().IsUpdating = False

                Select Case frmMain.ResultTabs().SelectedIndex
                    Case 0
                        frmMain.Session2.LinkKeys.Buffers.Refresh()
                        frmMain.Session2.LinkKeys.Buffers.GetListView().Refresh()
                    ' On tab 1, SelectedLinks and SelectedKeys are rebuilt as row-for-row copies
                    ' of Links and LinkKeys, with matching Initial state entries. The busy text
                    ' then shows the row count followed by a constant.
                    Case 1
                        frmMain.Session2.SelectedLinks = New ScoopTable
                        For idx As Integer = 0 To frmMain.Session2.Links.GetCursor() - 1
                            frmMain.Session2.Links.SelectRecord(idx)
                            frmMain.Session2.SelectedLinks.Counters.AddRow()
                            frmMain.Session2.SelectedLinks.Counters.AddRow(frmMain.Session2.Links)
                        Next

                        frmMain.Session2.SelectedKeys = New KeyRecord
                        frmMain.Session2.SelectedKeys.Buffers.Bind(CType(frmMain.CertificateList().GetLinkList(), ListView))

                        If Not frmMain.CertificateList().RowStates Is Nothing Then
                            frmMain.CertificateList().RowStates = Nothing
                        End If
                        If Not frmMain.CertificateList().SavedStates Is Nothing Then
                            frmMain.CertificateList().SavedStates = Nothing
                        End If
                        If Not frmMain.CertificateList().RowLookup Is Nothing Then
                            frmMain.CertificateList().RowLookup = Nothing
                        End If
                        frmMain.CertificateList().RowStates = New ArrayList
                        frmMain.CertificateList().SavedStates = New ArrayList
                        frmMain.CertificateList().RowLookup = New Hashtable

                        For idx As Integer = 0 To frmMain.Session2.LinkKeys.GetCursor() - 1
                            frmMain.Session2.LinkKeys.SelectRecord(idx)
                            frmMain.Session2.SelectedKeys.Counters.AddRow()
                            frmMain.Session2.SelectedKeys.Counters.AddRow(frmMain.Session2.LinkKeys)
                            frmMain.CertificateList().RowStates.Add(AppSettings.ItemState.Initial)
                            frmMain.CertificateList().SavedStates.Add(AppSettings.ItemState.Initial)
                        Next

                        frmMain.Session2.SelectedKeys.Buffers.Refresh()
                        frmMain.LinkState.BusyText = frmMain.Session2.SelectedKeys.GetCursor().ToString() & StringTable.GetString(-1894254230)
                        frmMain.Session2.SelectedKeys.Buffers.GetListView().Refresh()
                End Select
            Catch ex As Exception
            End Try
        Finally
            ' Tree mode is cleared on every exit, so text filtering is a setting for a single
            ' load.
            IsTreeMode = False
            frmMain.AgentBox().BusyText = String.Empty
            frmMain.AgentBox().Refresh()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Prüft, ob die Seite per META-Angabe indiziert werden darf
    ''' </summary>
    ''' <param name="u">der HTML-Text der Seite</param>
    Private Function AllowsIndexing(ByVal u As String) As Object
        ' Looks for the first occurrence of one constant in the uppercased page text. It then
        ' scans from just after it up to a closing-character constant, and returns False if a
        ' second constant appears in that stretch; otherwise it returns True. Only that first
        ' occurrence is examined. The two special agent modes skip the test. The opener is
        ' searched case-insensitively, but the inner comparison uses the text as written. The
        ' Boolean result is returned boxed in Object, so callers convert it with CBool.
        Dim Back As Object = True

        If frmMain.GetExportService().GetAgentModeBox().Text = FormStatePersistence.DecodeText(StringTable.GetString(-1894252744)) Then
            Return True
        ElseIf frmMain.GetExportService().GetAgentModeBox().Text = FormStatePersistence.DecodeText(StringTable.GetString(-1894252791)) Then
            Return True
        End If

        Dim s As String
        Dim s1 As String = StringTable.GetString(-1894254247)
        s = StringTable.GetString(-1894254272)

        Dim so As Integer
        Dim siO As Integer

        Try
            If u.ToUpper.Contains(s1) Then
                so = u.ToUpper.IndexOf(s1)
                siO = so + s1.Length
                ' The loop ends 20 characters before the end of the text. A Substring that would
                ' run past the end throws, and the Catch returns whatever Back held at that
                ' moment.
                For xb As Integer = siO To u.Length - 20
                    If u.Substring(xb, 1) = StringTable.GetString(-1894271436) Then
                        Exit For
                    End If

                    If u.Substring(xb, s.Length) = StringTable.GetString(-1894254272) Then
                        Back = False
                    End If
                Next

            End If
        Catch ex As Exception
        End Try

        Return Back
    End Function

    ''' <summary>
    ''' Writes the server host into field 6 of every link in Session2.Links. It then sorts the table
    ''' on field 0 with Invert, the same order that MergeArticles leaves. An exception is swallowed
    ''' and can leave the table partly stamped.
    ''' </summary>
    Private Sub StampLinks()
        Try
            For idx As Integer = 0 To frmMain.Session2.Links.GetCursor() - 1
                frmMain.Session2.Links.SelectRecord(idx)
                frmMain.Session2.Links.SetValue(6, AppSettings.ServerHost)
            Next
            frmMain.Session2.Links.Sorter.Clear()
            frmMain.Session2.Links.Sorter.AddKey(0, 10)
            frmMain.Session2.Links.Sorter.Invert()
            frmMain.Session2.Links.Sorter.Sort()
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reconciles the freshly parsed Session2.Links with the stored articles of the current feed.
    ''' The feed's stored rows are copied into UpdateEnt and a cutoff date is chosen. A link that is
    ''' not yet stored becomes a new article, collected in dc and appended to articles. A link that
    ''' is new, or stored after the cutoff, is kept in larw2. Links is then replaced by the sorted,
    ''' de-duplicated larw2, and the temporary tables are closed in the Finally.
    ''' </summary>
    Private Sub MergeArticles(ByVal articles As ArticleTable, ByVal mode As AppSettings.RefreshMode)
        Dim larw2 As New ScoopTable
        Dim dc As New ArticleTable
        Try

            Dim Now1 As DateTime = Now
            Dim SearchT As String = Now1.ToString(StringTable.GetString(-1894268084))
            Dim ParentName As String = frmMain.Session2.CurrentFeed.GetValue(0)

            Dim UpdateEnt As New ArticleTable
            Dim cta As DateTime = Nothing

            ' LoadAfter3Days is now minus the hours in LinkStripState's number box.
            ' DeleteRessource starts from a fixed date read from the string table and is then
            ' moved by the rules below.
            Dim LoadAfter3Days As DateTime = Now1.AddHours(CDbl(-frmMain.LinkStripState.GetNumberBox().Value))
            Dim aktLineAdded As DateTime
            Dim DeleteRessource As Date = CDate(StringTable.GetString(-1894291953))
            Dim genTop As Boolean
            articles.Cursors.Reset()

            ' Walks the stored articles whose key matches the feed's field 0. Each copy in
            ' UpdateEnt carries the article's own index in field 5, so a later match can update
            ' the stored row.
            Do While articles.Cursors.FindNext(ParentName)
                genTop = True

                If articles.GetValue(2) = String.Empty AndAlso CDate(articles.GetValue(3)) > Now1.AddDays(3) Then
                    genTop = False
                End If

                If genTop Then
                    UpdateEnt.Counters.AddRow()
                    UpdateEnt.Counters.AddRow(articles)
                    UpdateEnt.SetValue(5, articles.GetRecordIndex().ToString)
                End If
                aktLineAdded = CDate(UpdateEnt.GetValue(3))

                ' In Timed mode, a pending date replaces the cutoff on the first row and is then
                ' cleared, so later rows apply the other rules from it. With CookieJar's box at 0,
                ' the cutoff moves to any earlier added date. Otherwise it moves to the latest
                ' added date that is at or before LoadAfter3Days and later than the current
                ' cutoff. Example: with a limit of 72 hours, rows added 100 and 80 hours ago both
                ' qualify, and the cutoff ends at 80 hours ago if the start value is older.
                If mode = AppSettings.RefreshMode.Timed And PendingRefreshDate <> String.Empty Then
                    DeleteRessource = CDate(PendingRefreshDate)
                    PendingRefreshDate = String.Empty
                Else
                    If frmMain.CookieJar().GetNumberBox().Value = 0 Then
                        If aktLineAdded < DeleteRessource Then
                            DeleteRessource = aktLineAdded
                        End If
                    Else
                        If aktLineAdded <= LoadAfter3Days And aktLineAdded > DeleteRessource Then
                            DeleteRessource = aktLineAdded
                        End If
                    End If
                End If
            Loop

            UpdateEnt.Sorter.Clear()
            UpdateEnt.Sorter.Direction = -1

            UpdateEnt.Sorter.AddKey(1, 2048)
            UpdateEnt.Sorter.Invert()
            UpdateEnt.Sorter.Sort()

            ' dc's first row carries only the feed name in field 0 and the current time in fields
            ' 3 and 4. It is appended to articles together with the new rows.
            dc.Counters.AddRow()
            dc.SetValue(3, SearchT)
            dc.SetValue(0, ParentName)
            dc.SetValue(4, SearchT)
            LastRefreshText = DeleteRessource.ToString()

            Dim cte As Integer = articles.GetCursor()
            ' For each link, a stored match with an empty field 2 is skipped. Otherwise the stored
            ' article's field 4 is stamped with the current time, its field 9 is copied to the
            ' link's field 7, and the link is kept only when the stored field 3 date is after the
            ' cutoff. A link without a stored match is always kept.
            For X As Integer = 0 To frmMain.Session2.Links.GetCursor() - 1
                frmMain.Session2.Links.SelectRecord(X)
                Dim MNot As Boolean = False
                Dim dccheck As Boolean = False
                Dim localsearch As Boolean = True
                UpdateEnt.Cursors.Reset()
                UpdateEnt.ErrorHandler.SetEnabled(False)
                If UpdateEnt.Cursors.Find(frmMain.Session2.Links.GetValue(2)) Then
                    If UpdateEnt.GetValue(2) = String.Empty Then Continue For

                    articles.SelectRecord(CInt(UpdateEnt.GetValue(5)))
                    articles.SetValue(4, Now.ToString(StringTable.GetString(-1894268084)))
                    frmMain.Session2.Links.SetValue(7, UpdateEnt.GetValue(9))

                    If CDate(UpdateEnt.GetValue(3)) > DeleteRessource Then
                        MNot = True
                    End If
                Else
                    ' A new article gets the feed name in field 0, the link's fields 2 and 3 in
                    ' fields 1 and 2, the link's capture stamp (field 1) in field 3, and the
                    ' current time in field 4.
                    MNot = True

                    dc.Counters.AddRow()
                    dc.SetValue(1, frmMain.Session2.Links.GetValue(2))
                    dc.SetValue(2, frmMain.Session2.Links.GetValue(3))
                    localsearch = False

                    dc.SetValue(0, ParentName)
                    dc.SetValue(3, frmMain.Session2.Links.GetValue(1))
                    dc.SetValue(4, Now.ToString(StringTable.GetString(-1894268084)))

                End If

                ' Kept links get the feed name in field 6. Field 4 holds a constant for links that
                ' were already stored and stays empty for new ones, so the two kinds can be told
                ' apart.
                If MNot Then
                    larw2.Counters.AddRow()
                    larw2.Counters.AddRow(frmMain.Session2.Links)
                    larw2.SetValue(6, ParentName)
                    If localsearch Then
                        larw2.SetValue(4, StringTable.GetString(-1894315948))
                    Else
                        larw2.SetValue(4, String.Empty)
                    End If
                End If
            Next
            For X As Integer = 0 To dc.GetCursor() - 1
                dc.SelectRecord(X)
                articles.Counters.AddRow()
                articles.Counters.AddRow(dc)
            Next

            articles.Sorter.Clear()
            articles.Sorter.AddKey(0, 10)
            articles.Sorter.Invert()
            articles.Sorter.Sort()
            ' A Manual merge saves only the topics, and a Timed merge calls SaveAll. Any other
            ' mode saves nothing here.
            If Rithmus Mod 6 = 0 Then
                If mode = AppSettings.RefreshMode.Manual Then
                    frmMain.Session2.SaveTopics()
                ElseIf mode = AppSettings.RefreshMode.Timed Then
                    frmMain.Session2.SaveAll()
                End If
            End If
            Rithmus += 1

            frmMain.AgentBox().IsFiltered = False
            If IsTreeMode Then
                frmMain.AgentBox().IsFiltered = True
                larw2 = FilterByText(larw2)
            End If

            ' Sorting larw2 on field 2 puts equal values next to each other, so the loop below
            ' keeps only the first row of each run. Example: field 2 values A, A, B give two Links
            ' rows, A and B.
            larw2.Sorter.Clear()
            larw2.Sorter.Direction = -1

            larw2.Sorter.AddKey(2, 1024)
            larw2.Sorter.Sort()

            ' Links is emptied and refilled from larw2. From here on, only the kept rows remain of
            ' the parse results.
            frmMain.Session2.Links.Counters.Clear(False)

            Dim lastp As String = String.Empty
            For idx As Integer = 0 To larw2.GetCursor() - 1

                larw2.SelectRecord(idx)
                If larw2.GetValue(2) <> lastp Then
                    lastp = larw2.GetValue(2)
                    frmMain.Session2.Links.Counters.AddRow()
                    frmMain.Session2.Links.Counters.AddRow(larw2)

                End If

                lastp = larw2.GetValue(2)

            Next

            frmMain.Session2.Links.Sorter.Clear()
            frmMain.Session2.Links.Sorter.AddKey(0, 10)
            frmMain.Session2.Links.Sorter.Invert()
            frmMain.Session2.Links.Sorter.Sort()

        Catch ex As Exception

        Finally
            larw2.Close()
            larw2 = Nothing
            dc.Close()
            dc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the rows of lasw2 whose field 2 contains, case-insensitively, any of the filter terms
    ''' from the history panel's filter box. It returns them in a new table and closes lasw2. An
    ''' empty filter returns lasw2 itself, unclosed. Text enclosed at both ends by the delimiter
    ''' constant is one term; other text is split on spaces, and a single matching term is enough.
    ''' </summary>
    Private Function FilterByText(ByVal lasw2 As ScoopTable) As ScoopTable
        Dim larw As New ScoopTable
        Dim aktCP() As String
        Try

            Dim aktP As String = frmMain.GetHistoryStore().GetFilterBox().Text
            If aktP = String.Empty Then
                larw.Close()
                larw = Nothing
                FilterByText = lasw2
                Exit Function

            End If
            ReDim aktCP(-1)
            ' A filter that is a single delimiter character passes both tests. Substring(1, -1)
            ' then throws, and the Catch returns the empty result table.
            If aktP.StartsWith(StringTable.GetString(-1894308724)) And aktP.EndsWith(StringTable.GetString(-1894308724)) Then
                ReDim aktCP(0)
                aktCP(0) = aktP.Substring(1, aktP.Length - 2).ToUpper
            Else
                ' Consecutive spaces produce empty terms. An empty term matches at index 0 of any
                ' non-empty field, so such a filter keeps every row whose field 2 is not empty.
                aktCP = aktP.ToUpper.Split(" "c)
            End If

            For idx As Integer = 0 To lasw2.GetCursor() - 1
                lasw2.SelectRecord(idx)
                Dim test As Boolean = False
                Dim acxl As String = lasw2.GetValue(2).ToUpper

                For y As Integer = 0 To acxl.Length - 1
                    For loopa As Integer = 0 To aktCP.Length - 1
                        ' A term counts only if at least as many characters remain as its length,
                        ' so it fits in the rest of the text. "BC" is found in "ABC" at index 1
                        ' (2 <= 2 holds). A term as long as the whole text matches at index 0.
                        If aktCP(loopa).Length <= acxl.Length - y Then

                            If acxl.Substring(y, aktCP(loopa).Length) = aktCP(loopa) Then
                                test = True
                                Exit For
                            End If

                        End If

                    Next

                    If test Then Exit For
                Next

                If test Then
                    larw.Counters.AddRow()
                    larw.Counters.AddRow(lasw2)
                End If
            Next
        Catch ex As Exception

        End Try
        ' The input table is closed even when the Catch was taken, so callers must use the
        ' returned table from here on.
        FilterByText = larw
        lasw2.Close()
        lasw2 = Nothing

    End Function

    ''' <summary>
    ''' Same filter for article tables, matching on field 1 instead of field 2. The empty-filter,
    ''' delimiter and space rules are the same.
    ''' </summary>
    Private Function FilterByText(ByVal lasw2 As ArticleTable) As ArticleTable
        Dim larw As New ArticleTable
        Dim aktCP() As String
        Try

            Dim aktP As String = frmMain.GetHistoryStore().GetFilterBox().Text
            If aktP = String.Empty Then
                larw.Close()
                larw = Nothing
                FilterByText = lasw2
                Exit Function

            End If

            ReDim aktCP(-1)
            If aktP.StartsWith(StringTable.GetString(-1894308724)) And aktP.EndsWith(StringTable.GetString(-1894308724)) Then
                ReDim aktCP(0)
                aktCP(0) = aktP.Substring(1, aktP.Length - 2).ToUpper
            Else
                aktCP = aktP.ToUpper.Split(" "c)
            End If

            For idx As Integer = 0 To lasw2.GetCursor() - 1
                lasw2.SelectRecord(idx)
                Dim test As Boolean = False

                Dim acxl As String = lasw2.GetValue(1).ToUpper

                For y As Integer = 0 To acxl.Length - 1
                    For loopa As Integer = 0 To aktCP.Length - 1
                        If aktCP(loopa).Length <= acxl.Length - y Then

                            If acxl.Substring(y, aktCP(loopa).Length) = aktCP(loopa) Then
                                test = True
                                Exit For
                            End If

                        End If

                    Next

                    If test Then Exit For
                Next

                If test Then
                    larw.Counters.AddRow()
                    larw.Counters.AddRow(lasw2)
                End If
            Next
        Catch ex As Exception

        End Try
        FilterByText = larw
        lasw2.Close()
        lasw2 = Nothing

    End Function

    ''' <summary>
    ''' Turns one slice cut out by LoadPageList or FetchTopicPage into at most one row of target. A
    ''' first pass finds a value at nesting depth 1, and a second pass collects the text at depth 0.
    ''' The value is resolved against the feed's field 1 URL, may be narrowed by a rule or
    ''' unwrapped, and goes through several rejection tests. A row is added only when both the value
    ''' and the text are non-empty. Any exception drops the slice without a row.
    ''' </summary>
    Private Sub ParseAnchor(ByVal html As String, ByVal upperHtml As String, ByVal position As Integer, ByVal endPosition As Integer, ByVal feed As FeedEntry, ByVal target As ScoopTable, ByVal rules As MailSchema)
        Try
            Dim g As String = String.Empty
            Dim DirUrl As String = String.Empty
            Dim akttopic As String = String.Empty
            Dim aktZahl As Integer = 0

            Dim r As Integer = 0

            Dim open1 As Integer = html.Length - 1
            ' The depth counter goes up at the opening-character constant and down at the closing
            ' one. At depth 1, with more than ten characters left, a 5-character match starts the
            ' value. A quoted value is read by ReadQuoted; an unquoted one runs to the next
            ' closing character. r then skips past the value, and the loop stops once a value is
            ' found.
            While r < open1
                If g <> String.Empty Then Exit While
                If html.Substring(r, 1) = StringTable.GetString(-1894271285) Then
                    aktZahl += 1
                    r += 1
                ElseIf html.Substring(r, 1) = StringTable.GetString(-1894271436) Then
                    aktZahl -= 1
                    r += 1
                ElseIf aktZahl = 1 AndAlso open1 - r > 10 AndAlso upperHtml.Substring(r, 5) = StringTable.GetString(-1894253903) Then

                    If upperHtml.Substring(r + 5, 1) = StringTable.GetString(-1894308724) Or upperHtml.Substring(r + 5, 1) = StringTable.GetString(-1894271468) Then
                        g = ReadQuoted(html, r, 6)
                    Else
                        For X As Integer = r + 6 To html.Length - 1
                            If html.Substring(X, 1) = StringTable.GetString(-1894271436) Then
                                g = html.Substring(r + 5, X - r - 5)
                                Exit For
                            End If
                        Next
                    End If
                    r += g.Length + 6

                Else
                    r += 1
                End If
            End While

            r = 0
            akttopic = String.Empty
            aktZahl = 0

            ' At depth 0, the text up to the next opening character is trimmed and appended to
            ' akttopic with a separator constant, and r moves to that opening character. Text
            ' after the last opening character is not collected, because the inner search stops
            ' one character before the end.
            While r < open1
                If html.Substring(r, 1) = StringTable.GetString(-1894271285) Then
                    aktZahl += 1
                    r += 1
                ElseIf html.Substring(r, 1) = StringTable.GetString(-1894271436) Then
                    aktZahl -= 1
                    r += 1
                ElseIf aktZahl = 0 Then

                    For tv As Integer = r To open1 - 1
                        If html.Substring(tv, 1) = StringTable.GetString(-1894271285) Then
                            akttopic = akttopic & html.Substring(r, tv - r).Trim & StringTable.GetString(-1894310039)
                            r = tv - 1
                            Exit For
                        End If
                    Next

                    r += 1
                Else
                    r += 1
                End If
            End While

            g = g.TrimStart()
            g = g.TrimEnd()
            ' Values starting with either of two prefix constants are treated as complete and are
            ' not resolved. Other values are joined to the feed URL.
            If Not g = String.Empty AndAlso Not g.ToUpper.StartsWith(StringTable.GetString(-1894290029)) AndAlso Not g.ToUpper.StartsWith(StringTable.GetString(-1894296227)) Then
                Dim cf As String = feed.GetValue(1)

                ' A value starting with the separator is rooted at the host: the feed URL is cut
                ' before its third separator. Example: separators at indexes 5, 6 and 20 cut the
                ' URL to its first 20 characters, and the value is appended to that.
                If g.StartsWith(StringTable.GetString(-1894296219)) Then
                    Dim sl As Integer = 0

                    For i As Integer = 0 To cf.Length - 1

                        If cf.Substring(i, 1) = StringTable.GetString(-1894296219) Then
                            sl += 1
                            If sl = 3 Then
                                cf = cf.Substring(0, i)
                                Exit For
                            End If
                        End If
                    Next

                    If cf.EndsWith(StringTable.GetString(-1894296219)) Then
                        cf = cf.Substring(0, cf.Length - 1)
                    End If
                    g = cf & g
                Else

                    If cf.EndsWith(StringTable.GetString(-1894296219)) And cf.Length > 2 Then
                        cf = cf.Substring(0, cf.Length - 1)
                    End If

                    ' For other values, a feed URL with more than three '/'-parts is shortened. If
                    ' its last part contains either of two constants, it is cut before its last
                    ' separator; otherwise before its third separator. URLs with three or fewer
                    ' parts are used whole. The value then gets a leading separator and is
                    ' appended.
                    Dim Folder() As String = cf.Split("/"c)

                    Dim billic As Boolean = False
                    If Folder.Length > 3 Then
                        Dim last As String = Folder(Folder.Length - 1)
                        If last.Contains(StringTable.GetString(-1894293728)) Or last.Contains(StringTable.GetString(-1894293648)) Then
                            For xs As Integer = cf.Length - 1 To 0 Step -1
                                If cf.Substring(xs, 1) = StringTable.GetString(-1894296219) Then
                                    cf = cf.Substring(0, xs)
                                    billic = True
                                    Exit For
                                End If
                            Next

                        End If

                        If Not billic Then
                            Try
                                Dim Slc As Integer = 0

                                For xs As Integer = 0 To cf.Length - 1

                                    If cf.Substring(xs, 1) = StringTable.GetString(-1894296219) Then
                                        Slc += 1
                                        If Slc = 3 Then
                                            cf = cf.Substring(0, xs)
                                            Exit Try
                                        End If
                                    End If
                                Next

                            Catch

                            End Try
                        End If
                    End If

                    If cf.EndsWith(StringTable.GetString(-1894296219)) Then
                        cf = cf.Substring(0, cf.Length - 1)
                    End If
                    If Not g.StartsWith(StringTable.GetString(-1894296219)) Then
                        g = StringTable.GetString(-1894296219) & g
                    End If
                    g = cf & g

                End If
            End If

            ' When the feed's field 4 is empty, any non-empty value not starting with a third
            ' prefix constant also gets the whole feed URL and a separator put in front, on top of
            ' the resolution above.
            If feed.GetValue(4) = String.Empty And Not g.ToUpper.StartsWith(StringTable.GetString(-1894290004)) And Not g = String.Empty Then

                Dim sTopic As String = feed.GetValue(1)

                If Not sTopic.EndsWith(StringTable.GetString(-1894296219)) Then
                    sTopic &= StringTable.GetString(-1894296219)
                End If
                g = sTopic & g

            End If

            ' Only slices with collected text and a value longer than seven characters go on.
            If Not akttopic = String.Empty And Not g = String.Empty And g.Length > 7 Then
                Dim tAlle As Boolean = True

                ' With the feed's field 4 set, a value without the third prefix constant gets the
                ' feed's host part and a separator prepended. The host part runs up to the
                ' separator found from index 7 on.
                If Not feed.GetValue(4) = String.Empty And Not g.ToUpper.StartsWith(StringTable.GetString(-1894290004)) Then

                    Dim sl As String = feed.GetValue(1)

                    Dim intio As Integer = sl.IndexOf(StringTable.GetString(-1894296219), 7)
                    If intio > 0 Then
                        sl = sl.Substring(0, intio)
                    End If
                    g = sl & StringTable.GetString(-1894296219) & g
                    tAlle = True
                End If

                If tAlle Then
                    ' LoadPageList passes Session2.MailRules and FetchTopicPage passes Nothing, so
                    ' this narrowing happens only for LoadPageList, and only when the rule's field
                    ' 2 contains a constant. The value is cut between two markers. Example: the
                    ' first marker at 10 and the second at 30 give Substring(12, 14), which ends
                    ' four characters before the second marker.
                    If Not rules Is Nothing AndAlso rules.GetCursor() > 0 AndAlso rules.GetValue(2).Contains(StringTable.GetString(-1894268365)) Then

                        Dim tyu As Integer = g.IndexOf(StringTable.GetString(-1894268391))

                        If tyu > 0 Then

                            Dim poi As Integer = g.IndexOf(StringTable.GetString(-1894293744), tyu)
                            If poi > 0 Then
                                g = g.Substring(tyu + 2, poi - tyu - 6)

                            End If
                        End If

                        If Not DirUrl = String.Empty Then
                            g = DirUrl
                        End If

                    End If

                    ' The collected text goes through SanitizeHtml and four replacements.
                    ' SanitizeHtml returns an empty string on failure, and an empty y1n suppresses
                    ' the row below.
                    Dim y1n As String = SanitizeHtml(akttopic)

                    If y1n <> String.Empty Then
                        If y1n.Contains(StringTable.GetString(-1894253915)) Then
                            y1n = y1n.Replace(StringTable.GetString(-1894253915), StringTable.GetString(-1894310039))
                        End If
                        If y1n.Contains(StringTable.GetString(-1894271273)) Then
                            y1n = y1n.Replace(StringTable.GetString(-1894271273), StringTable.GetString(-1894271265))
                        End If
                        If y1n.Contains(StringTable.GetString(-1894253928)) Then
                            y1n = y1n.Replace(StringTable.GetString(-1894253928), StringTable.GetString(-1894308724))
                        End If
                        If y1n.Contains(StringTable.GetString(-1894271444)) Then
                            y1n = y1n.Replace(StringTable.GetString(-1894271444), StringTable.GetString(-1894271436))
                        End If

                    End If

                    Dim aktb As Boolean = True

                    ' With the feed's field 4 set, a value is kept only when it has more than six
                    ' '/'-parts, or some part other than part 2 is longer than 15 characters.
                    ' Example: a value of five parts in which only part 2 exceeds 15 characters is
                    ' dropped.
                    If Not feed.GetValue(4) = String.Empty Then

                        Dim sary() As String = g.Split("/"c)

                        Dim dummy As Boolean = False
                        For ff As Integer = 0 To sary.Length - 1
                            If sary(ff).Length > 15 AndAlso ff <> 2 Then
                                dummy = True
                            End If
                        Next
                        If sary.Length > 6 And dummy = False Then dummy = True
                        If dummy = False Then
                            aktb = False
                        End If

                    End If

                    Dim ofe As String = StringTable.GetString(-1894253939)
                    ' A value starting with this constant is unwrapped. The text between the
                    ' constant and the first occurrence of a second constant is taken, and four
                    ' characters are removed if it ends with a third constant. The result is then
                    ' unescaped below.
                    If g.StartsWith(ofe) Then
                        Dim encoded As String = g
                        Dim ampPos As Integer = g.IndexOf(StringTable.GetString(-1894293744))

                        If ampPos > -1 Then

                            g = encoded.Substring(ofe.Length, ampPos - ofe.Length)
                            If g.EndsWith(StringTable.GetString(-1894253842)) Then
                                g = g.Substring(0, g.Length - 4)
                            End If

                        End If

                        encoded = g
                        g = String.Empty
                        For kn As Integer = 0 To encoded.Length - 1
                            ' An escape constant followed by two hex digits becomes the character
                            ' with that code: "41" gives Convert.ToInt32("41", 16) = 65, and
                            ' Chr(65) is "A". An escape in the last two positions is copied as it
                            ' is. Non-hex digits throw and drop the slice.
                            If encoded.Substring(kn, 1) = StringTable.GetString(-1894259614) And kn < encoded.Length - 2 Then
                                Dim g3 As String = encoded.Substring(kn + 1, 2)
                                Dim g2 As String = Chr(Convert.ToInt32(g3, 16))
                                g &= g2
                                kn += 2
                            Else
                                g &= encoded.Substring(kn, 1)
                            End If
                        Next

                    End If
                    ' Two more tests reject a value. One applies to values starting with one
                    ' constant. The other applies to values starting with another constant when
                    ' the text starts with a third constant and contains a marker.
                    Dim sdf As String = StringTable.GetString(-1894253853)
                    If g.StartsWith(sdf) Then
                        aktb = False
                    End If

                    Dim markerText As String = StringTable.GetString(-1894254019)
                    Dim prefixText As String = StringTable.GetString(-1894254039)
                    If g.StartsWith(prefixText) AndAlso y1n.StartsWith(StringTable.GetString(-1894254069)) AndAlso y1n.Contains(markerText) Then
                        aktb = False
                    End If

                    g = g.Replace(StringTable.GetString(-1894271273), StringTable.GetString(-1894271265))
                    ' A row is added only when the text and the value are non-empty and no test
                    ' above cleared aktb.
                    If Not (y1n = String.Empty) And aktb And g <> String.Empty Then

                        target.Counters.AddRow()
                        ' Field 0 gets the row count after AddRow, so rows in an empty table are
                        ' numbered from 1. Field 1 is the capture time. Field 5 is the current
                        ' feed's field 2, written only when a feed record is selected.
                        target.SetValue(0, target.GetCursor().ToString)
                        target.SetValue(1, Now.ToString(StringTable.GetString(-1894268084)))
                        target.SetValue(3, g)
                        target.SetValue(2, y1n.Trim)
                        If frmMain.Session2.CurrentFeed.GetRecordIndex() > -1 And frmMain.Session2.CurrentFeed.GetCursor() > 0 Then
                            target.SetValue(5, frmMain.Session2.CurrentFeed.GetValue(2))
                        End If

                    End If
                End If
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Collects characters from start + offset up to, but not including, the first of the two quote
    ''' constants. When neither quote occurs, the rest of the text is returned.
    ''' </summary>
    Private Function ReadQuoted(ByVal text As String, ByVal start As Integer, ByVal offset As Integer) As String
        Dim a As String = String.Empty
        Try

            For B As Integer = start + offset To text.Length - 1

                If (text.Substring(B, 1)) = (StringTable.GetString(-1894308724)) Or (text.Substring(B, 1)) = (StringTable.GetString(-1894271468)) Then
                    Return a
                End If

                a &= text.Substring(B, 1)

            Next

        Catch ex As Exception

        End Try
        Return a
    End Function

    ''' <summary>
    ''' Writes the fragment into a new mshtml document and sets the title of each element with one
    ''' tag name to its inner text. It returns the body's inner HTML as the document serialises it.
    ''' Any failure returns an empty string.
    ''' </summary>
    Public Function SanitizeHtml(ByVal htm As String) As String
        Dim Back As String = String.Empty

        Dim oHtmlDoc As IHTMLDocument2
        oHtmlDoc = CType(New mshtml.HTMLDocument, IHTMLDocument2)

        Try

            oHtmlDoc.write(htm)
            oHtmlDoc.close()

            Dim tables As IHTMLElementCollection = CType(oHtmlDoc.body.all, IHTMLElementCollection)
            Dim tableLinks As IHTMLElementCollection = CType(tables.tags(StringTable.GetString(-1894268400)), IHTMLElementCollection)

            Dim link As IHTMLElement
            For Each link In tableLinks
                link.title = link.innerText
            Next
            Back = oHtmlDoc.body.innerHTML
        Catch ex As Exception
        Finally

            oHtmlDoc = Nothing

        End Try
        Return Back

    End Function

    ''' <summary>
    ''' Works like ReadQuoted but stops only at the second of the two quote constants that
    ''' ReadQuoted accepts.
    ''' </summary>
    Private Function ReadUntilQuote(ByVal text As String, ByVal start As Integer, ByVal offset As Integer) As String
        Dim a As String = String.Empty

        Try

            For B As Integer = start + offset To text.Length - 1

                If (text.Substring(B, 1)) = (StringTable.GetString(-1894271468)) Then
                    Return a
                End If

                a &= text.Substring(B, 1)

            Next

        Catch ex As Exception

        End Try
        Return a
    End Function

    ''' <summary>
    ''' Stops the active browser, then pumps messages while it reports busy so that it can process
    ''' the stop. It gives up once more than five seconds have passed.
    ''' </summary>
    Friend Sub StopBrowserNavigation()
        Dim started As DateTime
        Try
            started = Now
            frmMain.ActiveView.MainWebBrowser().Stop()
            While frmMain.ActiveView.MainWebBrowser().IsBusy
                Application.DoEvents()
                If (Now - started).Seconds > 5 Then
                    Return
                End If
            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the browser on the selected tab page for a new WebBrowser. The old control is removed
    ''' and full garbage collections are forced so it can be released. A new control is then
    ''' created, hooked to the active view's handlers, handed over through SetMainWebBrowser, and
    ''' added to the page.
    ''' </summary>
    Protected Sub ReplaceBrowserControl()

        Dim br As WebBrowser = frmMain.ActiveView.MainWebBrowser()

        With frmMain.ActiveView

            .BrowserTabs().SuspendLayout()
            For Each c As Control In .BrowserTabs().TabPages(.BrowserTabs().SelectedIndex).Controls
                If c.GetType Is GetType(WebBrowser) Then
                    .BrowserTabs().TabPages(.BrowserTabs().SelectedIndex).Controls.Remove(c)
                End If
            Next

            br.Stop()
            br = Nothing
            ' Each AddMemoryPressure is matched by a RemoveMemoryPressure of the same amount, so
            ' the 50 000-byte adjustment to the collector stays balanced.
            GC.AddMemoryPressure(50000)
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForFullGCComplete()
            GC.Collect()
            GC.RemoveMemoryPressure(50000)

            br = New WebBrowser
            br.CausesValidation = False
            br.ScriptErrorsSuppressed = True
            br.Dock = DockStyle.Fill
            br.Visible = True
            .SetMainWebBrowser(br)

            ' The handlers are attached before the control is added and navigated, so the
            ' DocumentCompleted event of the initial about:blank page already reaches the view.
            AddHandler br.DocumentCompleted, AddressOf .OnDocumentCompleted
            AddHandler br.Navigated, AddressOf .OnNavigated

            Application.DoEvents()

            .BrowserTabs().TabPages(.BrowserTabs().SelectedIndex).Controls.Add(br)
            br.BringToFront()
            br.Url = New Uri("about:blank")

            .BrowserTabs().ResumeLayout()
        End With
    End Sub

    ''' <summary>
    ''' Replaces any running worker with a new lowest-priority thread running WorkerLoop. Abort and
    ''' Join wait for the old thread to end before the new one starts. Errors while stopping the old
    ''' thread are ignored, and the new thread is still started.
    ''' </summary>
    Friend Sub StartWorkerThread()
        Try

            If Not (WorkerThread Is Nothing) Then
                Try
                    WorkerThread.Abort()
                    WorkerThread.Join()
                    WorkerThread = Nothing
                Catch ex As Exception

                End Try

            End If
            WorkerThread = New Thread(AddressOf Me.WorkerLoop)
            WorkerThread.Priority = ThreadPriority.Lowest
            WorkerThread.Start()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Background loop. Every five seconds it handles the stop request, the daily counter reset and
    ''' the 15-minute save. It then walks the topics through the alternate record pointer and checks
    ''' each due alert topic. An exception ends only the current pass; the loop then sleeps and
    ''' starts over.
    ''' </summary>
    Private Sub WorkerLoop()
        Dim LR As DateTime = Now
        LastOpenTime = Now
        While True
            Try

                Thread.Sleep(5000)

                ' frmMain.PaddingRight reading 1 is the stop request. It is tested after the sleep
                ' and before each topic, and it is cleared before the thread returns.
                If Thread.VolatileRead(frmMain.PaddingRight) = 1 Then
                    Thread.VolatileWrite(frmMain.PaddingRight, 0)
                    Exit Sub
                End If

                ' Daily counters are reset at most once per date, and only once the hour is past
                ' 3. LastResetDate records the date of the last reset.
                If frmMain.Session2.LastResetDate <> Now.ToShortDateString And Now.Hour > 3 Then
                    frmMain.Session2.ResetDailyCounters()
                    frmMain.Session2.LastResetDate = CDate(Now.ToShortDateString)
                End If
                ' LR marks the last periodic save. Because passes run five seconds apart, the save
                ' happens on the first pass more than 15 minutes after the previous one.
                If LR.AddMinutes(15) < Now Then
                    frmMain.Session2.SaveAll()
                    LR = Now
                End If
                Dim s As Long
                Dim isopen As Boolean
                For idx As Integer = 0 To frmMain.Session2.Topics.GetCursor() - 1
                    frmMain.Session2.Topics.SelectAltRecord(idx)

                    Application.DoEvents()
                    If Thread.VolatileRead(frmMain.PaddingRight) = 1 Then
                        Thread.VolatileWrite(frmMain.PaddingRight, 0)
                        Exit Sub
                    End If

                    ' A topic is checked only in Alert mode, with a non-empty field 11 and empty
                    ' fields 8 and 13.
                    If frmMain.Session2.Topics.GetAltField(3) = AppSettings.CheckMode.Alert.ToString() Then
                        If frmMain.Session2.Topics.GetAltField(11) <> String.Empty And frmMain.Session2.Topics.GetAltField(8) = String.Empty And frmMain.Session2.Topics.GetAltField(13) = String.Empty Then

                            isopen = False
                            ' A topic is due when it has never been checked (field 6 empty), or
                            ' when its last check lies in the future, in which case the stamp is
                            ' also reset to now. It is also due once field 6 plus field 5 minutes
                            ' has passed. Example: a last check 50 minutes ago with an interval of
                            ' 30 makes the topic due.
                            If frmMain.Session2.Topics.GetAltField(6) = String.Empty Then
                                isopen = True
                            Else

                                Dim lastopenc As DateTime = CDate(frmMain.Session2.Topics.GetAltField(6))

                                If lastopenc > Now Then
                                    frmMain.Session2.Topics.SetAltField(6, Now.ToString(StringTable.GetString(-1894268084)))
                                    isopen = True
                                End If

                                If lastopenc.AddMinutes(CInt(frmMain.Session2.Topics.GetAltField(5))) < Now Then
                                    isopen = True
                                End If
                            End If
                            If isopen Then

                                frmMain.Session2.BeginCheck()

                                StatusText = StringTable.GetString(-1894253955) & frmMain.Session2.Topics.GetAltField(2)

                                ' IsRefreshing is raised before the wait for IsUiBusy, so a UI
                                ' call that starts now sees the worker busy and waits. The worker
                                ' waits in 10 ms steps. Once more than 10 000 ms have been
                                ' counted, it clears IsUiBusy itself and goes on.
                                Thread.VolatileWrite(IsRefreshing, 1)

                                If Thread.VolatileRead(IsUiBusy) <> 0 Then
                                    s = 0
                                    While Thread.VolatileRead(IsUiBusy) <> 0
                                        Thread.Sleep(10)
                                        s += 10

                                        If s > 10000 Then
                                            Thread.VolatileWrite(IsUiBusy, 0)
                                            Exit While
                                        End If

                                    End While
                                End If

                                ' A URL refused by CheckPageForUpdate is not fetched and its field
                                ' 6 is not restamped here, so the topic is due again on the next
                                ' pass.
                                If CheckPageForUpdate(frmMain.Session2.Topics.GetAltField(1)) Then
                                    FetchTopicPage(frmMain.Session2.Topics.GetAltField(2), frmMain.Session2.Topics.GetAltField(0))
                                End If

                                ' IsRefreshing drops before the prompt pause, so UI calls are not
                                ' held up for the up to 30 minutes the pause can last.
                                Thread.VolatileWrite(IsRefreshing, 0)

                                Thread.Sleep(100)
                                ' A prompt request pauses the worker for up to 30 minutes, checked
                                ' each second. SkipWaitRequested or a stop request (PaddingRight)
                                ' ends the pause early. Both flags are cleared afterwards.
                                If Thread.VolatileRead(ShowPromptRequested) = 1 Then

                                    StatusText = StringTable.GetString(-1894253980)
                                    Thread.VolatileWrite(ShowPromptRequested, 0)
                                    Dim endtime As DateTime = Now.AddMinutes(30)

                                    While endtime > Now
                                        Thread.Sleep(1000)
                                        Application.DoEvents()
                                        If Thread.VolatileRead(SkipWaitRequested) = 1 OrElse Thread.VolatileRead(frmMain.PaddingRight) = 1 Then
                                            Exit While
                                        End If
                                    End While

                                    Thread.VolatileWrite(SkipWaitRequested, 0)
                                    Thread.VolatileWrite(ShowPromptRequested, 0)
                                    ' ResetScanControls changes controls, so it is queued onto the
                                    ' UI thread with BeginInvoke rather than called from the
                                    ' worker.
                                    frmMain.BeginInvoke(New MethodInvoker(AddressOf ResetScanControls))

                                End If

                                Application.DoEvents()

                                StatusText = String.Empty
                            End If
                        End If
                    End If

                Next

            Catch ex As Exception
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Restores both scan buttons to the idle image and tooltip text and clears the form's
    ''' IsScanning flag. Because it touches controls, it has to run on the UI thread.
    ''' </summary>
    Private Sub ResetScanControls()
        frmMain.GetSettingsModel().GetScanButton().BackgroundImage = ImageResources.GetBitmapResource129()
        frmMain.IsScanning = False
        frmMain.GetSettingsModel().GetToolTip().SetToolTip(frmMain.GetSettingsModel().GetScanButton(), StringTable.GetString(-1894317257))

        frmMain.ToolTipHelper().SetToolTip(frmMain.GetStartButton(), StringTable.GetString(-1894317257))

        frmMain.GetStartButton().BackgroundImage = ImageResources.GetBitmapResource129()
    End Sub

    ''' <summary>
    ''' Escapes the three RTF control characters. Backslashes are doubled first so that the
    ''' backslashes added before braces are not doubled again: "a{b}" becomes "a\{b\}". Nothing
    ''' yields an empty string.
    ''' </summary>
    Private Function EscapeRtf(ByVal text As String) As String
        If text Is Nothing Then Return String.Empty
        Return text.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}")
    End Function

    Private Sub ReAllowWorld()
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the page of the topic under the alternate pointer, extracts its links and stores
    ''' those the topic does not have yet. A failed download only stamps field 4 of the topic's rows
    ''' in PageArticles and AllArticles. Otherwise new links go into both tables, the topic's count
    ''' in field 12 grows and its mirror is updated. Both Finally blocks stamp the topic's field 6,
    ''' so the next check waits the full interval even after an error.
    ''' </summary>
    Private Sub FetchTopicPage(ByVal topicName As String, ByVal topicKey As String)
        Try
            Dim dok As Boolean = False
            Thread.VolatileWrite(IsFetching, 1)

            Dim chngT As DateTime = Now
            Dim ffd As String = chngT.ToString(StringTable.GetString(-1894268084))
            Dim b As String
            Dim larw3 As New FeedEntry
            Dim z As Integer = frmMain.Session2.Topics.GetAltRecordIndex()

            ' larw3 is a one-row copy of the topic record. It serves as the feed for ParseAnchor,
            ' which resolves values against its field 1 and tests its field 4.
            larw3.Counters.InsertRow()

            larw3.Counters.InsertRow(frmMain.Session2.Topics)

            Dim Req As HttpWebRequest = CType(HttpWebRequest.Create(frmMain.Session2.Topics.GetAltField(1)), HttpWebRequest)
            Req.KeepAlive = False
            Req.Timeout = 10000
            Req.ContentType = StringTable.GetString(-1894295938)
            Req.ReadWriteTimeout = 15000
            Req.UserAgent = GetUserAgent()

            Dim Respone As HttpWebResponse = Nothing
            Try
                Respone = CType(Req.GetResponse, HttpWebResponse)
            Catch ex As Exception
                dok = True
            End Try

            b = String.Empty

            Dim swRobot As StreamReader = Nothing
            Try
                If dok = False Then
                    swRobot = New System.IO.StreamReader(Respone.GetResponseStream)
                    b = swRobot.ReadToEnd
                End If

            Catch ex As Exception
                dok = True
            End Try

            If Not swRobot Is Nothing Then
                swRobot.Dispose()
                swRobot = Nothing
            End If
            ' On failure, the topic's rows in both tables are stamped through the alternate
            ' pointer before the return. The outer Finally still stamps field 6 and clears
            ' IsFetching.
            If dok Then
                For idx As Integer = 0 To frmMain.Session2.PageArticles.GetCursor() - 1
                    frmMain.Session2.PageArticles.SelectAltRecord(idx)
                    If frmMain.Session2.PageArticles.GetAltField(0) = topicKey Then
                        frmMain.Session2.PageArticles.SetAltField(4, Now.ToString(StringTable.GetString(-1894268084)))
                    End If
                Next

                For idx As Integer = 0 To frmMain.Session2.AllArticles.GetCursor() - 1
                    frmMain.Session2.AllArticles.SelectAltRecord(idx)
                    If frmMain.Session2.AllArticles.GetAltField(0) = topicKey Then
                        frmMain.Session2.AllArticles.SetAltField(4, Now.ToString(StringTable.GetString(-1894268084)))
                    End If
                Next
                Return
            End If

            Dim larw As New ScoopTable

            ' This is the same scan as in LoadPageList, but rules is Nothing, so ParseAnchor never
            ' narrows values by rule, and the rows go to the local table larw.
            If CBool(AllowsIndexing(b)) AndAlso frmMain.BookmarkStore.IsAllowed(frmMain.Session2.Topics.GetAltField(1)) Then

                Dim tbx As String = String.Empty
                Dim oKip As String = String.Empty
                Dim by As String = String.Empty
                Dim tempv As Integer = 0

                Dim open As Integer = b.Length - 3
                Dim v As Integer = 0
                Dim x As Integer = 0

                Dim s As String
                s = b.ToUpper

                While v < open

                    If s.Substring(v, 2) = StringTable.GetString(-1894268190) Then

                        For y As Integer = v To open - 1

                            If s.Substring(y, 4) = StringTable.GetString(-1894268203) Then

                                x = y

                                by = b.Substring(v, y - v + 4)
                                ParseAnchor(by, b.Substring(v, y - v + 4).ToUpper, v, x, larw3, larw, Nothing)
                                v = v + by.Length - 1
                                y = y + by.Length

                                Exit For

                            End If

                        Next

                    End If
                    v += 1

                End While

            End If

            Req = Nothing
            Respone = Nothing
            Dim tmpR As New ArticleTable
            Dim larw3p As New ArticleTable

            Try

                Dim el As Integer = 0
                Dim aktTxt As DateTime = Nothing
                Dim found As Boolean
                Dim ro As DateTime = CDate(StringTable.GetString(-1894291953))
                ' NeedsSort is set when the re-sort at the end of an earlier fetch failed. The
                ' table is sorted first, so the searches below run on the same order as after a
                ' successful fetch.
                If frmMain.Session2.PageArticles.Cursors.NeedsSort Then
                    frmMain.Session2.PageArticles.Sorter.Clear()
                    frmMain.Session2.PageArticles.Sorter.AddKey(0, 10)
                    frmMain.Session2.PageArticles.Sorter.Invert()
                    frmMain.Session2.PageArticles.Sorter.Sort()
                End If

                frmMain.Session2.PageArticles.Cursors.ResetAlt()
                ' larw3p gets copies of the topic's existing rows, each with its PageArticles
                ' index in field 5.
                Do While frmMain.Session2.PageArticles.Cursors.FindNextAlt(topicKey)

                    larw3p.Counters.InsertRow()

                    larw3p.Counters.InsertRow(frmMain.Session2.PageArticles)

                    larw3p.SetAltField(5, frmMain.Session2.PageArticles.GetAltRecordIndex().ToString)

                Loop
                larw3p.Sorter.Clear()
                larw3p.Sorter.AddKey(1, 2048)
                larw3p.Sorter.Invert()
                larw3p.Sorter.Sort()

                ' tmpR's first row carries the topic key and the stamps but no fields 1 and 2. Its
                ' empty field 2 keeps it out of the inserts below.
                tmpR.Counters.AddRow()

                tmpR.SetValue(3, ffd)

                tmpR.SetValue(0, topicKey)
                tmpR.SetValue(4, Now.ToString(StringTable.GetString(-1894268084)))
                tmpR.SetValue(7, StringTable.GetString(-1894315948))
                For idx As Integer = 0 To larw.GetCursor() - 1

                    larw.SelectRecord(idx)
                    Dim met As Boolean = False
                    found = False

                    larw3p.Cursors.Reset()

                    ' Parsed links are looked up in larw3p by their field 2. Known ones are
                    ' stamped there. Unknown ones become new rows holding the topic key, the
                    ' link's fields 2 and 3 in fields 1 and 2, and the fetch time.
                    If larw3p.Cursors.Find(larw.GetValue(2)) = True Then
                        If larw3p.GetValue(2) = String.Empty Then Continue For
                        larw3p.SetValue(4, Now.ToString(StringTable.GetString(-1894268084)))
                    Else
                        met = True
                        tmpR.Counters.AddRow()
                        tmpR.SetValue(1, larw.GetValue(2))
                        tmpR.SetValue(2, larw.GetValue(3))
                        tmpR.SetValue(0, topicKey)
                        tmpR.SetValue(3, ffd)
                        tmpR.SetValue(4, Now.ToString(StringTable.GetString(-1894268084)))

                    End If

                Next
                larw3p.Records.Clear()
                larw3p.Close()
                larw3p = Nothing
                IsFetching = 1

                Dim lastC As String = String.Empty
                ' After sorting on field 1, duplicates sit next to each other. Every repeat after
                ' the first loses its field 0, which keeps it out of the insert below. Example:
                ' three new rows with the same field 1 are inserted once.
                tmpR.Sorter.Clear()
                tmpR.Sorter.AddKey(1, 2048)
                tmpR.Sorter.Sort()

                Dim lastp As String = String.Empty

                For idx As Integer = 0 To tmpR.GetCursor() - 1

                    tmpR.SelectRecord(idx)
                    If lastp <> tmpR.GetValue(1) Then
                        lastp = tmpR.GetValue(1)
                    Else
                        tmpR.SetValue(0, String.Empty)
                    End If

                Next

                ' Each row with non-empty fields 0 and 2 is inserted into both PageArticles and
                ' AllArticles, with field 8 cleared in AllArticles. el counts these inserts.
                For idx As Integer = 0 To tmpR.GetCursor() - 1

                    tmpR.SelectAltRecord(idx)
                    If tmpR.GetAltField(0) <> String.Empty Then
                        If tmpR.GetAltField(2) <> String.Empty Then

                            frmMain.Session2.PageArticles.Counters.InsertRow()
                            frmMain.Session2.PageArticles.Counters.InsertRow(tmpR)
                            frmMain.Session2.AllArticles.Counters.InsertRow()
                            frmMain.Session2.AllArticles.Counters.InsertRow(tmpR)
                            frmMain.Session2.AllArticles.SetAltField(8, String.Empty)

                            el += 1
                            Dim anTopic As Boolean = False

                            ' For a topic with field 7 set, and while frmMain.MarginLeft reads 0,
                            ' the form's DefaultTitle and DefaultUrl are set from the topic's
                            ' field 2 and the new article's field 1. The flags MarginBottom (1
                            ' when field 14 is set, else 0) and LineWeight (1) are written.
                            frmMain.Session2.Topics.Cursors.FindAlt(topicKey)
                            If frmMain.Session2.Topics.GetAltField(7) <> String.Empty Then

                                If Thread.VolatileRead(frmMain.MarginLeft) = 0 Then

                                    frmMain.DefaultTitle = AppSettings.ConfigFileName & StringTable.GetString(-1894254011) & frmMain.Session2.Topics.GetAltField(2)
                                    frmMain.DefaultUrl = StringTable.GetString(-1894253638) & frmMain.Session2.AllArticles.GetAltField(1)

                                    Thread.VolatileWrite(frmMain.MarginBottom, 0)
                                    If frmMain.Session2.Topics.GetAltField(14) <> String.Empty Then
                                        Thread.VolatileWrite(frmMain.MarginBottom, 1)
                                    End If
                                    Thread.VolatileWrite(frmMain.LineWeight, 1)

                                End If

                            End If
                        End If
                    End If

                Next

                larw.Close()
                tmpR.Close()
                larw3.Close()
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                ' If this re-sort fails, NeedsSort is set, so the next fetch sorts before it
                ' searches.
                Try
                    frmMain.Session2.PageArticles.Sorter.Clear()
                    frmMain.Session2.PageArticles.Sorter.AddKey(0, 10)
                    frmMain.Session2.PageArticles.Sorter.Invert()
                    frmMain.Session2.PageArticles.Sorter.Sort()
                Catch ex As Exception
                    frmMain.Session2.PageArticles.Cursors.NeedsSort = True
                End Try

                IsFetching = 0
                ' Field 12 adds up new items, with an empty value counting as 0: "4" plus three
                ' new rows becomes "7". The total is copied to the mirror topic with the same key.
                ' HasPendingUpdates is raised only when that mirror record is found.
                If el > 0 Then
                    Dim tk As Integer = 0

                    If frmMain.Session2.Topics.GetAltField(12) <> String.Empty Then
                        tk = CInt(frmMain.Session2.Topics.GetAltField(12))
                    End If

                    tk += el

                    frmMain.Session2.Topics.SetAltField(12, tk.ToString)

                    frmMain.Session2.TopicMirror.Cursors.ResetAlt()
                    If frmMain.Session2.TopicMirror.Cursors.FindAlt(topicKey) Then

                        frmMain.Session2.TopicMirror.SetAltField(12, frmMain.Session2.Topics.GetAltField(12))

                        Thread.VolatileWrite(HasPendingUpdates, 1)
                    End If
                End If

                frmMain.Session2.Topics.SetAltField(6, Now.ToString(StringTable.GetString(-1894268084)))

            Catch ex As Exception

            Finally
                larw = Nothing
                tmpR = Nothing
                larw3p = Nothing
                larw3 = Nothing
            End Try

        Catch ex As Exception
        Finally
            frmMain.Session2.Topics.SetAltField(6, Now.ToString(StringTable.GetString(-1894268084)))
            Thread.VolatileWrite(IsFetching, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Turns the page shown in firstTimer into a clipping. It takes a category name and possibly a
    ''' stored title from the active result tab, then reuses or creates the Clippings row for the
    ''' page URL. That row is filled with the URL, titles and the selected or collected text. An RTF
    ''' version and a plain-text version go to the clipboard, and the clippings are saved. On tab 3,
    ''' an existing clipping for the URL is overwritten only after the user confirms.
    ''' </summary>
    Friend Sub CaptureBrowserContent(ByVal firstTimer As WebBrowser)
        Try
            frmMain.Cursor = Cursors.WaitCursor
            If frmMain.ResultTabs().SelectedIndex = 1 Then
                ' The UI marks itself busy, then waits until the worker is idle. Finally clears
                ' the flag only if tab 1 is still selected. If the tab changes during the call,
                ' the worker clears the flag after its 10-second wait.
                Thread.VolatileWrite(IsUiBusy, 1)
                If Thread.VolatileRead(IsRefreshing) <> 0 Then
                    While Thread.VolatileRead(IsRefreshing) <> 0
                        Application.DoEvents()
                    End While
                End If
            End If

            Dim currDocumentTitleC As String = String.Empty
            Dim currDocumentTitle As String = String.Empty
            Dim currDocumentUrlc As String = String.Empty
            Dim lNom As String = StringTable.GetString(-1894262639)
            Dim deletelist As Boolean = False
            ' lNom starts as a default constant. Tab 0 replaces it with the selected category's
            ' field 1 and tab 1 with the selected group's field 1; tab 3 replaces it below with
            ' the selected source entry. Tabs 2 and 3 take no stored title.
            Select Case frmMain.ResultTabs().SelectedIndex
                Case 0
                    If frmMain.ResumeBox().GetGroupList().SelectedItems.Count > 0 Then
                        lNom = frmMain.ResumeBox().GetGroupList().SelectedItems(0).Text
                        frmMain.Session2.Categories.Cursors.Reset()
                        frmMain.Session2.Categories.Cursors.Find(lNom)
                        lNom = frmMain.Session2.Categories.GetValue(1)
                        frmMain.StatusLabel().Text = lNom
                    End If
                    If frmMain.LinkState.GetLinkList().SelectedItems.Count > 0 Then

                        currDocumentUrlc = frmMain.LinkState.GetLinkList().SelectedItems(0).Text
                        frmMain.Session2.Links.Cursors.Reset()
                        frmMain.Session2.Links.Cursors.Find(currDocumentUrlc)
                        ' On tab 0, the stored link is used only when its field 3 equals the
                        ' browser URL. The link then gets a constant in field 7. Every article
                        ' found under the link's field 6 whose field 2 equals that URL gets the
                        ' same constant in field 9.
                        If frmMain.Session2.Links.GetValue(3) = firstTimer.Url.ToString Then
                            currDocumentTitle = frmMain.Session2.Links.GetValue(3)
                            currDocumentTitleC = frmMain.Session2.Links.GetValue(2)
                            frmMain.Session2.Links.SetValue(7, StringTable.GetString(-1894315948))

                            frmMain.Session2.Articles.Cursors.Reset()
                            Do While frmMain.Session2.Articles.Cursors.FindNext(frmMain.Session2.Links.GetValue(6))
                                If frmMain.Session2.Articles.GetValue(2) = currDocumentTitle Then
                                    frmMain.Session2.Articles.SetValue(9, StringTable.GetString(-1894315948))
                                End If
                            Loop
                        End If

                    End If

                Case 1

                    If frmMain.RedirectBox().GetTopicList().SelectedItems.Count > 0 AndAlso frmMain.RedirectBox().GetGroupList().SelectedItems.Count > 0 Then
                        lNom = frmMain.RedirectBox().GetGroupList().SelectedItems(0).Text
                        frmMain.Session2.Groups.Cursors.Reset()
                        frmMain.Session2.Groups.Cursors.Find(lNom)
                        lNom = frmMain.Session2.Groups.GetValue(1)
                    End If
                    If frmMain.LinkState.GetLinkList().SelectedItems.Count > 0 Then

                        currDocumentUrlc = frmMain.LinkState.GetLinkList().SelectedItems(0).Text
                        frmMain.Session2.PageArticles.Cursors.Reset()
                        frmMain.Session2.PageArticles.Cursors.Find(currDocumentUrlc)

                        ' On tab 1, the titles come from whichever SelectedLinks record is
                        ' current; the PageArticles search does not change them.
                        currDocumentTitle = frmMain.Session2.SelectedLinks.GetValue(3)
                        currDocumentTitleC = frmMain.Session2.SelectedLinks.GetValue(2)

                    End If
                Case 2 'HTML

                Case 3 'clipboard
            End Select

            Dim businessclipboard As String = String.Empty
            Dim infulllist As Boolean
            ' A stored title is added to the clipboard text only when it differs from the browser
            ' title and the browser title does not simply extend it. Example: stored "News" and
            ' browser "News - Site" share the prefix, so nothing is added. A browser title that is
            ' no longer than the stored one, or that differs within its length, keeps the stored
            ' title.
            If currDocumentTitle = firstTimer.Url.ToString AndAlso currDocumentTitleC <> firstTimer.DocumentTitle Then
                infulllist = True
                If firstTimer.DocumentTitle.Length > currDocumentTitleC.Length Then
                    infulllist = False
                    For sec As Integer = 0 To currDocumentTitleC.Length - 1
                        If currDocumentTitleC.Substring(sec, 1) <> firstTimer.DocumentTitle.Substring(sec, 1) Then
                            infulllist = True
                            Exit For
                        End If
                    Next
                End If
                If infulllist Then
                    businessclipboard = currDocumentTitleC
                End If

            End If

            ' Clippings are sorted on field 2 with Invert and then searched for the URL. When it
            ' is found, that record stays selected, so the writes below overwrite it instead of
            ' adding a new one.
            frmMain.Session2.Clippings.Sorter.Clear()
            frmMain.Session2.Clippings.Sorter.AddKey(2, 20)
            frmMain.Session2.Clippings.Sorter.Invert()
            frmMain.Session2.Clippings.Sorter.Sort()

            Dim creat As Boolean = True

            For tg As Integer = 0 To frmMain.Session2.Clippings.GetCursor() - 1
                frmMain.Session2.Clippings.SelectRecord(tg)

                If frmMain.Session2.Clippings.GetValue(5) = firstTimer.Url.ToString Then
                    creat = False
                    Exit For
                End If
            Next
            If frmMain.ResultTabs().SelectedIndex = 3 Then
                If creat = False Then
                    frmMain.Cursor = Cursors.Arrow
                    ' On tab 3 the user confirms the overwrite. Answering No restores the sort on
                    ' field 0 and returns, and the Finally still resets the cursor.
                    If frmMain.Archive().ShowMessageCore(StringTable.GetString(-1894253664), StringTable.GetString(-1894253696), MessageBar.MessageButtons.YesNo, -1, -1, True) = MsgBoxResult.No Then
                        frmMain.Session2.Clippings.Sorter.Clear()
                        frmMain.Session2.Clippings.Sorter.AddKey(0, 10)
                        frmMain.Session2.Clippings.Sorter.Invert()
                        frmMain.Session2.Clippings.Sorter.Sort()

                        Return
                    Else
                        frmMain.Cursor = Cursors.WaitCursor
                    End If
                End If
                lNom = StringTable.GetString(-1894262639)
                If frmMain.GetLoadHost().GetSourceList().SelectedItems.Count > 0 Then
                    lNom = frmMain.GetLoadHost().GetSourceList().SelectedItems(0).Text
                End If

            End If
            ' A new clipping gets the next ItemCounter value and a constant in field 9. An
            ' existing clipping keeps both.
            If creat Then
                frmMain.Session2.Clippings.Counters.AddRow()
                ItemCounter += 1
                frmMain.Session2.Clippings.SetValue(0, ItemCounter.ToString)

                frmMain.Session2.Clippings.SetValue(9, StringTable.GetString(-1894297362))

            End If

            frmMain.IsLoaded = True
            frmMain.Session2.Clippings.SetValue(3, lNom)
            frmMain.Session2.Clippings.SetValue(1, frmMain.ResultTabs().SelectedIndex.ToString)
            frmMain.Session2.Clippings.SetValue(5, firstTimer.Url.ToString)
            frmMain.Session2.Clippings.SetValue(4, firstTimer.DocumentTitle)
            frmMain.Session2.Clippings.SetValue(7, firstTimer.DocumentTitle)
            frmMain.Session2.Clippings.SetValue(2, Now.ToString(StringTable.GetString(-1894268084)))

            Dim oHtmlDoc As mshtml.HTMLDocument = Nothing
            Dim SelectionBox As IHTMLSelectionObject = Nothing
            If Not firstTimer.Document Is Nothing Then
                oHtmlDoc = CType(firstTimer.Document.DomDocument, mshtml.HTMLDocument)
                SelectionBox = CType(oHtmlDoc, DispHTMLDocument).selection
            End If

            Dim txtrange As IHTMLTxtRange = Nothing
            Try

                If Not SelectionBox Is Nothing Then
                    txtrange = CType(SelectionBox.createRange(), IHTMLTxtRange)
                    If Not txtrange Is Nothing Then
                        frmMain.Session2.Clippings.SetValue(6, txtrange.text)
                    End If
                End If
            Catch
            End Try

            ' Text is collected from the page only when a selection object exists but yields no
            ' text, the highlight option is on and the browser's code option is enabled. The scan
            ' looks for the first element of either of two tag constants whose text starts with
            ' the first 25 characters of the title. Elements of a third tag constant after it are
            ' gathered and highlighted until the max-length box is exceeded. Without such a start
            ' element, the whole page is used with a fixed limit of 2000 characters.
            If Not SelectionBox Is Nothing And frmMain.GetExportService().GetHighlightCheck().Checked And frmMain.Browser.IsCodeEnabled() AndAlso (txtrange Is Nothing OrElse txtrange.text Is Nothing) Then

                Dim allElements As IHTMLElementCollection = CType(CType(oHtmlDoc, DispHTMLDocument).body.all, IHTMLElementCollection)
                Dim found As Boolean = False

                Dim soupix As String = String.Empty
                Dim Doctitle As String = firstTimer.Document.Title.ToUpper()
                If Doctitle.Length > 25 Then
                    Doctitle = Doctitle.Substring(0, 25)
                End If
                IsScanningDocument = True
                For Each htmlEle As mshtml.IHTMLElement In allElements

                    If Not found Then
                        If htmlEle.tagName.ToUpper = StringTable.GetString(-1894253785) Or htmlEle.tagName.ToUpper = StringTable.GetString(-1894253794) Then
                            If htmlEle.innerText <> String.Empty Then
                                If htmlEle.innerText.ToUpper.StartsWith(Doctitle) Then
                                    found = True
                                End If
                            End If
                        End If

                    ElseIf found Then
                        If htmlEle.tagName.ToUpper = StringTable.GetString(-1894297354) Then
                            soupix = soupix & htmlEle.innerText & StringTable.GetString(-1894301680)
                            If frmMain.GetExportService().GetSingleSpaceCheck().Checked = False Then
                                soupix &= StringTable.GetString(-1894301680)
                            End If
                            ' The length test comes after the text is added but before the
                            ' highlight, so the element that crosses the limit is in the text but
                            ' not highlighted. Example: with a limit of 500, an element that
                            ' brings the total to 520 stops the loop and keeps its markup.
                            If soupix.Length > frmMain.GetExportService().GetMaxLengthBox().Value Then
                                Exit For
                            End If
                            htmlEle.innerHTML = HighlightPrefix & htmlEle.innerText & HighlightSuffix

                        End If
                    End If

                Next

                If Not found Then
                    For Each htmlEle As mshtml.IHTMLElement In allElements
                        If htmlEle.tagName.ToUpper = StringTable.GetString(-1894297354) Then
                            soupix = soupix & htmlEle.innerText & StringTable.GetString(-1894301680)

                            If frmMain.GetExportService().GetSingleSpaceCheck().Checked = False Then
                                soupix &= StringTable.GetString(-1894301680)
                            End If
                            If soupix.Length > 2000 Then
                                Exit For
                            End If
                            htmlEle.innerHTML = HighlightPrefix & htmlEle.innerText & HighlightSuffix
                        End If
                    Next
                End If
                If soupix <> String.Empty Then
                    frmMain.Session2.Clippings.SetValue(6, soupix)
                End If
            End If

            frmMain.Session2.Clippings.SetValue(8, frmMain.Session2.Clippings.GetValue(6))

            ' Each of the three fonts contributes its family name, its size and two style markers.
            ' The markers are chosen from constants by its Italic and Bold bits.
            Dim ufont As String = frmMain.BaseFont.FontFamily.GetName(0)
            Dim kfont As String = IIf((frmMain.BaseFont.Style And FontStyle.Italic) > 0, StringTable.GetString(-1894310004), StringTable.GetString(-1894310010))
            Dim ldfont As Integer = CInt(frmMain.BaseFont.Size)
            Dim afont As String = IIf((frmMain.BaseFont.Style And FontStyle.Bold) > 0, StringTable.GetString(-1894309893), StringTable.GetString(-1894309902))

            Dim secondFont As String = frmMain.BoldFont.FontFamily.GetName(0)
            Dim eoffont As String = IIf((frmMain.BoldFont.Style And FontStyle.Italic) > 0, StringTable.GetString(-1894310004), StringTable.GetString(-1894310010))
            Dim DoState As Integer = CInt(frmMain.BoldFont.Size)
            Dim bboffont As String = IIf((frmMain.BoldFont.Style And FontStyle.Bold) > 0, StringTable.GetString(-1894309893), StringTable.GetString(-1894309902))

            Dim lioffont As String = frmMain.ItalicFont.FontFamily.GetName(0)
            Dim Counte As String = IIf((frmMain.ItalicFont.Style And FontStyle.Italic) > 0, StringTable.GetString(-1894310004), StringTable.GetString(-1894310010))
            Dim GDta As Integer = CInt(frmMain.ItalicFont.Size)
            Dim Dego As String = IIf((frmMain.ItalicFont.Style And FontStyle.Bold) > 0, StringTable.GetString(-1894309893), StringTable.GetString(-1894309902))

            Clipboard.Clear()
            Dim clipData As New DataObject

            Dim rtf As String = StringTable.GetString(-1894309916)

            rtf = rtf & StringTable.GetString(-1894310097) & ufont & StringTable.GetString(-1894310109)
            rtf = rtf & StringTable.GetString(-1894310118) & secondFont & StringTable.GetString(-1894310109)
            rtf = rtf & StringTable.GetString(-1894310130) & lioffont & StringTable.GetString(-1894310109)
            rtf &= StringTable.GetString(-1894310142)
            Dim sates As String = String.Empty

            ' RTF font sizes are given in half-points, so each size is doubled: a 10-point font is
            ' written as 20.
            rtf = rtf & StringTable.GetString(-1894310022) & (ldfont * 2).ToString & afont & kfont & StringTable.GetString(-1894310039)
            ' The RTF and plain-text versions are built side by side. Text values pass through
            ' EscapeRtf only in the RTF version.
            If businessclipboard <> String.Empty Then
                rtf = rtf & EscapeRtf(businessclipboard) & StringTable.GetString(-1894253807)
                sates = sates & businessclipboard & StringTable.GetString(-1894310058)
            End If
            rtf = rtf & EscapeRtf(frmMain.Session2.Clippings.GetValue(4)) & StringTable.GetString(-1894253824)
            sates = sates & frmMain.Session2.Clippings.GetValue(4) & StringTable.GetString(-1894310058)

            If frmMain.Session2.Clippings.GetValue(6) <> String.Empty Then

                rtf = rtf & StringTable.GetString(-1894310069) & (DoState * 2).ToString & bboffont & eoffont & StringTable.GetString(-1894310039)
                Dim glhj As String = EscapeRtf(frmMain.Session2.Clippings.GetValue(6))
                glhj = glhj.Replace(StringTable.GetString(-1894310301), StringTable.GetString(-1894311746))

                rtf &= glhj

                sates = sates & frmMain.Session2.Clippings.GetValue(6) & StringTable.GetString(-1894310058)

            End If

            rtf &= StringTable.GetString(-1894253712)

            rtf = rtf & StringTable.GetString(-1894311698) & EscapeRtf(frmMain.Session2.Clippings.GetValue(5)) & StringTable.GetString(-1894311739) & (GDta * 2).ToString & Dego & Counte & StringTable.GetString(-1894310039) & EscapeRtf(frmMain.Session2.Clippings.GetValue(5)) & StringTable.GetString(-1894255433)
            sates = sates & frmMain.Session2.Clippings.GetValue(5) & StringTable.GetString(-1894310058)

            clipData.SetData(DataFormats.Rtf, rtf)

            clipData.SetData(DataFormats.Text, sates)

            ' Passing True keeps the data on the clipboard after the application exits.
            Clipboard.SetDataObject(clipData, True)

            If frmMain.LinkState.GetLinkList().SelectedItems.Count > 0 Then
                frmMain.LinkState.GetLinkList().Invalidate(frmMain.LinkState.GetLinkList().SelectedItems.Item(0).Bounds)
            End If

            frmMain.StatusLabel().Text = frmMain.Session2.Clippings.GetValue(4) & StringTable.GetString(-1894255449)
            ' The clippings are saved on every capture. On tab 3, the list is then re-sorted on
            ' field 0 and its entries cleared before RefreshLayout runs.
            frmMain.Session2.SaveClippings()

            If frmMain.ResultTabs().SelectedIndex = 3 Then
                frmMain.Session2.Clippings.Sorter.Clear()
                frmMain.Session2.Clippings.Sorter.AddKey(0, 10)
                frmMain.Session2.Clippings.Sorter.Invert()
                frmMain.Session2.Clippings.Sorter.Sort()

                frmMain.GetLoadHost().GetEntryList().Items.Clear()
                frmMain.RefreshLayout()

                Application.DoEvents()
            End If

        Catch ex As Exception
        Finally
            If frmMain.ResultTabs().SelectedIndex = 1 Then
                Thread.VolatileWrite(IsUiBusy, 0)
            End If
            frmMain.Cursor = Cursors.Arrow
        End Try
    End Sub

#End Region

#Region "Other Names"

    ' The panels reach this class's members under their own names; each one below hands on to the
    ' member that does the work.

    Friend Function IsAllowed(ByVal URl As String) As Boolean
        Return CheckPageForUpdate(URl)
    End Function

    Friend Function Manage_URL_E(ByVal URl As String) As Boolean
        Return CheckPageForUpdate(URl)
    End Function

    Friend Function ParseHtml(ByVal html As String, ByVal fromBrowser As Boolean) As Boolean
        Return LoadPageList(html, fromBrowser)
    End Function

    Friend Function ShowSource(ByVal html As String, ByVal fromBrowser As Boolean) As Boolean
        Return LoadPageList(html, fromBrowser)
    End Function

    Friend Sub LoadEntry(ByVal Name As String, ByVal forceRefresh As Boolean)
        RebuildItemList(Name, forceRefresh)
    End Sub

    Friend Sub Navigate(ByVal Name As String, ByVal forceRefresh As Boolean)
        RebuildItemList(Name, forceRefresh)
    End Sub

    ' The article editor saves the bookmark (item and topic) lists before its view navigates
    ' away.
    Friend Sub Save()
        frmMain.Session2.SaveTopics()
    End Sub

    ' The filter panel sets this before it reloads the list, so the load applies the text filter.
    Friend Property Navigating() As Boolean
        Get
            Return IsTreeMode
        End Get
        Set(ByVal value As Boolean)
            IsTreeMode = value
        End Set
    End Property

    ' The main form's layout reset rebuilds the bookmark views through the cache manager.
    Friend Sub LoadBookmarks()
        frmMain.Session2.LoadBookmarks()
    End Sub

    ''' <summary>
    ''' Only stops the active browser's navigation, exactly as ResetStopWatchCounter does.
    ''' </summary>
    Friend Sub Gwf_StartTimer()
        StopBrowserNavigation()
    End Sub

    Friend Sub ResetStopWatchCounter()
        StopBrowserNavigation()
    End Sub

    Friend Property CurrentId() As Integer
        Get
            ' Reads PendingRowIndex, whose initial value is -1.
            Return PendingRowIndex
        End Get
        Set(ByVal value As Integer)
            PendingRowIndex = value
        End Set
    End Property

    ' After a bookmark page is parsed or an entry loaded, the link list shows the rows again.
    Friend Sub UpdateView()
        ' Exceptions are swallowed here, including the one raised while LinkKeys is still Nothing
        ' before the first load.
        Try
            frmMain.Session2.LinkKeys.Buffers.Refresh()
            frmMain.Session2.LinkKeys.Buffers.GetListView().Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ' Set by CaptureBrowserContent when a clipping is taken; the history view clears it.
    Friend Property IsLoaded() As Boolean
        Get
            Return frmMain.IsLoaded
        End Get
        Set(ByVal value As Boolean)
            frmMain.IsLoaded = value
        End Set
    End Property

    ' The read list opens an entry's page only when the site allows it; otherwise a notice shows.
    Friend Function DetectOfflinePlaceholderPage(ByVal URl As String) As Boolean
        Return CheckPageForUpdate(URl)
    End Function

    ' Before a selected mail is written into the preview, a pending navigation is stopped.
    Friend Sub LoadEmail()
        StopBrowserNavigation()
    End Sub

    ' While the alert worker fetches a topic page, a repeat click on a link does not open it.
    Friend ReadOnly Property RefreshRunning() As Boolean
        Get
            ' The flag is read with VolatileRead because the worker thread writes it. It reads 1
            ' only while the worker is between raising and dropping it around a check and fetch.
            Return Thread.VolatileRead(IsRefreshing) = 1
        End Get
    End Property

#End Region
End Class
