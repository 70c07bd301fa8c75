''' <summary>
''' Turns log entries into queued change rows and later applies the newest queued group to the
''' form's file, folder and list-view data, all through the frmMain instance given to the
''' constructor. ApplyRowChange writes one RecentList row per LogEntries record, storing the change
''' type in column 0, the session's PendingCount as a group id in column 1 and the source row index
''' in column 2, then raises PendingCount. ProcessPendingChanges sorts RecentList by columns 1 and
''' 2, reads the type of the last row and hands off to MergeRowChanges, UpdateStatusLabels or
''' RemoveMarkedRows. Each of those walks RecentList backwards over the rows that share the last
''' row's id, applies any per-row changes, then drops that group and re-sorts. CopyPendingRows, also
''' reached through Flush, copies every LogList row into RecentList. All methods except Flush wrap
''' their body in a Catch that discards the exception, so a failure stops the method where it
''' happened and leaves any earlier writes in place.
''' </summary>
Friend NotInheritable Class QueueUpdater

#Region "Private Variables"

    ''' <summary>
    ''' The form whose Session2 lists, list view and helpers every method reads and writes; it is
    ''' set once in the constructor and never replaced.
    ''' </summary>
    Private mainForm As frmMain

#End Region

#Region "Initialize"

    ''' <summary>
    ''' Only stores the form. A Nothing ParentForm is kept as is, and each later method then fails
    ''' on its first access to mainForm and ends inside its own Catch.
    ''' </summary>
    Public Sub New(ByVal ParentForm As frmMain)

        Try
            Me.mainForm = ParentForm

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds one RecentList row for each LogEntries record, walking from the last record down to
    ''' index 0, so the first row written comes from the highest index. All rows of one call share
    ''' the id in column 1 (the current PendingCount), which is how the other methods later find and
    ''' discard the group. For each row, FileList's current record is moved to the record referenced
    ''' by LogEntries column 6 and put back at the end of the row. An exception anywhere ends the
    ''' call before PendingCount is raised and before the commit.
    ''' </summary>
    Friend Sub ApplyRowChange(ByVal NewStatus As ViewMode)

        Dim isFirst As Boolean
        Dim fileCount, rowIndex, fileRow As Integer
        Dim status As ViewMode
        Dim folderKey, fileKey As String

        Try

            ' isFirst gates the block that fills the shared columns 4, 10, 9, 3, 5 and 14, so that
            ' block runs only for the first record processed.
            isFirst = True
            ' fileCount starts at FileList's cursor value and is raised once per row for MoveFile,
            ' CopyFile, MoveDate and NewFile. Example: with a value of 12 and three LogEntries
            ' records, rows 2, 1 and 0 get 13, 14 and 15 in column 8 of both RecentList and
            ' LogEntries.
            fileCount = Me.mainForm.Session2.FileList.GetCursor()

            For rowIndex = Me.mainForm.Session2.LogEntries.GetCursor() - 1 To 0 Step -1

                ' Sets the row
                Me.mainForm.Session2.LogEntries.SelectRecord(rowIndex)
                ' Reset is called before this row's columns are written, once per LogEntries
                ' record.
                Me.mainForm.Session2.RecentList.Counters.Reset()
                ' VolatileWrite makes the store to OpacityLevel visible to other threads at once
                ' instead of leaving it in a cached copy.
                Threading.Thread.VolatileWrite(Me.mainForm.OpacityLevel, CObj(1))

                Me.mainForm.Session2.RecentList.SetValue(0, CStr(NewStatus))
                ' status always equals NewStatus, so the later Select Case on status picks the
                ' same branch as the ones on NewStatus.
                status = NewStatus

                ' NewFile rows do not move FileList; fileRow then keeps its initial 0, and the
                ' restore at the end of each row selects record 0.
                If status <> ViewMode.NewFile Then

                    ' The current FileList position is saved so the end of the row can return to
                    ' it after the lookups below have moved it.
                    fileRow = Me.mainForm.Session2.FileList.GetRecordIndex()
                    ' Column 6 of the log entry holds a FileList record index; a value CInt cannot
                    ' convert throws and ends the whole call.
                    Me.mainForm.Session2.FileList.SelectRecord(CInt(Me.mainForm.Session2.LogEntries.GetValue(6)))
                End If


                If isFirst = True Then

                    ' Column 4 is written before the Select, so the first row gets it for every
                    ' change type, including types with no branch here.
                    Me.mainForm.Session2.RecentList.SetValue(4, Me.mainForm.Session2.LogEntries.GetValue(1))

                    Select Case NewStatus

                        Case ViewMode.EditFile, ViewMode.MoveFile, ViewMode.CopyFile

                            Me.mainForm.Session2.FolderList.Cursors.ResetSearch()

                            ' The folder is found by LogEntries column 1. When no folder matches,
                            ' columns 10, 14, 9 and 3 are not filled here, but column 5 below
                            ' still is.
                            If Me.mainForm.Session2.FolderList.Cursors.Find(Me.mainForm.Session2.LogEntries.GetValue(1)) Then

                                ' The found folder's own column 4 receives a text from
                                ' StringTable; this writes to FolderList itself rather than to the
                                ' queued row.
                                Me.mainForm.Session2.FolderList.SetValue(4, StringTable.GetText(-1894315122))
                                ' Column 10 takes the folder's column 0, falling back to its
                                ' column 1 when column 0 is empty.
                                Me.mainForm.Session2.RecentList.SetValue(10, Me.mainForm.Session2.FolderList.GetValue(0))

                                If Me.mainForm.Session2.FolderList.GetValue(0) = String.Empty Then
                                    Me.mainForm.Session2.RecentList.SetValue(10, Me.mainForm.Session2.FolderList.GetValue(1))
                                End If

                                Me.mainForm.Session2.RecentList.SetValue(4, Me.mainForm.Session2.LogEntries.GetValue(1))
                                Me.mainForm.Session2.RecentList.SetValue(14, Me.mainForm.Session2.LogEntries.GetValue(2))

                                Me.mainForm.Session2.FolderList.Cursors.ResetSearch()

                                ' A second search finds the folder named by column 1 of the
                                ' selected file, the one chosen from LogEntries column 6 above.
                                ' That folder's column 0 (or column 1 when 0 is empty) goes to
                                ' column 9, and its column 2 goes to column 3.
                                If Me.mainForm.Session2.FolderList.Cursors.Find(Me.mainForm.Session2.FileList.GetValue(1)) Then

                                    If Me.mainForm.Session2.FolderList.GetValue(0) = String.Empty Then
                                        Me.mainForm.Session2.RecentList.SetValue(9, Me.mainForm.Session2.FolderList.GetValue(1))
                                    Else
                                        Me.mainForm.Session2.RecentList.SetValue(9, Me.mainForm.Session2.FolderList.GetValue(0))
                                    End If

                                    Me.mainForm.Session2.RecentList.SetValue(3, Me.mainForm.Session2.FolderList.GetValue(2))
                                End If
                            End If

                            ' Column 5 comes from the selected file whether or not either folder
                            ' lookup succeeded.
                            Me.mainForm.Session2.RecentList.SetValue(5, Me.mainForm.Session2.FileList.GetValue(7))

                        Case ViewMode.NewFile

                            ' No search runs for NewFile. Columns 10, 9 and 3 come from whichever
                            ' FolderList record is current, so that folder must already be
                            ' selected when this is called.
                            Me.mainForm.Session2.RecentList.SetValue(10, Me.mainForm.Session2.FolderList.GetValue(1))
                            Me.mainForm.Session2.RecentList.SetValue(4, Me.mainForm.Session2.LogEntries.GetValue(1))
                            Me.mainForm.Session2.RecentList.SetValue(14, Me.mainForm.Session2.LogEntries.GetValue(2))
                            Me.mainForm.Session2.RecentList.SetValue(9, Me.mainForm.Session2.FolderList.GetValue(1))
                            Me.mainForm.Session2.RecentList.SetValue(3, Me.mainForm.Session2.FolderList.GetValue(2))

                        Case ViewMode.EditDate, ViewMode.MoveDate

                            Me.mainForm.Session2.DateGroupList.Cursors.ResetSearch()

                            ' The first ten characters of LogEntries column 5 form the lookup key.
                            ' A value shorter than ten characters makes Substring throw, which
                            ' ends the call before PendingCount changes.
                            If Me.mainForm.Session2.DateGroupList.Cursors.Find(Me.mainForm.Session2.LogEntries.GetValue(5).Substring(0, 10)) Then
                                Me.mainForm.Session2.RecentList.SetValue(9, Me.mainForm.Session2.DateGroupList.GetValue(1))
                            End If

                            ' In this branch, columns 10 and 5 both come from LogEntries column 7,
                            ' and column 3 comes from the file's column 7.
                            Me.mainForm.Session2.RecentList.SetValue(10, Me.mainForm.Session2.LogEntries.GetValue(7))
                            Me.mainForm.Session2.RecentList.SetValue(4, Me.mainForm.Session2.LogEntries.GetValue(1))
                            Me.mainForm.Session2.RecentList.SetValue(14, Me.mainForm.Session2.LogEntries.GetValue(2))
                            Me.mainForm.Session2.RecentList.SetValue(3, Me.mainForm.Session2.FileList.GetValue(7))
                            Me.mainForm.Session2.RecentList.SetValue(5, Me.mainForm.Session2.LogEntries.GetValue(7))

                    End Select

                    ' Cleared after the first record so later records do not overwrite the shared
                    ' columns.
                    isFirst = False
                End If

                Me.mainForm.Session2.RecentList.SetValue(11, String.Empty)

                ' Columns 8, 6 and 7 depend on the type. Edits keep the file's existing column 8.
                ' Moves, copies and new files get a fresh number from fileCount, which is also
                ' written back to LogEntries column 8 so the log row and the queued row carry the
                ' same value. MergeRowChanges later matches FileList records on column 8.
                Select Case status

                    Case ViewMode.EditFile
                        Me.mainForm.Session2.RecentList.SetValue(8, Me.mainForm.Session2.FileList.GetValue(8))
                        Me.mainForm.Session2.RecentList.SetValue(6, Me.mainForm.Session2.FileList.GetValue(3))
                        Me.mainForm.Session2.RecentList.SetValue(7, Me.mainForm.Session2.LogEntries.GetValue(3))

                    Case ViewMode.MoveFile
                        fileCount = fileCount + 1
                        Me.mainForm.Session2.RecentList.SetValue(8, fileCount.ToString())
                        Me.mainForm.Session2.LogEntries.SetValue(8, fileCount.ToString())
                        Me.mainForm.Session2.RecentList.SetValue(6, Me.mainForm.Session2.FileList.GetValue(3))
                        Me.mainForm.Session2.RecentList.SetValue(7, Me.mainForm.Session2.LogEntries.GetValue(3))

                    Case ViewMode.CopyFile
                        fileCount = fileCount + 1
                        Me.mainForm.Session2.RecentList.SetValue(8, fileCount.ToString())
                        Me.mainForm.Session2.LogEntries.SetValue(8, fileCount.ToString())
                        Me.mainForm.Session2.RecentList.SetValue(6, Me.mainForm.Session2.FileList.GetValue(3))
                        Me.mainForm.Session2.RecentList.SetValue(7, Me.mainForm.Session2.LogEntries.GetValue(3))

                    Case ViewMode.EditDate
                        Me.mainForm.Session2.RecentList.SetValue(8, Me.mainForm.Session2.FileList.GetValue(8))
                        ' EditDate takes both columns 6 and 7 from LogEntries column 3, while
                        ' EditFile takes column 6 from the file.
                        Me.mainForm.Session2.RecentList.SetValue(6, Me.mainForm.Session2.LogEntries.GetValue(3))
                        Me.mainForm.Session2.RecentList.SetValue(7, Me.mainForm.Session2.LogEntries.GetValue(3))

                    Case ViewMode.MoveDate
                        fileCount = fileCount + 1
                        Me.mainForm.Session2.RecentList.SetValue(8, fileCount.ToString())
                        Me.mainForm.Session2.LogEntries.SetValue(8, fileCount.ToString())
                        Me.mainForm.Session2.RecentList.SetValue(6, Me.mainForm.Session2.FileList.GetValue(3))
                        Me.mainForm.Session2.RecentList.SetValue(7, Me.mainForm.Session2.LogEntries.GetValue(3))

                    Case ViewMode.NewFile
                        fileCount = fileCount + 1
                        Me.mainForm.Session2.RecentList.SetValue(8, fileCount.ToString())
                        Me.mainForm.Session2.LogEntries.SetValue(8, fileCount.ToString())
                        Me.mainForm.Session2.RecentList.SetValue(6, Me.mainForm.Session2.LogEntries.GetValue(3))
                        Me.mainForm.Session2.RecentList.SetValue(7, Me.mainForm.Session2.LogEntries.GetValue(3))

                End Select

                Me.mainForm.Session2.FolderList.Cursors.ResetSearch()

                ' Column 13 gets a folder's column 1. The folder key is LogEntries column 0 for
                ' the file types and the file's column 0 for the date types; NewFile uses the
                ' current FolderList record without a search.
                Select Case NewStatus

                    Case ViewMode.EditFile, ViewMode.MoveFile, ViewMode.CopyFile
                        folderKey = Me.mainForm.Session2.LogEntries.GetValue(0)
                        If Me.mainForm.Session2.FolderList.Cursors.Find(folderKey) Then
                            Me.mainForm.Session2.RecentList.SetValue(13, Me.mainForm.Session2.FolderList.GetValue(1))
                        End If

                    Case ViewMode.NewFile
                        Me.mainForm.Session2.RecentList.SetValue(13, Me.mainForm.Session2.FolderList.GetValue(1))

                    Case ViewMode.EditDate, ViewMode.MoveDate
                        ' Selects the file referenced by column 6 again and reads its column 0 as
                        ' the folder key.
                        Me.mainForm.Session2.FileList.SelectRecord(CInt(Me.mainForm.Session2.LogEntries.GetValue(6)))
                        fileKey = Me.mainForm.Session2.FileList.GetValue(0)
                        If Me.mainForm.Session2.FolderList.Cursors.Find(fileKey) Then
                            Me.mainForm.Session2.RecentList.SetValue(13, Me.mainForm.Session2.FolderList.GetValue(1))
                        End If

                End Select

                ' Columns 14 and 15 are written for every row; column 14 repeats the value the
                ' first-record block took from the same source.
                Me.mainForm.Session2.RecentList.SetValue(14, Me.mainForm.Session2.LogEntries.GetValue(2))
                Me.mainForm.Session2.RecentList.SetValue(15, Me.mainForm.Session2.LogEntries.GetValue(5))
                ' Column 2 stores the LogEntries index and column 1 the group id.
                ' ProcessPendingChanges and the handlers sort on these two columns and group on
                ' column 1.
                Me.mainForm.Session2.RecentList.SetValue(2, rowIndex.ToString())
                Me.mainForm.Session2.RecentList.SetValue(1, Me.mainForm.Session2.PendingCount.ToString())

                ' Puts FileList back on the record saved at the start of the row.
                Me.mainForm.Session2.FileList.SelectRecord(fileRow)
            Next

            ' Raising PendingCount after the loop gives the next call a different id;
            ' ProcessPendingChanges lowers it again once it has handled a group. Example: with
            ' PendingCount 2, every row of this call carries id 2 and the count becomes 3.
            Me.mainForm.Session2.PendingCount = Me.mainForm.Session2.PendingCount + 1
            ' The commit runs once per call, after all rows have been written.
            Me.mainForm.Session2.LogList.Counters.Commit(False)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stops the scan worker, then applies the newest queued group. RecentList is sorted by columns
    ''' 1 and 2, the last record after sorting decides which handler runs, and that handler
    ''' processes every row sharing the record's id. SetBusy(False) and the PendingCount decrement
    ''' run only if nothing throws before them; for example, a non-numeric type in column 0 skips
    ''' both.
    ''' </summary>
    Friend Sub ProcessPendingChanges()

        Dim rowCount As Integer
        Dim firstId As Integer
        Dim isFirst As Boolean
        Dim rowIndex As Integer

        Try
            Me.mainForm.ScanWorker.StopScan()
            rowCount = 0
            isFirst = True

            firstId = 0
            ' Counts rows from the end until the id changes. The row with the different id is
            ' counted too, because the increment comes before the check. Example: ids 5, 7, 7 at
            ' indexes 0 to 2 give firstId 7 and rowCount 3.
            For rowIndex = Me.mainForm.Session2.RecentList.GetCursor() - 1 To 0 Step -1

                ' Sets the row
                Me.mainForm.Session2.RecentList.SelectRecord(rowIndex)

                ' The first time enters the loop it gets the first id
                If isFirst Then
                    firstId = CInt(Me.mainForm.Session2.RecentList.GetValue(1))
                    isFirst = False
                End If

                rowCount = rowCount + 1

                ' Exit the loop when the next ID is reached
                If CInt(Me.mainForm.Session2.RecentList.GetValue(1)) <> firstId Then
                    Exit For
                End If
            Next

            ' The list-state dirty flag is cleared before the group is applied.
            Me.mainForm._listState.IsDirty = False

            ' Sorting by id and then by source index keeps the rows of each id adjacent, which the
            ' handlers' backward walks from the last record rely on.
            Me.mainForm.Session2.RecentList.Sorter.Clear()
            Me.mainForm.Session2.RecentList.Sorter.Add(1, AppSettings.ResourceLimit06)
            Me.mainForm.Session2.RecentList.Sorter.Add(2, AppSettings.ResourceLimit06)
            Me.mainForm.Session2.RecentList.Sorter.Build()
            Me.mainForm.Session2.RecentList.Sorter.Sort()

            Me.mainForm.Session2.LogList.Counters.Commit(False)

            Me.mainForm.Session2.RecentList.SelectRecord(Me.mainForm.Session2.RecentList.GetCursor() - 1)

            ' All file, date, link and note types go to MergeRowChanges, the folder types go to
            ' UpdateStatusLabels, and RemoveEntries goes to RemoveMarkedRows. Any other value runs
            ' no handler but still reaches SetBusy and the decrement.
            Select Case CInt(Me.mainForm.Session2.RecentList.GetValue(0))

                Case ViewMode.EditFile
                    Me.MergeRowChanges()

                Case ViewMode.EditDate
                    Me.MergeRowChanges()

                Case ViewMode.MoveFile, ViewMode.CopyFile
                    Me.MergeRowChanges()

                Case ViewMode.MoveDate
                    Me.MergeRowChanges()

                Case ViewMode.NewFile
                    Me.MergeRowChanges()

                Case ViewMode.EditLink
                    Me.MergeRowChanges()

                Case ViewMode.EditNote
                    Me.MergeRowChanges()

                Case ViewMode.RenameFolder, ViewMode.DeleteFolder, ViewMode.ShowFolder, ViewMode.HideFolder
                    Me.UpdateStatusLabels()

                Case ViewMode.RemoveEntries
                    Me.RemoveMarkedRows()
            End Select

            Me.mainForm.Browser.SetBusy(False)
            ' Pairs with the increment at the end of ApplyRowChange.
            Me.mainForm.Session2.PendingCount = Me.mainForm.Session2.PendingCount - 1

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the newest group's folder changes (rename, hide, delete, show) to FolderList and
    ''' shows a formatted message in the status label for each row. It then removes the group from
    ''' RecentList and rebuilds the list view and the tree, keeping the scroll position and the
    ''' selection. The group is the run of rows at the end of RecentList that share the last row's
    ''' column 1 id.
    ''' </summary>
    Friend Sub UpdateStatusLabels()

        Dim refresher As ViewRefresher
        Dim firstId As Integer
        Dim isFirst As Boolean
        Dim remaining As ObjectList
        Dim topIndex, rowIndex, renameIndex, hideIndex, deleteIndex, showIndex, removeIndex, itemIndex As Integer
        Dim renamedName As String

        Try

            isFirst = True
            firstId = 0

            For rowIndex = Me.mainForm.Session2.RecentList.GetCursor() - 1 To 0 Step -1

                ' Sets the row
                Me.mainForm.Session2.RecentList.SelectRecord(rowIndex)

                ' The first time enters the loop it gets the first id
                If isFirst Then

                    firstId = CInt(Me.mainForm.Session2.RecentList.GetValue(1))
                    isFirst = False
                End If

                ' Exit the loop when the next ID is reached
                If CInt(Me.mainForm.Session2.RecentList.GetValue(1)) <> firstId Then
                    Exit For
                End If


                ' Column 0 of the queued row is the change type. Each branch finds the folder by
                ' comparing RecentList column 3 with FolderList column 2 and uses column 9 in the
                ' message.
                Select Case CInt(Me.mainForm.Session2.RecentList.GetValue(0))

                    Case ViewMode.RenameFolder

                        renamedName = String.Empty
                        ' All FolderList records are checked with no Exit For, so every folder
                        ' with a matching column 2 is renamed. renamedName holds the last value
                        ' set, or stays empty when nothing matched.
                        For renameIndex = 0 To Me.mainForm.Session2.FolderList.GetCursor() - 1

                            Me.mainForm.Session2.FolderList.SelectRecord(renameIndex)

                            If Me.mainForm.Session2.RecentList.GetValue(3) = Me.mainForm.Session2.FolderList.GetValue(2) Then
                                Me.mainForm.Session2.FolderList.SetValue(0, Me.mainForm.Session2.RecentList.GetValue(9))
                                renamedName = Me.mainForm.Session2.FolderList.GetValue(0)
                            End If
                        Next

                        ' renamedName is copied from the value just written, so both placeholders
                        ' receive RecentList column 9 when a folder matched; otherwise the second
                        ' one is empty.
                        Me.mainForm.StatusLabel().Text = String.Format(AppSettings.ResourceText67, Me.mainForm.Session2.RecentList.GetValue(9), renamedName)

                    Case ViewMode.HideFolder

                        For hideIndex = 0 To Me.mainForm.Session2.FolderList.GetCursor() - 1

                            Me.mainForm.Session2.FolderList.SelectRecord(hideIndex)

                            If Me.mainForm.Session2.RecentList.GetValue(3) = Me.mainForm.Session2.FolderList.GetValue(2) Then
                                ' Hiding stores "-1" in column 3 of the first matching folder;
                                ' ShowFolder below clears the same column.
                                Me.mainForm.Session2.FolderList.SetValue(3, CStr(-1))
                                Exit For
                            End If
                        Next

                        Me.mainForm.StatusLabel().Text = String.Format(AppSettings.ResourceText68, Me.mainForm.Session2.RecentList.GetValue(9))

                    Case ViewMode.DeleteFolder

                        For deleteIndex = 0 To Me.mainForm.Session2.FolderList.GetCursor() - 1

                            Me.mainForm.Session2.FolderList.SelectRecord(deleteIndex)

                            If Me.mainForm.Session2.RecentList.GetValue(3) = Me.mainForm.Session2.FolderList.GetValue(2) Then
                                ' Deletion removes the current record, compacts FolderList and
                                ' re-sorts it by column 2. Exit For is needed because a VB For
                                ' loop evaluates its upper bound once, before the delete shifted
                                ' the indexes.
                                Me.mainForm.Session2.FolderList.Counters.DeleteCurrent()
                                Me.mainForm.Session2.FolderList.Counters.Compact()
                                Me.mainForm.Session2.FolderList.Sorter.Clear()
                                Me.mainForm.Session2.FolderList.Sorter.Add(2, AppSettings.ResourceLimit02)
                                Me.mainForm.Session2.FolderList.Sorter.Build()
                                Me.mainForm.Session2.FolderList.Sorter.Sort()
                                Exit For
                            End If
                        Next

                        Me.mainForm.StatusLabel().Text = String.Format(AppSettings.ResourceText69, Me.mainForm.Session2.RecentList.GetValue(9))

                    Case ViewMode.ShowFolder

                        For showIndex = 0 To Me.mainForm.Session2.FolderList.GetCursor() - 1

                            Me.mainForm.Session2.FolderList.SelectRecord(showIndex)

                            If Me.mainForm.Session2.RecentList.GetValue(3) = Me.mainForm.Session2.FolderList.GetValue(2) Then
                                Me.mainForm.Session2.FolderList.SetValue(3, String.Empty)
                                Exit For
                            End If
                        Next

                        Me.mainForm.StatusLabel().Text = String.Format(AppSettings.ResourceText70, Me.mainForm.Session2.RecentList.GetValue(9))

                End Select

            Next


            ' Keep only the rows of the other IDs
            remaining = New ObjectList
            ' Walks backwards and copies every row whose id is not firstId, so the new list holds
            ' those rows in reverse order until the re-sort below restores id and index order.
            ' Example: ids 3, 3, 4, 4 keep the two id-3 rows as row 1, then row 0.
            For removeIndex = Me.mainForm.Session2.RecentList.GetCursor() - 1 To 0 Step -1

                ' Sets the row
                Me.mainForm.Session2.RecentList.SelectRecord(removeIndex)

                If CInt(Me.mainForm.Session2.RecentList.GetValue(1)) <> firstId Then
                    remaining.Add(Me.mainForm.Session2.RecentList.Records.Item(removeIndex))
                End If
            Next
            ' Replaces the record collection outright, so the handled rows are gone from here on.
            Me.mainForm.Session2.RecentList.Records = remaining

            Me.mainForm.Session2.RecentList.Sorter.Clear()
            Me.mainForm.Session2.RecentList.Sorter.Add(1, AppSettings.ResourceLimit06)
            Me.mainForm.Session2.RecentList.Sorter.Add(2, AppSettings.ResourceLimit06)
            Me.mainForm.Session2.RecentList.Sorter.Build()
            Me.mainForm.Session2.RecentList.Sorter.Sort()


            ' Every list view item gets "1" in sub-item 2 and the Initial state before the
            ' selected item is marked again below.
            For itemIndex = 0 To Me.mainForm.RightListView.Items.Count - 1
                Me.mainForm.RightListView.Items.Item(itemIndex).SubItems(2).Text = CStr(1)
                Me.mainForm._listState.ItemStates(itemIndex) = AppSettings.ItemState.Initial
            Next

            Me.mainForm._listState.HoverIndex = -1

            ' With no selection (-1) the selected item is not marked and the refresh goes on.
            If Me.mainForm._listState.SelectedIndex > -1 Then
                Me.mainForm.RightListView.Items(Me.mainForm._listState.SelectedIndex).Selected = True

                ' The selected item is marked active in ScanState and given "3" in sub-item 2, and
                ' only its bounds are repainted.
                Me.mainForm.ScanState.MarkActive(Me.mainForm._listState.SelectedIndex)
                Me.mainForm.RightListView.Items(Me.mainForm._listState.SelectedIndex).SubItems(2).Text = CStr(3)
                Me.mainForm.RightListView.Invalidate(Me.mainForm.RightListView.Items(Me.mainForm._listState.SelectedIndex).Bounds, False)
            End If

            Me.mainForm.FilePanelState.Focus()

            ' The top visible index is saved before each rebuild and restored after it. If a
            ' rebuild leaves no item at that index, Items(topIndex) throws and the Catch ends the
            ' method before the remaining steps.
            topIndex = Me.mainForm.RightListView.TopItem.Index

            ' InitializeFirstSession runs before RebuildForCurrentView, and InitializeThirdSession
            ' runs before RebuildTreeView; the same ViewRefresher instance serves both rebuilds.
            Me.mainForm.InitializeFirstSession()

            refresher = New ViewRefresher(Me.mainForm)
            refresher.RebuildForCurrentView(False)

            ' Sets the scroll position
            Me.mainForm.RightListView.TopItem = Me.mainForm.RightListView.Items(topIndex)

            ' Sets the scroll position
            Me.mainForm.RightListView.TopItem = Me.mainForm.RightListView.Items(topIndex)
            ' After each rebuild, the hover index is cleared and the saved selection is applied
            ' again to the item at the same index.
            Me.mainForm._listState.HoverIndex = -1

            If Me.mainForm._listState.SelectedIndex > -1 Then

                ' Re-adds the selection to the item
                Me.mainForm.RightListView.Items(Me.mainForm._listState.SelectedIndex).Selected = True
            End If

            Me.mainForm.InitializeThirdSession()


            topIndex = Me.mainForm.RightListView.TopItem.Index
            refresher.RebuildTreeView(False)

            ' Sets the scroll position
            Me.mainForm.RightListView.TopItem = Me.mainForm.RightListView.Items(topIndex)

            ' Sets the scroll position
            Me.mainForm.RightListView.TopItem = Me.mainForm.RightListView.Items(topIndex)
            Me.mainForm._listState.HoverIndex = -1

            If Me.mainForm._listState.SelectedIndex > -1 Then

                ' Re-adds the selection to the item
                Me.mainForm.RightListView.Items(Me.mainForm._listState.SelectedIndex).Selected = True
            End If

            ' RebuildMainList and RefreshLayout come last, after both rebuilds have restored the
            ' scroll position and the selection.
            Me.mainForm.RebuildMainList()
            Me.mainForm.RefreshLayout()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles a RemoveEntries group. The rows sharing the last row's id are walked, but no branch
    ''' changes anything per row, so the effect is to remove that group from RecentList, re-sort by
    ''' columns 1 and 2 and reload the browser.
    ''' </summary>
    Friend Sub RemoveMarkedRows()

        Dim firstId As Integer
        Dim isFirst As Boolean
        Dim remaining As ObjectList
        Dim rowIndex, removeIndex As Integer

        Try
            isFirst = True

            firstId = 0
            For rowIndex = Me.mainForm.Session2.RecentList.GetCursor() - 1 To 0 Step -1

                ' Sets the row
                Me.mainForm.Session2.RecentList.SelectRecord(rowIndex)

                ' The first time enters the loop it gets the first id
                If isFirst Then
                    firstId = CInt(Me.mainForm.Session2.RecentList.GetValue(1))
                    isFirst = False
                End If

                ' Exit the loop when the next ID is reached
                If CInt(Me.mainForm.Session2.RecentList.GetValue(1)) <> firstId Then
                    Exit For
                End If

                ' The RemoveEntries case has an empty body, so rows of any type in the group pass
                ' through unchanged.
                Select Case CInt(Me.mainForm.Session2.RecentList.GetValue(0))

                    Case ViewMode.RemoveEntries

                End Select

            Next


            ' Keep only the rows of the other IDs
            remaining = New ObjectList
            ' This is the same reverse copy as in UpdateStatusLabels; the re-sort below puts the
            ' kept rows back in id and index order.
            For removeIndex = Me.mainForm.Session2.RecentList.GetCursor() - 1 To 0 Step -1

                ' Sets the row
                Me.mainForm.Session2.RecentList.SelectRecord(removeIndex)

                If CInt(Me.mainForm.Session2.RecentList.GetValue(1)) <> firstId Then
                    remaining.Add(Me.mainForm.Session2.RecentList.Records.Item(removeIndex))
                End If
            Next
            Me.mainForm.Session2.RecentList.Records = remaining

            Me.mainForm.Session2.RecentList.Sorter.Clear()
            Me.mainForm.Session2.RecentList.Sorter.Add(1, AppSettings.ResourceLimit06)
            Me.mainForm.Session2.RecentList.Sorter.Add(2, AppSettings.ResourceLimit06)
            Me.mainForm.Session2.RecentList.Sorter.Build()
            Me.mainForm.Session2.RecentList.Sorter.Sort()

            ' Reload and RefreshLayout run only after RecentList has been shortened and re-sorted.
            Me.mainForm.Browser.Reload()
            Me.mainForm.RefreshLayout()

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Copies the newest group's edits into FileList, matching records on column 8, and marks files
    ''' for removal on move, copy, move-date and new-file rows. The first row reached is copied into
    ''' LogList, and the edit branches take some values from that copy, so every row of the group
    ''' shares them. Afterward, RecentList loses the group, the main list is rebuilt and the
    ''' selected list item is marked again.
    ''' </summary>
    Friend Sub MergeRowChanges()

        Dim firstId As Integer
        Dim hasDeleted, isFirst As Boolean
        Dim remaining As ObjectList
        Dim rowIndex As Integer
        Dim changeType As ViewMode
        Dim editIndex, dateIndex, noteIndex, deleteIndex As Integer
        Dim kept As ObjectList
        Dim keepIndex, removeIndex, itemIndex As Integer

        Try
            isFirst = True
            firstId = 0
            hasDeleted = False

            For rowIndex = Me.mainForm.Session2.RecentList.GetCursor() - 1 To 0 Step -1

                ' Sets the row
                Me.mainForm.Session2.RecentList.SelectRecord(rowIndex)

                ' The first time enters the loop it gets the first id
                If isFirst Then

                    firstId = CInt(Me.mainForm.Session2.RecentList.GetValue(1))
                    ' LogList is reset and filled from the current RecentList record only once,
                    ' for the row at the last index. Its columns 3 and 5 then feed the EditFile
                    ' and EditDate branches for every row in the group.
                    Me.mainForm.Session2.LogList.Counters.Reset()
                    Me.mainForm.Session2.LogList.Counters.CopyFrom(Me.mainForm.Session2.RecentList)
                    isFirst = False
                End If

                ' Exit the loop when the next ID is reached
                If CInt(Me.mainForm.Session2.RecentList.GetValue(1)) <> firstId Then
                    Exit For
                End If


                changeType = CType(CInt(Me.mainForm.Session2.RecentList.GetValue(0)), ViewMode)

                Select Case changeType

                    Case ViewMode.EditFile

                        ' Only the first FileList record whose column 8 equals the queued row's
                        ' column 8 is updated; if none matches, the row has no effect.
                        For editIndex = 0 To Me.mainForm.Session2.FileList.GetCursor() - 1

                            Me.mainForm.Session2.FileList.SelectRecord(editIndex)

                            If Me.mainForm.Session2.FileList.GetValue(8) = Me.mainForm.Session2.RecentList.GetValue(8) Then
                                ' For EditFile, the file's column 1 comes from LogList column 3,
                                ' its column 3 from the queued row's column 6, and its column 7
                                ' from the queued row's column 5.
                                Me.mainForm.Session2.FileList.SetValue(1, Me.mainForm.Session2.LogList.GetValue(3))
                                Me.mainForm.Session2.FileList.SetValue(3, Me.mainForm.Session2.RecentList.GetValue(6))
                                Me.mainForm.Session2.FileList.SetValue(7, Me.mainForm.Session2.RecentList.GetValue(5))
                                Exit For
                            End If
                        Next

                    Case ViewMode.EditDate

                        For dateIndex = 0 To Me.mainForm.Session2.FileList.GetCursor() - 1

                            Me.mainForm.Session2.FileList.SelectRecord(dateIndex)

                            If Me.mainForm.Session2.FileList.GetValue(8) = Me.mainForm.Session2.RecentList.GetValue(8) Then
                                ' EditDate writes the same three file columns as EditFile but from
                                ' other sources: column 7 from LogList column 3 and column 1 from
                                ' LogList column 5.
                                Me.mainForm.Session2.FileList.SetValue(7, Me.mainForm.Session2.LogList.GetValue(3))
                                Me.mainForm.Session2.FileList.SetValue(3, Me.mainForm.Session2.RecentList.GetValue(6))
                                Me.mainForm.Session2.FileList.SetValue(1, Me.mainForm.Session2.LogList.GetValue(5))
                                Exit For
                            End If
                        Next

                    Case ViewMode.EditNote, ViewMode.EditLink

                        For noteIndex = 0 To Me.mainForm.Session2.FileList.GetCursor() - 1

                            Me.mainForm.Session2.FileList.SelectRecord(noteIndex)

                            If Me.mainForm.Session2.FileList.GetValue(8) = Me.mainForm.Session2.RecentList.GetValue(8) Then
                                Me.mainForm.Session2.FileList.SetValue(3, Me.mainForm.Session2.RecentList.GetValue(6))
                                Exit For
                            End If
                        Next

                    ' These types mark the matching file with "0" in column 4 instead of removing
                    ' it inside the loop, so the indexes being walked stay valid; hasDeleted
                    ' triggers the removal pass below.
                    Case ViewMode.MoveFile, ViewMode.MoveDate, ViewMode.NewFile, ViewMode.CopyFile

                        For deleteIndex = 0 To Me.mainForm.Session2.FileList.GetCursor() - 1

                            Me.mainForm.Session2.FileList.SelectRecord(deleteIndex)

                            If Me.mainForm.Session2.FileList.GetValue(8) = Me.mainForm.Session2.RecentList.GetValue(8) Then
                                Me.mainForm.Session2.FileList.SetValue(4, CStr(0))
                                hasDeleted = True
                                Exit For
                            End If
                        Next

                End Select

            Next


            ' The pass keeps, in their original order, the files whose column 4 is not "0". Any
            ' file already carrying "0" from an earlier step is dropped as well.
            If hasDeleted Then

                kept = New ObjectList
                For keepIndex = 0 To Me.mainForm.Session2.FileList.GetCursor() - 1

                    Me.mainForm.Session2.FileList.SelectRecord(keepIndex)

                    If Me.mainForm.Session2.FileList.GetValue(4) <> (0).ToString() Then
                        kept.Add(Me.mainForm.Session2.FileList.Records.Item(keepIndex))
                    End If
                Next
                Me.mainForm.Session2.FileList.Records = Nothing
                Me.mainForm.Session2.FileList.Records = kept
            End If

            ' RecentList is sorted by column 8 before RebuildMainList runs; the id-based sort is
            ' applied again only after the group has been removed.
            Me.mainForm.Session2.RecentList.Sorter.Clear()
            Me.mainForm.Session2.RecentList.Sorter.Add(8, AppSettings.ResourceLimit02)
            Me.mainForm.Session2.RecentList.Sorter.Build()
            Me.mainForm.Session2.RecentList.Sorter.Sort()

            Me.mainForm.RebuildMainList()

            ' Keep only the rows of the other IDs
            remaining = New ObjectList
            ' Removes the group by id while copying the other rows backwards; the sort that
            ' follows restores column 1 and column 2 order.
            For removeIndex = Me.mainForm.Session2.RecentList.GetCursor() - 1 To 0 Step -1

                ' Sets the row
                Me.mainForm.Session2.RecentList.SelectRecord(removeIndex)

                If CInt(Me.mainForm.Session2.RecentList.GetValue(1)) <> firstId Then
                    remaining.Add(Me.mainForm.Session2.RecentList.Records.Item(removeIndex))
                End If
            Next
            Me.mainForm.Session2.RecentList.Records = remaining

            Me.mainForm.Session2.RecentList.Sorter.Clear()
            Me.mainForm.Session2.RecentList.Sorter.Add(1, AppSettings.ResourceLimit06)
            Me.mainForm.Session2.RecentList.Sorter.Add(2, AppSettings.ResourceLimit06)
            Me.mainForm.Session2.RecentList.Sorter.Build()
            Me.mainForm.Session2.RecentList.Sorter.Sort()

            ' Each item is reset in the same way as in UpdateStatusLabels before the selected item
            ' is marked again.
            For itemIndex = 0 To Me.mainForm.RightListView.Items.Count - 1
                Me.mainForm.RightListView.Items.Item(itemIndex).SubItems(2).Text = CStr(1)
                Me.mainForm._listState.ItemStates(itemIndex) = AppSettings.ItemState.Initial
            Next

            Me.mainForm._listState.HoverIndex = -1

            ' SelectedIndex is used here without a -1 test. With no selection, Items(-1) throws,
            ' and the Catch skips the marking and the focus call.
            Me.mainForm.RightListView.Items(Me.mainForm._listState.SelectedIndex).Selected = True

            Me.mainForm.ScanState.MarkActive(Me.mainForm._listState.SelectedIndex)
            Me.mainForm.RightListView.Items(Me.mainForm._listState.SelectedIndex).SubItems(2).Text = CStr(3)
            Me.mainForm.RightListView.Invalidate(Me.mainForm.RightListView.Items(Me.mainForm._listState.SelectedIndex).Bounds, False)

            Me.mainForm.FilePanelState.Focus()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies each LogList record, from index 0 up, into RecentList by resetting RecentList's
    ''' counters and calling CopyFrom while LogList is positioned on that record.
    ''' </summary>
    Friend Sub CopyPendingRows()

        Dim rowIndex As Integer

        Try
            For rowIndex = 0 To Me.mainForm.Session2.LogList.GetCursor() - 1

                ' Sets the row
                Me.mainForm.Session2.LogList.SelectRecord(rowIndex)
                Me.mainForm.Session2.RecentList.Counters.Reset()

                ' OpacityLevel is set to 1 through VolatileWrite for every record, as in
                ' ApplyRowChange.
                Threading.Thread.VolatileWrite(Me.mainForm.OpacityLevel, CObj(1))
                Me.mainForm.Session2.RecentList.Counters.CopyFrom(Me.mainForm.Session2.LogList)
            Next

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Other Names"

    ' Both names log the pending rows: LogList rows are copied into RecentList.

    Friend Sub Flush()
        ' Flush adds no logic of its own; exceptions are handled inside CopyPendingRows.
        CopyPendingRows()
    End Sub

#End Region
End Class
