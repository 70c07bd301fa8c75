' Shows the parent CyviTia's in-memory records (DataHolder) in a Windows Forms ListView and
' converts between list rows and record positions. lvwLoad does the main work. It builds the
' columns from the field map plus a trailing index column, formats each record into the lvwItems
' buffer through lvwLoadSingleRow, stores each record's row in OriginalIndex, and adds the whole
' buffer to the view at once. Most public members first pass CheckListViewSetup, then use that
' index column and OriginalIndex, so they assume a load that started at record 0 and no sort since
' (SortedidxMemSet). Several members move the parent's shared _Index and DataRow while they work,
' and a load can be stopped by Kill, Setup.CancelRequest or a second, overlapping load.
Imports System.Reflection
Imports System.ComponentModel

''' <summary>
''' Binds one cyviTia record set to a Windows Forms ListView. Each row carries its record's
''' position in cyviTia.DataHolder as text in a last, normally hidden column (IndexColumn), and
''' that column is how rows are mapped back to records.
''' </summary>
Public Class a_cyviTiaListView
    ''' <summary>
    ''' Set True at the start of each operation that touches the view and back to False at its end.
    ''' It is exposed through the cyviTiaHandlingEvent property, so outside code can see that a
    ''' change came from this class.
    ''' </summary>
    Protected a_cyviTiaHandlingEvent As Boolean = False
    Protected a_lvwView As Windows.Forms.ListView
    ''' <summary>
    ''' Cursor into MyListview.SelectedItems for GetSelectedIndexes. -1 means no walk is in
    ''' progress. CheckListViewSetup sets it to 0 unless it is called with ResetSelectionIndex
    ''' False.
    ''' </summary>
    Private SelectionIndex As Integer = -1
    ''' <summary>
    ''' Position of the column that holds each row's DataHolder position. Every load that starts at
    ''' record 0 sets it to the last column, and lvwResize, GetIndex, lvwFind and the delete and
    ''' update searches read that column.
    ''' </summary>
    Friend IndexColumn As Integer = 0
    ''' <summary>
    ''' Width given to the index column header when columns are built. lvwResize also forces this
    ''' width whenever someone drags that column, so 0 keeps the column out of sight.
    ''' </summary>
    Friend IndexWidth As Integer = 0
    ''' <summary>
    ''' Guards lvwLoad against overlap. It is True while a load runs, so a second call that arrives
    ''' during that load, for example through DoEvents, is turned away.
    ''' </summary>
    Private IsLoading As Boolean = False
    ''' <summary>
    ''' Set by an overlapping lvwLoad call or by a Kill exit. The running load's record loop checks
    ''' it before each record, clears it and stops.
    ''' </summary>
    Private AbortLoad As Boolean = False
    Private LoadedByKey As Boolean = False
    ''' <summary>
    ''' Backs LoadDoEvents. When True, lvwLoadSingleRow pumps the message queue after every field,
    ''' which keeps the form responsive but lets user actions start another load partway through.
    ''' </summary>
    Private ListviewDoEvents As Boolean = False
    ''' <summary>
    ''' No code in this class sets it True. Every load, clear and sync here sets it False, and the
    ''' lookups that map rows back to records throw while it is True.
    ''' </summary>
    Friend SortedidxMemSet As Boolean = False

    Private _ContextMenu As ContextMenuStrip = Nothing
    Private _SkipHandlers As Boolean = False

    ''' <summary>
    ''' Read only through Threading.Thread.VolatileRead, so a write from another thread is seen at
    ''' once. The value 1 makes lvwLoad and lvwLoadSingleRow stop at their next check.
    ''' </summary>
    Public Kill As Byte = 0

    ''' <summary>
    ''' Per-view options that lvwLoad and lvwResize read: MaxRecords, SkipFieldIsBlank,
    ''' CancelRequest and ForbidResize.
    ''' </summary>
    Public Setup As a_cyviTiaLVSetup

    ''' <summary>
    ''' Holds one entry per record visited by lvwLoad, in record order. Each entry is the record's
    ''' row in the view, or -1 if the record was skipped. lvwFind turns a row's index column value
    ''' back into a result through this set.
    ''' </summary>
    Friend OriginalIndex As a_cyviTiaSet

    Private cyviTia As CyviTia
    ''' <summary>
    ''' Rows built by lvwLoadSingleRow wait here until lvwLoad or AddFromidxMemDisplay adds them to
    ''' the view in one AddRange call.
    ''' </summary>
    Private lvwItems As List(Of ListViewItem)

    ''' <summary>
    ''' Keeps the owning CyviTia, which holds DataHolder, _Index and DataRow, and builds this view's
    ''' Setup from it.
    ''' </summary>
    Friend Sub New(ByVal Parent As CyviTia)
        Try
            cyviTia = Parent
            Setup = New a_cyviTiaLVSetup(Parent)

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Only the MyListview setter reads it, so it must be set before the view is assigned to take
    ''' effect.
    ''' </summary>
    Public Property NoHandlers() As Boolean
        Get
            Try
                Return _SkipHandlers
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                _SkipHandlers = value
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property MyListview() As Windows.Forms.ListView
        Get
            Try
                Return a_lvwView
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
                Return a_lvwView
            End Try
        End Get
        Set(ByVal value As Windows.Forms.ListView)
            ' Attaches the caller's list view: column clicks sort it and the index column keeps
            ' its width. With NoHandlers set the caller handles these events itself.
            Try
                ' Taking the handlers off the old view first means that view stops sorting and
                ' locking its widths after the swap. It also keeps a view that is assigned twice
                ' from getting each handler twice.
                If a_lvwView IsNot Nothing Then
                    RemoveHandler a_lvwView.ColumnClick, AddressOf cyviTia.lvwColumnSorter.lvwColumnClick
                    RemoveHandler a_lvwView.ColumnWidthChanging, AddressOf lvwResize
                End If
                a_lvwView = value
                ' The shared column sorter is pointed at the new view, so its click handler sorts
                ' the view that is attached now.
                cyviTia.lvwColumnSorter.m_Listview = value
                If value IsNot Nothing And Not _SkipHandlers Then
                    AddHandler value.ColumnClick, AddressOf cyviTia.lvwColumnSorter.lvwColumnClick
                    AddHandler value.ColumnWidthChanging, AddressOf lvwResize
                End If
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Sorts a list view that is not bound here by passing the click to cyviTia.IO.SortLvw. It does
    ''' not check the setup first.
    ''' </summary>
    Public Sub SortExternalListview(ByVal lvw As ListView, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        Try
            Call cyviTia.IO.SortLvw(lvw, e)
        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' See ListviewDoEvents. Set it before Load, because lvwLoadSingleRow reads it for every field.
    ''' </summary>
    Public Property LoadDoEvents() As Boolean
        Get
            Return ListviewDoEvents
        End Get
        Set(ByVal value As Boolean)
            ListviewDoEvents = value
        End Set
    End Property

    Public Property cyviTiaHandlingEvent() As Boolean
        Get
            Try
                Return a_cyviTiaHandlingEvent
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                a_cyviTiaHandlingEvent = value
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reading this property disables the menu as a side effect and returns Nothing when no menu is
    ''' set. EnableContext reads it and then sets Enabled itself.
    ''' </summary>
    Public Property ContextMenu() As ContextMenuStrip
        Get
            Dim mynothing As ContextMenuStrip = Nothing
            Try
                a_cyviTiaHandlingEvent = True
                If _ContextMenu IsNot Nothing Then
                    mynothing = _ContextMenu
                    _ContextMenu.Enabled = False
                End If
                a_cyviTiaHandlingEvent = False

            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            End Try

            Return mynothing
        End Get
        Set(ByVal value As ContextMenuStrip)
            Try
                a_cyviTiaHandlingEvent = True
                _ContextMenu = value
                a_cyviTiaHandlingEvent = False
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The argument is a row position in the view, not a record position. A row that does not exist
    ''' throws, and the exception goes to modUtils.cyviTiaException.
    ''' </summary>
    Default Public Property Checked(ByVal ListViewItemNumber As Integer) As Boolean
        Get
            Try
                a_cyviTiaHandlingEvent = True
                Dim t As Boolean = MyListview.Items(ListViewItemNumber).Checked
                a_cyviTiaHandlingEvent = False
                Return t
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                a_cyviTiaHandlingEvent = True
                MyListview.Items(ListViewItemNumber).Checked = value
                a_cyviTiaHandlingEvent = False
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    Public Function Load() As Integer
        Try

            ' DeleteListView is cleared before the setup check, so a full reload is the way to get
            ' out of the out-of-sync state left by DeleteAtIndex or InsertAtIndex.
            cyviTia.Setup.DeleteListView = False
            Call CheckListViewSetup("cyviTia.ListView.Load()", True)
            a_cyviTiaHandlingEvent = True
            LoadedByKey = False
            ' A failed load returns -1. On success nothing is assigned, so the function returns
            ' the Integer default of 0 rather than lvwLoad's row count.
            If (lvwLoad() = -1) Then Return -1
            SortedidxMemSet = False
            a_cyviTiaHandlingEvent = False


        Catch ex As Exception
            ' Outside debug mode the exception is kept in cyviTia.Debug.Exception and rethrown
            ' as an InvalidOperationException that carries only the message. In debug mode it
            ' is reported and -1 is returned. The other public loaders and lvwLoad use the
            ' same pattern.
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Loads one page of records. A StartIndex above 0 appends to the view without clearing it or
    ''' rebuilding columns, and it reuses OriginalIndex. Pages must therefore follow each other from
    ''' 0 so that OriginalIndex.Count equals StartIndex when the page begins.
    ''' </summary>
    Public Function Load(ByVal StartIndex As Integer, ByVal MaxRecords As Integer) As Integer
        Try

            cyviTia.Setup.DeleteListView = False
            Call CheckListViewSetup("cyviTia.ListView.Load()", True)
            a_cyviTiaHandlingEvent = True
            LoadedByKey = False
            If (lvwLoad(-1, "", StartIndex, MaxRecords) = -1) Then Return -1
            SortedidxMemSet = False
            a_cyviTiaHandlingEvent = False


        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the row position in the view of the first selected row, or -1. To get a record
    ''' position, use GetSelectedIndexes or GetIndex.
    ''' </summary>
    Public ReadOnly Property GetSelectedPosition() As Integer
        Get
            Dim Selected As Integer = -1
            Try
                Call CheckListViewSetup("cyviTia.ListView.GetSelectedIndexes()", False)
                If MyListview Is Nothing Then Throw New InvalidOperationException("cyviTia.ListView.GetSelectedIndexes -> cyviTia.Listview.MyListview was not set. The function must contain the listview for form display")
                If MyListview.SelectedItems.Count = 0 Then
                    Return -1
                End If

                If MyListview.SelectedItems.Count > 0 Then
                    Selected = MyListview.SelectedItems(0).Index

                End If

            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
                SelectionIndex = -1
            End Try
            Return Selected
        End Get
    End Property

    ''' <summary>
    ''' Walks the selection one call at a time. With 3 rows selected and Multi selection, calls
    ''' return the records of rows 0, 1 and 2, and the fourth call returns -1 and resets the cursor.
    ''' Single_Selection resets the cursor after each call, so it always returns the first row's
    ''' record.
    ''' </summary>
    Public Function GetSelectedIndexes(ByVal SelectionType As CyviTia.Selection_Type) As Integer
        Dim Selected As Integer = -1
        Try
            Call CheckListViewSetup("cyviTia.ListView.GetSelectedIndexes()", False)
            If MyListview Is Nothing Then Throw New InvalidOperationException("cyviTia.ListView.GetSelectedIndexes -> cyviTia.Listview.MyListview was not set. The function must contain the listview for form display")
            If MyListview.SelectedItems.Count = 0 Then
                SelectionIndex = -1
                Return -1
            End If
            If SelectionIndex > MyListview.SelectedItems.Count - 1 Then
                SelectionIndex = -1
                Return Selected
            End If
            If SelectionIndex = -1 Then
                SelectionIndex = 0
            End If
            ' Val reads the row's index column text, so the result is a DataHolder position rather
            ' than a row position.
            Selected = Val(MyListview.SelectedItems.Item(SelectionIndex).SubItems(IndexColumn).Text)
            SelectionIndex += 1
            If SelectionType = CyviTia.Selection_Type.Single_Selection Then SelectionIndex = -1

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            SelectionIndex = -1
        End Try
        Return Selected
    End Function

    ''' <summary>
    ''' Shows only records whose field FieldEnumKey equals KeyValue exactly. An empty KeyValue
    ''' disables the filter, so every record is shown.
    ''' </summary>
    Public Function LoadUsingKey(ByVal FieldEnumKey As Integer, ByVal KeyValue As String) As Integer
        Try

            cyviTia.Setup.DeleteListView = False
            Call CheckListViewSetup("cyviTia.ListView.LoadUsingKey()", True)
            a_cyviTiaHandlingEvent = True
            If (lvwLoad(FieldEnumKey, KeyValue) = -1) Then Return -1
            LoadedByKey = True
            SortedidxMemSet = False
            a_cyviTiaHandlingEvent = False

        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

    Public Function ClearListView(ByVal ClearColumns As Boolean) As Boolean
        Try
            Dim r As Boolean = True

            cyviTia.Setup.DeleteListView = False
            Call CheckListViewSetup("cyviTia.ListView.ClearListView()", True)
            a_cyviTiaHandlingEvent = True
            ' Replaces the record store and its update list with empty sets and moves the pointer
            ' to -1, so the data and the view are emptied together.
            cyviTia.DataHolder = New a_cyviTiaSet
            cyviTia.DataUpdated = New a_cyviTiaSet
            cyviTia._Index = -1
            ' Clear() removes the columns too, so the next load rebuilds them and recomputes
            ' IndexColumn. Items.Clear() keeps the columns.
            If ClearColumns Then
                cyviTia.ListView.MyListview.Clear()
            Else
                cyviTia.ListView.MyListview.Items.Clear()
            End If
            SortedidxMemSet = False
            a_cyviTiaHandlingEvent = False
            Return r

        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes only the rows. DataHolder, the current record and OriginalIndex are left as they
    ''' are.
    ''' </summary>
    Public Function ClearListViewOnly() As Boolean
        Try
            Dim r As Boolean = True

            cyviTia.Setup.DeleteListView = False
            Call CheckListViewSetup("cyviTia.ListView.ClearListViewOnly()", True)
            a_cyviTiaHandlingEvent = True
            a_lvwView.Items.Clear()
            SortedidxMemSet = False
            a_cyviTiaHandlingEvent = False
            Return r

        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds DataHolder from the text of any list view, for example after the user has edited or
    ''' sorted that view.
    ''' </summary>
    Public Function SyncFromListView(ByVal ExternalListView As ListView) As Integer
        Try
            Call CheckListViewSetup("cyviTia.ListView.SyncFromListView()")
            a_cyviTiaHandlingEvent = True
            SortedidxMemSet = False
            Dim r As Integer = lvwToidxMem(ExternalListView)
            a_cyviTiaHandlingEvent = False
            Return r

        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' The same rebuild as the overload above, using the attached view.
    ''' </summary>
    Public Function SyncFromListView() As Integer
        Try
            Call CheckListViewSetup("cyviTia.ListView.SyncFromListView()")
            a_cyviTiaHandlingEvent = True
            SortedidxMemSet = False
            Dim r As Integer = lvwToidxMem(a_lvwView)
            a_cyviTiaHandlingEvent = False
            Return r

        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Reloads the view from DataHolder and returns what Load returns: 0 on success or -1 on
    ''' failure.
    ''' </summary>
    Public Function SyncToListView() As Integer
        Try
            Call CheckListViewSetup("cyviTia.ListView.SyncToListView()")
            a_cyviTiaHandlingEvent = True
            SortedidxMemSet = False
            Dim r As Integer = Load()
            a_cyviTiaHandlingEvent = False
            Return r

        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Buffers a row for the current record (_Index and DataRow) without showing it. A load
    ''' starting at 0 must have run first, because OriginalIndex is created there. DataRow also
    ''' needs at least one field.
    ''' </summary>
    Public Function AddFromidxMem() As Boolean
        Try
            Dim r As Boolean = True
            Call CheckListViewSetup("cyviTia.ListView.AddToListView()")
            If a_lvwView Is Nothing Then Throw New InvalidOperationException("Error in cyviTia.Listview.AddToListView() - cyviTia.Listview.MyListview was not called. The function must contain the listview for form display")
            a_cyviTiaHandlingEvent = True
            If lvwItems Is Nothing Then lvwItems = New List(Of ListViewItem)
            If (lvwLoadSingleRow() = -1) Then
                Return False
            End If

            ' Here OriginalIndex receives the record position itself, where lvwLoad stores a row
            ' position.
            OriginalIndex.Add(cyviTia._Index)
            a_cyviTiaHandlingEvent = False
            Return r
        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True even when nothing was buffered. Clearing lvwItems afterwards stops a later
    ''' flush from adding the same rows twice.
    ''' </summary>
    Public Function AddFromidxMemDisplay() As Boolean

        '---defers the addition of new items into the listview into a batch

        'e.g In this case 
        'cyviTia.ListView.AddFromCyviTia has 1 new item in the listview display line buffer

        'mylistview.Items.Count is still 0
        'cyviTia.ListView.AddFromidxMemDisplay adds the lvwItems to mylistview
        'cyviTia.ListView.Load() clears lvwItems

        'only required if for some reason- items must be added to mylistview before Load 

        Try
            Dim r As Boolean = True

            Call CheckListViewSetup("cyviTia.ListView.AddFromidxMemDisplay()")
            If a_lvwView Is Nothing Then Throw New InvalidOperationException("Error in cyviTia.Listview.AddFromidxMemDisplay() - cyviTia.Listview.MyListview was not called. The function must contain the listview for form display")
            a_cyviTiaHandlingEvent = True

            If Not lvwItems Is Nothing Then MyListview.Items.AddRange(lvwItems.ToArray)
            lvwItems = Nothing
            a_cyviTiaHandlingEvent = False
            Return r
        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Removes the row whose index column equals the current _Index. It returns False when _Index
    ''' is negative or no row matches, and DataHolder is not changed.
    ''' </summary>
    Public Function DeleteItemAtIndex() As Boolean
        Try
            Dim r As Boolean = False
            Dim SwFound As Boolean
            Dim lvwX As ListViewItem
            Dim i, Startpoint As Integer

            Call CheckListViewSetup("cyviTia.ListView.DeleteItemAtIndex()")
            a_cyviTiaHandlingEvent = True

            If cyviTia._Index >= 0 Then

                '   --- Delete from the listview
                SwFound = False
                lvwX = Nothing
                Startpoint = 0
                i = cyviTia._Index
                Do While Not SwFound
                    ' FindItemWithText with these arguments matches text that starts with the
                    ' given value in any column. When _Index is 1, a row whose index is "10" or
                    ' whose first field starts with "1" can be found first, so each hit's index
                    ' column is checked and the search continues after that row.
                    lvwX = MyListview.FindItemWithText(i.ToString, True, Startpoint)
                    If lvwX Is Nothing Then
                        SwFound = False
                        Exit Do
                    End If
                    If i = CDbl(lvwX.SubItems(IndexColumn).Text) Then
                        SwFound = True
                        Exit Do
                    End If
                    Startpoint = lvwX.Index + 1
                    If Startpoint >= MyListview.Items.Count Then Exit Do
                Loop
                If SwFound AndAlso Not lvwX Is Nothing Then
                    ' Rows after the removed one move up one position in the view.
                    MyListview.Items.Remove(lvwX)
                    r = True
                End If
            End If
            a_cyviTiaHandlingEvent = False
            Return r
        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the row for the current _Index in the same way as DeleteItemAtIndex and overwrites its
    ''' leading columns with DataRow.
    ''' </summary>
    Public Function UpdateItemAtIndex() As Boolean
        Try
            Dim r As Boolean = False
            Dim SwFound As Boolean
            Dim lvwX As ListViewItem
            Dim i, Startpoint As Integer

            Call CheckListViewSetup("cyviTia.ListView.UpdateListViewAtIndex()", False)
            a_cyviTiaHandlingEvent = True

            If cyviTia._Index >= 0 Then

                '   --- Update the listview item
                SwFound = False
                lvwX = Nothing
                Startpoint = 0
                i = cyviTia._Index
                Do While Not SwFound
                    lvwX = MyListview.FindItemWithText(i.ToString, True, Startpoint)
                    If lvwX Is Nothing Then
                        SwFound = False
                        Exit Do
                    End If
                    If i = CDbl(lvwX.SubItems(IndexColumn).Text) Then
                        SwFound = True
                        Exit Do
                    End If
                    Startpoint = lvwX.Index + 1
                    If Startpoint >= MyListview.Items.Count Then Exit Do
                Loop
                If SwFound AndAlso Not lvwX Is Nothing Then
                    'update the columns
                    Dim c As Integer
                    ' Writes each field with plain CStr, so FieldStringFormat is not applied as it
                    ' is in lvwLoadSingleRow. The index column stays as long as DataRow has fewer
                    ' fields than IndexColumn.
                    For c = 0 To cyviTia.DataRow.Count - 1
                        lvwX.SubItems(c).Text = CStr(cyviTia.DataRow(c))
                    Next
                    r = True
                End If
            End If
            a_cyviTiaHandlingEvent = False
            Return r
        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Uses lvwFind with ReturnListView False on the attached view, so the result comes from
    ''' OriginalIndex. It returns -1 when nothing matches or when _Index is outside OriginalIndex.
    ''' </summary>
    Public Function FindIndex(ByVal FieldENum As Integer, ByVal SearchString As String, ByVal IgnoreCase As Boolean) As Integer

        '---   locates the records real current position in cyviTia from the listview instance attached to the cyviTiaSet -> cyviTia.Listview.MyListview

        Try

            Call CheckListViewSetup("cyviTia.ListView.FindIndex()")
            ' Valid values are 0 to DbFields.Count - 1. Only -1 and values above that range are
            ' rejected here.
            If FieldENum = -1 Then
                Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
            End If
            If FieldENum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Value passed to cyviTia.Listview.FindIndex(FieldEnum, SearchString ) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)
            a_cyviTiaHandlingEvent = True
            Dim i As Integer = lvwFind(a_lvwView, FieldENum, SearchString, False, IgnoreCase)
            a_cyviTiaHandlingEvent = False
            Return i

        Catch ex As Exception
            ' Unlike the loaders, the find methods do not rethrow in non-debug mode. They report
            ' the exception and return -1.
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

    Public Function FindIndex(ByVal ExternalListView As ListView, ByVal FieldENum As Integer, ByVal SearchString As String) As Integer

        '---   locates the records real current position in cyviTia from the external listview selected
        '---   Returns the real cyviTia _Index value for the record searched at FieldEnum.SearchString

        Try

            Call CheckListViewSetup("cyviTia.ListView.FindIndex()")
            If FieldENum = -1 Then Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")

            If FieldENum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Value passed to cyviTia.Listview.FindIndex(FieldEnum, SearchString ) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)
            a_cyviTiaHandlingEvent = True
            ' This overload always falls back to the case-insensitive scan.
            Dim i As Integer = lvwFind(ExternalListView, FieldENum, SearchString, False, True)
            a_cyviTiaHandlingEvent = False
            Return i

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Returns the row position in the view of the first matching row, through lvwFind with
    ''' ReturnListView True.
    ''' </summary>
    Public Function FindListViewIndex(ByVal FieldENum As Integer, ByVal SearchString As String, ByVal IgnoreCase As Boolean) As Integer

        '---   locates the records listview position

        Try

            Call CheckListViewSetup("cyviTia.ListView.FindListViewIndex()")
            If FieldENum = -1 Then Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")

            If FieldENum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Value passed to cyviTia.Listview.FindListViewIndex(FieldEnum, SearchString ) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)
            a_cyviTiaHandlingEvent = True
            Dim i As Integer = lvwFind(a_lvwView, FieldENum, SearchString, True, IgnoreCase)
            a_cyviTiaHandlingEvent = False
            Return i

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

    Public Function FindListViewIndex(ByVal ExternalListView As ListView, ByVal FieldENum As Integer, ByVal SearchString As String) As Integer

        '---   locates the records real current position in the listview

        Try

            Call CheckListViewSetup("cyviTia.ListView.FindListViewIndex()")
            If FieldENum = -1 Then Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")

            If FieldENum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Value passed to cyviTia.Listview.FindListViewIndex(FieldEnum, SearchString ) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)
            a_cyviTiaHandlingEvent = True
            Dim i As Integer = lvwFind(ExternalListView, FieldENum, SearchString, True, True)
            a_cyviTiaHandlingEvent = False
            Return i

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Reads the field only when exactly one row is selected. With no selection or several selected
    ''' rows it returns an empty string.
    ''' </summary>
    Public Function GetSelectedField(ByVal FieldENum As Integer) As String
        '   --- Gets a first selected Listview field, given a FieldENum for a cyviTiaSet instance

        Try
            Dim s As String = ""
            Call CheckListViewSetup("cyviTia.ListView.GetFirstSelectedField()")
            a_cyviTiaHandlingEvent = True

            If FieldENum = -1 Then Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")

            If FieldENum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Value passed to cyviTia.Listview.SelectedData(FieldEnum) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)

            s = lvwSelData(lvw:=a_lvwView, FieldENum:=FieldENum)
            a_cyviTiaHandlingEvent = False

            Return s

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            Return ""
        End Try
    End Function

    Public Function ClearSelection() As Boolean
        Try
            ' Only the closed check runs here, so ClearSelection still works after DeleteAtIndex
            ' or InsertAtIndex, when CheckListViewSetup would fail.
            If Not cyviTia.Setup.CheckClosed("cyviTia.Listview.ClearSelection", False) Then Return False
            Dim r As Boolean = True

            a_cyviTiaHandlingEvent = True
            Try
                If MyListview Is Nothing Then Throw New InvalidOperationException("cyviTia.ListView.ClearSelection -> There is no cyviTia.Listview.MyListview associated wth this cyviTiaSet.")
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
                Return False
            End Try
            MyListview.SelectedItems.Clear()
            a_cyviTiaHandlingEvent = False
            Return r
        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Selects and scrolls to the row of the current record and returns it, or Nothing when there
    ''' is no such row.
    ''' </summary>
    Public Function SetSelectionAtIndex(ByVal SelectionType As CyviTia.Selection_Type) As ListViewItem
        '   --- Sets the listview selection for a cyviTiaSet instance, given an cyviTiaSet instance pointer in all Listview instances
        Try
            Dim MylvwIndex As Integer
            Dim r As ListViewItem = Nothing

            Call CheckListViewSetup("cyviTia.ListView.SetSelectionAtIndex()")

            If cyviTia._Index > cyviTia.Count - 1 Then Throw New InvalidOperationException("cyviTia.ListView.SetSelectionAtIndex -> The cyviTia.Index is beyond the range of the cyviTiaSet")

            If SelectionType = CyviTia.Selection_Type.Single_Selection Then Call ClearSelection()
            ' This blocks lookups after cyviTia.Sort.Sort. A reload sets SortedidxMemSet back
            ' to False.
            If SortedidxMemSet Then Throw New InvalidOperationException("cyviTia.ListView.SetSelectionAtIndex() - Cannot be used after a cyviTia.Sort.Sort, because the keys do not align.")
            a_cyviTiaHandlingEvent = True

            If cyviTia.ListView.MyListview.Items.Count > 0 Then
                ' The search column is DbFields.Count, which is the index column only when every
                ' field got a column. lvwLoad skips fields with empty names.
                MylvwIndex = lvwFind(cyviTia.ListView.MyListview, cyviTia.Setup.FieldMap.DbFields.Count, cyviTia._Index.ToString, True, True)
                If MylvwIndex > -1 Then
                    MyListview.Items.Item(MylvwIndex).Selected = True
                    If MyListview.SelectedItems.Count > 0 Then
                        MyListview.SelectedItems(0).EnsureVisible()
                        r = MyListview.Items.Item(MylvwIndex)
                    End If
                End If
            End If
            a_cyviTiaHandlingEvent = False
            Return r

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            Return Nothing
        End Try
    End Function

    Public Function SetSelectionAtListViewIndex(ByVal ListViewIndex As Integer) As Integer
        Try
            Dim r As Integer = -1
            Call CheckListViewSetup("cyviTia.ListView.SetSelectionAtListViewIndex()")
            If SortedidxMemSet Then Throw New InvalidOperationException("cyviTia.ListView.SetSelectionAtListViewIndex() - Cannot be used after a cyviTia.Sort.Sort, because the keys do not align.")
            ' Count is the number of rows in the view, so the argument is a row position. GetIndex
            ' then moves _Index and DataRow to that row's record, and the record position is
            ' returned.
            If ListViewIndex < 0 Or ListViewIndex > Count - 1 Then Return -1
            a_cyviTiaHandlingEvent = True
            MyListview.Items(ListViewIndex).Selected = True
            Call GetIndex(ListViewIndex)
            r = cyviTia._Index
            a_cyviTiaHandlingEvent = False
            Return r

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function
    Public ReadOnly Property GetItemAtIndexSyncronized() As ListViewItem
        '   ---    Gets the listviewItem that coresponds to the real position field - cyviTia.Index

        Get
            Try
                Call CheckListViewSetup("cyviTia.ListView.GetItemAtIndexSyncronized()")
                If SortedidxMemSet Then Throw New InvalidOperationException("cyviTia.ListView.GetItemAtIndexSyncronized() - Cannot be used after a cyviTia.Sort.Sort, because the keys do not align.")

                a_cyviTiaHandlingEvent = True
                ' Uses _Index directly as a row position. This only matches while every record
                ' from 0 is shown in record order, so no skip field, key filter or user sort.
                Dim lvw As ListViewItem = MyListview.Items(cyviTia._Index)
                a_cyviTiaHandlingEvent = False
                Return lvw

            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
                Return Nothing
            End Try
        End Get
    End Property


    Public ReadOnly Property GetItemAtIndex() As ListViewItem

        '   --- get the listview at the real position field - cyviTia.Index

        Get
            Dim i As Integer
            Dim r As ListViewItem = Nothing
            Try
                Call CheckListViewSetup("cyviTia.ListView.GetItemAtIndex()")
                If SortedidxMemSet Then Throw New InvalidOperationException("cyviTia.ListView.GetItemAtIndex() - Cannot be used after a cyviTia.Sort.Sort, because the keys do not align.")
                a_cyviTiaHandlingEvent = True
                ' Searching the index column with ReturnListView False makes lvwFind look the
                ' record up in OriginalIndex. lvwLoad stored row positions there, so i can be used
                ' as a row position.
                i = lvwFind(MyListview, IndexColumn, cyviTia._Index.ToString, False, True)
                If i > -1 Then r = MyListview.Items(i)
                a_cyviTiaHandlingEvent = False
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
                Return Nothing
            End Try
            Return r
        End Get
    End Property

    Public Function GetIndex(ByVal ListViewRow As Integer) As Integer
        '   --- Gets the real cyviTia _Index field - given a listview visual row position

        Dim i As Integer = 0
        Try

            Call CheckListViewSetup("cyviTia.ListView.GetIndex()")
            If SortedidxMemSet Then Throw New InvalidOperationException("cyviTia.ListView.GetIndex() - Cannot be used after a cyviTia.Sort.Sort, because the keys do not align.")
            If ListViewRow < 0 Or ListViewRow > Count - 1 Then Return -1
            Try
                ' Moves the shared pointer and DataRow to the row's record. Errors here are
                ' swallowed and i is returned as far as it got.
                i = Val(MyListview.Items.Item(ListViewRow).SubItems(IndexColumn).Text)
                cyviTia._Index = i
                cyviTia.DataRow = cyviTia.DataHolder(cyviTia._Index)
            Catch
            End Try

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
        Return i
    End Function

    ''' <summary>
    ''' True when a row for the current _Index can be found through lvwFind and OriginalIndex.
    ''' </summary>
    Public Function CheckExists() As Boolean
        Try
            Dim r As Boolean = False
            Call CheckListViewSetup("cyviTia.ListView.CheckExists()")
            If SortedidxMemSet Then Throw New InvalidOperationException("cyviTia.ListView.CheckExists() - Cannot be used after a cyviTia.Sort.Sort, because the keys do not align.")
            a_cyviTiaHandlingEvent = True
            If lvwFind(MyListview, IndexColumn, cyviTia._Index.ToString, False, True) > -1 Then r = True
            a_cyviTiaHandlingEvent = False
            Return r
        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts rows in the view, not records in DataHolder. It returns -1 if the check or the read
    ''' fails.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        'reports on the number of visible rows in the listview
        Get
            Try

                Call CheckListViewSetup("cyviTia.ListView.Count()")
                Count = MyListview.Items.Count
                Return Count
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
                Return -1
            End Try
        End Get
    End Property


    '********************   Friend Functions

    Friend Sub lvwResize(ByVal sender As Object, ByVal e As ColumnWidthChangingEventArgs)
        Try
            a_cyviTiaHandlingEvent = True
            ' Dragging the index column is cancelled and its width restored. When ForbidResize is
            ' set, other columns snap back to their lvwSize entry, which matches the column only
            ' when no field was skipped for an empty name.
            If e.ColumnIndex = IndexColumn Then
                e.NewWidth = IndexWidth
                e.Cancel = True 'do NOT resize
            Else
                If Setup.ForbidResize Then
                    e.NewWidth = cyviTia.Setup.FieldMaps.lvwSize(e.ColumnIndex)
                    e.Cancel = True
                End If
            End If

            a_cyviTiaHandlingEvent = False
        Catch ex As Exception

            Call modUtils.cyviTiaException(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns -1 without searching when _Index is negative or not below OriginalIndex.Count. The
    ''' result therefore depends on the current record pointer as well as on the arguments.
    ''' </summary>
    Friend Function lvwFind(ByVal lvw As System.Windows.Forms.ListView, ByVal FieldENum As Integer, ByVal SearchString As String, ByVal ReturnListView As Boolean, ByVal IgnoreCase As Boolean) As Integer

        '   --- Given a listview, find a row, given a fieldenum and the supplied searchstring 
        '   --- Optionally, it may return the listview row position.
        '   --- If thea listview is bound to a idxMemset object - it may return the real cyviTia.Index 
        '   --- Can accomodate an AND condition depending on whether the Index is available on the listview for a record  
        '   --- in cases of a join of other multiple listview instances

        Try
            '   --- Find the listitem that has a matching
            '   --- srchdbfieldvalue in the fieldname programmed into srchcolumn
            '   --- This is an optimised search that holds the index of the last match in the listview.items collection
            lvwFind = -1
            Dim SwFound As Boolean
            Dim lvwX As ListViewItem
            Dim Startpoint, i As Integer
            If cyviTia._Index >= 0 Then
                '   --- search for a match in the other collections

                SwFound = False
                lvwX = Nothing
                Startpoint = 0

                If cyviTia._Index < OriginalIndex.Count And lvw.Items.Count > 0 Then
                    Do
                        ' This is a prefix match across all columns. Each hit is checked for an
                        ' exact match in column FieldENum, and the search continues after the row
                        ' that missed.
                        lvwX = lvw.FindItemWithText(SearchString, True, Startpoint)
                        If lvwX Is Nothing Then
                            Exit Do
                        End If
                        If SearchString = lvwX.SubItems(FieldENum).Text Then
                            SwFound = True
                            Exit Do
                        End If
                        Startpoint = lvwX.Index + 1
                        If Startpoint >= lvw.Items.Count Then Exit Do
                    Loop Until SwFound = True
                    ' With IgnoreCase True and no exact match, a full scan compares
                    ' upper-cased text, so "abc" finds "ABC". With IgnoreCase False only the
                    ' exact loop above counts.
                    If SwFound = False And IgnoreCase = True Then
                        For i = 0 To lvw.Items.Count - 1
                            If lvw.Items(i).SubItems(FieldENum).Text.ToUpper = SearchString.ToUpper Then
                                lvwX = lvw.Items(i)
                                SwFound = True
                                Exit For
                            End If
                        Next
                    End If

                    ' Example with ReturnListView False: the match's index column reads "7", so
                    ' OriginalIndex(7) is returned, which after lvwLoad is that record's row. With
                    ' ReturnListView True the row position is returned directly.
                    If SwFound Then
                        If ReturnListView = False Then
                            lvwFind = Val(lvwX.SubItems(IndexColumn).Text)
                            lvwFind = OriginalIndex.Item(lvwFind)
                        Else
                            lvwFind = lvwX.Index
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty string unless exactly one row is selected. FieldENum is used as a column
    ''' position.
    ''' </summary>
    Friend Function lvwSelData(ByRef lvw As ListView, ByVal FieldENum As Integer) As String
        '   --- Return a data field for a selected listview row, given an enum that supplies the listview subitem number

        lvwSelData = ""
        Try

            Dim lvwX As ListViewItem
            With lvw.SelectedItems
                If .Count <> 1 Then Exit Function
                lvwX = .Item(0)
            End With

            Return lvwX.SubItems(FieldENum).Text

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
        End Try
    End Function

    Friend Function lvwToidxMem(ByRef lvw As ListView) As Integer


        Try
            Dim i, f As Integer
            Dim lvwX As ListViewItem
            Dim DataItem As a_cyviTiaSet
            '   --- Populate a new cyviTiaSet
            '   --- This will return all the listview records even if the underlying command returned more
            '   --- The cyviTiaSet record will be limited by the underlying command returned records count

            cyviTia.DataHolder = New a_cyviTiaSet
            cyviTia.DataUpdated = New a_cyviTiaSet

            ' Each row becomes one record of text fields, including the index column as its last
            ' field. Formatting applied at load time stays in the text.
            For i = 0 To lvw.Items.Count - 1
                DataItem = New a_cyviTiaSet 'stores the formatted field list
                lvwX = lvw.Items(i)
                For f = 0 To lvwX.SubItems.Count - 1
                    DataItem.Add(lvwX.SubItems(f).Text)
                Next
                cyviTia.DataHolder.Add(DataItem)
                ' DataUpdated gets one Nothing entry per record, so it stays as long as
                ' DataHolder.
                cyviTia.DataUpdated.Add(Nothing)
            Next
            ' The function returns the new record count, which is also stored as the parent's
            ' _Count.
            lvwToidxMem = cyviTia.DataHolder.Count
            cyviTia._Count = cyviTia.DataHolder.Count

        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Returns the number of rows shown, or -1 after a cancel, a Kill, an overlapping load or a
    ''' failure. _Index is left on the first shown record, or -1 if no record was shown. A
    ''' StartIndex above 0 appends a page.
    ''' </summary>
    Friend Function lvwLoad(Optional ByVal FieldEnumKey As Integer = -1, Optional ByVal KeyString As String = "", Optional ByVal StartIndex As Integer = 0, Optional ByVal MaxCount As Integer = 0) As Integer

        '   --- This is the core routine that loads rows into the listview
        '   --- Supports the display of a filtered idxMemset

        Dim i, ReturnIndex, RowCount, RowPos, PBInc As Integer
        Dim lvw As System.Windows.Forms.ListView
        Dim v As Boolean

        ' A cancel request left over from before is cleared here and the load continues, so only a
        ' request raised during this load, which is checked every 500 records, stops it.
        If Setup.CancelRequest Then
            Setup.CancelRequest = False
            lvwLoad = -1
            EnableContext()
        End If
        Setup.CancelRequest = False

        lvw = MyListview

        Try

            If Threading.Thread.VolatileRead(Kill) = 1 Then   'form is closing
                AbortLoad = True
                lvwLoad = -1
                EnableContext()
                IsLoading = False
                Exit Function
            End If

            ' A second call while a load runs returns -1 and sets AbortLoad, which makes the
            ' running load stop at its next record. It also clears IsLoading.
            If IsLoading Then
                AbortLoad = True
                lvwLoad = -1
                EnableContext()
                IsLoading = False
                Exit Function
            End If

            IsLoading = True

            If StartIndex = 0 Then
                ' Without the user's sorter the rows stay in DataHolder order while they are
                ' added, which keeps the positions stored in OriginalIndex correct.
                lvw.ListViewItemSorter = Nothing   'Detaches any previous user specific sort on the listview 
                OriginalIndex = New a_cyviTiaSet
            End If

            lvw.View = View.Details

            If StartIndex = 0 Then

                If lvw.Items.Count > 0 Then
                    Try
                        lvw.Items.Clear()
                    Catch ex As Exception

                    Finally

                    End Try
                End If

                '    --- Create a listview column for each user input mapping field
                If lvw.Columns.Count = 0 Then
                    ' Columns are built only when the view has none, so later loads keep the
                    ' user's column widths. Use ClearListView(True) to rebuild them.
                    For i = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1

                        Dim sf As String = cyviTia.Setup.FieldMap.DbFields.Item(i)
                        If Threading.Thread.VolatileRead(Kill) = 1 Then   'the form is closing
                            AbortLoad = True
                            lvwLoad = -1
                            EnableContext()
                            IsLoading = False
                            Exit Function
                        End If
                        Dim lvwsz As Integer = Val(cyviTia.Setup.FieldMaps.lvwSize.Item(i))
                        ' Fields with an empty name get no column, which shifts every later column
                        ' one position to the left of its field number.
                        If sf <> "" Then
                            Dim clh As New _TypedListViewColumnHeader 'a Listview column header class extender
                            If (cyviTia.Setup.FieldMaps.lvwAlias(i) <> "") Then
                                clh.Text = cyviTia.Setup.FieldMaps.lvwAlias(i)
                            Else
                                clh.Text = sf
                            End If
                            clh.TextAlign = HorizontalAlignment.Left
                            clh.Width = lvwsz
                            lvw.Columns.Add(clh)
                        End If
                    Next i

                    'add Idx column
                    Dim IndexHeader As New _TypedListViewColumnHeader
                    IndexHeader.Text = "cyviTia_Listview_Index"
                    IndexHeader.TextAlign = HorizontalAlignment.Left
                    IndexHeader.Width = cyviTia.ListView.IndexWidth
                    lvw.Columns.Add(IndexHeader)
                End If

                'identify and store the pointer to the cyviTia.index column - must always be last
                IndexColumn = lvw.Columns.Count - 1
            End If

            RowCount = cyviTia.DataHolder.Count
            RowPos = RowCount

            '   --- Apply Max limits for display here
            If cyviTia.ListView.Setup.MaxRecords > 0 And cyviTia.ListView.Setup.MaxRecords < cyviTia.DataHolder.Count Then
                RowCount = cyviTia.ListView.Setup.MaxRecords + 1
                RowPos = RowCount
            End If


            '   --   --- Modify the Max limits if the skipfield criterion is applied
            If cyviTia.ListView.Setup.SkipFieldIsBlank <> -1 Then
                ' Counts the records whose skip field is not blank, only to size the progress bar.
                ' The loop below still visits RowPos records.
                Dim NewMaxRecords As Integer = 0
                Dim j As Integer
                For j = 0 To RowCount - 1   'cycle through to skip the blanks
                    If Threading.Thread.VolatileRead(Kill) = 1 Then   'the form is closing
                        AbortLoad = True
                        lvwLoad = -1
                        EnableContext()
                        IsLoading = False
                        Exit Function
                    End If
                    ' cyviTia(...) is read after _Index and DataRow point at row j. The loading
                    ' loop resets both for every record.
                    cyviTia._Index = j
                    cyviTia.DataRow = cyviTia.DataHolder.Item(j)
                    If cyviTia(cyviTia.ListView.Setup.SkipFieldIsBlank) <> "" Then NewMaxRecords += 1
                Next
                RowCount = NewMaxRecords 'will be the unfiltered field count of displayed records
            End If

            '   --- Initialize progressbar
            PBInc = 0 'if not busy, default the progress bar to 0
            If cyviTia.Progress.ProgressForm IsNot Nothing Then
                ' pbSetup returns the step size. The bar is updated each time that many rows have
                ' been loaded, and a step of 0 turns the updates off.
                PBInc = cyviTia.IO.pbSetup(RowCount - 1)
            End If

            '   --- Load the listview
            ReturnIndex = -1
            Dim LoadedRows As Integer = 0
            ' Without MaxCount the loop runs to RowPos, the MaxRecords limit, whatever the
            ' skip-field count in RowCount.
            Dim EndCount As Integer = RowPos
            If MaxCount > 0 Then
                ' Example: StartIndex 200 with MaxCount 50 loads records 200 to 249. The last
                ' page stops at DataHolder.Count. Without MaxCount the loop runs from
                ' StartIndex to RowPos.
                EndCount = Math.Min(StartIndex + MaxCount, cyviTia.DataHolder.Count)
            End If
            ' A new buffer is started, so rows buffered earlier by AddFromidxMem and not yet shown
            ' are dropped.
            lvwItems = New List(Of ListViewItem)
            For i = StartIndex To EndCount - 1                 'fetch what was requested
                If AbortLoad = True Then
                    AbortLoad = False
                    Exit For
                End If

                If Threading.Thread.VolatileRead(Kill) = 1 Then   'the form is closing
                    AbortLoad = True
                    lvwLoad = -1
                    EnableContext()
                    IsLoading = False
                    Exit Function
                End If

                cyviTia._Index = i            'marries to the file's record pointer
                cyviTia.DataRow = cyviTia.DataHolder.Item(i)

                '   --- Add the cyviTia pointer column and extend the columns
                OriginalIndex.Add(-1)

                '   --- Support listview SkipField feature
                v = False
                If cyviTia.ListView.Setup.SkipFieldIsBlank <> -1 Then
                    If cyviTia(cyviTia.ListView.Setup.SkipFieldIsBlank) = "" Then v = True
                End If
                '   --- Support listview KeyValue feature
                If FieldEnumKey <> -1 And KeyString <> "" Then
                    If cyviTia(FieldEnumKey) <> KeyString Then v = True
                End If

                ' v is True for records that are not shown: a blank skip field or a key mismatch.
                ' Their OriginalIndex entry stays -1.
                If Not v Then
                    ' The first record shown becomes the current record after the load.
                    If ReturnIndex = -1 Then ReturnIndex = cyviTia._Index
                    LoadedRows += 1
                    If PBInc > 0 Then
                        If LoadedRows Mod PBInc = 0 Then cyviTia.IO.PbUpdate(LoadedRows, RowCount - 1, False)
                    End If

                    If cyviTia.DataRow.Count > 0 Then
                        If Threading.Thread.VolatileRead(Kill) = 1 Then   'the form is closing
                            AbortLoad = True
                            lvwLoad = -1
                            EnableContext()
                            IsLoading = False
                            Exit Function
                        End If
                        If lvwLoadSingleRow() = -1 Then    'adds a single row into the listview
                            EnableContext()
                            lvwLoad = -1
                            cyviTia._Index = ReturnIndex
                            EnableContext()
                            IsLoading = False
                            Exit Function
                        End If
                    End If
                    ' The row position counts rows already in the view plus buffered rows.
                    ' Example: a page appended to 50 existing rows gives its first shown record 50
                    ' + 1 - 1 = 50.
                    OriginalIndex.Item(i) = MyListview.Items.Count + lvwItems.Count - 1
                End If

                ' One repaint when i reaches 40, while the new rows are still only buffered. A
                ' page that starts above 40 never reaches it.
                If i = 40 Then lvw.Refresh()

                ' Checked at i = 0, 500, 1000 and so on. On a cancel the rows already in the view
                ' are cleared and the buffered rows are never added.
                If i Mod 500 = 0 Then     'check if a cancel command has been issued once in 500 loads
                    If Setup.CancelRequest Then
                        Setup.CancelRequest = False
                        lvwLoad = -1
                        lvw.Items.Clear()
                        EnableContext()
                        IsLoading = False
                        Exit Function
                    End If
                End If

            Next



            If Threading.Thread.VolatileRead(Kill) = 1 Then   'the form is closing
                AbortLoad = True
                lvwLoad = -1
                EnableContext()
                IsLoading = False
                Exit Function
            End If

            ' All buffered rows are added in one batch, and the buffer is released so that
            ' AddFromidxMemDisplay does not add them again.
            MyListview.Items.AddRange(lvwItems.ToArray)
            lvwItems = Nothing

            If PBInc > 0 Then
                ' The bar is completed and MaxRecords reset to 0 only when a progress form was
                ' used. Without one, MaxRecords stays in force for later loads.
                Call cyviTia.IO.PbUpdate(RowCount - 1, RowCount - 1, True)
                '    --- force completion date to end of next operation
                cyviTia.ListView.Setup.MaxRecords = 0
            End If

            cyviTia._Index = ReturnIndex
            lvwLoad = LoadedRows
            EnableContext()
            IsLoading = False

        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                '   --- for the debugger
                cyviTia.Debug.Exception = ex
                Throw New System.InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            EnableContext()
            lvwLoad = -1
            IsLoading = False
        End Try

    End Function

    ''' <summary>
    ''' Enables the context menu only while the view has rows. Reading the ContextMenu property
    ''' disables it first, and Enabled is then set here.
    ''' </summary>
    Private Sub EnableContext()
        Try

            If _ContextMenu IsNot Nothing Then
                If a_lvwView.Items.Count = 0 Then
                    Me.ContextMenu.Enabled = False
                Else
                    ContextMenu.Enabled = True
                End If
            End If
        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one ListViewItem from DataRow, with each field formatted and the current _Index added
    ''' as the last column, and appends it to lvwItems. It returns 0 whether the row was buffered or
    ''' a Kill stopped it early. Only an exception in debug mode returns -1.
    ''' </summary>
    Friend Function lvwLoadSingleRow() As Integer

        Dim lvwx As ListViewItem = Nothing
        Dim AppendItem As Boolean = False
        Try
            Dim ResultCount As Integer
            Dim displayData As String
            Dim DataType As CyviTia.DataType
            '   --- Add the FORMATTED mapped fields 
            For ResultCount = 0 To cyviTia.DataRow.Count - 1
                displayData = CStr(cyviTia.DataRow.Item(ResultCount))

                '   --   --- Feature for formatting output at lvw display, also trims output removing float to integer based types
                If cyviTia.Setup.FieldMaps.FieldStringFormat(ResultCount) <> "" Then
                    ' A field-level override type wins. UseFieldMap falls back to the type stored
                    ' in the field map.
                    DataType = cyviTia.Setup.FieldMaps.FieldOverrideType.Item(ResultCount)

                    If DataType = cyviTia.DataType.UseFieldMap Then
                        DataType = cyviTia.Setup.FieldMaps.DataType.Item(ResultCount)
                    End If
                    Select Case DataType
                        Case cyviTia.DataType.UsesDouble, cyviTia.DataType.UsesNumeric, cyviTia.DataType.UsesDecimal
                            Dim NewReal As Double
                            If Double.TryParse(displayData, NewReal) Then
                                ' Example: "3.14159" with format "0.00" shows as "3.14" under a
                                ' culture that uses a decimal point. Text that does not parse is
                                ' shown unchanged.
                                displayData = NewReal.ToString(cyviTia.Setup.FieldMaps.FieldStringFormat.Item(ResultCount))
                            End If
                        Case cyviTia.DataType.UsesBoolean
                            Dim NewReal As Boolean
                            If Boolean.TryParse(displayData, NewReal) Then
                                ' Booleans ignore the format string and show the normal True or
                                ' False text.
                                displayData = NewReal.ToString()
                            End If
                        Case cyviTia.DataType.UsesByte
                            Dim NewReal As Byte
                            If Byte.TryParse(displayData, NewReal) Then
                                displayData = NewReal.ToString(cyviTia.Setup.FieldMaps.FieldStringFormat.Item(ResultCount))
                            End If
                        Case cyviTia.DataType.UsesSingle
                            Dim NewReal As Single
                            If Single.TryParse(displayData, NewReal) Then
                                displayData = NewReal.ToString(cyviTia.Setup.FieldMaps.FieldStringFormat.Item(ResultCount))
                            End If
                        Case cyviTia.DataType.UsesShort
                            Dim NewReal As Short
                            If Short.TryParse(displayData, NewReal) Then
                                displayData = NewReal.ToString(cyviTia.Setup.FieldMaps.FieldStringFormat.Item(ResultCount))
                            End If
                        Case cyviTia.DataType.UsesLong
                            Dim NewReal As Long
                            If Long.TryParse(displayData, NewReal) Then
                                displayData = NewReal.ToString(cyviTia.Setup.FieldMaps.FieldStringFormat.Item(ResultCount))
                            End If
                        Case cyviTia.DataType.UsesDate, cyviTia.DataType.UsesDateTime, cyviTia.DataType.UsesDateOptional
                            If displayData <> "" Then
                                Dim NewReal As Date
                                If Date.TryParse(displayData, NewReal) Then
                                    displayData = NewReal.ToString(cyviTia.Setup.FieldMaps.FieldStringFormat.Item(ResultCount))
                                End If
                            End If
                    End Select

                End If

                ' The first field becomes the item text and later fields become subitems. If
                ' DataRow is empty, lvwx stays Nothing and adding the index column throws.
                If AppendItem = False Then 'first item
                    If displayData <> "" Then
                        lvwx = New ListViewItem(displayData)
                    Else
                        lvwx = New ListViewItem("")
                    End If
                Else
                    If displayData <> "" Then
                        lvwx.SubItems.Add(displayData)
                    Else
                        lvwx.SubItems.Add("")
                    End If
                End If
                If Threading.Thread.VolatileRead(Kill) = 1 Then   'the form is closing
                    IsLoading = False
                    Exit Function
                End If
                ' Lets the form process events, and possibly start an overlapping load, after
                ' every field, which lvwLoad detects through IsLoading.
                If LoadDoEvents Then Windows.Forms.Application.DoEvents()
                AppendItem = True
            Next

            '   --- Add the cyviTia pointer column and extend the columns
            lvwx.SubItems.Add(cyviTia._Index.ToString)

            '   --- MyGrid the appended record
            If Threading.Thread.VolatileRead(Kill) = 1 Then   'the form is closing
                IsLoading = False
                Exit Function
            End If

            ' The index column is always the last subitem, one past the data fields, which matches
            ' IndexColumn as long as every field got a column.
            lvwItems.Add(lvwx)
            If Threading.Thread.VolatileRead(Kill) = 1 Then   'the form is closing
                IsLoading = False
                Exit Function
            End If

        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Call modUtils.cyviTiaException(ex, "")
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Preconditions for most public members: MyListview is set, cyviTia.Setup.Close() has run,
    ''' and no DeleteAtIndex or InsertAtIndex has happened since the last reload. Each failed
    ''' check throws into the Catch below, which passes the exception to
    ''' modUtils.cyviTiaException.
    ''' </summary>
    Friend Sub CheckListViewSetup(ByVal SubRoutine As String, Optional ByVal ResetSelectionIndex As Boolean = True)
        Try
            If MyListview Is Nothing Then
                Throw New InvalidOperationException(SubRoutine & " -> Listview not initialized. Use ""cyviTia.ListView.MyListview = YourListView"" to set it up.")
            End If
            If Not cyviTia.Setup.cyviTiaClosed Then
                Throw New InvalidOperationException("cyviTia.Setup.Close() must be invoked before executing: -> " & SubRoutine)

            End If
            ' DeleteListView stays set until a load or clear resets it, so every checked member
            ' fails until the views are reloaded.
            If cyviTia.Setup.DeleteListView Then
                Throw New InvalidOperationException(SubRoutine & ": DeleteAtIndex or InsertAtIndex function caused data out of sync conditions. Reload all Listviews associated with the cyviTiaSet. ")
            End If
            ' Resetting the cursor to 0 restarts a GetSelectedIndexes walk, so GetSelectedIndexes
            ' and GetSelectedPosition pass False to keep it.
            If ResetSelectionIndex Then SelectionIndex = 0
        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
        End Try
    End Sub

End Class
