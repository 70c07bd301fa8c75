' Drives the owner-drawn right-hand list of the main form: clicks and mouse movement update
' per-row state codes in _host._listState.ItemStates, and DrawEntry reads those codes to choose
' each row's gradient background. Choosing a row (SelectEntry) loads that row's results into
' Session2.Updater, sorts them by the file panel's sort column and direction, and copies them into
' a fresh ExportWriter; SyncSelection then mirrors the choice into the left list. The editing
' methods add, rename and remove folder entries by writing to the FolderList, LinkIndex,
' LinkHistory and LogList record sets, flushing ScanQueue and reloading the list through
' ListBuilder. Several of them call SelectEntry again after changing rows, and the last region
' forwards other names to these methods.
Imports System.Drawing.Drawing2D
Imports System.Threading

Friend NotInheritable Class ListItemController

#Region "ListItemController variables"

    ''' <summary>
    ''' The form whose controls and shared list state every method here reads and writes; apart from
    ''' the fields below, the class holds no list data of its own.
    ''' </summary>
    Private _host As LordeTra.frmMain
    ''' <summary>
    ''' Number of backslash-separated components in AppSettings.PendingSearch, filled lazily by
    ''' GetPathDepth; 0 means not computed yet, and Split returns at least one part, so the first
    ''' call sets it.
    ''' </summary>
    Private _pendingDepth As Integer = 0
    ''' <summary>
    ''' Same lazy component count as _pendingDepth, but for AppSettings.ActiveSearch; GetPathDepth
    ''' uses it when a path starts with that prefix.
    ''' </summary>
    Private _activeDepth As Integer = 0
    ''' <summary>
    ''' Folder id that AddSiblingEntry gave to the folder it created; RemoveEntry acts only when
    ''' this is 0 or more, so the initial -1 makes it do nothing.
    ''' </summary>
    Private _newFolderId As Integer = -1
    ''' <summary>
    ''' Set while SelectEntry runs so HandleMouseMove ignores movement during a load; SelectEntry
    ''' clears it on each of its return paths.
    ''' </summary>
    Private _isSelecting As Boolean = False

#End Region

    ''' <summary>
    ''' Only stores the host; nothing is read from it until a method is called.
    ''' </summary>
    Public Sub New(ByVal host As LordeTra.frmMain)
        Try
            _host = host
        Catch ex As Exception
        End Try
    End Sub

