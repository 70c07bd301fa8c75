''' <summary>
''' The read and write limits of one data source (DatabaseSource.Reader, also reached as Options
''' and Control): whether its first row holds field names, the most records to read or write,
''' the key column whose empty value keeps a record out of the file, and the flag that cancels a
''' long read.
''' </summary>
Public NotInheritable Class FlagCursor

    Private _owner As Table

    Friend Headerless As Boolean = False
    Friend RecordLimit As Integer = 0
    Friend MaxRows As Integer = 0
    Friend KeyColumn As Integer = -1
    ''' <summary>When set, a database table is dropped and created again before it is written.</summary>
    Friend Recreate As Boolean = True
    Private _cancelled As Boolean = False

    Friend Sub New(ByVal owner As Table)
        _owner = owner
    End Sub

    ''' <summary>When set, a database write adds to the table instead of replacing it.</summary>
    Friend Append As Boolean = False
    ''' <summary>When set, only fields whose names start with it are written to a database.</summary>
    Friend FieldPrefix As String = String.Empty

    Public Function AppendMode() As Boolean
        Return Append
    End Function

    Public Function GetFieldPrefix() As String
        Return FieldPrefix
    End Function

    Public Function IsHeaderless() As Boolean
        Return Headerless
    End Function

    Public Function GetRecordLimit() As Integer
        Return RecordLimit
    End Function

    Public Function GetMaxRows() As Integer
        Return MaxRows
    End Function

    Public Function GetKeyColumn() As Integer
        Return KeyColumn
    End Function

    Public Function IsCancelled() As Boolean
        Return _cancelled
    End Function

    Public Sub SetCancelled(ByVal value As Boolean)
        _cancelled = value
    End Sub

End Class
