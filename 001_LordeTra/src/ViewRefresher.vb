''' <summary>
''' Rebuilds and fills the main form's RightListView from the session stores in one of two layouts,
''' chosen by rd.PreviousView: Internal turns FolderList paths into a tree of path segments, and
''' ExtImagesAll turns DateGroupList values into year, month and day rows. Both rebuilds run one
''' chain: records are copied into a history store (LinkHistory or LinkHistoryAlt) and turned into
''' positioned rows in LinkIndex or LinkIndexAlt. A fill method then makes ListViewItems from those
''' rows and rebuilds _listState.ItemStates and ItemIndents with one entry per item. The stores are
''' cursor based, so every loop selects a record with SelectRecord before reading or writing fields.
''' SyncSelection, SelectCurrentItem and SelectItemsByText then set a selection on the built rows
''' and index ItemStates by item Index, so they depend on a fill having run first. Every method but
''' Reload catches and discards all exceptions, so a failing step ends only the method it is in.
''' </summary>
Friend NotInheritable Class ViewRefresher

    ''' <summary>
    ''' The owning form, whose session stores, RightListView and _listState every method reads and
    ''' changes; with Nothing here every other method fails on its first access and returns through
    ''' its catch.
    ''' </summary>
    Private rd As LordeTra.frmMain

    ''' <summary>
    ''' Only stores the owner; no store or control is touched until a rebuild or fill method is
    ''' called.
    ''' </summary>
    Sub New(ByVal owner As LordeTra.frmMain)
        Try
            rd = owner
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Picks the rebuild by rd.PreviousView: Internal uses RebuildListView, ExtImagesAll uses
    ''' RebuildTreeView, and any other view leaves the list as it is. SaveMatches is passed through
    ''' unchanged.
    ''' </summary>
    Friend Sub RebuildForCurrentView(ByVal SaveMatches As Boolean)
        Try
            Select Case rd.PreviousView
                Case AppSettings.ViewMode.Internal : RebuildListView(SaveMatches)
                Case AppSettings.ViewMode.ExtImagesAll : RebuildTreeView(SaveMatches)
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same as RebuildForCurrentView; it has no catch of its own, but the method it calls discards
    ''' its exceptions.
    ''' </summary>
    Friend Sub Reload(ByVal SaveMatches As Boolean)
        RebuildForCurrentView(SaveMatches)
    End Sub

#Region "View"

