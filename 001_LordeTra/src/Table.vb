' Keeps a table's records in memory as a list of field lists, and lets callers read and write
' fields through a main position and an alternate position. The constructor builds each helper
' with a reference back to this table. SelectRecord and SelectAltRecord point Values or AltValues
' at a row of Records. The field getters and setters then index into that list and mark the row in
' Modified2. The data-file methods pass a Schema.ValidateFlag check, and most then clear
' Storage.IsAtEnd and open the connection before importing, writing or closing streams. When
' ErrorHandler.ReportErrors is off, most failures are recorded with SetLastException and either
' rethrown or turned into a failure return; when it is on, they are logged.
Option Explicit On
Option Strict On

Partial Public Class Table

#Region "Declarations"

    Public Transaction As TextFormatHelper
    Friend Storage As DataTransfer
    Public Schema As FieldSchemaEditor
    Public Session As FieldTemplate
    Public Journal As ProgressDialog
    Public FileInfo As DatabaseSource
    Public Sorter As SortKeyBuilder
    Public Buffers As ListViewBinder
    Public Cursors As SearchController
    Public ErrorHandler As ErrorState
    Public Navigator As RowCursor
    Public Counters As RowEditor
    Public Relations As RelationManager
    Friend Cursor As Integer
    Friend RecordIndex As Integer
    Friend AltRecordIndex As Integer
    Public Records As ObjectList
    Friend Indexes As ObjectList
    Friend DeletedRows As ObjectList
    Friend Parent As Table
    ''' <summary>
    ''' Built once for the class by packing a string-table entry through DataTransfer.PackText, so
    ''' all tables share the same text.
    ''' </summary>
    Public Shared DefaultTemplate As String = DataTransfer.PackText(StringTable.GetString(-1894373578))
    ''' <summary>
    ''' Starts True; AttachParent sets it back to True and CompactFile clears it before importing.
    ''' </summary>
    Public IsDirty As Boolean = True
    Public IsPending As Boolean = False
    Friend Modified2 As ObjectList
    Friend Values As ObjectList
    Friend AltValues As ObjectList
    Friend Tags As ObjectList
    Friend Pending As ObjectList
    Friend Lock As ListViewColumnSorter
    Friend IsClosed As Boolean = False
    Friend IsPrepared As Boolean = False

#End Region '/ Declarations

#Region "Constructors"

    ''' <summary>
    ''' Every helper except ErrorHandler gets Me, so each can reach this table's shared state. All
    ''' of them sit in one Try, so if one constructor throws, the helpers after it stay Nothing, the
    ''' exception is only logged, and the caller still gets the object. Values and AltValues are not
    ''' created here; SelectRecord and SelectAltRecord set them first.
    ''' </summary>
    Public Sub New()
        Try
            Schema = New FieldSchemaEditor(Me)
            Storage = New DataTransfer(Me)
            Transaction = New TextFormatHelper(Me)
            Journal = New ProgressDialog(Me)
            FileInfo = New DatabaseSource(Me)
            Buffers = New ListViewBinder(Me)
            Sorter = New SortKeyBuilder(Me)
            Cursors = New SearchController(Me)
            ErrorHandler = New ErrorState()
            Navigator = New RowCursor(Me)
            Counters = New RowEditor(Me)
            Relations = New RelationManager(Me)
            Records = New ObjectList()
            Modified2 = New ObjectList()
            Session = New FieldTemplate(Me)
            Lock = New ListViewColumnSorter(Me)
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

#End Region '/ Constructors

#Region "Fields"

    ''' <summary>
    ''' The Cursor field is what Count, RowCount, GetCount, RecordCount and GetTotal all return, so
    ''' they give one and the same number.
    ''' </summary>
    Public Function GetCursor() As Integer
        Dim result As Integer
        Try
            result = Cursor
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Reads the current record's list with no record, closed-state or range checks, unlike
    ''' GetField. No own error is ever flagged here, so any failure is rethrown as
    ''' InvalidOperationException when ReportErrors is off, with only the message kept. When
    ''' ReportErrors is on, the failure is logged and an empty string is returned.
    ''' </summary>
    Public Function GetValue(ByVal index As Integer) As String
        Dim result As String
        Dim isOwnError As Boolean = False
        Try
            result = CStr(Values(index))
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors And Not isOwnError Then
                ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.LogError(ex, String.Empty)
            result = String.Empty
        End Try
        Return result
    End Function

    Public Sub SetValue(ByVal index As Integer, ByVal value As String)
        Dim isOwnError As Boolean = False
        Try
            ' Writing through Values changes the list that SelectRecord took from Records.
            Values(index) = value
            ' Stores Defaults.DefaultIndex in the current row's slot of Modified2. This marks that
            ' row whichever index was written.
            Modified2(RecordIndex) = Defaults.DefaultIndex
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors And Not isOwnError Then
                ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' A field is returned only while a record is selected (RecordIndex of 0 or more) and the table
    ''' is not closed; otherwise the method falls through to an empty string. The checks below set
    ''' isOwnError, so their own exceptions are logged and turned into an empty string even when
    ''' ReportErrors is off. Only unexpected failures are rethrown.
    ''' </summary>
    Public Function GetField(ByVal index As Integer) As String
        Dim isOwnError As Boolean = False
        Try
            If RecordIndex >= 0 And Not IsClosed Then
                If index = -1 Then
                    isOwnError = True
                    Throw New InvalidOperationException(StringTable.GetString(-1894284413))
                End If
                ' Upper bound from the schema's field count: with 3 fields, index 2 passes and
                ' index 3 raises an error whose message names 3 and 3.
                If index > Schema.CurrentTable.Fields.Count - 1 Then
                    isOwnError = True
                    Throw New InvalidOperationException(StringTable.GetString(-1894272185) & index.ToString() & StringTable.GetString(-1894284473) & CStr(Schema.CurrentTable.Fields.Count))
                End If
                Return CStr(Values(index))
            End If
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors And Not isOwnError Then
                ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.LogError(ex, String.Empty)
            Return String.Empty
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' The end-of-data check comes before the record check, so it raises even when no record is
    ''' selected. GetRecordIndex, SelectRecord and the file methods clear Storage.IsAtEnd, which
    ''' lets this check pass again.
    ''' </summary>
    Public Sub SetField(ByVal index As Integer, ByVal value As String)
        Dim isOwnError As Boolean = False
        Try
            If Storage.IsAtEnd And Not Storage.HasMatch Then
                isOwnError = True
                Throw New InvalidOperationException(StringTable.GetString(-1894373606))
            End If
            If RecordIndex >= 0 And Not IsClosed Then
                If index = -1 Then
                    isOwnError = True
                    Throw New InvalidOperationException(StringTable.GetString(-1894375259))
                End If
                If index > Schema.CurrentTable.Fields.Count - 1 Then
                    isOwnError = True
                    Throw New InvalidOperationException(StringTable.GetString(-1894272185) & index.ToString() & StringTable.GetString(-1894284473) & CStr(Schema.CurrentTable.Fields.Count))
                End If
                ' After both index checks pass, the value is written and the current row is marked
                ' in Modified2, the same as SetValue does.
                Values(index) = value
                Modified2(RecordIndex) = Defaults.DefaultIndex
            End If
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors And Not isOwnError Then
                ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Any negative AltRecordIndex returns an empty string at once, so the later test adds only the
    ''' IsClosed check. When the table is closed, neither branch returns and the caller gets Nothing
    ''' instead of an empty string.
    ''' </summary>
    Public Function GetAltField(ByVal index As Integer) As String
        Dim isOwnError As Boolean = False
        Try
            If AltRecordIndex < 0 Then
                Return String.Empty
            End If
            If AltRecordIndex >= 0 And Not IsClosed Then
                If index = -1 Then
                    isOwnError = True
                    Throw New InvalidOperationException(StringTable.GetString(-1894284413))
                End If
                If index > Schema.CurrentTable.Fields.Count - 1 Then
                    isOwnError = True
                    ' Uses a different first message piece from GetField's range error, so the
                    ' text shows that the alternate position was used.
                    Throw New InvalidOperationException(StringTable.GetString(-1894375366) & index.ToString() & StringTable.GetString(-1894284473) & CStr(Schema.CurrentTable.Fields.Count))
                End If
                Return CStr(AltValues(index))
            End If
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors And Not isOwnError Then
                ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.LogError(ex, String.Empty)
            Return String.Empty
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike SetField, there is no end-of-data check. The mark goes into Modified2 at
    ''' AltRecordIndex, so the alternate row is the one flagged.
    ''' </summary>
    Public Sub SetAltField(ByVal index As Integer, ByVal value As String)
        Dim isOwnError As Boolean = False
        Try
            If AltRecordIndex >= 0 And Not IsClosed Then
                If index = -1 Then
                    isOwnError = True
                    Throw New InvalidOperationException(StringTable.GetString(-1894375259))
                End If
                If index > Schema.CurrentTable.Fields.Count - 1 Then
                    isOwnError = True
                    Throw New InvalidOperationException(StringTable.GetString(-1894375366) & index.ToString() & StringTable.GetString(-1894284473) & CStr(Schema.CurrentTable.Fields.Count))
                End If
                AltValues(index) = value
                Modified2(AltRecordIndex) = Defaults.DefaultIndex
            End If
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors And Not isOwnError Then
                ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

#End Region '/ Fields

#Region "Records"

    ''' <summary>
    ''' Reading the position also clears Storage.IsAtEnd, so a read here lets a following SetField
    ''' or ResolveName pass their end-of-data check. A failure gives -1.
    ''' </summary>
    Public Function GetRecordIndex() As Integer
        Dim result As Integer
        Try
            result = RecordIndex
            Storage.IsAtEnd = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            result = -1
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Clears the end flag first, then keeps the index only if it names an existing row. With 5
    ''' records, index 5 or above gives -1, index 2 points Values at row 2, and index -3 gives -1.
    ''' With no records, every index ends as -1. When the result is -1, Values keeps whatever list
    ''' it held before.
    ''' </summary>
    Public Sub SelectRecord(ByVal index As Integer)
        Try
            Storage.IsAtEnd = False
            RecordIndex = index
            If RecordIndex >= Records.Count Then
                RecordIndex = -1
            ElseIf RecordIndex >= 0 And Records.Count > 0 Then
                Values = DirectCast(Records(index), ObjectList)
            Else
                RecordIndex = -1
            End If
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors Then
                ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Also clears Storage.IsAtEnd. The catch resets the main position through SelectRecord(-1) and
    ''' returns the value result held at that point.
    ''' </summary>
    Public Function GetAltRecordIndex() As Integer
        Dim result As Integer
        Try
            result = AltRecordIndex
            Storage.IsAtEnd = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            SelectRecord(-1)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' There is no Else branch, unlike SelectRecord. A negative index is stored as given, for
    ''' example -3 stays -3, and AltValues is left unchanged. GetAltField treats every negative
    ''' value as no alternate record.
    ''' </summary>
    Public Sub SelectAltRecord(ByVal index As Integer)
        Try
            Storage.IsAtEnd = False
            AltRecordIndex = index
            If AltRecordIndex >= Records.Count Then
                AltRecordIndex = -1
            ElseIf AltRecordIndex >= 0 And Records.Count > 0 Then
                AltValues = DirectCast(Records(index), ObjectList)
            End If
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors Then
                ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Asks Schema.LookupValue for the name only while a record is selected and the table is open;
    ''' otherwise the result is Nothing. Every failure, the end-of-data check included, is only
    ''' logged and gives Nothing, whatever ReportErrors is.
    ''' </summary>
    Friend Function ResolveName(ByVal name As String) As String
        Dim result As String = Nothing
        Try
            If Storage.IsAtEnd And Not Storage.HasMatch Then
                Throw New InvalidOperationException(StringTable.GetString(-1894375418))
            End If
            If RecordIndex >= 0 And Not IsClosed Then
                result = Schema.LookupValue(name)
            End If
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
        Return result
    End Function

#End Region '/ Records

#Region "Data File"

    ''' <summary>
    ''' Gives False when the flag check fails, for server kinds, for a missing file and for a file
    ''' that opens and closes normally. It gives True only when opening the file with StreamReader
    ''' throws, for example because another process holds it exclusively, or when anything else in
    ''' the method throws.
    ''' </summary>
    Public Function HasDataFile() As Boolean
        Dim result As Boolean
        Try
            If Not Schema.ValidateFlag(StringTable.GetString(-1894375015), False) Then
                Return False
            End If
            Select Case FileInfo.State()
                Case SchemaKind.TextFile, SchemaKind.CsvFile, SchemaKind.XmlFile, SchemaKind.ExcelFile, SchemaKind.DataFile
                    Try
                        ' The full path is folder, separator text and file name, the same way
                        ' CompactFile and Repair build it.
                        If My.Computer.FileSystem.FileExists(FileInfo.Folder() & StringTable.GetString(-1894306900) & FileInfo.FileName()) Then
                            Dim reader As New System.IO.StreamReader(FileInfo.Folder() & StringTable.GetString(-1894306900) & FileInfo.FileName())
                            reader.Close()
                        End If
                    Catch ex As Exception
                        result = True
                    End Try
                Case SchemaKind.SqlServer, SchemaKind.OleDb, SchemaKind.Odbc
            End Select
        Catch ex As Exception
            result = True
        End Try
        Return result
    End Function

    ''' <summary>
    ''' IsPending is cleared before the flag check, so it is False even when the method returns -1.
    ''' </summary>
    Public Function CompactFile() As Integer
        Dim result As Integer
        Try
            IsPending = False
            If Not Schema.ValidateFlag(StringTable.GetString(-1894375039), False) Then
                Return -1
            End If
            Dim filePath As String = FileInfo.Folder() & StringTable.GetString(-1894306900) & FileInfo.FileName()
            ' A leftover side file, the main name plus a suffix, replaces the main file. It is the
            ' copy Repair leaves behind if its rewrite fails. The main file is deleted first
            ' because MoveFile fails when the target exists. Both names are full paths built the
            ' same way, so the move works whatever the folder separator text is.
            If My.Computer.FileSystem.FileExists(filePath & StringTable.GetString(-1894374931)) Then
                If My.Computer.FileSystem.FileExists(filePath) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(filePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    Catch exDelete As Exception
                        ' Mono's DeleteFile with these options looks for a folder; the file is deleted outright.
                        System.IO.File.Delete(filePath)
                    End Try
                End If
                My.Computer.FileSystem.MoveFile(filePath & StringTable.GetString(-1894374931), filePath)
            End If
            ' After the side file has been handled, the import reloads the records with IsDirty
            ' already False. RecordIndex is then set to -1, so callers must select a record again
            ' before reading fields.
            Storage.IsAtEnd = False
            Storage.TryOpenConnection(False)
            IsDirty = False
            result = Storage.ExecuteImport()
            RecordIndex = -1
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors Then
                ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.LogError(ex, String.Empty)
            result = -1
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Closes the reader, the compression stream and the data file in that order, then sets all
    ''' three to Nothing so later code sees no open stream. Without a Parent the method throws, and
    ''' the catch turns that into False. With ReportErrors off, the exception is also recorded;
    ''' otherwise it is logged. Callers see failure only as False, never as an exception.
    ''' </summary>
    Public Function CloseFile() As Boolean
        Dim result As Boolean
        Try
            If Not Schema.ValidateFlag(StringTable.GetString(-1894374938), False) Then
                Return False
            End If
            Storage.IsAtEnd = False
            Storage.TryOpenConnection(False)
            If Parent IsNot Nothing Then
                Storage.CompressedReader.Close()
                Storage.CompressionStream.Close()
                Storage.DataFile.Close()
                Storage.CompressedReader = Nothing
                Storage.CompressionStream = Nothing
                Storage.DataFile = Nothing
                result = True
                Return result
            End If
            Throw New InvalidOperationException(StringTable.GetString(-1894374961))
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors Then
                ErrorHandler.SetLastException(ex)
                Return False
            End If
            ErrorLogger.LogError(ex, String.Empty)
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Marks FileInfo as loaded and the table as dirty, opens the connection, and stores the given
    ''' table as Parent before importing. CloseFile and DetachParent need Parent to be set. The
    ''' result of ExecuteImport is returned, and no record is left selected.
    ''' </summary>
    Public Function AttachParent(ByVal table As Table) As Integer
        Dim result As Integer
        Try
            If Not Schema.ValidateFlag(StringTable.GetString(-1894375142), False) Then
                Return -1
            End If
            Storage.IsAtEnd = False
            FileInfo.Loaded(True)
            IsDirty = True
            Storage.TryOpenConnection(False)
            Parent = table
            result = Storage.ExecuteImport()
            RecordIndex = -1
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors Then
                ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.LogError(ex, String.Empty)
            result = -1
        End Try
        Return result
    End Function

    ''' <summary>
    ''' isBusy records whether SetBusy(True) has run and not yet been undone. The outer Finally then
    ''' clears the busy state only on early returns and failures; for example, a False from
    ''' ExecuteValueQueries returns -1 with isBusy still True. Once IsPrepared is set, later calls
    ''' skip reopening the connection.
    ''' </summary>
    Public Function Refresh() As Integer
        Dim result As Integer
        Dim isBusy As Boolean = False
        Try
            If Not Schema.ValidateFlag(StringTable.GetString(-1894375043), False) Then
                Return -1
            End If
            FileInfo.Tracker.SetBusy(True)
            isBusy = True
            If Not IsPrepared Then
                Storage.IsAtEnd = False
                Storage.TryOpenConnection(False)
                IsPrepared = True
            End If
            ' The items are loaded before the value queries and written back after WriteData, also
            ' when the queries fail or throw.
            Transaction.LoadItemsFromOwner()
            Try
                If Not Storage.ExecuteValueQueries() Then
                    Return -1
                End If
                ' WriteData gets False here and True in RefreshAll; that argument is the only
                ' difference in what the two methods write.
                result = Storage.WriteData(False)
                FileInfo.Tracker.SetBusy(False)
                isBusy = False
            Finally
                Transaction.SaveItemsToOwner()
            End Try
        Catch ex As Exception
            ' With ReportErrors off, the exception is recorded and -1 is returned without a
            ' rethrow. With it on, it is logged and -1 is returned too.
            If Not ErrorHandler.ReportErrors Then
                ErrorHandler.SetLastException(ex)
                Return -1
            End If
            ErrorLogger.LogError(ex, String.Empty)
            result = -1
        Finally
            If isBusy Then FileInfo.Tracker.SetBusy(False)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same steps as Refresh except for the WriteData argument. Here the busy state is cleared
    ''' after the inner Finally has saved the items, whereas Refresh clears it before.
    ''' </summary>
    Public Function RefreshAll() As Integer
        Dim result As Integer
        Dim isBusy As Boolean = False
        Try
            If Not Schema.ValidateFlag(StringTable.GetString(-1894375057), False) Then
                Return -1
            End If
            FileInfo.Tracker.SetBusy(True)
            isBusy = True
            If Not IsPrepared Then
                Storage.IsAtEnd = False
                Storage.TryOpenConnection(False)
                IsPrepared = True
            End If
            Transaction.LoadItemsFromOwner()
            Try
                If Not Storage.ExecuteValueQueries() Then
                    Return -1
                End If
                result = Storage.WriteData(True)
            Finally
                Transaction.SaveItemsToOwner()
            End Try
            FileInfo.Tracker.SetBusy(False)
            isBusy = False
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors Then
                ErrorHandler.SetLastException(ex)
                Return -1
            End If
            ErrorLogger.LogError(ex, String.Empty)
            result = -1
        Finally
            If isBusy Then FileInfo.Tracker.SetBusy(False)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sets Parent like AttachParent, but writes with WriteData(False) instead of importing. It
    ''' does not touch IsDirty or FileInfo.Loaded.
    ''' </summary>
    Public Function AttachAndRefresh(ByVal table As Table) As Integer
        Dim result As Integer
        Try
            If Not Schema.ValidateFlag(StringTable.GetString(-1894375082), False) Then
                Return -1
            End If
            Storage.IsAtEnd = False
            Storage.TryOpenConnection(False)
            Parent = table
            result = Storage.WriteData(False)
            RecordIndex = -1
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors Then
                ErrorHandler.SetLastException(ex)
                Return -1
            End If
            ErrorLogger.LogError(ex, String.Empty)
            result = -1
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Counterpart of CloseFile for writing: it closes the compressed writer instead of the reader,
    ''' then the compression stream and the data file, and clears all three. Without a Parent it
    ''' gives False the same way.
    ''' </summary>
    Public Function DetachParent() As Boolean
        Dim result As Boolean
        Try
            If Not Schema.ValidateFlag(StringTable.GetString(-1894375102), False) Then
                Return False
            End If
            Storage.IsAtEnd = False
            Storage.TryOpenConnection(False)
            If Parent IsNot Nothing Then
                Storage.CompressedWriter.Close()
                Storage.CompressionStream.Close()
                Storage.DataFile.Close()
                Storage.CompressedWriter = Nothing
                Storage.CompressionStream = Nothing
                Storage.DataFile = Nothing
                result = True
                Return result
            End If
            Throw New InvalidOperationException(StringTable.GetString(-1894374747))
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors Then
                ErrorHandler.SetLastException(ex)
                Return False
            End If
            ErrorLogger.LogError(ex, String.Empty)
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The current file is moved aside to the side name before WriteData writes a new main file,
    ''' and the side copy is deleted only after the write returns. If WriteData throws, the catch
    ''' runs with the side file still in place, and CompactFile can later put it back. A leftover
    ''' side file from an earlier run is removed first so the move has a free target.
    ''' </summary>
    Public Function Repair() As Integer
        Dim result As Integer
        Try
            If Not Schema.ValidateFlag(StringTable.GetString(-1894374669), False) Then
                Return -1
            End If
            Storage.IsAtEnd = False
            Storage.TryOpenConnection(False)
            Dim filePath As String = FileInfo.Folder() & StringTable.GetString(-1894306900) & FileInfo.FileName()
            If My.Computer.FileSystem.FileExists(filePath & StringTable.GetString(-1894374931)) Then
                Try
                    My.Computer.FileSystem.DeleteFile(filePath & StringTable.GetString(-1894374931), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                Catch exDelete As Exception
                    ' Mono's DeleteFile with these options looks for a folder; the file is deleted outright.
                    System.IO.File.Delete(filePath & StringTable.GetString(-1894374931))
                End Try
            End If
            ' With no main file nothing is moved, and WriteData still runs.
            If My.Computer.FileSystem.FileExists(filePath) Then
                My.Computer.FileSystem.MoveFile(filePath, filePath & StringTable.GetString(-1894374931))
            End If
            result = Storage.WriteData(False)
            If My.Computer.FileSystem.FileExists(filePath & StringTable.GetString(-1894374931)) Then
                Try
                    My.Computer.FileSystem.DeleteFile(filePath & StringTable.GetString(-1894374931), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                Catch exDelete As Exception
                    ' Mono's DeleteFile with these options looks for a folder; the file is deleted outright.
                    System.IO.File.Delete(filePath & StringTable.GetString(-1894374931))
                End Try
            End If
            ' No record is left selected after the rewrite, as after CompactFile.
            RecordIndex = -1
        Catch ex As Exception
            If Not ErrorHandler.ReportErrors Then
                ErrorHandler.SetLastException(ex)
                Return -1
            End If
            ErrorLogger.LogError(ex, String.Empty)
            result = -1
        End Try
        Return result
    End Function

#End Region '/ Data File

#Region "Other names"

    ' The files reach a table's parts and members under words of their own. Each name hands on
    ' to the member that does the work.

    Public ReadOnly Property View() As ListViewBinder
        Get
            ' View hands on to Buffers.
            Return Buffers
        End Get
    End Property

    Public ReadOnly Property Finder() As SearchController
        Get
            ' Finder and Index both hand on to Cursors.
            Return Cursors
        End Get
    End Property

    Public ReadOnly Property Buffer() As RowEditor
        Get
            ' Buffer and Rows both hand on to Counters.
            Return Counters
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return GetCursor()
        End Get
    End Property

    Public Function RowCount() As Integer
        Return GetCursor()
    End Function

    Public Function GetCount() As Integer
        Return GetCursor()
    End Function

    Public Function RecordCount() As Integer
        Return GetCursor()
    End Function

    Public Function GetTotal() As Integer
        Return GetCursor()
    End Function

    ''' <summary>
    ''' GetColumn, CurrentValue, ScrappedText and SelectField reach GetValue, which has no record or
    ''' range checks. Field reaches the checked GetField instead.
    ''' </summary>
    Public Function GetColumn(ByVal index As Integer) As String
        Return GetValue(index)
    End Function

    ''' <summary>
    ''' SetColumn and the ScrappedText setter reach SetValue, which skips the end-of-data and range
    ''' checks that the Field setter gets from SetField.
    ''' </summary>
    Public Sub SetColumn(ByVal index As Integer, ByVal value As String)
        SetValue(index, value)
    End Sub

    Public Function CurrentValue(ByVal index As Integer) As String
        Return GetValue(index)
    End Function

    Public Function ScrappedText(ByVal index As Integer) As String
        Return GetValue(index)
    End Function

    Public Sub ScrappedText(ByVal index As Integer, ByVal value As String)
        SetValue(index, value)
    End Sub

    Public Function SelectField(ByVal index As Integer) As String
        Return GetValue(index)
    End Function

    ''' <summary>
    ''' LoadById, LoadRecord, SelectRow, AbsoluteRecord, MoveTo and SetPosition all reach
    ''' SelectRecord, so an index out of range leaves no record selected.
    ''' </summary>
    Public Sub LoadById(ByVal index As Integer)
        SelectRecord(index)
    End Sub

    Public Sub LoadRecord(ByVal index As Integer)
        SelectRecord(index)
    End Sub

    Public Sub SelectRow(ByVal index As Integer)
        SelectRecord(index)
    End Sub

    Public Sub AbsoluteRecord(ByVal index As Integer)
        SelectRecord(index)
    End Sub

    Public ReadOnly Property Index() As SearchController
        Get
            Return Cursors
        End Get
    End Property

    Public ReadOnly Property Rows() As RowEditor
        Get
            Return Counters
        End Get
    End Property

    ''' <summary>
    ''' Goes through GetRecordIndex, so reading the position also clears Storage.IsAtEnd.
    ''' </summary>
    Public Function GetPosition() As Integer
        Return GetRecordIndex()
    End Function

    Public Sub MoveTo(ByVal index As Integer)
        SelectRecord(index)
    End Sub

    Public Sub SetPosition(ByVal index As Integer)
        SelectRecord(index)
    End Sub

    Public Function Field(ByVal index As Integer) As String
        Return GetField(index)
    End Function

    Public Sub Field(ByVal index As Integer, ByVal value As String)
        SetField(index, value)
    End Sub

    ''' <summary>
    ''' Close, Release and Dispose all call CloseFile and drop its Boolean. A failure is seen only
    ''' through ErrorHandler or the log.
    ''' </summary>
    Public Sub Close()
        CloseFile()
    End Sub

    Public Sub Release()
        CloseFile()
    End Sub

    Public Sub Dispose()
        CloseFile()
    End Sub

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' No values are given, so the members number from 0: Text is 0, Boolean_ is 7 and Binary is
    ''' 12. Boolean, Single, Decimal and Double are Visual Basic keywords, hence the trailing
    ''' underscore.
    ''' </summary>
    Public Enum FieldType As Integer
        Text
        DateTime
        DateOnly
        TimeOnly
        Currency
        Numeric
        Tiny
        Boolean_
        Single_
        SmallInt
        Decimal_
        Double_
        Binary
    End Enum

    ''' <summary>
    ''' NullAllowed is 0 and NoNullsAllowed is 1.
    ''' </summary>
    Public Enum NullPolicy As Integer
        NullAllowed
        NoNullsAllowed
    End Enum

    ''' <summary>
    ''' Numbered 0 to 2 in order: NotIndexed is 0, Indexed_NoDups is 1 and Indexed_AllowDups is 2.
    ''' </summary>
    Public Enum IndexKind As Integer
        NotIndexed
        Indexed_NoDups
        Indexed_AllowDups
    End Enum

#End Region '/ Enumerations

End Class
