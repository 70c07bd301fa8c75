''' <summary>
''' Scans folders on disk for files whose extension is enabled and which pass the date and size
''' filters, then merges what it finds into the session's file and folder tables. StartScan drives
''' one pass: CanScan, build _extensions, ScanFolders to pick the roots, ScanTree to descend,
''' ScanFolder to read each folder's files into the scratch tables _files and _folders, then
''' PrepareScan or RestoreResults, then FinishScan. _nextFolderId links each file record to its
''' folder record. ImportMode, ZoomMode and _scanState on the main form carry the run state between
''' these calls and the scan worker. They are always accessed through VolatileRead and
''' VolatileWrite.
''' </summary>
Friend NotInheritable Class DirectoryScanner

    ''' <summary>
    ''' The form through which this class reaches every control, session table and run flag it uses.
    ''' </summary>
    Private _main As LordeTra.frmMain
    Private _folderCount As Integer = 0
    Private _fileCount As Integer = 0
    ''' <summary>
    ''' The ID shared by a folder record's column 2 and the columns 0 and 1 of that folder's file
    ''' records. ScanFolders resets it to 100 for each scan. It only advances when a folder has at
    ''' least one accepted file.
    ''' </summary>
    Private _nextFolderId As Long = 0

    ''' <summary>
    ''' Reset to 0 by ScanFolders and read by ScanTree to decide when to refresh the path label.
    ''' </summary>
    Private _visitCount As Integer = 0
    ''' <summary>
    ''' Leaf, depth and upper-cased parts of the pending search path, filled in by ScanFolders. For
    ''' a path that splits into three parts, the depth is 2 and the leaf is the third part.
    ''' </summary>
    Private _pendingLeaf As String = String.Empty
    Private _pendingDepth As Integer = 0
    Private _pendingParts() As String
    ''' <summary>
    ''' Same breakdown as the pending fields, taken from the active search path.
    ''' </summary>
    Private _activeLeaf As String = String.Empty
    Private _activeDepth As Integer = 0
    Private _activeParts() As String
    Private _started As Boolean = False
    ''' <summary>
    ''' Scratch folder records for the current scan: column 1 holds the path without a trailing
    ''' separator, and column 2 holds the folder ID.
    ''' </summary>
    Private _folders As DirectoryUpdate
    ''' <summary>
    ''' Scratch file records for the current scan, filled by ScanFolder and merged or copied into
    ''' the session file table afterwards.
    ''' </summary>
    Private _files As FileUndoSchema
    ''' <summary>
    ''' Collects old file records whose stored date differs from the new one, plus old records with
    ''' no match at all. ScanFolders creates a fresh table for each scan.
    ''' </summary>
    Friend PendingList As FileUndoSchema
    ''' <summary>
    ''' Reset by PrepareScan and reported in a message when it is above zero.
    ''' </summary>
    Private _skippedCount As Integer
    ''' <summary>
    ''' Set by ScanTree to the upper-cased first character of a folder path while it descends in
    ''' recursive mode.
    ''' </summary>
    Private _driveLetter As String = String.Empty
    ''' <summary>
    ''' Cleared by both CancelScan and StartScan.
    ''' </summary>
    Private _tracking As Boolean = False

    Private _changeCount As Integer = 0
    ''' <summary>
    ''' Include and exclude folder lists, built by ScanFolders from the tree table, with each path
    ''' ending in the separator string. The two index fields let ScanTree resume its search of these
    ''' lists from a saved position instead of from the start.
    ''' </summary>
    Private _includes As ExcludeSchema
    Private _includeIndex As Integer = 0
    Private _excludes As ExcludeSchema
    Private _excludeIndex As Integer
    ''' <summary>
    ''' Written by every ScanTree call, so after a top-level call returns it holds the value left by
    ''' the last folder examined anywhere in that recursion. ScanFolders uses it to decide whether
    ''' to stop.
    ''' </summary>
    Private _hasSubfolders As Boolean = False
    ''' <summary>
    ''' Upper-cased extensions without their leading prefix string, built by StartScan. ScanFolder
    ''' checks each file against this list through IsExtensionAllowed.
    ''' </summary>
    Private _extensions As System.Collections.ArrayList

    ''' <summary>
    ''' Stores the form only; nothing is scanned or loaded here.
    ''' </summary>
    Public Sub New(ByVal mainForm As LordeTra.frmMain)
        Try
            Me._main = mainForm
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the stored results and starts the scan worker with ZoomMode set to 1. That setting
    ''' makes StartScan take the RestoreResults path instead of the PrepareScan merge.
    ''' </summary>
    Friend Sub CancelScan()

        Try

            ' ImportMode 1 means a run is already under way, so a second request does nothing.
            If Threading.Thread.VolatileRead(Me._main.ImportMode) = 1 Then Return

            Me._tracking = False
            If Me.CanScan() = False Then Return

            ' ImportMode is set before the question is shown, so a repeated request made while the
            ' dialog is open returns at the check above.
            Threading.Thread.VolatileWrite(Me._main.ImportMode, 1)

            ' The user is only asked to confirm when there are stored file records to lose.
            ' Answering No puts ImportMode back to 0, so a later request can run.
            If Me._main.Session2.FileTable.GetCursor() > 0 Then
                Me._main.Cursor = Cursors.Arrow
                If Me._main.Archive().ShowMessageCore(StringTable.Lookup(-1894260482), StringTable.Lookup(-1894260506), MessageBar.MessageButtons.YesNo, -1, -1, True) = MsgBoxResult.No Then
                    Threading.Thread.VolatileWrite(Me._main.ImportMode, 0)
                    Exit Sub

                End If
            End If

            ' File, folder and link records and the views are all emptied before the state is
            ' saved. The saved state therefore holds no old results when the worker starts.
            Me._main.Session2.FileTable.Counters.ClearRecords(False)
            Me._main.Session2.FolderTable.Counters.ClearRecords(False)
            Me._main.Session2.LinkTable.Counters.ClearRecords(False)
            Me._main.Session2.ClearViews()
            Me._main.Session2.SaveState(False, StringTable.Lookup(-1894316815))
            Me._main.ScanProgressBar().Visible = True
            Me._main.ExportFilterValue().ResetDisplay()
            ' ZoomMode 1 selects the plain copy in StartScan.
            Threading.Thread.VolatileWrite(Me._main.ZoomMode, 1)
            Me._main.ScanWorker.StartWork()
            ' Written only after the worker has been started.
            Threading.Thread.VolatileWrite(Me._main.CloseConfirmed, 0)
            Return

        Catch ex As Exception

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Starts the scan worker with ZoomMode 0, so StartScan merges the new scan into the existing
    ''' records through PrepareScan.
    ''' </summary>
    Friend Sub ResumeScan()

        Try

            If Threading.Thread.VolatileRead(Me._main.ImportMode) = 1 Then Return
            ' When CloseConfirmed is 1, a message is shown and no run is started.
            If Threading.Thread.VolatileRead(Me._main.CloseConfirmed) = 1 Then
                Me._main.Archive().ShowMessageCore(StringTable.Lookup(-1894260304), StringTable.Lookup(-1894260322), MessageBar.MessageButtons.OK, -1, -1, True)

                Return
            End If

            Threading.Thread.VolatileWrite(Me._main.ZoomMode, 0)

            ' ImportMode is set before the worker starts, so another request made meanwhile
            ' returns at the first check.
            Threading.Thread.VolatileWrite(Me._main.ImportMode, 1)
            Me._main.ScanProgressBar().Visible = True
            Me._main.ExportFilterValue().ResetDisplay()

            Me._main.ScanWorker.StartWork()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs one complete scan. SuspendView is paired with ResumeView in the Finally block, which
    ''' also re-enables every control turned off during the run, whether the scan succeeds, fails or
    ''' throws.
    ''' </summary>
    Friend Sub StartScan()

        Try
            Me._main.Browser.SuspendView()

            ' ImportMode is set to 1 by the caller, so it has to be put back to 0 here. Otherwise
            ' no later scan could start.
            If Me.CanScan() = False Then
                Threading.Thread.VolatileWrite(Me._main.ImportMode, 0)
                Return

            End If

            Dim strFilename As String = AppSettings.AppDataFolder & StringTable.Lookup(-1894263849)
            Dim oStreamWriter As System.IO.StreamWriter

            ' Opened in append mode. A failed write is ignored, and the writer is closed in the
            ' Finally block either way.
            oStreamWriter = New System.IO.StreamWriter(strFilename, True)

            Try
                oStreamWriter.Write(StringTable.Lookup(-1894315122))

            Catch inner As Exception

            Finally

                oStreamWriter.Close()
                oStreamWriter.Dispose()
                oStreamWriter = Nothing

            End Try

            ' The date and size filters are disabled while ScanFolder reads their values, so the
            ' values cannot change partway through a scan.
            Me._main.FilterPanel().ModifiedAfter().Enabled = False
            Me._main.FilterPanel().UseModifiedAfter().Enabled = False
            Me._main.FilterPanel().MaxSizeMB().Enabled = False

            Me._main.ExportFilterValue().TitleLabel().Text = StringTable.Lookup(-1894260287)

            Me._extensions = New System.Collections.ArrayList

            ' Each extension record with a non-empty column 5 contributes its column 1 value,
            ' upper-cased, with a leading prefix string removed when the value is longer than one
            ' character. For example, a column 1 of "txt" becomes "TXT". Records with an empty
            ' column 5 are left out, so their files are never collected.
            For extensionIndex As Integer = 0 To Me._main.Session2.ExtensionTable.GetCursor() - 1
                Dim newextension As String

                Me._main.Session2.ExtensionTable.SelectRecord(extensionIndex)

                newextension = Me._main.Session2.ExtensionTable.GetValue(1).ToUpper()

                If Me._main.Session2.ExtensionTable.GetValue(5) <> String.Empty Then
                    If newextension.StartsWith(StringTable.Lookup(-1894293728)) And newextension.Length > 1 Then
                        newextension = newextension.Substring(1, newextension.Length - 1)
                    End If

                    Me._extensions.Add(newextension)
                End If

            Next

            Me._tracking = False

            Threading.Thread.VolatileWrite(Me._main.ImportMode, 1)

            ' The selection and top row are saved here so that FinishScan can restore them after
            ' the list is rebound. SavedTopIndex is -1 when the list shows no rows.
            Me._main._listState.SavedSelection = Me._main._listState.Selection

            If Me._main.RightListView.TopItem IsNot Nothing Then
                Me._main._listState.SavedTopIndex = Me._main.RightListView.TopItem.Index
            Else
                Me._main._listState.SavedTopIndex = -1
            End If

            Me._main.ScanProgressBar().Value = 0

            Dim scanned As Boolean

            scanned = Me.ScanFolders()

            If scanned = True Then
                ' ZoomMode 1, set by CancelScan, copies the scan over the emptied tables. Any
                ' other value merges it into the existing records. Both paths show the same
                ' message on failure.
                If Threading.Thread.VolatileRead(Me._main.ZoomMode) = 1 Then
                    If Me.RestoreResults() = False Then

                        Me._main.Archive().ShowMessageCore(StringTable.Lookup(-1894260443), StringTable.Lookup(-1894260463), MessageBar.MessageButtons.OK, -1, -1, True)

                    End If

                Else
                    If Me.PrepareScan() = False Then

                        Me._main.Archive().ShowMessageCore(StringTable.Lookup(-1894260443), StringTable.Lookup(-1894260463), MessageBar.MessageButtons.OK, -1, -1, True)

                    End If

                End If

            Else
                Me._main.Archive().ShowMessageCore(StringTable.Lookup(-1894260400), StringTable.Lookup(-1894260039), MessageBar.MessageButtons.OK, -1, -1, True)

            End If

            ' Runs on both success and failure, because it releases the scratch tables that
            ' ScanFolders created.
            Me.FinishScan(scanned)
            Return

        Catch ex As Exception

        Finally
            Me._main.Browser.ResumeView()
            Me._main.ScanProgressBar().Visible = False
            Me._main.Queue().Enabled = True
            Me._main.Grabber().Enabled = True
            Me._main.FilterPanel().ModifiedAfter().Enabled = True

            Me._main.FilterPanel().UseModifiedAfter().Enabled = True
            Me._main.FilterPanel().MaxSizeMB().Enabled = True

            ' The status text is reset even when the scan fails or throws.
            Me._main.StatusLabel().Text = AppSettings.ResourceText64
        End Try

    End Sub

    ''' <summary>
    ''' Merges the new scan in _files and _folders into the session tables. Old and new file records
    ''' are both keyed by upper-cased folder path plus file name, sorted, and walked together once.
    ''' Matches with equal dates keep their old columns 8 and 10; other old records go to
    ''' PendingList. The session tables are then replaced by the new records. Returns False if any
    ''' step throws.
    ''' </summary>
    Friend Function PrepareScan() As Boolean

        Dim iCurrentSum As Integer

        Try

            Me._skippedCount = 0

            PrepareScan = True

            Me._main.Session2.MissingTable.Counters.ClearRecords(False)

            Me._main.ScanProgressBar().Value = 0
            Me._main.ScanProgressBar().Visible = True
            Me._main._listState.FocusIndex = -1
            ' Sorts the scratch file records by folder ID. Column 6 then stores each record's
            ' position in that order.
            Me._files.Sorter.ClearKeys()
            Me._files.Sorter.AddKey(1, AppSettings.ResourceLimit02)
            Me._files.Sorter.Build()
            Me._files.Sorter.Apply()

            Dim fileIndex As Integer

            For fileIndex = 0 To Me._files.GetCursor() - 1
                Me._files.SelectRecord(fileIndex)
                Me._files.SetValue(6, fileIndex.ToString())
            Next

            Dim siTotalJumps As Integer = 0
            Dim n As Integer

            For n = 0 To Me._folders.GetCursor() - 1
                Me._folders.SelectRecord(n)
                If CInt(Me._folders.GetValue(2)) > siTotalJumps Then siTotalJumps = CInt(Me._folders.GetValue(2))
            Next

            Me._main.ExportFilterValue()._statusText = StringTable.Lookup(-1894259970)
            Me._main.ExportFilterValue().ProgressLabel().Text = String.Format(AppSettings.ResourceText79, StringTable.Lookup(-1894297362), StringTable.Lookup(-1894297362))
            Me._main.ExportFilterValue().TitleLabel().Invalidate()
            Me._main.ExportFilterValue().CountLabel().Visible = True
            Me._main.ExportFilterValue().FolderProgress().Value = 0
            Me._main.ExportFilterValue().Invalidate()

            Application.DoEvents()

            ' The session folder table is sorted by ID before the loop below looks up each old
            ' file's folder by the ID in its column 0.
            Me._main.Session2.FolderTable.Sorter.ClearKeys()
            Me._main.Session2.FolderTable.Sorter.AddKey(2, AppSettings.ResourceLimit02)
            Me._main.Session2.FolderTable.Sorter.Build()
            Me._main.Session2.FolderTable.Sorter.Apply()

            iCurrentSum = 0

            Dim recordIndex As Integer

            ' Column 1 of each old file becomes its folder path in upper case, and column 3 its
            ' name in upper case, which forms the comparison key. Column 4 gets a marker that a
            ' match clears later. iCurrentSum ends as the largest column 8 value among the old
            ' records.
            For recordIndex = 0 To Me._main.Session2.FileTable.GetCursor() - 1
                Me._main.Session2.FileTable.SelectRecord(recordIndex)
                If Me._main.Session2.FolderTable.Cursors.Seek(Me._main.Session2.FileTable.GetValue(0)) = True Then
                    Me._main.Session2.FileTable.SetValue(1, Me._main.Session2.FolderTable.GetValue(1).ToUpper())
                    Me._main.Session2.FileTable.SetValue(3, Me._main.Session2.FileTable.GetValue(2).ToUpper())
                Else
                    ' When the folder is not found, the path part of the key is empty.
                    Me._main.Session2.FileTable.SetValue(1, String.Empty)
                End If
                If CInt(Me._main.Session2.FileTable.GetValue(8)) > iCurrentSum Then iCurrentSum = CInt(Me._main.Session2.FileTable.GetValue(8))
                Me._main.Session2.FileTable.SetValue(4, StringTable.Lookup(-1894262168))
            Next

            ' Same key-building for the new records, with the scratch folder table as the lookup.
            ' Column 3 already holds the file name copied by ScanFolder.
            Me._folders.Sorter.ClearKeys()
            Me._folders.Sorter.AddKey(2, AppSettings.ResourceLimit02)
            Me._folders.Sorter.Build()
            Me._folders.Sorter.Apply()

            Dim newFileIndex As Integer

            For newFileIndex = 0 To Me._files.GetCursor() - 1
                Me._files.SelectRecord(newFileIndex)
                If Me._folders.Cursors.Seek(Me._files.GetValue(0)) Then
                    Me._files.SetValue(1, Me._folders.GetValue(1).ToUpper())
                    Me._files.SetValue(3, Me._files.GetValue(3).ToUpper())
                Else
                    Me._files.SetValue(1, String.Empty)
                End If
            Next

            ' Both tables are sorted by path and then name, so the walk below compares them in a
            ' single forward pass.
            Me._files.Sorter.ClearKeys()
            Me._files.Sorter.AddKey(1, 1024)
            Me._files.Sorter.AddKey(3, 256)
            Me._files.Sorter.Build()
            Me._files.Sorter.Apply()

            Me._main.Session2.FileTable.Sorter.ClearKeys()
            Me._main.Session2.FileTable.Sorter.AddKey(1, 1024)
            Me._main.Session2.FileTable.Sorter.AddKey(3, 256)
            Me._main.Session2.FileTable.Sorter.Build()
            Me._main.Session2.FileTable.Sorter.Apply()

            Dim Jx As Integer
            Jx = 0

            ' Only runs when there are old records. With none, every new record keeps its own
            ' column 8 and is copied unchanged below.
            If Me._main.Session2.FileTable.GetCursor() > 0 Then
                Dim compareIndex As Integer

                ' compareIndex walks the new records and Jx the old ones. With old keys A and C
                ' and new keys A, B and C: A matches A and Jx moves to C, B sorts before C and
                ' counts as new, and C matches C.
                For compareIndex = 0 To Me._files.GetCursor() - 1

                    Me._files.SelectRecord(compareIndex)

                    ' Column 8 is cleared so that a new record without a match gets a fresh number
                    ' in the copy loop below.
                    Me._files.SetValue(8, String.Empty)

                    Dim i As String
                    Dim j As String

                    i = Me._files.GetValue(1) & StringTable.Lookup(-1894306900) & Me._files.GetValue(3)

                    Me._main.Session2.FileTable.SelectRecord(Jx)
                    j = Me._main.Session2.FileTable.GetValue(1) & StringTable.Lookup(-1894306900) & Me._main.Session2.FileTable.GetValue(3)

                    ' With equal keys and equal column 5 dates, the file is unchanged: it inherits
                    ' columns 10 and 8 from the old record, and the old record loses its marker.
                    ' With a different date, the old record is copied into PendingList. Jx moves
                    ' on in both cases.
                    If i = j Then
                        If Me._main.Session2.FileTable.GetValue(5) = Me._files.GetValue(5) Then
                            Me._files.SetValue(10, Me._main.Session2.FileTable.GetValue(10))
                            Me._files.SetValue(8, Me._main.Session2.FileTable.GetValue(8))
                            Me._main.Session2.FileTable.SetValue(4, String.Empty)
                        Else
                            Me.PendingList.Counters.AddRecord()
                            Me.PendingList.Counters.CopyRecord(Me._main.Session2.FileTable)
                        End If

                        Jx = Jx + 1

                    ElseIf i > j Then

                        ' The new key sorts after the old one, so old records are passed over
                        ' until one sorts at or after the new key. The records passed over keep
                        ' their column 4 tag.
                        Do

                            ' When the old records run out, the whole comparison stops. Old
                            ' records not yet reached keep their marker.
                            Jx = Jx + 1

                            Me._main.Session2.FileTable.SelectRecord(Jx)

                            If Me._main.Session2.FileTable.GetRecordIndex() = -1 Then Exit For

                            j = Me._main.Session2.FileTable.GetValue(1) & StringTable.Lookup(-1894306900) & Me._main.Session2.FileTable.GetValue(3)

                        Loop Until j >= i

                        ' An old record with the same key is compared on the next pass over
                        ' this new record.
                        If j = i Then compareIndex = compareIndex - 1

                    ElseIf i < j Then

                    End If

                Next

            End If

            ' Every old record still carrying the marker had no matching key in the new scan, so
            ' it is added to PendingList.
            Dim oldFileIndex As Integer

            For oldFileIndex = 0 To Me._main.Session2.FileTable.GetCursor() - 1

                Me._main.Session2.FileTable.SelectRecord(oldFileIndex)
                If Me._main.Session2.FileTable.GetValue(4) = StringTable.Lookup(-1894262168) Then

                    Me.PendingList.Counters.AddRecord()
                    Me.PendingList.Counters.CopyRecord(Me._main.Session2.FileTable)

                End If
            Next

            ' The old file records are dropped once all comparisons are done. The table is then
            ' refilled from the new scan.
            Me._main.Session2.FileTable.Counters.ClearRecords(False)

            ' New numbers start one above the highest old number. If the largest old column 8 is
            ' 41, the first unmatched new file gets 42 and the next gets 43.
            iCurrentSum += 1

            Dim copyIndex As Integer

            For copyIndex = 0 To Me._files.GetCursor() - 1

                Me._files.SelectRecord(copyIndex)

                Me._main.Session2.FileTable.Counters.AddRecord()

                ' Columns 3 and 1 get back the raw file name and the folder ID, which undoes the
                ' upper-cased comparison key before the record is copied.
                Me._files.SetValue(3, Me._files.GetValue(2))
                Me._files.SetValue(1, Me._files.GetValue(0))
                Me._main.Session2.FileTable.Counters.CopyRecord(Me._files)

                If Me._main.Session2.FileTable.GetValue(8) = String.Empty Then
                    Me._main.Session2.FileTable.SetValue(8, iCurrentSum.ToString)
                    iCurrentSum = iCurrentSum + 1
                End If
            Next

            Me._main.Session2.FileTable.Counters.Commit()

            ' The scratch file rows are emptied here. FinishScan releases the tables themselves.
            Me._files.Counters.ClearRecords(False)

            ' The session folder table is replaced wholesale by the folders found in this scan,
            ' then re-sorted by ID.
            Me._main.Session2.FolderTable.Counters.ClearRecords(False)

            Dim folderIndex As Integer

            For folderIndex = 0 To Me._folders.GetCursor() - 1

                Me._folders.SelectRecord(folderIndex)

                Me._main.Session2.FolderTable.Counters.AddRecord()
                Me._main.Session2.FolderTable.Counters.CopyRecord(Me._folders)

            Next

            Me._folders.Counters.ClearRecords(False)

            Me._main.Session2.FolderTable.Sorter.ClearKeys()
            Me._main.Session2.FolderTable.Sorter.AddKey(2, AppSettings.ResourceLimit02)
            Me._main.Session2.FolderTable.Sorter.Build()
            Me._main.Session2.FolderTable.Sorter.Apply()

            If Me._skippedCount > 0 Then
                Me._main.Archive().ShowMessageCore(StringTable.Lookup(-1894260001), Me._skippedCount.ToString(StringTable.Lookup(-1894297362)) & StringTable.Lookup(-1894260172), MessageBar.MessageButtons.OK, -1, -1, True)
            End If

        Catch inner As Exception

            ' Any exception makes StartScan show its failure message. Steps already completed are
            ' not undone here.
            PrepareScan = False

        End Try

    End Function

    ''' <summary>
    ''' Releases the scratch tables and rebinds the result list. Call it once per ScanFolders run,
    ''' since both table fields are set to Nothing here. On success it also deletes a file in the
    ''' app data folder when that file exists, and saves the session state.
    ''' </summary>
    Private Sub FinishScan(ByVal succeeded As Boolean)

        Try

            Me._folders.Release()
            Me._folders = Nothing
            Me._files.Release()
            Me._files = Nothing

            Dim i As Integer
            Dim x As Integer

            ' The values StartScan saved are read before the Bind call and written back after it.
            ' LoadViews then sees the saved selection and top row.
            i = Me._main._listState.SavedTopIndex
            x = Me._main._listState.SavedSelection
            If succeeded = True Then
                Dim strFile As String

                strFile = AppSettings.AppDataFolder & StringTable.Lookup(-1894260805)

                If System.IO.File.Exists(strFile) Then
                    My.Computer.FileSystem.DeleteFile(strFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                End If

                Me._main.Session2.SaveState(False, StringTable.Lookup(-1894316815))

            End If

            Me._main.Session2.ResultTable.Buffers.Bind(Me._main.RightListView)

            ' The selected result tab is kept across LoadViews and ClearViews.
            Dim zIndex As Integer = Me._main.ResultTabs().SelectedIndex

            Me._main._listState.SavedTopIndex = i
            Me._main._listState.SavedSelection = x

            Me._main.Session2.LoadViews()
            Me._main.Session2.ClearViews()
            Me._main.ResultTabs().SelectedIndex = zIndex

            Me._main.ListKind = AppSettings.ListMode.LinksTab

            Me._main.RefreshLayout()

        Catch ex As Exception

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Copies the scan over the session tables as it is, with no comparison against earlier
    ''' records. The missing, new, changed and deleted tables are emptied first, and the state is
    ''' saved at the end. Returns False if any step throws.
    ''' </summary>
    Friend Function RestoreResults() As Boolean

        Try

            RestoreResults = True

            Me._main.Session2.MissingTable.Counters.ClearRecords(False)

            Me._main.Session2.NewFileTable.Counters.ClearRecords(False)
            Me._main.Session2.ChangedTable.Counters.ClearRecords(False)
            Me._main.Session2.DeletedTable.Counters.ClearRecords(False)

            Me._main.ScanProgressBar().Value = 0

            Me._main._listState.FocusIndex = -1

            Me._main.Session2.FileTable.Counters.ClearRecords(False)

            Dim fileIndex As Integer

            For fileIndex = 0 To Me._files.GetCursor() - 1

                Me._files.SelectRecord(fileIndex)

                Me._main.Session2.FileTable.Counters.AddRecord()
                Me._main.Session2.FileTable.Counters.CopyRecord(Me._files)

            Next

            Me._main.Session2.FolderTable.Counters.ClearRecords(False)

            Dim folderIndex As Integer

            For folderIndex = 0 To Me._folders.GetCursor() - 1
                Me._folders.SelectRecord(folderIndex)

                Me._main.Session2.FolderTable.Counters.AddRecord()

                Me._main.Session2.FolderTable.Counters.CopyRecord(Me._folders)

            Next

            ' Sorted by ID, the same order PrepareScan leaves the folder table in.
            Me._main.Session2.FolderTable.Sorter.ClearKeys()
            Me._main.Session2.FolderTable.Sorter.AddKey(2, AppSettings.ResourceLimit02)
            Me._main.Session2.FolderTable.Sorter.Build()
            Me._main.Session2.FolderTable.Sorter.Apply()

            Me._main.Session2.SaveState(False, StringTable.Lookup(-1894316815))

        Catch ex As Exception

            RestoreResults = False

        End Try

    End Function

    ''' <summary>
    ''' Prepares the scratch tables and chooses the roots to scan, based on the folder,
    ''' single-folder or tree option. In the first two modes, it scans subfolders of a fixed root
    ''' that start with the first two parts of the pending search path. In tree mode, it first
    ''' descends from drive-root includes and then scans each remaining include. Any failure,
    ''' including a cancel from ScanFolder, returns False and resets ImportMode to 0.
    ''' </summary>
    Private Function ScanFolders() As Boolean

        Dim sDriveContents As String
        Dim activeParts() As String
        Dim pendingParts() As String
        Dim treeIndex As Integer

        ScanFolders = True
        Try

            Me._visitCount = 0

            Me._folders = New DirectoryUpdate
            Me._files = New FileUndoSchema
            PendingList = New FileUndoSchema
            _started = True
            Me._changeCount = 0

            Me._main.ExportFilterValue().PathLabel().Text = String.Empty
            Me._main.ExportFilterValue().PathLabel().BringToFront()

            Me._main.ScanWorker.ResetWork()

            _driveLetter = String.Empty

            Me._main.Queue().Enabled = False
            Me._main.Grabber().Enabled = False

            _folderCount = 0
            _fileCount = 0
            Me._main.RightListView.Columns(0).Text = String.Format(AppSettings.ResourceText74, StringTable.Lookup(-1894297362))
            Me._main.RightListView.Items.Clear()
            Me._main.LeftListView.Items.Clear()
            Me._main.LeftListView.Columns(0).Text = String.Format(AppSettings.ResourceText75, StringTable.Lookup(-1894297362))
            ' Folder IDs start at 100 for each scan.
            Me._nextFolderId = 100
            pendingParts = AppSettings.PendingSearch.Split("\")

            sDriveContents = AppSettings.PendingSearch
            Me._pendingLeaf = String.Empty

            Me._pendingParts = AppSettings.PendingSearch.ToUpper().Split("\")
            Me._activeLeaf = String.Empty
            Me._activeDepth = 0

            Me._activeParts = AppSettings.ActiveSearch.ToUpper().Split("\")

            ' Split always returns at least one element, so this branch runs for every value. The
            ' drive contents become the first two parts joined by the separator string; the leaf
            ' is the last part, and the depth is the part count minus one.
            If pendingParts.Length > 0 Then

                sDriveContents = pendingParts(0) & StringTable.Lookup(-1894306900) & pendingParts(1)
                Me._pendingLeaf = pendingParts(pendingParts.Length - 1)
                Me._pendingDepth = pendingParts.Length - 1

            End If

            activeParts = AppSettings.ActiveSearch.Split("\")

            If activeParts.Length > 0 Then
                Me._activeLeaf = activeParts(activeParts.Length - 1)
                Me._activeDepth = activeParts.Length - 1
            End If

            ' The tree table is sorted by its path column, so the include and exclude lists below
            ' come out in path order.
            Me._main.Session2.TreeTable.Counters.Commit()
            Me._main.Session2.TreeTable.Sorter.ClearKeys()
            Me._main.Session2.TreeTable.Sorter.AddKey(0, 1050)
            Me._main.Session2.TreeTable.Sorter.Build()
            Me._main.Session2.TreeTable.Sorter.Apply()

            Me._includes = New ExcludeSchema
            Me._excludes = New ExcludeSchema

            ' Records with column 1 equal to "0" or empty become includes, and records with "1"
            ' become excludes. Any other value is ignored. The separator string is appended when
            ' missing, so prefix tests in ScanTree compare whole folder names.
            For treeIndex = 0 To Me._main.Session2.TreeTable.GetCursor() - 1
                Me._main.Session2.TreeTable.SelectRecord(treeIndex)
                If Me._main.Session2.TreeTable.GetValue(1) = CStr(0) Or Me._main.Session2.TreeTable.GetValue(1) = String.Empty Then
                    Me._includes.Counters.AddRecord()
                    Me._includes.Counters.CopyRecord(Me._main.Session2.TreeTable)
                    If Me._includes.GetValue(0).EndsWith(StringTable.Lookup(-1894306900)) = False Then
                        Me._includes.SetValue(0, Me._includes.GetValue(0) & StringTable.Lookup(-1894306900))

                    End If
                ElseIf Me._main.Session2.TreeTable.GetValue(1) = CStr(1) Then
                    Me._excludes.Counters.AddRecord()
                    Me._excludes.Counters.CopyRecord(Me._main.Session2.TreeTable)
                    If Me._excludes.GetValue(0).EndsWith(StringTable.Lookup(-1894306900)) = False Then
                        Me._excludes.SetValue(0, Me._excludes.GetValue(0) & StringTable.Lookup(-1894306900))
                    End If
                End If
            Next

            Dim iFolders As Integer
            ' The folder count becomes the maximum of both progress bars.
            iFolders = Me.CountFolders(sDriveContents)

            Me._main.ExportFilterValue().ProgressLabel().Text = String.Format(AppSettings.ResourceText78, StringTable.Lookup(-1894297362), StringTable.Lookup(-1894297362))
            Me._main.ExportFilterValue().CountLabel().Text = String.Format(AppSettings.ResourceText77, StringTable.Lookup(-1894297362), iFolders.ToString(StringTable.Lookup(-1894267187)))

            Me._main.ExportFilterValue().ProgressLabel().BringToFront()
            Me._main.ExportFilterValue().CountLabel().Visible = True
            Me._main.ExportFilterValue().FolderProgress().Value = 1

            Me._main.ExportFilterValue().FolderProgress().Maximum = iFolders
            Me._main.ScanProgressBar().Maximum = iFolders
            Me._main.ScanProgressBar().Value = 0

            If Me._main.PageRecordStore().FolderOption().Checked Or Me._main.PageRecordStore().SingleFolderOption().Checked Then

                Dim dd0Drives As String
                dd0Drives = StringTable.Lookup(-1894259803)

                ' Each visible subfolder of the fixed root whose path starts with the drive
                ' contents is read with ScanFolder and then descended.
                For Each dd0Drive As String In My.Computer.FileSystem.GetDirectories(dd0Drives & StringTable.Lookup(-1894306900))

                    If dd0Drive.EndsWith(StringTable.Lookup(-1894306900)) = False Then
                        dd0Drive = dd0Drive & StringTable.Lookup(-1894306900)
                    End If

                    Dim dd2Dir As System.IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(dd0Drive)

                    If IsVisibleDirectory(dd2Dir) Then

                        If Me._main.PageRecordStore().FolderOption().Checked Or Me._main.PageRecordStore().SingleFolderOption().Checked Then

                            If dd0Drive.ToUpper().StartsWith(sDriveContents.ToUpper()) Then

                                If Me.ScanFolder(dd0Drive) = False Then
                                    Return False
                                End If

                                If Me._main.PageRecordStore().SingleFolderOption().Checked Then

                                    ' Rebuilds the parent of the active search path, with all
                                    ' parts but the last, each followed by the separator. ScanTree
                                    ' on that parent descends only into subfolders that start with
                                    ' the active search path.
                                    Dim strDir() As String = AppSettings.ActiveSearch.Split("\")
                                    Dim strLastDir As String = String.Empty
                                    Dim j2 As Integer

                                    For j2 = 0 To strDir.Length - 2
                                        strLastDir = strLastDir & strDir(j2) & StringTable.Lookup(-1894306900)
                                    Next

                                    If Me.ScanTree(strLastDir, Me._main.Session2.FolderTable, AppSettings.ActiveSearch, True, True) = False Then Return False
                                    ' When the last folder ScanTree examined had no subfolders,
                                    ' the scan ends successfully. Otherwise the next root
                                    ' subfolder is tried.
                                    If Me._hasSubfolders = True Then
                                        Continue For
                                    Else
                                        Return True

                                    End If

                                Else

                                    If Me.ScanTree(dd0Drive, Me._main.Session2.FolderTable, sDriveContents, True, True) = False Then
                                        Return False
                                    End If

                                    ' Same stop rule in folder mode, except that the loop simply
                                    ' continues when subfolders remain.
                                    If Me._hasSubfolders = False Then
                                        Return True
                                    End If

                                End If

                            End If

                        End If

                    End If

                Next

            Else

                Me._excludeIndex = 0

                Me._includeIndex = 0

                Dim sWrongDir As New ArrayList
                Dim rootIndex As Integer
                ' Includes of exactly three characters are treated as drive roots. Each is
                ' recorded in sWrongDir, so the next loop skips it, and descended fully with
                ' progress counting. The root's own files are not read here, because ScanTree
                ' reads subfolders only.
                For rootIndex = 0 To Me._includes.GetCursor() - 1

                    Me._includes.SelectRecord(rootIndex)

                    If Me._includes.GetValue(0).Length = 3 Then
                        sWrongDir.Add(Me._includes.GetValue(0).ToUpper())

                        If Me._main.ExportFilterValue().FolderProgress().Value < Me._main.ExportFilterValue().FolderProgress().Maximum Then
                            Me._main.ExportFilterValue().FolderProgress().Value += 1

                        End If

                        Me._main.ExportFilterValue().CountLabel().Text = String.Format(AppSettings.ResourceText77, Me._main.ExportFilterValue().FolderProgress().Value.ToString(StringTable.Lookup(-1894308402)), Me._main.ExportFilterValue().FolderProgress().Maximum.ToString(StringTable.Lookup(-1894308402)))
                        If Me.ScanTree(Me._includes.GetValue(0), Me._main.Session2.FolderTable, String.Empty, True, True) = False Then
                            Return False
                        ElseIf Me._hasSubfolders = False Then
                            Return True
                        End If

                    End If

                Next

                Dim includeIndex As Integer

                For includeIndex = 0 To Me._includes.GetCursor() - 1

                    Me._includes.SelectRecord(includeIndex)

                    Me._includeIndex = includeIndex
                    Dim cDir As String
                    Dim cValue As String

                    cDir = Me._includes.GetValue(0)
                    cValue = Me._includes.GetValue(1)

                    Dim isRoot As Boolean
                    isRoot = False

                    For xi As Integer = 0 To sWrongDir.Count - 1
                        If cDir.ToUpper() = sWrongDir(xi) Then
                            isRoot = True
                        End If
                    Next

                    ' Only includes that are not drive roots and whose column 1 is still "0" are
                    ' scanned here. Paths that split into three parts count one step of progress.
                    If isRoot = False Then
                        If cValue = CStr(0) Then

                            Dim strUpperDrives() As String = cDir.ToUpper().Split("\")
                            Dim bool1 As Boolean = False

                            If strUpperDrives.Length = 3 Then
                                bool1 = True
                            End If

                            If bool1 = True And Me._main.ExportFilterValue().FolderProgress().Value < Me._main.ExportFilterValue().FolderProgress().Maximum Then
                                Me._main.ExportFilterValue().FolderProgress().Value += 1
                                Me._main.ExportFilterValue().CountLabel().Text = String.Format(AppSettings.ResourceText77, Me._main.ExportFilterValue().FolderProgress().Value.ToString(StringTable.Lookup(-1894308402)), Me._main.ExportFilterValue().FolderProgress().Maximum.ToString(StringTable.Lookup(-1894308402)))
                                Me._main.ExportFilterValue().ProgressLabel().Text = String.Format(AppSettings.ResourceText78, Me._main.ExportFilterValue().FolderProgress().Value.ToString(StringTable.Lookup(-1894308402)), Me._fileCount.ToString(StringTable.Lookup(-1894259812)))

                            End If

                            If Me.ScanFolder(cDir) = False Then
                                Return False
                            End If

                            ' Non-recursive mode: each level below goes through the include and
                            ' exclude checks in ScanTree.
                            If Me.ScanTree(cDir, Me._main.Session2.FolderTable, String.Empty, False, bool1) = False Then
                                Return False
                            End If

                        End If

                    End If

                Next

            End If

            Me._main.ExportFilterValue().PathLabel().SendToBack()

        Catch inner As Exception

            Return False

        Finally
            ' Return False has already set the function result, so the Finally block sees it and
            ' resets ImportMode for both failures and exceptions.
            If ScanFolders = False Then
                Threading.Thread.VolatileWrite(Me._main.ImportMode, 0)
            End If

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Tree mode needs at least one tree record. Without one, a message is shown and False is
    ''' returned. An exception before the check completes also gives False.
    ''' </summary>
    Private Function CanScan() As Boolean

        Dim canScanNow As Boolean = False

        Try
            If Me._main.PageRecordStore().TreeOption().Checked = True And Me._main.Session2.TreeTable.GetCursor() = 0 Then
                Me._main.Cursor = Cursors.Arrow
                Me._main.Archive().ShowMessageCore(StringTable.Lookup(-1894259827), StringTable.Lookup(-1894259721), MessageBar.MessageButtons.OK, -1, -1, True)
                canScanNow = False
                Return canScanNow
            Else

                canScanNow = True

            End If

        Catch ex As Exception

        End Try

        Return canScanNow

    End Function

    ''' <summary>
    ''' Estimates the number of progress steps for the chosen mode. Single-folder mode gives 1.
    ''' Folder mode gives the number of visible immediate subfolders of the root, or -1 if listing
    ''' fails. Tree mode adds the visible subfolders of each drive-root include to the number of
    ''' longer includes that exist.
    ''' </summary>
    Private Function CountFolders(ByVal rootPath As String) As Integer

        Dim folderCount As Integer = 0

        Try

            If Me._main.PageRecordStore().SingleFolderOption().Checked = True Then
                folderCount = 1
                Return folderCount
            End If

            If Me._main.PageRecordStore().FolderOption().Checked = True Then

                folderCount = My.Computer.FileSystem.GetDirectories(rootPath & StringTable.Lookup(-1894306900)).Count

                Dim dirs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
                dirs = Nothing

                Try

                    dirs = My.Computer.FileSystem.GetDirectories(rootPath & StringTable.Lookup(-1894306900))

                Catch inner As Exception

                    folderCount = -1
                    Return folderCount
                End Try

                For Each subPath As String In dirs

                    Dim subDir As System.IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(subPath)

                    ' Uses the same attribute test as ScanTree. If a root has 10 subfolders and 2
                    ' are hidden, the count is 8.
                    If Not IsVisibleDirectory(subDir) Then

                        folderCount = folderCount - 1

                    End If

                Next

                Return folderCount
            Else

                Dim includeIndex As Integer
                Dim drivePath As String
                Dim listed As Boolean
                Dim folderIndex As Integer
                Dim folderPath As String
                folderCount = 0

                Dim rootList As New ArrayList

                Try

                    For includeIndex = 0 To Me._includes.GetCursor() - 1

                        Me._includes.SelectRecord(includeIndex)

                        If Me._includes.GetValue(0).Length = 3 Then

                            rootList.Add(Me._includes.GetValue(0).ToUpper())

                            drivePath = Me._includes.GetValue(0).Substring(0, 1) & StringTable.Lookup(-1894313645)

                            Dim driveFolders As System.Collections.ObjectModel.ReadOnlyCollection(Of String)

                            folderCount = folderCount + My.Computer.FileSystem.GetDirectories(drivePath & StringTable.Lookup(-1894306900)).Count

                            driveFolders = Nothing

                            Try
                                driveFolders = My.Computer.FileSystem.GetDirectories(drivePath & StringTable.Lookup(-1894306900))
                            Catch ex As Exception
                                folderCount = -1
                                Return folderCount
                            End Try

                            For Each driveFolder As String In driveFolders

                                Dim driveFolderInfo As System.IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(driveFolder)
                                If Not IsVisibleDirectory(driveFolderInfo) Then
                                    folderCount = folderCount - 1
                                End If

                            Next

                        End If
                    Next

                    For folderIndex = 0 To Me._includes.GetCursor() - 1

                        Me._includes.SelectRecord(folderIndex)
                        folderPath = Me._includes.GetValue(0)

                        ' A longer include adds 1 only when it is not also a listed root and the
                        ' folder exists. An error while checking that folder is ignored.
                        If folderPath.Length > 3 Then
                            listed = False

                            For includeIndex = 0 To rootList.Count - 1
                                If rootList(includeIndex).ToString().ToUpper() = folderPath.ToUpper() Then
                                    listed = True
                                End If
                            Next

                            If listed = False Then

                                Try
                                    If My.Computer.FileSystem.DirectoryExists(folderPath) Then
                                        folderCount = folderCount + 1
                                    End If
                                Catch ex As Exception
                                End Try

                            End If
                        End If
                    Next

                    ' Tree mode never returns 0, so the progress maximum is at least 1 when no
                    ' include yields anything.
                    If folderCount = 0 Then folderCount = 1

                Catch inner As Exception
                Finally
                    rootList = Nothing
                End Try

            End If
        Catch ex As Exception

        End Try

        Return folderCount

    End Function

    ''' <summary>
    ''' Visits each visible subfolder of folderPath. In search mode, only paths under the search
    ''' root or the active or pending search are read and descended. In recursive mode, every
    ''' subfolder is read and descended. Otherwise, includes and excludes decide. countProgress is
    ''' passed only to top-level calls, so the bars count first-level folders, matching
    ''' CountFolders.
    ''' </summary>
    Private Function ScanTree(ByVal folderPath As String, ByVal folderTable As DirectoryUpdate, ByVal searchRoot As String, ByVal recurse As Boolean, ByVal countProgress As Boolean) As Boolean

        Dim subFolders As System.Collections.ObjectModel.ReadOnlyCollection(Of String)

        Try
            subFolders = Nothing

            Try

                ' If the folder cannot be listed, True is returned, so the scan skips it and goes
                ' on.
                subFolders = My.Computer.FileSystem.GetDirectories(folderPath)

            Catch inner As Exception

                Return True
            End Try

            Me._hasSubfolders = True

            If subFolders.Count = 0 Then
                Me._hasSubfolders = False
                Return True
            End If

            Dim matched As Boolean
            Dim scanFiles As Boolean
            Dim inSearch As Boolean

            For Each subPath As String In subFolders

                Try

                    Dim subDir As System.IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(subPath)

                    ' The same attribute test as IsVisibleDirectory: encrypted, hidden, system and
                    ' temporary folders are skipped along with everything beneath them.
                    If (subDir.Attributes And IO.FileAttributes.Encrypted) <> 0 Or (subDir.Attributes And IO.FileAttributes.Hidden) <> 0 Or (subDir.Attributes And IO.FileAttributes.System) <> 0 Or (subDir.Attributes And IO.FileAttributes.Temporary) <> 0 Then

                    Else
                        ScanTree = True
                        matched = False
                        scanFiles = True

                        If searchRoot <> String.Empty Then

                            inSearch = False

                            ' In single-folder mode only the active search path counts. Otherwise
                            ' a match with any of the three prefixes is enough.
                            If Me._main.PageRecordStore().SingleFolderOption().Checked Then

                                If subPath.ToUpper.StartsWith(AppSettings.ActiveSearch.ToUpper) Then
                                    inSearch = True
                                End If

                            Else

                                If subPath.ToUpper.StartsWith(searchRoot.ToUpper) Or subPath.ToUpper.StartsWith(AppSettings.ActiveSearch.ToUpper) Or subPath.ToUpper.StartsWith(AppSettings.PendingSearch.ToUpper) Then
                                    inSearch = True
                                End If

                            End If

                            If inSearch = True Then

                                If countProgress Then

                                    If Me._main.ScanProgressBar().Value < Me._main.ScanProgressBar().Maximum Then
                                        Me._main.ScanProgressBar().Value += 1
                                    End If

                                    If Me._main.ExportFilterValue().FolderProgress().Value < Me._main.ExportFilterValue().FolderProgress().Maximum Then
                                        Me._main.ExportFilterValue().FolderProgress().Value += 1
                                    End If

                                    Me._main.ExportFilterValue().CountLabel().Text = String.Format(AppSettings.ResourceText77, Me._main.ExportFilterValue().FolderProgress().Value.ToString(StringTable.Lookup(-1894308402)), Me._main.ExportFilterValue().FolderProgress().Maximum.ToString(StringTable.Lookup(-1894308402)))
                                    Me._main.ExportFilterValue().Invalidate()
                                End If

                                If Me.ScanFolder(subPath) = False Then
                                    Return False
                                End If

                                ' Paths of 50 or more characters are never shown in the path
                                ' label. DoEvents lets the label repaint and the form respond
                                ' during a long walk.
                                If (Me._visitCount Mod 1000 = 0 Or Me._visitCount = 0 Or Me._visitCount < 300) AndAlso subPath.Length < 50 Then
                                    Me._main.ExportFilterValue().PathLabel().Text = subPath
                                    Application.DoEvents()
                                End If

                                ' The child is searched with a trailing separator added and
                                ' progress counting off.
                                If Me.ScanTree(subPath & StringTable.Lookup(-1894306900), folderTable, searchRoot, True, False) = False Then
                                    Return False
                                End If
                            End If

                        Else

                            matched = False
                            scanFiles = True

                            If recurse Then
                                If countProgress Then
                                    Me._driveLetter = subPath.ToUpper.Substring(0, 1)
                                    ' This bar is only advanced while the next value stays below
                                    ' the maximum, so it stops one step short of it.
                                    If Me._main.ScanProgressBar().Value + 1 < Me._main.ScanProgressBar().Maximum Then
                                        Me._main.ScanProgressBar().Value += 1
                                    End If

                                    If Me._main.ExportFilterValue().FolderProgress().Value < Me._main.ExportFilterValue().FolderProgress().Maximum Then
                                        Me._main.ExportFilterValue().FolderProgress().Value += 1
                                    End If

                                    Me._main.ExportFilterValue().CountLabel().Text = String.Format(AppSettings.ResourceText77, Me._main.ExportFilterValue().FolderProgress().Value.ToString(StringTable.Lookup(-1894308402)), Me._main.ExportFilterValue().FolderProgress().Maximum.ToString(StringTable.Lookup(-1894308402)))
                                    Me._main.ExportFilterValue().Invalidate()

                                End If

                                If (Me._visitCount Mod 1000 = 0 Or Me._visitCount = 0) AndAlso subPath.Length < 50 Then
                                    Me._main.ExportFilterValue().PathLabel().Text = subPath
                                    Application.DoEvents()
                                End If

                                ScanTree = ScanTree + 1

                                If Me.ScanFolder(subPath) = False Then
                                    Return False
                                End If

                                ' Each level below keeps recursive mode and the same search root.
                                If Me.ScanTree(subPath, folderTable, searchRoot, recurse, False) = False Then
                                    Return False
                                Else
                                    Continue For
                                End If

                            Else
                                Dim includeMarked As Boolean
                                includeMarked = False

                                If subPath.EndsWith(StringTable.Lookup(-1894306900)) = False Then
                                    subPath = subPath & StringTable.Lookup(-1894306900)
                                End If

                                Dim bIsSubVolumePath As Boolean = False

                                ' Looks through the includes from the saved index onward. An
                                ' include whose path equals folderPath and does not yet hold the
                                ' marker string in column 1 gets the marker, and one progress step
                                ' is taken for it.
                                For xw As Integer = Me._includeIndex To Me._includes.GetCursor() - 1

                                    Me._includes.SelectRecord(xw)

                                    Dim frValue As String
                                    frValue = Me._includes.GetValue(0)

                                    If folderPath.ToUpper() = frValue.ToUpper() And Me._includes.GetValue(1) <> StringTable.Lookup(-1894290080) Then

                                        Me._includes.SetValue(1, StringTable.Lookup(-1894290080))
                                        includeMarked = True

                                    End If

                                    For xwWrong As Integer = Me._excludeIndex To Me._excludes.GetCursor() - 1

                                        Me._excludes.SelectRecord(xwWrong)

                                        Dim xwWrongFolder As String = Me._excludes.GetValue(0)

                                        ' Since both paths end with the separator, a prefix match
                                        ' with a length no greater than the exclude path's means
                                        ' subPath equals that exclude path. For such a path, the
                                        ' folder's files are not read, but its subfolders are
                                        ' still walked.
                                        If subPath.ToUpper().StartsWith(xwWrongFolder.ToUpper()) Then

                                            If subPath.Length <= xwWrongFolder.Length Then
                                                bIsSubVolumePath = True

                                                If countProgress = False Then
                                                    Exit For
                                                Else
                                                    ' The exclude and include start positions only move
                                                    ' forward on top-level calls, so later searches
                                                    ' start from the last matched entry.
                                                    Me._excludeIndex = xwWrong
                                                    Exit For

                                                End If
                                            End If
                                        End If

                                    Next

                                    If countProgress = True And folderPath.ToUpper() = frValue.ToUpper() Then
                                        Me._includeIndex = xw

                                    End If

                                Next

                                If includeMarked = True Then

                                    If Me._main.ScanProgressBar().Value + 1 < Me._main.ScanProgressBar().Maximum Then
                                        Me._main.ScanProgressBar().Value += 1
                                    End If

                                    If Me._main.ExportFilterValue().FolderProgress().Value < Me._main.ExportFilterValue().FolderProgress().Maximum Then
                                        Me._main.ExportFilterValue().FolderProgress().Value += 1
                                    End If

                                    Me._main.ExportFilterValue().CountLabel().Text = String.Format(AppSettings.ResourceText77, Me._main.ExportFilterValue().FolderProgress().Value.ToString(StringTable.Lookup(-1894308402)), Me._main.ExportFilterValue().FolderProgress().Maximum.ToString(StringTable.Lookup(-1894308402)))
                                    Me._main.ExportFilterValue().Invalidate()
                                End If

                                If bIsSubVolumePath = False Then

                                    If Me.ScanFolder(subPath) = False Then
                                        Return False
                                    End If

                                End If

                                ' The child is walked in non-recursive mode with no search root,
                                ' so every level repeats these include and exclude checks.
                                If Not Me.ScanTree(subPath, folderTable, String.Empty, False, False) = True Then
                                    Return False
                                End If

                            End If

                        End If
                    End If

                Catch inner As Exception

                Finally

                End Try

            Next

            ScanTree = True

        Catch inner As Exception

        Finally

        End Try

    End Function

    ''' <summary>
    ''' True only when the folder has none of the encrypted, hidden, system or temporary attributes.
    ''' A folder with Directory and ReadOnly passes; one with Hidden does not. Any exception while
    ''' reading the attributes, including a Nothing argument, gives False.
    ''' </summary>
    Friend Shared Function IsVisibleDirectory(ByVal folder As System.IO.DirectoryInfo)

        Try

            If (folder.Attributes And IO.FileAttributes.Encrypted) <> 0 Or (folder.Attributes And IO.FileAttributes.Hidden) <> 0 Or (folder.Attributes And IO.FileAttributes.System) <> 0 Or (folder.Attributes And IO.FileAttributes.Temporary) <> 0 Then
            Else
                Return True
            End If

        Catch ex As Exception

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Reads one folder's files. The extension filter is applied first, then the date and size
    ''' filters. Accepted files go to _files and, when at least one is accepted, a folder record
    ''' goes to _folders. Returns False only when _scanState is 1, which makes every caller up to
    ''' ScanFolders stop. A folder that cannot be listed returns True with nothing recorded.
    ''' </summary>
    Private Function ScanFolder(ByVal anEntireFolder As String) As Boolean

        Dim result As Boolean
        Dim files As System.IO.FileInfo()
        result = True

        Try

            Dim folderInfo As System.IO.DirectoryInfo
            files = Nothing

            Try

                folderInfo = New System.IO.DirectoryInfo(anEntireFolder)
                ' A listing failure leaves files as Nothing, and the folder is passed over.
                files = folderInfo.GetFiles(StringTable.Lookup(-1894268070))

            Catch inner As Exception

            End Try

            If files Is Nothing = False Then

                Dim created As Boolean = False
                Dim fileList As FileColumnSchema = Nothing
                Dim entry As System.IO.FileInfo

                Try

                    For Each entry In files

                        Dim isWanted As Boolean

                        isWanted = Me.IsExtensionAllowed(entry.Extension.ToUpper())

                        ' DoEvents runs before each check so that the stop and pause requests from
                        ' the form can be acted on here.
                        System.Windows.Forms.Application.DoEvents()

                        ' State 1 means stop: the temporary list is released and False is
                        ' returned. State 2 blocks on the worker until the pause ends.
                        If Threading.Thread.VolatileRead(Me._main.ExportFilterValue()._scanState) = 1 Then

                            If fileList Is Nothing = False Then
                                fileList.Release()
                                fileList = Nothing
                            End If

                            result = False
                            Return result

                        ElseIf Threading.Thread.VolatileRead(Me._main.ExportFilterValue()._scanState) = 2 Then

                            Me._main.ScanWorker.WaitWhilePaused()

                        End If

                        If isWanted = True Then
                            If created = False Then
                                fileList = New FileColumnSchema
                                created = True
                            End If

                            ' Temporary columns: 0 holds the full path, 1 the size formatted with
                            ' the caption setting, 2 the upper-cased extension, and 3 the last
                            ' write time as a formatted string.
                            fileList.Counters.AddRecord()
                            fileList.SetValue(0, entry.FullName)
                            fileList.SetValue(2, entry.Extension.ToUpper())
                            fileList.SetValue(3, entry.LastWriteTime.ToString(StringTable.Lookup(-1894268084)))
                            fileList.SetValue(1, entry.Length.ToString(AppSettings.Caption))
                        End If

                    Next

                Catch
                End Try

                If fileList Is Nothing = True Then
                    result = True
                    Return result
                End If

                Dim anyAccepted As Boolean
                anyAccepted = False

                For j As Integer = 0 To fileList.GetCursor() - 1

                    fileList.SelectRecord(j)

                    Dim accepted As Boolean = True

                    If Me._main.FilterPanel().UseModifiedAfter().Checked = True Then
                        ' With the date filter on, files written before the chosen date are
                        ' rejected.
                        If DateTime.Compare(fileList.GetValue(3), Me._main.FilterPanel().ModifiedAfter().Value) < 0 Then accepted = False
                    End If
                    ' The size limit uses 1,000,000 bytes per unit. With a value of 5, a
                    ' 5,000,001-byte file is rejected and a 5,000,000-byte file is kept.
                    If New System.Decimal(CLng(fileList.GetValue(1))) > Me._main.FilterPanel().MaxSizeMB().Value * 1000000 Then accepted = False

                    If accepted Then

                        anyAccepted = True

                        Me._files.Counters.AddRecord()

                        Me._fileCount = Me._fileCount + 1
                        ' Columns 0 and 1 get the ID the folder record will take below. The folder
                        ' record is written after this loop with the same ID, so each accepted
                        ' file points at a folder record.
                        Me._files.SetValue(0, Me._nextFolderId.ToString())
                        Me._files.SetValue(1, Me._nextFolderId.ToString())
                        Me._files.SetValue(5, fileList.GetValue(3))

                        Me._files.SetValue(2, System.IO.Path.GetFileName(fileList.GetValue(0)))
                        Me._files.SetValue(3, Me._files.GetValue(2))

                        ' Column 7 keeps the first ten characters of the date string. Column 8
                        ' gets the record's 1-based position in the scratch table. PrepareScan
                        ' replaces column 8 with a stored or fresh number later.
                        Me._files.SetValue(7, fileList.GetValue(3).Substring(0, 10))
                        Me._files.SetValue(8, Me._files.GetCursor().ToString())
                        Me._files.SetValue(9, fileList.GetValue(1))

                        ' The column headers and progress text are refreshed once every 50
                        ' accepted files. The folder count shown is at least 1.
                        If Me._fileCount Mod 50 = 0 Then

                            Me._main.RightListView.Columns(0).Text = String.Format(AppSettings.ResourceText74, Me._folderCount.ToString(StringTable.Lookup(-1894268537)))
                            Me._main.LeftListView.Columns(0).Text = String.Format(AppSettings.ResourceText75, Me._fileCount.ToString(StringTable.Lookup(-1894268537)))

                            Dim shownFolders As Integer
                            shownFolders = Me._folderCount
                            If shownFolders = 0 Then shownFolders = 1
                            Me._main.ExportFilterValue().ProgressLabel().Text = String.Format(AppSettings.ResourceText78, shownFolders.ToString(StringTable.Lookup(-1894268537)), Me._fileCount.ToString(StringTable.Lookup(-1894259812)))

                        End If

                    End If

                Next

                ' Only folders with at least one accepted file get a record and use up an ID.
                If anyAccepted = True Then

                    Me._folders.Counters.AddRecord()
                    Me._folderCount = Me._folderCount + 1

                    'Remove trailing slash
                    If anEntireFolder.EndsWith(StringTable.Lookup(-1894306900)) Then anEntireFolder = anEntireFolder.Substring(0, anEntireFolder.Length - 1)

                    Me._folders.SetValue(1, anEntireFolder)
                    Me._folders.SetValue(2, Me._nextFolderId.ToString)
                    Me._nextFolderId = Me._nextFolderId + 1
                End If

                ' Above 250,000 files, a message is shown and _scanState is set to 1. This call
                ' still returns True; the next ScanFolder call stops at its first file.
                If Me._fileCount > 250000 Then

                    Me._main.Archive().ShowMessageCore(StringTable.Lookup(-1894259950), StringTable.Lookup(-1894259847) & AppSettings.ConfigFileName & StringTable.Lookup(-1894259876), MessageBar.MessageButtons.OK, -1, -1, True)

                    With Me._main.ExportFilterValue()
                        Threading.Thread.VolatileWrite(._scanState, 1)
                    End With

                End If

                Me._main.ExportFilterValue().Invalidate()

                fileList.Release()
                fileList = Nothing

            End If

        Catch inner As Exception

            ' An unexpected error is shown with its text. result stays True, so the scan continues
            ' with the next folder.
            Me._main.Archive().ShowMessageCore(StringTable.Lookup(-1894253323), StringTable.Lookup(-1894253347) & inner.Message, MessageBar.MessageButtons.OK, -1, -1, True)

        Finally

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Removes a leading prefix string when the value is longer than one character, then looks for
    ''' an exact, case-sensitive match in _extensions. Callers pass upper case to match the list. An
    ''' exception, such as _extensions not yet being built, gives False.
    ''' </summary>
    Friend Function IsExtensionAllowed(ByVal extension As String) As Boolean

        Dim found As Boolean = False

        Try

            If extension.StartsWith(StringTable.Lookup(-1894293728)) And extension.Length > 1 Then
                extension = extension.Substring(1, extension.Length - 1)
            End If

            If Me._extensions.Contains(extension) Then
                found = True
            End If

        Catch ex As Exception

        Finally

        End Try

        Return found

    End Function

    ''' <summary>
    ''' Applies the same test as IsExtensionAllowed, so the two return the same result for the same
    ''' input.
    ''' </summary>
    Friend Function IsExtensionListed(ByVal extension As String) As Boolean

        Dim found As Boolean = False

        Try

            If extension.StartsWith(StringTable.Lookup(-1894293728)) And extension.Length > 1 Then
                extension = extension.Substring(1, extension.Length - 1)
            End If

            If Me._extensions.Contains(extension) Then
                found = True
            End If

        Catch ex As Exception

        Finally

        End Try

        Return found

    End Function

#Region "Other Names"

    ''' <summary>
    ''' The word indexer reads the changed and vanished file records under this name.
    ''' </summary>
    Friend Property ExcludedWords() As FileUndoSchema
        Get
            ' Returns the same table as PendingList. ScanFolders replaces PendingList with a new
            ' table at the start of every scan, so a reference held from before a scan does not
            ' see that scan's records.
            Return PendingList
        End Get
        Set(ByVal value As FileUndoSchema)
            PendingList = value
        End Set
    End Property

#End Region
End Class
