' Reads one table from a delimited file, plain or gzip-compressed, into cyviTia.DataHolder, and
' keeps a parallel DataUpdated list with one Nothing entry per stored record. TabRead first checks
' the compression and encryption options. It then opens either the shared chain of FileStream mem,
' GZipStream gz and reader sr, or the plain _Reader, and may make a counting pass to size the
' progress bar. Next it reads the header row, matches each setup DbField to a header column in
' TabFieldPos, and loops over records, splitting each by TAB, CSV or TEXT rules and copying the
' mapped columns into cyviTia.DFields. Binary or encrypted fields take a separate length-prefixed
' path that stores fields in file order. When a merged table is set, the streams and the
' MergedInitialized flag persist across calls, so successive calls read successive sections of one
' file; otherwise the streams are closed before returning.
Option Explicit On 

Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports telmeLor.CyviTia

Partial Friend Class a_cyviTia_IO
    Implements IDisposable

    ''' <summary>
    ''' Loads the table described by cyviTia.DB into cyviTia.DataHolder and returns the number of
    ''' records held. It returns -1 on cancellation, on a header mismatch outside debug mode, or
    ''' on a bad record. For a merged table the streams stay open between calls, so each call
    ''' continues where the previous table stopped.
    ''' </summary>
    Friend Function TabRead() As Integer
        Dim i As Integer
        Dim intQuo As Boolean
        Dim StrInChar As Integer
        Dim boolSetAdd As Boolean
        Dim intFieldPosition As Integer
        Dim a_cyviTiaTabS1 As a_cyviTiaSet
        ' Outside a merged continuation the shared stream fields start empty, so the Finally block
        ' only disposes streams opened by this call.
        If Not MergedInitialized Then
            mem = Nothing
            gz = Nothing
            sr = Nothing
        End If

        ' The function result doubles as the running record counter; it is overwritten with
        ' DataHolder.Count at the end, and an early Exit Function leaves it at 0.
        TabRead = 0

        Try

            ' Compression and encryption are accepted only for TAB tables, and encryption also
            ' requires compression; as a result the CSV branches below always read through
            ' _Reader.
            If cyviTia.DB.UseCompression Then
                If Not cyviTia.DB.DBFormat = dbFormat.TAB Then
                    Throw New System.InvalidOperationException("CyviTia.Setup.IOCompression is only supported for TAB formats for this release.")
                End If

            End If
            If cyviTia.DB.UseEncryption Then
                If Not cyviTia.DB.DBFormat = dbFormat.TAB Then
                    Throw New System.InvalidOperationException("CyviTia.Setup.UseEncryption is only supported for TAB formats for this release.")
                End If
            End If
            If cyviTia.DB.UseEncryption And Not cyviTia.DB.UseCompression Then
                Throw New System.InvalidOperationException("CyviTia.Setup.UseEncryption must be used with DB.UseCompression.")
            End If


            ' a_cyviTiaTabS1 collects the upper-cased header names in file column order.
            a_cyviTiaTabS1 = New a_cyviTiaSet()

            ' The existence check is skipped on later merged calls, which keep reading the stream
            ' that is already open.
            If Not MergedInitialized Then
                If Not My.Computer.FileSystem.FileExists(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName) Then
                    Throw New System.InvalidOperationException("cyviTia.Read -- Database not found -> " & cyviTia.DB.PathName & "\" & cyviTia.DB.FileName & " <- Cannot perform read.")
                End If
            End If


            If cyviTia.DB.UseCompression Then
                ' A new decompression chain is built unless this is a merged continuation with
                ' both MergedInitialized and Read_IsMerged true; in that case sr keeps its
                ' position after the previous table's end marker.
                If Not MergedInitialized Or Not cyviTia.Read_IsMerged Then

                    Try
                        mem = New FileStream(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName, FileMode.OpenOrCreate, FileAccess.Read, FileShare.Read)

                    Catch exMem As Exception
                        Throw

                    End Try


                    ' The StreamReader reads decoded characters from the GZipStream, which in turn
                    ' pulls compressed bytes from mem.
                    gz = New System.IO.Compression.GZipStream(mem, System.IO.Compression.CompressionMode.Decompress)
                    sr = New StreamReader(gz)
                End If

            Else
                ' The plain reader is recreated on every call, merged or not.
                _Reader = New StreamReader(cyviTia.DB.PathName & "\" & cyviTia.DB.FileName)

            End If

            ' For a merged table its Setup replaces the current one before field mapping, so
            ' DbFields and the skip-blank settings used below come from it.
            If Not cyviTia._MergedTable Is Nothing Then cyviTia.Setup = cyviTia._MergedTable.Setup

            ' ProgressInterval stays 0 unless the counting pass runs; the progress updates test
            ' ProgressInterval > 0, so Mod never divides by zero.
            Dim ProgressInterval As Integer

            i = 0

            ' The counting pass runs only when a progress form and bar are both set, and for a
            ' merged file only on the first call.
            If Not cyviTia.Progress.ProgressForm Is Nothing AndAlso Not cyviTia.Progress.ProgressBar Is Nothing AndAlso Not MergedInitialized Then

                ' i counts the records (eintLine marks); the file is then read again from
                ' its start.
                If cyviTia.DB.UseCompression Then
                    ' Counting consumes the stream, and the count includes the header line's
                    ' terminator as well as each record's.
                    While sr.Peek() >= 0
                        If sr.Read() = eintLine Then i += 1
                    End While
                    ' A GZipStream cannot be rewound, so the underlying FileStream is reset to 0
                    ' and a fresh GZipStream and StreamReader are built on it.
                    mem.Position = 0
                    gz = New System.IO.Compression.GZipStream(mem, System.IO.Compression.CompressionMode.Decompress)
                    sr = New StreamReader(gz)
                Else
                    While _Reader.Peek() >= 0
                        If _Reader.Read() = eintLine Then i += 1
                    End While
                    ' Resetting BaseStream alone is not enough: DiscardBufferedData drops
                    ' characters the reader has already buffered, which would otherwise be
                    ' returned before the file's start.
                    _Reader.BaseStream.Position = 0
                    _Reader.DiscardBufferedData()
                End If

                cyviTia.Progress.ProgressBar.Minimum = 0
                cyviTia.Progress.ProgressBar.Maximum = i
                cyviTia.Progress.ProgressBar.Value = 0
                ' Aims for about 25 bar steps; 1000 lines gives 40. The division is floating and
                ' rounds to Integer, so 12 lines gives 0.48, which rounds to 0 and is then forced
                ' to 1.
                ProgressInterval = i / 25
                If ProgressInterval = 0 Then ProgressInterval = 1
                cyviTia.Progress.ProgressBar.Visible = True

            End If

            '  Creates and loops thr the field names at the top of the sequential file 
            '  and creates a dataset(TabFieldPos) which holds the position of the row 
            '  in the sequential file. This handles databases with odd column orders

            Dim intC As Integer
            Dim strIn As String

            Dim StrHold As String
            intC = 0
            StrHold = ""
            Select Case cyviTia.DB.DBFormat
                Case dbFormat.TAB
                    ' The header is read one character at a time up to the first eintLine rather
                    ' than with ReadLine, so the line terminator is whatever eintLine holds.
                    Dim StrInTemp As New StringBuilder(99)
                    If cyviTia.DB.UseCompression Then
                        Try
                            While sr.Peek >= 0
                                StrInChar = sr.Read
                                ' Each read value is turned into one character with ChrW; the
                                ' terminator itself is not kept.
                                If StrInChar = eintLine Then
                                    Exit While
                                Else
                                    StrInTemp.Append(ChrW(StrInChar))
                                End If

                            End While
                            strIn = StrInTemp.ToString()
                        Catch exHeader As Exception
                            ' A failed header read flags ReadError and leaves through Finally with
                            ' the result still 0, not -1.
                            cyviTia.ReadError = True
                            Exit Function
                        End Try
                    Else
                        While _Reader.Peek >= 0
                            StrInChar = _Reader.Read
                            If StrInChar = eintLine Then
                                Exit While
                            Else
                                StrInTemp.Append(ChrW(StrInChar))
                            End If

                        End While
                        strIn = StrInTemp.ToString()
                    End If
                    ' Each pass cuts one name from intC up to the next eoField. The For stops at
                    ' the last character at the latest, so intC always advances and the loop ends.
                    ' Example: for ID, a delimiter, then NAME (7 characters), the first pass stops
                    ' at index 2 and takes Substring(0, 2) = ID, and intC becomes 3. The second
                    ' pass reaches index 6, the last, and takes Substring(3, 4) = NAME. A trailing
                    ' delimiter is excluded, and two adjacent delimiters yield an empty name.
                    While intC <= strIn.Length - 1
                        For i = intC To strIn.Length - 1
                            If strIn.Substring(i, 1) = eoField Or i = strIn.Length - 1 Then
                                If i = strIn.Length - 1 Then
                                    If strIn.Substring(i, 1) = eoField Then
                                        StrHold = strIn.Substring(intC, i - intC)
                                    Else
                                        StrHold = strIn.Substring(intC, i - intC + 1)
                                    End If
                                Else
                                    StrHold = strIn.Substring(intC, i - intC)
                                End If

                                intC = i + 1
                                Exit For
                            End If
                        Next

                        boolSetAdd = a_cyviTiaUtil.InternalRemoveSingleQuotes(StrHold)
                        ' Names are stored upper-cased, and the mapping below also compares
                        ' upper-cased, so header case in the file does not matter.
                        a_cyviTiaTabS1.Add(StrHold.ToUpper())
                    End While


                    ' With SkipFieldNotExist the header list is padded with empty names up to the
                    ' DbFields count; this raises the counts that the mapping and the
                    ' row-splitting steps compare against.
                    If cyviTia.DB.SkipFieldNotExist Then
                        Do Until a_cyviTiaTabS1.Count >= cyviTia.Setup.FieldMap.DbFields.Count
                            a_cyviTiaTabS1.Add("")
                        Loop
                    End If

                Case dbFormat.CSV

                    Dim boolInQuo As Boolean
                    ' CSV headers can use ReadLine because CSV tables are never compressed.
                    strIn = _Reader.ReadLine()
                    ' Same cutting scheme as the TAB header, but a comma only ends a name while
                    ' boolInQuo is false; each double quote toggles it, so quoted names may
                    ' contain commas.
                    While intC <= strIn.Length - 1
                        boolInQuo = False
                        For i = intC To strIn.Length - 1
                            If strIn.Substring(i, 1) = """" Then boolInQuo = Not boolInQuo
                            If strIn.Substring(i, 1) = ","c And Not boolInQuo Or i = strIn.Length - 1 Then
                                If i = strIn.Length - 1 Then
                                    If strIn.Substring(i, 1) = "," Then
                                        StrHold = strIn.Substring(intC, i - intC)
                                    Else
                                        StrHold = strIn.Substring(intC, i - intC + 1)
                                    End If
                                Else
                                    StrHold = strIn.Substring(intC, i - intC)
                                End If

                                intC = i + 1
                                Exit For
                            End If
                        Next
                        boolSetAdd = a_cyviTiaUtil.InternalRemoveSingleQuotes(StrHold)
                        boolSetAdd = cyviTia.Util.RemoveDoubleQuotes(StrHold)
                        a_cyviTiaTabS1.Add(StrHold.ToUpper())
                    End While

                    If cyviTia.DB.SkipFieldNotExist Then
                        Do Until a_cyviTiaTabS1.Count >= cyviTia.Setup.FieldMap.DbFields.Count
                            a_cyviTiaTabS1.Add("")
                        Loop
                    End If

            End Select

            ' a_cyviTiaTabS2 holds one marker per DbField: Y when a header column matched, empty
            ' otherwise.
            Dim a_cyviTiaTabS2 As New System.Collections.ArrayList

            ' TabFieldPos(i) is the header column index for DbField i, or -1 for a field allowed
            ' to be missing; PostParse uses it to pick values from each split row.
            Dim TabFieldPos As New System.Collections.ArrayList
            '   Only Occurs for TEXT 
            '   When TEXT, the each field name is put in order of table setup as an object
            '   When TABS, the field names are arranged in table order and fields missing are 
            'marked as blank.
            Select Case cyviTia.DB.DBFormat
                ' TEXT tables have no header, so the mapping is the identity; since each TEXT row
                ' becomes a single value, only DbField 0 ever receives data.
                Case dbFormat.TEXT
                    For i = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                        TabFieldPos.Add(i)
                    Next
                Case Else
                    Dim SetValue, boolUnMatched As Boolean
                    Dim strNeed, strHave As String
                    boolUnMatched = False
                    ' For each DbField the header is scanned for a case-insensitive match and the
                    ' first matching column is taken, so duplicate header names resolve to their
                    ' leftmost column.
                    For i = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                        strNeed = cyviTia.Setup.FieldMap.DbFields(i)
                        SetValue = False
                        a_cyviTiaTabS2.Add("")
                        For intFieldPosition = 0 To a_cyviTiaTabS1.Count - 1
                            strHave = a_cyviTiaTabS1(intFieldPosition)
                            If strNeed.ToUpper() = strHave.ToUpper() Then
                                TabFieldPos.Add(intFieldPosition)
                                a_cyviTiaTabS2(i) = "Y"
                                SetValue = True
                                Exit For
                            End If
                        Next
                        If Not SetValue Then
                            ' Without this skip setting a missing field is fatal. Outside debug
                            ' mode the error goes to Debug.Exception and -1 is returned, with
                            ' Finally still running. In debug mode it is thrown and handled by the
                            ' outer Catch.
                            If Not cyviTia.DB._SkipFieldNotExist Then
                                Dim ErrText As String = "cyviTia Read --> The Field: " & cyviTia.Setup.FieldMap.DbFields(i) & " <-- was not found in the table. Perhaps the cyviTia class was modified after writing it. --> " & cyviTia.DB.TableName & ". TAB and .CSV data must contain headers in the first row."
                                If Not cyviTia.Debug.UseDebugMode Then
                                    cyviTia.Debug.Exception = New System.InvalidOperationException(ErrText)
                                    Return - 1
                                Else
                                    Throw New System.InvalidOperationException(ErrText)

                                End If

                            Else
                                ' A -1 placeholder is added only while TabFieldPos has fewer
                                ' entries than header names; once one is added, boolUnMatched
                                ' suppresses the second check below.
                                If TabFieldPos.Count < a_cyviTiaTabS1.Count Then
                                    TabFieldPos.Add(-1)
                                    boolUnMatched = True
                                End If

                            End If

                        End If

                    Next

                    ' Second pass: any DbField still unmarked when no placeholder was recorded
                    ' fails the read in the same two ways as above.
                    For i = 0 To a_cyviTiaTabS2.Count - 1
                        Dim strMatched As String
                        strMatched = a_cyviTiaTabS2(i)
                        If strMatched = "" And Not boolUnMatched Then
                            Dim ErrText As String = "Fieldname: " & cyviTia.Setup.FieldMap.DbFields(i) & " not found in the dbfields. This will result in errors"
                            If Not cyviTia.Debug.UseDebugMode Then
                                cyviTia.Debug.Exception = New System.InvalidOperationException(ErrText)
                                Return - 1
                            Else
                                Throw New System.InvalidOperationException(ErrText)

                            End If

                        End If
                    Next
            End Select
            ' ENd text option

            'End of Reading Field Headers

            Dim elem As Integer
            Dim FieldPosition As Integer
            Dim WithinFieldPosition As Integer
            ' FieldOverrideType stays Nothing unless a merged table supplies it.
            Dim FieldOverrideType As System.Collections.ArrayList = Nothing

            Dim FieldOverRide As Boolean = False
            'Rehydrate the data from the .tabs file
            'Merged loop start
            If Not cyviTia._MergedTable Is Nothing Then

                ' Any Binary override in the merged setup, or encryption, switches the record loop
                ' to the field-by-field reader; under encryption the override list is also kept
                ' whenever it has at least one entry.
                For i = 0 To cyviTia._MergedTable.Setup.FieldMaps.FieldOverrideType.Count - 1
                    If cyviTia._MergedTable.Setup.FieldMaps.FieldOverrideType(i) = DataType.Binary _
                    Or cyviTia.DB.UseEncryption Then
                        FieldOverRide = True
                        FieldOverrideType = cyviTia._MergedTable.Setup.FieldMaps.FieldOverrideType
                    End If
                Next

            End If

            If cyviTia.DB.UseEncryption Then
                FieldOverRide = True
            End If


            ' Encryption without compression was rejected earlier, so this only fires for binary
            ' overrides in an uncompressed table.
            If Not cyviTia.DB.UseCompression And FieldOverRide Then Throw New System.ApplicationException("You Must use compression on tables containing binary fields")

            ' Both lists are rebuilt on each call and grow together, one DataUpdated entry of
            ' Nothing per stored record, so their indexes line up.
            cyviTia.DataHolder = New a_cyviTiaSet()
            cyviTia.DataUpdated = New a_cyviTiaSet()
            ' Each pass reads one record; the loop ends at end of stream, at a merged end marker,
            ' on MaxRecords, or by Return on cancellation.
            While True

                If cyviTia.DB.UseCompression Then
                    If sr.EndOfStream Then Exit While

                    Dim StrInTemp As New StringBuilder(99)
                    ' Field-by-field path: fields are read one at a time so that binary content of
                    ' known length can contain delimiter characters.
                    If FieldOverRide Then
                        'will have to read field individually 
                        Dim FieldSet As New a_cyviTiaSet()
                        Dim fieldElem As Integer = 0
                        Dim BinChar As Integer
                        While True
                            Dim isBinaryField As Boolean = False

                            ' A field counts as binary when its override type is Binary or when
                            ' encryption is on, so with encryption every field is binary.
                            If Not FieldOverrideType Is Nothing Then
                                If fieldElem < FieldOverrideType.Count AndAlso FieldOverrideType(fieldElem) = DataType.Binary Then
                                    isBinaryField = True
                                ElseIf cyviTia.DB.UseEncryption Then
                                    isBinaryField = True
                                End If
                            ElseIf cyviTia.DB.UseEncryption Then
                                isBinaryField = True

                            End If


                            ' Under encryption the field loop stops once fieldElem passes the last
                            ' DataFields index.
                            If cyviTia.DB.UseEncryption _
                               And fieldElem > cyviTia.DataFields.Count - 1 Then Exit While

                            If isBinaryField Then
                                StrInTemp = New StringBuilder(99)
                                ' A binary field starts with a six-character length prefix; fewer
                                ' characters are taken if the stream ends.
                                For fieldLenDigitcnt As Integer = 6 To 1 Step -1
                                    If sr.Peek >= 0 Then
                                        BinChar = sr.Read
                                        StrInTemp.Append(ChrW(BinChar))
                                    End If
                                Next

                                ' The prefix converts to Integer by implicit string conversion, so
                                ' 000123 gives 123; a non-numeric prefix throws and is handled by
                                ' the outer Catch.
                                Dim FieldLen As Integer = StrInTemp.ToString()

                                StrInTemp = New StringBuilder(99)

                                ' Exactly FieldLen characters are taken; FieldLen also decreases
                                ' past end of stream, so the loop always ends.
                                While FieldLen > 0
                                    Try
                                        If sr.Peek >= 0 Then
                                            BinChar = sr.Read
                                            StrInTemp.Append(ChrW(BinChar))
                                        End If
                                        FieldLen -= 1
                                    Catch ex As Exception

                                    End Try
                                End While

                                ' Encrypted fields are decrypted with Encrypt.DeCryptit before
                                ' they are stored.
                                If cyviTia.DB.UseEncryption Then
                                    Dim Dec As String = Encrypt.DeCryptit(StrInTemp.ToString())
                                    FieldSet.Add(Dec)
                                Else
                                    FieldSet.Add(StrInTemp.ToString())
                                End If


                                ' Under encryption a record is complete after the last DbField: it
                                ' is stored, and one more character is read and dropped. TabRead
                                ' is not incremented here, but the final result comes from
                                ' DataHolder.Count.
                                If cyviTia.DB.UseEncryption And fieldElem = cyviTia.Setup.FieldMap.DbFields.Count - 1 Then
                                    cyviTia.DataHolder.Add(FieldSet)
                                    cyviTia.DataUpdated.Add(Nothing)
                                    BinChar = sr.Read()
                                End If


                            Else
                                ' A text field ends at eIntField or eintLine, or when its first
                                ' four characters equal Merged1 to Merged4. The marker check runs
                                ' only at length 4, so only a marker at the start of a field is
                                ' recognised.
                                StrInTemp = New StringBuilder(99)
                                While sr.Peek() >= 0
                                    StrInChar = sr.Read
                                    If StrInChar = eIntField Then
                                        Exit While
                                    End If
                                    If StrInChar = eintLine Then
                                        Exit While
                                    End If

                                    StrInTemp.Append(ChrW(StrInChar))

                                    If StrInTemp.Length = 4 Then
                                        If StrInTemp.Chars(0) = Merged1 And StrInTemp.Chars(1) = Merged2 _
                                        And StrInTemp.Chars(2) = Merged3 And StrInTemp.Chars(3) = Merged4 Then
                                            Exit While
                                        End If
                                    End If

                                End While

                                ' A captured value that trims to MergedFileKey ends the field loop
                                ' without being stored.
                                StrIn = StrInTemp.ToString()

                                ' Check for the manifest last line in the merged file and exit the table load

                                If StrIn.Trim = MergedFileKey Then Exit While

                                ' The character that stopped the read decides the action. A field
                                ' end adds the value to FieldSet. A line end stores FieldSet as it
                                ' stands as a record, counts it, resets fieldElem and leaves the
                                ' field loop.
                                If StrInChar = eIntField Then
                                    FieldSet.Add(StrIn)
                                ElseIf StrInChar = eintLine Then
                                    cyviTia.DataHolder.Add(FieldSet)
                                    cyviTia.DataUpdated.Add(Nothing)
                                    TabRead += 1

                                    fieldElem = 0
                                    ' Cancellation is polled every 1000 records; the request flag
                                    ' is cleared before -1 is returned, so the next read starts
                                    ' without it.
                                    If TabRead Mod 1000 = 0 Then
                                        If cyviTia.DB.ReadOptions.CancelRequest Then
                                            cyviTia.DB.ReadOptions.CancelRequest = False
                                            Return -1
                                        End If

                                    End If
                                    ' Progress advances in ProgressInterval steps and stops short
                                    ' of Maximum; Application.DoEvents lets the form process
                                    ' pending window messages during the load.
                                    If Not cyviTia.Progress.ProgressForm Is Nothing AndAlso Not cyviTia.Progress.ProgressBar Is Nothing AndAlso ProgressInterval > 0 Then
                                        If TabRead Mod ProgressInterval = 0 Then
                                            If cyviTia.Progress.ProgressBar.Value + ProgressInterval < cyviTia.Progress.ProgressBar.Maximum Then
                                                cyviTia.Progress.ProgressBar.Value += ProgressInterval
                                                Application.DoEvents()
                                            End If
                                        End If
                                    End If
                                    ' Both exits here leave only the field loop; the outer loop
                                    ' then starts the next record.
                                    If cyviTia.DB.ReadOptions.MaxRecords > 0 And TabRead >= cyviTia.DB.ReadOptions.MaxRecords Then Exit While
                                    Exit While

                                End If

                            End If

                            fieldElem += 1
                        End While

                        ' Records from this path are already stored in file column order, so the
                        ' outer loop continues without the split and TabFieldPos mapping below.
                        Continue While

                    Else

                        ' Plain compressed path: the line is read up to eintLine, or cut short
                        ' when it begins with the four merged marker characters.
                        While sr.Peek() >= 0
                            StrInChar = sr.Read
                            If StrInChar = eintLine Then Exit While

                            StrInTemp.Append(ChrW(StrInChar))
                            If StrInTemp.Length = 4 Then
                                If StrInTemp.Chars(0) = Merged1 And StrInTemp.Chars(1) = Merged2 _
                                And StrInTemp.Chars(2) = Merged3 And StrInTemp.Chars(3) = Merged4 Then
                                    Exit While
                                End If
                            End If
                        End While


                        StrIn = StrInTemp.ToString()
                        ' In a merged file a line that trims to MergedFileKey ends this table's
                        ' section; the stream stays positioned there for the next call.
                        If Not cyviTia._MergedTable Is Nothing Then
                            If StrIn.Trim = MergedFileKey Then Exit While

                        End If

                    End If
                Else

                    ' Uncompressed path: one record is the text up to the next eintLine character,
                    ' without the terminator.
                    If _Reader.EndOfStream Then Exit While

                    Dim strInTemp As New StringBuilder(99)
                    Do While _Reader.Peek >= 0
                        StrInChar = _Reader.Read
                        If StrInChar = eintLine Then Exit Do

                        strInTemp.Append(ChrW(StrInChar))
                    Loop

                    StrIn = strInTemp.ToString()
                End If

                'End of text read

                Dim DataInCharExit As Integer = 0
' Continuation reads jump back here with a longer StrIn; DataInCharExit is declared above the
' label, so its count survives those jumps.
giveup:
                Dim SetAdd As a_cyviTiaSet = Nothing

                ' A TEXT record is the whole line as one value and skips splitting.
                If cyviTia.DB.DBFormat = dbFormat.TEXT Then

                    SetAdd = New a_cyviTiaSet()
                    SetAdd.Add(StrIn)
                    GoTo PostParse
                End If

                ' CharPosition holds the index of the last delimiter seen, -1 before the first, so
                ' the first field starts at index 0.
                Dim CharPosition As Integer = -1

                If cyviTia.DB.DBFormat = dbFormat.TAB Then

                    If Not FieldOverRide Then


                        SetAdd = New a_cyviTiaSet()


                        ' Each eoField closes the field since the previous delimiter. Example: a,
                        ' delimiter, delimiter, b gives a at index 1 and an empty value at index
                        ' 2, because the previous character is a delimiter; b is added after the
                        ' loop from index 3. A leading delimiter yields an empty first value.
                        For WithinFieldPosition = 0 To StrIn.Length - 1
                            If StrIn.Substring(WithinFieldPosition, 1) = eoField Then
                                If WithinFieldPosition = 0 Then
                                    SetAdd.Add("")
                                ElseIf WithinFieldPosition > 0 And StrIn.Substring(WithinFieldPosition - 1, 1) = eoField Then
                                    SetAdd.Add("")
                                Else
                                    SetAdd.Add(StrIn.Substring(CharPosition + 1, WithinFieldPosition - CharPosition - 1))

                                End If


                                CharPosition = WithinFieldPosition
                            End If
                        Next

                        ' Here SetAdd holds one value per delimiter, with the trailing field not
                        ' yet added. Fewer than the header count minus one means the record
                        ' continues past an eintLine. With 5 header names, for example, a full row
                        ' has 4 delimiters, while 3 triggers reading the next line.
                        If SetAdd.Count < a_cyviTiaTabS1.Count - 1 Then

                            If cyviTia.DB.UseCompression Then
                                Dim StrInTemp As New StringBuilder(99)
                                While sr.Peek() >= 0
                                    StrInChar = sr.Read
                                    If StrInChar = eintLine Then Exit While

                                    If StrInTemp.Length = 4 Then
                                        If StrInTemp.Chars(0) = Merged1 And StrInTemp.Chars(1) = Merged2 _
                                        And StrInTemp.Chars(2) = Merged3 And StrInTemp.Chars(3) = Merged4 Then
                                            Exit While
                                        End If
                                    End If
                                    StrInTemp.Append(ChrW(StrInChar))
                                End While

                                ' The next line is appended without its terminator, joining the
                                ' two lines, and parsing restarts at giveup with a new SetAdd.
                                StrIn = StrIn & StrInTemp.ToString

                            Else

                                Dim StrInTemp As New StringBuilder(99)
                                Do While _Reader.Peek >= 0
                                    StrInChar = _Reader.Read
                                    If StrInChar = eintLine Then Exit Do

                                    StrInTemp.Append(ChrW(StrInChar))
                                Loop
                                StrIn = StrIn & StrInTemp.ToString

                            End If


                            ' At most 50 continuation reads per record; after that the row is used
                            ' as split.
                            If DataInCharExit < 50 Then
                                DataInCharExit += 1
                                GoTo giveup
                            End If

                        End If

                        ' The text after the last delimiter becomes the final value; when the line
                        ' ends with a delimiter nothing is added here, and the padding below
                        ' supplies the empty values.
                        If CharPosition < StrIn.Length - 1 Then
                            If Not StrIn.Substring(CharPosition + 1, 1) = eoField Then
                                SetAdd.Add(StrIn.Substring(CharPosition + 1, StrIn.Length - 1 - CharPosition))
                            End If

                        End If

                        ' Short rows are padded with empty values to the header count, so every
                        ' mapped column index has an entry.
                        If SetAdd.Count < a_cyviTiaTabS1.Count Then

                            For elem = SetAdd.Count To a_cyviTiaTabS1.Count - 1
                                SetAdd.Add("")
                            Next

                        End If

                    End If
                Else
                    ' CSV Read 
                    If cyviTia.DB.DBFormat = dbFormat.CSV Then

                        ' CSV fields split on commas outside double quotes, using the same cutting
                        ' scheme as the header.
                        SetAdd = New a_cyviTiaSet()

' A record whose quotes are still open at line end restarts here after the next line is appended.
EndOfThisRowRead:
                        intQuo = False
                        intC = 0


                        While intC <= StrIn.Length - 1
                            intQuo = False
                            For i = intC To StrIn.Length - 1
                                If StrIn.Substring(i, 1) = """"c Then intQuo = Not intQuo
                                If StrIn.Substring(i, 1) = ","c And Not intQuo Or i = StrIn.Length - 1 Then
                                    ' Reaching the last character inside an open quote means a
                                    ' quoted field spans a line break; the next line is appended
                                    ' without its terminator and the whole row is split again from
                                    ' scratch.
                                    If i = StrIn.Length - 1 And intQuo Then
                                        ' get up to the next double quote
                                        If cyviTia.DB.UseCompression Then
                                            Dim InTemp As New StringBuilder(99)
                                            Do While sr.Peek >= 0
                                                StrInChar = sr.Read
                                                If StrInChar = eintLine Then Exit Do
                                                If InTemp.Length = 4 Then
                                                    If InTemp.Chars(0) = Merged1 And InTemp.Chars(1) = Merged2 _
                                                    And InTemp.Chars(2) = Merged3 And InTemp.Chars(3) = Merged4 Then
                                                        Exit Do
                                                    End If
                                                End If
                                                InTemp.Append(ChrW(StrInChar))
                                            Loop

                                            StrIn = StrIn & InTemp.ToString

                                        Else
                                            Dim InTemp As New StringBuilder(99)
                                            Do While _Reader.Peek >= 0
                                                StrInChar = _Reader.Read
                                                If StrInChar = eintLine Then Exit Do

                                                InTemp.Append(ChrW(StrInChar))

                                            Loop


                                            StrIn = StrIn & InTemp.ToString

                                        End If
                                        SetAdd = New a_cyviTiaSet()

                                        GoTo EndOfThisRowRead
                                    Else
                                        ' On the last character a trailing comma is excluded;
                                        ' otherwise the last character belongs to the field.
                                        If i = StrIn.Length - 1 Then
                                            If StrIn.Substring(i, 1) = "," Then
                                                strHold = StrIn.Substring(intC, i - intC)
                                            Else
                                                strHold = StrIn.Substring(intC, i - intC + 1)
                                            End If
                                        Else
                                            strHold = StrIn.Substring(intC, i - intC)
                                        End If
                                    End If

                                    intC = i + 1
                                    Exit For
                                End If
                            Next
                            ' A value that begins with a double quote loses its first and last
                            ' characters, so a quoted a,b becomes a,b; a one-character value is
                            ' left alone.
                            If strHold.Length > 1 Then
                                If strHold.Substring(0, 1) = """"c Then strHold = strHold.Substring(1, strHold.Length - 2)
                            End If

                            boolSetAdd = cyviTia.Util.RemoveDoubleQuotes(StrHold)
                            SetAdd.Add(StrHold)

                        End While

                    End If

                End If ' Not Tab


PostParse:
                ' A new DFields set is built for every record and sized to TabFieldPos with empty
                ' values, so unmatched or out-of-range columns read as empty.
                cyviTia.DFields = New a_cyviTiaSet()
                For elem = 0 To TabFieldPos.Count - 1
                    cyviTia.DFields.Add("")
                Next

                If Not SetAdd Is Nothing Then
                    For elem = 0 To TabFieldPos.Count - 1
                        Try
                            ' Val converts the stored position; -1 placeholders are skipped, and
                            ' positions beyond the split row leave the value empty.
                            If Val(TabFieldPos(elem)) > -1 Then

                                FieldPosition = Val(TabFieldPos(elem))

                                If FieldPosition < SetAdd.Count Then
                                    cyviTia.DFields(elem) = SetAdd(FieldPosition)
                                End If

                            End If
                        Catch exRecord As Exception
                            ' Outside debug mode the error is rethrown as
                            ' InvalidOperationException, which the outer Catch wraps again; in
                            ' debug mode it is reported through cyviTiaException and the read
                            ' returns -1.
                            If Not cyviTia.Debug.UseDebugMode Then
                                cyviTia.Debug.Exception = exRecord
                                Throw New System.InvalidOperationException(exRecord.Message)
                            End If
                            cyviTiaException(exRecord, "cyviTia.Read: Bad record in " & cyviTia.DB.TableName & " table. A record near: " & TabRead + (2).ToString("0") & " for field: " & cyviTia.Setup.FieldMap.DbFields(elem) & " needs to be corrected in the input data. This may be due a blank field or an extra tab")
                            Return -1
                        End Try

                    Next

                End If


                Dim ReadSkipBlank As Boolean = False

                ' A record is dropped when any field flagged in FieldReadSkipBlank is empty;
                ' dropped records are not counted.
                If cyviTia.Setup.FieldMaps.DoReadSkipBlank Then
                    For elem = 0 To cyviTia.Setup.FieldMaps.FieldReadSkipBlank.Count - 1
                        If cyviTia.Setup.FieldMaps.FieldReadSkipBlank(elem) = True Then
                            If cyviTia.DFields(elem) = "" Then ReadSkipBlank = True
                        End If
                    Next

                End If
                If Not ReadSkipBlank Then
                    cyviTia.DataHolder.Add(cyviTia.DFields)
                    cyviTia.DataUpdated.Add(Nothing)
                    TabRead += 1

                    ' Same cancellation poll as the field-by-field path, every 1000 stored
                    ' records.
                    If TabRead Mod 1000 = 0 Then
                        If cyviTia.DB.ReadOptions.CancelRequest Then
                            cyviTia.DB.ReadOptions.CancelRequest = False
                            Return - 1
                        End If

                    End If
                End If

                ' Progress uses the same stepping and Maximum guard as the field-by-field path.
                If Not cyviTia.Progress.ProgressForm Is Nothing AndAlso Not cyviTia.Progress.ProgressBar Is Nothing AndAlso ProgressInterval > 0 Then
                    If TabRead Mod ProgressInterval = 0 Then
                        If cyviTia.Progress.ProgressBar.Value + ProgressInterval < cyviTia.Progress.ProgressBar.Maximum Then
                            cyviTia.Progress.ProgressBar.Value += ProgressInterval
                            Application.DoEvents()
                        End If
                    End If
                End If
                ' A MaxRecords of 0 or less means no limit.
                If cyviTia.DB.ReadOptions.MaxRecords > 0 And TabRead >= cyviTia.DB.ReadOptions.MaxRecords Then Exit While

                If cyviTia.DB.SkipFieldNotExist Then
                    Do Until SetAdd.Count >= cyviTia.Setup.FieldMap.DbFields.Count
                        SetAdd.Add("")
                    Loop
                End If

            End While

            ' A merged read hands its lists to the merged table and keeps the streams open for the
            ' next section; a single read closes its reader here.
            If Not cyviTia._MergedTable Is Nothing Then
                cyviTia._MergedTable.DataHolder = cyviTia.DataHolder
                cyviTia._MergedTable.DataUpdated = cyviTia.DataUpdated
            Else
                If cyviTia.DB.UseCompression Then
                    sr.Close()
                    sr.Dispose()
                    sr = Nothing
                Else
                    _Reader.Close()
                    _Reader.Dispose()
                    _Reader = Nothing
                End If
            End If

            ' The result is the stored record count, which includes encrypted records added
            ' without incrementing TabRead.
            TabRead = cyviTia.DataHolder.Count

            ' From now on, calls for this merged file skip the existence check, the stream opening
            ' and the counting pass.
            If Not cyviTia._MergedTable Is Nothing Then
                MergedInitialized = True
            End If

        Catch exRead As Exception
            ' Outside debug mode the exception is stored in Debug.Exception and rethrown as
            ' InvalidOperationException carrying only the message; in debug mode it goes to
            ' cyviTiaException and -1 is returned.
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = exRead
                Throw New System.InvalidOperationException(exRead.Message)
            End If
            cyviTiaException(exRead, "")
            TabRead = -1
        Finally
            ' Streams are disposed only for a non-merged read, on every exit including the early
            ' Returns; a merged read keeps mem and sr for the next call.
            If cyviTia._MergedTable Is Nothing Then
                If Not mem Is Nothing Then
                    mem.Dispose()
                    mem = Nothing
                End If

                If Not sr Is Nothing Then
                    sr.Close()
                    sr.Dispose()
                    sr = Nothing
                End If
            End If
        End Try

    End Function


End Class
