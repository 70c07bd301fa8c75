''' <summary>
''' This class manages all list view functions.
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class ListViewBinder
    ''' <summary>
    ''' Turn off events while the list is changed
    ''' </summary>
    ''' <remarks></remarks>
    Protected UpdatingFlag As Boolean = False

    ''' <summary>
    ''' The list this binder drives. It is set only by Bind, and most members read it through
    ''' GetListView. CheckState logs an error for each call made while it is Nothing.
    ''' </summary>
    Protected ListViewControl As System.Windows.Forms.ListView

    ''' <summary>
    ''' Position in the selected items, used when walking through the selection
    ''' </summary>
    ''' <remarks></remarks>
    Private sel_row As Integer = -1

    ''' <summary>
    ''' Index of the list column that holds each item's record index. RebuildItems sets it to the
    ''' last column after building the headers, and FillCurrentRow writes the record index as each
    ''' item's last cell, so the two agree only while every field has a column.
    ''' </summary>
    Friend _keyColumn As Integer = 0
    ''' <summary>
    ''' Width given to the key column when RebuildItems creates it. OnColumnWidthChanging forces the
    ''' key column back to this width whenever the user drags it. At 0 the key column is not shown.
    ''' </summary>
    Friend _fixedColumnWidth As Integer = 0

    ''' <summary>
    ''' Is the listview being loaded?
    ''' </summary>
    ''' <remarks></remarks>
    Private _loading As Boolean = False

    ''' <summary>
    ''' Stop the current load
    ''' </summary>
    ''' <remarks></remarks>
    Private _stopLoading As Boolean = False

    ''' <summary>
    ''' Was the last load filtered on a field value?
    ''' </summary>
    ''' <remarks></remarks>
    Private _filtered As Boolean = False

    ''' <summary>
    ''' When True, FillCurrentRow calls Application.DoEvents after each cell. That keeps the form
    ''' responding during a long load, but it also lets other handlers run in the middle of the
    ''' load, and they can call back into this binder.
    ''' </summary>
    Private _keepSelection As Boolean = False

    ''' <summary>
    ''' The success path of each load and clear method sets this to False. While it is True,
    ''' SelectCurrentItem, SelectRowAt, GetCurrentItem, FindCurrentItem, SetCurrentRow and
    ''' HasCurrentItem throw, and so return their failure value. Nothing in this class sets it to
    ''' True.
    ''' </summary>
    Friend _isLocked As Boolean = False

    ''' <summary>
    ''' The button context menu
    ''' </summary>
    Private _buttonMenu As ContextMenuStrip = Nothing

    ''' <summary>
    ''' The two IsReadOnly members only store and return this value; no other code in this class
    ''' reads it.
    ''' </summary>
    Private _isReadOnly As Boolean = False

    ''' <summary>
    ''' A value of 1 asks a running load to stop. RebuildItems and FillCurrentRow poll it with
    ''' Thread.VolatileRead so that a write from another thread is seen. Nothing in this class sets
    ''' it back to 0, so every later load also stops at once until it is cleared.
    ''' </summary>
    Public CancelRequest As Byte = 0

    ''' <summary>
    ''' View settings for the table. RebuildItems reads the hidden flag here, and reads a scroll
    ''' offset and a selected field through the table's Buffers binder. Columns, Main and Formatter
    ''' all return this same object.
    ''' </summary>
    Public ViewOptions As GridSettings

    ''' <summary>
    ''' Maps a record index to the list position its item got during the last load. RebuildItems
    ''' adds one entry per record it visits, and -1 for each record it skips. For example, records 0
    ''' to 3 with record 1 filtered out give the entries 0, -1, 1, 2.
    ''' </summary>
    Friend _rowIndexMap As ObjectList

    ''' <summary>
    ''' Reference to the table
    ''' </summary>
    ''' <remarks></remarks>
    Private _table As Table

    ''' <summary>
    ''' Items waiting to be added to the listview
    ''' </summary>
    Private _pendingItems As List(Of ListViewItem)

    ''' <summary>
    ''' Stores the table and builds the view settings from it. A failure in GridSettings is logged
    ''' and ViewOptions stays Nothing.
    ''' </summary>
    Friend Sub New(ByVal table As Table)
        Try
            Me._table = table
            Me.ViewOptions = New GridSettings(table)
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

#Region "Other names"

    ' Other classes reach this one under words of their own; each name hands on to the member
    ' that does the work.

    ''' <summary>Set by SortKeyBuilder when records were sorted while a list is bound.</summary>
    Friend RecordsSorted As Boolean = False

    ''' <summary>
    ''' Binds the table to a list: the list shows the records, a click on a column header sorts
    ''' it (OnColumnClick) and a resize keeps fixed column widths (OnColumnWidthChanging).
    ''' </summary>
    Public Sub Bind(ByVal targetList As ListView)
        ' Detaching from the previous list first means a binder never answers events from two
        ' lists. It also means binding the same list twice does not double the handlers.
        If Me.ListViewControl IsNot Nothing Then
            RemoveHandler Me.ListViewControl.ColumnClick, AddressOf ListColumnClicked
            RemoveHandler Me.ListViewControl.ColumnWidthChanging, AddressOf OnColumnWidthChanging
        End If
        Me.ListViewControl = targetList
        ' Passing Nothing only detaches. Methods that need the list then report it as missing.
        If targetList IsNot Nothing Then
            AddHandler targetList.ColumnClick, AddressOf ListColumnClicked
            AddHandler targetList.ColumnWidthChanging, AddressOf OnColumnWidthChanging
        End If
    End Sub

    ''' <summary>
    ''' Adapts the ColumnClick event signature to OnColumnClick, which takes the list itself rather
    ''' than an Object sender.
    ''' </summary>
    Private Sub ListColumnClicked(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
        OnColumnClick(DirectCast(sender, ListView), e)
    End Sub

    ''' <summary>
    ''' Fill, Refresh, Reload and Flush are the same full reload under other names. Each returns
    ''' whatever ReloadRows returns.
    ''' </summary>
    Public Function Fill() As Integer
        Return ReloadRows()
    End Function

    Public Function Refresh() As Integer
        Return ReloadRows()
    End Function

    Public Function Reload() As Integer
        Return ReloadRows()
    End Function

    ''' <summary>The program editor's save shows the saved association: the list is loaded again.</summary>
    Public Function Flush() As Integer
        Return ReloadRows()
    End Function

    ''' <summary>SetRedraw(False) marks the list as being updated, SetRedraw(True) ends that.</summary>
    Public Sub SetRedraw(ByVal value As Boolean)
        ' The flag is the opposite of the redraw value: SetRedraw(False) sets UpdatingFlag to
        ' True.
        IsUpdating(Not value)
    End Sub

    Public Function GetActiveBuffer() As ListView
        Return GetListView()
    End Function

    Public Sub ResetBuffer(ByVal clearColumns As Boolean)
        ' ResetBuffer(True) also removes the columns, so the next RebuildItems builds them again
        ' from the schema.
        ClearRows(clearColumns)
    End Sub

    ''' <summary>
    ''' Exposes the record-to-position map kept by RebuildItems and QueueCurrentRow. It is Nothing
    ''' until the first load or the first queued row.
    ''' </summary>
    Friend ReadOnly Property RowIndexMap() As ObjectList
        Get
            Return Me._rowIndexMap
        End Get
    End Property

    ''' <summary>
    ''' Columns, Main and Formatter all return the same ViewOptions object, so a change made through
    ''' one is seen through the others.
    ''' </summary>
    Public ReadOnly Property Columns() As GridSettings
        Get
            Return Me.ViewOptions
        End Get
    End Property

    Public ReadOnly Property Main() As GridSettings
        Get
            Return Me.ViewOptions
        End Get
    End Property

    Public ReadOnly Property Formatter() As GridSettings
        Get
            Return Me.ViewOptions
        End Get
    End Property

#End Region

    ''' <summary>
    ''' IsReadOnly() reads the flag and IsReadOnly(value) writes it; VB tells the two overloads
    ''' apart by the argument.
    ''' </summary>
    Public Function IsReadOnly() As Boolean
        Try
            IsReadOnly = Me._isReadOnly
        Catch ex As Exception
        End Try
    End Function

    Public Sub IsReadOnly(ByVal value As Boolean)
        Try
            Me._isReadOnly = value
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Return a reference to the listview
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Function GetListView() As ListView
        ' Returns Nothing until Bind has been called with a list.
        Try
            Return Me.ListViewControl
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
        Return Me.ListViewControl
    End Function

    ''' <summary>
    ''' Controls the sort on column headers
    ''' </summary>
    ''' <param name="targetList"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub OnColumnClick(ByVal targetList As System.Windows.Forms.ListView, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        ' Sorting is handed to the table's Storage object, which gets the list and the clicked
        ' column. Any exception is logged here rather than raised into the WinForms event.
        Try
            Me._table.Storage.ColumnClick(targetList, e)
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' FillCurrentRow reads this to decide whether to pump window messages after each cell.
    ''' </summary>
    Public Function KeepSelection() As Boolean
        KeepSelection = Me._keepSelection
    End Function

    Public Sub KeepSelection(ByVal value As Boolean)
        Me._keepSelection = value
    End Sub

    ''' <summary>
    ''' Turn off events when loading
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsUpdating() As Boolean
        ' Reports UpdatingFlag. Most methods below set the flag to True while they change the list
        ' and set it back to False on their normal exit path.
        Try
            IsUpdating = Me.UpdatingFlag
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Function

    Public Sub IsUpdating(ByVal value As Boolean)
        Try
            Me.UpdatingFlag = value
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Return the context menu
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetContextMenu() As ContextMenuStrip
        ' Handing out the menu also disables it. UpdateMenuState calls this and then sets Enabled
        ' from the item count, so the disable is overwritten there. Returns Nothing when no menu
        ' was set.
        Dim cmenu As ContextMenuStrip = Nothing
        Try
            Me.UpdatingFlag = True

            If (Not Me._buttonMenu Is Nothing) Then
                cmenu = Me._buttonMenu
                Me._buttonMenu.Enabled = False
            End If

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
        Return cmenu
    End Function

    Public Sub SetContextMenu(ByVal cmenu As ContextMenuStrip)
        Try
            Me.UpdatingFlag = True

            ' Passing Nothing keeps the previous menu, so this cannot remove a menu once one is
            ' set.
            If Not cmenu Is Nothing Then
                Me._buttonMenu = cmenu
            End If

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

    Public Function GetItemChecked(ByVal index As Integer) As Boolean
        Try
            ' An index outside the items makes Items throw; the error is logged and the function
            ' returns False, its default value.
            Me.UpdatingFlag = True
            GetItemChecked = GetListView().Items(index).Checked
            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Function

    Public Sub SetItemChecked(ByVal index As Integer, ByVal value As Boolean)
        Try
            Me.UpdatingFlag = True
            ' Setting Checked raises the ListView check events. UpdatingFlag is True meanwhile, so
            ' a handler can ask IsUpdating whether the change came from code.
            GetListView().Items(index).Checked = value
            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the current listview with all records
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReloadRows() As Integer
        Try
            ' Clearing IsEditing before CheckState keeps CheckState's editing test from reporting
            ' the table as busy during a reload.
            Me._table.Schema.IsEditing = False

            ' Passing True to CheckState also rewinds the selection walk, so ReadNextSelectedValue
            ' starts over after any reload.
            CheckState(StringTable.GetString(-1894283500), True)
            Me.UpdatingFlag = True

            ' Marks the list as showing every record; LocateRow sets this flag to True instead.
            Me._filtered = False

            ' The arguments -1, an empty search value, 0 and 0 ask RebuildItems for every record
            ' from the first, with no field filter.
            If RebuildItems(-1, String.Empty, 0, 0) = -1 Then
                Return -1
            End If

            Me._isLocked = False

            Me.UpdatingFlag = False
        Catch ex As Exception
            ' With the table's HandleException off, the error goes to its AppException handler and
            ' is raised again as an InvalidOperationException that carries only the message. With
            ' HandleException on, the error is logged and -1 is returned. The other public methods
            ' follow the same pattern.
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                Return -1
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reloads a range of rows into the listview.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReloadRange(ByVal rowStart As Integer, ByVal rowCount As Integer) As Integer
        Try
            Me._table.Schema.IsEditing = False

            CheckState(StringTable.GetString(-1894283500), True)
            Me.UpdatingFlag = True

            Me._filtered = False

            ' When rowStart is above 0, this does not clear the list or reset the position map.
            ' Ranges must therefore be loaded in order from 0 for the map entries to line up with
            ' record indexes. For example, ReloadRange(0, 100) followed by ReloadRange(100, 100)
            ' appends records 100 to 199. A rowCount of 0 loads from rowStart to the end.
            If RebuildItems(-1, String.Empty, rowStart, rowCount) = -1 Then
                Return -1
            End If

            Me._isLocked = False

            Me.UpdatingFlag = False
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                Return -1
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the first selected item in the listview, or -1 if nothing is selected.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Function GetSelectedIndex() As Integer
        GetSelectedIndex = -1
        Try
            ' Passes False so the position of the ReadNextSelectedValue walk is left alone.
            CheckState("SelectedIndex", False)

            If GetListView() Is Nothing Then
                Throw New InvalidOperationException("Listview not linked to AdvListView Class")
            End If

            If GetListView().SelectedItems.Count = 0 Then
                Return -1
            End If

            If GetListView().SelectedItems.Count > 0 Then
                ' Returns the list position of the first item in SelectedItems, not a record
                ' index. Use ReadNextSelectedValue or SetCurrentRow to reach the record.
                GetSelectedIndex = GetListView().SelectedItems.Item(0).Index
            End If
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            Me.sel_row = -1
        End Try
    End Function


    ''' <summary>
    ''' Increments through each selected item, returning the key value of
    ''' every selected record. Note that this is an increment function, not an increment/reset
    ''' If Reset is passed, then sel_row is reset to -1 after the value is read.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadNextSelectedValue(ByVal value As Table.MoveDirection) As Integer
        ReadNextSelectedValue = -1
        Try
            ' Passes False because a rewind here would restart the walk on every call.
            CheckState("SelectedIndex", False)

            If GetListView() Is Nothing Then
                Throw New InvalidOperationException("Listview not linked to AdvListView Class")
            End If

            If GetListView().SelectedItems.Count = 0 Then
                Me.sel_row = -1
                Return -1
            End If

            '--------------------------------------------------------------------------------------
            ' Resets the index back to zero and exits
            '--------------------------------------------------------------------------------------
            If Me.sel_row > GetListView().SelectedItems.Count - 1 Then
                ' Once the walk has passed the last selected item, sel_row goes back to -1 and -1
                ' is returned, so the next call starts again at the first item. For example, three
                ' selected items keyed 4, 9 and 15 return 4, then 9, then 15, and then -1.
                Me.sel_row = -1
                Return -1
            End If

            If Me.sel_row = -1 Then Me.sel_row = 0

            ' The key cell holds the record index as text. Val turns text that is not a number
            ' into 0, so such an item reads as record 0.
            ReadNextSelectedValue = CInt(Val(GetListView().SelectedItems.Item(Me.sel_row). _
                        SubItems.Item(Me._keyColumn).Text))

            '------------------------------------------------------------------------------------------
            '	Increment Sel_row
            '------------------------------------------------------------------------------------------
            Me.sel_row = Me.sel_row + 1

            '------------------------------------------------------------------------------------------
            '	on reset just reset sel_row
            '------------------------------------------------------------------------------------------
            If value = Table.MoveDirection.Reset Then
                ' With Reset, the value just read is still returned; only the walk position is
                ' rewound.
                Me.sel_row = -1

            End If

        Catch ex As Exception
            '------------------------------------------------------------------------------------------
            '	if an error occures set to -1
            '	the increment function will start back at the beginning without errors
            '------------------------------------------------------------------------------------------
            ErrorLogger.LogError(ex, String.Empty)
            Me.sel_row = -1
        End Try

    End Function

    ''' <summary>
    ''' Reloads the listview with the rows whose field matches the search value
    ''' </summary>
    ''' <param name="fieldIndex">Field to search</param>
    ''' <param name="SearchFieldValue">Value to search for</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LocateRow(ByVal fieldIndex As Integer, ByVal SearchFieldValue As String) As Integer
        Try
            Me._table.Schema.IsEditing = False

            CheckState(StringTable.GetString(-1894285120), True)
            Me.UpdatingFlag = True

            ' RebuildItems compares the raw field value, before any display format, with
            ' SearchFieldValue using =. An empty SearchFieldValue loads every record. For example,
            ' fieldIndex 2 with "Paris" keeps only the records whose value in field 2 is exactly
            ' "Paris".
            If RebuildItems(fieldIndex, SearchFieldValue, 0, 0) = -1 Then
                Return -1
            End If

            ' The flag is set to True even when the search value was empty and every record was
            ' loaded.
            Me._filtered = True

            Me._isLocked = False

            Me.UpdatingFlag = False

        Catch ex As Exception

            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                Return -1
            End If
        End Try
    End Function

    ''' <summary>
    '''  Deletes all items from the listview.
    ''' </summary>
    ''' <param name="clearColumns"></param>
    ''' <remarks></remarks>
    Public Function ClearRows(ByVal clearColumns As Boolean) As Boolean
        Try
            ClearRows = True
            Me._table.Schema.IsEditing = False

            CheckState(StringTable.GetString(-1894285281), True)
            Me.UpdatingFlag = True

            ' The table's records are dropped as well as the list items. Afterwards SetCurrentRow
            ' and LookupRow find nothing to point at.
            Me._table.Records = New ObjectList()

            '-----------------------------------------------------------------------------------------------
            'Delete all items in the listview (and the columns, if requested).
            '-----------------------------------------------------------------------------------------------
            If clearColumns = True Then
                ' ListView.Clear removes the columns too. RebuildItems builds headers only when
                ' the column count is 0, so the next load recreates them from the schema. This
                ' path goes through the table's Buffers binder, not through ListViewControl.
                Me._table.Buffers.GetListView().Clear()
            Else
                Me._table.Buffers.GetListView().Items.Clear()
            End If

            Me._isLocked = False
            Me.UpdatingFlag = False
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                ClearRows = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Clear the current listview
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ClearItems() As Boolean
        Try
            ClearItems = True
            Me._table.Schema.IsEditing = False

            CheckState(StringTable.GetString(-1894285195), True)
            Me.UpdatingFlag = True

            ' Only the list items go; the table's records stay, so a later ReloadRows can show
            ' them again. The position map keeps its old entries until the next full load.
            Me.ListViewControl.Items.Clear()

            Me._isLocked = False
            Me.UpdatingFlag = False
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                ClearItems = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Load the records from a listview
    ''' </summary>
    ''' <param name="targetList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadRowsFrom(ByVal targetList As System.Windows.Forms.ListView) As Integer
        Try
            CheckState(StringTable.GetString(-1894285233), True)
            Me.UpdatingFlag = True

            Me._isLocked = False

            ' Works in the opposite direction to RebuildItems: the items of targetList replace the
            ' table's records. Returns the number of records copied, or -1.
            LoadRowsFrom = CacheRows(targetList)

            Me.UpdatingFlag = False

        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                LoadRowsFrom = -1
            End If
        End Try
    End Function


    ''' <summary>
    ''' Load the records from the current listview
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadRowsFromControl() As Integer
        Try
            CheckState(StringTable.GetString(-1894285233), True)
            Me.UpdatingFlag = True

            Me._isLocked = False

            ' Works like LoadRowsFrom, with the bound list as the source.
            LoadRowsFromControl = CacheRows(Me.ListViewControl)

            Me.UpdatingFlag = False

        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                LoadRowsFromControl = -1
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reload the current list
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReloadData() As Integer
        Try
            CheckState(StringTable.GetString(-1894284890), True)
            Me.UpdatingFlag = True

            Me._isLocked = False

            ' ReloadRows runs its own checks and already clears UpdatingFlag before control
            ' returns here.
            ReloadData = ReloadRows()

            Me.UpdatingFlag = False

        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                ReloadData = -1
            End If
        End Try
    End Function

    ''' <summary>
    ''' Create a ListViewItem for the current record and hold it until the items are flushed.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function QueueCurrentRow() As Boolean
        Try
            QueueCurrentRow = True
            CheckState(StringTable.GetString(-1894284801), True)

            ' Items can only be queued for a bound list; this error goes through the table's
            ' handler like the others.
            If Me.ListViewControl Is Nothing Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284843))
            End If

            Me.UpdatingFlag = True

            ' Items queued by earlier calls stay in _pendingItems until FlushPendingItems runs. A
            ' caller therefore queues each record in turn and flushes once, and the list takes all
            ' the items in one AddRange call.
            If Me._pendingItems Is Nothing Then
                Me._pendingItems = New List(Of ListViewItem)()
            End If

            ' FillCurrentRow builds the item from the table's current Values and RecordIndex, so
            ' the caller must move to the record first.
            If Me.FillCurrentRow() = -1 Then
                Return False
            End If

            If Me._rowIndexMap Is Nothing Then
                Me._rowIndexMap = New ObjectList()
            End If

            ' RebuildItems stores list positions in the map, but this adds the record index
            ' itself.
            Me._rowIndexMap.Add(Me._table.RecordIndex)
            Me.UpdatingFlag = False
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                QueueCurrentRow = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Add the waiting items to the listview
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FlushPendingItems() As Boolean
        Try
            FlushPendingItems = True
            CheckState(StringTable.GetString(-1894284991), True)

            If Me.ListViewControl Is Nothing Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284652))
            End If

            Me.UpdatingFlag = True

            If Not Me._pendingItems Is Nothing Then
                ' Pending items appear in the list in the order they were queued.
                GetListView().Items.AddRange(Me._pendingItems.ToArray())
            End If

            ' Dropping the pending list means a second flush adds nothing, and the next
            ' QueueCurrentRow starts a fresh list.
            Me._pendingItems = Nothing

            Me.UpdatingFlag = False
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                FlushPendingItems = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Delete the ListViewItem of the current record from the Listview
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RemoveCurrentRow() As Boolean
        Try
            CheckState(StringTable.GetString(-1894284679), True)
            Me.UpdatingFlag = True

            ' With no current record (RecordIndex below 0), nothing is removed and the default
            ' False is returned.
            If Me._table.RecordIndex >= 0 Then
                Dim item_found As Boolean = False
                Dim found_item As ListViewItem = Nothing
                Dim search_pk As Integer
                Dim search_index As Integer = 0

                search_pk = Me._table.RecordIndex

                '--------------------------------------------------------------------------------------------------
                '	loop through items that start with the key value
                '--------------------------------------------------------------------------------------------------
                While (Not item_found)
                    ' FindItemWithText matches the start of any cell's text, ignoring case, so it
                    ' can stop at the wrong item. The loop checks the key cell and, on a mismatch,
                    ' searches on from the next item. For example, with current record 12, an item
                    ' keyed 120, or one with another cell starting with 12, is passed over until
                    ' an item keyed exactly 12 turns up.
                    found_item = GetListView().FindItemWithText(search_pk.ToString(), True, search_index)

                    If found_item Is Nothing Then
                        item_found = False
                        Exit While

                    Else
                        ' The Integer is compared with the cell text through VB conversion. Key
                        ' text that is not a number raises an error, which is handled below.
                        If search_pk = found_item.SubItems.Item(Me._keyColumn).Text Then
                            item_found = True
                            Exit While
                        Else
                            ' The search stops once it is past the last item, so FindItemWithText
                            ' is never given a start index beyond the items.
                            search_index = found_item.Index + 1
                            '	sanity check - if search_index is >= the listviews count then exit while
                            If search_index >= GetListView().Items.Count Then
                                Exit While
                            End If

                        End If

                    End If

                End While

                If item_found Then
                    GetListView().Items.Remove(found_item)
                    RemoveCurrentRow = True
                End If
            End If

            Me.UpdatingFlag = False
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                RemoveCurrentRow = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Update the Listview based on a change made to the current record
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateCurrentRow() As Boolean
        Dim item_found As Boolean
        Dim found_item As ListViewItem
        Dim search_pk As Integer
        Dim search_index As Integer
        Dim i As Integer
        Try
            ' Passes False, which leaves the selection walk where it is.
            CheckState(StringTable.GetString(-1894284717), False)
            Me.UpdatingFlag = True

            If Me._table.RecordIndex >= 0 Then
                item_found = False
                found_item = Nothing
                search_index = 0

                search_pk = Me._table.RecordIndex

                '--------------------------------------------------------------------------------------------------
                '	loop through items that start with the key value
                '--------------------------------------------------------------------------------------------------
                While (Not item_found)
                    ' Uses the same search as RemoveCurrentRow: a prefix match on any cell, then
                    ' an exact check on the key cell.
                    found_item = GetListView().FindItemWithText(search_pk.ToString(), True, search_index)

                    If found_item Is Nothing Then
                        item_found = False
                        Exit While
                    Else
                        If search_pk = found_item.SubItems.Item(Me._keyColumn).Text Then
                            item_found = True
                            Exit While
                        Else
                            search_index = found_item.Index + 1
                            '	sanity check - if search_index is >= the listviews count then exit while
                            If search_index >= GetListView().Items.Count Then
                                Exit While
                            End If

                        End If
                    End If
                End While

                If item_found Then
                    ' Cells get the raw Values text through CStr, without the display formats that
                    ' FillCurrentRow applies. Value i goes to cell i, and the key cell after the
                    ' values is left as it is.
                    For i = 0 To Me._table.Values.Count - 1
                        found_item.SubItems.Item(i).Text = CStr(Me._table.Values.Item(i))
                    Next
                    UpdateCurrentRow = True
                End If

            End If

            Me.UpdatingFlag = False
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                UpdateCurrentRow = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the index of the record whose field matches the value
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindRowIndex(ByVal fieldIndex As Integer, ByVal fieldValue As String, ByVal exactOnly As Boolean) As Integer
        Try
            CheckState(StringTable.GetString(-1894284383), True)

            ' A fieldIndex of -1 is rejected, and so is any index past the last field name. The
            ' thrown error is logged and -1 is returned.
            If fieldIndex = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If

            If fieldIndex > Me._table.Schema.FieldSet.Names.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284526) & fieldIndex.ToString() & StringTable.GetString(-1894284473) & Me._table.Schema.FieldSet.Names.Count)
            End If

            Me.UpdatingFlag = True

            ' With returnItemIndex False, LookupRow goes from the found item's key cell through
            ' the position map, so the result is the list position recorded when the item was
            ' loaded. With exactOnly False, LookupRow adds a case-insensitive pass over every
            ' item.
            FindRowIndex = LookupRow(Me.ListViewControl, fieldIndex, fieldValue, False, exactOnly)

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            FindRowIndex = -1
        End Try
    End Function

    Public Function FindRowIndexIn(ByVal targetList As System.Windows.Forms.ListView, ByVal fieldIndex As Integer, ByVal fieldValue As String) As Integer
        Try
            CheckState(StringTable.GetString(-1894284383), True)

            If fieldIndex = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If

            If fieldIndex > Me._table.Schema.FieldSet.Names.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284526) & fieldIndex.ToString() & StringTable.GetString(-1894284473) & Me._table.Schema.FieldSet.Names.Count)
            End If

            Me.UpdatingFlag = True

            ' Always searches exact-only on the given list, but the position map it consults is
            ' still this binder's own.
            FindRowIndexIn = LookupRow(targetList, fieldIndex, fieldValue, False, True)

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            FindRowIndexIn = -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the listview index of the item whose field matches the value
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindRowIndexByKey(ByVal fieldIndex As Integer, ByVal fieldValue As String, ByVal exactOnly As Boolean) As Integer
        Try
            CheckState(StringTable.GetString(-1894278013), True)

            If fieldIndex = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If

            If fieldIndex > Me._table.Schema.FieldSet.Names.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894277931) & fieldIndex.ToString() & StringTable.GetString(-1894284473) & Me._table.Schema.FieldSet.Names.Count)
            End If

            Me.UpdatingFlag = True

            ' With returnItemIndex True, the result is the found item's current Index in the list;
            ' the map is not used.
            FindRowIndexByKey = LookupRow(Me.ListViewControl, fieldIndex, fieldValue, True, exactOnly)

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            FindRowIndexByKey = -1
        End Try
    End Function

    Public Function FindRowIndexByKeyIn(ByVal targetList As System.Windows.Forms.ListView, ByVal fieldIndex As Integer, ByVal fieldValue As String) As Integer
        Try
            CheckState(StringTable.GetString(-1894278013), True)

            If fieldIndex = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If

            If fieldIndex > Me._table.Schema.FieldSet.Names.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894277931) & fieldIndex.ToString() & StringTable.GetString(-1894284473) & Me._table.Schema.FieldSet.Names.Count)
            End If

            Me.UpdatingFlag = True

            ' Searches exact-only on the given list and returns the found item's position in that
            ' list.
            FindRowIndexByKeyIn = LookupRow(targetList, fieldIndex, fieldValue, True, True)

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            FindRowIndexByKeyIn = -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the text of a cell of the selected item
    ''' </summary>
    ''' <param name="index">The column of the cell</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCellText(ByVal index As Integer) As String
        GetCellText = String.Empty
        Try
            CheckState(StringTable.GetString(-1894278138), True)
            Me.UpdatingFlag = True

            If index = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If

            ' The range check uses the field count. When every field has a column, the key
            ' column's index equals that count, so the key column cannot be read here.
            If index > Me._table.Schema.FieldSet.Names.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894278060) & index.ToString() & StringTable.GetString(-1894284473) & Me._table.Schema.FieldSet.Names.Count)
            End If

            ' GetCellValue returns empty text unless exactly one item is selected.
            GetCellText = GetCellValue(Me.ListViewControl, index)

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            GetCellText = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Clear the selection of the listview
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ClearSelection() As Boolean
        Try
            ' Uses the schema's ValidateState rather than CheckState, and returns False when that
            ' check fails.
            If Not Me._table.Schema.ValidateState(StringTable.GetString(-1894277739), False) Then
                Return False
            End If

            ClearSelection = True
            Me.UpdatingFlag = True

            ' A missing list is logged and answered with False here, so it never reaches the outer
            ' handler or AppException.
            Try
                If GetListView() Is Nothing Then
                    Throw New InvalidOperationException(StringTable.GetString(-1894277648))
                End If
            Catch ex As Exception
                ErrorLogger.LogError(ex, String.Empty)
                Return False
            End Try

            ' Deselects every item; the items themselves stay in the list.
            GetListView().SelectedItems.Clear()

            Me.UpdatingFlag = False
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                ClearSelection = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Selects the listItem of the current record and makes it visible.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function SelectCurrentItem(ByVal value As Table.MoveDirection) As ListViewItem
        SelectCurrentItem = Nothing
        Try
            CheckState(StringTable.GetString(-1894277882), True)

            ' A RecordIndex at or above the table's GetCursor() value is refused.
            If Me._table.RecordIndex > Me._table.GetCursor() - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894277798))
            End If

            ' Reset clears any other selection first. Any other value adds the current item to
            ' whatever is already selected.
            If value = Table.MoveDirection.Reset Then
                Me.ClearSelection()
            End If

            If Me._isLocked Then
                Throw New InvalidOperationException(StringTable.GetString(-1894277385))
            End If

            Me.UpdatingFlag = True

            If Me._table.Buffers.GetListView().Items.Count > 0 Then
                ' The column index passed is the field count, which is the key column when every
                ' field got a column. The search value is the record index as text, and
                ' returnItemIndex True gives the item's current position.
                Dim index_found As Integer = LookupRow(Me._table.Buffers.GetListView(), Me._table.Schema.FieldSet.Names.Count, _
                            Me._table.RecordIndex.ToString(), True, True)

                If index_found > -1 Then
                    '-------------------------------------------------------------------------------------------
                    ' The item is selected and we focus it
                    '-------------------------------------------------------------------------------------------
                    GetListView().Items(index_found).Selected = True
                    '------------------------------------------------------------------------------------------
                    '	if an item is selected ensurevisible(select the item in the view)
                    '------------------------------------------------------------------------------------------
                    If GetListView().SelectedItems.Count > 0 Then
                        ' EnsureVisible scrolls to the first selected item, which need not be this
                        ' item when other items were already selected. The item returned is still
                        ' the one that was found.
                        GetListView().SelectedItems.Item(0).EnsureVisible()

                        SelectCurrentItem = GetListView().Items(index_found)
                    End If
                End If
            End If
            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            SelectCurrentItem = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Moves to an item in the listview at a specific index
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectRowAt(ByVal index As Integer) As Integer
        SelectRowAt = -1
        Try
            CheckState(StringTable.GetString(-1894277507), True)

            If Me._isLocked Then
                Throw New InvalidOperationException(StringTable.GetString(-1894277559))
            End If

            ' Or evaluates both sides. If GetItemCount returns its error value -1, every index
            ' counts as out of range and -1 is returned.
            If index < 0 Or index > Me.GetItemCount() - 1 Then
                Return -1
            End If

            Me.UpdatingFlag = True
            ' Selecting adds to any existing selection. SetCurrentRow then makes the item's record
            ' current through its key cell. The value returned is that record index, or the
            ' previous one if SetCurrentRow failed.
            GetListView().Items.Item(index).Selected = True
            Me.SetCurrentRow(index)
            SelectRowAt = Me._table.RecordIndex
            Me.UpdatingFlag = False

        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Retrieve a reference to the listviewItem at the position of the current record.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCurrentItem() As ListViewItem
        GetCurrentItem = Nothing
        Try
            CheckState(StringTable.GetString(-1894277169), True)

            If Me._isLocked Then
                Throw New InvalidOperationException(StringTable.GetString(-1894277351))
            End If

            Me.UpdatingFlag = True

            ' The record index is used directly as a list position. The item found belongs to the
            ' current record only when the list holds the records in order from record 0, with
            ' none skipped. FindCurrentItem searches by key instead. An index past the items is
            ' logged and Nothing is returned.
            GetCurrentItem = GetListView().Items.Item(Me._table.RecordIndex)

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            GetCurrentItem = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Retrieve the listviewItem of the current record.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindCurrentItem() As ListViewItem
        FindCurrentItem = Nothing
        Try
            CheckState(StringTable.GetString(-1894279011), True)

            If Me._isLocked Then
                Throw New InvalidOperationException(StringTable.GetString(-1894278918))
            End If

            Me.UpdatingFlag = True

            ' Finds the item whose key cell equals the current record index, then uses the
            ' position map to get the position that item was loaded at. If the items were
            ' reordered since the load, that position can hold a different item.
            Dim itemindex As Integer = LookupRow(GetListView(), Me._keyColumn, Me._table.RecordIndex.ToString(), False, True)

            If itemindex > -1 Then
                FindCurrentItem = GetListView().Items(itemindex)
            End If

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            FindCurrentItem = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Makes the record of the item at the index the current record.
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCurrentRow(ByVal index As Integer) As Integer
        Dim rowIndex As Integer
        Try
            CheckState(StringTable.GetString(-1894279163), True)

            If Me._isLocked Then
                Throw New InvalidOperationException(StringTable.GetString(-1894279068))
            End If

            ' Uses the same bounds as SelectRowAt; an index outside the items returns -1 without
            ' touching the current record.
            If index < 0 Or index > Me.GetItemCount() - 1 Then
                Return -1
            End If

            Try
                ' The record index is read from the key column; Val yields 0 for text that is not
                ' a number. An error in this block is logged and -1 is returned.
                rowIndex = CInt(Val(GetListView().Items(index).SubItems(Me._keyColumn).Text))
                ' For example, an item whose key cell reads 7 makes Records(7) the current Values
                ' and sets RecordIndex to 7.
                Me._table.Values = CType(Me._table.Records(rowIndex), ObjectList)
                Me._table.RecordIndex = rowIndex
            Catch ex As Exception
                ErrorLogger.LogError(ex, String.Empty)
                rowIndex = -1
            End Try
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            rowIndex = -1
        End Try
        Return rowIndex
    End Function

    ''' <summary>
    ''' Returns true if the current record is loaded in the listview.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasCurrentItem() As Boolean

        HasCurrentItem = False
        Try
            CheckState(StringTable.GetString(-1894278663), True)

            If Me._isLocked Then
                Throw New InvalidOperationException(StringTable.GetString(-1894278699))
            End If

            Me.UpdatingFlag = True

            ' Returns True when an item's key cell holds the current record index. LookupRow also
            ' needs RecordIndex to be below the map's length, so a record past the last loaded
            ' range reports False.
            If LookupRow(GetListView(), Me._keyColumn, Me._table.RecordIndex.ToString(), False, True) > -1 Then HasCurrentItem = True

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            HasCurrentItem = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the number of items in the listview
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetItemCount() As Integer
        Try
            CheckState(StringTable.GetString(-1894278805), True)
            GetItemCount = GetListView().Items.Count
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            ' Returns -1 on error. SelectRowAt and SetCurrentRow then treat the list as having no
            ' items.
            GetItemCount = -1
        End Try
    End Function

    ''' <summary>
    ''' Keeps the key column and, when set, all columns at their width
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub OnColumnWidthChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs)
        Try
            Me.UpdatingFlag = True

            ' The key column is pinned to _fixedColumnWidth, however far the user drags it.
            If e.ColumnIndex = Me._keyColumn Then
                e.NewWidth = Me._fixedColumnWidth
                ' Setting both NewWidth and Cancel keeps the column at that width during the drag.
                e.Cancel = True
            ElseIf Me.ViewOptions.GetDirty() Then
                ' While ViewOptions.GetDirty() is True, other columns are held at the width stored
                ' in the schema layout; otherwise they resize freely. Unlike the Val call in
                ' RebuildItems, CInt throws for a stored width that is not a number, and that
                ' error is logged.
                e.NewWidth = CInt(Me._table.Schema.Layout.Widths(e.ColumnIndex))
                e.Cancel = True
            End If

            Me.UpdatingFlag = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Return the index of an item by the value of one of its cells
    ''' </summary>
    ''' <param name="targetList"></param>
    ''' <param name="FieldIndex"></param>
    ''' <param name="FieldValue"></param>
    ''' <param name="returnItemIndex"></param>
    ''' <param name="search_exact_only"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function LookupRow(ByVal targetList As System.Windows.Forms.ListView, ByVal FieldIndex As Integer, ByVal FieldValue As String, _
                                 ByVal returnItemIndex As Boolean, ByVal search_exact_only As Boolean) As Integer

        Dim result As Integer
        Dim itemFound As Boolean
        Dim foundListItem As ListViewItem
        Dim start_index As Integer
        Dim i As Integer
        Try
            result = -1

            '------------------------------------------------------------------------------------------------
            '     If a record is selected
            '------------------------------------------------------------------------------------------------
            If Me._table.RecordIndex >= 0 Then

                itemFound = False
                foundListItem = Nothing
                start_index = 0

                ' The search is by value, but it still needs a current record within the position
                ' map's range and a list with items; otherwise it returns -1. And evaluates both
                ' sides, so a map that is Nothing raises an error, which is handled below.
                If Me._table.RecordIndex < Me._rowIndexMap.Count And targetList.Items.Count > 0 Then

                    '------------------------------------------------------------------------------------------------
                    '     A normal search on an exact match
                    '------------------------------------------------------------------------------------------------
                    While (Not itemFound)
                        ' First pass: FindItemWithText finds items whose text in any cell starts
                        ' with FieldValue, ignoring case. A hit is kept only if its FieldIndex
                        ' cell equals FieldValue exactly; otherwise the search continues after it.
                        ' For example, a search for "Ann" in column 1 can first hit an item with
                        ' "Annabel" there, or with "ANN" in another cell, and move on.
                        foundListItem = targetList.FindItemWithText(FieldValue, True, start_index)

                        If foundListItem Is Nothing Then
                            Exit While
                        End If

                        If FieldValue = foundListItem.SubItems.Item(FieldIndex).Text Then
                            itemFound = True
                            Exit While
                        End If

                        start_index = foundListItem.Index + 1
                        '     sanity check - if search_index is >= the listviews count then exit while
                        If start_index >= targetList.Items.Count Then Exit While

                    End While
                    '------------------------------------------------------------------------------------------------
                    '     A more exhaustive search in case the record is casesensitive
                    '------------------------------------------------------------------------------------------------
                    If (Not itemFound) And (Not search_exact_only) Then

                        ' Second pass, run only when exact-only is off: it compares each item's
                        ' FieldIndex cell with FieldValue in upper case, so "ann" finds "Ann". The
                        ' first matching item in list order wins.
                        For i = 0 To targetList.Items.Count - 1
                            If targetList.Items(i).SubItems.Item(FieldIndex).Text.ToUpper() = FieldValue.ToUpper() Then
                                foundListItem = targetList.Items.Item(i)
                                itemFound = True
                                Exit For
                            End If

                        Next
                    End If

                    If itemFound Then
                        If Not returnItemIndex Then
                            ' The key cell gives the record index, and the map turns it into the
                            ' position the item was loaded at.
                            result = CInt(Val(foundListItem.SubItems.Item(Me._keyColumn).Text))
                            result = CInt(Me._rowIndexMap.Item(result))
                        Else
                            ' With returnItemIndex, the item's current position is returned
                            ' directly.
                            result = foundListItem.Index
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                result = -1
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns a cell of the selected Item in the listview.
    ''' </summary>
    ''' <param name="targetList"></param>
    ''' <param name="Index">The column of the cell</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetCellValue(ByRef targetList As System.Windows.Forms.ListView, ByVal index As Integer) As String

        GetCellValue = String.Empty
        Try
            Dim foundItem As ListViewItem
            Dim selItems As System.Windows.Forms.ListView.SelectedListViewItemCollection = targetList.SelectedItems

            ' No selection and several selected items both give empty text.
            If selItems.Count <> 1 Then
                Exit Function
            End If
            foundItem = selItems.Item(0)

            ' An index past the item's cells raises an error, which is logged; the result stays
            ' empty.
            GetCellValue = foundItem.SubItems.Item(index).Text

        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Function

    ''' <summary>
    ''' Copies the items of a listview into the records of the table.
    ''' </summary>
    ''' <param name="targetList"></param>
    ''' <returns>The number of records</returns>
    ''' <remarks></remarks>
    Friend Function CacheRows(ByRef targetList As System.Windows.Forms.ListView) As Integer
        Dim item As ListViewItem
        Dim values As ObjectList
        Dim i As Integer, j As Integer
        Try
            ' Records and Modified2 are rebuilt together, with one entry each per item and Nothing
            ' in Modified2 for every record, so the two lists stay the same length.
            Me._table.Records = New ObjectList()
            Me._table.Modified2 = New ObjectList()

            For i = 0 To targetList.Items.Count - 1
                values = New ObjectList()
                item = targetList.Items(i)

                For j = 0 To item.SubItems.Count - 1
                    ' Every cell is copied, including the key cell when RebuildItems filled the
                    ' list, so such records carry one more value than the field count.
                    values.Add(item.SubItems(j).Text)
                Next

                Me._table.Records.Add(values)
                Me._table.Modified2.Add(Nothing)
            Next

            CacheRows = Me._table.Records.Count
            ' The cursor is set to the record count; for example, 25 items give 25 records and a
            ' Cursor of 25.
            Me._table.Cursor = Me._table.Records.Count
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                CacheRows = -1
            End If
        End Try
    End Function

    ''' <summary>
    ''' Loads records into the listview from the current table.
    ''' </summary>
    ''' <param name="listViewIndex">The field to check against</param>
    ''' <param name="SearchFieldValue">The value the field must have, or empty for all records.</param>
    ''' <param name="row_start">The row to start loading data with.</param>
    ''' <param name="row_count">The number of rows to load</param>
    ''' <returns>The number of loaded rows, or -1.</returns>
    ''' <remarks>RowStart and RowCount are used for lazy loading</remarks>
    Friend Function RebuildItems(ByVal listViewIndex As Integer, ByVal SearchFieldValue As String, ByVal row_start As Integer, ByVal row_count As Integer) As Integer
        Dim targetList As System.Windows.Forms.ListView
        Dim result As Integer

        If Me.ViewOptions.GetHidden() Then
            Me.ViewOptions.SetHidden(False)
            result = -1
            UpdateMenuState()
        End If

        ' Clearing the hidden flag before the load means the check every 500 records reacts only
        ' to a hide requested while this load runs, for example through a handler reached by
        ' DoEvents.
        Me.ViewOptions.SetHidden(False)

        targetList = GetListView()

        Dim itemCount As Integer, firstIndex As Integer, loadedCount As Integer, totalCount As Integer, progressStep As Integer, lastRow As Integer
        Dim header As DescendingColumnHeader
        Dim columnName As String
        Dim columnWidth As Integer, i As Integer
        Dim columnHeader As DescendingColumnHeader
        Dim visibleCount As Integer, row As Integer
        Dim skipRow As Boolean

        Try
            ' A pending cancel request stops the load before anything is touched. Each cancel exit
            ' below also clears _loading and updates the menu, so the binder is free for the next
            ' load.
            If Threading.Thread.VolatileRead(Me.CancelRequest) = 1 Then
                Me._stopLoading = True
                result = -1
                UpdateMenuState()
                Me._loading = False
                Return result
            End If

            ' A call that arrives while a load is running, for example from a handler reached
            ' through DoEvents in FillCurrentRow, does not start a second load. It sets
            ' _stopLoading so the running loop ends at its next record, clears _loading and
            ' returns -1.
            If Me._loading Then
                Me._stopLoading = True
                result = -1
                UpdateMenuState()
                Me._loading = False
                Return result
            End If

            Me._loading = True

            ' A load from record 0 drops any sorter, so items go in by record order, and it starts
            ' a fresh position map. A range load keeps both.
            If row_start = 0 Then
                targetList.ListViewItemSorter = Nothing
                Me._rowIndexMap = New ObjectList()
            End If

            ' The Details view is needed for the column headers and cells to show.
            targetList.View = View.Details

            ' Only a load from record 0 empties the list; a range load adds to it.
            If row_start = 0 Then
                If targetList.Items.Count > 0 Then
                    Try
                        targetList.Items.Clear()
                    Catch ex As Exception
                    End Try
                End If

                '------------------------------------------------------------------------------------------------
                '     create the columns, with the key column last
                '------------------------------------------------------------------------------------------------
                If targetList.Columns.Count = 0 Then
                    ' Headers are built only when the list has no columns, so headers from an
                    ' earlier load, and widths the user set, stay as they are. Each field with a
                    ' non-empty name gets a column, but FillCurrentRow still adds a cell for a
                    ' field whose name is empty.
                    For i = 0 To Me._table.Schema.FieldSet.Names.Count - 1
                        columnName = CStr(Me._table.Schema.FieldSet.Names(i))

                        If Threading.Thread.VolatileRead(Me.CancelRequest) = 1 Then
                            Me._stopLoading = True
                            result = -1
                            UpdateMenuState()
                            Me._loading = False
                            Return result
                        End If

                        ' Val reads the leading number of the stored width, so "120" and "120px"
                        ' both give 120, and an empty width gives 0.
                        columnWidth = CInt(Val(Me._table.Schema.Layout.Widths(i)))

                        If columnName <> String.Empty Then
                            columnHeader = New DescendingColumnHeader()

                            ' The layout caption is used as the header text when it is not empty;
                            ' otherwise the field name is used.
                            If Me._table.Schema.Layout.Captions(i) <> String.Empty Then
                                columnHeader.Text = CStr(Me._table.Schema.Layout.Captions(i))
                            Else
                                columnHeader.Text = columnName
                            End If

                            columnHeader.TextAlign = HorizontalAlignment.Left
                            columnHeader.Width = columnWidth
                            targetList.Columns.Add(columnHeader)
                        End If
                    Next

                    ' The last header is the key column, which holds each item's record index. Its
                    ' width comes from the table's Buffers binder.
                    header = New DescendingColumnHeader()
                    header.Text = StringTable.GetString(-1894278839)
                    header.TextAlign = HorizontalAlignment.Left
                    header.Width = Me._table.Buffers._fixedColumnWidth
                    targetList.Columns.Add(header)
                End If

                ' This is set after every full load, even when the columns already existed, so the
                ' last column is taken as the key column.
                Me._keyColumn = targetList.Columns.Count - 1
            End If

            ' itemCount is the total used for progress. totalCount marks the end of the loop
            ' unless a range is asked for.
            itemCount = Me._table.Records.Count
            totalCount = itemCount

            ' A scroll offset between 1 and the record count limits the load to records 0 through
            ' the offset. For example, 100 records with an offset of 20 load records 0 to 20, 21
            ' in all.
            If Me._table.Buffers.ViewOptions.GetScrollOffset() > 0 And Me._table.Buffers.ViewOptions.GetScrollOffset() < Me._table.Records.Count Then
                itemCount = Me._table.Buffers.ViewOptions.GetScrollOffset() + 1
                totalCount = itemCount
            End If

            '------------------------------------------------------------------------------------------------
            '     count the records that have a value in the selected field
            '------------------------------------------------------------------------------------------------
            If Me._table.Buffers.ViewOptions.GetSelectedIndex() <> -1 Then
                ' When a selected field is set, a first pass counts the records whose value in
                ' that field is not empty. That count replaces itemCount for the progress display
                ' only. The pass moves RecordIndex and Values through each record. For example, 10
                ' records of which 4 have the field filled give an itemCount of 4.
                visibleCount = 0

                For row = 0 To itemCount - 1
                    If Threading.Thread.VolatileRead(Me.CancelRequest) = 1 Then
                        Me._stopLoading = True
                        result = -1
                        UpdateMenuState()
                        Me._loading = False
                        Return result
                    End If

                    Me._table.RecordIndex = row
                    Me._table.Values = CType(Me._table.Records(row), ObjectList)

                    If Me._table.GetValue(Me._table.Buffers.ViewOptions.GetSelectedIndex()) <> String.Empty Then
                        visibleCount = visibleCount + 1
                    End If
                Next

                itemCount = visibleCount
            End If

            progressStep = 0

            ' Progress is shown only when the table's journal has a status bar; a progressStep of
            ' 0 turns it off.
            If Not Me._table.Journal.GetStatusBar() Is Nothing Then
                progressStep = Me._table.Storage.GetProgressStep(itemCount - 1)
            End If

            firstIndex = -1
            loadedCount = 0
            ' lastRow is one past the last record to visit. For example, a row_start of 100 with a
            ' row_count of 50 visits records 100 to 149.
            lastRow = totalCount

            If row_count > 0 Then
                lastRow = row_start + row_count
            End If

            ' FillCurrentRow collects the items here, and the list gets them all in one AddRange
            ' after the loop.
            Me._pendingItems = New List(Of ListViewItem)()

            For row = row_start To lastRow - 1
                ' A nested call sets this flag. The loop ends here, and the items collected so far
                ' are still added below.
                If Me._stopLoading Then
                    Me._stopLoading = False
                    Exit For
                End If

                If Threading.Thread.VolatileRead(Me.CancelRequest) = 1 Then
                    Me._stopLoading = True
                    result = -1
                    UpdateMenuState()
                    Me._loading = False
                    Return result
                End If

                ' Making the record current lets GetValue and FillCurrentRow read it.
                Me._table.RecordIndex = row
                Me._table.Values = CType(Me._table.Records(row), ObjectList)
                ' Every visited record first gets -1, which is replaced below by its list position
                ' if the record is loaded. Indexing the map by row needs it to hold one entry per
                ' earlier record, which holds when loads start at 0 and later ranges follow in
                ' order.
                Me._rowIndexMap.Add(-1)

                skipRow = False

                ' There are two filters. A record with an empty value in the selected field is
                ' left out. When a search field and a non-empty search value are given, a record
                ' whose value differs is left out too.
                If Me._table.Buffers.ViewOptions.GetSelectedIndex() <> -1 AndAlso Me._table.GetValue(Me._table.Buffers.ViewOptions.GetSelectedIndex()) = String.Empty Then
                    skipRow = True
                End If

                If listViewIndex <> -1 And SearchFieldValue <> String.Empty AndAlso Me._table.GetValue(listViewIndex) <> SearchFieldValue Then
                    skipRow = True
                End If

                If Not skipRow Then
                    ' firstIndex remembers the first record loaded. It becomes the current record
                    ' at the end, or -1 if no record was loaded.
                    If firstIndex = -1 Then
                        firstIndex = Me._table.RecordIndex
                    End If

                    loadedCount = loadedCount + 1

                    ' For example, a progressStep of 50 shows progress at the 50th, 100th and
                    ' 150th loaded record.
                    If progressStep > 0 Then
                        If loadedCount Mod progressStep = 0 Then
                            Me._table.Storage.ShowProgress(loadedCount, itemCount - 1, False)
                        End If
                    End If

                    ' A record with no values gets no item. Its map entry then takes the position
                    ' of the last item before it.
                    If Me._table.Values.Count > 0 Then
                        If Threading.Thread.VolatileRead(Me.CancelRequest) = 1 Then
                            Me._stopLoading = True
                            result = -1
                            UpdateMenuState()
                            Me._loading = False
                            Return result
                        End If

                        ' When building an item fails, the first loaded record is made current
                        ' again and the collected items are not added to the list.
                        If FillCurrentRow() = -1 Then
                            UpdateMenuState()
                            result = -1
                            Me._table.RecordIndex = firstIndex
                            UpdateMenuState()
                            Me._loading = False
                            Return result
                        End If
                    End If

                    ' The item just built is the last one in _pendingItems, so its future position
                    ' is the item count already in the list plus the pending count, less one. For
                    ' example, 5 items in the list and 3 pending give position 7.
                    Me._rowIndexMap(row) = GetListView().Items.Count + Me._pendingItems.Count - 1
                End If

                If row = 40 Then
                    targetList.Refresh()
                End If

                ' At records 0, 500, 1000 and so on, a hide requested during the load empties the
                ' list and ends the load with -1.
                If row Mod 500 = 0 AndAlso Me.ViewOptions.GetHidden() Then
                    Me.ViewOptions.SetHidden(False)
                    result = -1
                    targetList.Items.Clear()
                    UpdateMenuState()
                    Me._loading = False
                    Return result
                End If
            Next

            ' A cancel that arrives after the last record still discards the collected items.
            If Threading.Thread.VolatileRead(Me.CancelRequest) = 1 Then
                Me._stopLoading = True
                result = -1
                UpdateMenuState()
                Me._loading = False
                Return result
            End If

            GetListView().Items.AddRange(Me._pendingItems.ToArray())
            Me._pendingItems = Nothing

            If progressStep > 0 Then
                ' The closing call marks progress as done, and the scroll offset is reset so that
                ' the next load is not limited by it.
                Me._table.Storage.ShowProgress(itemCount - 1, itemCount - 1, True)
                Me._table.Buffers.ViewOptions.SetScrollOffset(0)
            End If

            ' Leaves the first loaded record current, or -1 if every record was skipped. The count
            ' of loaded records is the result.
            Me._table.RecordIndex = firstIndex
            result = loadedCount
            UpdateMenuState()
            Me._loading = False

        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                UpdateMenuState()
                result = -1
                Me._loading = False
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Enables the context menu only when the listview has items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateMenuState()
        ' Keeps the menu enabled only while the list has items. The exits of RebuildItems call
        ' this after a load or an abort.
        Try
            If Not Me._buttonMenu Is Nothing Then
                If Me.ListViewControl.Items.Count = 0 Then
                    GetContextMenu().Enabled = False
                Else
                    GetContextMenu().Enabled = True
                End If
            End If
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Create a ListViewItem from the values of the current record, formatted by field type.
    ''' </summary>
    ''' <returns>-1 on error</returns>
    ''' <remarks></remarks>
    Friend Function FillCurrentRow() As Integer
        Dim result As Integer
        Dim numValue As Long
        Dim item As ListViewItem = Nothing
        Dim started As Boolean = False
        Dim i As Integer
        Dim text As String
        Dim displayType As Table.FieldType
        Dim doubleValue As Double
        Dim boolValue As Boolean
        Dim byteValue As Byte
        Dim singleValue As Single
        Dim shortValue As Short
        Dim dateValue As DateTime
        Try
            ' Builds one cell per value, in field order: the first value becomes the item text and
            ' each later value a sub-item.
            For i = 0 To Me._table.Values.Count - 1
                text = CStr(Me._table.Values(i))

                ' Formatting applies only to fields that have a format string in the schema
                ' layout.
                If Me._table.Schema.Layout.Formats(i) <> String.Empty Then
                    displayType = CType(Me._table.Schema.Layout.DisplayTypes(i), Table.FieldType)

                    ' A display type of -1 means none was set, so the field's stored type decides
                    ' the formatting.
                    If displayType = CType(-1, Table.FieldType) Then
                        displayType = CType(Me._table.Schema.Layout.FieldTypes(i), Table.FieldType)
                    End If

                    Select Case displayType
                        Case Table.FieldType.Currency, Table.FieldType.Decimal_, Table.FieldType.Double_
                            ' A value that does not parse keeps its raw text. A value that parses
                            ' is passed, with the layout format, to a member invoked through
                            ' CallByName under a name taken from the string table, and the result
                            ' becomes the cell text.
                            If Double.TryParse(text, doubleValue) Then
                                text = CStr(CallByName(doubleValue, StringTable.GetString(-1894287814), CallType.Get, Me._table.Schema.Layout.Formats(i)))
                            End If

                        Case Table.FieldType.Boolean_
                            If Boolean.TryParse(text, boolValue) Then
                                ' Boolean values go through VB's Format function instead of
                                ' CallByName.
                                text = Format(boolValue, CStr(Me._table.Schema.Layout.Formats(i)))
                            End If

                        Case Table.FieldType.Tiny
                            If Byte.TryParse(text, byteValue) Then
                                text = CStr(CallByName(byteValue, StringTable.GetString(-1894287814), CallType.Get, Me._table.Schema.Layout.Formats(i)))
                            End If

                        Case Table.FieldType.Single_
                            If Single.TryParse(text, singleValue) Then
                                text = CStr(CallByName(singleValue, StringTable.GetString(-1894287814), CallType.Get, Me._table.Schema.Layout.Formats(i)))
                            End If

                        Case Table.FieldType.SmallInt
                            If Short.TryParse(text, shortValue) Then
                                text = CStr(CallByName(shortValue, StringTable.GetString(-1894287814), CallType.Get, Me._table.Schema.Layout.Formats(i)))
                            End If

                        Case Table.FieldType.Numeric
                            If Long.TryParse(text, numValue) Then
                                text = CStr(CallByName(numValue, StringTable.GetString(-1894287814), CallType.Get, Me._table.Schema.Layout.Formats(i)))
                            End If

                        Case Table.FieldType.DateTime, Table.FieldType.DateOnly, Table.FieldType.TimeOnly
                            ' DateTime.TryParse reads the text using the current culture; empty
                            ' text is left as it is.
                            If text <> String.Empty AndAlso DateTime.TryParse(text, dateValue) Then
                                text = CStr(CallByName(dateValue, StringTable.GetString(-1894287814), CallType.Get, Me._table.Schema.Layout.Formats(i)))
                            End If

                    End Select
                End If

                ' The empty and non-empty branches add the same kind of cell, so each item gets
                ' exactly one cell per value.
                If Not started Then
                    If text <> String.Empty Then
                        item = New ListViewItem(text)
                    Else
                        item = New ListViewItem(String.Empty)
                    End If
                ElseIf text <> String.Empty Then
                    item.SubItems.Add(text)
                Else
                    item.SubItems.Add(String.Empty)
                End If

                ' A cancel during the build returns without queuing the item. The result is still
                ' its starting value 0, so RebuildItems does not treat this as a failure and stops
                ' at its own cancel check instead.
                If Threading.Thread.VolatileRead(Me.CancelRequest) = 1 Then
                    Me._loading = False
                    Return result
                End If

                If KeepSelection() Then
                    ' DoEvents runs pending window messages after each cell, and these can
                    ' re-enter this binder; RebuildItems guards against that with its _loading
                    ' check.
                    Application.DoEvents()
                End If

                started = True
            Next

            '------------------------------------------------------------------------------------------------
            '     the record index goes into the key column
            '------------------------------------------------------------------------------------------------
            item.SubItems.Add(Me._table.RecordIndex.ToString())

            If Threading.Thread.VolatileRead(Me.CancelRequest) = 1 Then
                Me._loading = False
                Return result
            End If

            ' The item, which now holds the record index as its last cell, waits in _pendingItems
            ' until RebuildItems or FlushPendingItems adds it to the list. The function returns 0
            ' on success and -1 when an error is handled.
            Me._pendingItems.Add(item)

            If Threading.Thread.VolatileRead(Me.CancelRequest) = 1 Then
                Me._loading = False
                Return result
            End If
        Catch ex As Exception
            If Me._table.ErrorHandler.HandleException = False Then
                Me._table.ErrorHandler.AppException(ex)
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.LogError(ex, String.Empty)
                result = -1
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Checks that the listview and the table are ready to be used
    ''' </summary>
    ''' <param name="caller"></param>
    ''' <param name="resetSelection"></param>
    ''' <remarks></remarks>
    Friend Sub CheckState(ByVal caller As String, ByVal resetSelection As Boolean)
        Try
            ' Each failed check raises an error that the Catch below only logs, so callers carry
            ' on. The message names the caller that ran into it.
            If GetListView() Is Nothing Then
                Throw New InvalidOperationException(caller & StringTable.GetString(-1894278483))
            End If

            If Not Me._table.Schema.IsReady Then
                Throw New InvalidOperationException(StringTable.GetString(-1894278449) & caller)
            End If

            If Me._table.Schema.IsEditing Then
                Throw New InvalidOperationException(caller & StringTable.GetString(-1894278642))
            End If

            If resetSelection Then
                ' Rewinds the ReadNextSelectedValue walk. It uses 0 rather than -1, and that
                ' method treats the two the same way.
                Me.sel_row = 0
            End If
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

End Class
