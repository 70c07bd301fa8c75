' Saves stored pages from the main form's session to disk and records the results back into the
' session tables. SaveSelectedPages works from the list view selection and SaveAllPages from every
' Links record. Each builds an ActionQueue with one record per page, holding the output name in
' column 0, the data file in column 2 and the Links index in column 3, and passes it to
' SavePageSet. SavePageSet calls SavePage for each record and carries each outcome forward as the
' default for the next name clash. UpdateDownloadsList then files the written pages into Links and
' SavedPages, and CommitPages renumbers and resorts the tables before FinishSaving reports the
' counts.
Imports System.IO

Partial Friend NotInheritable Class PageSaver
#Region "Variables"
    ''' <summary>
    ''' The main form whose list view, session tables, dialogs and progress panel every method here
    ''' reads and drives.
    ''' </summary>
    Private ___Class As LordeTra.frmMain
    ''' <summary>
    ''' Destination folder: set from the save dialog in a single-page save, used by SavePage as the
    ''' write folder outside batch mode, and by UpdateDownloadsList as the folder the pages are
    ''' filed under; empty means no folder gets registered.
    ''' </summary>
    Friend _targetFolder As String = String.Empty
    ''' <summary>
    ''' Counts SavePage calls that run to the end, including ones that end in Cancel after a write
    ''' error.
    ''' </summary>
    Friend _savedCount As Integer = 0
    ''' <summary>
    ''' Counts pages that were neither skipped nor left with an empty column 0; FinishSaving reports
    ''' it and SavePageSet subtracts it from the selection count.
    ''' </summary>
    Friend _processedCount As Integer = 0
    ''' <summary>
    ''' Index of the first selected row at the start of a selection save, so FinishSaving can
    ''' reselect it after clearing the selection.
    ''' </summary>
    Private SearchIndexItem As Integer = 0
    ''' <summary>
    ''' One-shot flag: when set before a save, FinishSaving shows no summary and then clears it.
    ''' </summary>
    Friend _suppressMessage As Boolean = False
    ''' <summary>
    ''' True only while SaveAllPages runs; SavePage then writes each page beside its own source data
    ''' instead of into _targetFolder.
    ''' </summary>
    Friend _isBatch As Boolean = False
