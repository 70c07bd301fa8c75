' Writes the object's records out in two ways: TabWrite streams them to a flat file, optionally
' gzip-compressed, and JetWrite inserts them row by row through an OLE DB connection. Both read
' shared cyviTia state: DB settings, the Setup field map, DataHolder rows, the progress bar and
' the debug flags. Both cap output at WriteOptions.MaxRecords and skip rows whose SkipFieldIsBlank
' column is empty. Errors follow one pattern: outside debug mode the exception is stored in
' Debug.Exception and rethrown as InvalidOperationException, while in debug mode it goes to
' cyviTiaException and the method returns -1. For a merged table TabWrite leaves the gzip writer
' open, so a later call with Read_IsMerged set keeps writing into the same compressed file.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO.Directory
Imports System.IO.File
Imports System.IO.Path
Imports System.Xml.XPath
Imports System.IO.StringReader
Imports System.IO.StreamReader
Imports System.IO
Imports System.IO.Compression

#Region "Interface wrapper"
Partial Class a_cyviTia_IO
    Implements System.IDisposable

    ''' <summary>
    ''' On success no Return runs, so the caller gets the Int32 default of 0. The steps run in a
    ''' fixed order: check compression, remove the old file, open the writer, write the header line,
    ''' write each record, then close the writer or, for a merged table, append MergedFileKey and
    ''' keep it open.
    ''' </summary>
    Friend Function TabWrite() As Int32
        'Returns -1 if an error occurred
        Dim num As Int32
        ' This is the number of rows between progress bar steps. It is only assigned when a
        ' progress form and bar exist, and only read under the same check.
        Dim pbcount As Int32
        LookupPerformed = False
        Try
            ' The format check runs before a merged table forces compression on, so only a
            ' compression flag set by the caller is tested against TAB.
            If cyviTia.DB.UseCompression = True Then
                If Not cyviTia.DB.DBFormat = CyviTia.dbFormat.TAB Then
                    Throw New System.InvalidOperationException("CyviTia.Setup.IOCompression is only supported for TAB formats for this release.")
                End If
            End If
            ' A merged table is always written compressed, whatever the caller set.
            If Not cyviTia._MergedTable Is Nothing Then
                cyviTia.DB.UseCompression = True
            End If
            'Write File
            Dim goahead As Boolean = True
            ' When an earlier call already opened the merged stream and this read is merged too,
            ' the existing file is the one still being written, so it must not be deleted.
            If MergedInitialized = True And cyviTia.Read_IsMerged = True Then
                goahead = False
            End If
            If goahead Then
                If My.Computer.FileSystem.FileExists(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName) = True Then
                    Try
                        ' The old file goes to the recycle bin where there is one, and only
                        ' error dialogs are shown.
                        Try
                            My.Computer.FileSystem.DeleteFile(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                        Catch exBin As Exception
                            ' No recycle bin (Mono): the old file is deleted outright.
                            System.IO.File.Delete(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName)
                        End Try
                    Catch ex As Exception
                        ' This throw happens inside the outer Try, so the outer handler catches it
                        ' and stores and rethrows a wrapper with the same message.
                        If cyviTia.Debug.UseDebugMode = False Then
                            cyviTia.Debug.Exception = ex
                            Throw New InvalidOperationException(ex.Message)
                        End If
                        cyviTiaException(ex, "")
                        Return -1
                    End Try
                End If
            End If
            Try
                If cyviTia.DB.UseCompression Then
                    ' The FileStream, GZipStream and StreamWriter chain is rebuilt unless a merged
                    ' stream is already open from an earlier call. FileMode.Create truncates any
                    ' leftover file.
                    If MergedInitialized = False Or cyviTia.Read_IsMerged = False Then
                        mem = New FileStream(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName, FileMode.Create)
                        gz = New GZipStream(mem, CompressionMode.Compress)
                        sw = New StreamWriter(gz)
                    End If
                Else
                    ' False means the file is overwritten, not appended to.
                    _Writer = New StreamWriter(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName, False)
                End If

                Dim s As String = ""
                ' With a merged table, its Setup replaces this object's, so headers and columns
                ' come from the merged table's field map.
                If Not cyviTia._MergedTable Is Nothing Then
                    cyviTia.Setup = cyviTia._MergedTable.Setup
                End If
                'Write Headers
                For num = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                    ' Empty field names mark unused slots. They get no header entry here and no
                    ' value in the record loop, so header and record columns stay aligned.
                    If cyviTia.Setup.FieldMap.DbFields(num) <> "" Then
                        s &= cyviTia.Setup.FieldMap.DbFields(num) & eoField
                    End If
                Next
                s += eoLine
                ' The header line is written only for TAB, so DELIMDQUOTE files carry none.
                If cyviTia.DB.DBFormat = CyviTia.dbFormat.TAB Then
                    If cyviTia.DB.UseCompression Then sw.Write(s) Else _Writer.Write(s)
                End If


                ' These progress values use DataHolder as it is before a merged table's holder is
                ' swapped in below.
                If Not (cyviTia.Progress.ProgressForm Is Nothing OrElse cyviTia.Progress.ProgressBar Is Nothing) Then
                    cyviTia.Progress.ProgressBar.Minimum = 0
                    cyviTia.Progress.ProgressBar.Maximum = cyviTia.DataHolder.Count
                    cyviTia.Progress.ProgressBar.Value = 0
                    ' The bar steps about 25 times over the run. CInt rounds, so 1000 rows give 40
                    ' and 10 rows give 0, which is raised to 1 so the Mod below never divides by
                    ' zero.
                    pbcount = CInt(cyviTia.DataHolder.Count / 25)
                    If pbcount = 0 Then pbcount = 1
                    cyviTia.Progress.ProgressBar.Visible = True
                End If

                'Write Records
                If Not cyviTia._MergedTable Is Nothing Then
                    cyviTia.DataHolder = cyviTia._MergedTable.DataHolder
                End If
                Dim max As Int32 = cyviTia.DataHolder.Count
                ' For example, 500 rows with MaxRecords 100 write the first 100, while MaxRecords
                ' 0 or 600 writes all 500.
                If cyviTia.DB.WriteOptions.MaxRecords > 0 Then
                    If cyviTia.DB.WriteOptions.MaxRecords < cyviTia.DataHolder.Count Then
                        max = cyviTia.DB.WriteOptions.MaxRecords
                    End If
                End If
                For rownum As Int32 = 0 To max - 1
                    Dim row As a_cyviTiaSet = CType(cyviTia.DataHolder.Item(rownum), a_cyviTiaSet)
                    Try
                        If Not (cyviTia.Progress.ProgressForm Is Nothing OrElse cyviTia.Progress.ProgressBar Is Nothing) Then
                            ' The bar only moves when it would not pass Maximum. With 1000 rows
                            ' and a step of 40, the last step lands exactly on 1000.
                            If (rownum Mod pbcount = 0) And cyviTia.Progress.ProgressBar.Value + pbcount <= cyviTia.Progress.ProgressBar.Maximum Then
                                cyviTia.Progress.ProgressBar.Value += pbcount
                            End If
                        End If
                        s = ""
                        ' Once this is cleared the row is still built, but it is never written.
                        Dim appendRecord As Boolean = True
                        Select Case cyviTia.DB.DBFormat
                            Case CyviTia.dbFormat.TAB
                                For col As Int32 = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                                    If cyviTia.Setup.FieldMap.DbFields(col) <> "" Then
                                        ' SkipFieldIsBlank holds a column index, and -1 turns the
                                        ' check off. The check never applies to a Binary column.
                                        If Not cyviTia.DB.WriteOptions.SkipFieldIsBlank = -1 Then
                                            If col = cyviTia.DB.WriteOptions.SkipFieldIsBlank And cyviTia.Setup.FieldMaps.FieldOverrideType(col) <> CyviTia.DataType.Binary Then
                                                If row(col) Is Nothing Or StripTab(CType(row(col), String)) = "" Then
                                                    appendRecord = False
                                                End If
                                            End If
                                        End If
                                        ' Binary values and all encrypted values are
                                        ' length-prefixed rather than delimited: six zero-padded
                                        ' digits, then the text, so "abc" becomes "000003abc". No
                                        ' eoField follows, so a reader must use the count to find
                                        ' where the next field starts.
                                        If cyviTia.Setup.FieldMaps.FieldOverrideType(col) = CyviTia.DataType.Binary Or cyviTia.DB.UseEncryption Then
                                            If Not row(col) Is Nothing Then
                                                Dim value As String = CType(row(col), String)
                                                If cyviTia.DB.UseEncryption Then
                                                    value = Encrypt.Encryptit(value)
                                                End If
                                                ' The cap keeps the length within six digits.
                                                If value.Length > 999990 Then
                                                    value = value.Substring(0, 999990)
                                                End If
                                                s += value.Length.ToString("000000")
                                                s += value
                                            Else
                                                ' A missing value is written as length zero.
                                                s += "000000"
                                            End If
                                        Else
                                            If Not row(col) Is Nothing Then
                                                Dim sb As New Text.StringBuilder(row(col).ToString)
                                                ' Delimiter characters inside a value become spaces,
                                                ' so the value cannot split into extra fields or
                                                ' lines.
                                                sb.Replace(eoField, " ")
                                                sb.Replace(eoLine, " ")
                                                s = s & sb.ToString & eoField
                                                sb = Nothing
                                            Else
                                                s += eoField
                                            End If
                                        End If
                                    End If
                                Next
                                s += eoLine
                            ' In this format the first item of each row is written as the
                            ' whole record, ended by eoLine, and no header is written.
                            Case CyviTia.dbFormat.DELIMDQUOTE
                                s = CStr(row.Item(0)) & eoLine
                        End Select
                        ' For formats other than TAB and DELIMDQUOTE, s stays empty here, so the
                        ' write adds nothing to the file.
                        If appendRecord Then
                            If cyviTia.DB.UseCompression Then sw.Write(s) Else _Writer.Write(s)
                        End If
                    Catch ex As Exception
                        ' A failure on any row ends the whole write.
                        If cyviTia.Debug.UseDebugMode = False Then
                            cyviTia.Debug.Exception = ex
                            Throw New InvalidOperationException(ex.Message)
                        End If
                        cyviTiaException(ex, "")
                        Return -1
                    End Try
                Next

                ' For a merged table the writer stays open after MergedFileKey, so the next call
                ' can keep writing into the same gzip stream. Otherwise, closing the StreamWriter
                ' also closes the GZipStream and FileStream beneath it, which finishes the
                ' compressed data.
                If cyviTia.DB.UseCompression Then
                    If Not cyviTia._MergedTable Is Nothing Then
                        sw.Write(MergedFileKey)
                    Else
                        sw.Close()
                        sw.Dispose()
                        sw = Nothing
                    End If
                Else
                    _Writer.Close()
                    _Writer.Dispose()
                    _Writer = Nothing
                End If
                If Not cyviTia._MergedTable Is Nothing Then
                    ' This marks the merged stream as open, which makes later merged calls skip
                    ' deleting the file and reopening the stream.
                    MergedInitialized = True
                End If
            Catch ex As Exception
                If cyviTia.Debug.UseDebugMode = False Then
                    cyviTia.Debug.Exception = ex
                    Throw New InvalidOperationException(ex.Message)
                End If
                cyviTiaException(ex, "")
                Return -1
            End Try
        Catch ex As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' This never returns True. A binary field is reported by an exception, or in debug mode by
    ''' cyviTiaException followed by False.
    ''' </summary>
    Private Function DataIsInvalid() As Boolean
        Try
            ' Returning this default is the only normal exit.
            DataIsInvalid = False
            Dim k As Int32
            For k = 0 To cyviTia.Setup.FieldMaps.DataType.Count - 1
                Dim DataType As Object = cyviTia.Setup.FieldMaps.DataType(k)
                ' DataType is held as Object, so this comparison with the enum value is resolved
                ' at run time.
                If DataType = CyviTia.DataType.Binary Then
                    ' The field name comes from FieldMap.DbFields at the same index, so that list
                    ' is read in step with FieldMaps.DataType.
                    Throw New System.InvalidOperationException("Field: " & cyviTia.Setup.FieldMap.DbFields(k) & " is a Binary type which is not supported for output at this time.")
                End If
            Next
        Catch ex As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Inserts the records into TableName through the OLE DB connection. With AtIndex, only the
    ''' row at cyviTia.Index is written, and MaxRecords and the progress bar are ignored.
    ''' </summary>
    Friend Function JetWrite(Optional ByVal AtIndex As Boolean = False) As Int32
        ' As in TabWrite, success falls through with the Int32 default of 0.
        Try
            ' Without a caller-initialized connection, the schema is loaded first over a
            ' connection opened just for that and closed again. A schema failure ends the write
            ' with -1.
            If cyviTia.ConnectionInitialized = False Then
                If OleDbConnection.State = ConnectionState.Closed Then OleDbConnection.Open()
                If Not cyviTia.Schema.GetDatabaseSchema() Then
                    OleDbConnection.Close()
                    Return -1
                End If
                OleDbConnection.Close()
            End If
            If MultiTableSQL() Then
                Throw New InvalidOperationException("cyviTia.Write and cyviTia.Insert does not function when more than one table is specified.")
            End If
            LookupPerformed = False
            OleDBCmd.Connection = OleDbConnection
            If (OleDbConnection.State = ConnectionState.Closed) Then OleDbConnection.Open()
            ' There are three table modes. Append keeps existing rows. FileToBeDeleted removes the
            ' database file and recreates the table with CreateTable. Otherwise the rows are
            ' cleared with Delete From and the table is kept.
            If Not cyviTia.DB.WriteOptions.AppendRecords Then
                If cyviTia.DB.WriteOptions.FileToBeDeleted Then
                    If My.Computer.FileSystem.FileExists(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName) Then
                        Try
                            ' The open connection holds the file, so it is closed before the
                            ' delete and reopened after it.
                            If OleDbConnection.State = ConnectionState.Open Then OleDbConnection.Close()
                            If My.Computer.FileSystem.FileExists(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName) Then
                                My.Computer.FileSystem.DeleteFile(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName)
                            End If
                        Catch ex As Exception
                            If cyviTia.Debug.UseDebugMode = False Then
                                cyviTia.Debug.Exception = ex
                                Throw New InvalidOperationException(ex.Message)
                            End If
                            cyviTiaException(ex, "")
                            Return -1
                        End Try
                        OleDbConnection.Open()
                    End If
                    OleDBCmd.CommandText = CreateTable()
                    Try
                        OleDBCmd.ExecuteNonQuery()
                    Catch ex As Exception
                        If cyviTia.Debug.UseDebugMode = False Then
                            cyviTia.Debug.Exception = ex
                            Throw New InvalidOperationException(ex.Message)
                        End If
                        cyviTiaException(ex, "")
                        Return -1
                    End Try
                Else
                    OleDBCmd.CommandText = "Delete From " & cyviTia.DB.TableName
                    Try
                        OleDBCmd.ExecuteNonQuery()
                    Catch ex As Exception
                        If cyviTia.Debug.UseDebugMode = False Then
                            cyviTia.Debug.Exception = ex
                            Throw New InvalidOperationException(ex.Message)
                        End If
                        cyviTiaException(ex, "")
                        Return -1
                    End Try
                End If
            End If
            Dim pbcount As Int32 = 0
            ' pbcount stays 0 for a single-row write or when there is no progress form, which
            ' turns off the per-row updates below.
            If AtIndex = False And Not cyviTia.Progress.ProgressForm Is Nothing Then pbcount = pbSetup(cyviTia.DataHolder.Count)
            Dim LoopMax As Int32 = cyviTia.DataHolder.Count
            If cyviTia.DB.WriteOptions.MaxRecords > 0 Then
                If cyviTia.DB.WriteOptions.MaxRecords < cyviTia.DataHolder.Count Then
                    LoopMax = cyviTia.DB.WriteOptions.MaxRecords
                End If
            End If
            Dim LoopStart As Int32 = 0
            ' A single-row write ignores MaxRecords, so with Index 7 the loop covers only row 7.
            If AtIndex Then

                LoopStart = cyviTia.Index
                LoopMax = cyviTia.Index + 1
            End If
            For irow As Int32 = LoopStart To LoopMax - 1
                cyviTia.DataRow = CType(cyviTia.DataHolder(irow), a_cyviTiaSet)
                Dim append As Boolean = True
                If Not cyviTia.DB.WriteOptions.SkipFieldIsBlank = -1 Then
                    ' The default indexer reads the row at Index, so Index is moved to each row
                    ' checked and is left on the last one.
                    cyviTia.Index = irow
                    If cyviTia(cyviTia.DB.WriteOptions.SkipFieldIsBlank) = "" Then append = False
                End If
                If append Then
                    Try
                        If pbcount > 0 And Not AtIndex Then
                            If (irow Mod pbcount = 0) Then _
                            PbUpdate(irow, cyviTia.DataHolder.Count, False)
                        End If
                    Catch ex As Exception
                        If cyviTia.Debug.UseDebugMode = False Then
                            cyviTia.Debug.Exception = ex
                            Throw New InvalidOperationException(ex.Message)
                        End If
                        cyviTiaException(ex, "")
                        Return -1
                    End Try

                    Dim InsertScript As String = ""
                    Try
                        ' MakeInsert is called only after DataRow has been set to this row.
                        InsertScript = MakeInsert()
                    Catch ex As Exception
                        If cyviTia.Debug.UseDebugMode = False Then
                            cyviTia.Debug.Exception = ex
                            Throw New InvalidOperationException(ex.Message)
                        End If
                        cyviTiaException(ex, "")
                        Return -1
                    End Try

                    OleDBCmd.CommandText = InsertScript
                    Try
                        OleDBCmd.ExecuteNonQuery()
                    Catch ex As OleDbException
                        If cyviTia.Debug.UseDebugMode = False Then
                            cyviTia.Debug.Exception = ex
                            Throw New InvalidOperationException(ex.Message)
                        End If
                        cyviTiaException(ex, "")
                        Return -1
                    End Try
                End If
            Next
            ' This sets the bar to its end even when no per-row updates ran.
            If AtIndex = False Then PbUpdate(cyviTia.DataHolder.Count, cyviTia.DataHolder.Count, True)
            ' A connection the caller initialized is left open for further use.
            If cyviTia.ConnectionInitialized = False Then OleDbConnection.Close()
        Catch ex As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            Return -1
        End Try
    End Function

End Class

#End Region
