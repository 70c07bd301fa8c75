' Holds the settings that say where one table's data lives and how it is read: the schema kind, a
' folder and file name or a single source file, credentials, table name, and flags for load,
' dirty, busy and storage options. Most members are getter and setter overloads sharing one name,
' each wrapped in a Try that logs failures; the alias region forwards other names to them. Setting
' the state also locks or unlocks the shared Tracker. AssignPath and the SourceFile setter each
' clear the other's location. TableExists uses the owner's schema, file info and storage
' connection to check whether the backing file or database table exists.
Option Explicit On

Public NotInheritable Class DatabaseSource

#Region "Variables"

    ''' <summary>
    ''' Built from the owner in the constructor and returned unchanged by both Options and Control,
    ''' so all three names reach one shared instance.
    ''' </summary>
    Public Reader As FlagCursor
    ''' <summary>
    ''' Its _isLocked flag is written by the State setter on every state change.
    ''' </summary>
    Public Tracker As ColumnState

    ''' <summary>
    ''' The owning table; Connection and TableExists reach its Storage, Schema, FileInfo and
    ''' ErrorHandler through this reference.
    ''' </summary>
    Private _owner As Table

    Protected _state As Table.SchemaKind = Table.SchemaKind.None
    Protected _lastState As Table.SchemaKind = Table.SchemaKind.None
    ''' <summary>
    ''' The folder and file name are filled by AssignPath and cleared by a non-empty SourceFile;
    ''' TableExists joins them into a path.
    ''' </summary>
    Protected _folder As String
    Protected _tableName As String
    Protected _fileName As String
    Protected _userName As String
    Protected _password As String
    Protected _dataSource As String
    ''' <summary>
    ''' A single source path kept apart from folder plus file name: setting either way of locating
    ''' the data clears the other.
    ''' </summary>
    Protected _sourceFile As String
    ''' <summary>
    ''' Besides Loaded, this flag is also read and written as the compressed flag by IsCompressed
    ''' and SetCompressed.
    ''' </summary>
    Protected _isLoaded As Boolean = False
    Protected _isDirty As Boolean = False

    ''' <summary>
    ''' Friend so other classes in the assembly can set it directly; IsReadable reports its
    ''' negation.
    ''' </summary>
    Friend _isBusy As Boolean = False
    Friend _pendingMessage As String
    Protected _isActive As Boolean = False

#End Region

#Region "Constructor"

    ''' <summary>
    ''' If the FlagCursor or ColumnState constructor throws, the error is only logged and _owner
    ''' stays Nothing; later owner-based calls such as Connection then log their own failure and
    ''' return Nothing.
    ''' </summary>
    Friend Sub New(ByVal owner As Table)
        Try
            _state = Table.SchemaKind.None
            ' The folder starts as an empty string rather than Nothing, so Folder() returns ""
            ' before any path is assigned, while file name, table name and credentials start as
            ' Nothing.
            _folder = New String(String.Empty)
            Reader = New FlagCursor(owner)
            Tracker = New ColumnState(owner)
            _owner = owner
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Sub

#End Region

#Region "Accessors"

#Region "misc."

    ''' <summary>
    ''' Accessors use a Function and Sub overload pair instead of a property; if the Try fails, the
    ''' function ends without a Return and yields its type's default, here False.
    ''' </summary>
    Public Function Active() As Boolean
        Try
            Return _isActive
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Function

    Public Sub Active(ByVal value As Boolean)
        Try
            _isActive = value
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Sub

#End Region

#Region "Menu"

    Public Function Busy() As Boolean
        Try
            Return _isBusy
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Function

    Public Sub Busy(ByVal value As Boolean)
        Try
            _isBusy = value
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Sub

    Public Function State() As Table.SchemaKind
        Try
            Return _state
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' The lock is set first so that every kind not named below leaves the tracker locked. Example:
    ''' CsvFile or None ends with _isLocked True, while Database and DatabaseFile end with it False.
    ''' </summary>
    Public Sub State(ByVal value As Table.SchemaKind)
        Try
            _state = value
            Tracker._isLocked = True

            Select Case value
                Case Table.SchemaKind.Database

                    Tracker._isLocked = False

                Case Table.SchemaKind.DatabaseFile

                    Tracker._isLocked = False

            End Select

        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Sub

#End Region

