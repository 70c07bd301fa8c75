' Rebuilds the form's result table, Session2.Results, from the history table by three routes: a
' text, date and size filter over every history record, a lookup per given date, and a grouping of
' consecutive search hits by key. Each route appends result rows with the same core mapping,
' history columns 6, 3, 5 and 9 into result columns 6, 0, 1 and 2. ApplyTextFilter and
' RefreshWithDates stop the scan worker and clear the results first, then call RebuildResults.
' RebuildResults sorts the results, refills the column registry and resets the file panel's
' per-item state to one entry per result row. CopyMatchingEntries only appends and does neither
' step.
Imports System.Threading

Friend NotInheritable Class MainFormController
    Private formMain As LordeTra.frmMain

    Sub New(ByVal argform As LordeTra.frmMain)
        Try
            formMain = argform

        Catch ex As Exception
        End Try
    End Sub

    Friend Sub Reset()
    End Sub

    Friend Sub ApplyTextFilter()
        Try
            ' Because an empty filter exits here, the text checks below always run with a
            ' non-empty filter.
            If formMain.TreeHost().FilterTextBox.Text = String.Empty Then Exit Sub

            formMain.ScanWorker.StopScan()

            formMain.Session2.Results.Counters.ClearAll(False)

            Dim intLoop As Integer

            ' GetCursor() serves as the record count, and each history record is selected in turn
            ' by index.
            For intLoop = 0 To formMain.Session2.History.GetCursor() - 1
                formMain.Session2.History.SelectRecord(intLoop)

                Dim intMatches As Integer = 0

                ' The match is case-insensitive because both sides are upper-cased; for example,
                ' the filter "log" matches "Syslog.TXT". A record lacking the text in column 2 is
                ' skipped outright.
                If formMain.Session2.History.GetValue(2).ToUpper.Contains(formMain.TreeHost().FilterTextBox.Text.ToUpper) Then

                    Dim AddResult As Boolean = True


                    ' Only one further test runs per record. A record whose column 3 lacks the
                    ' text is rejected. Otherwise, if the two pickers fall on different days, the
                    ' date range decides, and only when they fall on the same day does the size
                    ' limit apply.
                    If formMain.TreeHost().FilterTextBox.Text <> String.Empty AndAlso Not formMain.Session2.History.GetValue(3).ToUpper.Contains(formMain.TreeHost().FilterTextBox.Text.ToUpper) Then
                        AddResult = False

                    ElseIf DateTime.Compare(formMain.TreeHost().DateFromPicker.Value.Date, formMain.TreeHost().DateToPicker.Value.Date) <> 0 Then
                        Dim LoopDate As DateTime = CDate(formMain.Session2.Results.GetValue(1))

                        If (LoopDate.Date < formMain.TreeHost().DateFromPicker.Value.Date) Or (LoopDate.Date > formMain.TreeHost().DateToPicker.Value.Date) Then
                            AddResult = False
                        End If
                    Else
                        ' A non-numeric size makes CInt throw, and the Catch ends the whole pass
                        ' with the results half built and passes the error on to the caller.
                        Dim tmpitem As Integer = CInt(formMain.Session2.History.GetValue(9))

                        ' The / operator is floating division, so a size of 2,500,000 gives 2.5
                        ' and is rejected when MaxSizeInput is 2, while 2,000,000 gives exactly 2
                        ' and is kept.
                        If tmpitem / 1000000 > formMain.TreeHost().MaxSizeInput.Value Then
                            AddResult = False
                        End If
                    End If

                    If AddResult Then

                        ' AddRow appends the row that the following SetValue calls fill, and the
                        ' history size in column 9 is written into both result columns 2 and 7.
                        formMain.Session2.Results.Counters.AddRow()
                        formMain.Session2.Results.SetValue(6, formMain.Session2.History.GetValue(6))
                        formMain.Session2.Results.SetValue(0, formMain.Session2.History.GetValue(3))
                        formMain.Session2.Results.SetValue(1, formMain.Session2.History.GetValue(5))
                        formMain.Session2.Results.SetValue(2, formMain.Session2.History.GetValue(9))
                        formMain.Session2.Results.SetValue(7, formMain.Session2.History.GetValue(9))
                        formMain.Session2.Results.SetValue(4, AppSettings.Tooltip)
                    End If
                End If
            Next

            ' Clearing both sorters keeps the ListView from re-sorting the rebuilt items with an
            ' old comparer; RebuildResults applies its own sort.
            formMain.FilePanelState.ActiveSorter = Nothing
            formMain.LeftListView.ListViewItemSorter = Nothing
            RebuildResults(False)
            formMain.IsRestoring = False

        Catch ex As Exception
            ' Unlike the other entry points, this method passes its failures on to the caller.
            Throw
        End Try
    End Sub

    Friend Sub RefreshWithDates(ByVal dates As ArrayList)
        Try
            ' The wait cursor covers the whole pass and is restored both on success and in the
            ' Catch, where any error stops.
            formMain.Cursor = Cursors.WaitCursor
            formMain.IsCollapsed = False
            formMain.Session2.Results.Counters.ClearAll(False)
            formMain.ScanWorker.StopScan()
            AddEntriesForDates(dates)
            formMain.FilePanelState.ActiveSorter = Nothing
            formMain.LeftListView.ListViewItemSorter = Nothing
            RebuildResults(False)
            ' IsRestoring ends True here, whereas ApplyTextFilter leaves it False.
            formMain.IsRestoring = True
            formMain.Cursor = Cursors.Arrow

        Catch ex As Exception
            formMain.Cursor = Cursors.Arrow
        End Try
    End Sub

    Private Sub RebuildResults(ByVal flag As Boolean)
        Dim firstValue As String
        Try
            formMain.PendingItems = New Hashtable()

            ' Large result sets raise a non-blocking notice, and the rebuild continues; Finally
            ' ends the notice.
            If formMain.Session2.Results.GetCursor() > AppSettings.ResourceLimit01 Then
                formMain.Archive().ShowMessageNonBlocking("", formMain.Session2.Results.GetCursor().ToString("") & "", MessageBar.MessageButtons.OK, -1, -1)
            End If

            ' Sorting runs as a fixed sequence: the parameterless SetSort, then keys for result
            ' columns 4, 5 and 0 with their limits, then ascending order, and only then Sort and
            ' Commit.
            formMain.Session2.Results.Sorter.SetSort()
            formMain.Session2.Results.Sorter.SetSort(4, AppSettings.ResourceLimit02)
            formMain.Session2.Results.Sorter.SetSort(5, AppSettings.ResourceLimit02)
            formMain.Session2.Results.Sorter.SetSort(0, AppSettings.ResourceLimit04)
            formMain.Session2.Results.Sorter.SetSort(SortOrder.Ascending)
            formMain.Session2.Results.Sorter.Sort()
            formMain.Session2.Results.Sorter.Commit()

            ' Column 5 is blanked on every sorted row here, and again below once the registry has
            ' been rebuilt.
            For intCount As Integer = 0 To formMain.Session2.Results.GetCursor() - 1
                formMain.Session2.Results.SelectRecord(intCount)
                formMain.Session2.Results.SetValue(5, String.Empty)
            Next

            ' A fresh registry, with its error handler disabled, receives two AddRow calls per
            ' result row: a bare one, and one built from the current Results record. Its rows
            ' therefore follow the sorted order.
            formMain.Session2.Columns = New FileColumnRegistry()
            formMain.Session2.Columns.ErrorHandler.Enable(False)

            firstValue = String.Empty

            For intRow As Integer = 0 To formMain.Session2.Results.GetCursor() - 1
                formMain.Session2.Results.SelectRecord(intRow)
                formMain.Session2.Columns.Counters.AddRow()
                formMain.Session2.Columns.Counters.AddRow(CType(formMain.Session2.Results, Table))

                If intRow = 0 Then
                    ' firstValue keeps column 7 of the first sorted row and stays empty when there
                    ' are no results.
                    firstValue = formMain.Session2.Results.GetValue(7)
                End If
            Next

            formMain.ScanWorker.StopScan()
            Application.DoEvents()

            ' The panel's item states and selections are replaced, with one Initial state per
            ' result row, so indexes into ItemStates line up with result rows.
            formMain.FilePanelState.ItemStates = New ArrayList()
            formMain.FilePanelState.Selections = New ArrayList()

            For intState As Integer = 0 To formMain.Session2.Results.GetCursor() - 1
                formMain.FilePanelState.ItemStates.Add(AppSettings.ItemState.Initial)
            Next

            ' The ListView is emptied only when there are no results; when rows exist, its items
            ' are not touched here.
            If formMain.Session2.Results.GetCursor() = 0 Then
                formMain.LeftListView.Items.Clear()
            End If

            For intClear As Integer = 0 To formMain.Session2.Results.GetCursor() - 1
                formMain.Session2.Results.SelectRecord(intClear)
                formMain.Session2.Results.SetValue(5, String.Empty)
            Next

            ' VolatileWrite stores these shared fields so that other threads reading them see the
            ' reset values.
            Thread.VolatileWrite(formMain.SaturationValue, 0)
            Thread.VolatileWrite(formMain.HueValue, 1)
            Thread.VolatileWrite(formMain.ScaleRed, 1)

            formMain.LastKeyEvent = Nothing
            formMain.Cursor = Cursors.Arrow

        Catch ex As Exception
        Finally
            ' Finally runs on success and on failure alike, so the archive message bar is sent
            ' back even when the rebuild fails.
            formMain.Archive().SendToBack()
        End Try
    End Sub

    ''' <summary>
    ''' Walks SearchHits, whose rows come in runs sharing a key in column 1, and appends at most one
    ''' result per run, taken from the history record with that key. The loop goes one past the last
    ''' row, and a record index of -1 there counts as the end of the final run.
    ''' </summary>
    Friend Sub CopyMatchingEntries()
        Dim gapCount, rowNumber As Integer
        Dim previousKey As String
        Dim hasMarker, isBoundary As Boolean
        Dim savedIndex As Integer
        Dim addResult As Boolean
        Dim loopDate As DateTime
        Dim fileSize As Integer
        Try
            If formMain.Session2.SearchHits.GetCursor() = 0 Then Exit Sub

            rowNumber = 0
            formMain.Session2.SearchHits.SelectRecord(0)
            previousKey = formMain.Session2.SearchHits.GetValue(1)
            gapCount = 0
            hasMarker = False

            For intLoop As Integer = 0 To formMain.Session2.SearchHits.GetCursor()
                formMain.Session2.SearchHits.SelectRecord(intLoop)

                isBoundary = False

                If formMain.Session2.SearchHits.GetRecordIndex() = -1 Then
                    isBoundary = True
                ElseIf previousKey <> formMain.Session2.SearchHits.GetValue(1) Then
                    isBoundary = True
                End If

                If isBoundary Then
                    savedIndex = formMain.Session2.SearchHits.GetRecordIndex()

                    ' At a boundary the code steps back to the last row of the run that just
                    ' ended, so the key and column 6 are read there. The loop returns to
                    ' savedIndex only when the key is found.
                    If formMain.Session2.SearchHits.GetRecordIndex() = -1 Then
                        formMain.Session2.SearchHits.SelectRecord(formMain.Session2.SearchHits.GetCursor() - 1)
                    Else
                        With formMain.Session2.SearchHits
                            .SelectRecord(.GetRecordIndex() - 1)
                        End With
                    End If

                    ' When the key is not found, nothing is added; instead gapCount is raised to
                    ' the run's column 6 value if that value is larger.
                    If formMain.Session2.History.Cursors.Find(formMain.Session2.SearchHits.GetValue(1)) Then
                        addResult = True

                        ' This is the same single-test filter as in ApplyTextFilter, applied to
                        ' the history record that Find selected.
                        If formMain.TreeHost().FilterTextBox.Text <> String.Empty AndAlso Not formMain.Session2.History.GetValue(3).ToUpper.Contains(formMain.TreeHost().FilterTextBox.Text.ToUpper) Then
                            addResult = False
                        ElseIf DateTime.Compare(formMain.TreeHost().DateFromPicker.Value.Date, formMain.TreeHost().DateToPicker.Value.Date) <> 0 Then
                            loopDate = CDate(formMain.Session2.Results.GetValue(1))

                            If (loopDate.Date < formMain.TreeHost().DateFromPicker.Value.Date) Or (loopDate.Date > formMain.TreeHost().DateToPicker.Value.Date) Then
                                addResult = False
                            End If
                        Else
                            fileSize = CInt(formMain.Session2.History.GetValue(9))

                            If fileSize / 1000000 > formMain.TreeHost().MaxSizeInput.Value Then
                                addResult = False
                            End If
                        End If

                        If addResult Then
                            formMain.Session2.Results.Counters.AddRow()
                            formMain.Session2.Results.SetValue(6, formMain.Session2.History.GetValue(6))
                            formMain.Session2.Results.SetValue(0, formMain.Session2.History.GetValue(3))
                            formMain.Session2.Results.SetValue(1, formMain.Session2.History.GetValue(5))
                            formMain.Session2.Results.SetValue(2, formMain.Session2.History.GetValue(9))
                            formMain.Session2.Results.SetValue(7, formMain.Session2.History.GetValue(9))
                            formMain.Session2.Results.SetValue(3, formMain.Session2.SearchHits.GetValue(6))
                            formMain.Session2.Results.SetValue(4, AppSettings.Tooltip)

                            ' hasMarker is set when any row of the run had an empty column 4, and
                            ' such a result gets an empty column 4 in place of the tooltip.
                            If hasMarker Then
                                formMain.Session2.Results.SetValue(4, "")
                            End If

                            formMain.Session2.Results.SetValue(8, rowNumber.ToString())
                            ' Worked example: rows 0 to 2 share key A and row 3 starts key B.
                            ' gapCount counts 1, 2 and 3 over rows 0 to 2, so at row 3 the A
                            ' result gets column 5 = 9 - 3 = "6", and column 8 gets the running
                            ' result number, which starts at 0.
                            formMain.Session2.Results.SetValue(5, (9 - gapCount).ToString())

                            ' The run counters reset only when a result is added, so a rejected
                            ' run's count carries into the next run.
                            gapCount = 0
                            hasMarker = False
                            rowNumber += 1
                        End If

                        formMain.Session2.SearchHits.SelectRecord(savedIndex)

                    ElseIf CInt(formMain.Session2.SearchHits.GetValue(6)) > gapCount Then
                        gapCount = CInt(formMain.Session2.SearchHits.GetValue(6))
                    End If
                End If

                ' After an unmatched boundary, the current row is still the previous run's last
                ' row, so this read comes from that row rather than from the boundary row.
                If formMain.Session2.SearchHits.GetValue(4) = "" Then
                    hasMarker = True
                End If

                previousKey = formMain.Session2.SearchHits.GetValue(1)
                ' gapCount grows by one for every row visited, boundary rows included.
                gapCount += 1
            Next

        Catch ex As Exception
        End Try
    End Sub

    Private Sub AddEntriesForDates(ByVal dates As ArrayList)
        Dim entryDate As DateTime
        Dim matchCount As Integer
        Try
            For intLoop As Integer = 0 To dates.Count - 1
                ' An entry that is not a date, or a formatted date shorter than ten characters,
                ' throws. The empty Catch then abandons the remaining dates and keeps the rows
                ' already added.
                entryDate = CDate(dates(intLoop))

                ' Reset and SelectRecord(0) run before each date's search rather than once for the
                ' whole list.
                formMain.Session2.History.Cursors.Reset()
                formMain.Session2.History.SelectRecord(0)

                matchCount = 0

                ' The search key is the first ten characters of the date's formatted text, and the
                ' GetCursor check skips the search on an empty history. Each hit appends a row
                ' whose column 7 holds that key and whose column 8 numbers the hit from 1 within
                ' its date.
                Do While formMain.Session2.History.GetCursor() > 0 AndAlso formMain.Session2.History.Cursors.FindNext(entryDate.ToString("").Substring(0, 10))
                    matchCount += 1

                    formMain.Session2.Results.Counters.AddRow()
                    formMain.Session2.Results.SetValue(6, formMain.Session2.History.GetValue(6))
                    formMain.Session2.Results.SetValue(0, formMain.Session2.History.GetValue(3))
                    formMain.Session2.Results.SetValue(1, formMain.Session2.History.GetValue(5))
                    formMain.Session2.Results.SetValue(2, formMain.Session2.History.GetValue(9))
                    formMain.Session2.Results.SetValue(7, entryDate.ToString("").Substring(0, 10))
                    formMain.Session2.Results.SetValue(8, matchCount.ToString())
                Loop
            Next

        Catch ex As Exception
        End Try
    End Sub
End Class
