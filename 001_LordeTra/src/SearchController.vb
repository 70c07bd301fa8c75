''' <summary>
''' The key descriptor of a table (Table.Cursors). SortKeyBuilder.ExportColumns copies the sort
''' columns and their types here, a build of the keys marks them current, and a change to the
''' records marks them out of date. The look-ups find a record by its key through DataTransfer's
''' seek methods, which read the keys the sorter built.
''' </summary>
Public NotInheritable Class SearchController

    Private _owner As Table

    ''' <summary>The field index of each key column, in key order.</summary>
    Friend KeyColumnList As ObjectList
    ''' <summary>The FieldType of each key column, in key order.</summary>
    Friend KeyTypeList As ObjectList
    ''' <summary>Set when the records changed after the keys were built; a seek then fails.</summary>
    Friend IndexDirty As Boolean = False
    ''' <summary>Set by RowEditor after each change to the number of records.</summary>
    Friend IsIndexCountCurrent As Boolean = False

    Friend Sub New(ByVal owner As Table)
        _owner = owner
    End Sub

    Friend ReadOnly Property KeyColumns() As ObjectList
        Get
            Return KeyColumnList
        End Get
    End Property

    Friend ReadOnly Property KeyTypes() As ObjectList
        Get
            Return KeyTypeList
        End Get
    End Property

    ''' <summary>
    ''' Selects the first record whose key column holds the value; False, with record 0 selected,
    ''' when there is none.
    ''' </summary>
    Public Function Find(ByVal key As String) As Boolean
        Return _owner.Storage.SeekFixedWidthRecord(key)
    End Function

    ''' <summary>Selects the next record with the same key after a Find or FindNext.</summary>
    Public Function FindNext(ByVal key As String) As Boolean
        Dim keep As Boolean = _owner.Storage.KeepMatchIndex
        _owner.Storage.KeepMatchIndex = True
        Try
            Return _owner.Storage.SeekFixedWidthRecord(key)
        Finally
            _owner.Storage.KeepMatchIndex = keep
        End Try
    End Function

    Public Function FindFirst(ByVal key As String) As Boolean
        Return Find(key)
    End Function

    Public Function Contains(ByVal key As String) As Boolean
        Return Find(key)
    End Function

    Public Function SearchNext_StringMatch(ByVal key As String) As Boolean
        Return FindNext(key)
    End Function

    ''' <summary>Like Find, but selects the match as the table's alternate record.</summary>
    Public Function FindAlt(ByVal key As String) As Boolean
        Return _owner.Storage.SeekFixedWidthRecordByIndex(key)
    End Function

    Public Function FindNextAlt(ByVal key As String) As Boolean
        Dim keep As Boolean = _owner.Storage.KeepKeyMatchIndex
        _owner.Storage.KeepKeyMatchIndex = True
        Try
            Return _owner.Storage.SeekFixedWidthRecordByIndex(key)
        Finally
            _owner.Storage.KeepKeyMatchIndex = keep
        End Try
    End Function

    Public Sub ResetAlt()
        _owner.Storage.KeyMatchIndex = 0
    End Sub

    Friend Property NeedsSort() As Boolean
        Get
            Return IndexDirty
        End Get
        Set(ByVal value As Boolean)
            IndexDirty = value
        End Set
    End Property

    ''' <summary>The key columns; Nothing until the sorter has built keys for this table.</summary>
    Friend ReadOnly Property Current() As ObjectList
        Get
            Return KeyColumnList
        End Get
    End Property

    Public Function Seek(ByVal key As String) As Boolean
        Return Find(key)
    End Function

    Public Function Locate(ByVal key As String) As Boolean
        Return Find(key)
    End Function

    Public Function mGetlinkType(ByVal key As String) As Boolean
        Return Find(key)
    End Function

    ''' <summary>Starts the next look-up at the first record of a key again.</summary>
    Public Sub Reset()
        _owner.Storage.MatchIndex = 0
        _owner.Storage.HasMatch = False
    End Sub

    Public Sub ResetSearch()
        Reset()
    End Sub

    Public Sub MoveFirst()
        Reset()
    End Sub

    Public Sub Current_Index_Reset()
        Reset()
    End Sub

End Class