#Region "Connection"

    ''' <summary>
    ''' Hands back the owner's storage connection as it is, without opening it; callers that open it
    ''' also own closing it.
    ''' </summary>
    Public Function Connection() As OleDb.OleDbConnection
        Dim result As OleDb.OleDbConnection = Nothing

        Try
            result = _owner.Storage.Connection

        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try

        Return result
    End Function

#End Region

#Region "Path"

    Public Function Folder() As String
        Dim result As String = String.Empty

        Try
            result = _folder
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try

        Return result
    End Function

    Public Sub Folder(ByVal value As String)
        Try
            _folder = value
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally

        End Try
    End Sub

    Public Function FileName() As String
        Dim result As String = String.Empty

        Try
            result = _fileName
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Example: "C:\data\sales.mdb" gives _fileName "sales.mdb" and _folder "C:\data". A bare
    ''' "sales.mdb" has no directory, so _folder keeps its previous value. An empty or Nothing path
    ''' compares equal to String.Empty in VB, so only _fileName is cleared.
    ''' </summary>
    Public Sub AssignPath(ByVal fullPath As String)

        Try

            If fullPath <> String.Empty Then

                _fileName = System.IO.Path.GetFileName(fullPath)
                Dim directory As String = System.IO.Path.GetDirectoryName(fullPath)
                If directory <> String.Empty Then
                    _folder = directory
                End If

                ' Clearing the source file here means the folder and file name become the only
                ' location in effect.
                _sourceFile = String.Empty

            Else
                _fileName = String.Empty
            End If

        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally

        End Try

    End Sub

#End Region

#Region "Report"

    Public Function UserName() As String
        Dim result As String = String.Empty

        Try
            result = _userName
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try

        Return result
    End Function

    Public Sub UserName(ByVal value As String)
        Try
            _userName = value
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally

        End Try
    End Sub

    Public Function Password() As String
        Dim result As String = String.Empty

        Try
            result = _password
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try

        Return result
    End Function

    Public Sub Password(ByVal value As String)
        Try
            _password = value
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally

        End Try
    End Sub

    Public Function DataSource() As String
        Dim result As String = String.Empty

        Try
            result = _dataSource
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try

        Return result
    End Function

    Public Sub DataSource(ByVal value As String)
        Try
            _dataSource = value
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally

        End Try
    End Sub

#End Region

#Region "Table"

    Public Function TableName() As String
        Dim result As String = String.Empty

        Try
            result = _tableName
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try

        Return result
    End Function

    Public Sub TableName(ByVal value As String)
        Try
            _tableName = value
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally

        End Try
    End Sub

#End Region

#Region "File System"

    Public Function SourceFile() As String
        Dim result As String = String.Empty

        Try
            result = _sourceFile
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Only a non-empty value clears the folder and file name; storing an empty source file leaves
    ''' them as they were.
    ''' </summary>
    Public Sub SourceFile(ByVal value As String)

        Try
            _sourceFile = value

            If value <> String.Empty Then
                _folder = String.Empty
                _fileName = String.Empty
            End If

        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally

        End Try

    End Sub

#End Region

#Region "Sampling"

    ''' <summary>
    ''' Loaded is the same flag that IsCompressed and SetCompressed read and write.
    ''' </summary>
    Public Function Loaded() As Boolean
        Try
            Return _isLoaded
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Function

    Public Sub Loaded(ByVal value As Boolean)
        Try
            _isLoaded = value
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Sub

#End Region

#Region "Presorting"

    Public Function Dirty() As Boolean
        Try
            Return _isDirty
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Function

    Public Sub Dirty(ByVal value As Boolean)
        Try
            _isDirty = value
        Catch ex As System.Exception
            ErrorLogger.Log(ex, String.Empty)
        Finally
        End Try
    End Sub

#End Region

#End Region