#End Region

    ''' <summary>
    ''' Only the form is kept; every other field holds its default until a save begins.
    ''' </summary>
    Public Sub New(ByVal f As LordeTra.frmMain)
        Me.___Class = f
    End Sub

    ''' <summary>
    ''' Saves the list view selection. Column 6 of each selected row holds a Links record index,
    ''' from which the data folder and data file name are found. Any exception ends the method
    ''' silently.
    ''' </summary>
    Friend Sub SaveSelectedPages()
        Try
            Me.___Class.Cursor = Cursors.WaitCursor
            ' Counters are reset here, so the totals FinishSaving shows cover this call only.
            Me._savedCount = 0
            Me._processedCount = 0
            Me.___Class.Scheduler().ProgressStatus = 0
            Me.___Class.Scheduler().ProgressType = AppSettings.ResourceText38
            ' Unchecking the always box makes each conflict in a selection save ask the user.
            ' SaveAllPages checks it instead, so a full save asks at most at its first conflict.
            Me.___Class.Logger().GetAlwaysCheckBox().Checked = False
            Dim SameFilter As Hashtable = New Hashtable
            Dim CList As ActionQueue = New ActionQueue
            ' Remember the first selected row before FinishSaving clears the selection.
            If Me.___Class.LeftListView.SelectedItems.Count > 0 Then Me.SearchIndexItem = Me.___Class.LeftListView.SelectedItems(0).Index
            Dim SingleDL As Boolean = False
            If Me.___Class.LeftListView.SelectedItems.Count = 1 Then SingleDL = True
            ' A single page gets a save dialog so the user can choose name and folder; a multi-row
            ' selection writes under names taken from the list.
            If SingleDL Then
                Dim SLink As String = Me.___Class.LeftListView.SelectedItems(0).SubItems(6).Text
                Me.___Class.Session2.Links.SelectRecord(CInt(SLink))
                Dim DL As String = Me.___Class.Session2.DataPath(SLink)
                ' Full path of the stored source data: the link's data folder, the string-table
                ' separator, and the link's column 2 name.
                Dim TmpFile As String = DL & StringTable.GetString(-1894306900) & Me.___Class.Session2.Links.GetValue(2)
                ' With no source data there is nothing to save, so the conflict dialog is reused
                ' as a notice: its choice buttons and always box are hidden, the alternate text is
                ' shown, and the method returns once the user dismisses it.
                If Not My.Computer.FileSystem.FileExists(TmpFile) Then
                    Me.ShowSavePanel()
                    Me.___Class.SaveDialog().InitialDirectory = DL
                    Me.___Class.SaveDialog().FileName = Me.___Class.Session2.Links.GetValue(2)
                    Me.___Class.Logger().GetFileNameTextBox().Text = DL & StringTable.GetString(-1894306900) & Me.___Class.Session2.Links.GetValue(2)
                    Me.___Class.Logger().GetOverwriteSelectLabel().Text = StringTable.GetString(-1894254645)
                    Me.___Class.Logger().GetOverwriteButton().Visible = False
                    Me.___Class.Logger().GetSuffixButton().Visible = False
                    Me.___Class.Logger().GetAlwaysCheckBox().Visible = False
                    Me.___Class.Logger().UseAlternateText = True
                    Me.___Class.Logger().GetBottomSeparator().Visible = False
                    Dim dr As FileConflictDialog.ConflictChoice = Me.___Class.Logger().ShowAndWait()
                    ' Restore the parts hidden above so the next conflict prompt looks normal; the
                    ' overwrite and suffix buttons come back through ShowSavePanel.
                    Me.___Class.Logger().GetAlwaysCheckBox().Visible = True
                    Me.___Class.Logger().GetBottomSeparator().Visible = True
                    Me.___Class.Logger().UseAlternateText = False
                    Me.___Class.Cursor = Cursors.Arrow
                    Return
                End If
                ' Empty means the user cancelled the save dialog, so nothing is queued.
                Dim tmpNewFile As String = Me.FileForDownloadOnly()
                If tmpNewFile = String.Empty Then
                    Me.___Class.Cursor = Cursors.Arrow
                    Return
                End If
                Me.___Class.Scheduler().InitProgressbar()
                Me.___Class.Scheduler().ProgressBar.Maximum = Me.___Class.LeftListView.SelectedItems.Count
                Me.___Class.Scheduler().ProgressBar.Value = 0
                ' Only this branch sets the folder; SavePage writes here and UpdateDownloadsList
                ' files the page under it.
                Me._targetFolder = Path.GetDirectoryName(tmpNewFile)
                ' Lets the form repaint while the queue is built.
                Application.DoEvents()
                CList.Counters.AddNew()
                Dim tmpPath As String = Me.___Class.Session2.DataFileName(Me.___Class.LeftListView.SelectedItems(0).SubItems(6).Text)
                ' The new record gets the chosen file name in column 0, the upper-case list name
                ' in 1, the data file in 2, the Links index in 3 and list column 2 in 7.
                CList.SetValue(2, tmpPath)
                CList.SetValue(0, Path.GetFileName(tmpNewFile))
                CList.SetValue(1, Me.___Class.LeftListView.SelectedItems(0).SubItems(0).Text.ToUpper())
                CList.SetValue(3, Me.___Class.LeftListView.SelectedItems(0).SubItems(6).Text)
                CList.SetValue(7, Me.___Class.LeftListView.SelectedItems(0).SubItems(2).Text)
            Else
                Me.___Class.Scheduler().InitProgressbar()
                Me.___Class.Scheduler().ProgressBar.Maximum = Me.___Class.LeftListView.SelectedItems.Count
                Me.___Class.Scheduler().ProgressBar.Value = 0

                ' Progress here tracks the scan of the selection, not the writes; the bar is
                ' resized to the queue length afterwards.
                For x As Integer = 0 To Me.___Class.LeftListView.SelectedItems.Count - 1
                    Dim addit As Boolean = True
                    ' With duplicate skipping on, a later row with the same list text is left out;
                    ' e.g. texts A, B, A queue only A and B. Hashtable keys compare strings
                    ' case-sensitively, so A and a both stay.
                    If Me.___Class.DownloadOptions().SkipDuplicatesCheck.Checked Then
                        Dim TmpData As String = Me.___Class.LeftListView.SelectedItems(x).Text
                        If SameFilter.ContainsKey(TmpData) = True Then
                            addit = False
                        Else
                            SameFilter.Add(TmpData, String.Empty)
                        End If
                    End If
                    ' Before the first item ProgressStatus is 0, so a fixed placeholder is shown
                    ' instead of a count.
                    If Me.___Class.Scheduler().ProgressStatus > 0 Then
                        Me.___Class.Scheduler().lblDescription.Text = String.Format(AppSettings.ResourceText44, Me.___Class.Scheduler().ProgressStatus.ToString(StringTable.GetString(-1894308402)), Me.___Class.LeftListView.SelectedItems.Count.ToString(StringTable.GetString(-1894308402)))
                    Else
                        Me.___Class.Scheduler().lblDescription.Text = String.Format(AppSettings.ResourceText44, StringTable.GetString(-1894297362), Me.___Class.LeftListView.SelectedItems.Count.ToString(StringTable.GetString(-1894308402)))
                    End If
                    Me.___Class.Scheduler().LblItem.Text = Me.___Class.Scheduler().ProgressItem
                    ' ProgressStatus becomes the 1-based position of the row just handled.
                    Me.___Class.Scheduler().ProgressStatus = x + 1
                    Me.___Class.Scheduler().ProgressBar.Value += 1
                    Me.___Class.Scheduler().DoProgressByItem()
                    If addit Then
                        Application.DoEvents()
                        CList.Counters.AddNew()
                        Dim tmpPath As String = Me.___Class.Session2.DataFileName(Me.___Class.LeftListView.SelectedItems(x).SubItems(6).Text)
                        CList.SetValue(2, tmpPath)
                        ' Here the list text itself becomes the output name; column 7 is not set
                        ' in this branch.
                        CList.SetValue(0, Me.___Class.LeftListView.SelectedItems(x).SubItems(0).Text)
                        CList.SetValue(1, Me.___Class.LeftListView.SelectedItems(x).SubItems(0).Text.ToUpper())
                        CList.SetValue(3, Me.___Class.LeftListView.SelectedItems(x).SubItems(6).Text)
                    End If
                Next
            End If
            ' The conflict dialog gets the queue as context before any prompt can appear.
            Me.___Class.Logger().Context = CList
            ' The bar is resized to the queued count, which may be lower than the selection after
            ' duplicate skipping.
            Me.___Class.Scheduler().ProgressBar.Maximum = CList.GetCursor()
            Me.___Class.Scheduler().ProgressBar.Value = 0
            Me.SavePageSet(CList)
            Me.___Class.Cursor = Cursors.Arrow
        Catch ex As Exception
        End Try
    End Sub