#Region "Fill LV's"

    ''' <summary>
    ''' With SaveMatches True only the FileList sort and the message pumping run, and the list keeps its
    ''' rows.
    ''' </summary>
    Friend Sub RebuildTreeView(ByVal SaveMatches As Boolean)
        ' lastMonth, dayParts, groupStart, monthText, dayIndex and savedRecord carry state from
        ' one iteration of the month-grouping loop below to the next.
        Dim htDone_AllImgs As Hashtable
        Dim lastMonth As String
        Dim dayParts As ArrayList
        Dim dayRows As ArrayList
        Dim groupStart As Integer
        Dim monthText As String
        Dim dayIndex As Integer
        Dim savedRecord As Integer
        Try
            ' The scan is stopped before any store is sorted or cleared; RebuildListView does the
            ' same as its first step.
            rd.ScanWorker.StopScan()

            ' Each sort in this file uses the same four calls in this order: Reset, AddColumn with
            ' a field and a limit, ExportColumns, BuildFromWidths. Here FileList is sorted on
            ' field 5 for both SaveMatches values; the False branch sorts it again on field 7 at
            ' its end.
            rd.Session2.FileList.Sorter.Reset()
            rd.Session2.FileList.Sorter.AddColumn(5, AppSettings.ResourceLimit07)
            rd.Session2.FileList.Sorter.ExportColumns()
            rd.Session2.FileList.Sorter.BuildFromWidths()

            If SaveMatches = False Then

                ' Rows are cleared before the stores are rebuilt; the fill at the end adds the new
                ' rows back in one AddRange.
                rd.RightListView.Items.Clear()

                ' DateGroupList is sorted on field 1, so the copy loop below appends
                ' LinkHistoryAlt rows in that order.
                rd.Session2.DateGroupList.Sorter.Reset()
                rd.Session2.DateGroupList.Sorter.AddColumn(1, AppSettings.ResourceLimit03)
                rd.Session2.DateGroupList.Sorter.ExportColumns()
                rd.Session2.DateGroupList.Sorter.BuildFromWidths()

                ' The image list stays detached while the rows are rebuilt; FillItemsFromStore
                ' attaches rd._listState.DirImageList() again after BuildFolderEntries has
                ' refilled it.
                rd.RightListView.SmallImageList = Nothing

                ' htDone_AllImgs collects RecentList field 4 values from records whose field 0 is
                ' 12; the copy loop below leaves out any DateGroupList value found here.
                htDone_AllImgs = New Hashtable()

                For i As Integer = 0 To rd.Session2.RecentList.GetCursor() - 1
                    rd.Session2.RecentList.SelectRecord(i)
                    ' A value is kept only when no later RecentList record, of any type, has the
                    ' same field 4, so each key reaches Add once and Add never meets a duplicate.
                    ' Example: records (12, a), (3, a), (12, b) keep only b, because record 1
                    ' repeats a. CDbl throws on a non-numeric field 0, and the catch then ends the
                    ' whole rebuild.
                    If CDbl(rd.Session2.RecentList.GetValue(0)) = 12 Then
                        Dim LazyImage As String = rd.Session2.RecentList.GetValue(4)
                        For iLzy As Integer = i + 1 To rd.Session2.RecentList.GetCursor() - 1
                            ' The inner scan moves the store's selection; SelectRecord(i) at the
                            ' top of the outer loop selects the right record again before the next
                            ' read.
                            rd.Session2.RecentList.SelectRecord(iLzy)
                            If rd.Session2.RecentList.GetValue(4) = LazyImage Then LazyImage = String.Empty
                        Next
                        If LazyImage <> String.Empty Then htDone_AllImgs.Add(LazyImage, LazyImage)
                    End If
                Next

                ' LinkHistoryAlt is emptied, so afterwards it holds only the rows copied below.
                rd.Session2.LinkHistoryAlt.Counters.ResetRows(False)

                ' Values are not checked against each other, so a text value that appears in
                ' several DateGroupList records is appended once for each of them. Field 2 is
                ' compared as text with "12", and those records are skipped.
                For kst As Integer = 0 To rd.Session2.DateGroupList.GetCursor() - 1
                    rd.Session2.DateGroupList.SelectRecord(kst)
                    If rd.Session2.DateGroupList.GetValue(2) <> 12.ToString Then
                        Dim cvb As String = rd.Session2.DateGroupList.GetValue(1)
                        Dim cvb2 As String = rd.Session2.DateGroupList.GetValue(1)
                        ' Numeric field 1 values are skipped. Only text values not already in
                        ' htDone_AllImgs are copied into LinkHistoryAlt, with the same value in both fields.
                        ' TryParse also overwrites rd.RowCount.
                        If Integer.TryParse(cvb2, rd.RowCount) Then
                        Else
                            If htDone_AllImgs.ContainsKey(cvb) = False Then
                                rd.Session2.LinkHistoryAlt.Counters.AppendRowFromCurrent()
                                rd.Session2.LinkHistoryAlt.SetValue(0, rd.Session2.DateGroupList.GetValue(1))
                                rd.Session2.LinkHistoryAlt.SetValue(1, rd.Session2.DateGroupList.GetValue(1))
                            End If
                        End If
                    End If
                Next

                ' LinkHistoryAlt is sorted on field 1 before the grouping loop, which treats
                ' neighbouring records that share characters 0 to 6 of field 1 as one month.
                rd.Session2.LinkHistoryAlt.Sorter.Reset()
                rd.Session2.LinkHistoryAlt.Sorter.AddColumn(1, AppSettings.ResourceLimit03)
                rd.Session2.LinkHistoryAlt.Sorter.ExportColumns()
                rd.Session2.LinkHistoryAlt.Sorter.BuildFromWidths()

                ' The grouping loop walks LinkHistoryAlt from the last record down to index -1 and
                ' passes over records whose field 1 has two characters or fewer. dayParts holds
                ' characters 8 and 9 of each record in the current run in walk order, and
                ' groupStart is the highest index of that run.
                lastMonth = String.Empty
                dayParts = New ArrayList()
                dayRows = New ArrayList()
                groupStart = 0

                ' r = -1 is one pass past the first record: monthText stays empty there, and the
                ' Or below forces the last run to be flushed before Exit For.
                For r As Integer = rd.Session2.LinkHistoryAlt.GetCursor() - 1 To -1 Step -1
                    rd.Session2.LinkHistoryAlt.SelectRecord(r)
                    If rd.Session2.LinkHistoryAlt.GetField(1).Length > 2 Then
                        monthText = String.Empty
                        If r > -1 Then
                            ' Substring(0, 7) throws when field 1 has three to six characters, and
                            ' Substring(8, 2) below throws when it has fewer than ten; either one
                            ' ends the method through the catch.
                            monthText = rd.Session2.LinkHistoryAlt.GetField(1).Substring(0, 7)
                        End If
                        If monthText <> lastMonth Or r = -1 Then
                            ' Runs of one record are left as they are. For longer runs the day
                            ' parts are sorted and handed out from groupStart downward, so the
                            ' highest index gets the smallest day. Example: a run at indexes 5, 4,
                            ' 3 with day parts 30, 02, 17 collected in that order sorts to 02, 17,
                            ' 30, and records 5, 4 and 3 receive them in turn.
                            If dayParts.Count > 1 Then
                                dayParts.Sort()
                                ' The rewrite loop moves the selection, so the current record is
                                ' saved here and selected again afterwards; the Add calls below
                                ' read that record's field 1 to start the next run.
                                savedRecord = rd.Session2.LinkHistoryAlt.GetRecordIndex()
                                dayIndex = 0
                                For k As Integer = groupStart To r + 1 Step -1
                                    rd.Session2.LinkHistoryAlt.SelectRecord(k)
                                    ' Stops when SelectRecord finds no record at index k.
                                    If rd.Session2.LinkHistoryAlt.GetRecordIndex() < 0 Then Exit For
                                    lastMonth = rd.Session2.LinkHistoryAlt.GetField(1).Substring(0, 7)
                                    ' Fields 0 and 1 both get the month part, a StringTable string
                                    ' and the reassigned day part; lastMonth is read from the
                                    ' record itself, which holds the same month as the run.
                                    rd.Session2.LinkHistoryAlt.SetField(0, lastMonth & StringTable.GetString(-1894315472) & dayParts(dayIndex))
                                    rd.Session2.LinkHistoryAlt.SetField(1, lastMonth & StringTable.GetString(-1894315472) & dayParts(dayIndex))
                                    dayIndex = dayIndex + 1
                                Next
                                rd.Session2.LinkHistoryAlt.SelectRecord(savedRecord)
                            End If
                            ' The run state is reset so the current record starts a new run with
                            ' itself as groupStart.
                            dayParts.Clear()
                            dayRows.Clear()
                            lastMonth = monthText
                            groupStart = r
                            If r = -1 Then Exit For
                        End If
                        dayParts.Add(rd.Session2.LinkHistoryAlt.GetValue(1).Substring(8, 2))
                        dayRows.Add(rd.Session2.LinkHistoryAlt.GetValue(1))
                    End If
                Next

                ' The rewrite changed field 1 values, so LinkHistoryAlt is sorted on field 1 again
                ' before BuildFolderEntries walks it.
                rd.Session2.LinkHistoryAlt.Sorter.Reset()
                rd.Session2.LinkHistoryAlt.Sorter.AddColumn(1, AppSettings.ResourceLimit03)
                rd.Session2.LinkHistoryAlt.Sorter.ExportColumns()
                rd.Session2.LinkHistoryAlt.Sorter.BuildFromWidths()

                ' BuildFolderEntries must run first because it fills LinkIndexAlt and
                ' DirImageList, which FillItemsFromStore reads. The "-1" argument makes the fill
                ' replace every row instead of updating one in place.
                BuildFolderEntries()
                FillItemsFromStore(False, CStr(-1))

                ' LinkIndexAlt is sorted after the fill, so this sort does not change the rows
                ' just added to the list.
                rd.Session2.LinkIndexAlt.Sorter.Reset()
                rd.Session2.LinkIndexAlt.Sorter.AddColumn(1, AppSettings.ResourceLimit03)
                rd.Session2.LinkIndexAlt.Sorter.ExportColumns()
                rd.Session2.LinkIndexAlt.Sorter.BuildFromWidths()

                ' FileList is sorted again, now on field 7, and is left in that order when the
                ' False branch ends.
                rd.Session2.FileList.Sorter.Reset()
                rd.Session2.FileList.Sorter.AddColumn(7, AppSettings.ResourceLimit03)
                rd.Session2.FileList.Sorter.ExportColumns()
                rd.Session2.FileList.Sorter.BuildFromWidths()

                ' The fill rebuilt ItemStates with one entry per added row, so item indexes index it
                ' directly.
                If rd.RightListView.Items.Count > 0 Then
                    For m As Integer = 0 To rd.RightListView.Items.Count - 1
                        ' Subitem 2, which the fill set from field 2 of each row, is overwritten
                        ' with "1" for every row.
                        rd.RightListView.Items(m).SubItems(2).Text = CStr(1)
                        rd._listState.ItemStates(rd.RightListView.Items(m).Index) = AppSettings.ItemState.Initial
                    Next
                    ' Runs only when at least one row exists.
                    rd._listState.Select()
                End If
            End If
            ' Pending window messages are processed here, before control returns to the caller.
            Application.DoEvents()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns LinkHistoryAlt records into LinkIndexAlt rows with year, month and day headers, each holding a position in
    ''' field 3.
    ''' </summary>
    Friend Sub BuildFolderEntries()
        ' ipt is the position written to field 3 of each new row. It starts at 100, is set to 0 or
        ' 1 by a record whose field 1 is "0" or "1", and goes up by one after each header and day
        ' row.
        Dim LazyBmp As Drawing.Bitmap
        Dim NewTitle As String
        Dim NewTitleBefore As String
        Dim ipt As Integer
        Try
            ipt = 100
            rd.Session2.LinkIndexAlt.Counters.ResetRows(False)
            NewTitle = String.Empty
            NewTitleBefore = String.Empty
            ' Walks LinkHistoryAlt from the last record to the first, so rows reach LinkIndexAlt
            ' in that reverse order. Example: with ipt at 100, a first day record of a new year
            ' and month adds a year header with 100, a month header with 101 and a day row with
            ' 102. A later record with field 1 "0" adds a row with 0, and the next row appended
            ' after it also gets 0, since that branch does not advance ipt.
            For i As Integer = rd.Session2.LinkHistoryAlt.GetCursor() - 1 To 0 Step -1

                rd.Session2.LinkHistoryAlt.SelectRecord(i)

                Dim V As String = rd.Session2.LinkHistoryAlt.GetValue(1)

                ' Records with field 1 "0" or "1" copy field 0 into field 2 and, after an "e"
                ' prefix, into field 0; they add no year or month header and leave NewTitleBefore
                ' and NewTitle as they were.
                If V = CStr(0) Then
                    rd.Session2.LinkIndexAlt.Counters.AppendRowFromCurrent()
                    ipt = 0
                    rd.Session2.LinkIndexAlt.SetValue(3, ipt.ToString(StringTable.GetString(-1894287452))) 'startpos
                    rd.Session2.LinkIndexAlt.SetValue(2, rd.Session2.LinkHistoryAlt.GetValue(0))
                    rd.Session2.LinkIndexAlt.SetValue(1, CStr(0))
                    rd.Session2.LinkIndexAlt.SetValue(0, "e" & rd.Session2.LinkHistoryAlt.GetValue(0))
                ElseIf V = CStr(1) Then
                    rd.Session2.LinkIndexAlt.Counters.AppendRowFromCurrent()
                    ipt = 1
                    rd.Session2.LinkIndexAlt.SetValue(3, ipt.ToString(StringTable.GetString(-1894287452))) 'startpos
                    rd.Session2.LinkIndexAlt.SetValue(2, rd.Session2.LinkHistoryAlt.GetValue(0))
                    rd.Session2.LinkIndexAlt.SetValue(1, CStr(1))
                    rd.Session2.LinkIndexAlt.SetValue(0, "e" & rd.Session2.LinkHistoryAlt.GetValue(0))
                Else
                    ' A year header is added when characters 0 to 3 of field 0 differ from the
                    ' last day record's. Header rows get field 1 "-2", which FillItemsFromStore
                    ' shows with image "2", and no field 2.
                    If NewTitleBefore <> rd.Session2.LinkHistoryAlt.GetValue(0).Substring(0, 4) Then
                        rd.Session2.LinkIndexAlt.Counters.AppendRowFromCurrent()
                        rd.Session2.LinkIndexAlt.SetValue(3, ipt.ToString(StringTable.GetString(-1894287452)))
                        ipt = ipt + 1
                        rd.Session2.LinkIndexAlt.SetValue(1, CStr(-2))
                        rd.Session2.LinkIndexAlt.SetValue(0, "c" & rd.Session2.LinkHistoryAlt.GetValue(0).Substring(0, 4))
                        NewTitleBefore = rd.Session2.LinkHistoryAlt.GetValue(0).Substring(0, 4)
                    End If

                    ' The month test compares characters 5 and 6 only, so after a year header a
                    ' month header follows only when those characters also differ from the last
                    ' day record's. CDate parses characters 0 to 6 with the current culture and
                    ' "MMMM" gives the month name in that culture; a value CDate cannot parse ends
                    ' the method through the catch.
                    If NewTitle <> rd.Session2.LinkHistoryAlt.GetValue(0).Substring(5, 2) Then
                        rd.Session2.LinkIndexAlt.Counters.AppendRowFromCurrent()
                        rd.Session2.LinkIndexAlt.SetValue(3, ipt.ToString(StringTable.GetString(-1894287452)))
                        ipt = ipt + 1
                        rd.Session2.LinkIndexAlt.SetValue(1, CStr(-2))
                        rd.Session2.LinkIndexAlt.SetValue(0, "d" & CDate(rd.Session2.LinkHistoryAlt.GetValue(0).Substring(0, 7)).ToString("MMMM"))
                        NewTitle = rd.Session2.LinkHistoryAlt.GetValue(0).Substring(5, 2)
                    End If

                    ' Each day record adds one row holding the record's field 0 in field 2 and its
                    ' field 1 in field 1; its label is field 0 parsed as a date and formatted as
                    ' day number and month name.
                    rd.Session2.LinkIndexAlt.Counters.AppendRowFromCurrent()
                    rd.Session2.LinkIndexAlt.SetValue(3, ipt.ToString(StringTable.GetString(-1894287452)))
                    ' The position is also written back into LinkHistoryAlt field 3, so the source day record
                    ' and its list row share the number.
                    rd.Session2.LinkHistoryAlt.SetValue(3, ipt.ToString(StringTable.GetString(-1894287452))) 'startpos
                    ipt = ipt + 1
                    rd.Session2.LinkIndexAlt.SetValue(2, rd.Session2.LinkHistoryAlt.GetValue(0))
                    rd.Session2.LinkIndexAlt.SetValue(1, rd.Session2.LinkHistoryAlt.GetValue(1))
                    rd.Session2.LinkIndexAlt.SetValue(0, "b" & CDate(rd.Session2.LinkHistoryAlt.GetValue(0)).ToString("d MMMM"))
                End If
            Next

            ' DirImageList is cleared and refilled with the keys "0", "1" and "2", the same keys
            ' the fill methods put into ImageKey; BuildGroupedEntries refills it the same way. The
            ' image size is set before the bitmaps are added.
            rd._listState.DirImageList().Images.Clear()
            LazyBmp = ImageResources.GetBitmapResource54()
            rd._listState.DirImageList().ImageSize = New System.Drawing.Size(16, 13)

            rd._listState.DirImageList().Images.Add(CStr(0), LazyBmp)

            LazyBmp = ImageResources.GetBitmapResource76()
            rd._listState.DirImageList().Images.Add(CStr(1), LazyBmp)

            LazyBmp = ImageResources.GetBitmapResource75()
            rd._listState.DirImageList().Images.Add(CStr(2), LazyBmp)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With SaveMatches True the stores and list rows are kept, and only the FolderList sort runs.
    ''' </summary>
    Friend Sub RebuildListView(ByVal SaveMatches As Boolean)
        Try
            ' Stops the scan before the stores are changed, as RebuildTreeView also does.
            rd.ScanWorker.StopScan()

            ' LinkHistory's rows are cleared and reset here only when SaveMatches is False.
            If SaveMatches = False Then
                rd.Session2.LinkHistory.Counters.ClearRows()
                rd.Session2.LinkIndex.Counters.AppendRowFromCurrent()
                rd.Session2.LinkHistory.Counters.ResetRows(False)
            End If
            Application.DoEvents()

            ' FolderList is sorted on field 2 for both SaveMatches values; the copy loop below
            ' appends LinkHistory rows in this order, and BuildGroupedEntries later sorts
            ' LinkHistory again on field 0.
            rd.Session2.FolderList.Sorter.Reset()
            rd.Session2.FolderList.Sorter.AddColumn(2, AppSettings.ResourceLimit02)
            rd.Session2.FolderList.Sorter.ExportColumns()
            rd.Session2.FolderList.Sorter.BuildFromWidths()

            rd.RightListView.Visible = True

            If SaveMatches = False Then
                ' LinkHistory's buffers are bound to the list; its GetItemCount later decides
                ' whether row states are reset.
                rd.Session2.LinkHistory.Buffers.Bind(rd.RightListView)
                rd.RightListView.SmallImageList = Nothing
                rd.Session2.LinkHistory.Counters.ResetRows(False)

                ' Copies each FolderList record whose field 3 is not "-1". The new row's field 0
                ' takes FolderList field 1, or field 0 when that is not empty, and is then passed
                ' through ConvertLinkPrefix.
                For i As Integer = 0 To rd.Session2.FolderList.GetCursor() - 1
                    rd.Session2.FolderList.SelectRecord(i)
                    If rd.Session2.FolderList.GetValue(3) <> (-1).ToString Then
                        rd.Session2.LinkHistory.Counters.AppendRowFromCurrent()
                        ' CopyMatchingColumns fills the new row from the current FolderList record
                        ' before field 0 is overwritten below.
                        rd.Session2.LinkHistory.Counters.CopyMatchingColumns(rd.Session2.FolderList)
                        rd.Session2.LinkHistory.SetValue(0, rd.Session2.FolderList.GetValue(1))
                        If rd.Session2.FolderList.GetValue(0) <> String.Empty Then
                            rd.Session2.LinkHistory.SetValue(0, rd.Session2.FolderList.GetValue(0))
                        End If
                        Dim LazyImage As String = String.Empty
                        LazyImage = MainWindowHelper.ConvertLinkPrefix(rd.Session2.LinkHistory.GetValue(0))
                        rd.Session2.LinkHistory.SetValue(0, LazyImage)
                    End If
                Next

                ' The order matters: BuildGroupedEntries creates the LinkIndex rows, NormalizeItemStates
                ' rewrites their states, and the fill reads them.
                BuildGroupedEntries()
                ' NormalizeItemStates turns the empty field 1 values that BuildGroupedEntries
                ' leaves on intermediate path rows into -4 before working out the final values.
                NormalizeItemStates()
                ' FillItemsForView dispatches on PreviousView, so this reaches
                ' FillItemsFromPathList when the view is Internal, as it is when
                ' RebuildForCurrentView chose this method.
                FillItemsForView(False, CStr(-1))

                ' States are reset only when GetItemCount reports a count above zero.
                If rd.Session2.LinkHistory.Buffers.GetItemCount() > 0 Then
                    ' Every built row gets subitem 2 "1" and state Initial; subitem 2 had held
                    ' field 2 of its LinkIndex row.
                    For j As Integer = 0 To rd.RightListView.Items.Count - 1
                        rd.RightListView.Items(j).SubItems(2).Text = CStr(1)
                        rd._listState.ItemStates(rd.RightListView.Items(j).Index) = AppSettings.ItemState.Initial
                    Next
                    rd._listState.Select()
                End If
            End If
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "UpdateText"

    ''' <summary>
    ''' Selects the row matching CurrentFolder in Internal view or LastWriteDate in ExtImagesAll view. When CurrentFolder is
    ''' empty, a pending selection is restored instead.
    ''' </summary>
    Friend Sub SyncSelection()
        Dim sStrCleaned As String
        Dim foundName As String
        Dim sStrCleanedFound As String
        Dim selectedText As String
        Try
            ' A non-empty CurrentFolder is looked up in the view's own side list; an empty one
            ' falls through to restoring a pending selection on the right list.
            If rd.Session2.CurrentFolder <> String.Empty Then
                Select Case rd.PreviousView
                    Case AppSettings.ViewMode.Internal
                        If rd.Queue().SavedSelection > -1 Then

                            ' The folder is compared in upper case with one trailing backslash
                            ' removed, so FolderList field 1 has to hold the same path without a
                            ' trailing backslash for a match.
                            sStrCleaned = MainWindowHelper.ApplyLinkPrefix(rd.Session2.CurrentFolder).ToUpper

                            If sStrCleaned.Substring(sStrCleaned.Length - 1, 1) = "\" Then
                                sStrCleaned = sStrCleaned.Substring(0, sStrCleaned.Length - 1)
                            End If

                            foundName = String.Empty
                            ' FolderList records are read by the queue list's item indexes, so they must
                            ' keep the same order and count as those items.
                            For i As Integer = 0 To rd.Queue().DirListView().Items.Count - 1
                                rd.Session2.FolderList.SelectRecord(i)
                                sStrCleanedFound = rd.Session2.FolderList.GetValue(1).ToUpper
                                If sStrCleaned = sStrCleanedFound Then
                                    ' FolderList field 2 is the text then matched against subitem
                                    ' 1 of the side list's items.
                                    foundName = rd.Session2.FolderList.GetValue(2)
                                    Exit For
                                End If
                            Next

                            If foundName <> String.Empty Then
                                For j As Integer = 0 To rd.Queue().DirListView().Items.Count - 1
                                    If rd.Queue().DirListView().Items(j).SubItems(1).Text = foundName Then
                                        rd.Queue().DirListView().Items(j).Selected = True
                                        ' The queue's PreviousIndex and SavedSelection both become
                                        ' j. SelectCurrentItem then works on RightListView through
                                        ' rd._listState, not on these queue values.
                                        rd.Queue().PreviousIndex = j
                                        rd.Queue().SavedSelection = j
                                        SelectCurrentItem()
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                    Case AppSettings.ViewMode.ExtImagesAll
                        ' LastWriteDate is matched against subitem 1 of the PreviewProgress list.
                        ' Unlike the Internal branch, SavedSelection is cleared on a match and
                        ' SelectCurrentItem is not called.
                        If rd.PreviewProgress().SavedSelection > -1 Then
                            For k As Integer = 0 To rd.PreviewProgress().DirListView().Items.Count - 1
                                selectedText = rd.PreviewProgress().DirListView().Items(k).SubItems(1).Text
                                If rd.Session2.LastWriteDate = selectedText Then
                                    rd.PreviewProgress().DirListView().Items(k).Selected = True
                                    rd.PreviewProgress().PreviousIndex = k
                                    rd.PreviewProgress().SavedSelection = -1
                                    Exit For
                                End If
                            Next
                            ' LastRun is updated whenever LastWriteDate is not empty, whether or
                            ' not a row matched.
                            If rd.Session2.LastWriteDate <> String.Empty Then
                                ' CDate throws when LastWriteDate is not a date string, and the catch then
                                ' ends the method.
                                rd.LastRun = CDate(rd.Session2.LastWriteDate)
                            End If
                        End If
                End Select
            ElseIf rd.RightListView.Items.Count > 0 Then
                ' With no current folder, a pending selection on the right list is restored
                ' through SelectCurrentItem, which reads rd._listState rather than the side list's
                ' SavedSelection tested here.
                Select Case rd.PreviousView
                    Case AppSettings.ViewMode.Internal
                        If rd.Queue().SavedSelection > -1 Then
                            If rd.RightListView.Items.Count > 0 Then
                                SelectCurrentItem()
                            End If
                            ' SavedSelection is cleared after use, so a pending selection is restored only
                            ' once.
                            rd.Queue().SavedSelection = -1
                        End If
                    Case AppSettings.ViewMode.ExtImagesAll
                        If rd.PreviewProgress().SavedSelection > -1 Then
                            If rd.RightListView.Items.Count > 0 Then
                                SelectCurrentItem()
                            End If
                            rd.PreviewProgress().SavedSelection = -1
                        End If
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns the LinkHistory paths into LinkIndex tree rows: a header for each change of the first two
    ''' characters, then one row per path segment not shared with the previous path.
    ''' </summary>
    Friend Sub BuildGroupedEntries()
        ' MatchesInLib holds the segments of the previous path that the current path may share;
        ' lCount is the running position written to field 3 of each new LinkIndex row.
        Dim NewTitle As String
        Dim LazyBmp As Drawing.Bitmap
        Dim MatchesInLib As ArrayList
        Dim newMatchesInLib As ArrayList
        Dim lCount As Integer
        Dim LazyImage As String
        Dim aaa() As String
        Dim usrct As String
        Dim da2 As String
        Dim isNew As Boolean
        Dim compare1 As String
        Dim BkLink As String
        Try
            NewTitle = String.Empty
            MatchesInLib = New ArrayList()
            lCount = 0

            ' LinkIndex is emptied, so it holds only the rows built from LinkHistory in this call.
            rd.Session2.LinkIndex.Counters.ClearRows()

            ' LinkHistory is sorted on field 0 before the walk; the segment comparison below looks
            ' only at the previous path, so paths sharing leading segments need to be next to each
            ' other to share rows.
            rd.Session2.LinkHistory.Sorter.Reset()
            rd.Session2.LinkHistory.Sorter.AddColumn(0, AppSettings.ResourceLimit05)
            rd.Session2.LinkHistory.Sorter.ExportColumns()
            rd.Session2.LinkHistory.Sorter.BuildFromWidths()

            For i As Integer = 0 To rd.Session2.LinkHistory.GetCursor() - 1

                rd.Session2.LinkHistory.SelectRecord(i)

                ' Field 0 is passed through SwapLinkPrefix and written back first, so every later
                ' read in this iteration sees the swapped value.
                LazyImage = rd.Session2.LinkHistory.GetValue(0)
                LazyImage = MainWindowHelper.SwapLinkPrefix(LazyImage)
                rd.Session2.LinkHistory.SetValue(0, LazyImage)

                ' A header row is made whenever the first two characters change. It takes the next
                ' lCount position, which is also written back to the LinkHistory record.
                If rd.Session2.LinkHistory.GetValue(0).Substring(0, 2) <> NewTitle Then
                    ' Header rows get field 1 "-3", which the fills show with image "1", and field
                    ' 0 "e" followed by the two characters; field 2 stays empty for them.
                    usrct = CStr(-3)
                    da2 = rd.Session2.LinkHistory.GetValue(0).Substring(0, 2)

                    rd.Session2.LinkIndex.Counters.AppendRowFromCurrent()
                    rd.Session2.LinkIndex.SetValue(3, lCount.ToString(StringTable.GetString(-1894287452)))
                    rd.Session2.LinkHistory.SetValue(3, lCount.ToString(StringTable.GetString(-1894287452)))

                    lCount = lCount + 1

                    If usrct >= 0 Then
                        rd.Session2.LinkIndex.SetValue(2, rd.Session2.LinkHistory.GetValue(0))
                    End If
                    rd.Session2.LinkIndex.SetValue(1, usrct)

                    rd.Session2.LinkIndex.SetValue(0, "e" & da2)

                    NewTitle = rd.Session2.LinkHistory.GetValue(0).Substring(0, 2)
                    ' NewTitle "01" is stored as empty, so each following record starting with
                    ' "01" differs from it and gets a header of its own. MatchesInLib then starts
                    ' again with NewTitle as its segment 0.
                    If NewTitle = "01" Then
                        NewTitle = String.Empty
                    End If

                    MatchesInLib.Clear()
                    MatchesInLib.Add(NewTitle)
                End If

                ' aaa holds the path segments. MatchesInLib is first shortened when it is longer
                ' than the path, then cut to the leading segments equal to aaa's, stopping at the
                ' first difference.
                aaa = rd.Session2.LinkHistory.GetValue(0).Split("\"c)

                If (MatchesInLib.Count - 1) > aaa.Length Then
                    For jj As Integer = MatchesInLib.Count - 1 To aaa.Length - 1 Step -1
                        MatchesInLib.RemoveAt(jj)
                    Next
                End If

                newMatchesInLib = New ArrayList

                For dsad As Integer = 0 To MatchesInLib.Count - 1
                    If dsad < aaa.Length Then
                        If aaa(dsad) <> MatchesInLib(dsad) Then Exit For

                        newMatchesInLib.Add(MatchesInLib.Item(dsad))
                    End If
                Next

                MatchesInLib = newMatchesInLib

                ' Each segment from index 1 past the shared part gets a row. Example: after
                ' QQ\a\b, MatchesInLib is QQ, a, b; for QQ\a\c the shared part is QQ, a, so only c
                ' is new and one row is added for it.
                For dsca As Integer = 1 To aaa.Length - 1
                    isNew = False

                    If MatchesInLib.Count <= dsca Then
                        MatchesInLib.Add(aaa(dsca))
                        isNew = True
                    End If

                    If isNew = True Then
                        rd.Session2.LinkIndex.Counters.AppendRowFromCurrent()
                        rd.Session2.LinkIndex.SetValue(3, lCount.ToString(StringTable.GetString(-1894287452)))

                        lCount = lCount + 1

                        ' The last segment's row takes LinkHistory field 1 and the full path in
                        ' field 2. An intermediate row takes the path joined up to its segment in
                        ' field 2, for example QQ\a at segment 1 of QQ\a\c, and leaves field 1
                        ' empty, which NormalizeItemStates later sets to -4.
                        If dsca = aaa.Length - 1 Then
                            rd.Session2.LinkIndex.SetValue(1, rd.Session2.LinkHistory.GetValue(1))
                            rd.Session2.LinkIndex.SetValue(2, rd.Session2.LinkHistory.GetValue(0))
                        Else
                            BkLink = String.Empty
                            For hsg As Integer = 0 To dsca
                                BkLink = BkLink & aaa(hsg) & "\"
                            Next
                            BkLink = BkLink.Substring(0, BkLink.Length - 1)
                            rd.Session2.LinkIndex.SetValue(2, BkLink)
                        End If

                        ' Field 0 starts with dsca formatted with the "e" format specifier,
                        ' followed by the segment; the fills read the first three characters of
                        ' field 0 as the indent.
                        compare1 = dsca.ToString("e")
                        rd.Session2.LinkIndex.SetValue(0, compare1 & aaa(dsca))
                    End If
                Next
            Next

            ' The image list is refilled exactly as in BuildFolderEntries, with the keys "0", "1"
            ' and "2".
            rd._listState.DirImageList().Images.Clear()
            LazyBmp = ImageResources.GetBitmapResource54()
            rd._listState.DirImageList().ImageSize = New System.Drawing.Size(16, 13)

            rd._listState.DirImageList().Images.Add(CStr(0), LazyBmp)

            LazyBmp = ImageResources.GetBitmapResource76()
            rd._listState.DirImageList().Images.Add(CStr(1), LazyBmp)

            LazyBmp = ImageResources.GetBitmapResource75()
            rd._listState.DirImageList().Images.Add(CStr(2), LazyBmp)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#End Region

#Region "initial"

    ''' <summary>
    ''' Builds list rows from LinkIndexAlt and resets ItemStates and ItemIndents to match them.
    ''' </summary>
    Public Sub FillItemsFromStore(ByVal CalledFromNa As Boolean, ByVal SelectedLinks As String)
        ' isSearchFolder is set after a row whose label matches LinkSuffix or HelpUrl without
        ' their first and last characters, and makes the next row show with image "1".
        Dim isSearchFolder As Boolean = False
        Dim i As Integer
        Dim arl As List(Of System.Windows.Forms.ListViewItem)
        Dim LinkType As String
        Dim isSelection As Boolean
        Dim nameLength As Integer
        Dim calType As String
        Dim dstrrCount As String
        Dim foldND As String
        Dim lvwAdded As System.Windows.Forms.ListViewItem
        Dim SelectedLinksTXT As String
        Dim countText As String
        Try
            ' ItemStates and ItemIndents are replaced with new lists before any row is built and
            ' gain one entry for each shown row, so their indexes match the list items once arl is
            ' added.
            i = 0

            arl = New List(Of System.Windows.Forms.ListViewItem)()
            rd._listState.ItemStates = New ArrayList()
            rd._listState.ItemIndents = New ArrayList()

            ' Reads LinkIndexAlt records from index 0 until SelectRecord finds none.
            While True

                rd.Session2.LinkIndexAlt.SelectRecord(i)
                If rd.Session2.LinkIndexAlt.GetRecordIndex() = -1 Then Exit While

                isSelection = False
                calType = CStr(0)
                LinkType = rd.Session2.LinkIndexAlt.GetValue(1)

                ' Rows with text in field 1 are always shown with image "0". For numeric rows, -3
                ' takes image "1"; 0, 1 and -1 take "0"; -2 takes "2"; -4 is shown only when
                ' ExpandTreeItem is checked and CalledFromNa is False. Any other
                ' number is hidden unless the previous row set isSearchFolder.
                If Integer.TryParse(rd.Session2.LinkIndexAlt.GetValue(1), rd.RowCount) = False Then
                    isSelection = True
                    calType = CStr(0)
                End If

                If isSelection = False Then
                    Select Case LinkType
                        Case CStr(-3)
                            isSelection = True
                            calType = CStr(1)

                        Case CStr(1), CStr(0)
                            calType = CStr(0)
                            isSelection = True

                        Case CStr(-1)
                            calType = CStr(0)
                            isSelection = True

                        Case CStr(-2)
                            isSelection = True
                            calType = CStr(2)

                        Case CStr(-4)
                            ' ExpandTreeItem is read at the time of the fill, so a change to its
                            ' check state shows only after another fill.
                            If CalledFromNa = False AndAlso rd._listState.ExpandTreeItem().Checked Then
                                calType = CStr(2)
                                isSelection = True
                            End If
                    End Select
                End If

                ' The flag from the previous row overrides the choice above and shows this row
                ' even when its value would hide it; the flag is then cleared for every row.
                If isSearchFolder Then
                    calType = CStr(1)
                    isSelection = True
                End If
                isSearchFolder = False

                If isSelection = True Then

                    ' The first three characters of field 0 give the indent through CInt and the
                    ' rest is the label; a field 0 shorter than three characters, or one whose
                    ' first three characters are not a number, ends the method through the catch.
                    foldND = rd.Session2.LinkIndexAlt.GetValue(0).Substring(0, 3)

                    SelectedLinksTXT = rd.Session2.LinkIndexAlt.GetValue(0)

                    SelectedLinksTXT = SelectedLinksTXT.Substring(3, SelectedLinksTXT.Length - 3)

                    ' Labels equal to ImageFolder lose their backslashes, and labels equal to
                    ' ReleaseUrl lose their double quotes.
                    If SelectedLinksTXT = AppSettings.ImageFolder Then
                        SelectedLinksTXT = SelectedLinksTXT.Replace("\", String.Empty)
                    End If

                    If SelectedLinksTXT = AppSettings.ReleaseUrl Then
                        SelectedLinksTXT = SelectedLinksTXT.Replace(Chr(34), String.Empty)
                    End If

                    lvwAdded = New System.Windows.Forms.ListViewItem(SelectedLinksTXT)

                    lvwAdded.SubItems.Add(rd.Session2.LinkIndexAlt.GetValue(1))
                    dstrrCount = rd.Session2.LinkIndexAlt.GetValue(1)

                    ' ItemIndents gets the record index for "0", "1" and values longer than two
                    ' characters, and AlwaysDisplay for other short values. It is filled only for
                    ' shown rows, so it stays in step with ItemStates and the built items.
                    If dstrrCount = CStr(0) Or dstrrCount = CStr(1) Then
                        rd._listState.ItemIndents.Add(i.ToString)
                    ElseIf rd.Session2.LinkIndexAlt.GetValue(1).Length <= 2 Then
                        rd._listState.ItemIndents.Add(AppSettings.FolderKind.AlwaysDisplay)
                    Else
                        rd._listState.ItemIndents.Add(i.ToString)
                    End If

                    ' Subitems 1 to 3 hold fields 1 to 3; SelectItemsByText later matches on
                    ' subitem 3, the position number.
                    lvwAdded.SubItems.Add(rd.Session2.LinkIndexAlt.GetValue(2)) 'insert
                    lvwAdded.SubItems.Add(rd.Session2.LinkIndexAlt.GetValue(3))
                    lvwAdded.IndentCount = CInt(foldND)
                    lvwAdded.ImageKey = calType
                    ' Numeric values other than 0 and 1 are drawn in the disabled colour; text
                    ' values keep the default colour.
                    If Integer.TryParse(rd.Session2.LinkIndexAlt.GetValue(1), rd.RowCount) Then
                        countText = rd.Session2.LinkIndexAlt.GetValue(1)
                        If CDbl(countText) <> 1 And CDbl(countText) <> 0 Then
                            lvwAdded.ForeColor = AppSettings.DisabledTextColor
                        End If
                    End If

                    rd._listState.ItemStates.Add(AppSettings.ItemState.Initial)

                    arl.Add(lvwAdded)
                End If
                ' i is advanced before the search-folder test, but that test still reads the
                ' record selected at the old index.
                i = i + 1

                nameLength = rd.Session2.LinkIndexAlt.GetValue(0).ToString.Length

                ' The label part of field 0 is compared with LinkSuffix and HelpUrl, each without
                ' its first and last character; a match marks the next record.
                If rd.Session2.LinkIndexAlt.GetValue(0).Substring(3, nameLength - 3) = AppSettings.LinkSuffix.Substring(1, AppSettings.LinkSuffix.Length - 2) _
                    Or rd.Session2.LinkIndexAlt.GetValue(0).Substring(3, nameLength - 3) = AppSettings.HelpUrl.Substring(1, AppSettings.HelpUrl.Length - 2) Then

                    isSearchFolder = True
                End If
            End While

            ' DirImageList, filled by BuildFolderEntries, is attached here so the ImageKey values
            ' resolve to images.
            rd.RightListView.SmallImageList = rd._listState.DirImageList()

            ' CDbl throws for a non-numeric SelectedLinks. A value of zero or more updates text in
            ' place, taking it from arl at that same index, so it must be a valid index into the
            ' rows just built; ItemStates and ItemIndents have already been rebuilt above.
            If CDbl(SelectedLinks) < 0 Then
                rd.RightListView.Items.Clear()
                rd.RightListView.Items.AddRange(arl.ToArray())
            Else
                ' Items.Find matches by item name and, with True, also searches subitem names;
                ' only found items whose subitem 1 text equals SelectedLinks get new text.
                Dim caa() As ListViewItem = rd.RightListView.Items.Find(SelectedLinks, True)
                For Each jsa As ListViewItem In caa
                    If jsa.SubItems(1).Text = SelectedLinks Then
                        Dim lvwItem101 As ListViewItem = arl(CInt(SelectedLinks))
                        jsa.Text = lvwItem101.Text
                    End If
                Next
            End If

            If rd.RightListView.Items.Count = 0 Then
                rd.RightListView.Columns(0).Text = AppSettings.ResourceText73
            Else
                ' The heading shows the LinkHistoryAlt record count, not the number of list rows.
                rd.RightListView.Columns(0).Text = String.Format(AppSettings.ResourceText72, rd.Session2.LinkHistoryAlt.GetCursor().ToString)
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Notifs"

    ''' <summary>
    ''' Chooses the fill for rd.PreviousView: Internal reads LinkIndex, ExtImagesAll reads
    ''' LinkIndexAlt, and any other view builds nothing. ix is passed on as the SelectedLinks value,
    ''' "-1" for a full refill.
    ''' </summary>
    Public Sub FillItemsForView(ByVal CalledFromNa As Boolean, ByVal ix As String)
        Try
            Select Case rd.PreviousView
                Case AppSettings.ViewMode.Internal : FillItemsFromPathList(CalledFromNa, ix)
                Case AppSettings.ViewMode.ExtImagesAll : FillItemsFromStore(CalledFromNa, ix)
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds list rows from LinkIndex the same way FillItemsFromStore builds them from
    ''' LinkIndexAlt, except that every numeric value of 0 or more is shown and values of -1 and
    ''' below are drawn in the disabled colour.
    ''' </summary>
    Public Sub FillItemsFromPathList(ByVal CalledFromNa As Boolean, ByVal ix As String)
        Dim isSearchFolder As Boolean = False
        Dim ig As Integer
        Dim arl As List(Of System.Windows.Forms.ListViewItem)
        Dim str2 As String
        Dim iix As Boolean
        Dim nameLength As Integer
        Dim imageKey As String
        Dim stateValue As Integer
        Dim Lstr3 As String
        Dim lvwItem As ListViewItem
        Dim txtAdded As String
        Try
            ig = 0
            arl = New List(Of System.Windows.Forms.ListViewItem)()
            rd._listState.ItemStates = New ArrayList()
            rd._listState.ItemIndents = New ArrayList()

            While True
                rd.Session2.LinkIndex.SelectRecord(ig)

                If rd.Session2.LinkIndex.GetRecordIndex() = -1 Then Exit While

                iix = False
                imageKey = CStr(0)
                str2 = rd.Session2.LinkIndex.GetValue(1)

                ' Text values are shown with image "0". For numbers, 0 and above take "0", -3
                ' takes "1", -1 takes "0", -2 takes "2", and -4 is shown with "2" only when
                ' ExpandTreeItem is checked and CalledFromNa is False; any other number is hidden.
                If Integer.TryParse(rd.Session2.LinkIndex.GetValue(1), rd.RowCount) = False Then
                    iix = True
                    imageKey = CStr(0)
                Else
                    stateValue = CInt(str2)
                    If CDbl(str2) >= 0 Then
                        iix = True
                        imageKey = CStr(0)
                    ElseIf stateValue = -3 Then
                        iix = True
                        imageKey = CStr(1)
                    ElseIf stateValue = -1 Then
                        imageKey = CStr(0)
                        iix = True
                    ElseIf stateValue = -2 Then
                        iix = True
                        imageKey = CStr(2)
                    ElseIf stateValue = -4 AndAlso CalledFromNa = False AndAlso rd._listState.ExpandTreeItem().Checked Then
                        imageKey = CStr(2)
                        iix = True
                    End If
                    ' Unlike FillItemsFromStore, the search-folder flag is read and cleared only
                    ' for numeric rows, so after a text row it carries over to the next numeric
                    ' row.
                    If isSearchFolder Then
                        imageKey = CStr(1)
                        iix = True
                    End If
                    isSearchFolder = False
                End If

                If iix Then

                    Lstr3 = rd.Session2.LinkIndex.GetValue(0).Substring(0, 3)

                    txtAdded = rd.Session2.LinkIndex.GetValue(0)
                    txtAdded = txtAdded.Substring(3, txtAdded.Length - 3)
                    If txtAdded = AppSettings.ImageFolder Then
                        txtAdded = txtAdded.Replace("\", String.Empty)
                    End If

                    If txtAdded = AppSettings.ReleaseUrl Then
                        txtAdded = txtAdded.Replace(Chr(34), String.Empty)
                    End If

                    lvwItem = New System.Windows.Forms.ListViewItem(txtAdded)

                    lvwItem.SubItems.Add(rd.Session2.LinkIndex.GetValue(1))
                    ' ItemIndents holds the raw field 1 value here, not a record index.
                    rd._listState.ItemIndents.Add(rd.Session2.LinkIndex.GetValue(1))

                    lvwItem.SubItems.Add(rd.Session2.LinkIndex.GetValue(2)) 'insert
                    lvwItem.SubItems.Add(rd.Session2.LinkIndex.GetValue(3))
                    ' CInt of the first three characters of field 0 gives the indent;
                    ' NormalizeItemStates reads the same characters as the row's depth.
                    lvwItem.IndentCount = CInt(Lstr3)
                    lvwItem.ImageKey = imageKey

                    ' Numeric rows at -1 or below are drawn in the disabled colour.
                    If Integer.TryParse(rd.Session2.LinkIndex.GetValue(1), rd.RowCount) AndAlso CDbl(rd.Session2.LinkIndex.GetValue(1)) <= -1 Then
                        lvwItem.ForeColor = AppSettings.DisabledTextColor
                    End If

                    rd._listState.ItemStates.Add(AppSettings.ItemState.Initial)

                    arl.Add(lvwItem)
                End If
                ig = ig + 1

                nameLength = rd.Session2.LinkIndex.GetValue(0).ToString.Length

                If rd.Session2.LinkIndex.GetValue(0).Substring(3, nameLength - 3) = AppSettings.LinkSuffix.Substring(1, AppSettings.LinkSuffix.Length - 2) _
                    Or rd.Session2.LinkIndex.GetValue(0).Substring(3, nameLength - 3) = AppSettings.HelpUrl.Substring(1, AppSettings.HelpUrl.Length - 2) Then

                    isSearchFolder = True
                End If
            End While

            rd.RightListView.SmallImageList = rd._listState.DirImageList()

            ' A negative ix replaces all rows; otherwise only items found by Find whose subitem 1
            ' equals ix take the text of the newly built row at index ix, and CDbl throws for a
            ' non-numeric ix.
            If CDbl(ix) < 0 Then
                rd.RightListView.Items.Clear()
                rd.RightListView.Items.AddRange(arl.ToArray())
            Else
                Dim caa() As ListViewItem = rd.RightListView.Items.Find(ix, True)
                For Each jsa As ListViewItem In caa
                    If jsa.SubItems(1).Text = ix Then
                        Dim lvwItem101 As ListViewItem = arl(CInt(ix))
                        jsa.Text = lvwItem101.Text
                    End If
                Next
            End If

            If rd.RightListView.Items.Count = 0 Then
                rd.RightListView.Columns(0).Text = AppSettings.ResourceText73
            Else
                ' The heading shows the LinkHistory record count, not the number of list rows.
                rd.RightListView.Columns(0).Text = String.Format(AppSettings.ResourceText71, rd.Session2.LinkHistory.GetCursor().ToString)
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Supp"

    ''' <summary>
    ''' Rewrites LinkIndex field 1 in two passes so the path fill can pick images and visibility
    ''' from it. Example: values 5, empty, -3 at depths 1, 2, 3 with ExpandTreeItem unchecked; the
    ''' first pass makes the empty value -4, the second turns it into -3 because 5 precedes it, and
    ''' the last row stays -3 because its predecessor is now negative.
    ''' </summary>
    Friend Sub NormalizeItemStates()
        Dim previousValue As String
        Dim level As Integer
        Try
            ' Empty field 1 values, left on intermediate path rows, become -4 first so the second
            ' pass treats them as negative values.
            For i As Integer = 0 To rd.Session2.LinkIndex.GetCursor() - 1
                rd.Session2.LinkIndex.SelectRecord(i)
                If rd.Session2.LinkIndex.GetValue(1) = String.Empty Then
                    rd.Session2.LinkIndex.SetValue(1, CStr(-4))
                End If
            Next

            previousValue = String.Empty
            For j As Integer = 0 To rd.Session2.LinkIndex.GetCursor() - 1
                rd.Session2.LinkIndex.SelectRecord(j)
                ' Only short negative values are touched; two characters allow -1 to -9. A depth
                ' below 2 becomes -1. Otherwise the value becomes -4 when
                ' ExpandTreeItem is checked, else -3 when the previous row's value is
                ' 0 or more; any other case keeps its value. previousValue is read after the
                ' rewrite, so a changed row affects the next one.
                If rd.Session2.LinkIndex.GetValue(1).Length <= 2 AndAlso CDbl(rd.Session2.LinkIndex.GetValue(1)) <= -1 Then
                    ' Depth is CInt of the first three characters of field 0. A field 1 of one or
                    ' two characters that is not a number makes the CDbl test just above throw,
                    ' and the catch ends the pass.
                    level = CInt(rd.Session2.LinkIndex.GetValue(0).Substring(0, 3))
                    If level < 2 Then
                        rd.Session2.LinkIndex.SetValue(1, CStr(-1))
                    ElseIf rd._listState.ExpandTreeItem().Checked Then
                        rd.Session2.LinkIndex.SetValue(1, CStr(-4))
                    ElseIf previousValue <> String.Empty AndAlso CInt(previousValue) >= 0 Then
                        rd.Session2.LinkIndex.SetValue(1, CStr(-3))
                    End If
                End If
                previousValue = rd.Session2.LinkIndex.GetValue(1)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Restores the selection at index SavedSelection and the scroll position SavedTopIndex; with no index remembered,
    ''' the first suitable row is picked. Subitem 2 and ItemStates always change together: "2" with
    ''' Selected when HoverItem is checked, else "5" with selNoHover.
    ''' </summary>
    Friend Sub SelectCurrentItem()
        ' ItemStates is indexed by the list item's Index in every branch, which relies on the fill
        ' having built one entry per item.
        Try
            If rd._listState.SavedSelection > -1 Then
                ' TopItem is set only for an index inside the list; SavedSelection is checked on
                ' its own, so a valid selection is restored even when the top index is out of
                ' range.
                If rd._listState.SavedTopIndex > -1 AndAlso rd._listState.SavedTopIndex < rd.RightListView.Items.Count Then
                    rd.RightListView.TopItem = rd.RightListView.Items(rd._listState.SavedTopIndex)
                    rd.RightListView.TopItem = rd.RightListView.Items(rd._listState.SavedTopIndex)
                End If
                If rd._listState.SavedSelection < rd.RightListView.Items.Count Then
                    rd.RightListView.Items(rd._listState.SavedSelection).Selected = True
                    If rd._listState.HoverItem().Checked Then
                        rd.RightListView.Items(rd._listState.SavedSelection).SubItems(2).Text = CStr(2)
                        rd._listState.ItemStates(rd.RightListView.Items(rd._listState.SavedSelection).Index) = AppSettings.ItemState.Selected
                    Else
                        rd.RightListView.Items(rd._listState.SavedSelection).SubItems(2).Text = CStr(5)
                        rd._listState.ItemStates(rd.RightListView.Items(rd._listState.SavedSelection).Index) = AppSettings.ItemState.selNoHover
                    End If
                    rd.RightListView.Invalidate(rd.RightListView.Items(rd._listState.SavedSelection).GetBounds(ItemBoundsPortion.Entire), False)
                    rd.RightListView.Items(rd._listState.SavedSelection).EnsureVisible()
                    rd._listState.CurrentItem = rd.RightListView.Items(rd._listState.SavedSelection)
                    ' This branch sets PreviousIndex but not CurrentIndex; the two fallback
                    ' branches set both.
                    rd._listState.PreviousIndex = rd._listState.SavedSelection
                End If
            ElseIf rd.PreviousView = AppSettings.ViewMode.Internal Then
                ' Internal view picks the first row whose subitem 1 is a positive integer; CInt on
                ' a non-numeric subitem 1 throws before any later row is tried, and the catch ends
                ' the method.
                For i As Integer = 0 To rd.RightListView.Items.Count - 1
                    If CInt(rd.RightListView.Items(i).SubItems(1).Text) <> 0 AndAlso CInt(rd.RightListView.Items(i).SubItems(1).Text) >= 0 Then
                        rd.RightListView.Items(i).Selected = True
                        If rd._listState.HoverItem().Checked Then
                            rd.RightListView.Items(i).SubItems(2).Text = CStr(2)
                            rd._listState.ItemStates(rd.RightListView.Items(i).Index) = AppSettings.ItemState.Selected
                        Else
                            rd.RightListView.Items(i).SubItems(2).Text = CStr(5)
                            rd._listState.ItemStates(rd.RightListView.Items(i).Index) = AppSettings.ItemState.selNoHover
                        End If
                        rd.RightListView.Invalidate(rd.RightListView.Items(i).GetBounds(ItemBoundsPortion.Entire), False)
                        rd.RightListView.Items(i).EnsureVisible()
                        rd._listState.CurrentItem = rd.RightListView.Items(i)
                        rd._listState.PreviousIndex = rd._listState.CurrentItem.Index
                        rd._listState.CurrentIndex = rd._listState.CurrentItem.Index
                        Exit For
                    End If
                Next
            Else
                ' Other views pick the first row whose subitem 1 is not an integer, such as a day
                ' row, whose field 1 holds text.
                For j As Integer = 0 To rd.RightListView.Items.Count - 1
                    If Integer.TryParse(rd.RightListView.Items(j).SubItems(1).Text, rd.RowCount) = False Then
                        rd.RightListView.Items(j).Selected = True
                        If rd._listState.HoverItem().Checked Then
                            rd.RightListView.Items(j).SubItems(2).Text = CStr(2)
                            rd._listState.ItemStates(rd.RightListView.Items(j).Index) = AppSettings.ItemState.Selected
                        Else
                            rd.RightListView.Items(j).SubItems(2).Text = CStr(5)
                            rd._listState.ItemStates(rd.RightListView.Items(j).Index) = AppSettings.ItemState.selNoHover
                        End If
                        rd.RightListView.Invalidate(rd.RightListView.Items(j).GetBounds(ItemBoundsPortion.Entire), False)
                        rd.RightListView.Items(j).EnsureVisible()
                        rd._listState.CurrentItem = rd.RightListView.Items(j)
                        rd._listState.PreviousIndex = rd._listState.CurrentItem.Index
                        rd._listState.CurrentIndex = rd._listState.CurrentItem.Index
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Scrolls so the row whose subitem 3 equals topText is at the top, then selects the row whose
    ''' subitem 3 equals selectText. FindItemWithText with subitems included matches any column by
    ''' prefix, so each hit is checked for an exact subitem 3 match, and otherwise the search
    ''' resumes after it.
    ''' </summary>
    Friend Sub SelectItemsByText(ByVal topText As String, ByVal selectText As String)
        Try
            Dim startIndex As Integer = 0
            While True
                Dim found As ListViewItem = rd.RightListView.FindItemWithText(topText, True, startIndex)
                If found Is Nothing Then Exit While
                If found.SubItems(3).Text = topText Then
                    If found IsNot Nothing Then
                        rd.RightListView.TopItem = found
                        rd.RightListView.TopItem = found
                        Exit While
                    End If
                Else
                    startIndex = found.Index + 1
                End If
            End While

            startIndex = 0
            While True
                Dim match As ListViewItem = rd.RightListView.FindItemWithText(selectText, True, startIndex)
                ' With no exact match the method returns without selecting anything, and any top
                ' row set by the first search stays.
                If match Is Nothing Then Exit Sub
                If match.SubItems(3).Text = selectText Then
                    If match IsNot Nothing Then
                        rd._listState.PreviousIndex = match.Index
                        match.Selected = True
                        match.EnsureVisible()
                        ' The selected row always gets subitem 2 "5" and state selNoHover,
                        ' whatever HoverItem says, unlike SelectCurrentItem.
                        match.SubItems(2).Text = CStr(5)
                        rd._listState.ItemStates(match.Index) = AppSettings.ItemState.selNoHover
                        rd.RightListView.Invalidate(match.GetBounds(ItemBoundsPortion.Entire), False)
                        Exit Sub
                    End If
                Else
                    startIndex = match.Index + 1
                End If
            End While
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