#Region "Other names"

    ' The files name these accessors in their own words; each hands on to the accessor above that
    ' does the work.

    Public Function GetKind() As Table.SchemaKind
        Return State()
    End Function

    Public Function GetSchemaKind() As Table.SchemaKind
        Return State()
    End Function

    Public Sub SetKind(ByVal value As Table.SchemaKind)
        ' Goes through the full State setter, so the tracker lock is updated as well.
        State(value)
    End Sub

    Public Sub WsDefGet(ByVal value As Table.SchemaKind)
        ' Despite its name, this sets the state, including the tracker lock.
        State(value)
    End Sub

    Public Function GetFolder() As String
        Return Folder()
    End Function

    Public Function GetDirectory() As String
        Return Folder()
    End Function

    Public Function GetFileName() As String
        Return FileName()
    End Function

    Public Function GetTableName() As String
        Return TableName()
    End Function

    Public Sub SetTableName(ByVal value As String)
        TableName(value)
    End Sub

    Public Function GetSource() As String
        Return DataSource()
    End Function

    Public Function FileExists() As Boolean
        ' Runs the full TableExists check, which can open a database connection or throw,
        ' depending on the error handler.
        Return TableExists()
    End Function

    ''' <summary>Read and write limits of this source (record limits, cancel flag, key column).</summary>
    Public ReadOnly Property Options() As FlagCursor
        Get
            Return Reader
        End Get
    End Property

    Public ReadOnly Property Control() As FlagCursor
        Get
            ' Returns the same Reader instance as Options.
            Return Reader
        End Get
    End Property

#End Region

#Region "Storage options"

    ''' <summary>
    ''' These storage options are Friend fields that other classes assign directly; this class
    ''' offers mostly read accessors for them.
    ''' </summary>
    Friend _isEncoded As Boolean = False
    Friend _firstRowValues As Boolean = False
    Friend _connectionString As String = String.Empty
    Friend _selectPrefix As String = String.Empty
    Friend _filterClause As String = String.Empty
    Friend _padFields As Boolean = False
    Friend _isDistinct As Boolean = False
    Friend DefaultDateText As String = String.Empty

    ''' <summary>
    ''' A compressed source is a gzip stream; several tables can share one such file. The flag is
    ''' Loaded, which Table.AttachParent sets before it reads such a file.
    ''' </summary>
    Public Function IsCompressed() As Boolean
        Return Loaded()
    End Function

    Public Sub SetCompressed(ByVal value As Boolean)
        Loaded(value)
    End Sub

    ''' <summary>A sheet of a file that holds several tables is stored compressed.</summary>
    Public Sub SetIsWorksheet(ByVal value As Boolean)
        SetCompressed(value)
    End Sub

    ''' <summary>Each value is stored encrypted by TextCodec; only a compressed source can be.</summary>
    Public Function IsEncoded() As Boolean
        Return _isEncoded
    End Function

    ''' <summary>When set, the header row must name every field of the schema.</summary>
    Public Sub SetFirstRowValues(ByVal value As Boolean)
        _firstRowValues = value
    End Sub

    ''' <summary>Fields missing from the header row are left empty instead of failing the read.</summary>
    Public ReadOnly Property IgnoreMissing() As Boolean
        Get
            ' Inverse of _firstRowValues: with the default False, missing header fields are
            ' tolerated, and SetFirstRowValues(True) makes them required.
            Return Not _firstRowValues
        End Get
    End Property

    Public Function PadFields() As Boolean
        Return _padFields
    End Function

    Public Function IsDistinct() As Boolean
        Return _isDistinct
    End Function

    Public Function GetConnectionString() As String
        Return _connectionString
    End Function

    Public Function GetSelectPrefix() As String
        Return _selectPrefix
    End Function

    Public Function GetFilterClause() As String
        Return _filterClause
    End Function

    ''' <summary>A source is not read while a write keeps it busy (ColumnState.SetBusy).</summary>
    Public Function IsReadable() As Boolean
        ' True only while _isBusy is False.
        Return Not _isBusy
    End Function

#End Region

