' Reads and writes the parent object's records through one of several storage formats: CSV, TEXT
' and TAB go to TabRead and TabWrite, and every other format goes through OleDb. For OleDb,
' SetConnection first builds a connection string from the DB settings and creates the shared
' OleDbConnection without opening it. ReadDB and WriteDB then choose a path by format. For some
' formats they save the field maps, check each mapped field with CheckEachField, run JetRead or
' JetWrite, and restore the maps. The connection and OleDBCmd are shared by every step, and each
' entry point resets LookupPerformed to False.
Imports System.Data.OleDb

Partial Friend Class a_cyviTia_IO
    Implements IDisposable

    Private Progress_Bar_Increment = 250

    Private _Reader As IO.StreamReader
    Private _Writer As IO.StreamWriter

    ''' <summary>
    ''' Lookup state; SetConnection, ReadDB, WriteDB and CheckEachField each clear LookupPerformed
    ''' before they do their work.
    ''' </summary>
    Friend _LookupIndex As Integer = 0
    Friend _AsyncLookupIndex As Integer = 0
    Friend LookupWasFound As Boolean = False
    Friend LookupPerformed As Boolean = False

    Friend MultiKey As Boolean = False
    Friend AsyncMultiKey As Boolean = False
    ''' <summary>
    ''' Set by SetConnection whenever the configured connection string names the Oracle OleDb
    ''' provider; CheckEachField then uses it to pick the RowNum form of its probe query.
    ''' </summary>
    Friend IsOracleDB As Boolean = False
    Friend MergedInitialized As Boolean = False

    Friend MergedFileKey As String = Chr(252) & Chr(251) & Chr(250) & Chr(249)
    Friend Merged1 As Char = "ü"
    Friend Merged2 As Char = "û"
    Friend Merged3 As Char = "ú"
    Friend Merged4 As Char = "ù"


    Private SavePbLabelText As String = ""
    Private SavePbGroupText As String = ""
    Private CurrentQuery As String = ""

    ''' <summary>
    ''' Stream fields released by Dispose, which sets each one to Nothing afterwards so a later
    ''' Dispose call skips it.
    ''' </summary>
    Friend mem As IO.FileStream = Nothing
    Friend gz As IO.Compression.GZipStream = Nothing
    Friend sr As IO.StreamReader = Nothing
    Friend sw As IO.StreamWriter = Nothing

    ' *************************************************************************
    ' * New() initializes this object
    ' *
    ' *
    Friend Sub New(ByVal Parent As CyviTia)

        Try
            ' Stored before anything else can throw, because the Catch block reads cyviTia.Debug
            ' to choose its error path.
            cyviTia = Parent
            OleDBCmd = New OleDbCommand
            ' Mono's OleDbCommand finalizer throws and ends the process; Dispose still releases it.
            GC.SuppressFinalize(OleDBCmd)

        Catch ex As Exception
            ' Error pattern used throughout: outside debug mode the exception is stored in
            ' Debug.Exception and rethrown as InvalidOperationException carrying only the message.
            ' In debug mode it goes to cyviTiaException instead.
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
        End Try

    End Sub

    ' ----------------------------------------------------------------------------
    ' Dispose()
    ' Description: Releases all resources used by this object.
    ' Parameter: none
    ' ----------------------------------------------------------------------------
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Each resource is disposed only if present and then cleared, so repeated calls are
        ' harmless; an exception from any release ends the sequence there and is discarded by the
        ' empty Catch.
        Try
            If sw IsNot Nothing Then
                sw.Dispose()
                sw = Nothing
            End If
            If mem IsNot Nothing Then
                mem.Dispose()
                mem = Nothing
            End If
            If OleDBCmd IsNot Nothing Then
                OleDBCmd.Dispose()
                OleDBCmd = Nothing
            End If
            If OleDbConnection IsNot Nothing Then
                OleDbConnection.Dispose()
                OleDbConnection = Nothing
            End If
            If _Reader IsNot Nothing Then
                _Reader.Dispose()
                _Reader = Nothing
            End If
            If _Writer IsNot Nothing Then
                _Writer.Dispose()
                _Writer = Nothing
            End If
            If gz IsNot Nothing Then
                gz.Dispose()
                gz = Nothing
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
                sr = Nothing
            End If

            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the OleDb connection string for non-text formats and creates the connection object;
    ''' text formats skip straight to the Oracle check. Unlike the other entry points, every failure
    ''' path here returns False instead of rethrowing, and TestConnection keeps debug mode from
    ''' reporting through cyviTiaException.
    ''' </summary>
    Friend Function SetConnection(ByVal TestConnection As Boolean) As Boolean

        Dim s As String

        Try
            LookupPerformed = False
            If cyviTia.DB.DBFormat <> cyviTia.dbFormat.TAB And cyviTia.DB.DBFormat <> cyviTia.dbFormat.CSV And cyviTia.DB.DBFormat <> cyviTia.dbFormat.TEXT Then
                Try
                    If cyviTia.DB.DBFormat = cyviTia.dbFormat.XLS Or cyviTia.DB.DBFormat = cyviTia.dbFormat.DBF Then
                        Dim i As Integer
                        ' Scans FileName from the end for the last dot and keeps what precedes it,
                        ' so "Sales.q1.xls" gives TableName "Sales.q1". A name with no dot throws
                        ' when i reaches 0; ".xls" yields an empty TableName, and an empty
                        ' FileName skips the loop and leaves TableName unchanged.
                        For i = cyviTia.DB.FileName.Length - 1 To 0 Step -1
                            If cyviTia.DB.FileName.Substring(i, 1) = "." Then
                                cyviTia.DB.TableName = cyviTia.DB.FileName.Substring(0, i)
                                Exit For
                            Else
                                If i = 0 Then
                                    Throw New InvalidOperationException("XLS or DBF Setup Error - cyviTia.Setup.Filename must be a valid file (format: Filename.Ext)")
                                End If
                            End If
                        Next
                    End If


                    ' A non-empty JETConnectionString always wins; the defaults below are built
                    ' only when it is empty.
                    s = cyviTia.DB.JETConnectionString
                    Select Case cyviTia.DB.DBFormat
                        Case cyviTia.dbFormat.DBF
                            If s = "" Then
                                ' For dBASE the Data Source is the folder alone and each file in
                                ' it is a table, which is why TableName was set to the file name
                                ' without its extension.
                                s = " Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                    "Data Source=" & cyviTia.DB.PathName & _
                                    ";Extended Properties=dBASE 5.0"
                            End If

                        Case cyviTia.dbFormat.XLS
                            If s = "" Then
                                ' For Excel the Data Source is the full workbook path, folder plus
                                ' file name.
                                s = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                    "Data Source=" & cyviTia.DB.PathName & _
                                    "\" & _
                                    cyviTia.DB.FileName & _
                                    ";Extended Properties=Excel 8.0"
                            End If


                        Case cyviTia.dbFormat.MDB
                            ' currently, single Access files (DB.Format=MDB) require a file name for opening by using the Jet connection string. 
                            ' Databases form "MYSQL", "Oracle", etc.. can be opened as a JET connection object for multi-table joins, however, the
                            ' the cyviTia object does not handle merged queries.
                            If s = "" Then
                                If cyviTia.DB.FileName = "" Then
                                    Throw New InvalidOperationException("cyviTia.DB.Filename is empty - MDB formats require either a DB.Filename or DB.JETConnection string.")
                                End If
                                ' The doubled quotes produce Password="" in the string, so the
                                ' default opens the file as user Admin with an empty password.
                                s = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                    "Password=""""" & _
                                    ";User ID=Admin;" & _
                                    "Data Source=" & cyviTia.DB.PathName & "\" & cyviTia.DB.FileName
                            End If
                            ' Set for MDB whether the connection string came from the settings or
                            ' from the default above.
                            cyviTia.DB.WriteOptions.FileToBeDeleted = False


                        ' No default string exists for these formats, so one must be supplied in
                        ' DB.JETConnectionString.
                        Case cyviTia.dbFormat.JET, cyviTia.dbFormat.MYSQL
                            If s = "" Then
                                Throw New InvalidOperationException("cyviTia.dbFormat.JET or MySQL requires a Connection string")
                            End If

                        ' Text formats never reach this Select because of the outer If, so this
                        ' catches any other format, including one never set.
                        Case Else
                            Throw New InvalidOperationException("Setup error - Database format was not specified")

                    End Select


                    If s <> "" Then
                        Try
                            ' The constructor only parses the string; the connection is opened
                            ' later by CheckEachField or JetRead.
                            OleDbConnection = New OleDbConnection(s)
                        Catch ex As Exception
                            ' When TestConnection is True, failures are only returned as False,
                            ' even in debug mode, so cyviTiaException is never called during a
                            ' test.
                            If cyviTia.Debug.UseDebugMode = False Or TestConnection Then
                                cyviTia.Debug.Exception = ex
                                Return False
                            End If
                            cyviTiaException(ex, "")
                            Return False
                        End Try
                    End If
                Catch ex As Exception
                    If cyviTia.Debug.UseDebugMode = False Or TestConnection Then
                        cyviTia.Debug.Exception = ex
                        Return False
                    End If
                    cyviTiaException(ex, "")
                    Return False
                End Try
            End If

            ' Checked for every format, including the text formats that skip the block above;
            ' upper-casing first makes the match case-insensitive.
            IsOracleDB = False
            If cyviTia.DB.JETConnectionString.ToUpper.Contains("ORAOLEDB.ORACLE") = True Then
                IsOracleDB = True
            End If

            Return True

        Catch ex As Exception
            If cyviTia.Debug.UseDebugMode = False Or TestConnection Then
                cyviTia.Debug.Exception = ex
                Return False
            End If
            cyviTiaException(ex, "")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Returns the number of records read, or -1 on failure, and stores that result as the merged
    ''' table's count or the parent's count. A merged read is allowed only for TAB. Any exception
    ''' sets ReadError in both modes before the usual rethrow or debug report.
    ''' </summary>
    Friend Function ReadDB() As Integer
        ' --------------------------------------------------------------------------------------
        ' Lee la base usando el metodo indicado.
        ' --------------------------------------------------------------------------------------

        Try
            cyviTia.DB.ReadOptions.CancelRequest = False
            LookupPerformed = False

            If cyviTia._MergedTable Is Nothing = False Then
                If cyviTia.DB.DBFormat <> cyviTia.dbFormat.TAB Then
                    Throw New InvalidOperationException("cyviTia.ReadMerge - MUST be  dbFormat = TAB")
                End If
            End If

            Select Case cyviTia.DB.DBFormat
                Case cyviTia.dbFormat.CSV, cyviTia.dbFormat.TEXT, cyviTia.dbFormat.TAB

                    If cyviTia.DB.TableExists = False Then
                        ' Jumping to LabelExit leaves the result at its default 0 and also skips
                        ' the count update below.
                        GoTo LabelExit
                    End If

                    If cyviTia.DB.TableExists = True Then
                        ReadDB = TabRead()
                    Else
                        ReadDB = -1
                    End If


                Case Else
                    ' Reset the field maps, in the case that the underlying schema was changed while
                    ' the program was running (very likely scenario).
                    cyviTia.Util.DatabaseFieldsSave()
                    ' The Finally also runs on the GoTo exit, so DatabaseFieldsRestore follows
                    ' every DatabaseFieldsSave here, even after CheckEachField has cleared entries
                    ' for missing fields.
                    Try
                        If CheckEachField() = False Then
                            ReadDB = -1
                            GoTo LabelExit
                        End If

                        ' MYSQL goes to MySqlRead; every other non-text format, including MDB, XLS
                        ' and DBF, goes to JetRead.
                        If cyviTia.DB.DBFormat = cyviTia.dbFormat.MYSQL Then
                            ReadDB = MySqlRead()
                        Else
                            ReadDB = JetRead()
                        End If
                    Finally
                        cyviTia.Util.DatabaseFieldsRestore()
                    End Try

            End Select

            ' A -1 result from the read is stored as the count too, so a failed read shows up as
            ' -1 in _Count.
            If cyviTia._MergedTable Is Nothing = False Then
                cyviTia._MergedTable._Count = ReadDB
            Else 
                cyviTia._Count = ReadDB
            End If


LabelExit:
        Catch ex As Exception
            ' Set in both modes, so callers can see the failure even when debug mode only reports
            ' it.
            cyviTia.ReadError = True
            If cyviTia.Debug.UseDebugMode = False Then
                ReadDB = -1
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            ReadDB = -1
        End Try

    End Function

    ''' <summary>
    ''' Dispatches a write by format and returns the writer's result, or -1. AtIndex is passed on
    ''' only for JET and MDB; CSV is always refused, and a merged database may only be TAB.
    ''' </summary>
    Friend Function WriteDB(ByVal AtIndex As Boolean) As Integer

        Try
            LookupPerformed = False
            ' This checks Setup.MergedDatabase, whereas ReadDB checks whether _MergedTable is set.
            If cyviTia.Setup.MergedDatabase = True And cyviTia.DB.DBFormat <> cyviTia.dbFormat.TAB Then
                Throw New InvalidOperationException("cyviTia.WriteMerge() -  Only DbFormat.TAB files are supported for function: WriteMerged")
            End If

            Select Case cyviTia.DB.DBFormat
                Case cyviTia.dbFormat.CSV
                    Throw New InvalidOperationException("cyviTia.Write() -  DbFormat.CSV files are not supported for function: Write")

                Case cyviTia.dbFormat.TEXT, cyviTia.dbFormat.TAB
                    WriteDB = TabWrite()

                Case cyviTia.dbFormat.JET, cyviTia.dbFormat.MDB
                    cyviTia.Util.DatabaseFieldsSave()
                    Try
                        If CheckEachField() = False Then
                            WriteDB = -1
                            GoTo LabelExit
                        End If

                        WriteDB = JetWrite(AtIndex)
                    Finally
                        cyviTia.Util.DatabaseFieldsRestore()
                    End Try

                ' Covers XLS, DBF, MYSQL and any other format: these skip the field check and the
                ' save and restore pair, and always write with AtIndex False.
                Case Else
                    WriteDB = JetWrite(False)

            End Select

LabelExit:
        Catch ex As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            WriteDB = -1
        End Try

    End Function


    ''' <summary>
    ''' Checks that each non-blank mapped field exists by running a one-row SELECT for that field
    ''' over the join statement. A failing probe throws with the query text, unless
    ''' _SkipFieldNotExist is set, in which case the field's map entry is blanked and the loop goes
    ''' on. Without a connection it throws at once, giving the file path when FileName is set and
    ''' the connection string otherwise.
    ''' </summary>
    Friend Function CheckEachField() As Boolean

        Dim Query As String = ""
        Dim MyOleDbDataReader As OleDbDataReader = Nothing

        CheckEachField = True

        Try
            LookupPerformed = False
            If OleDbConnection Is Nothing Then
                If cyviTia.DB.FileName <> "" Then
                    Throw New InvalidOperationException("File cannot be found -> " & cyviTia.DB.PathName & "\" & cyviTia.DB.FileName)
                Else 
                    Throw New InvalidOperationException("cyviTia reports an invalid connection string -> " & cyviTia.DB.JETConnectionString)
                End If
            End If

            If OleDbConnection.State = ConnectionState.Closed Then
                OleDbConnection.Open()
            End If
            If OleDbConnection.State = ConnectionState.Closed Then
                OleDbConnection.Open()
            End If
            ' Names are bracketed part by part: "Orders.Amount" becomes "[Orders].[Amount]" and
            ' "Amount" becomes "[Amount]"; a name starting with a dot, such as ".Amount", has
            ' tbindex 0 and is left as it is.
            For i As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                If cyviTia.Setup.FieldMap.DbFields(i).ToString <> "" Then
                    Dim TheField As String = cyviTia.Setup.FieldMap.DbFields(i)

                    If TheField.Contains(".") = True Then
                        ' The name of the field is from a multi-column table
                        Dim tbindex As Integer = TheField.IndexOf(".")
                        If tbindex > 0 Then
                            Dim Tb As String = "[" & TheField.Substring(0, tbindex) & "]."
                            TheField = Tb & "[" & TheField.Substring(tbindex + 1, TheField.Length - tbindex - 1) & "]"
                        End If
                    Else 
                        ' We bracket the field name:
                        TheField = "[" & TheField & "]"
                    End If

                    ' Checked only once a non-blank field is found, so a map with every entry
                    ' blank passes without a join statement.
                    If cyviTia.DB.SQLJoinStmt Is Nothing Then
                        Throw New InvalidOperationException("cyviTia.DB.SQLJoinStatement is empty.")
                    End If


                    Dim TheQuery As String = BracketJoinStmt()
                    ' For JET every bracket is removed from both field and statement, so
                    ' "[Orders].[Amount]" is sent as "Orders.Amount"; other formats keep the
                    ' brackets.
                    If cyviTia.DB.DBFormat = cyviTia.dbFormat.JET Then
                        TheField = TheField.Replace("[", "")
                        TheField = TheField.Replace("]", "")
                        TheQuery = TheQuery.Replace("[", "")
                        TheQuery = TheQuery.Replace("]", "")

                        If IsOracleDB = True Then
                            ' Oracle handles SELECT TOP n as "Where RowNum < n  
                            Query = "Select " & TheField & " from " & TheQuery & " Where RowNum < 1"
                        Else
                            Query = "Select Top 1 " & TheField & " from " & TheQuery
                        End If
                    Else
                        Query = "Select Top 1 " & TheField & " from " & TheQuery
                    End If

                    ' Let's check if this query is valid...
                    OleDBCmd.Connection = OleDbConnection
                    OleDBCmd.CommandText = Query

                    ' A failing ExecuteReader is what marks the field as missing or the query as
                    ' invalid; no rows are needed, which is why the Oracle form that matches
                    ' nothing still works as a probe.
                    Try
                        MyOleDbDataReader = OleDBCmd.ExecuteReader()
                    Catch ex As Exception
                        If cyviTia.DB._SkipFieldNotExist = False Then
                            Throw New InvalidOperationException("Error in Query --> " & Query & " <-- " & ex.Message)
                        End If
                        ' Se silencia no hay campo
                        cyviTia.Setup.FieldMap.DbFields(i) = ""
                    End Try
                    ' The reader is closed before the next probe runs on the same connection.
                    If MyOleDbDataReader Is Nothing = False Then
                        MyOleDbDataReader.Close()
                    End If
                End If
            Next i

            ' The connection is left closed after the check; JetRead opens it again for the actual
            ' read.
            OleDbConnection.Close()

        Catch ex As Exception
            ' The probe's connection is closed on every failure, whichever step threw.
            If OleDbConnection IsNot Nothing Then OleDbConnection.Close()
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Rewrites only a plain comma-separated table list (no brackets or parentheses) into bracketed
    ''' names; any other statement is returned unchanged. Tracing "Orders , Customers": letters
    ''' build "[Orders ", the comma trims that and appends "], [", the space after it is skipped
    ''' because SpaceFound is set, and the rest gives "[Orders], [Customers]". Spaces inside a name
    ''' are kept, so "Order Details, X" becomes "[Order Details], [X]".
    ''' </summary>
    Private Function BracketJoinStmt() As String
        ' If our join statement consists of more than one table then
        ' we bracket it with []
        Try
            If cyviTia.DB.SQLJoinStmt.Contains(",") = True And _
               cyviTia.DB.SQLJoinStmt.Contains("[") = False And _
               cyviTia.DB.SQLJoinStmt.Contains("(") = False Then

                Dim ta As String = cyviTia.DB.SQLJoinStmt.Trim()
                Dim s As String = ""
                Dim SpaceFound As Boolean = False
                Dim BracketStarted As Boolean = True
                For i As Integer = 0 To ta.Length - 1
                    If ta.Substring(i, 1) = "(" Or ta.Substring(i, 1) = ")" Then
                        ' parentheses are copied as they are
                        s &= ta.Substring(i, 1)
                    ElseIf ta.Substring(i, 1) = "[" Or ta.Substring(i, 1) = "]" Then
                        ' do not process string specifiers
                    ElseIf SpaceFound = True And (ta.Substring(i, 1) = " " Or ta.Substring(i, 1) = "(" Or ta.Substring(i, 1) = ")") Then
                        ' do not process spaces or sub-queries
                    Else
                        SpaceFound = False
                        If BracketStarted = True Then
                            s &= "["
                            BracketStarted = False
                        End If
                        If ta.Substring(i, 1) = "," Then
                            s = s.Trim() & "], ["
                            SpaceFound = True
                        Else
                            s &= ta.Substring(i, 1)
                        End If
                    End If
                Next

                BracketJoinStmt = s & "]"
            Else
                BracketJoinStmt = cyviTia.DB.SQLJoinStmt
            End If

        Catch ex As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            ' In debug mode the caller receives an empty string and uses it as the FROM text.
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Replaces the parent's data sets, checks the join statement and, outside JET, that the file
    ''' exists. It then opens the connection, loads the schema, optionally counts rows for progress,
    ''' and reads every row of the MakeSelect query through AddDataItem. Returns DataHolder.Count,
    ''' or -1 on any failure or on cancel.
    ''' </summary>
    Friend Function JetRead() As Integer
        ' Starts at -1 so that the first successful Read makes it 0, the index of the row being
        ' added.
        Dim j As Integer = -1
        Dim MyOleDbDataReader As OleDbDataReader = Nothing

        Try
            ' The sets are replaced before anything can fail, so a failed or cancelled read leaves
            ' them empty.
            cyviTia.DataHolder = New a_cyviTiaSet
            cyviTia.DataUpdated = New a_cyviTiaSet


            Try
                ' In VB a Nothing string compares equal to "", so a missing statement is caught
                ' here too. This error goes to cyviTiaException in both modes and returns -1
                ' without rethrowing.
                If cyviTia.DB.SQLJoinStmt = "" Then
                    Throw New InvalidOperationException("cyviTia.DB.SQLFromClause must be defined for table: " & cyviTia.DB.TableName)
                End If
            Catch ex As Exception
                modUtils.cyviTiaException(ex, "")
                j = -1
                GoTo LabelExit
            End Try

            ' OleDbConnection.Provider is the provider named in the connection string; an empty
            ' one leads to the error branch at the end, which reports through cyviTiaException in
            ' both modes and returns -1.
            If Not OleDbConnection.Provider = "" Then
                ' con.Provider: Regrouper uses the jet provider for MSFT Jet (access, xls, tab, csv, etc..), other providers are used.
                Dim OpenType As Boolean = True
                Try
                    ' Applies to MDB, XLS, DBF and any other non-JET format reaching here, and
                    ' checks PathName and FileName joined with a backslash.
                    If cyviTia.DB.DBFormat <> cyviTia.dbFormat.JET Then
                        ' With a JET connection, a file may not yet be open so checking for it's existance would be meaningless... 
                        If My.Computer.FileSystem.FileExists(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName) = False Then
                            Try
                                Throw New InvalidOperationException("cyviTia.Read -- Database not found -> " & cyviTia.DB.PathName & "\" & cyviTia.DB.FileName & " <- Cannot perform read.")
                            Catch ex As Exception
                                If cyviTia.Debug.UseDebugMode = False Then
                                    cyviTia.Debug.Exception = ex
                                    Throw New InvalidOperationException(ex.Message)
                                End If
                                cyviTiaException(ex, "")
                                j = -1
                                GoTo LabelExit
                            End Try
                        End If
                    End If
                Catch ex As Exception
                    If cyviTia.Debug.UseDebugMode = False Then
                        cyviTia.Debug.Exception = ex
                        Throw New InvalidOperationException(ex.Message)
                    End If
                    modUtils.cyviTiaException(ex, "")
                    j = -1
                    GoTo LabelExit
                End Try

                If OpenType = True Then
                    Try
                        If OleDbConnection.State = ConnectionState.Closed Then
                            ' The connection is not open, open it
                            OleDbConnection.Open()
                        End If
                    Catch ex As Exception
                        ' Outside debug mode this rethrows without storing Debug.Exception; in
                        ' debug mode it shows the error, breaks into the debugger and then
                        ' continues to the schema step.
                        If cyviTia.Debug.UseDebugMode = False Then
                            Throw New InvalidOperationException(ex.Message)
                        End If
                        MyMsgBox.Show("Error Opening OleDbConnection: " & cyviTia.DB.TableName & " ---- Error Details --- " & ex.Message & " -- " & ex.StackTrace)
                        Diagnostics.Debugger.Break()
                    End Try
                    ' Fetch the database schema and update cyviTia's schema object which has information
                    ' about field names, types, and indices...
                    If cyviTia.Schema.GetDatabaseSchema = False Then
                        OleDbConnection.Close()

                        j = -1
                        GoTo LabelExit
                    End If

                    ' Both stay 0 when no progress form exists, so no progress updates are made
                    ' during the loop.
                    Dim count As Integer = 0
                    Dim m As Integer = 0

                    If Not cyviTia.Progress.ProgressForm Is Nothing Then
                        count = GetCountJET()
                        If count = -1 Then
                            OleDbConnection.Close()
                            j = -1
                            GoTo LabelExit
                        End If

                        ' The returned value is used below as the row interval between progress
                        ' updates.
                        m = pbSetup(count)
                    End If

                    Dim SelectStmt As String = MakeSelect()

                    OleDBCmd.Connection = OleDbConnection
                    OleDBCmd.CommandText = SelectStmt

                    Try
                        MyOleDbDataReader = OleDBCmd.ExecuteReader()
                    Catch su As Exception
                        If cyviTia.Debug.UseDebugMode = False Then
                            cyviTia.Debug.Exception = su
                            Throw New InvalidOperationException(su.Message)
                        End If
                        cyviTiaException(su, "Query: " & SelectStmt & " caused an exception.")
                        j = -1
                        GoTo LabelExit
                    End Try


                    ' Progress code:
                    Try
                        ' True only for the first row passed to AddDataItem; it is cleared after
                        ' that row, so rows 2 onward get False.
                        Dim b As Boolean = True
                        While MyOleDbDataReader.Read = True
                            j = j + 1
                            Try
                                ' Runs on rows 0, 1000, 2000 and so on, pumping the message loop
                                ' so a cancel request set from the UI can be seen; a cancel closes
                                ' reader and connection and returns -1.
                                If j Mod 1000 = 0 Then
                                    System.Windows.Forms.Application.DoEvents()
                                    If cyviTia.DB.ReadOptions.CancelRequest = True Then
                                        cyviTia.DB.ReadOptions.CancelRequest = False
                                        MyOleDbDataReader.Close()
                                        OleDbConnection.Close()
                                        j = -1
                                        GoTo LabelExit
                                    End If
                                End If
                                If AddDataItem(MyOleDbDataReader, b) = -1 Then
                                    Throw New InvalidOperationException("Unspecified error in cyviTia internal AddDataItem logic")
                                End If
                            Catch ex As Exception
                                If cyviTia.Debug.UseDebugMode = False Then
                                    cyviTia.Debug.Exception = ex
                                    Throw New InvalidOperationException(ex.Message)
                                End If
                                modUtils.cyviTiaException(ex, "")
                                j = -1
                                GoTo LabelExit
                            End Try

                            b = False

                            ' update the progress
                            If m > 0 Then
                                If j Mod m = 0 Then
                                    PbUpdate(j, count, False)
                                End If
                            End If
                            ' j is the zero-based index of the row just added, so the loop stops
                            ' once j + 1 reaches MaxRecords. With MaxRecords = 100 it ends after
                            ' row index 99, so 100 rows are handled. A MaxRecords of 0 or less
                            ' reads every row.
                            If cyviTia.DB.ReadOptions.MaxRecords > 0 Then
                                ' The while loop cannot stop on the reader alone when MaxRecords
                                ' is set, so the cap is checked after each row is added.
                                If j + 1 >= cyviTia.DB.ReadOptions.MaxRecords Then
                                    Exit While
                                End If
                            End If
                        End While
                        ' The row counter is replaced by the holder's count; after 100 rows j is
                        ' 99, but the value returned is whatever DataHolder.Count reports.
                        j = cyviTia.DataHolder.Count
                    Catch e As Exception
                        If cyviTia.Debug.UseDebugMode = False Then
                            cyviTia.Debug.Exception = e
                            Throw New InvalidOperationException(e.Message)
                        End If
                        ' Both branches throw, so any failure in the loop reaches the outer Catch
                        ' of this function.
                        Throw New InvalidOperationException("cyviTia.Reader -  OleDbException on Table:" & cyviTia.DB.TableName & " ---- Error Details --- ")
                    End Try

                    ' A final update with True follows the loop, but only when a progress interval
                    ' was set up.
                    If m > 0 Then
                        PbUpdate(j, count, True)
                    End If

                    MyOleDbDataReader = Nothing

                    ' Close the connection 
                    OleDbConnection.Close()
                End If
            Else
                If OleDbConnection.Provider = "" Then
                    Try
                        Throw New InvalidOperationException("cyviTia.db.JETConnectionString was not specified for this table: " & cyviTia.DB.TableName)
                    Catch ex As Exception
                        modUtils.cyviTiaException(ex, "")
                        j = -1
                        GoTo LabelExit
                    End Try
                End If
            End If

' Reached both normally and through every GoTo, so it returns the count or -1.
LabelExit:
            Return j


        Catch ex As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            JetRead = -1
        End Try


    End Function

    Friend Function MySqlRead() As Integer

    End Function

End Class