#Region "Navigating the list"

    ' Click event
    Friend Sub SelectEntry(ByVal index As Integer)
        ' Loads the row at index. The index is written to _host.TabWidth as a selection token and
        ' re-read at several checkpoints; if a newer call has written a different index, this call
        ' stops early. Example: clicking row 4 and then row 7 before row 4 finishes sets the token
        ' to 7, so row 4's call sees 7 ≠ 4 at its next checkpoint and returns, leaving the
        ' remaining steps to row 7's call.
        Dim statusText As String, firstValue As String, selectedId As String
        Dim loader As ResultLoader
        Dim visitedItem As ListViewItem
        Try
            ' While the host reports IsConnected, selecting a row does nothing at all, not even a
            ' state change.
            If _host.IsConnected Then
                Return
            End If
            ' IsBusy and _isSelecting both make HandleMouseMove return early, so hover changes
            ' cannot overwrite row states while the scan is being stopped.
            _isSelecting = True
            _host._listState.IsBusy = True
            _host.Browser.DisableHighlightMode()
            ' CurrentIndex follows the ListView's own first selected row, which can differ from
            ' index; the id, status text and scroll position below come from CurrentIndex, while
            ' the token and the row-state marking use index.
            If _host.RightListView.SelectedItems.Count > 0 Then
                _host._listState.CurrentIndex = _host.RightListView.SelectedItems(0).Index
            End If
            ' VolatileWrite makes the new token visible to a call still in progress, whose
            ' checkpoints read it with VolatileRead.
            Thread.VolatileWrite(_host.TabWidth, index)
            ' Demotes the row chosen last time to state wasSelected with code "3" in its third
            ' column, and repaints only that row. The range check skips it when PreviousIndex is
            ' -1 (reset by other methods) or points past rows that have since been removed.
            If _host._listState.PreviousIndex > -1 And _host._listState.PreviousIndex < _host.RightListView.Items.Count Then
                _host.RightListView.Items(_host._listState.PreviousIndex).SubItems(2).Text = CStr(3)
                ' Now the previous selected item has been previously selected, as opposed to newly selected
                _host._listState.ItemStates(_host.RightListView.Items(_host._listState.PreviousIndex).Index) = AppSettings.ItemState.wasSelected
                _host.RightListView.Invalidate(_host.RightListView.Items(_host._listState.PreviousIndex).GetBounds(ItemBoundsPortion.Entire), False)
            End If

            _host._listState.PreviousIndex = index

            ' The wait cursor is restored to the arrow both on the no-selection return just below
            ' and at the end of a full load; tooltips are switched off here and not turned back on
            ' by this method.
            _host.Cursor = Cursors.WaitCursor
            _host.ToolTipHelper.Active = False

            _host.ScanWorker.StopScan()

            ' IsBusy is held only while the scan is being stopped, so the hover handler is blocked
            ' for that window alone.
            _host._listState.IsBusy = False

            ' A click that leaves nothing selected, such as one on empty space, ends here after
            ' restoring the cursor and clearing _isSelecting.
            If _host.RightListView.SelectedItems.Count = 0 Then
                _host.Cursor = Cursors.Arrow
                _isSelecting = False
                Return
            End If

            ' The visited-rows list is created on the first selection and seeded with the selected
            ' row; HandleMouseMove only appends to it once it exists.
            If _host._listState.PreviouslySelectedItems Is Nothing AndAlso _host.RightListView.SelectedItems.Count > 0 Then
                _host._listState.PreviouslySelectedItems = New List(Of ListViewItem)
                _host._listState.PreviouslySelectedItems.Add(_host.RightListView.SelectedItems(0))
            End If

            ' Visited rows that are no longer selected fall back the same way HandleMouseMove
            ' treats them: in auto-select mode without Alt they become wasSelected unless
            ' disabled, otherwise they return to Initial unless they are selNoHover. Rows removed
            ' from the list have Index -1 and are skipped.
            If _host._listState.PreviouslySelectedItems IsNot Nothing Then
                For Each visitedItem In _host._listState.PreviouslySelectedItems
                    If Not visitedItem.Selected Then
                        If _host._listState.AutoSelectOption.Checked And Not _host._listState.AltKeyDown Then
                            If visitedItem.Index > -1 AndAlso _host._listState.ItemStates(visitedItem.Index) <> AppSettings.ItemState.disabled Then
                                _host._listState.ItemStates(visitedItem.Index) = AppSettings.ItemState.wasSelected
                            End If
                        ElseIf visitedItem.Index > -1 AndAlso _host._listState.ItemStates(visitedItem.Index) <> AppSettings.ItemState.selNoHover Then
                            _host._listState.ItemStates(visitedItem.Index) = AppSettings.ItemState.Initial
                        End If
                        _host.RightListView.Invalidate(visitedItem.GetBounds(ItemBoundsPortion.Entire), False)
                    End If
                Next
            End If

            If index <> Thread.VolatileRead(_host.TabWidth) Then
                ' Another selection has started
                _isSelecting = False
                Return
            End If

            ' A row drawn in DisabledTextColor turns the toolbar off for this id, and in Dates
            ' view also hides the detail panel; any other row turns the toolbar on.
            selectedId = _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text
            If _host.RightListView.Items(index).ForeColor = AppSettings.DisabledTextColor Then
                _host.Browser.SetToolbarState(False, selectedId)
                If _host.PreviousView = AppSettings.ViewMode.Dates Then
                    _host._listState.DetailPanel.Visible = False
                End If
            Else
                _host.Browser.SetToolbarState(True, selectedId)
            End If

            ' LinkHistory is positioned on the row's index before ResultLoader refreshes the
            ' results for it; the sort and copy steps below then work on Session2.Updater.
            _host.Session2.LinkHistory.SelectRecord(index)

            loader = New ResultLoader(_host)
            loader.RefreshResults(index)

            ' An empty result set also empties the parse text box so it does not show the previous
            ' row's text.
            If _host.Session2.Updater.GetCursor() = 0 Then
                _host.ParseRichTextBox.Clear()
            End If

            ' PendingItems starts empty for every selection that gets this far.
            _host.PendingItems = New Hashtable()

            If index <> Thread.VolatileRead(_host.TabWidth) Then
                _isSelecting = False
                Return
            End If

            ' In Folders view the Updater sort is rebuilt as two keys. Column 0 then 1 is the
            ' default; column 1 then 0 is used when the panel sorts on column 1. The direction
            ' follows FilePanelState.SortDirection, and None or SortColumn -1 gives 0,1 ascending.
            ' Example: Descending on column 1 gives keys 1,0 descending. A direction with a column
            ' other than 0 or 1 adds no keys after Clear before Apply runs.
            If _host.PreviousView = AppSettings.ViewMode.Folders Then
                _host.Session2.Updater.Sorter.Clear()
                If _host.FilePanelState.SortDirection = SortOrder.None Or _host.FilePanelState.SortColumn = -1 Then
                    _host.Session2.Updater.Sorter.AddColumn(0, AppSettings.ResourceLimit04)
                    _host.Session2.Updater.Sorter.AddColumn(1, AppSettings.ResourceLimit07)
                    _host.Session2.Updater.Sorter.SetOrder(SortOrder.Ascending)
                ElseIf _host.FilePanelState.SortDirection = SortOrder.Ascending Then
                    If _host.FilePanelState.SortColumn = 0 Then
                        _host.Session2.Updater.Sorter.AddColumn(0, AppSettings.ResourceLimit04)
                        _host.Session2.Updater.Sorter.AddColumn(1, AppSettings.ResourceLimit07)
                        _host.Session2.Updater.Sorter.SetOrder(SortOrder.Ascending)
                    ElseIf _host.FilePanelState.SortColumn = 1 Then
                        _host.Session2.Updater.Sorter.AddColumn(1, AppSettings.ResourceLimit07)
                        _host.Session2.Updater.Sorter.AddColumn(0, AppSettings.ResourceLimit04)
                        _host.Session2.Updater.Sorter.SetOrder(SortOrder.Ascending)
                    End If
                ElseIf _host.FilePanelState.SortDirection = SortOrder.Descending Then
                    If _host.FilePanelState.SortColumn = 0 Then
                        _host.Session2.Updater.Sorter.AddColumn(0, AppSettings.ResourceLimit04)
                        _host.Session2.Updater.Sorter.AddColumn(1, AppSettings.ResourceLimit07)
                        _host.Session2.Updater.Sorter.SetOrder(SortOrder.Descending)
                    ElseIf _host.FilePanelState.SortColumn = 1 Then
                        _host.Session2.Updater.Sorter.AddColumn(1, AppSettings.ResourceLimit07)
                        _host.Session2.Updater.Sorter.AddColumn(0, AppSettings.ResourceLimit04)
                        _host.Session2.Updater.Sorter.SetOrder(SortOrder.Descending)
                    End If
                End If
                _host.Session2.Updater.Sorter.Apply()
                _host.Session2.Updater.Sorter.Refresh()
            ElseIf _host.PreviousView = AppSettings.ViewMode.Dates Then
                _host.Session2.Updater.Sorter.Clear()
                If _host.FilePanelState.SortDirection = SortOrder.None Or _host.FilePanelState.SortColumn = -1 Then
                    _host.Session2.Updater.Sorter.AddColumn(1, AppSettings.ResourceLimit07)
                    _host.Session2.Updater.Sorter.AddColumn(0, AppSettings.ResourceLimit04)
                ElseIf _host.FilePanelState.SortDirection = SortOrder.Ascending Then
                    If _host.FilePanelState.SortColumn = 0 Then
                        _host.Session2.Updater.Sorter.AddColumn(0, AppSettings.ResourceLimit04)
                        _host.Session2.Updater.Sorter.AddColumn(1, AppSettings.ResourceLimit07)
                        _host.Session2.Updater.Sorter.SetOrder(SortOrder.Ascending)
                    ElseIf _host.FilePanelState.SortColumn = 1 Then
                        _host.Session2.Updater.Sorter.AddColumn(1, AppSettings.ResourceLimit07)
                        _host.Session2.Updater.Sorter.AddColumn(0, AppSettings.ResourceLimit04)
                        _host.Session2.Updater.Sorter.SetOrder(SortOrder.Ascending)
                    End If
                ElseIf _host.FilePanelState.SortDirection = SortOrder.Descending Then
                    If _host.FilePanelState.SortColumn = 0 Then
                        _host.Session2.Updater.Sorter.AddColumn(0, AppSettings.ResourceLimit04)
                        _host.Session2.Updater.Sorter.AddColumn(1, AppSettings.ResourceLimit07)
                        _host.Session2.Updater.Sorter.SetOrder(SortOrder.Descending)
                    ElseIf _host.FilePanelState.SortColumn = 1 Then
                        _host.Session2.Updater.Sorter.AddColumn(1, AppSettings.ResourceLimit07)
                        _host.Session2.Updater.Sorter.AddColumn(0, AppSettings.ResourceLimit04)
                        _host.Session2.Updater.Sorter.SetOrder(SortOrder.Descending)
                    End If
                End If
                _host.Session2.Updater.Sorter.Apply()
                _host.Session2.Updater.Sorter.Refresh()
            End If

            If index <> Thread.VolatileRead(_host.TabWidth) Then
                _isSelecting = False
                Return
            End If

            ' ExportWriter is replaced with an empty registry and its error handler is switched
            ' off before every Updater record is copied into it: each record is selected and then
            ' added through the two AddRow calls. The checkpoint inside the loop lets a newer
            ' selection abandon a long copy between records.
            _host.Session2.ExportWriter = New FileColumnRegistry()
            _host.Session2.ExportWriter.ErrorHandler.SetEnabled(False)
            firstValue = String.Empty
            For i As Integer = 0 To _host.Session2.Updater.GetCursor() - 1
                If index <> Thread.VolatileRead(_host.TabWidth) Then
                    _isSelecting = False
                    Return
                End If
                If i = 0 Then
                    firstValue = _host.Session2.Updater.GetValue(7)
                End If
                _host.Session2.Updater.SelectRecord(i)
                _host.Session2.ExportWriter.Counters.AddRow()
                _host.Session2.ExportWriter.Counters.AddRow(_host.Session2.Updater)
            Next

            If index <> Thread.VolatileRead(_host.TabWidth) Then
                _isSelecting = False
                Return
            End If

            ' Marks the newly chosen row. In auto-select mode an id that parses as an integer ≤ -1
            ' gives code "4" and state disabled; any other id, including non-numeric text, gives
            ' "2" and Selected. With auto-select off the row gets "5" and selNoHover. Example:
            ' "-1" → disabled, "12" → Selected, "abc" → Selected. TryParse stores the parsed value
            ' in _host.RowCount.
            If _host._listState.AutoSelectOption.Checked Then
                If Integer.TryParse(_host.RightListView.Items(index).SubItems(1).Text, _host.RowCount) Then
                    If CInt(_host.RightListView.Items(index).SubItems(1).Text) <= -1 Then
                        _host.RightListView.Items(index).SubItems(2).Text = CStr(4)
                        _host._listState.ItemStates(_host.RightListView.Items(index).Index) = AppSettings.ItemState.disabled
                    Else
                        _host.RightListView.Items(index).SubItems(2).Text = CStr(2)
                        _host._listState.ItemStates(_host.RightListView.Items(index).Index) = AppSettings.ItemState.Selected
                    End If
                Else
                    _host.RightListView.Items(index).SubItems(2).Text = CStr(2)
                    _host._listState.ItemStates(_host.RightListView.Items(index).Index) = AppSettings.ItemState.Selected
                End If
            Else
                _host.RightListView.Items(index).SubItems(2).Text = CStr(5)
                _host._listState.ItemStates(_host.RightListView.Items(index).Index) = AppSettings.ItemState.selNoHover
            End If
            _host.RightListView.Invalidate(_host.RightListView.Items(index).GetBounds(ItemBoundsPortion.Entire), False)

            statusText = String.Empty
            ' The id text and the StringTable value are compared as strings with VB string
            ' ordering, not as numbers. At or above it, the scan is stopped, the file panel's
            ' state list is rebuilt with one Initial per Updater record so its indexes line up
            ' with the records, and HueValue is set to 1; below it, ProcessingFlag is set and a
            ' status text and column title are prepared.
            If _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text >= StringTable.GetString(-1894297362) Then
                _host.ScanWorker.StopScan()
                _host.FilePanelState.ItemStates = New ArrayList()
                _host.FilePanelState.Markers = New ArrayList()
                For j As Integer = 0 To _host.Session2.Updater.GetCursor() - 1
                    _host.FilePanelState.ItemStates.Add(AppSettings.ItemState.Initial)
                Next
                Thread.VolatileWrite(_host.HueValue, 1)
            Else
                Thread.VolatileWrite(_host.ProcessingFlag, 1)
                _host.ScanWorker.StopScan(False)
                statusText = AppSettings.ResourceText66
                _host.LeftListView.Columns(0).Text = StringTable.GetString(-1894268706)
            End If

            ' With no results the panels are disabled, and unless the branch above already set a
            ' status text, the message is picked by id: "0" and "1" each have their own text,
            ' Folders view asks Session2 for the folder's default text, and other views get a
            ' fixed message.
            If _host.Session2.Updater.GetCursor() = 0 Then
                _host.Browser.SetPanelsEnabled(False, _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text)
                If statusText = String.Empty Then
                    Select Case selectedId
                        Case "0"
                            statusText = StringTable.GetString(-1894268727)
                        Case "1"
                            statusText = StringTable.GetString(-1894268927)
                        Case Else
                            If _host.PreviousView = AppSettings.ViewMode.Folders Then
                                statusText = _host.Session2.GetDefaultFolder(_host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text)
                            Else
                                statusText = StringTable.GetString(-1894268514)
                            End If
                    End Select
                End If
            Else
                _host.Browser.SetPanelsEnabled(True, _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text)
            End If

            _host.StatusLabel.Text = statusText
            _host.RightListView.Items(_host._listState.CurrentIndex).EnsureVisible()
            _host.LastKeyEvent = Nothing

            ' _isSelecting is cleared before the full repaint and the focus change so that hover
            ' tracking resumes for the painted result.
            _isSelecting = False
            _host.RightListView.Invalidate()
            _host.RightListView.Focus()

            _host.Cursor = Cursors.Arrow
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub SyncSelection(ByVal index As Integer)
        ' Mirrors the right-list choice into the left list. With more than 50 left rows selected,
        ' the left selection is left alone: the current right row is reselected, marked Selected
        ' and handed to ScanState.SelectEntry. Otherwise left row index is selected, or row 0 when
        ' index is out of range, and with an empty left list the parse box is cleared.
        Dim canSelect As Boolean
        Try
            canSelect = True
            If _host.LeftListView.SelectedItems.Count > 50 Then
                canSelect = False
            End If

            ' PreviousIndex of -1 makes the next SelectEntry skip its demotion step, since the
            ' loop below resets the other rows anyway.
            _host._listState.PreviousIndex = -1

            If Not canSelect Then
                _host.RightListView.Items(_host._listState.CurrentIndex).Selected = True
                _host._listState.ItemStates(_host.RightListView.Items(_host._listState.CurrentIndex).Index) = AppSettings.ItemState.Selected
                _host.RightListView.Invalidate(_host.RightListView.Items(_host._listState.CurrentIndex).GetBounds(ItemBoundsPortion.Entire), False)
                _host.ScanState.SelectEntry(_host._listState.CurrentIndex)
            ElseIf index > -1 And index < _host.LeftListView.Items.Count Then
                ' The chosen left row gets code "2" in its sixth column and state Selected in
                ' FilePanelState, and only its bounds are repainted.
                _host.FilePanelState.ClearSelection()
                _host.LeftListView.Items(index).Selected = True
                _host.LeftListView.Items(index).SubItems(5).Text = CStr(2)
                _host.FilePanelState.ItemStates(index) = AppSettings.ItemState.Selected
                _host.LeftListView.Invalidate(_host.LeftListView.Items(index).GetBounds(ItemBoundsPortion.Entire), False)
            ElseIf _host.LeftListView.Items.Count > 0 Then
                index = 0
                _host.FilePanelState.ClearSelection()
                _host.LeftListView.Items(0).Selected = True
                _host.LeftListView.Items(index).SubItems(5).Text = CStr(2)
                _host.LeftListView.Invalidate(_host.LeftListView.Items(index).GetBounds(ItemBoundsPortion.Entire), False)
            Else
                _host.ParseRichTextBox.Text = String.Empty
            End If

            ' Every right row except CurrentIndex is reset to code "1" and state Initial, which
            ' clears leftover wasSelected and hover marks.
            For i As Integer = 0 To _host.RightListView.Items.Count - 1
                If i <> _host._listState.CurrentIndex Then
                    _host.RightListView.Items(i).SubItems(2).Text = CStr(1)
                    _host._listState.ItemStates(i) = AppSettings.ItemState.Initial
                End If
            Next

            ' In Folders and Dates views the current row becomes both CurrentItem and
            ' PreviousIndex and the hover index is cleared, so the next SelectEntry demotes this
            ' row.
            Select Case _host.PreviousView
                Case AppSettings.ViewMode.Folders, AppSettings.ViewMode.Dates
                    _host._listState.LastHoverIndex = -1
                    _host._listState.CurrentItem = _host.RightListView.Items(_host._listState.CurrentIndex)
                    _host._listState.PreviousIndex = _host._listState.CurrentIndex
                    _host._listState.ItemStates(_host._listState.CurrentIndex) = AppSettings.ItemState.Selected
                    _host.RightListView.Invalidate(_host.RightListView.Items(_host._listState.CurrentIndex).GetBounds(ItemBoundsPortion.Entire), False)
            End Select

            If _host.LeftListView.Items.Count > 0 Then
                ' The left column title shows the item count formatted with a StringTable format
                ' string plus a suffix; an empty list gets a fixed title instead.
                _host.LeftListView.Columns(0).Text = _host.LeftListView.Items.Count.ToString(StringTable.GetString(-1894268537)) & StringTable.GetString(-1894268427)
            Else
                _host.LeftListView.Columns(0).Text = StringTable.GetString(-1894268440)
            End If

            _host.FilePanelState.IsDirty = False
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub UpdateHierarchyFlags(ByVal index As Integer)
        ' Rewrites the negative markers in column 1 of Session2.LinkIndex around the record named
        ' in the row's fourth column. Non-negative values and -1 are left alone; -4 first turns
        ' its whole run of negative neighbours into -2; then -3 turns itself and the following
        ' negatives into -2, and -2 is recoded to -3 or -4 from its neighbours. Example: records
        ' 4, 5 and 6 hold -4 with 3 and 7 non-negative; for record 5 all three become -2, then the
        ' -2 rule makes 5 into -3 and 6 into -4, leaving 4 at -2.
        Dim item As ListViewItem
        Dim recordText As String
        Dim targetIndex As Integer
        Try
            item = _host.RightListView.Items(index)
            recordText = item.SubItems(3).Text
            _host.Session2.LinkIndex.SelectRecord(CInt(recordText))

            ' Both walks include the starting record and stop at the first non-negative value;
            ' negative values of any kind, -1 included, become -2. The record is reselected
            ' afterwards because the walks move the cursor.
            If CDbl(_host.Session2.LinkIndex.GetValue(1)) = -4 Then
                For i As Integer = CInt(recordText) To 0 Step -1
                    _host.Session2.LinkIndex.SelectRecord(i)
                    If CDbl(_host.Session2.LinkIndex.GetValue(1)) >= 0 Then
                        Exit For
                    End If
                    _host.Session2.LinkIndex.SetValue(1, CStr(-2))
                Next
                For j As Integer = CInt(recordText) To _host.Session2.LinkIndex.GetCursor() - 1
                    _host.Session2.LinkIndex.SelectRecord(j)
                    If CDbl(_host.Session2.LinkIndex.GetValue(1)) >= 0 Then
                        Exit For
                    End If
                    _host.Session2.LinkIndex.SetValue(1, CStr(-2))
                Next
                _host.Session2.LinkIndex.SelectRecord(CInt(recordText))
            End If

            ' The tests below run only when the value parses as an integer; a value that does not
            ' parse leaves the records unchanged.
            If Integer.TryParse(_host.Session2.LinkIndex.GetValue(1), _host.RowCount) Then
                If CInt(_host.Session2.LinkIndex.GetValue(1)) >= 0 Then
                    Return
                End If
                If CDbl(_host.Session2.LinkIndex.GetValue(1)) = -1 Then
                    Return
                End If

                ' Sets the current record to -2 and moves forward, continuing while the next
                ' record is negative; the loops treat a GetRecordIndex() of -1 as having run past
                ' the last record.
                If CDbl(_host.Session2.LinkIndex.GetValue(1)) = -3 Then
                    _host.Session2.LinkIndex.SelectRecord(CInt(recordText))
                    Do
                        _host.Session2.LinkIndex.SetValue(1, CStr(-2))
                        recordText = CStr(CDbl(recordText) + 1)
                        _host.Session2.LinkIndex.SelectRecord(CInt(recordText))
                    Loop While _host.Session2.LinkIndex.GetRecordIndex() <> -1 AndAlso CInt(_host.Session2.LinkIndex.GetValue(1)) < 0
                ElseIf CDbl(_host.Session2.LinkIndex.GetValue(1)) = -2 Then
                    targetIndex = CInt(CDbl(recordText) + 1)
                    _host.Session2.LinkIndex.SelectRecord(targetIndex)
                    If CDbl(_host.Session2.LinkIndex.GetValue(1)) = -3 Or CDbl(_host.Session2.LinkIndex.GetValue(1)) = -2 Then
                        _host.Session2.LinkIndex.SelectRecord(CInt(recordText))
                        _host.Session2.LinkIndex.SetValue(1, CStr(-3))
                        Do
                            recordText = CStr(CDbl(recordText) + 1)
                            _host.Session2.LinkIndex.SelectRecord(CInt(recordText))
                            If _host.Session2.LinkIndex.GetRecordIndex() = -1 OrElse Not (CDbl(_host.Session2.LinkIndex.GetValue(1)) = -3 Or CDbl(_host.Session2.LinkIndex.GetValue(1)) = -2) Then
                                Exit Do
                            End If
                            _host.Session2.LinkIndex.SetValue(1, CStr(-4))
                        Loop
                    Else
                        ' Otherwise the previous record decides: when it is -1, or its text
                        ' compares at or above the StringTable value as a string, this record
                        ' becomes -3; in any other case this record becomes -4 and the previous
                        ' one -3.
                        targetIndex = CInt(CDbl(recordText) - 1)
                        _host.Session2.LinkIndex.SelectRecord(targetIndex)
                        If CDbl(_host.Session2.LinkIndex.GetValue(1)) = -1 Or _host.Session2.LinkIndex.GetValue(1) >= StringTable.GetString(-1894297362) Then
                            _host.Session2.LinkIndex.SelectRecord(CInt(recordText))
                            _host.Session2.LinkIndex.SetValue(1, CStr(-3))
                        Else
                            _host.Session2.LinkIndex.SelectRecord(CInt(recordText))
                            _host.Session2.LinkIndex.SetValue(1, CStr(-4))
                            _host.Session2.LinkIndex.SelectRecord(CInt(CDbl(recordText) - 1))
                            If CDbl(_host.Session2.LinkIndex.GetValue(1)) <> -1 Then
                                _host.Session2.LinkIndex.SetValue(1, CStr(-3))
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Drawing"

    ' Items are drawn with their indentation
    Friend Sub DrawEntry(ByVal e As DrawListViewItemEventArgs)
        ' textLeft = item X + IndentCount × 7 + 6; the icon is drawn at textLeft and the text 20
        ' pixels to its right. Example: X 0 and IndentCount 2 put the icon at x 20 and the text at
        ' x 40.
        Dim backBrush As LinearGradientBrush
        Dim textLeft As Single
        Dim drawnText As Boolean
        Dim dragPoint As Point
        Dim indentPoint As Point
        Dim imagePoint As Point
        Dim linkText As String
        Dim textColor As Color
        Try
            backBrush = Nothing
            textLeft = e.Item.Bounds.Location.X + e.Item.IndentCount * 7 + 6
            drawnText = False

            ' Rows that have no entry in ItemStates, which is kept parallel to the list items, are
            ' not drawn at all.
            If e.ItemIndex >= _host._listState.ItemStates.Count Then
                Return
            End If

            ' Drag states take precedence over every other state: the row gets a move, copy or
            ' illegal gradient, then its icon and text, and the method returns before the normal
            ' drawing below.
            If _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.dragMove Or _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.dragCopy Or _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.dragIllegal Then
                Try
                    If _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.dragMove Then
                        backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorDivider, AppSettings.ColorFrameBack, LinearGradientMode.Vertical)
                    ElseIf _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.dragIllegal Then
                        backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorDragIllegal, AppSettings.ColorDragIllegal, LinearGradientMode.Vertical)
                    Else
                        backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorNoticeBack, AppSettings.ColorWarningBack, LinearGradientMode.Vertical)
                    End If

                    e.Graphics.FillRectangle(backBrush, e.Bounds)
                Catch ex As Exception
                Finally
                    backBrush.Dispose()
                    backBrush = Nothing
                End Try

                'Draw the text as the proper link color, and at the proper indentation
                dragPoint = New Point(CInt(textLeft), e.Item.Bounds.Location.Y)
                ' drawnText is set before drawing and both the normal and the failing path return,
                ' so the block below only runs for rows that are not in a drag state.
                Try
                    drawnText = True
                    e.Graphics.DrawImage(e.Item.ImageList.Images(e.Item.ImageKey), dragPoint)
                    Using textBrush As New SolidBrush(e.Item.ForeColor)
                        e.Graphics.DrawString(e.Item.Text, e.Item.Font, textBrush, textLeft + 20, e.Item.Bounds.Location.Y)
                    End Using
                    Return
                Catch ex As Exception
                    Return
                Finally
                    dragPoint = Nothing
                End Try
            End If

            If Not drawnText Then
                ' A negative value in ItemIndents for this row picks the first branch. With
                ' auto-select off or Alt held, selNoHover and disabled share one gradient, and
                ' wasNoSelHover and Initial have their own; Selected and wasSelected get no fill
                ' here. With auto-select on, only disabled rows are filled. In this branch the
                ' text is drawn before the icon.
                If CInt(_host._listState.ItemIndents(e.ItemIndex)) <= -1 Then
                    If Not _host._listState.AutoSelectOption.Checked Or _host._listState.AltKeyDown Then
                        If _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.selNoHover Then
                            backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorFooterBack, AppSettings.ColorErrorBack, LinearGradientMode.Vertical)
                            Try
                                e.Graphics.FillRectangle(backBrush, e.Bounds)
                            Catch ex As Exception
                            Finally
                                backBrush.Dispose()
                                backBrush = Nothing
                            End Try
                        ElseIf _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.disabled Then
                            backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorFooterBack, AppSettings.ColorErrorBack, LinearGradientMode.Vertical)
                            Try
                                e.Graphics.FillRectangle(backBrush, e.Bounds)
                            Catch ex As Exception
                            Finally
                                backBrush.Dispose()
                                backBrush = Nothing
                            End Try
                        ElseIf _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.wasNoSelHover Then
                            backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorInactive, AppSettings.ColorSeparator, LinearGradientMode.Vertical)
                            Try
                                e.Graphics.FillRectangle(backBrush, e.Bounds)
                            Catch ex As Exception
                            Finally
                                backBrush.Dispose()
                                backBrush = Nothing
                            End Try
                        ElseIf _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.Initial Then
                            backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, LinearGradientMode.Vertical)
                            Try
                                e.Graphics.FillRectangle(backBrush, e.Bounds)
                            Catch ex As Exception
                            Finally
                                backBrush.Dispose()
                                backBrush = Nothing
                            End Try
                        End If
                    ElseIf _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.disabled Then
                        backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorFooterBack, AppSettings.ColorErrorBack, LinearGradientMode.Vertical)
                        Try
                            e.Graphics.FillRectangle(backBrush, e.Bounds)
                        Catch ex As Exception
                        Finally
                            backBrush.Dispose()
                            backBrush = Nothing
                        End Try
                    End If

                    indentPoint = New Point(CInt(textLeft), e.Item.Bounds.Location.Y)

                    Using textBrush As New SolidBrush(e.Item.ForeColor)
                        e.Graphics.DrawString(e.Item.Text, e.Item.Font, textBrush, textLeft + 20, e.Item.Bounds.Location.Y)
                    End Using

                    e.Graphics.DrawImage(e.Item.ImageList.Images(e.Item.ImageKey), indentPoint)
                    indentPoint = Nothing
                Else
                    ' Rows with a non-negative indent entry: any state other than Initial or
                    ' disabled picks a gradient. Selected uses the accent colours only in
                    ' auto-select mode or when the ListView item is really selected; otherwise it
                    ' uses the control-face colours. A state with no match falls back to the plain
                    ' row gradient, Initial rows also get the plain gradient, and disabled rows
                    ' get no fill.
                    If _host._listState.ItemStates(e.ItemIndex) <> AppSettings.ItemState.Initial And _host._listState.ItemStates(e.ItemIndex) <> AppSettings.ItemState.disabled Then
                        ' Draw the background and highlight it
                        If _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.Selected Then
                            If _host._listState.AutoSelectOption.Checked Or e.Item.Selected Then
                                backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, LinearGradientMode.Vertical)
                            Else
                                backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, LinearGradientMode.Vertical)
                            End If
                        ElseIf _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.wasSelected Then
                            backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorPanelLight, AppSettings.ColorControlBack, LinearGradientMode.Vertical)
                        ElseIf _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.selNoHover Then
                            backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, LinearGradientMode.Vertical)
                        ElseIf _host._listState.ItemStates(e.ItemIndex) = AppSettings.ItemState.wasNoSelHover Then
                            backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorInactive, AppSettings.ColorSeparator, LinearGradientMode.Vertical)
                        End If

                        If backBrush Is Nothing Then
                            ' Back color to be drawn when nothing is selected or tagged in any way
                            backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, LinearGradientMode.Vertical)
                            Try
                                e.Graphics.FillRectangle(backBrush, e.Bounds)
                            Catch ex As Exception
                            Finally
                                backBrush.Dispose()
                                backBrush = Nothing
                            End Try
                        Else
                            Try
                                e.Graphics.FillRectangle(backBrush, e.Bounds)
                            Catch ex As Exception
                            Finally
                                backBrush.Dispose()
                                backBrush = Nothing
                            End Try
                        End If
                    ElseIf _host._listState.ItemStates(e.ItemIndex) <> AppSettings.ItemState.disabled Then
                        ' Back color to be drawn when nothing is selected or tagged in any way
                        backBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, LinearGradientMode.Vertical)
                        Try
                            e.Graphics.FillRectangle(backBrush, e.Bounds)
                        Catch ex As Exception
                        Finally
                            backBrush.Dispose()
                            backBrush = Nothing
                        End Try
                    End If

                    imagePoint = New Point(CInt(textLeft), e.Item.Bounds.Location.Y)
                    ' The icon is drawn only when the ImageList holds an image for the item's
                    ' ImageKey.
                    If e.Item.ImageList.Images(e.Item.ImageKey) IsNot Nothing Then
                        e.Graphics.DrawImage(e.Item.ImageList.Images(e.Item.ImageKey), imagePoint)
                    End If
                End If

                ' On the result tab at index 6, text is red when FolderList finds the row's
                ' second-column text and that record's column 4 is not empty, and black otherwise;
                ' on other tabs the item's own ForeColor is used.
                If _host.ResultTabs.SelectedIndex = 6 Then
                    linkText = e.Item.SubItems(1).Text
                    _host.Session2.FolderList.Cursors.Reset()
                    textColor = Color.Black
                    If _host.Session2.FolderList.Cursors.Find(linkText) AndAlso _host.Session2.FolderList.GetValue(4) <> String.Empty Then
                        textColor = Color.Red
                    End If

                    Using textBrush As New SolidBrush(textColor)
                        e.Graphics.DrawString(e.Item.Text, e.Item.Font, textBrush, textLeft + 20, e.Item.Bounds.Location.Y)
                    End Using
                Else
                    Using textBrush As New SolidBrush(e.Item.ForeColor)
                        e.Graphics.DrawString(e.Item.Text, e.Item.Font, textBrush, textLeft + 20, e.Item.Bounds.Location.Y)
                    End Using
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Mouse events"

    Friend Sub ClearHoverState()
        Try
            ' Puts the hovered CurrentItem back to Initial and repaints it, unless it is selected
            ' or has left the list, in which case ListViewItem.Index is -1.
            If _host._listState.CurrentItem IsNot Nothing AndAlso Not _host._listState.CurrentItem.Selected AndAlso _host._listState.CurrentItem.Index >= 0 Then
                _host._listState.ItemStates(_host._listState.CurrentItem.Index) = AppSettings.ItemState.Initial
                _host.RightListView.Invalidate(_host._listState.CurrentItem.GetBounds(ItemBoundsPortion.Entire), False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub HandleMouseMove(ByVal e As MouseEventArgs)
        ' Tracks hover over the right list and does nothing while connected, dragging or in
        ' SelectEntry. Moves of at most 1 pixel vertically count as staying on the same row and
        ' only store the event. The first call, with no stored event, records the event and time
        ' and nothing else. A move onto a different row than CurrentItem demotes visited rows,
        ' marks the new row, and in auto-select mode selects it.
        Dim itemUnderCursor As ListViewItem
        Dim isSameItem As Boolean
        Dim visitedItem As ListViewItem
        Try
            If _host.IsConnected Then
                Return
            End If
            If _host._listState.IsDragging Then
                Return
            End If
            If _isSelecting Then
                Return
            End If

            If _host._listState.PreviousMouseMoveArgs IsNot Nothing Then
                ' Don't do this work if we're still on the same row
                If Math.Abs(_host._listState.PreviousMouseMoveArgs.Y - e.Y) <= 1 Then
                    _host._listState.PreviousMouseMoveArgs = e
                    Application.DoEvents()
                    Return
                End If

                ' While IsBusy is set by SelectEntry or the auto-select path below, movement is
                ' only pumped through DoEvents and not processed.
                If _host._listState.IsBusy Then
                    Application.DoEvents()
                    Return
                End If

                itemUnderCursor = _host.RightListView.GetItemAt(e.X, e.Y)

                If itemUnderCursor IsNot Nothing And _host._listState.CurrentItem IsNot Nothing Then
                    isSameItem = False
                    If Not (itemUnderCursor.Index = _host._listState.CurrentItem.Index) Or isSameItem Then

                        ' In auto-select mode without Alt, a new row is not handled until
                        ' HoverDelay × 30000 ticks have passed since the last processed move; a
                        ' tick is 100 ns, so each unit is 3 ms and a value of 100 waits 0.3 s.
                        ' This return, like the ones above it, skips the time stamp at the end, so
                        ' the wait counts from the last processed move.
                        If _host._listState.PreviousTickCount > 0 And _host._listState.AutoSelectOption.Checked And Not _host._listState.AltKeyDown Then
                            If Now.Ticks < _host._listState.PreviousTickCount + 30000 * _host.DownloadQueueValue.HoverDelay.Value Then
                                Application.DoEvents()
                                Return
                            End If
                        End If

                        ' Visited rows that are no longer selected fall back exactly as in
                        ' SelectEntry: wasSelected in auto-select mode unless disabled, otherwise
                        ' Initial unless selNoHover.
                        If _host._listState.PreviouslySelectedItems IsNot Nothing Then
                            For Each visitedItem In _host._listState.PreviouslySelectedItems
                                If Not visitedItem.Selected Then
                                    If _host._listState.AutoSelectOption.Checked And Not _host._listState.AltKeyDown Then
                                        If visitedItem.Index > -1 AndAlso _host._listState.ItemStates(visitedItem.Index) <> AppSettings.ItemState.disabled Then
                                            _host._listState.ItemStates(visitedItem.Index) = AppSettings.ItemState.wasSelected
                                        End If
                                    ElseIf visitedItem.Index > -1 AndAlso _host._listState.ItemStates(visitedItem.Index) <> AppSettings.ItemState.selNoHover Then
                                        _host._listState.ItemStates(visitedItem.Index) = AppSettings.ItemState.Initial
                                    End If
                                    _host.RightListView.Invalidate(visitedItem.GetBounds(ItemBoundsPortion.Entire), False)
                                End If
                            Next
                        End If

                        Application.DoEvents()
                        ' Once more than 7 visited rows are held, the oldest 3 are dropped; for
                        ' example 8 entries become 5.
                        If _host._listState.PreviouslySelectedItems IsNot Nothing AndAlso _host._listState.PreviouslySelectedItems.Count > 7 Then
                            _host._listState.PreviouslySelectedItems.RemoveRange(0, 3)
                        End If

                        ' VB's And binds tighter than Or, so this tests (auto-select and no Alt)
                        ' or a row that is already selected. Those rows become disabled when their
                        ' id parses to ≤ -1 and Selected otherwise. Other rows become
                        ' wasNoSelHover or disabled unless they are selNoHover, are repainted and
                        ' get a fresh time stamp.
                        If _host._listState.AutoSelectOption.Checked And Not _host._listState.AltKeyDown Or itemUnderCursor.Selected Then
                            If Integer.TryParse(itemUnderCursor.SubItems(1).Text, _host.RowCount) AndAlso CInt(itemUnderCursor.SubItems(1).Text) <= -1 Then
                                _host._listState.ItemStates(itemUnderCursor.Index) = AppSettings.ItemState.disabled
                            Else
                                _host._listState.ItemStates(itemUnderCursor.Index) = AppSettings.ItemState.Selected
                            End If
                        Else
                            If _host._listState.ItemStates(itemUnderCursor.Index) <> AppSettings.ItemState.selNoHover Then
                                If Integer.TryParse(itemUnderCursor.SubItems(1).Text, _host.RowCount) AndAlso CInt(itemUnderCursor.SubItems(1).Text) <= -1 Then
                                    _host._listState.ItemStates(itemUnderCursor.Index) = AppSettings.ItemState.disabled
                                Else
                                    _host._listState.ItemStates(itemUnderCursor.Index) = AppSettings.ItemState.wasNoSelHover
                                End If
                            End If
                            _host.RightListView.Invalidate(itemUnderCursor.GetBounds(ItemBoundsPortion.Entire), False)

                            _host._listState.PreviousTickCount = Now.Ticks
                        End If

                        ' Only unselected rows are remembered as visited, and only after
                        ' SelectEntry has created the list.
                        If Not itemUnderCursor.Selected AndAlso _host._listState.PreviouslySelectedItems IsNot Nothing Then
                            _host._listState.PreviouslySelectedItems.Add(itemUnderCursor)
                        End If

                        ' In auto-select mode, with no drag, no Alt and no host hover flag set,
                        ' the scan is stopped under IsBusy and the row is selected in the ListView
                        ' itself.
                        If _host._listState.AutoSelectOption.Checked And Not _host._listState.IsDragging And Not _host._listState.AltKeyDown And Not _host.IsHovering Then
                            _host._listState.IsBusy = True
                            _host.ScanWorker.StopScan()
                            _host._listState.IsBusy = False

                            itemUnderCursor.Selected = True

                            _host.RightListView.Invalidate(itemUnderCursor.GetBounds(ItemBoundsPortion.Entire), False)
                        ElseIf (Not _host._listState.AutoSelectOption.Checked Or _host._listState.AltKeyDown) AndAlso _host._listState.ItemStates(itemUnderCursor.Index) <> AppSettings.ItemState.disabled Then
                            If _host._listState.AltKeyDown And Not itemUnderCursor.Selected Then
                                _host._listState.ItemStates(itemUnderCursor.Index) = AppSettings.ItemState.wasNoSelHover
                            Else
                                _host._listState.ItemStates(itemUnderCursor.Index) = AppSettings.ItemState.Selected
                            End If
                            _host.RightListView.Invalidate(itemUnderCursor.GetBounds(ItemBoundsPortion.Entire), False)

                            If _host._listState.CurrentItem IsNot Nothing And Not _host._listState.CurrentItem.Selected And _host._listState.CurrentItem.Index >= 0 Then
                                _host._listState.ItemStates(_host._listState.CurrentItem.Index) = AppSettings.ItemState.Initial
                                _host.RightListView.Invalidate(_host._listState.CurrentItem.GetBounds(ItemBoundsPortion.Entire), False)
                            End If
                        End If
                    End If
                End If
                ' CurrentItem becomes whatever is under the cursor, which is Nothing over empty
                ' space; the next move is then treated as entering a new row only after an item is
                ' under the cursor again.
                _host._listState.CurrentItem = itemUnderCursor
            End If

            _host._listState.PreviousTickCount = Now.Ticks
            _host._listState.PreviousMouseMoveArgs = e
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Editing entries"

    Friend Sub InsertChildEntry()
        ' Turns the current row into a folder with its own id. Top-level rows (IndentCount 0) are
        ' refused with a balloon tip. Otherwise the scan stops, the row's LinkIndex record gets
        ' the current FolderList record count in column 1, and a FolderList record is added with
        ' the row's restored path in columns 0 and 1. It also gets a LogList entry, and the row
        ' below may be inserted into the list; the list is then reloaded and the row selected
        ' again.
        Dim folderPath As String
        Dim indent As Integer, folderCount As Integer
        Dim parentPath As String
        Dim recordIndex As Integer
        Dim tipPoint As Point
        Dim savedRecord As Integer
        Dim childText As String
        Dim childItem As ListViewItem
        Try
            _host.Browser.EnableHighlightMode()
            folderCount = _host.Session2.FolderList.GetCursor()
            ' Auto-save on the LogList counters is switched off before the log row is added
            ' further down.
            _host.Session2.LogList.Counters.SetAutoSave(False)
            indent = _host.RightListView.Items(_host._listState.CurrentIndex).IndentCount
            If indent = 0 Then
                _host.ToolTipHelper.Active = True
                _host.ToolTipHelper.IsBalloon = True
                tipPoint = New Point(_host.RightListView.Items(_host._listState.CurrentIndex).Position.X + 10, _host.RightListView.Items(_host._listState.CurrentIndex).Position.Y + 20)
                ' An empty Show precedes the real message at the same point; the same pair appears
                ' before every refusal tip in this class.
                _host.ToolTipHelper.Show(String.Empty, _host._listState, tipPoint)
                _host.ToolTipHelper.Show(AppSettings.ResourceText30, _host._listState, tipPoint)
                Return
            End If

            _host.ScanWorker.StopScan()
            recordIndex = CInt(_host.RightListView.Items(_host._listState.CurrentIndex).SubItems(3).Text)
            _host.Session2.LinkIndex.SelectRecord(recordIndex)
            _host.Session2.LinkIndex.SetValue(1, folderCount.ToString())
            folderPath = MainWindowHelper.RestoreUrlPrefixes(_host.Session2.LinkIndex.GetValue(2))

            _host.Session2.FolderList.Counters.AddRow()
            _host.Session2.FolderList.SetValue(1, folderPath)
            _host.Session2.FolderList.SetValue(0, folderPath)

            ' The new folder id is the highest numeric value in FolderList column 2 plus 1; empty
            ' cells, such as the row just added, are skipped. Example: ids 3, 9 and 5 give 10.
            folderCount = 0
            For i As Integer = 0 To _host.Session2.FolderList.GetCursor() - 1
                _host.Session2.FolderList.SelectRecord(i)
                If _host.Session2.FolderList.GetValue(2) <> String.Empty AndAlso CInt(_host.Session2.FolderList.GetValue(2)) > folderCount Then
                    folderCount = CInt(_host.Session2.FolderList.GetValue(2))
                End If
            Next
            _host.Session2.FolderList.SetValue(2, (folderCount + 1).ToString())

            _host.StatusLabel.Text = _host.Session2.LinkIndex.GetValue(2)

            ' LogList action code "7" is written here; the other methods use "4" for renames, "5"
            ' for a new sibling, "6" for folder removal and "12" for Dates entries. Column 1 takes
            ' PendingCount, which is then incremented, and the queue is flushed.
            _host.Session2.LogList.Counters.AddRow()
            _host.Session2.LogList.SetValue(0, CStr(7))
            _host.Session2.LogList.SetValue(3, _host.Session2.FolderList.GetValue(2))
            parentPath = _host.Session2.FolderList.GetValue(0)
            If parentPath = String.Empty Then
                parentPath = _host.Session2.FolderList.GetValue(1)
            End If
            _host.Session2.LogList.SetValue(9, MainWindowHelper.RestoreUrlPrefixes(parentPath))
            _host.Session2.LogList.SetValue(10, MainWindowHelper.RestoreUrlPrefixes(parentPath))
            _host.Session2.LogList.SetValue(2, StringTable.GetString(-1894297362))
            _host.Session2.LogList.SetValue(1, _host.Session2.PendingCount.ToString())
            _host.Session2.PendingCount += 1
            _host.ScanQueue.Flush()
            Application.DoEvents()

            ' The row's ItemIndents entry takes the record's new column 1 value, so DrawEntry's
            ' negative-indent test stops applying to this row.
            _host._listState.ItemIndents(_host._listState.CurrentIndex) = _host.Session2.LinkIndex.GetValue(1)

            ' When the next LinkIndex record holds -4 and Show All is off, it becomes a new list
            ' row under the current one. Its column 0 text carries a three-character indent prefix
            ' before the name, so "002Reports" gives IndentCount 2 and text "Reports". Its marker
            ' becomes -3, which also gives it the disabled colour, and ItemIndents, ItemStates and
            ' Items each get an insert at the same position to stay aligned.
            If recordIndex <= _host.Session2.LinkIndex.GetCursor() - 1 Then
                savedRecord = _host.Session2.LinkIndex.GetRecordIndex()
                _host.Session2.LinkIndex.SelectRecord(recordIndex + 1)
                If CDbl(_host.Session2.LinkIndex.GetValue(1)) = -4 And Not _host._listState.ShowAllOption.Checked Then
                    childText = _host.Session2.LinkIndex.GetValue(0)
                    childItem = New ListViewItem(childText.Substring(3, childText.Length - 3))
                    _host.Session2.LinkIndex.SetValue(1, CStr(-3))
                    childItem.SubItems.Add(_host.Session2.LinkIndex.GetValue(1))
                    _host._listState.ItemIndents.Insert(_host._listState.CurrentIndex + 1, _host.Session2.LinkIndex.GetValue(1))
                    childItem.SubItems.Add(_host.Session2.LinkIndex.GetValue(2))
                    childItem.SubItems.Add(_host.Session2.LinkIndex.GetValue(3))
                    childItem.IndentCount = CInt(childText.Substring(0, 3))
                    childItem.ImageKey = CStr(1)
                    If Integer.TryParse(_host.Session2.LinkIndex.GetValue(1), _host.RowCount) AndAlso CInt(_host.Session2.LinkIndex.GetValue(1)) <= -1 Then
                        childItem.ForeColor = AppSettings.DisabledTextColor
                    End If
                    _host._listState.ItemStates.Insert(_host._listState.CurrentIndex + 1, AppSettings.ItemState.Initial)
                    _host.RightListView.Items.Insert(_host._listState.CurrentIndex + 1, childItem)
                    _host.Session2.LinkIndex.SelectRecord(savedRecord)
                End If
            End If

            ' The row shows the new id with icon key "0" and black text; after the reload,
            ' PreviousIndex -1 makes SelectEntry skip demoting a row index that may no longer
            ' match.
            _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text = (folderCount + 1).ToString()
            _host.RightListView.Items(_host._listState.CurrentIndex).ImageKey = CStr(0)
            _host.RightListView.Items(_host._listState.CurrentIndex).ForeColor = Color.Black
            _host._listState.ListBuilder.Reload(True)
            _host.RightListView.Invalidate()
            Application.DoEvents()
            _host._listState.PreviousIndex = -1
            SelectEntry(_host._listState.CurrentIndex)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub BeginRename(ByVal isNewEntry As Boolean)
        ' Opens the inline editor over the current row, using SearchBox as the text box. Rows
        ' whose id is ≤ -1 are refused with a message for Folders or Dates view; in other views
        ' only an empty tip is shown. Rows named after the two reserved settings are refused too;
        ' otherwise the page switches to Renaming, or Creating for a new entry.
        Dim isReserved As Boolean
        Dim offset As Point
        Dim boxLeft As Integer, boxTop As Integer
        Dim tipPoint As Point, reservedPoint As Point
        Try
            If Integer.TryParse(_host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text, _host.RowCount) AndAlso CDbl(_host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text) <= -1 Then
                _host.ToolTipHelper.Active = True
                _host.ToolTipHelper.IsBalloon = True
                tipPoint = New Point(_host.RightListView.Items(_host._listState.CurrentIndex).Position.X + 10, _host.RightListView.Items(_host._listState.CurrentIndex).Position.Y + 20)
                _host.ToolTipHelper.Show(String.Empty, _host._listState, tipPoint)
                If _host.PreviousView = AppSettings.ViewMode.Folders Then
                    _host.ToolTipHelper.Show(AppSettings.ResourceText84, _host._listState, tipPoint)
                    Return
                End If
                If _host.PreviousView = AppSettings.ViewMode.Dates Then
                    _host.ToolTipHelper.Show(AppSettings.ResourceText85, _host._listState, tipPoint)
                End If
                Return
            End If

            _host.Browser.EnableHighlightMode()
            _host.ScanWorker.StopScan()

            isReserved = False
            ' A reserved name is the setting without its first and last characters; a 7-character
            ' setting is compared by its middle 5.
            If _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Text.Length >= AppSettings.HelpUrl.Substring(1, AppSettings.HelpUrl.Length - 2).Length AndAlso _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Text = AppSettings.HelpUrl.Substring(1, AppSettings.HelpUrl.Length - 2) Then
                isReserved = True
            End If
            If _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Text.Length >= AppSettings.LinkSuffix.Substring(1, AppSettings.LinkSuffix.Length - 2).Length AndAlso _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Text = AppSettings.LinkSuffix.Substring(1, AppSettings.LinkSuffix.Length - 2) Then
                isReserved = True
            End If

            If isReserved Then
                _host.ToolTipHelper.Active = True
                _host.ToolTipHelper.IsBalloon = True
                reservedPoint = New Point(_host.RightListView.Items(_host._listState.CurrentIndex).Position.X + 10, _host.RightListView.Items(_host._listState.CurrentIndex).Position.Y + 20)
                _host.ToolTipHelper.Show(String.Empty, _host._listState, reservedPoint)
                _host.ToolTipHelper.Show(AppSettings.ResourceText87, _host._listState, reservedPoint)
                Return
            End If

            ' CurrentPage tells ApplyRename whether to log a rename or finish the log row of a new
            ' folder.
            _host.CurrentPage = ViewMode.Renaming
            If isNewEntry Then
                _host.CurrentPage = ViewMode.Creating
            End If

            ' The box is reparented to the form and placed over the row with PaintHelper's offset
            ' plus 15 and 2 pixels. Height and Width are then set outright: two row heights plus
            ' 3, and from the row's X to 33 pixels short of the list's width; a 17-pixel row gives
            ' 37.
            _host._listState.IsBusy = True
            _host.SearchBox.Visible = False
            _host.SearchBox.Parent = _host
            _host.SearchBox.Update()

            offset = PaintHelper.GetOffset(_host._listState)
            boxLeft = _host.RightListView.Items(_host._listState.CurrentIndex).Position.X + 15 + offset.X
            boxTop = _host.RightListView.Items(_host._listState.CurrentIndex).Position.Y + 2 + offset.Y
            _host.SearchBox.SetBounds(boxLeft, boxTop, _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Bounds.Height, _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Bounds.Width)
            _host.SearchLabel.SetBounds(boxLeft + _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Bounds.Height, boxTop + _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Bounds.Width, _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Bounds.Height, _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Bounds.Width)
            _host.SearchBox.Font = _host.RightListView.Items(_host._listState.CurrentIndex).Font
            _host.SearchBox.BringToFront()
            _host.SearchBox.Height = _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(0).Bounds.Height * 2 + 3
            _host.SearchBox.Width = _host.RightListView.Width - _host.RightListView.Items(_host._listState.CurrentIndex).Position.X - 33
            _host.SearchBox.Multiline = True
            _host.SearchBox.Text = _host.RightListView.Items(_host._listState.CurrentIndex).Text
            ' The row's current text is stored as LastTypedText and fully selected in the box, so
            ' typing replaces it.
            _host.Browser.LastTypedText = _host.RightListView.Items(_host._listState.CurrentIndex).Text
            _host.SearchBox.Visible = True
            _host.SearchBox.Select(0, _host.SearchBox.Text.Length)
            _host.SearchBox.Focus()
            _host.SearchBox.HideSelection = False
            ' With no AcceptButton, Enter in the multiline box no longer clicks a default form
            ' button; the main UI is disabled while editing.
            _host.AcceptButton = Nothing
            _host.Browser.DisableMainUi()
        Catch ex As Exception
        End Try
    End Sub

    Friend Function CommitRename() As Boolean
        ' Reads the edited text before the box is hidden and remembers the first visible row, so
        ' the same scroll position can be restored after the reload. Returns False when the rename
        ' is rejected or an exception is swallowed.
        Dim committed As Boolean
        Try
            Dim recordId As String
            Dim newText As String = _host.SearchBox.Text
            _host.Browser.HideTextBoxAndProcess(_host.SearchBox)
            recordId = _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text
            Dim topIndex As Integer = _host.RightListView.TopItem.Index
            committed = ValidateRename(newText, recordId)
            If committed Then
                RestoreSelection(recordId, topIndex)
            End If
        Catch ex As Exception
        End Try
        Return committed
    End Function

    Friend Function ValidateRename(ByVal newText As String, ByVal recordId As String) As Boolean
        ' Only Folders view changes data; every other view reports success without touching any
        ' record set.
        Dim result As Boolean = False
        Try
            If _host.PreviousView = AppSettings.ViewMode.Folders Then
                result = ApplyRename(newText, recordId)
            Else
                result = True
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function

    Friend Function ApplyRename(ByVal newText As String, ByVal recordId As String) As Boolean
        ' Renames one path component across LinkIndex, LinkHistory and FolderList. The component's
        ' position is GetPathDepth of the row's indent and LinkIndex path, and a case-insensitive
        ' check against other folder paths can reject the name. Every record whose path equals the
        ' old path, or continues it with the separator, has that component replaced and keeps the
        ' others. Returns True only after all three passes complete.
        Dim result As Boolean
        Dim prefixedPath As String, renamedPrefix As String
        Dim indent As Integer, depth As Integer
        Dim prefixedNewPath As String, folderPath As String, newPath As String
        Dim savedRecord As Integer
        Dim parts As String()
        Dim logCounter As Integer
        Dim found As Boolean
        Dim folderName As String
        Dim tipPoint As Point
        Dim linkPath As String
        Dim isMatch As Boolean
        Dim linkId As String
        Dim linkParts As String()
        Dim historyPath As String
        Dim isHistoryMatch As Boolean
        Dim historyParts As String()
        Dim entryPath As String
        Dim isEntryMatch As Boolean
        Dim entryParts As String()
        Dim originalPath As String
        Try
            indent = _host.RightListView.Items(_host._listState.CurrentIndex).IndentCount

            ' A row id of -1 or below is replaced by the first non-negative id at or below the
            ' current row; for rows "-3", "-4", "12" the id becomes "12".
            If Integer.TryParse(recordId, _host.RowCount) AndAlso CDbl(recordId) <= -1 Then
                For i As Integer = _host._listState.CurrentIndex To _host.RightListView.Items.Count - 1
                    If CInt(_host.RightListView.Items(i).SubItems(1).Text) > -1 Then
                        recordId = _host.RightListView.Items(i).SubItems(1).Text
                        Exit For
                    End If
                Next
            End If

            ' When neither Find nor the column 2 search locates the folder, a message is shown but
            ' the method carries on with whichever FolderList record is current.
            If Not _host.Session2.FolderList.Cursors.Find(recordId) Then
                found = False
                For i As Integer = 0 To _host.Session2.FolderList.GetCursor() - 1
                    _host.Session2.FolderList.SelectRecord(i)
                    If _host.Session2.FolderList.GetValue(2) = recordId Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    _host.Archive.ShowMessageCore(StringTable.GetString(-1894268450), AppSettings.ReportFilePath, MessageBar.MessageButtons.OK, -1, -1, True)
                End If
            End If

            _host.Session2.FolderList.SetValue(4, StringTable.GetString(-1894315122))
            _host.Session2.LinkIndex.SelectRecord(CInt(_host.RightListView.Items(_host._listState.CurrentIndex).SubItems(3).Text))
            folderPath = _host.Session2.LinkIndex.GetValue(2)
            depth = GetPathDepth(indent, folderPath)

            ' Builds the old path up to and including the depth component (renamedPrefix) and the
            ' new path with that component replaced. Example: parts A, B, C and depth 1 give A +
            ' separator + B and A + separator + new name; components after depth are not kept
            ' here.
            parts = folderPath.Split("\"c)
            newPath = String.Empty
            renamedPrefix = String.Empty
            For k As Integer = 0 To parts.Length - 1
                If k = depth Then
                    renamedPrefix = newPath & StringTable.GetString(-1894306900) & parts(k)
                    newPath = newPath & StringTable.GetString(-1894306900) & newText
                    Exit For
                End If
                If k = 0 Then
                    newPath &= parts(k)
                Else
                    newPath = newPath & StringTable.GetString(-1894306900) & parts(k)
                End If
            Next

            ' Make sure no other folder already has the new name
            savedRecord = _host.Session2.FolderList.GetRecordIndex()
            prefixedNewPath = MainWindowHelper.RestoreUrlPrefixes(newPath)
            For n As Integer = 0 To _host.Session2.FolderList.GetCursor() - 1
                _host.Session2.FolderList.SelectRecord(n)
                folderName = _host.Session2.FolderList.GetValue(0)
                If folderName = String.Empty Then
                    folderName = _host.Session2.FolderList.GetValue(1)
                End If
                If folderName.ToUpper() = prefixedNewPath.ToUpper() And Not _host.Session2.FolderList.GetRecordIndex() = savedRecord Then
                    _host.ToolTipHelper.Active = True
                    _host.ToolTipHelper.IsBalloon = True
                    tipPoint = New Point(_host.RightListView.Items(_host._listState.CurrentIndex).Position.X + 10, _host.RightListView.Items(_host._listState.CurrentIndex).Position.Y + 20)
                    _host.ToolTipHelper.Show(String.Empty, _host._listState, tipPoint)
                    _host.ToolTipHelper.Show(AppSettings.ResourceText28, _host._listState, tipPoint)
                    Return result
                End If
            Next
            _host.Session2.FolderList.SelectRecord(savedRecord)

            prefixedPath = MainWindowHelper.ApplyLinkPrefix(renamedPrefix)

            For p As Integer = 0 To _host.Session2.LinkIndex.GetCursor() - 1
                _host.Session2.LinkIndex.SelectRecord(p)
                linkPath = _host.Session2.LinkIndex.GetValue(2)
                linkPath = MainWindowHelper.ApplyLinkPrefix(linkPath)
                ' The separator test after the prefix keeps a rename of A\B from touching A\Bc. An
                ' exact match also renames the list row and LinkIndex column 0, whose
                ' three-character indent prefix is kept.
                If linkPath.ToUpper().StartsWith(folderPath.ToUpper()) Then
                    isMatch = False
                    If linkPath.Length = folderPath.Length Then
                        isMatch = True
                        _host.RightListView.Items(_host._listState.CurrentIndex).Text = newText
                        _host.Session2.LinkIndex.SetValue(0, _host.Session2.LinkIndex.GetValue(0).Substring(0, 3) & newText)
                    ElseIf linkPath.Substring(folderPath.Length, 1) = StringTable.GetString(-1894306900) Then
                        isMatch = True
                    End If
                    If isMatch Then
                        linkParts = linkPath.Split("\"c)
                        newPath = String.Empty
                        ' Replaces the component at position depth and keeps the components
                        ' before and after it.
                        For u As Integer = 0 To linkParts.Length - 1
                            If u = depth Then
                                newPath = newPath & StringTable.GetString(-1894306900) & newText
                            ElseIf u = 0 Then
                                newPath &= linkParts(u)
                            Else
                                newPath = newPath & StringTable.GetString(-1894306900) & linkParts(u)
                            End If
                        Next
                        ' The new path is also written into the third column of every list row
                        ' whose fourth column holds this record's column 3 value.
                        _host.Session2.LinkIndex.SetValue(2, newPath)
                        linkId = _host.Session2.LinkIndex.GetValue(3)
                        For v As Integer = 0 To _host.RightListView.Items.Count - 1
                            If _host.RightListView.Items(v).SubItems(3).Text = linkId Then
                                _host.RightListView.Items(v).SubItems(2).Text = newPath
                            End If
                        Next
                    End If
                End If
            Next

            For w As Integer = 0 To _host.Session2.LinkHistory.GetCursor() - 1
                _host.Session2.LinkHistory.SelectRecord(w)
                historyPath = _host.Session2.LinkHistory.GetValue(0)
                historyPath = MainWindowHelper.ApplyLinkPrefix(historyPath)
                If historyPath.ToUpper().StartsWith(prefixedPath.ToUpper()) Then
                    isHistoryMatch = False
                    If historyPath.Length = folderPath.Length Then
                        isHistoryMatch = True
                    ElseIf historyPath.Substring(folderPath.Length, 1) = StringTable.GetString(-1894306900) Then
                        isHistoryMatch = True
                    End If
                    If isHistoryMatch Then
                        historyParts = historyPath.Split("\"c)
                        newPath = String.Empty
                        For a As Integer = 0 To historyParts.Length - 1
                            If a = depth Then
                                newPath = newPath & StringTable.GetString(-1894306900) & newText
                            ElseIf a = 0 Then
                                newPath &= historyParts(a)
                            Else
                                newPath = newPath & StringTable.GetString(-1894306900) & historyParts(a)
                            End If
                        Next
                        _host.Session2.LinkHistory.SetValue(0, newPath)
                    End If
                End If
            Next

            ' In Creating mode only column 10 of the LogList's current row (the one
            ' AddSiblingEntry added) is overwritten and flushed. For a rename each matching folder
            ' gets its own code "4" log row: column 2 counts 0, 1, 2 within this rename, and
            ' column 1 shares one PendingCount, which is incremented once after the loop.
            logCounter = 0
            For b As Integer = 0 To _host.Session2.FolderList.GetCursor() - 1
                _host.Session2.FolderList.SelectRecord(b)
                entryPath = _host.Session2.FolderList.GetValue(0)
                If entryPath = String.Empty Then
                    entryPath = _host.Session2.FolderList.GetValue(1)
                End If
                entryPath = MainWindowHelper.ApplyLinkPrefix(entryPath)
                If entryPath.ToUpper().StartsWith(prefixedPath.ToUpper()) Then
                    isEntryMatch = False
                    If entryPath.Length = folderPath.Length Then
                        isEntryMatch = True
                    ElseIf entryPath.Substring(folderPath.Length, 1) = StringTable.GetString(-1894306900) Then
                        isEntryMatch = True
                    End If
                    If isEntryMatch Then
                        entryParts = entryPath.Split("\"c)
                        newPath = String.Empty
                        For f As Integer = 0 To entryParts.Length - 1
                            If f = depth Then
                                newPath = newPath & StringTable.GetString(-1894306900) & newText
                            ElseIf f = 0 Then
                                newPath &= entryParts(f)
                            Else
                                newPath = newPath & StringTable.GetString(-1894306900) & entryParts(f)
                            End If
                        Next
                        If _host.CurrentPage = ViewMode.Creating Then
                            _host.Session2.LogList.SetValue(10, MainWindowHelper.RestoreUrlPrefixes(newPath))
                            _host.ScanQueue.Flush()
                        Else
                            _host.Session2.LogList.Counters.SetAutoSave(False)
                            _host.Session2.LogList.Counters.AddRow()
                            _host.Session2.LogList.SetValue(0, CStr(4))
                            _host.Session2.LogList.SetValue(13, _host.Session2.FolderList.GetValue(1))
                            _host.Session2.LogList.SetValue(3, _host.Session2.FolderList.GetValue(2))
                            originalPath = _host.Session2.FolderList.GetValue(0)
                            If originalPath = String.Empty Then
                                originalPath = _host.Session2.FolderList.GetValue(1)
                            End If
                            _host.Session2.LogList.SetValue(9, MainWindowHelper.RestoreUrlPrefixes(originalPath))
                            _host.Session2.LogList.SetValue(10, MainWindowHelper.RestoreUrlPrefixes(newPath))
                            _host.Session2.LogList.SetValue(2, logCounter.ToString())
                            _host.Session2.LogList.SetValue(1, _host.Session2.PendingCount.ToString())
                            logCounter += 1
                            _host.ScanQueue.Flush()
                        End If
                        _host.Session2.FolderList.SetValue(0, MainWindowHelper.RestoreUrlPrefixes(newPath))
                    End If
                End If
            Next

            Application.DoEvents()
            _host.Session2.PendingCount += 1
            result = True
        Catch ex As Exception
        End Try
        Return result
    End Function

    Private Sub RestoreSelection(ByVal recordId As String, ByVal topIndex As Integer)
        ' Reloads the list, restores the first visible row and finds the row with the given id.
        ' Its selection is switched off and on again with both indexes at -1, so the ListView sees
        ' a fresh selection change. The row ends as code "5" and selNoHover.
        Try
            _host._listState.ListBuilder.Reload(True)
            _host.RightListView.TopItem = _host.RightListView.Items(topIndex)
            _host.RightListView.TopItem = _host.RightListView.Items(topIndex)
            Application.DoEvents()
            For i As Integer = 0 To _host.RightListView.Items.Count - 1
                If _host.RightListView.Items(i).SubItems(1).Text = recordId Then
                    _host.RightListView.Items(i).Selected = False
                    _host._listState.CurrentIndex = -1
                    _host._listState.PreviousIndex = -1
                    Application.DoEvents()
                    _host.RightListView.Items(i).Selected = True
                    Application.DoEvents()
                    _host.RightListView.Items(i).EnsureVisible()
                    _host.RightListView.Items(i).SubItems(2).Text = CStr(5)
                    _host._listState.ItemStates(_host.RightListView.Items(i).Index) = AppSettings.ItemState.selNoHover
                    Return
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Function GetPathDepth(ByVal indent As Integer, ByVal path As String) As Integer
        ' Depth = indent, plus the component count of PendingSearch or ActiveSearch minus 1 when
        ' the path starts with that prefix. Example: a 3-component prefix and indent 2 give 4;
        ' other paths keep the indent.
        Dim depth As Integer
        Try
            If _pendingDepth = 0 Then
                _pendingDepth = AppSettings.PendingSearch.Split("\"c).Length
            End If
            If _activeDepth = 0 Then
                _activeDepth = AppSettings.ActiveSearch.Split("\"c).Length
            End If
            depth = indent
            If path.StartsWith(AppSettings.PendingSearch) Then
                depth = indent + _pendingDepth - 1
            ElseIf path.StartsWith(AppSettings.ActiveSearch) Then
                depth = indent + _activeDepth - 1
            End If
        Catch ex As Exception
        End Try
        Return depth
    End Function

    Friend Sub RemoveEntry()
        ' Acts on the folder made by AddSiblingEntry. In FolderList, LinkHistory and LinkIndex the
        ' first record whose id column matches gets Counters.Apply and Save, and FolderList is
        ' sorted again by column 2. The matching list row is removed with its ItemIndents and
        ' ItemStates entries, and the row above it is selected and loaded.
        Dim removedRecord As Integer
        Dim newValue As Integer
        Try
            If _newFolderId >= 0 Then
                For i As Integer = 0 To _host.Session2.FolderList.GetCursor() - 1
                    _host.Session2.FolderList.SelectRecord(i)
                    If _newFolderId.ToString() = _host.Session2.FolderList.GetValue(2) Then
                        _host.Session2.FolderList.Counters.Apply()
                        _host.Session2.FolderList.Counters.Save()
                        _host.Session2.FolderList.Sorter.Clear()
                        _host.Session2.FolderList.Sorter.AddColumn(2, AppSettings.ResourceLimit02)
                        _host.Session2.FolderList.Sorter.Apply()
                        _host.Session2.FolderList.Sorter.Refresh()
                        Exit For
                    End If
                Next

                For i As Integer = 0 To _host.Session2.LinkHistory.GetCursor() - 1
                    _host.Session2.LinkHistory.SelectRecord(i)
                    If _newFolderId.ToString() = _host.Session2.LinkHistory.GetValue(1) Then
                        _host.Session2.LinkHistory.Counters.Apply()
                        _host.Session2.LinkHistory.Counters.Save()
                        Exit For
                    End If
                Next

                For i As Integer = 0 To _host.Session2.LinkIndex.GetCursor() - 1
                    _host.Session2.LinkIndex.SelectRecord(i)
                    If _newFolderId.ToString() = _host.Session2.LinkIndex.GetValue(1) Then
                        _host.Session2.LinkIndex.Counters.Apply()
                        _host.Session2.LinkIndex.Counters.Save()
                        Exit For
                    End If
                Next

                removedRecord = -1
                For i As Integer = 0 To _host.RightListView.Items.Count - 1
                    ' The For bound is fixed when the loop starts, so this guard stops indexing
                    ' past the end once RemoveAt shortens the list.
                    If i <= _host.RightListView.Items.Count - 1 Then
                        If _host.RightListView.Items(i).SubItems(1).Text = _newFolderId.ToString() Then
                            removedRecord = CInt(_host.RightListView.Items(i).SubItems(3).Text)
                            _host._listState.ItemIndents.RemoveAt(i)
                            _host._listState.ItemStates.RemoveAt(i)
                            _host.IsUpdating = True
                            _host.RightListView.Items.RemoveAt(i)
                            _host.IsUpdating = False
                            _host._listState.PreviousIndex = -1
                            _host.RightListView.Items(i - 1).Selected = True
                            SelectEntry(i - 1)
                        ElseIf removedRecord > 0 Then
                            _host.RightListView.Items(i).SubItems(3).Text = CStr(CInt(_host.RightListView.Items(i).SubItems(3).Text) - 1)
                        End If
                    End If
                Next

                ' Only the first LinkIndex record whose column 3 exceeds the removed record number
                ' is lowered by 1, formatted with a StringTable format string, and saved.
                For i As Integer = 0 To _host.Session2.LinkIndex.GetCursor() - 1
                    _host.Session2.LinkIndex.SelectRecord(i)
                    If CInt(_host.Session2.LinkIndex.GetValue(3)) > removedRecord Then
                        newValue = CInt(_host.Session2.LinkIndex.GetValue(3))
                        _host.Session2.LinkIndex.SetValue(3, (newValue - 1).ToString(StringTable.GetString(-1894287452)))
                        _host.Session2.LinkIndex.Counters.Apply()
                        _host.Session2.LinkIndex.Counters.Save()
                        Exit For
                    End If
                Next

                _host.RightListView.Invalidate()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub AddSiblingEntry()
        ' Creates a new folder next to the current one and opens it for naming. Ids ≤ 1 are
        ' refused: 0 and 1 get one message, and other ids get another. The proposed path is the
        ' folder's path, the separator and FormTitle, changed when that name is taken. The new
        ' record gets the next id, a code "5" log row, a re-sort, a reload and the inline editor
        ' in Creating mode.
        Dim selectedIndex As Integer
        Dim recordId As String
        Dim duplicateCount As Integer
        Dim hasDuplicate As Boolean
        Dim newId As Integer
        Dim candidatePath As String, basePath As String, logPath As String
        Dim topIndex As Integer
        Dim tipPoint As Point
        Dim entryPath As String
        Try
            _host.Browser.EnableHighlightMode()
            _host.ScanWorker.StopScan()
            newId = _host.Session2.FolderList.GetCursor()
            topIndex = _host.RightListView.TopItem.Index
            selectedIndex = _host._listState.CurrentIndex
            recordId = _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text

            If CDbl(recordId) <= 1 Then
                _host.ToolTipHelper.Active = True
                _host.ToolTipHelper.IsBalloon = True
                tipPoint = New Point(_host.RightListView.Items(_host._listState.CurrentIndex).Position.X + 10, _host.RightListView.Items(_host._listState.CurrentIndex).Position.Y + 20)
                _host.ToolTipHelper.Show(String.Empty, _host._listState, tipPoint)
                If CDbl(recordId) = 0 Or CDbl(recordId) = 1 Then
                    _host.ToolTipHelper.Show(AppSettings.ResourceText89, _host._listState, tipPoint)
                    Return
                End If
                _host.ToolTipHelper.Show(AppSettings.ResourceText88, _host._listState, tipPoint)
                Return
            End If

            _host.Session2.FolderList.Cursors.Find(recordId)
            basePath = _host.Session2.FolderList.GetValue(0)
            If basePath = String.Empty Then
                basePath = _host.Session2.FolderList.GetValue(1)
            End If
            basePath = basePath & StringTable.GetString(-1894306900) & AppSettings.FormTitle
            candidatePath = basePath

            ' Find a name that isn't taken yet
            hasDuplicate = False
            duplicateCount = 0
            For i As Integer = 0 To _host.Session2.FolderList.GetCursor() - 1
                _host.Session2.FolderList.SelectRecord(i)
                entryPath = _host.Session2.FolderList.GetValue(0)
                If entryPath = String.Empty Then
                    entryPath = _host.Session2.FolderList.GetValue(1)
                End If
                entryPath = MainWindowHelper.RestoreUrlPrefixes(entryPath)
                If duplicateCount > 0 And hasDuplicate Then
                    hasDuplicate = False
                    For k As Integer = candidatePath.Length - 1 To 1 Step -1
                        If candidatePath.Substring(k, 1) = StringTable.GetString(-1894306900) Then
                            candidatePath = candidatePath.Substring(0, k + 1)
                            Exit For
                        End If
                    Next
                    candidatePath = candidatePath & AppSettings.FormTitle & StringTable.GetString(-1894272102) & duplicateCount.ToString()
                End If
                If entryPath.ToUpper() = candidatePath.ToUpper() Then
                    duplicateCount += 1
                    hasDuplicate = True
                End If
            Next

            ' The new id is the highest column 2 value plus 1; with ids 2, 7 and 4 it is 8.
            newId = 0
            For i As Integer = 0 To _host.Session2.FolderList.GetCursor() - 1
                _host.Session2.FolderList.SelectRecord(i)
                If CInt(_host.Session2.FolderList.GetValue(2)) > newId Then
                    newId = CInt(_host.Session2.FolderList.GetValue(2))
                End If
            Next
            newId += 1

            If duplicateCount > 0 Then
                basePath = candidatePath
            End If

            _host.Session2.FolderList.Counters.AddRow()
            _host.Session2.FolderList.SetValue(1, basePath)
            _host.Session2.FolderList.SetValue(2, newId.ToString())
            ' Remembered so RemoveEntry can find and take out this folder again.
            _newFolderId = newId

            ' This log row is not flushed and PendingCount is not raised here; ApplyRename fills
            ' its column 10 when the name is committed in Creating mode.
            _host.Session2.LogList.Counters.SetAutoSave(False)
            _host.Session2.LogList.Counters.AddRow()
            _host.Session2.LogList.SetValue(0, CStr(5))
            _host.Session2.LogList.SetValue(3, _host.Session2.FolderList.GetValue(2))
            logPath = _host.Session2.FolderList.GetValue(0)
            If logPath = String.Empty Then
                logPath = _host.Session2.FolderList.GetValue(1)
            End If
            _host.Session2.LogList.SetValue(9, MainWindowHelper.RestoreUrlPrefixes(logPath))
            _host.Session2.LogList.SetValue(10, MainWindowHelper.RestoreUrlPrefixes(basePath))
            _host.Session2.LogList.SetValue(1, _host.Session2.PendingCount.ToString())

            _host.Session2.FolderList.Sorter.Clear()
            _host.Session2.FolderList.Sorter.AddColumn(2, AppSettings.ResourceLimit02)
            _host.Session2.FolderList.Sorter.Apply()
            _host.Session2.FolderList.Sorter.Refresh()

            _host._listState.ListBuilder.Reload(False)
            Application.DoEvents()
            _host.RightListView.TopItem = _host.RightListView.Items(topIndex)
            _host.RightListView.TopItem = _host.RightListView.Items(topIndex)
            _host._listState.PreviousIndex = -1
            ' CurrentIndex is first set to the row below the old one and then corrected to
            ' wherever the row with the new id appears after the reload.
            _host._listState.CurrentIndex = selectedIndex + 1

            For i As Integer = 0 To _host.RightListView.Items.Count - 1
                If _host.RightListView.Items(i).SubItems(1).Text = newId.ToString() Then
                    _host.RightListView.Items(i).Selected = True
                    _host.RightListView.Items(i).EnsureVisible()
                    _host._listState.CurrentIndex = i
                    Exit For
                End If
            Next

            BeginRename(True)
            _host.StatusLabel.Text = String.Format(AppSettings.ResourceText65, basePath)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub DispatchAction()
        ' Folders view removes a folder through ActivateGroup, Dates view an entry through
        ' ActivateLeaf; other views do nothing.
        Try
            Select Case _host.PreviousView
                Case AppSettings.ViewMode.Folders
                    ActivateGroup()
                Case AppSettings.ViewMode.Dates
                    ActivateLeaf()
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub ActivateLeaf()
        ' Refused with a tip while the left list has rows, or when the row is drawn in
        ' DisabledTextColor. Ids of at least 3 characters get a code "12" log row with the id in
        ' columns 4 and 9. The date groups are then rebuilt and the list reloaded, and the tab,
        ' scroll position and selected index restored. A shorter id, such as "ab", only sets the
        ' page to Deleting.
        Dim recordId As String
        Dim tipPoint As Point, disabledPoint As Point
        Dim tabIndex As Integer, selectedIndex As Integer
        Dim topIndex As Integer
        Dim topItem As ListViewItem
        Try
            _host.Browser.EnableHighlightMode()
            _host.ScanWorker.StopScan()

            If _host.LeftListView.Items.Count > 0 Then
                _host.ToolTipHelper.Active = True
                _host.ToolTipHelper.IsBalloon = True
                tipPoint = New Point(_host.RightListView.Items(_host._listState.CurrentIndex).Position.X + 10, _host.RightListView.Items(_host._listState.CurrentIndex).Position.Y + 20)
                _host.ToolTipHelper.Show(String.Empty, _host._listState, tipPoint)
                _host.ToolTipHelper.Show(AppSettings.ResourceText90, _host._listState, tipPoint)
                Return
            End If

            If _host.RightListView.Items(_host._listState.CurrentIndex).ForeColor = AppSettings.DisabledTextColor Then
                _host.ToolTipHelper.Active = True
                _host.ToolTipHelper.IsBalloon = True
                disabledPoint = New Point(_host.RightListView.Items(_host._listState.CurrentIndex).Position.X + 10, _host.RightListView.Items(_host._listState.CurrentIndex).Position.Y + 20)
                _host.ToolTipHelper.Show(String.Empty, _host._listState, disabledPoint)
                _host.ToolTipHelper.Show(AppSettings.ResourceText91, _host._listState, disabledPoint)
                Return
            End If

            _host.CurrentPage = ViewMode.Deleting
            recordId = _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text
            If recordId.Length >= 3 Then
                _host.Session2.LogList.Counters.SetAutoSave(False)
                _host.Session2.LogList.Counters.AddRow()
                _host.Session2.LogList.SetValue(0, CStr(12))
                _host.Session2.LogList.SetValue(4, _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text)
                _host.Session2.LogList.SetValue(9, _host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text)
                _host.Session2.LogList.SetValue(1, _host.Session2.PendingCount.ToString())
                _host.Session2.PendingCount += 1
                _host.ScanQueue.Flush()

                topItem = _host.RightListView.TopItem
                topIndex = topItem.Index
                selectedIndex = _host._listState.CurrentIndex
                tabIndex = _host.ResultTabs.SelectedIndex
                _host.Session2.RebuildDateGroups()
                _host._listState.ListBuilder.Reload(False)
                ' The tab index is written back after the reload, and the old first visible row is
                ' restored only while it still exists in the rebuilt list.
                _host.ResultTabs.SelectedIndex = tabIndex
                If topIndex < _host.RightListView.Items.Count Then
                    _host.RightListView.TopItem = _host.RightListView.Items(topIndex)
                    _host.RightListView.TopItem = _host.RightListView.Items(topIndex)
                End If
                _host._listState.PreviousIndex = -1
                _host.RightListView.Items(selectedIndex).Selected = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub ActivateGroup()
        ' Refused while the left list has rows. For an id of 0 or more, the matching folder gets
        ' -1 in column 3 and a code "6" log row, and the first matching LinkHistory and LinkIndex
        ' records are applied and saved. The list row then goes with the same removal and
        ' renumbering steps as RemoveEntry.
        Dim recordId As Integer
        Dim tipPoint As Point
        Dim removedRecord As Integer
        Dim folderPath As String
        Dim newValue As Integer
        Try
            _host.Browser.EnableHighlightMode()
            _host.ScanWorker.StopScan()

            If _host.LeftListView.Items.Count > 0 Then
                _host.ToolTipHelper.Active = True
                _host.ToolTipHelper.IsBalloon = True
                tipPoint = New Point(_host.RightListView.Items(_host._listState.CurrentIndex).Position.X + 10, _host.RightListView.Items(_host._listState.CurrentIndex).Position.Y + 20)
                _host.ToolTipHelper.Show(String.Empty, _host._listState, tipPoint)
                _host.ToolTipHelper.Show(AppSettings.ResourceText90, _host._listState, tipPoint)
                Return
            End If

            _host.CurrentPage = ViewMode.Deleting
            recordId = CInt(_host.RightListView.Items(_host._listState.CurrentIndex).SubItems(1).Text)
            If recordId >= 0 Then
                For i As Integer = 0 To _host.Session2.FolderList.GetCursor() - 1
                    _host.Session2.FolderList.SelectRecord(i)
                    If recordId.ToString() = _host.Session2.FolderList.GetValue(2) Then
                        _host.Session2.FolderList.SetValue(3, CStr(-1))
                        _host.Session2.LogList.Counters.SetAutoSave(False)
                        _host.Session2.LogList.Counters.AddRow()
                        _host.Session2.LogList.SetValue(0, CStr(6))
                        _host.Session2.LogList.SetValue(3, _host.Session2.FolderList.GetValue(2))
                        folderPath = _host.Session2.FolderList.GetValue(0)
                        If folderPath = String.Empty Then
                            folderPath = _host.Session2.FolderList.GetValue(1)
                        End If
                        _host.Session2.LogList.SetValue(9, MainWindowHelper.RestoreUrlPrefixes(folderPath))
                        _host.Session2.LogList.SetValue(1, _host.Session2.PendingCount.ToString())
                        _host.Session2.PendingCount += 1
                        _host.ScanQueue.Flush()
                        Exit For
                    End If
                Next

                For i As Integer = 0 To _host.Session2.LinkHistory.GetCursor() - 1
                    _host.Session2.LinkHistory.SelectRecord(i)
                    If recordId.ToString() = _host.Session2.LinkHistory.GetValue(1) Then
                        _host.Session2.LinkHistory.Counters.Apply()
                        _host.Session2.LinkHistory.Counters.Save()
                        Exit For
                    End If
                Next

                For i As Integer = 0 To _host.Session2.LinkIndex.GetCursor() - 1
                    _host.Session2.LinkIndex.SelectRecord(i)
                    If recordId.ToString() = _host.Session2.LinkIndex.GetValue(1) Then
                        _host.Session2.LinkIndex.Counters.Apply()
                        _host.Session2.LinkIndex.Counters.Save()
                        Exit For
                    End If
                Next

                removedRecord = -1
                For i As Integer = 0 To _host.RightListView.Items.Count - 1
                    If i <= _host.RightListView.Items.Count - 1 Then
                        If _host.RightListView.Items(i).SubItems(1).Text = recordId.ToString() Then
                            removedRecord = CInt(_host.RightListView.Items(i).SubItems(3).Text)
                            _host._listState.ItemIndents.RemoveAt(i)
                            _host._listState.ItemStates.RemoveAt(i)
                            _host.IsUpdating = True
                            _host.RightListView.Items.RemoveAt(i)
                            _host.IsUpdating = False
                            _host._listState.PreviousIndex = -1
                            _host.RightListView.Items(i - 1).Selected = True
                            SelectEntry(i - 1)
                        ElseIf removedRecord > 0 Then
                            _host.RightListView.Items(i).SubItems(3).Text = CStr(CInt(_host.RightListView.Items(i).SubItems(3).Text) - 1)
                        End If
                    End If
                Next

                For i As Integer = 0 To _host.Session2.LinkIndex.GetCursor() - 1
                    _host.Session2.LinkIndex.SelectRecord(i)
                    If CInt(_host.Session2.LinkIndex.GetValue(3)) > removedRecord Then
                        newValue = CInt(_host.Session2.LinkIndex.GetValue(3))
                        _host.Session2.LinkIndex.SetValue(3, (newValue - 1).ToString(StringTable.GetString(-1894287452)))
                        _host.Session2.LinkIndex.Counters.Apply()
                        _host.Session2.LinkIndex.Counters.Save()
                        Exit For
                    End If
                Next

                _host.RightListView.Invalidate()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Other Names"

    ' The panels call the entry actions above under their own names; each one below hands on to
    ' the action that does the work.

    Friend Sub DrawListItem(ByVal e As DrawListViewItemEventArgs)
        DrawEntry(e)
    End Sub

    Friend Sub TrackMouse(ByVal e As MouseEventArgs)
        HandleMouseMove(e)
    End Sub

    Friend Sub LoadItem(ByVal index As Integer)
        SelectEntry(index)
    End Sub

    Friend Sub MarkActive(ByVal index As Integer)
        SyncSelection(index)
    End Sub

    Friend Sub OpenItem(ByVal index As Integer)
        UpdateHierarchyFlags(index)
    End Sub

    Friend Sub ClearHover()
        ClearHoverState()
    End Sub

    Friend Sub FadeNow()
        ClearHoverState()
    End Sub

    Friend Sub ResetStopWatchCounter()
        ClearHoverState()
    End Sub

    Friend Sub RenameSelected()
        BeginRename(False)
    End Sub

    Friend Sub ShowSearchBox(ByVal isNewEntry As Boolean)
        BeginRename(isNewEntry)
    End Sub

    Friend Sub ApplyDirectText(ByVal isNewEntry As Boolean)
        BeginRename(isNewEntry)
    End Sub

    Friend Function IsInCurrentCollection() As Boolean
        ' Returns CommitRename's result, so False covers both a rejected name and a failure inside
        ' the rename.
        Return CommitRename()
    End Function

    Friend Sub RestoreMetaTitle()
        ' Does nothing until AddSiblingEntry has created a folder, because _newFolderId starts at
        ' -1.
        RemoveEntry()
    End Sub

    Friend Sub DeleteSelectedLink()
        ' Outside Folders and Dates view this does nothing.
        DispatchAction()
    End Sub

    Friend Sub ShowMultiSearch()
        AddSiblingEntry()
    End Sub

    Friend Sub ShowFrequencyList()
        InsertChildEntry()
    End Sub

    ' The directory toolbar's import, expand and soft-expand steps.
    Friend Sub ImportFromPage()
        _host.Session2.ImportProjectFile()
    End Sub

    Friend Sub Full_Expand()
        ' A new ViewRefresher is made around the same host on each call, and False is passed on to
        ' RebuildForCurrentView.
        Dim refresher As New ViewRefresher(_host)
        refresher.RebuildForCurrentView(False)
    End Sub

    Friend Sub Browsing_Mode(ByVal isOn As Boolean)
        ' Turns the browser's highlight mode on or off; SelectEntry turns it off and the editing
        ' actions turn it on, independently of this switch.
        If isOn Then _host.Browser.EnableHighlightMode() Else _host.Browser.DisableHighlightMode()
    End Sub

#End Region
End Class
