''' <summary>
''' Applies the copy, move, rename and folder requests held in Session2.PendingChanges to the files
''' on disk for the folder selected in RightListView, then commits the pages. Every table is read
''' through a selected-record cursor, so each GetValue or SetValue acts on the row chosen by the
''' SelectRecord call just before it. The steps run in a fixed order: find folder requests, collect
''' affected entries, count them for a confirmation, stop the scan thread, change the folder, then
''' process each entry and clear its requests.
''' </summary>
Friend NotInheritable Class FileOperationRunner
    ''' <summary>
    ''' Main form whose Session2 tables, list views, message bar and scan worker every step reads or
    ''' changes.
    ''' </summary>
    Private mfrmMain As LordeTra.frmMain

    Sub New(ByVal poCaller As LordeTra.frmMain)
        mfrmMain = poCaller
    End Sub

    ''' <summary>
    ''' PendingChanges field 0 holds a ViewMode number, field 3 a folder name and field 8 the value
    ''' linking it to an entry's field 8. Folders field 2 is matched against folder names, field 0
    ''' is the path renamed or created and field 1 the new name or copy target.
    ''' </summary>
    Friend Sub ExecuteFileChanges()
        'carries out the pending copy, move and rename requests for the selected folder
        Dim lFolderRenamed As Boolean
        Dim lFolderChanged As Boolean
        Dim strFolder As String
        Dim strLastPath As String
        Dim lKeys As ArrayList
        Dim lidx As Integer
        Dim lPageSaver As PageSaver
        Dim lCopyCount As Integer
        Dim lMoveCount As Integer
        Dim lRenameCount As Integer
        Dim lCopyTreeCount As Integer
        Dim lItemIndex As Integer
        Dim strSelectedFolder As String
        Dim lFolderIndex As Integer
        Dim lMissingCount As Integer
        Dim strMessage As String
        Dim lKeyIndex As Integer
        Dim strEntryKey As String
        Dim lChangeIndex As Integer
        Dim lFolderRow As Integer
        Dim strFolderPath As String
        Dim strNewFolderPath As String
        Dim lstrNewParts() As String
        Dim lstrOldParts() As String
        Dim lCopy As Boolean
        Dim lRenamed As Boolean
        Dim lEntryIndex As Integer
        Dim strFileName As String
        Dim strSourceFolder As String
        Dim lMove As Boolean
        Dim strTargetName As String
        Dim strTargetFolder As String
        Dim lRename As Boolean
        Dim strKey As String
        Dim lPendingIndex As Integer
        Dim lTargetIndex As Integer
        Dim lClearIndex As Integer

        Try
            mfrmMain.Session2.PendingChanges.Sorter.ClearKeys()
            mfrmMain.Session2.PendingChanges.Sorter.AddKey(8, AppSettings.ResourceLimit02)
            mfrmMain.Session2.PendingChanges.Sorter.Validate()
            mfrmMain.Session2.PendingChanges.Sorter.Sort()

            lFolderChanged = False
            lFolderRenamed = False
            ' The folder name is column 1 of the current RightListView row; it is compared with
            ' PendingChanges field 3 here and with Folders field 2 later.
            strFolder = mfrmMain.RightListView.Items(mfrmMain._listState.CurrentIndex).SubItems(1).Text

            'see if the folder itself has to be changed
            For lidx = 0 To mfrmMain.Session2.PendingChanges.GetCursor() - 1
                mfrmMain.Session2.PendingChanges.SelectRecord(lidx)
                ' A rename sets both flags, so a folder rename also passes every check for a
                ' folder change.
                If mfrmMain.Session2.PendingChanges.GetValue(3) = strFolder Then
                    ' Field 0 is converted with CInt, so a non-numeric value throws and the
                    ' outermost Catch ends the method without a message.
                    Select Case CType(CInt(mfrmMain.Session2.PendingChanges.GetValue(0)), ViewMode)
                        Case ViewMode.FolderRename, ViewMode.FolderRenameTree
                            lFolderRenamed = True
                            lFolderChanged = True
                        Case ViewMode.FolderChange, ViewMode.FolderChangeTree
                            lFolderChanged = True
                    End Select
                End If
            Next

            ' lKeys collects Entries field 6 values, which are turned back into record numbers
            ' with CInt for SelectRecord.
            lKeys = New ArrayList
            ' strLastPath is set just before each path is touched so the error message can name
            ' where the work stopped.
            strLastPath = String.Empty
            Try
                'collect the listed pages that have pending changes
                For lItemIndex = 0 To mfrmMain.LeftListView.Items.Count - 1
                    mfrmMain.Session2.Entries.SelectRecord(CInt(mfrmMain.LeftListView.Items(lItemIndex).SubItems(6).Text))
                    ' Column 6 of every listed item, selected or not, gives the Entries record;
                    ' the entry qualifies when its field 8 is among the pending cursors.
                    If mfrmMain.Session2.PendingChanges.Cursors.Contains(mfrmMain.Session2.Entries.GetValue(8)) Then
                        lKeys.Add(mfrmMain.Session2.Entries.GetValue(6))
                    End If
                Next

                ' With no qualifying entry and no folder request, the selected folder's field 4 is
                ' blanked and a message is shown; the method returns before any confirmation, file
                ' change or commit.
                If lKeys.Count = 0 And Not lFolderChanged And Not lFolderRenamed Then
                    mfrmMain.Session2.PendingChanges.Sorter.ClearKeys()
                    mfrmMain.Session2.PendingChanges.Sorter.AddKey(1, AppSettings.ResourceLimit06)
                    mfrmMain.Session2.PendingChanges.Sorter.AddKey(2, AppSettings.ResourceLimit06)
                    mfrmMain.Session2.PendingChanges.Sorter.Sort()
                    strSelectedFolder = mfrmMain.RightListView.Items(mfrmMain._listState.CurrentIndex).SubItems(1).Text

                    For lFolderIndex = 0 To mfrmMain.Session2.Folders.GetCursor() - 1
                        mfrmMain.Session2.Folders.SelectRecord(lFolderIndex)
                        If mfrmMain.Session2.Folders.GetValue(2) = strSelectedFolder Then
                            mfrmMain.Session2.Folders.SetValue(4, String.Empty)
                            Exit For
                        End If
                    Next

                    mfrmMain.Archive().ShowMessageCore(StringTable.Lookup(-1894255972), StringTable.Lookup(-1894255985), MessageBar.MessageButtons.OKOnly, -1, -1, True)
                    Exit Sub
                End If

                mfrmMain.Session2.PendingChanges.Sorter.ClearKeys()
                mfrmMain.Session2.PendingChanges.Sorter.AddKey(1, AppSettings.ResourceLimit06)
                mfrmMain.Session2.PendingChanges.Sorter.AddKey(2, AppSettings.ResourceLimit06)
                lRenameCount = 0
                lMoveCount = 0
                lCopyCount = 0
                lCopyTreeCount = 0

                Try
                    ' Sorting inside the inner Try means a sort failure is reported by the Catch
                    ' below and still reaches the commit.
                    mfrmMain.Session2.PendingChanges.Sorter.Sort()

                    'count the requests for the confirmation
                    For lKeyIndex = 0 To lKeys.Count - 1
                        mfrmMain.Session2.Entries.SelectRecord(CInt(lKeys(lKeyIndex)))
                        strEntryKey = mfrmMain.Session2.Entries.GetValue(8)

                        ' Every matching pending record adds one to its own count, so an entry
                        ' with one Copy and one Rename record raises lCopyCount and lRenameCount
                        ' by one each.
                        For lChangeIndex = mfrmMain.Session2.PendingChanges.GetCursor() - 1 To 0 Step -1
                            mfrmMain.Session2.PendingChanges.SelectRecord(lChangeIndex)
                            If mfrmMain.Session2.PendingChanges.GetValue(8) = strEntryKey Then
                                Select Case CType(CInt(mfrmMain.Session2.PendingChanges.GetValue(0)), ViewMode)
                                    Case ViewMode.Rename, ViewMode.RenameTree
                                        lRenameCount += 1
                                    Case ViewMode.Copy
                                        lCopyCount += 1
                                    Case ViewMode.Move
                                        lMoveCount += 1
                                    Case ViewMode.CopyTree
                                        lCopyTreeCount += 1
                                End Select
                            End If
                        Next
                    Next

                    ' A folder rename note wins over a folder change note, and the four counts
                    ' follow in the order copy tree, copy, move, rename; two Copy records and one
                    ' Rename record give 0, 2, 0 and 1.
                    strMessage = StringTable.Lookup(-1894255918)
                    If lFolderRenamed Then
                        strMessage &= StringTable.Lookup(-1894256094)
                    ElseIf lFolderChanged Then
                        strMessage &= StringTable.Lookup(-1894256121)
                    End If
                    strMessage = strMessage & lCopyTreeCount.ToString() & StringTable.Lookup(-1894256020)
                    strMessage = strMessage & lCopyCount.ToString() & StringTable.Lookup(-1894256063)
                    strMessage = strMessage & lMoveCount.ToString() & StringTable.Lookup(-1894255707)
                    strMessage = strMessage & lRenameCount.ToString() & StringTable.Lookup(-1894255730)
                    strMessage &= StringTable.Lookup(-1894255635)

                    ' Pointing AcceptButton at the message bar's first button lets Enter choose
                    ' it.
                    mfrmMain.AcceptButton = CType(mfrmMain.Archive().GetFirstButton().InnerButton(), IButtonControl)
                    ' Any answer but Yes leaves the files untouched; the Finally blocks still
                    ' reset the counters and release lKeys, and no commit runs.
                    If mfrmMain.Archive().ShowMessage(StringTable.Lookup(-1894255653), strMessage, MessageBar.MessageButtons.YesNoCancel, -1, -1) <> MsgBoxResult.Yes Then
                        Exit Sub
                    End If

                    With mfrmMain.ParseRichTextBox
                        'stop the scan while the files are changed
                        Try
                            ' Join waits until the aborted scan thread has ended before files
                            ' change; if there is no thread the exception is ignored and
                            ' processing continues.
                            mfrmMain.ScanWorker.WorkerThread.Abort()
                            mfrmMain.ScanWorker.WorkerThread.Join()
                            mfrmMain.ScanWorker.WorkerThread = Nothing
                        Catch ex As Exception
                        End Try
                    End With
                    Application.DoEvents()

                    'process the folder itself
                    If lFolderRenamed Or lFolderChanged Then
                        For lFolderRow = 0 To mfrmMain.Session2.Folders.GetCursor() - 1
                            mfrmMain.Session2.Folders.SelectRecord(lFolderRow)
                            ' Only the first Folders row whose field 2 equals the selected folder
                            ' is handled; every branch below leaves the loop.
                            If mfrmMain.Session2.Folders.GetValue(2) = strFolder Then
                                strFolderPath = mfrmMain.Session2.Folders.GetValue(0)
                                strLastPath = StringTable.Lookup(-1894255809) & strFolderPath

                                ' When the field 0 path does not exist, the folder is created
                                ' there, field 1 is overwritten with that same path and no rename
                                ' follows.
                                If Not My.Computer.FileSystem.DirectoryExists(strFolderPath) Then
                                    My.Computer.FileSystem.CreateDirectory(strFolderPath)
                                    mfrmMain.Session2.Folders.SetValue(1, strFolderPath)
                                    mfrmMain.Session2.Folders.SetValue(4, String.Empty)
                                    Exit For
                                End If

                                If Not lFolderRenamed Then
                                    Exit For
                                End If

                                strNewFolderPath = mfrmMain.Session2.Folders.GetValue(1)
                                ' RenameDirectory takes a name, not a path, so the last
                                ' backslash-separated part of field 1 is passed; with field 1
                                ' C:\Data\Archive the folder becomes Archive inside its current
                                ' parent.
                                lstrNewParts = strNewFolderPath.Split("\"c)
                                strLastPath = StringTable.Lookup(-1894255809) & strFolderPath

                                If My.Computer.FileSystem.DirectoryExists(strFolderPath) Then
                                    My.Computer.FileSystem.RenameDirectory(strFolderPath, lstrNewParts(lstrNewParts.Length - 1))
                                    lstrOldParts = strFolderPath.Split("\"c)
                                    mfrmMain.Session2.Folders.SetValue(4, String.Empty)
                                End If
                                Exit For
                            End If
                        Next
                    End If

                    'process the pages
                    lMissingCount = 0
                    ' Each entry gets at most one file operation: copy, including copy tree, wins
                    ' over move, and move wins over rename, whatever the order of the pending
                    ' records.
                    For lEntryIndex = 0 To lKeys.Count - 1
                        mfrmMain.Session2.Entries.SelectRecord(CInt(lKeys(lEntryIndex)))
                        strKey = mfrmMain.Session2.Entries.GetValue(8)
                        lCopy = False
                        lMove = False
                        lRename = False

                        For lPendingIndex = mfrmMain.Session2.PendingChanges.GetCursor() - 1 To 0 Step -1
                            mfrmMain.Session2.PendingChanges.SelectRecord(lPendingIndex)
                            If mfrmMain.Session2.PendingChanges.GetValue(8) = strKey Then
                                Select Case CType(CInt(mfrmMain.Session2.PendingChanges.GetValue(0)), ViewMode)
                                    Case ViewMode.Copy, ViewMode.CopyTree
                                        lCopy = True
                                    Case ViewMode.Rename, ViewMode.RenameTree
                                        lRename = True
                                    Case ViewMode.Move
                                        lMove = True
                                End Select
                            End If
                        Next

                        lRenamed = False
                        strSourceFolder = mfrmMain.Session2.GetEntryFolder(mfrmMain.Session2.Entries.GetValue(6))
                        strFileName = mfrmMain.Session2.GetEntryFileName(mfrmMain.Session2.Entries.GetValue(6))
                        strTargetFolder = String.Empty

                        ' The target folder is field 1 of the Folders row whose field 2 matches
                        ' entry field 1; that row's field 4 is cleared, and strTargetFolder stays
                        ' empty when no row matches.
                        For lTargetIndex = 0 To mfrmMain.Session2.Folders.GetCursor() - 1
                            mfrmMain.Session2.Folders.SelectRecord(lTargetIndex)
                            If mfrmMain.Session2.Folders.GetValue(2) = mfrmMain.Session2.Entries.GetValue(1) Then
                                strTargetFolder = mfrmMain.Session2.Folders.GetValue(1)
                                mfrmMain.Session2.Folders.SetValue(4, String.Empty)
                                Exit For
                            End If
                        Next

                        ' The target name is field 3, or field 2 when field 3 is empty.
                        strTargetName = mfrmMain.Session2.Entries.GetValue(3)
                        If strTargetName = String.Empty Then
                            strTargetName = mfrmMain.Session2.Entries.GetValue(2)
                        End If

                        If lCopy Then
                            ' A missing source only raises lMissingCount; the entry's requests are
                            ' still cleared and its field 2 still updated.
                            If Not My.Computer.FileSystem.FileExists(strSourceFolder & StringTable.Lookup(-1894306900) & strFileName) Then
                                lMissingCount += 1
                            Else
                                strLastPath = StringTable.Lookup(-1894255822) & strSourceFolder & StringTable.Lookup(-1894306900) & strFileName
                                ' CopyFile is called without overwrite, so an existing target
                                ' throws; the Catch below reports strLastPath, the remaining
                                ' entries are skipped and the commit still runs.
                                My.Computer.FileSystem.CopyFile(strSourceFolder & StringTable.Lookup(-1894306900) & strFileName, strTargetFolder & StringTable.Lookup(-1894306900) & strTargetName)
                                strSourceFolder = strTargetFolder
                                ' After a successful copy or move, entry field 0 takes the value
                                ' of entry field 1.
                                mfrmMain.Session2.Entries.SetValue(0, mfrmMain.Session2.Entries.GetValue(1))
                            End If
                        End If

                        If lMove And Not lCopy Then
                            If Not My.Computer.FileSystem.FileExists(strSourceFolder & StringTable.Lookup(-1894306900) & strFileName) Then
                                lMissingCount += 1
                            Else
                                strLastPath = StringTable.Lookup(-1894255822) & strSourceFolder & StringTable.Lookup(-1894306900) & strFileName
                                My.Computer.FileSystem.MoveFile(strSourceFolder & StringTable.Lookup(-1894306900) & strFileName, strTargetFolder & StringTable.Lookup(-1894306900) & strTargetName)
                                strSourceFolder = strTargetFolder
                                mfrmMain.Session2.Entries.SetValue(0, mfrmMain.Session2.Entries.GetValue(1))
                            End If
                        End If

                        ' Rename runs only when neither copy nor move was requested, and renames
                        ' inside the source folder using field 3 as the new name.
                        If lRename And Not lCopy And Not lMove Then
                            If Not My.Computer.FileSystem.FileExists(strSourceFolder & StringTable.Lookup(-1894306900) & strFileName) Then
                                lMissingCount += 1
                            Else
                                strLastPath = StringTable.Lookup(-1894255822) & strSourceFolder & StringTable.Lookup(-1894306900) & strFileName
                                My.Computer.FileSystem.RenameFile(strSourceFolder & StringTable.Lookup(-1894306900) & strFileName, mfrmMain.Session2.Entries.GetValue(3))
                                lRenamed = True
                            End If
                        End If

                        'clear the processed requests
                        For lClearIndex = 0 To mfrmMain.Session2.PendingChanges.GetCursor() - 1
                            ' Field 8 of each pending record for this entry is blanked whether or
                            ' not the file operation happened, so those records no longer match
                            ' any entry.
                            mfrmMain.Session2.PendingChanges.SelectRecord(lClearIndex)
                            If mfrmMain.Session2.PendingChanges.GetValue(8) = strKey Then
                                mfrmMain.Session2.PendingChanges.SetValue(8, String.Empty)
                            End If
                        Next

                        ' Field 2 takes field 3. When field 3 is empty, field 2 keeps its value.
                        mfrmMain.Session2.Entries.SetValue(2, strTargetName)
                    Next

                Catch ex As Exception
                    ' Any failure from the sort onward lands here with the last path attempted;
                    ' execution then passes the Finally and reaches the commit, so entries changed
                    ' before the failure are still saved.
                    mfrmMain.Archive().ShowMessage(StringTable.Lookup(-1894255834), StringTable.Lookup(-1894255867) & ex.Message & StringTable.Lookup(-1894255791) & strLastPath, MessageBar.MessageButtons.OKOnly, -1, -1)
                Finally
                    lCopyTreeCount = 0
                    lCopyCount = 0
                    lMoveCount = 0
                    lRenameCount = 0
                End Try

                ' The commit follows both a finished loop and a reported failure in it, but the
                ' early returns for no work or a refused confirmation skip it.
                lPageSaver = New PageSaver(mfrmMain)
                lPageSaver.CommitPages()
                Exit Sub

            Catch ex As Exception
                ' Exceptions outside the file loop show a message and exit, and no commit happens.
                mfrmMain.Archive().ShowMessage(StringTable.Lookup(-1894255834), StringTable.Lookup(-1894255867) & ex.Message, MessageBar.MessageButtons.OKOnly, -1, -1)
                Exit Sub
            Finally
                ' lKeys is released on every way out of this block, including each Exit Sub.
                lKeys = Nothing
            End Try

        Catch ex As Exception

        End Try
    End Sub

End Class