#Region "Commands"


    ''' <summary>
    ''' Returns True when the backing file is on disk or the named table appears in the database
    ''' schema; otherwise False. A caught error is rethrown unless the owner's error handler is
    ''' log-only.
    ''' </summary>
    Public Function TableExists() As Boolean
        Dim exists As Boolean
        Dim openedConnection As OleDb.OleDbConnection = Nothing


        Try
            ' First gate: when the owner's schema has no entry under this key, the result is False
            ' and neither disk nor database is touched.
            If Not _owner.Schema.HasEntry(StringTable.GetText(-1894286173), False) Then
                exists = False
            Else

                ' Joins the folder and file name with a separator text from the StringTable.
                Dim filePath As String = _folder & StringTable.GetText(-1894306900) & _fileName

                ' For kinds other than Database and CsvFile, an existing file on disk is enough:
                ' the method returns True without any query. A missing file falls through to the
                ' checks below.
                If (_owner.FileInfo._state <> Table.SchemaKind.Database) _
                And (_owner.FileInfo._state <> Table.SchemaKind.CsvFile) Then
                    'checking for the legality of the file existence

                    If (MyAccessors.GetComputer().FileSystem.FileExists(filePath)) Then
                        exists = True
                        Exit Try
                    End If

                End If

                'no file -> at least one table is needed
                Dim schemaTable As DataTable = Nothing

                ' Storage is configured before its connection is taken and opened;
                ' openedConnection records it so the Finally block closes it even when a later
                ' step throws.
                If (_owner.FileInfo._state = Table.SchemaKind.DatabaseFile) _
                Or (_owner.FileInfo._state = Table.SchemaKind.Database) Then
                    'on the basis of the database

                    'does the database possess the requested table ?

                    _owner.Schema.Owner.Storage.Configure(False)

                    Dim dbConnection As OleDb.OleDbConnection = _owner.Schema.Owner.Storage.Connection
                    dbConnection.Open()
                    openedConnection = dbConnection


                    ' For Jet storage, the schema query is narrowed to a name cut out of the
                    ' connection string; other providers list tables with no restriction.
                    If _owner.Storage.IsJet Then
                        'Jet/ACE

                        Dim connectionString As String = _owner.Storage.Connection.ConnectionString

                        Dim databaseName As String = String.Empty
                        ' Both marker searches run on the upper-cased string, and the end marker
                        ' is searched only from the start marker onward.
                        Dim startIndex As Integer = connectionString.ToUpper.IndexOf(StringTable.GetText(-1894286202))

                        ' A missing marker throws.
                        If startIndex < 0 Then
                            Throw New InvalidOperationException(StringTable.GetText(-1894286089))
                        End If

                        Dim endIndex As Integer = connectionString.ToUpper.IndexOf(StringTable.GetText(-1894293744), startIndex)

                        If endIndex <= 0 Then
                            Throw New InvalidOperationException(StringTable.GetText(-1894286281))
                        End If

                        ' Example: with the start marker at index 10 and the end marker at 30,
                        ' this takes Substring(18, 12), the characters at indices 18 to 29, which
                        ' are then trimmed.
                        databaseName = connectionString.Substring(startIndex + 8, endIndex - startIndex - 8).Trim

                        'register all tables of the PRIMARY DB and compare their names with the request

                        schemaTable = dbConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, _
                            New Object() {Nothing, _
                            databaseName.ToUpper, _
                            Nothing, _
                            Nothing})
                    Else
                        'SQL Server, etc.

                        schemaTable = dbConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, _
                            New Object() {Nothing, _
                            Nothing, _
                            Nothing, _
                            Nothing})

                    End If

                    ' Walks the schema rows and keeps only rows whose type column equals a given
                    ' text. Among those, the table name is compared case-insensitively with the
                    ' owner's FileInfo table name, and the loop stops at the first match. An empty
                    ' row set leaves the result False.
                    Dim rowIndex As Integer

                    For rowIndex = 0 To schemaTable.Rows.Count - 1
                        If ((schemaTable.Rows(rowIndex).Item(StringTable.GetText(-1894286241)).ToString = StringTable.GetText(-1894286258))) Then
                            If (_owner.FileInfo._tableName.ToUpper = schemaTable.Rows(rowIndex).Item(StringTable.GetText(-1894286270)).ToString.ToUpper) Then
                                exists = True
                                Exit For
                            End If
                        End If
                    Next

                    ' Closed here on the success path; the Finally block closes it again, which
                    ' OleDbConnection permits on an already closed connection.
                    dbConnection.Close()
                    Exit Try

                ElseIf _owner.FileInfo._state = Table.SchemaKind.CsvFile Then
                    'on the basis of a CSV file

                End If
            End If

            ' Reached when the schema entry check fails, for a CsvFile source, or for a file-based
            ' kind whose file is missing; the result stays False in all these cases.
            Exit Try

        Catch ex As System.Exception
            ' Unless the handler is log-only, the error is rethrown as a new
            ' InvalidOperationException carrying only the original message. In log-only mode it is
            ' logged, and the method returns False, because the result is set True only right
            ' before leaving the Try.
            If Not _owner.ErrorHandler.LogOnly Then
                Throw New InvalidOperationException(ex.Message)
            Else
                ErrorLogger.Log(ex, String.Empty)
            End If
        Finally
            If openedConnection IsNot Nothing Then
                openedConnection.Close()
            End If
        End Try

        Return exists
    End Function

#End Region

End Class