#Region "Download manager"

    ''' <summary>
    ''' Shows the save dialog for the single selected page, opening in its data folder with its
    ''' column 2 name given a fixed string-table suffix in place of its extension; returns the
    ''' chosen full path, or empty on Cancel.
    ''' </summary>
    Private Function FileForDownloadOnly() As String
        Dim DResult As String = CStr(True)
        Try
            Dim SLink As String = Me.___Class.LeftListView.SelectedItems(0).SubItems(6).Text
            Me.___Class.Session2.Links.SelectRecord(CInt(SLink))
            Dim Filename As String
            Dim DL As String = Me.___Class.Session2.DataPath(SLink)
            Me.___Class.SaveDialog().InitialDirectory = DL
            Filename = Me.___Class.Session2.Links.GetValue(2)
            Filename = Path.GetFileNameWithoutExtension(Filename) & StringTable.GetString(-1894254840)

            Me.___Class.SaveDialog().FileName = Filename
            Me.___Class.SaveDialog().Filter = StringTable.GetString(-1894254723)
            Dim dr As DialogResult = Me.___Class.SaveDialog().ShowDialog()
            If dr = DialogResult.Cancel Then
                Return String.Empty
            End If
            If dr = DialogResult.OK Then
                Return Me.___Class.SaveDialog().FileName
            End If
        Catch ex As Exception
        End Try
        Return DResult
    End Function

    ''' <summary>
    ''' Saves every Links record after a Yes/No confirmation, in batch mode so each page is written
    ''' beside its own source data.
    ''' </summary>
    Friend Sub SaveAllPages()
        Try
            Dim CList As New ArrayList
            ' Collects the index of every Links record; e.g. a cursor of 3 gives 0, 1, 2.
            For tmpi As Integer = 0 To Me.___Class.Session2.Links.GetCursor() - 1
                Me.___Class.Session2.Links.SelectRecord(tmpi)
                CList.Add(tmpi)
            Next

            ' An empty table shows a notice and ends before the cursor or browser is touched.
            If CList.Count = 0 Then
                Me.___Class.Archive().ShowMessageCore(StringTable.GetString(-1894254742), StringTable.GetString(-1894254765), MessageBar.MessageButtons.OK, -1, -1, True)
                Return
            End If
            Dim tmpMSG As String = StringTable.GetString(-1894256491)
            ' Answering No returns before any state changes.
            If Me.___Class.Archive().ShowMessageCore(StringTable.GetString(-1894256602), String.Format(tmpMSG, CList.Count.ToString(StringTable.GetString(-1894267187))), MessageBar.MessageButtons.YesNo, -1, -1, True) = MsgBoxResult.No Then Return
            ' Browser updates stay paused for the whole batch; FinishSaving resumes them and this
            ' method resumes them again at the end.
            Me.___Class.Browser.PauseUpdates()
            Me.___Class.Cursor = Cursors.WaitCursor
            Me._isBatch = True
            Me.___Class.Scheduler().ProgressStatus = 0
            Me.___Class.Scheduler().ProgressType = AppSettings.ResourceText38
            ' Checking the always box lets SavePage reuse the previous outcome at later clashes
            ' and pass over missing source data without a prompt.
            Me.___Class.Logger().GetAlwaysCheckBox().Checked = True
            Me.___Class.Scheduler().InitProgressbar()
            Me.___Class.Scheduler().ProgressBar.Maximum = CList.Count
            Me.___Class.Scheduler().ProgressBar.Value = 0
            Dim CDL As ActionQueue = New ActionQueue()
            For tmpX As Integer = 0 To CList.Count - 1
                ' Select the Links record first so GetValue(3) and GetValue(9) read this page's
                ' name and extra field.
                Me.___Class.Session2.Links.SelectRecord(CInt(CList(tmpX)))
                Application.DoEvents()
                CDL.Counters.AddNew()
                Dim tmpPath As String = Me.___Class.Session2.DataFileName(CStr(CList(tmpX)))
                CDL.SetValue(2, tmpPath)
                CDL.SetValue(0, Me.___Class.Session2.Links.GetValue(3))
                CDL.SetValue(1, Me.___Class.Session2.Links.GetValue(3))
                CDL.SetValue(7, Me.___Class.Session2.Links.GetValue(9))
                ' Column 3 keeps the Links index; SavePage and UpdateDownloadsList use it to find
                ' the source data and its timestamp.
                CDL.SetValue(3, CStr(CList(tmpX)))
            Next

            Me.___Class.Logger().Context = CDL
            Me.___Class.Scheduler().ProgressBar.Maximum = CDL.GetCursor()
            Me.___Class.Scheduler().ProgressBar.Value = 0
            Me.SavePageSet(CDL)
            ' Batch mode is cleared only here, after SavePageSet has returned.
            Me._isBatch = False
            Me.___Class.Cursor = Cursors.Arrow
            Me.___Class.Browser.ResumeUpdates()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs SavePage over each queued record in order, threading each outcome into the next call,
    ''' then files the written pages and shows the summary.
    ''' </summary>
    Friend Sub SavePageSet(ByVal filenames As ActionQueue)
        Try
            Dim SortType As SaveOutcome = SaveOutcome.None
            ' With several pages and the all box checked, the first clash is settled by renaming
            ' without asking; e.g. of three pages, a colliding first one gets a numbered name.
            If filenames.GetCursor() > 1 AndAlso Me.___Class.DownloadOptions().GetAllCheckBox().Checked Then SortType = SaveOutcome.Rename
            For i As Integer = 0 To filenames.GetCursor() - 1
                ' Make record i current; SavePage and the column reads below act on it.
                filenames.SelectRecord(i)
                Me.___Class.Scheduler().ProgressItem = filenames.GetValue(0)
                If Me.___Class.Scheduler().ProgressStatus > 0 Then
                    Me.___Class.Scheduler().lblDescription.Text = String.Format(AppSettings.ResourceText45, Me.___Class.Scheduler().ProgressStatus.ToString(StringTable.GetString(-1894308402)), filenames.GetCursor().ToString(StringTable.GetString(-1894308402)))
                Else
                    Me.___Class.Scheduler().lblDescription.Text = String.Format(AppSettings.ResourceText45, StringTable.GetString(-1894297362), Me.___Class.LeftListView.SelectedItems.Count.ToString(StringTable.GetString(-1894308402)))
                End If
                Dim aCount As String = filenames.GetValue(6)
                Dim tmpFullPath As String = Me.___Class.Session2.DataPath(CStr(3)) & StringTable.GetString(-1894306900) & Me.___Class.Session2.DataFileName(filenames.GetValue(3))
                Me.___Class.Scheduler().LblItem.Text = Me.___Class.Scheduler().ProgressItem
                Me.___Class.Scheduler().ProgressStatus = i + 1
                Me.___Class.Scheduler().ProgressBar.Value += 1
                ' SavePage returns the outcome to remember: Skip, Rename, Overwrite or Cancel, or
                ' the incoming choice when there was no clash.
                Dim dResult As SaveOutcome = Me.SavePage(filenames, SortType)
                ' Cancel comes from a failed backup, delete or write, and stops the remaining
                ' pages.
                If dResult = SaveOutcome.Cancel Then Exit For
                ' SavePage empties column 0 for skipped or unwritten pages, so only written pages
                ' are counted.
                If dResult <> SaveOutcome.Skip AndAlso filenames.GetValue(0) <> String.Empty Then
                    Me._processedCount += 1
                End If
                ' The outcome becomes the default for the next clash; e.g. after Overwrite, later
                ' clashes are overwritten without asking when the always or all box is checked.
                SortType = dResult
                ' StopProgress, set from the progress panel, halts after the current page.
                If Me.___Class.Scheduler().StopProgress = True Then
                    Exit For
                End If
            Next
            ' The closing label uses the same placeholder rule as the loop.
            If Me.___Class.Scheduler().ProgressStatus > 0 Then
                Me.___Class.Scheduler().lblDescription.Text = String.Format(AppSettings.ResourceText45, Me.___Class.Scheduler().ProgressStatus.ToString(StringTable.GetString(-1894308402)), filenames.GetCursor().ToString(StringTable.GetString(-1894308402)))
            Else : Me.___Class.Scheduler().lblDescription.Text = String.Format(AppSettings.ResourceText45, StringTable.GetString(-1894297362), Me.___Class.LeftListView.SelectedItems.Count.ToString(StringTable.GetString(-1894308402)))
            End If
            Me.___Class.Scheduler().DoProgressByItem()
            ' Number of selected rows not counted as processed, shown in the summary; e.g. 5
            ' selected and 3 saved gives 2.
            Dim tmpX As Integer = Me.___Class.LeftListView.SelectedItems.Count - Me._processedCount
            ' Filing runs even after Cancel or a stop, so pages already written are still
            ' recorded.
            Me.UpdateDownloadsList(filenames)
            Me.FinishSaving(tmpX)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Files the written pages: finds or creates the Folders record for _targetFolder, marks queue
    ''' records whose name already appears among that folder's links, and adds a Links and
    ''' SavedPages record for each remaining page with a non-empty column 0.
    ''' </summary>
    Private Sub UpdateDownloadsList(ByVal CClass As ActionQueue)
        Try
            ' Sort Folders by column 1 so Cursors.Find can look up the folder path.
            Me.___Class.Session2.Folders.Sorter.SetKey()
            Me.___Class.Session2.Folders.Sorter.SetKey(1, AppSettings.ResourceLimit05)
            Me.___Class.Session2.Folders.Sorter.Prepare()
            Me.___Class.Session2.Folders.Sorter.Apply()
            Dim ItemIdx As Integer = -1
            Dim FoundMatch As Boolean = False
            CClass.SelectRecord(0)
            If Me._targetFolder <> String.Empty Then
                Me.___Class.Session2.Folders.Cursors.Reset()
                If Me.___Class.Session2.Folders.Cursors.Find(Me._targetFolder) Then
                    ' Column 2 of a folder record is its numeric id, which also keys the folder's
                    ' records in Links columns 0 and 1.
                    ItemIdx = CInt(Me.___Class.Session2.Folders.GetValue(2))
                Else
                    ' A new id is one above the highest existing one; e.g. ids 0, 3, 5 give 6, and
                    ' with no folders it is 0.
                    Dim HighestMatch As Integer = -1
                    For i As Integer = 0 To Me.___Class.Session2.Folders.GetCursor() - 1
                        Me.___Class.Session2.Folders.SelectRecord(i)
                        If CInt(Me.___Class.Session2.Folders.GetValue(2)) > HighestMatch Then
                            HighestMatch = CInt(Me.___Class.Session2.Folders.GetValue(2))
                        End If
                    Next
                    Me.___Class.Session2.Folders.Counters.AddNew()
                    Me.___Class.Session2.Folders.SetValue(1, Me._targetFolder)
                    Me.___Class.Session2.Folders.SetValue(2, CStr(HighestMatch + 1))
                    ItemIdx = HighestMatch + 1
                    Dim FoundExisting As Boolean = False
                    ' The Directories check ignores letter case, so two paths differing only in
                    ' case count as one entry.
                    For i As Integer = 0 To Me.___Class.Session2.Directories.GetCursor() - 1
                        Me.___Class.Session2.Directories.SelectRecord(i)
                        Dim TmpVal As String = Me.___Class.Session2.Directories.GetValue(0).ToUpper()
                        If TmpVal = Me._targetFolder.ToUpper() Then FoundExisting = True
                    Next
                    If Not FoundExisting Then
                        Me.___Class.Session2.Directories.Counters.AddNew()
                        Me.___Class.Session2.Directories.SetValue(0, Me._targetFolder)
                        ' A new directory entry starts with column 1 set to 0.
                        Me.___Class.Session2.Directories.SetValue(1, CStr(0))
                    End If
                End If
            End If
            ' Clears column 4 of whichever Folders record is current at this point.
            Me.___Class.Session2.Folders.SetValue(4, String.Empty)
            ' Sort the queue by column 0 so Cursors.Find can match names below.
            CClass.Sorter.SetKey()
            CClass.Sorter.SetKey(0, AppSettings.ResourceLimit04)
            CClass.Sorter.Prepare()
            CClass.Sorter.Apply()
            Me.___Class.Session2.Links.Cursors.Reset()
            ' Walk the Links records matching this folder id; a queue record whose name equals a
            ' link's column 2 is marked in column 6 so it is not added twice.
            Do While Me.___Class.Session2.Links.Cursors.FindNext(ItemIdx.ToString())
                CClass.Cursors.Reset()
                If CClass.Cursors.Find(Me.___Class.Session2.Links.GetValue(2)) Then
                    CClass.SetValue(6, StringTable.GetString(-1894272331))
                End If
            Loop
            For i As Integer = 0 To CClass.GetCursor() - 1
                CClass.SelectRecord(i)
                ' Only unmarked pages that were written, with a non-empty column 0, are filed.
                If CClass.GetValue(6) = String.Empty And Not (CClass.GetValue(0) = String.Empty) Then
                    ' The source link supplies the timestamp for the new record.
                    Me.___Class.Session2.Links.SelectRecord(CInt(CClass.GetValue(3)))
                    Dim tmpDate As String = Me.___Class.Session2.Links.GetValue(5)
                    Dim AddRecord As Boolean = True
                    If AddRecord Then
                        Me.___Class.Session2.Links.Counters.AddNew()
                        Me.___Class.Session2.Links.SetValue(1, ItemIdx.ToString())
                        Me.___Class.Session2.Links.SetValue(0, ItemIdx.ToString())
                        ' Column 7 takes the first 10 characters of the timestamp; a shorter value
                        ' throws and the outer handler ends the filing.
                        Me.___Class.Session2.Links.SetValue(7, tmpDate.Substring(0, 10))
                        Me.___Class.Session2.Links.SetValue(5, tmpDate)
                        ' Columns 6 and 8 start as the new record's own index; CommitPages later
                        ' renumbers column 6.
                        Me.___Class.Session2.Links.SetValue(6, Me.___Class.Session2.Links.GetRecordIndex().ToString())
                        Me.___Class.Session2.Links.SetValue(8, Me.___Class.Session2.Links.GetRecordIndex().ToString())
                        Me.___Class.Session2.Links.SetValue(2, CClass.GetValue(0))
                        Me.___Class.Session2.Links.SetValue(3, CClass.GetValue(0))
                        Me.___Class.Session2.Links.SetValue(9, CClass.GetValue(7))
                        Me.___Class.Session2.SavedPages.Counters.AddNew()
                        ' The SavedPages entry is copied from the new Links record and tagged with
                        ' the destination folder in column 4.
                        Me.___Class.Session2.SavedPages.Counters.AddNew(CType(Me.___Class.Session2.Links, Table))
                        Me.___Class.Session2.SavedPages.SetValue(4, Me._targetFolder)
                    End If
                    FoundMatch = True
                End If
            Next
            ' Any new record leads to CommitPages; otherwise only the folder order is restored.
            If FoundMatch Then
                Me.CommitPages()
                Return
            End If
            Application.DoEvents()
            Me.___Class.Session2.Folders.Sorter.SetKey()
            Me.___Class.Session2.Folders.Sorter.SetKey(2, AppSettings.ResourceLimit02)
            Me.___Class.Session2.Folders.Sorter.Prepare()
            Me.___Class.Session2.Folders.Sorter.Apply()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the session tables after pages are added: drops Actions records with an empty
    ''' column 8, renumbers Links column 6 to match sort order, resorts Folders, reloads the
    ''' previous view and switches the list to saved pages.
    ''' </summary>
    Friend Sub CommitPages()
        Try
            Me.___Class.Session2.Actions.Sorter.SetKey()
            Me.___Class.Session2.Actions.Sorter.SetKey(1, AppSettings.ResourceLimit06)
            Me.___Class.Session2.Actions.Sorter.SetKey(2, AppSettings.ResourceLimit06)
            Me.___Class.Session2.Actions.Sorter.Apply()
            Dim Schema As UndoActionSchema = New UndoActionSchema()
            ' Kept Actions records are copied into a fresh schema, whose records then replace the
            ' table's records wholesale.
            For i As Integer = 0 To Me.___Class.Session2.Actions.GetCursor() - 1
                Me.___Class.Session2.Actions.SelectRecord(i)
                If Me.___Class.Session2.Actions.GetValue(8) <> String.Empty Then
                    Schema.Counters.AddNew()
                    Schema.Counters.AddNew(CType(Me.___Class.Session2.Actions, Table))
                End If
            Next
            Me.___Class.Session2.Actions.Records = Nothing
            Me.___Class.Session2.Actions.Records = Schema.Records
            Me.___Class.Session2.Actions.Counters.Flush()
            Me.___Class.Session2.Actions.Sorter.SetKey()
            Me.___Class.Session2.Actions.Sorter.SetKey(1, AppSettings.ResourceLimit06)
            Me.___Class.Session2.Actions.Sorter.SetKey(2, AppSettings.ResourceLimit06)
            Me.___Class.Session2.Actions.Sorter.Apply()
            ' Column 6 becomes each record's position; e.g. the third record gets 2.
            For i As Integer = 0 To Me.___Class.Session2.Links.GetCursor() - 1
                Me.___Class.Session2.Links.SelectRecord(i)
                Me.___Class.Session2.Links.SetValue(6, i.ToString())
            Next
            Me.___Class.Session2.Links.Counters.Flush()
            Me.___Class.Session2.Links.Sorter.SetKey()
            Me.___Class.Session2.Links.Sorter.SetKey(1, AppSettings.ResourceLimit02)
            Me.___Class.Session2.Links.Sorter.Prepare()
            Me.___Class.Session2.Links.Sorter.Apply()
            ' The browser view is refreshed between two identical flush-and-sort passes, and
            ' column 6 is renumbered after the second so it matches the order that pass leaves.
            Me.___Class.Browser.RefreshView()
            Me.___Class.Session2.Links.Counters.Flush()
            Me.___Class.Session2.Links.Sorter.SetKey()
            Me.___Class.Session2.Links.Sorter.SetKey(1, AppSettings.ResourceLimit02)
            Me.___Class.Session2.Links.Sorter.Prepare()
            Me.___Class.Session2.Links.Sorter.Apply()
            For i As Integer = 0 To Me.___Class.Session2.Links.GetCursor() - 1
                Me.___Class.Session2.Links.SelectRecord(i)
                Me.___Class.Session2.Links.SetValue(6, i.ToString())
            Next
            Me.___Class.Session2.Folders.Sorter.SetKey()
            Me.___Class.Session2.Folders.Sorter.SetKey(2, AppSettings.ResourceLimit02)
            Me.___Class.Session2.Folders.Sorter.Prepare()
            Me.___Class.Session2.Folders.Sorter.Apply()
            ' Only these two previous views are reloaded; any other view keeps its session as it
            ' is.
            If Me.___Class.PreviousView = AppSettings.ViewMode.SavedPages Then
                Me.___Class.InitializeThirdSession()
            ElseIf Me.___Class.PreviousView = AppSettings.ViewMode.AllLinks Then
                Me.___Class.InitializeFirstSession()
            End If
            Application.DoEvents()
            ' The list switches to saved pages so the new entries are on show after the layout
            ' refresh.
            Me.___Class.ListKind = AppSettings.ListMode.SavedPages
            Me.___Class.RefreshLayout()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves one queued page and returns the choice to carry to the next page. The source is the
    ''' stored data for column 3; the output is ScanWorker's text for it, written under column 0's
    ''' base name plus a fixed suffix. ExistingChoice settles a clash without asking when the always
    ''' or all box is checked.
    ''' </summary>
    Private Function SavePage(ByVal filenames As ActionQueue, ByVal ExistingChoice As SaveOutcome) As SaveOutcome
        Dim DResult As SaveOutcome
        Try
            ' Folder and name of the stored source data for this page's Links index.
            Dim tmpSaveToDir As String = Me.___Class.Session2.DataPath(CStr(CInt(filenames.GetValue(3))))
            Dim Destination As String = Me.___Class.Session2.DataFileName(filenames.GetValue(3))
            Dim RemoteObjName As String = tmpSaveToDir & StringTable.GetString(-1894306900) & Destination
            ' Missing source data empties column 0, so the page is neither counted nor filed; with
            ' the always box clear the user is told and the page is skipped, with it checked the
            ' previous choice is passed on silently.
            If Not File.Exists(RemoteObjName) Then
                Me.ShowSavePanel()
                filenames.SetValue(0, String.Empty)
                If Not Me.___Class.Logger().GetAlwaysCheckBox().Checked Then
                    Me.___Class.Logger().GetFileNameTextBox().Text = RemoteObjName
                    Me.___Class.Logger().GetOverwriteSelectLabel().Text = StringTable.GetString(-1894254645)
                    Me.___Class.Logger().GetOverwriteButton().Visible = False
                    Me.___Class.Logger().GetSuffixButton().Visible = False
                    Me.___Class.Logger().UseAlternateText = True
                    Me.___Class.Logger().ShowAndWait()
                    Return SaveOutcome.Skip
                End If
                Return ExistingChoice
            End If
            Destination = filenames.GetValue(0)
            Destination = Path.GetFileNameWithoutExtension(Destination) & StringTable.GetString(-1894254840)
            ' Batch saves write into the source folder and record it as the save folder; other
            ' saves write into _targetFolder.
            If Me._isBatch Then
                Me.___Class.DownloadOptions().SaveFolder = tmpSaveToDir
            Else
                tmpSaveToDir = Me._targetFolder
            End If
            Me.___Class.Scheduler().DoProgressByItem()
            Dim NewChoice As SaveOutcome = ExistingChoice
            ' A clash with an existing output file is settled by the remembered choice or by the
            ' conflict dialog.
            If File.Exists(tmpSaveToDir & StringTable.GetString(-1894306900) & Destination) Then
                If (Me.___Class.Logger().GetAlwaysCheckBox().Checked Or Me.___Class.DownloadOptions().GetAllCheckBox().Checked) AndAlso ExistingChoice <> SaveOutcome.None Then
                    ' None, which only the first page can carry, takes the Else branch and asks.
                    Select Case ExistingChoice
                        Case SaveOutcome.Skip
                            filenames.SetValue(0, String.Empty)
                            Return SaveOutcome.Skip
                        Case SaveOutcome.Rename
                            ' NewFile returns the first free numbered variant of the name in the
                            ' target folder.
                            Destination = NewFile(tmpSaveToDir, Destination)
                            NewChoice = SaveOutcome.Rename
                        Case SaveOutcome.Overwrite
                            NewChoice = SaveOutcome.Overwrite
                    End Select
                Else
                    Me.ShowSavePanel()
                    Me.___Class.Logger().GetFileNameTextBox().Text = tmpSaveToDir & StringTable.GetString(-1894306900) & Destination
                    Me.___Class.Logger().UseAlternateText = False
                    ' The dialog's answer both settles this page and becomes the choice passed to
                    ' the next one.
                    Select Case Me.___Class.Logger().ShowAndWait()
                        Case FileConflictDialog.ConflictChoice.Skip
                            filenames.SetValue(0, String.Empty)
                            Return SaveOutcome.Skip
                        Case FileConflictDialog.ConflictChoice.Rename
                            Destination = NewFile(tmpSaveToDir, Destination)
                            NewChoice = SaveOutcome.Rename
                        Case FileConflictDialog.ConflictChoice.Overwrite
                            NewChoice = SaveOutcome.Overwrite
                    End Select
                End If
            End If
            ' Final output path, after any rename.
            Dim tmpDest As String = tmpSaveToDir & StringTable.GetString(-1894306900) & Destination
            ' ReplaceFile is set to True only when the backup fails, which skips the guarded steps below.
            Dim ReplaceFile As Boolean = False
            ' Overwrite copies the old file aside, deletes it, then writes the new output; a
            ' failure at any step gives Cancel, which stops SavePageSet.
            If NewChoice = SaveOutcome.Overwrite Then
                'make a backup copy before deleting the original file.
                Dim tmpExtension As String = Now.Ticks.ToString()
                ' Tick count keeps the backup name unique between runs. The backup copies the
                ' existing target, and the source data file is fed to ScanWorker.
                Dim tmpFn As String = tmpSaveToDir & StringTable.GetString(-1894293561) & tmpExtension & Path.GetExtension(RemoteObjName).ToUpper()
                Try
                    ' File.Copy does not overwrite by default, so an existing backup name makes
                    ' this throw.
                    File.Copy(tmpDest, tmpFn)
                    filenames.SetValue(0, Destination)
                Catch ex As Exception
                    NewChoice = SaveOutcome.Cancel
                    ' After a failed backup the original file stays in place.
                    ReplaceFile = True
                    Me.___Class.Archive().ShowMessage(StringTable.GetString(-1894267099), StringTable.GetString(-1894256628) & ex.Message, MessageBar.MessageButtons.OK, -1, -1)
                End Try
                Try
                    ' Deletion runs only when the backup succeeded and the target still exists.
                    If Not ReplaceFile And File.Exists(tmpDest) Then
                        ' Deletion is permanent rather than to the recycle bin, so the backup copy
                        ' is the only trace of the old content.
                        My.Computer.FileSystem.DeleteFile(tmpDest, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    End If
                Catch ex As Exception
                    NewChoice = SaveOutcome.Cancel
                    Me.___Class.Archive().ShowMessage(StringTable.GetString(-1894267099), StringTable.GetString(-1894256199) & ex.Message, MessageBar.MessageButtons.OK, -1, -1)
                End Try
                Try
                    If Not ReplaceFile Then
                        ' ScanWorker turns the upper-cased source path into the text written out;
                        ' a StreamWriter with append False replaces any file already there.
                        Dim Data As String = Me.___Class.ScanWorker.Run(RemoteObjName.ToUpper())
                        Dim tmpW As New StreamWriter(tmpDest, False)
                        Try
                            tmpW.WriteLine(Data)
                        Catch e_ As Exception
                            Throw
                        Finally
                            tmpW.Close()
                            tmpW.Dispose()
                        End Try
                        ' Column 0 now holds the name actually written, which UpdateDownloadsList
                        ' files.
                        filenames.SetValue(0, Path.GetFileName(tmpDest))
                    End If
                Catch ex As Exception
                    NewChoice = SaveOutcome.Cancel
                    Me.___Class.Archive().ShowMessage(StringTable.GetString(-1894267099), StringTable.GetString(-1894256137) & ex.Message, MessageBar.MessageButtons.OK, -1, -1)
                    ' An empty column 0 keeps the failed page out of the counts and out of filing.
                    filenames.SetValue(0, String.Empty)
                End Try
            Else
                Try
                    ' This path covers no clash, a Rename, or any choice other than Overwrite.
                    If Not ReplaceFile Then
                        Dim Data As String = Me.___Class.ScanWorker.Run(RemoteObjName.ToUpper())
                        Dim tmpW As New StreamWriter(tmpDest, False)
                        Try
                            tmpW.WriteLine(Data)
                        Catch e_ As Exception
                            Throw
                        Finally
                            tmpW.Close()
                            tmpW.Dispose()
                        End Try
                        filenames.SetValue(0, Path.GetFileName(tmpDest))
                    End If
                Catch ex As Exception
                    NewChoice = SaveOutcome.Cancel
                    Me.___Class.Archive().ShowMessage(StringTable.GetString(-1894267099), StringTable.GetString(-1894256334) & ex.Message, MessageBar.MessageButtons.OK, -1, -1)
                    filenames.SetValue(0, String.Empty)
                End Try
            End If
            ' Reached by every page that got this far, including ones ending in Cancel.
            Me._savedCount += 1
            DResult = NewChoice
        Catch ex As Exception
        End Try
        ' If an exception escaped above, DResult still holds the enum's zero value.
        Return DResult
    End Function

    ''' <summary>
    ''' Builds a free file name in PathName by putting a fixed separator and a counter before the
    ''' extension, counting up from 1 until no such file exists. Returns the name without the
    ''' folder; e.g. if counter 1 is taken, counter 2 is returned.
    ''' </summary>
    Private Shared Function NewFile(ByVal PathName As String, ByVal fn As String) As String
        Dim ReturnVal As String = String.Empty
        Try
            Dim i As Integer = 1
            Dim tmpExt As String = Path.GetFileNameWithoutExtension(fn)
            Dim tmpPart As String = Path.GetExtension(fn)
            ' The loop ends only by returning, and the counter has no upper bound.
            Do While True
                If File.Exists(PathName & StringTable.GetString(-1894306900) & tmpExt & StringTable.GetString(-1894272102) & i.ToString() & tmpPart) = True Then
                    i += 1
                Else
                    ReturnVal = tmpExt & StringTable.GetString(-1894272102) & i.ToString() & tmpPart
                    Return ReturnVal
                End If
            Loop
        Catch ex As Exception
        End Try
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Shows the end-of-save summary unless suppressed, then hides progress and clears and restores
    ''' the list selection; i is the number of selected rows not processed.
    ''' </summary>
    Private Sub FinishSaving(ByVal i As Integer)
        Try
            Me.___Class.Cursor = Cursors.Arrow
            If Not Me._suppressMessage Then
                ' Places the message relative to the form and progress group; e.g. width 900,
                ' group X 20 and message width 460 give 300 + 20 - 200 = 120.
                Dim x As Integer = CInt(Me.___Class.Width / 3 + Me.___Class.Scheduler().ProgressGroup().Location.X - Me.___Class.Archive().Width / 2.3)
                Dim y As Integer = CInt(Me.___Class.Height / 3 + Me.___Class.Scheduler().ProgressGroup().Location.Y)
                Dim tmpMessage As String = String.Empty
                Dim tmpTitle As String = String.Empty
                ' A stop from the progress panel gets its own message instead of the counts.
                If Me.___Class.Scheduler().StopProgress Then
                    tmpTitle = StringTable.GetString(-1894256279)
                    tmpMessage = StringTable.GetString(-1894256299)
                Else
                    tmpTitle = StringTable.GetString(-1894255940)
                    tmpMessage = String.Format(AppSettings.ResourceText53, Me._processedCount.ToString(StringTable.GetString(-1894308402))) & StringTable.GetString(-1894310296) & String.Format(AppSettings.ResourceText54, i.ToString(StringTable.GetString(-1894297362)))
                End If
                Me.___Class.Archive().ShowMessageCore(tmpTitle, tmpMessage, MessageBar.MessageButtons.OK, x, y, True)
            End If
            ' Cleared here so a suppression applies to one save only.
            Me._suppressMessage = False
            Me.___Class.Scheduler().Refresh()
            Me.___Class.Scheduler().Visible = False
            Me.___Class.Browser.ResumeUpdates()
            Me.___Class.IsChecked = False
            Me.___Class.LeftListView.SelectedItems.Clear()
            Me.___Class.LeftListView.SelectedItems.Clear()
            Application.DoEvents()
            Me.___Class.ScanWorker.Run(False)
            ' Reselects the remembered row if it still exists, else the first row; e.g. a
            ' remembered row 7 in a list now holding 5 items falls back to row 0.
            If Me.___Class.LeftListView.Items.Count > 0 Then
                If Me.SearchIndexItem < Me.___Class.LeftListView.Items.Count Then
                    Me.___Class.LeftListView.Items(Me.SearchIndexItem).Selected = True
                    Me.___Class.LeftListView.Items(Me.SearchIndexItem).EnsureVisible()
                Else
                    Me.___Class.LeftListView.Items(0).Selected = True
                    Me.___Class.LeftListView.Items(0).EnsureVisible()
                End If
            End If
            Me.___Class.LeftListView.Refresh()
            Application.DoEvents()
            Me.___Class.Cursor = Cursors.Arrow
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resets the conflict dialog to its full three-choice form; callers that need the notice form
    ''' hide buttons after calling this.
    ''' </summary>
    Friend Sub ShowSavePanel()
        Try
            Me.___Class.Logger().GetOverwriteButton().Visible = True
            Me.___Class.Logger().GetSkipButton().Visible = True
            Me.___Class.Logger().GetSuffixButton().Visible = True
            Me.___Class.Logger().GetOverwriteSelectLabel().Text = AppSettings.ResourceText43
            Me.___Class.Logger().UseAlternateText = False
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
