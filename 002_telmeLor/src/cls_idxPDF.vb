' Extracts readable text from a PDF file. Init splits the raw file into text lines held in a
' shared line buffer, inflating Flate-compressed non-image streams in place. It then reads the
' cross-reference table into a table that maps each object number to the buffer lines where that
' object starts and ends. GetPDF runs Init, fills the character map with an identity mapping and
' calls ParseObjects, which gathers each indexed object's lines and hands them to ParseStream;
' ParseStream pulls string operands out of text blocks through DoParenWay and DoBracketWay,
' translating codes through the map that ParseCmap fills. GetPDF then joins the collected pieces
' in reverse order, with page banners, and the byte field vol_Kill_Process serves as a shared stop
' flag that most loops check.
Imports System.Windows.Forms

Public Class cls_idxPDF
    ''' <summary>
    ''' Shared state for one parse: the raw bytes, the line buffer, the xref table, the character
    ''' map and the text pieces. Init replaces it on each call, so a second call discards the
    ''' previous results.
    ''' </summary>
    Friend c_def As clsPDFDef
    ''' <summary>
    ''' Stop flag read as a Boolean (any nonzero value means stop). The class only ever assigns 255,
    ''' whether from the 50,000,000-character budget or from the inflate limit. Nothing here clears
    ''' it, so once it is set every later call on this instance returns early.
    ''' </summary>
    Public vol_Kill_Process As Byte
    '---------------------------------------------------------------------------
    Function Init(ByVal File As String) As Boolean
        ' Returns False only for a missing file or an exception. A stop request returns True with
        ' the buffers partly filled, so callers must check vol_Kill_Process as well as the result.
        Try
            c_def = New clsPDFDef

            ' Character budget for everything added to the line buffer, including inflated stream
            ' text. Going over it sets the stop flag instead of raising an error.
            Dim PageSexion As Integer = 50000000
            Dim ThisPage As Integer = 0

            ' On this early return DataBuffer and Reader stay Nothing, which is what GetPDF tests
            ' to return an empty string.
            If My.Computer.FileSystem.FileExists(File) = False Then Return False

            '---------------------------------------------------------------------------
            'reads in the data
            Try
                ' This stream is held open only so ClosePdfStream can close it later; all parsing
                ' works on ReaderBytes, the whole file loaded into memory.
                c_def.Reader = New IO.FileStream(File, IO.FileMode.OpenOrCreate, _
                             IO.FileAccess.Read, IO.FileShare.Read)
                c_def.ReaderBytes = System.IO.File.ReadAllBytes(File)

                If vol_Kill_Process Then
                    Return True
                End If
                Dim Utf8 As New System.Text.UTF8Encoding()

                ' One entry per text line of the file, or per line of inflated stream text; later
                ' passes refer to objects by index into this list.
                c_def.DataBuffer = New ArrayList
                c_def.Tabxref = New Tabxref
                Dim Row As Integer = 0
                Dim ColLen As Integer = 0
                Dim ThisLine As String = ""

                ' StreamLength holds the byte count from the most recent /Length entry, or the
                ' value read from the object it references. Zero means unknown, so no stream is
                ' inflated.
                Dim StreamLength As Integer
                Dim addlen As String
                StreamLength = 0
                addlen = "/Length "

                Dim IsImage As Boolean = False
                Dim IsStream As Boolean = False

                ' IsStreamData is True while the raw bytes of a stream that was already inflated
                ' are being skipped. IsEndStream is True for the single pass that reprocesses text
                ' split off after "endobj".
                Dim IsFlate As Boolean = False
                Dim IsStreamData As Boolean = False
                Dim IsEndStream As Boolean = False

                ' Row is the byte index where the current line starts. The line text is decoded
                ' from Row up to the terminator at CharPos.
                Dim EndLine As Boolean = False

                Dim textLine As String = ""
                Row = 0

                ' Walks the bytes one at a time. CharPos is changed inside the loop: it is
                ' advanced past the LF of a CRLF pair and stepped back for the reprocessing pass.
                For CharPos As Integer = 0 To c_def.ReaderBytes.Length - 1
                    EndLine = False

                    If vol_Kill_Process Then
                        Return True
                    End If

                    'when not reading a stream it stores a line in the arraylist
                    'when reading a stream,  when stream size is reached
                    '        and endstream data and reset back to normal
                    If IsEndStream = False Then
                        ' CRLF counts as one terminator. CharPos moves onto the LF, so "ab\r\ncd"
                        ' yields "ab" and then "cd" instead of an extra empty line; a lone CR or
                        ' LF also ends a line.
                        If c_def.ReaderBytes(CharPos) = &HD _
                                AndAlso CharPos < c_def.ReaderBytes.Length - 1 _
                                AndAlso c_def.ReaderBytes(CharPos + 1) = &HA Then
                            EndLine = True
                            CharPos = CharPos + 1
                        ElseIf c_def.ReaderBytes(CharPos) = &HA Then
                            EndLine = True
                        ElseIf c_def.ReaderBytes(CharPos) = &HD Then
                            EndLine = True
                        End If
                        If EndLine Then
                            ' The decoded line excludes the terminator byte. With Row = 10 and a
                            ' terminator at CharPos = 14, bytes 10 to 13 become the line.
                            If Row < 0 Then Row = 0
                            textLine = Utf8.GetString(c_def.ReaderBytes, Row, CharPos - Row)
                        End If
                    Else
                        ' Reprocessing pass: the text already stored after an "endobj" split runs
                        ' through the keyword checks below without being added again. CharPos is
                        ' stepped back so the loop's increment lands on the same byte, and no
                        ' input is consumed.
                        EndLine = True
                        textLine = c_def.DataBuffer(c_def.DataBuffer.Count - 1)
                        CharPos = CharPos - 1
                    End If

                    If EndLine Then
                        ' Lines inside an inflated stream's raw data are not stored, because the
                        ' decoded text already stands in their place.
                        If IsStreamData = False Then
                            If IsEndStream = False Then
                                c_def.DataBuffer.Add(textLine)

                                ColLen = ColLen + textLine.Length

                                ' Only the flag is set here; the loop keeps going until the next
                                ' stop check at the top of the following iteration.
                                If ColLen > PageSexion Then
                                    Me.vol_Kill_Process = 255
                                End If

                            End If
                        End If

                        ' Leaving a stream clears the image flag, so a later stream is judged by
                        ' the keywords of its own object.
                        If IsStream Then
                            If textLine.Contains("endstream") Then
                                IsStream = False
                                IsImage = False
                            End If
                        End If

                        IsEndStream = False

                        ' Dictionary keywords are only looked at outside stream data, so bytes
                        ' inside a stream cannot set the image, Flate or length flags.
                        If IsStream = False Then
                            If textLine.Contains("/Image") Then IsImage = True

                            If textLine.Contains("/FlateDecode") Then IsFlate = True

                            ' Reads the number after "/Length ". For "/Length 120>>" the digits
                            ' "120" give StreamLength 120 and parsing stops at ">". The For loop
                            ' around this code runs at most once, as every path leaves it with
                            ' Exit For.
                            If textLine.Contains("/Length") Then
                                Dim LengthRefFound As Boolean = False
                                Dim RefVal As String = ""

                                '----------------------------------------
                                'det if it is a reference value or a value
                                For i As Integer = 0 To textLine.Length - addlen.Length - 1
                                    StreamLength = -1
                                    Dim iPos As Integer = textLine.IndexOf(addlen)
                                    iPos = iPos + addlen.Length
                                    For j As Integer = iPos To textLine.Length - 1
                                        If textLine.Substring(j) <> " " Then
                                            iPos = j
                                            Exit For
                                        End If
                                    Next

                                    If textLine.Substring(iPos, 1) < "0" And textLine.Substring(iPos, 1) > "9" Then
                                        Exit For
                                    End If
                                    Dim sVal As String = ""
                                    For j As Integer = iPos To textLine.Length - 1
                                        If textLine.Substring(j, 1) >= "0" And textLine.Substring(j, 1) <= "9" Then
                                            sVal = sVal & textLine.Substring(j, 1)
                                            If j = textLine.Length - 1 Then
                                                StreamLength = CInt(sVal)
                                                iPos = j + 1
                                            End If
                                        Else
                                            If sVal.Length > 0 Then
                                                StreamLength = CInt(sVal)
                                                iPos = j + 1
                                            End If
                                            Exit For
                                        End If
                                    Next

                                    'look for a reference number
                                    If iPos < textLine.Length - 4 Then
                                        If textLine.Substring(iPos, 1) >= "0" And textLine.Substring(iPos, 1) <= "9" Then
                                            RefVal = textLine.Substring(iPos, 1)
                                            If textLine.Substring(iPos + 1, 1) = " " Then
                                                If textLine.Substring(iPos + 2, 1) >= "R" Then
                                                    LengthRefFound = True
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    End If
                                    Exit For
                                Next

                                ' Resolves the reference by scanning the file's remaining bytes
                                ' line by line from the current position. For "/Length 45 0 R",
                                ' the line containing "45 0 obj" switches on Refinfo, and the next
                                ' line, if numeric, such as "1234", replaces StreamLength. Only
                                ' objects after the current line can be found this way.
                                If LengthRefFound Then
                                    Dim binary As Boolean = False
                                    Dim iRow As Integer = 0
                                    Dim sHolder As String = ""
                                    Dim Refinfo As Boolean = False

                                    For j As Integer = CharPos To c_def.ReaderBytes.Length - 1
                                        If c_def.ReaderBytes(j) = &HD _
                                                AndAlso CharPos < c_def.ReaderBytes.Length - 1 _
                                                AndAlso c_def.ReaderBytes(j + 1) = &HA Then
                                            binary = True
                                            j = j + 1
                                        ElseIf c_def.ReaderBytes(j) = &HA Then
                                            binary = True
                                        ElseIf c_def.ReaderBytes(j) = &HD Then
                                            binary = True
                                        End If

                                        If binary Then
                                            ' iRow moves to each terminator, so every later piece
                                            ' begins with the previous line's terminator byte.
                                            sHolder = Utf8.GetString(c_def.ReaderBytes, iRow, j - iRow)
                                            binary = False
                                            iRow = j
                                            'refinfo found, read the referenced value
                                            If Refinfo = True Then
                                                If IsNumeric(sHolder) Then
                                                    StreamLength = CInt(sHolder)
                                                End If
                                                Exit For
                                            End If

                                            If sHolder.Contains(StreamLength.ToString & " " & RefVal & " obj") Then
                                                Refinfo = True
                                            End If

                                        End If
                                    Next

                                End If
                            End If
                        End If

                        If IsStream = False Then
                            Dim iEndObj As Integer
                            iEndObj = textLine.IndexOf("endobj")
                            ' Splits a line that carries text after "endobj". For ">>endobj 12 0
                            ' obj" the last buffer entry becomes ">>endobj", one separator
                            ' character is skipped and "12 0 obj" is added as a new entry. iEndObj
                            ' must be above zero, so a line that starts with "endobj" is not
                            ' split.
                            If iEndObj > 0 And iEndObj + "endobj".Length < textLine.Length Then
                                IsImage = False

                                Dim sHolder As String = textLine.Substring(iEndObj + "endobj".Length + 1, _
                                                textLine.Length - 1 - iEndObj - "endobj".Length)
                                Dim leftovers As String = textLine.Substring(0, _
                                                iEndObj + "endobj".Length)
                                ' When the part before the split begins with "endstream", separate
                                ' "endstream" and "endobj" entries are appended instead of
                                ' replacing the last entry.
                                If leftovers.StartsWith("endstream") Then
                                    c_def.DataBuffer.Add("endstream")
                                    c_def.DataBuffer.Add("endobj")
                                Else
                                    c_def.DataBuffer(c_def.DataBuffer.Count - 1) = leftovers
                                End If

                                If sHolder <> "" Then
                                    c_def.DataBuffer.Add(sHolder)

                                    ColLen = ColLen + textLine.Length

                                    If ColLen > PageSexion Then
                                        Me.vol_Kill_Process = 255
                                    End If
                                    ' The jump skips the update of Row, so the next pass reuses
                                    ' the stored remainder through the IsEndStream branch before
                                    ' new bytes are read.
                                    IsEndStream = True

                                    IsFlate = False
                                    StreamLength = 0
                                    IsStream = False
                                    IsStreamData = False
                                    IsImage = False
                                    GoTo SkipCheck
                                End If
                            End If

                            ' Keeps the Windows Forms message loop responsive during long parses.
                            ' Any event handler that runs here can set vol_Kill_Process.
                            Application.DoEvents()
                            ' An "endobj" anywhere in the line ends the object, so its Flate,
                            ' image and length settings do not carry over to the next object.
                            If textLine.Contains("endobj") Then
                                IsFlate = False
                                IsImage = False
                                StreamLength = 0
                            End If

                            'see if it is starting a stream
                            If textLine.Contains("stream") And (Not textLine.Contains("endstream")) Then
                                Dim iStream As Integer = textLine.IndexOf("stream")
                                If iStream > 0 Then
                                    Dim sHolder As String = ""
                                    Dim newLine As String
                                    sHolder = textLine
                                    newLine = textLine.Substring(0, iStream)
                                    sHolder = textLine.Substring(iStream, textLine.Length - iStream)
                                    c_def.DataBuffer(c_def.DataBuffer.Count - 1) = newLine
                                    c_def.DataBuffer.Add(sHolder)
                                    ColLen = ColLen + sHolder.Length
                                    If ColLen > PageSexion Then
                                        Me.vol_Kill_Process = 255
                                    End If

                                End If
                                ' Only non-image Flate streams with a known positive length are
                                ' inflated. Other streams are marked IsStream so their bytes skip
                                ' keyword checks until "endstream".
                                If IsFlate Then
                                    If IsImage = False Then
                                        If StreamLength > 0 Then
                                            ' Clamps the length to the bytes left after the
                                            ' terminator, so a /Length that is larger than the
                                            ' file cannot read past the end of the array.
                                            If StreamLength > c_def.ReaderBytes.Length - CharPos - 1 Then
                                                StreamLength = c_def.ReaderBytes.Length - CharPos - 1
                                            End If
                                            Dim sTest As String = Utf8.GetString(c_def.ReaderBytes, CharPos - 20, StreamLength + 5)

                                            Dim bDateStream(StreamLength - 1) As Byte
                                            Dim TempPos As Integer = 0

                                            ' Stream data is taken to start at the byte right
                                            ' after the terminator ending the "stream" line. For
                                            ' CRLF, CharPos already sits on the LF.
                                            For Strmpos As Integer = CharPos + 1 To CharPos + StreamLength
                                                bDateStream(TempPos) = c_def.ReaderBytes(Strmpos)
                                                TempPos = TempPos + 1
                                            Next
                                            Dim bUNcompdata(-1) As Byte
                                            ' Inflation is capped at what remains of the character
                                            ' budget. With ColLen = 49,999,000 the cap is 1,001
                                            ' bytes, and the minimum is 1 so a spent budget still
                                            ' trips the check below.
                                            Dim iRemaining As Long = CLng(PageSexion) - ColLen + 1
                                            If iRemaining < 1 Then iRemaining = 1
                                            Try
                                                ' A corrupt stream leaves bUNcompdata empty; an
                                                ' empty result passes the checks below and adds just
                                                ' an "endstream" line.
                                                bUNcompdata = InflateLimited(bDateStream, iRemaining)
                                            Catch ex As Exception

                                            End Try
                                            ' InflateLimited stops once its output reaches the
                                            ' cap, so a result at or above the cap means the
                                            ' stream was cut short and the whole parse is stopped.
                                            If bUNcompdata.Length >= iRemaining Then
                                                Me.vol_Kill_Process = 255
                                            End If

                                            'convert to a string

                                            Dim sHolder As String
                                            sHolder = Utf8.GetString(bUNcompdata)

                                            Dim bReject As Boolean = False
                                            'peek at the first 40 bytes
                                            If bUNcompdata.Length > 40 Then
                                                For iCharPos As Integer = 0 To 40
                                                    If bUNcompdata(iCharPos) = 0 Or bUNcompdata(iCharPos) > 128 Then
                                                        bReject = True
                                                        c_def.DataBuffer.Add("endstream" & vbLf)
                                                        c_def.DataBuffer.Add("Bad Data" & vbLf)
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If bReject = False Then
                                                Dim Outbuf As String = Utf8.GetString(bUNcompdata)
                                                ' Each LF-separated line of decoded text becomes its
                                                ' own buffer entry and counts toward the budget. A
                                                ' closing "endstream" entry marks where the stream's
                                                ' text ends for the later object scans.
                                                Dim TempArray() As String = Outbuf.Split(vbLf)
                                                For ibuf As Integer = 0 To TempArray.Length - 1
                                                    c_def.DataBuffer.Add(TempArray(ibuf))
                                                    ColLen = ColLen + TempArray(ibuf).Length
                                                    If ColLen > PageSexion Then
                                                        Me.vol_Kill_Process = 255
                                                    End If
                                                Next
                                                c_def.DataBuffer.Add("endstream" & vbLf)
                                            End If
                                            ' From here, raw stream lines in the file are skipped
                                            ' until a line containing "endstream" resets the state
                                            ' below.
                                            IsStreamData = True
                                        End If
                                        IsStream = True
                                    End If
                                End If
                            End If

                        End If

                        ' Any line with "endstream" resets all stream state, including lines from
                        ' skipped raw data or from the stored remainder of a split.
                        If textLine.Contains("endstream") Then
                            IsStreamData = False
                            IsStream = False
                            IsFlate = False
                            StreamLength = 0
                            IsImage = False
                        End If

                        ' The next line starts after the terminator. For CRLF this is past the LF,
                        ' because CharPos was moved onto it.
                        Row = CharPos + 1
                    End If
SkipCheck:
                Next
                Dim iobj As Integer = 0
                Dim xRefRec As Integer = 0

                ' Searches from the end for the last line mentioning "xref" but not "startxref",
                ' which is taken as the cross-reference table header. Only that one table is read.
                For i As Integer = c_def.DataBuffer.Count - 1 To 0 Step -1
                    If vol_Kill_Process Then
                        Return True
                    End If
                    If c_def.DataBuffer(i).ToString.Contains("xref") And (Not c_def.DataBuffer(i).ToString.Contains("startxref")) Then

                        For j As Integer = i + 1 To c_def.DataBuffer.Count - 1
                            textLine = c_def.DataBuffer(j)
                            ' Short lines are subsection headers "first count". For "0 6",
                            ' FirstObj = 0 and ObjCount = 6. A line with no number before a space,
                            ' such as "trailer", leaves FirstObj at -1 and ends the table; a count
                            ' of 0 also ends it.
                            If textLine.Trim.Length < 18 Then
                                Dim FirstObj As Integer = -1
                                Dim ObjCount As Integer = -1
                                For k As Integer = 0 To textLine.Length - 1
                                    If textLine.Substring(k, 1) = " " Then
                                        If Integer.TryParse(textLine.Substring(0, k), FirstObj) Then
                                            FirstObj = CInt(textLine.Substring(0, k + 1))
                                            If Integer.TryParse(textLine.Substring(((k + 1)), (textLine.Length - k - 1)).Trim, ObjCount) Then
                                                ObjCount = CInt(textLine.Substring(((k + 1)), (textLine.Length - k - 1)))
                                            End If
                                        End If
                                    End If
                                Next

                                If (FirstObj < 0) Or (ObjCount = 0) Then Exit For
                                iobj = FirstObj - 1

                            Else
                                ' A standard entry trims to 18 characters, e.g. "0000000017 00000
                                ' n": a 10-digit byte offset, the generation and a type letter.
                                ' Only "n" (in-use) entries are indexed, while "f" entries still
                                ' advance the counters.
                                If (textLine.Trim.Length = 18) Then
                                    If textLine.Substring(17, 1) = "n" Then
                                        Dim iObjStart As Integer = CInt(textLine.Substring(0, 10))
                                        Dim sHolder As String
                                        ' Reads 20 bytes at the entry's offset and takes the text
                                        ' before the first space as the object number. The number
                                        ' comes from the object header itself, not from the
                                        ' subsection count.
                                        sHolder = Utf8.GetString(c_def.ReaderBytes, iObjStart, 20)

                                        Dim objectID As String = ""
                                        For iChar As Integer = 0 To sHolder.Length - 1
                                            If sHolder.Substring(iChar, 1) = " " Then
                                                Exit For
                                            Else
                                                objectID = objectID + sHolder.Substring(iChar, 1)
                                            End If
                                        Next
                                        ' Columns of the new row: 0 is the object number as a
                                        ' 10-digit string, 1 is the byte offset for now, 3 is the
                                        ' entry's position in the table. Column 0 stays unset if
                                        ' the bytes at the offset do not begin with a digit.
                                        c_def.Tabxref.Data.Add()
                                        Try
                                            If sHolder.Length > 0 Then
                                                If sHolder.Substring(0, 1) >= "0" And sHolder.Substring(0, 1) <= "9" Then
                                                    c_def.Tabxref(0) = CInt(objectID).ToString("0000000000")
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try

                                        c_def.Tabxref(1) = iObjStart
                                        c_def.Tabxref(3) = xRefRec.ToString("0000000000")

                                    End If
                                End If
                            End If
                            ' Counted for every line after the header, including subsection
                            ' headers and free entries, so column 3 numbers increase but are not
                            ' contiguous.
                            iobj = iobj + 1
                            xRefRec = xRefRec + 1

                        Next
                        Exit For
                    End If
                Next

                ' Keys the table on column 0, the zero-padded object number, so the lookups in the
                ' next pass can find rows by object number.
                c_def.Tabxref.Sort.Initialize()
                c_def.Tabxref.Sort.Add(0, 10)
                c_def.Tabxref.Sort.SetLookup()
                c_def.Tabxref.Sort.Sort()

                ' Second pass over the line buffer. Each object header found in the table has its
                ' columns 1 and 2 rewritten from a byte offset to the buffer indices of its first
                ' and last lines.
                For i As Integer = 0 To c_def.DataBuffer.Count - 1
                    textLine = c_def.DataBuffer(i)
                    If vol_Kill_Process Then
                        Return True
                    End If
                    Dim c1 As Integer = 0
                    Dim c2 As Integer = -1
                    Dim FoundPage As Boolean = False

                    If textLine.Contains(" obj") Then
                        Dim iTempID As Integer

                        ' Takes the digits before the first space as the object number: "12 0 obj"
                        ' gives c2 = 12.
                        For iz As Integer = 1 To textLine.Length - 1
                            Application.DoEvents()
                            If textLine.Substring(iz, 1) = " " Then
                                If Integer.TryParse(textLine.Substring(0, iz), iTempID) Then
                                    c2 = CInt(textLine.Substring(0, iz))
                                    For z As Integer = iz + 1 To textLine.Length - 4
                                        If textLine.Substring(z, 4) = " obj" Then
                                            If Integer.TryParse(textLine.Substring(iz + 1, z - iz), iTempID) Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    Exit For
                                End If
                            End If
                        Next

                        Dim contain As Boolean = False
                        If c2 >= 0 Then
                            ' Column 1 now holds a buffer line index instead of a byte offset.
                            ' Rows whose header is never found keep the byte offset and get no
                            ' column 2, so ParseObjects skips them.
                            If c_def.Tabxref.Lookup.Lookup(c2.ToString("0000000000")) Then
                                c_def.Tabxref(1) = i.ToString("0000000000")

                                ' The end index is recorded at "endobj" only when the object
                                ' mentions "/Page", or at the first "endstream" for a stream
                                ' object. Other objects get no column 2. Setting i to the end line
                                ' makes the outer loop resume after the object.
                                For Strm As Integer = i To c_def.DataBuffer.Count - 1
                                    textLine = c_def.DataBuffer(Strm)
                                    If textLine.Contains("endobj") Then
                                        If FoundPage = True Then
                                            c_def.Tabxref(2) = Strm.ToString("000000000000")
                                            FoundPage = False
                                        End If
                                        i = Strm
                                        Exit For
                                    End If

                                    If textLine.Contains("/Page") Then
                                        ' Counts each "/Page" line found in indexed objects;
                                        ' ParseObjects later decrements this counter for each page
                                        ' marker it adds.
                                        c_def.PageCounter = c_def.PageCounter + 1
                                        FoundPage = True
                                    End If

                                    If textLine.Contains("stream") Then
                                        For z As Integer = Strm To c_def.DataBuffer.Count - 1
                                            textLine = c_def.DataBuffer(z)
                                            Dim k As Integer = 20
                                            If textLine.Length - 1 < k Then
                                                k = textLine.Length - 1
                                            End If

                                            If textLine.Contains("endstream") And contain = False Then
                                                c_def.Tabxref(2) = z.ToString("000000000000")
                                                i = z

                                                contain = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    If contain = True Then
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
                ' Keys the table on column 3, each entry's position in the xref table, in place of
                ' the object number, so ParseObjects walks rows in table order.
                c_def.Tabxref.Sort.Initialize()
                c_def.Tabxref.Sort.Add(3, 20)
                c_def.Tabxref.Sort.SetLookup()
                c_def.Tabxref.Sort.Sort()
                Application.DoEvents()

                ' The raw bytes are no longer needed after indexing, since everything later works
                ' from the line buffer.
                c_def.ReaderBytes = Nothing

            Catch ex As Exception
                Return False
            End Try
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function
    '---------------------------------------------------------------------------
    Function GetPDF(ByVal path As String) As String
        ' The result of Init is not checked. A missing file shows up as a buffer that is still
        ' Nothing, and a stop request shows up through vol_Kill_Process.
        Init(path)

        c_def.Cmap = New ArrayList
        c_def.StrOut = New ArrayList

        Try
            ' Starts from an identity map of 65,536 codes, so each code maps to the same character
            ' until ParseCmap overrides it.
            LoadDefaultCmap()

            If c_def.DataBuffer Is Nothing Then
                If c_def.Reader IsNot Nothing Then ClosePdfStream()
                Return ""
            End If
            If vol_Kill_Process Then
                ClosePdfStream()
                Return ""
            End If

            ' If the parse stops partway, ParseObjects returns False and no partial text is
            ' returned.
            If ParseObjects() = False Then
                ClosePdfStream()
                Return ""
            End If
            Dim sTempout As String = ""

            'check to see if there are enough page markers

            'look to see if record is not there
            Dim IsValid As Boolean = False
            Dim ResultsOK As Boolean = True

            ' Entries made of a single Chr(1) are page markers. If every entry is a marker there
            ' is no text, and the result stays empty.
            For i As Integer = c_def.StrOut.Count - 1 To 0 Step -1

                If c_def.StrOut(i).ToString.Substring(0, 1) <> Chr(1) Then
                    IsValid = True
                End If

            Next
            If IsValid Then

                Dim pCount As Integer
                pCount = 1
                ' Walks StrOut from the end. ParseObjects filled it while walking objects from
                ' last to first, so reversing here puts the text back in object order.
                For i As Integer = c_def.StrOut.Count - 1 To 0 Step -1
                    Application.DoEvents()
                    ' An entry with no spaces longer than 200 characters, or any run of more than
                    ' 200 characters between spaces, clears ResultsOK for good. That entry and all
                    ' entries before it in StrOut are then left out of the output.
                    If c_def.StrOut(i).ToString.Contains(" ") = False And c_def.StrOut(i).ToString.Length > 200 Then
                        ResultsOK = False
                    End If
                    If ResultsOK Then
                        Dim ICount As Integer = 0
                        For z As Integer = 0 To c_def.StrOut(i).ToString.Length - 1
                            If c_def.StrOut(i).ToString.Substring(z, 1) = " " Then
                                If z - ICount > 200 Then
                                    ResultsOK = False
                                    Exit For
                                End If
                                ICount = z
                            End If
                        Next
                    End If
                    If ResultsOK Then
                        ' Markers become numbered banners in output order: the marker nearest the
                        ' end of StrOut becomes "Page -- 1".
                        If c_def.StrOut(i).ToString.Substring(0, 1) = Chr(1) Then
                            c_def.StrOut(i) = " -----------------Page -- " & CStr(pCount) & "  --------------------------------------------" & vbCrLf
                            pCount = pCount + 1


                            If Me.vol_Kill_Process Then
                                ClosePdfStream()
                                Return ""
                            End If
                            ' Drops the banner's first character, the leading space, on the same
                            ' entry that was just replaced.
                            c_def.StrOut(i) = c_def.StrOut(i).ToString.Substring(1, c_def.StrOut(i).ToString.Length - 1)
                        End If

                        sTempout = sTempout & c_def.StrOut(i)
                    End If
                Next

            End If
            ' If an exception occurs before this assignment, the function returns Nothing, not an
            ' empty string.
            GetPDF = sTempout
            ClosePdfStream()
        Catch ex As Exception

        End Try
    End Function
    '---------------------------------------------------------------------------
    Private Function ParseObjects() As Boolean
        Dim objBuffer As String
        Try
            ' Used when no xref table was read: each stream in the line buffer, from the last to
            ' the first, is handed to ParseStream as one string.
            If c_def.Tabxref.Count = 0 Then
                objBuffer = ""
                Dim indexStart As Integer = 0

                Dim indexEnd As Integer = 0
                For i As Integer = c_def.DataBuffer.Count - 1 To 0 Step -1
                    Application.DoEvents()
                    ' Walking backwards, the "endstream" line is seen before its "stream" line;
                    ' once both indexes are set, the lines between them are joined. Index 0 cannot
                    ' serve as either end because of the check below.
                    If c_def.DataBuffer(i).ToString.Trim.Contains("endstream") Then
                        indexEnd = i
                    ElseIf c_def.DataBuffer(i).ToString.Trim.Contains("stream") Then
                        indexStart = i
                    End If

                    If indexEnd > 0 And indexStart > 0 Then
                        objBuffer = ""
                        For SR As Integer = indexStart To indexEnd
                            Dim ilength As Integer = c_def.DataBuffer(SR).ToString.Length - 1

                            If ilength < 0 Then ilength = 0
                            If ilength > 5 Then ilength = 5

                            ' Looks at the first characters of each line (up to five, and one
                            ' fewer than the length). A character code above 128 marks the stream
                            ' as binary, and it is dropped whole.
                            For iposCheck As Integer = 0 To ilength - 1
                                If AscW(c_def.DataBuffer(SR).ToString.Substring(iposCheck, 1)) > 128 Then
                                    ilength = -1
                                    Exit For
                                End If
                            Next
                            If ilength = -1 Then
                                objBuffer = ""
                                Exit For
                            Else
                                objBuffer = objBuffer & c_def.DataBuffer(SR)
                            End If
                        Next
                        If Not objBuffer = "" Then
                            ParseStream(objBuffer)
                            ' A stop request during ParseStream ends the walk and makes GetPDF
                            ' return an empty string.
                            If (vol_Kill_Process <> 0) Then
                                Return False
                            End If
                        End If
                        indexStart = 0
                        indexEnd = 0
                    End If
                Next
            Else
                ' Walks rows from the last to the first. Setting Index selects the row read by the
                ' column accesses below.
                For i As Integer = c_def.Tabxref.Count - 1 To 0 Step -1
                    c_def.Tabxref.Index = i
                    If vol_Kill_Process Then
                        Return False
                    End If
                    ' Only rows given an end line in Init are parsed; the others are objects whose
                    ' headers were not found, or objects that are neither page nor stream objects.
                    If Not c_def.Tabxref(2) = "" Then
                        Dim ObjStart As Integer = CInt(c_def.Tabxref(1))
                        Dim ObEnd As Integer = CInt(c_def.Tabxref(2))

                        ' ObEnd and ObjStart are kept in c_def so DumpObj can write the same range
                        ' of lines.
                        c_def.ObEnd = ObEnd
                        c_def.ObjStart = ObjStart
                        objBuffer = ""
                        Dim chk As Boolean = False

                        For X1 As Integer = ObjStart To ObEnd

                            Dim rec As String = c_def.DataBuffer(X1).ToString

                            ' A line with "begincodespacerange" marks a CMap object. Its remaining
                            ' lines fill the character map instead of yielding text, and lines
                            ' gathered before it still go to ParseStream below.
                            If rec.Contains("begincodespacerange") Then
                                ParseCmap(X1, ObEnd)
                                Exit For
                            End If

                            ' A "/Page" line adds a Chr(1) marker unless the last entry is already
                            ' one, so adjacent page objects give only one marker. From this line
                            ' on, the object's lines are not gathered.
                            If rec.Contains("/Page") Then
                                Dim pageOk As Boolean = False
                                If c_def.StrOut.Count > 0 Then
                                    If c_def.StrOut(c_def.StrOut.Count - 1).ToString.Substring(0, 1) = Chr(1) Then
                                        pageOk = True
                                    End If
                                End If
                                If Not pageOk Then
                                    c_def.StrOut.Add(Chr(1))
                                    ' Counts this marker against the pages Init found, with a
                                    ' floor of 1.
                                    c_def.PageCounter = c_def.PageCounter - 1
                                    If c_def.PageCounter = 0 Then c_def.PageCounter = 1
                                End If
                                chk = True
                            End If

                            If chk = False Then
                                Try
                                    Dim ilength As Integer = rec.Length - 1
                                    If ilength < 0 Then ilength = 0
                                    If ilength > 5 Then ilength = 5

                                    ' Same binary check as the no-xref path, but done per line: a
                                    ' line whose first characters go above 128 is skipped, and the
                                    ' rest of the object is kept.
                                    For iposCheck As Integer = 0 To ilength - 1
                                        If AscW(rec.Substring(iposCheck, 1)) > 128 Then
                                            ilength = -1
                                            Exit For
                                        End If
                                    Next
                                    If ilength > -1 Then
                                        ' Lines are joined with a space, since the buffer entries
                                        ' have lost their terminators.
                                        objBuffer = objBuffer & rec & " "
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        Next

                        ' Called even for page objects and CMap objects, with whatever lines were
                        ' gathered before the stop point; an empty buffer yields no text.
                        ParseStream(objBuffer)
                    End If
                Next
            End If

        Catch ex As Exception

        End Try
        Return True
    End Function
    '---------------------------------------------------------------------------

    Private Sub ParseStream(ByVal ThisField As String)
        Try
            Dim StartBT As Integer = -1

            ' Finds the first "BT" (begin text) and starts scanning two characters after it.
            ' Without one, StartBT stays -1 and nothing is extracted; strings shorter than 4
            ' characters are not searched.
            For i As Integer = 0 To ThisField.Length - 2
                If ThisField.Length >= 4 Then
                    If ThisField.Substring(i, 2) = "BT" Then
                        StartBT = i + 2
                        Exit For
                    End If
                End If
            Next

            Dim TempStr As String = ""
            If StartBT > 0 Then
                For i As Integer = StartBT To ThisField.Length - 4
                    Application.DoEvents()
                    ' The scan stops at the first character above code 127, so only text before
                    ' any binary byte is looked at.
                    If ThisField.Substring(i, 1) > Chr(127) Then

                        Exit For
                    End If

                    ' A "Td[(" sequence, a move followed by a text array, adds a space so the text
                    ' on either side does not run together.
                    If ThisField.Substring(i, 4) = "Td[(" Then
                        TempStr = TempStr & " "
                    End If

                    Dim ParenWay As Boolean = False
                    Dim BracketWay As Boolean = False

                    ' Checked only in the first 500 characters: a "T" operator two characters
                    ' before "(" or "[" (as in "TJ[") or three before (as in "TJ [") moves i onto
                    ' the bracket. A "<" three characters after i then switches to hex decoding.
                    If i < 500 Then
                        If ThisField.Substring(i, 1) = "T" Then
                            If ThisField.Substring(i + 2, 1) = "(" Or ThisField.Substring(i + 2, 1) = "[" Then
                                ParenWay = True
                                i = i + 2
                            ElseIf ThisField.Substring(i + 2, 2) = " (" Or ThisField.Substring(i + 2, 2) = " [" Then
                                ParenWay = True
                                i = i + 3
                            End If
                        End If

                        If ThisField.Substring(i + 3, 1) = "<" Then
                            ParenWay = False
                            BracketWay = True
                        End If
                    End If

                    ' DoParenWay reads every parenthesized string from i to the end of the field,
                    ' so the scan ends after it.
                    If ParenWay = True Then
                        TempStr = TempStr & DoParenWay(ThisField, i)
                        Exit For
                    End If

                    If BracketWay Then
                        i = i + 3
                        Dim NewString As String = DoBracketWay(ThisField, i)
                        If Not NewString.Trim = "" Then
                            TempStr = TempStr & NewString
                        End If
                    End If

                    ' For an array such as "[-250(Hi)", the numbers before the first string are
                    ' skipped and i moves to the "(" or "<". A literal string ends the scan, while
                    ' a hex string adds its text and scanning goes on.
                    If ThisField.Substring(i, 1) = "[" Then
                        Dim sNumberString As String = ""
                        For i2 As Integer = i + 1 To ThisField.Length - 1
                            Application.DoEvents()
                            If ThisField.Substring(i2, 1) = "(" Then
                                If i2 = i + 1 Then
                                    Exit For
                                End If
                            End If

                            If ThisField.Substring(i2, 1) >= "0" And ThisField.Substring(i2, 1) <= "9" Or ThisField.Substring(i2, 1) = "-" Then
                                If Not sNumberString = "z" Then
                                    sNumberString = sNumberString + ThisField.Substring(i2, 1)
                                End If
                            Else
                                If Not ThisField.Substring(i2, 1) = "(" Then
                                    sNumberString = "z"
                                End If
                            End If

                            If ThisField.Substring(i2, 1) = "(" Or ThisField.Substring(i2, 1) = "<" Then
                                i = i2 - 1
                                Exit For
                            End If

                        Next
                        i = i + 1
                        If ThisField.Substring(i, 1) = "(" Then
                            Dim NewString As String = DoParenWay(ThisField, i)
                            If Not NewString.Trim = "" Then
                                TempStr = TempStr & NewString
                            End If
                            Exit For
                        ElseIf ThisField.Substring(i, 1) = "<" Then
                            Application.DoEvents()
                            Dim NewString As String = DoBracketWay(ThisField, i)
                            If Not NewString.Trim = "" Then
                                TempStr = TempStr & NewString
                            End If

                            If Not vol_Kill_Process = 0 Then
                                Exit For
                            End If
                        End If
                    End If

                    ' Caps the text taken from one object at about 200,000 characters.
                    If TempStr.Length > 200000 Then
                        Exit For
                    End If

                    If Not vol_Kill_Process = 0 Then
                        Exit For
                    End If
                Next
            End If

            If Not TempStr = "" Then
                ' Each object that gives text adds one entry ending in a line feed, which GetPDF
                ' later joins in reverse order.
                c_def.StrOut.Add(TempStr & vbLf)
            End If
        Catch ex As Exception

        End Try

    End Sub
    '---------------------------------------------------------------------------
    Private Function DoParenWay(ByVal ThisField As String, ByVal StartBT As Integer) As String
        'look for "("
        Dim TempStr As String = ""
        Try
            Application.DoEvents()
            ' For each "(", collects the characters up to the matching unescaped ")", maps them
            ' through the character map and keeps only letters, digits, punctuation and spaces.
            For i As Integer = StartBT To ThisField.Length - 2

                Dim b0025 As Boolean = False

                If ThisField.Substring(i, 1) = "(" Then
                    Dim TempNum As String = ""
                    For j As Integer = i + 1 To ThisField.Length - 2
                        ' A backslash followed by three digits is an octal escape whose digits are
                        ' stepped over. Any other backslash sets b0025, so the next character,
                        ' such as an escaped ")", is not taken as the end of the string.
                        If ThisField.Substring(j, 1) = Chr(92) And b0025 = False Then
                            Dim BadChar As Boolean = False
                            'get the next 3 digits
                            For iNum As Integer = j + 1 To Math.Min(j + 3, ThisField.Length - 1)

                                If ThisField.Substring(iNum, 1) < "0" Or ThisField.Substring(iNum, 1) > "9" Then
                                    BadChar = True
                                    Exit For
                                End If

                            Next

                            If Not BadChar Then
                                j = j + 3
                            Else
                                b0025 = True
                            End If
                        ElseIf Not Me.vol_Kill_Process = 0 Then
                            GoTo SkipParen

                        Else
                            Dim EndFound As Boolean = False
                            Dim NumString As String = ""

                            ' Each character's code indexes the map; with the identity map, "(Hi)"
                            ' yields "Hi". Mapped values that are not letters, digits, punctuation
                            ' or spaces are dropped.
                            If ThisField.Substring(j, 1) = ")" And b0025 = False Then
                                For iLng As Integer = 1 To j - i - 1

                                    Dim CMapped As String
                                    CMapped = Convert.ToChar(CInt(c_def.Cmap(AscW(ThisField.Substring(i + iLng, 1)))))
                                    If Char.IsLetterOrDigit(CMapped) Or Char.IsPunctuation(CMapped) Or CMapped = " " Then
                                        TempStr = TempStr & CMapped
                                    End If

                                Next
                                ' Reads the kerning number between ")" and the next "(" or "]". If
                                ' its absolute value is above 100, a space is added:
                                ' "(Hel)-120(lo)" gives "Hel lo", while "(Hel)20(lo)" gives
                                ' "Hello". A missing or lone "-" number adds nothing.
                                For k As Integer = (j + 1) To ThisField.Length - 2
                                    If ThisField.Substring(k, 1) = "(" Or ThisField.Substring(k, 1) = "]" Then
                                        If k = j + 1 Then
                                            Exit For
                                        End If
                                        Try
                                            If Not NumString = "-" Then
                                                If Math.Abs(CInt(NumString)) > 100 Then

                                                    EndFound = True
                                                    TempStr = TempStr & " "
                                                    i = k - 1
                                                End If
                                            End If
                                        Catch

                                        End Try

                                        Exit For
                                    Else
                                        Dim OKSNum As Boolean = False

                                        If ThisField.Substring(k, 1) >= "0" And ThisField.Substring(k, 1) <= "9" Then
                                            OKSNum = True
                                        ElseIf ThisField.Substring(k, 1) = "-" Then
                                            OKSNum = True
                                        End If
                                        If OKSNum Then
                                            If Not NumString = "" And ThisField.Substring(k, 1) = "-" Then
                                                'do nothing
                                            Else
                                                NumString = NumString + ThisField.Substring(k, 1)
                                            End If
                                        Else
                                            Exit For
                                        End If
                                    End If
                                Next
                                Exit For
                            End If
                            b0025 = False

                        End If
                    Next
                End If
SkipParen:
                If Not Me.vol_Kill_Process = 0 Then
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return TempStr
    End Function
    '---------------------------------------------------------------------------
    Private Function DoBracketWay(ByVal ThisField As String, ByVal StartBT As Integer) As String
        'look for "<"
        Dim TempStr As String = ""
        Try
            Application.DoEvents()
            ' Looks only at the character at StartBT, since the outer loop exits after one pass.
            ' If that character is "<", the inner loop decodes one hex string after another until
            ' a "]" follows a string.
            For i As Integer = StartBT To ThisField.Length - 2
                If ThisField.Substring(i, 1) = "]" Then
                    StartBT = i
                    Exit For
                End If

                If ThisField.Substring(i, 1) = "<" Then
                    Dim sNum As String = ""
                    For j As Integer = i + 1 To ThisField.Length - 2

                        ' Pads the hex digits with zeros to a multiple of four and maps each
                        ' 4-digit group through the character map. With the identity map,
                        ' "<00480065>" gives "He"; a group that is not valid hex is skipped.
                        If ThisField.Substring(j, 1) = ">" Then
                            If j - i - 1 > 0 Then
                                Dim sString As String = ThisField.Substring(i + 1, j - i - 1)
                                Dim iRemainder As Integer = sString.Length Mod 4
                                If iRemainder > 0 Then
                                    sString = sString & "00000".Substring(0, 4 - iRemainder)
                                End If
                                For Spot As Double = 0 To ((sString.Length / 4) - 1)
                                    Dim sTest As String = sString.Substring(Spot * 4, 4)
                                    Dim bHexTest As Boolean = True
                                    sTest = sTest.ToUpper
                                    For ihex As Integer = 0 To sTest.Length - 1
                                        If sTest.Substring(ihex, 1) >= "0" And sTest.Substring(ihex, 1) <= "9" _
                                            Or (sTest.Substring(ihex, 1) >= "A" And sTest.Substring(ihex, 1) <= "F") Then
                                        Else
                                            bHexTest = False
                                            Exit For
                                        End If
                                    Next
                                    If bHexTest Then
                                        Dim iEncoding As Integer = CInt("&h" + sTest)
                                        Dim CMapped As String
                                        CMapped = Convert.ToChar(CInt(c_def.Cmap(iEncoding)))
                                        If Char.IsLetterOrDigit(CMapped) Or Char.IsPunctuation(CMapped) Or CMapped = " " Then
                                            TempStr = TempStr & CMapped
                                        End If
                                    End If
                                Next
                                ' A "]" right after the string ends the array with a space.
                                If ThisField.Substring(j + 1, 1) = "]" Then
                                    TempStr = TempStr & " "
                                    j = j + 1
                                    Exit For

                                Else
                                    ' Reads the kerning number up to the next "<"; an absolute
                                    ' value above 40 adds a space. i moves to that "<", so the
                                    ' next ">" decodes the following string: "<0048>-50<0065>]"
                                    ' gives "H e ".
                                    If Not ThisField.Substring(j + 1, 1) = "<" Then
                                        Dim sFirst As String = ""
                                        For khex As Integer = j + 2 To ThisField.Length - 1
                                            If ThisField.Substring(khex, 1) = "<" Then
                                                If (Not sFirst = "") And Not (sFirst = "z") Then
                                                    If Math.Abs(CInt(sFirst)) > 40 Then
                                                        TempStr = TempStr & " "
                                                    End If
                                                End If
                                                i = khex
                                                Exit For
                                            Else
                                                If ThisField.Substring(khex, 1) >= "0" And ThisField.Substring(khex, 1) <= "9" Or ThisField.Substring(khex, 1) = "-" Then
                                                    If Not sFirst = "z" Then
                                                        sFirst = sFirst + ThisField.Substring(khex, 1)
                                                    End If
                                                Else
                                                    sFirst = "z"
                                                End If
                                            End If
                                            If Not Me.vol_Kill_Process = 0 Then
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                        If Not Me.vol_Kill_Process = 0 Then
                            Exit For
                        End If
                    Next

                End If
                Exit For
            Next
        Catch ex As Exception

        End Try
        Return TempStr
    End Function
    '---------------------------------------------------------------------------
    Private Sub DumpObj()

        Try
            ' Writes the buffer lines of the current object range (ObjStart to ObEnd, set in
            ' ParseObjects) to a fixed debug file path; write errors are swallowed.
            Dim DumpFile As String = _
                 "C:\##CyviTia - Working\$PDFDLL\$PdfDebug.txt"
            Dim DumpWriter As New IO.StreamWriter(DumpFile)
            Try

                For i As Integer = c_def.ObjStart To c_def.ObEnd

                    DumpWriter.WriteLine(c_def.DataBuffer(i).ToString)

                Next
                DumpWriter.Close()
                DumpWriter.Dispose()
            Catch ex As Exception
                DumpWriter.Dispose()
                DumpWriter = Nothing
            End Try
        Catch ex As Exception

        Finally
        End Try

    End Sub
    '---------------------------------------------------------------------------
    Private Sub DumpRecords()
        Try
            Dim DumpFile As String = _
                 "C:\##CyviTia - Working\$PDFDLL\$PdfDebug.txt"
            ' Writes the whole line buffer to the same debug file, closing the writer in Finally
            ' even when a write fails.
            Dim DumpWriter As New IO.StreamWriter(DumpFile)
            Try

                For i As Integer = 0 To c_def.DataBuffer.Count - 1

                    DumpWriter.WriteLine(c_def.DataBuffer(i).ToString)

                Next
            Catch ex As Exception
                GoTo ExitEarly
            Finally
                DumpWriter.Close()
                DumpWriter.Dispose()
                DumpWriter.Dispose()
                DumpWriter = Nothing
            End Try
ExitEarly:
        Catch ex As Exception

        End Try

    End Sub
    '---------------------------------------------------------------------------
    Private Sub ParseCmap(ByVal StartRecord As Integer, ByVal EndRecord As Integer)
        Try
            ' Resets the map to identity first, so a later CMap object replaces the mappings from
            ' any earlier one instead of adding to them.
            LoadDefaultCmap()

            Dim doCMAP As Boolean = True
            Dim sMapStart As Boolean = False

            For iCmap As Integer = StartRecord To EndRecord
                Dim sArray() As String = c_def.DataBuffer(iCmap).ToString.Split(vbLf)
                For i As Integer = 0 To sArray.Length - 1
                    Dim StreamString As String = sArray(i)

                    ' "beginbfchar" switches to single-code pairs, "begincidrange" or
                    ' "beginbfrange" to ranges, and any matching end keyword switches mapping off
                    ' again.
                    If StreamString.Contains("beginbfchar") Then
                        doCMAP = False
                        sMapStart = True

                    End If
                    If StreamString.Contains("begincidrange") Or StreamString.Contains("beginbfrange") Then
                        doCMAP = False
                    End If

                    If StreamString.Contains("endcidrange") Or StreamString.Contains("endbfrange") Or StreamString.Contains("endbfchar") Then
                        sMapStart = False
                        doCMAP = True
                    End If

                    If doCMAP = False Then
                        Dim iValueFrom As Integer = 0
                        Dim iValueTo As Integer = -1
                        Dim iValueEnd As Integer = -1
                        Dim iCompare As Integer = -1
                        Dim sThis As String = ""

                        If StreamString.Contains("<") Then
                            If sMapStart = False Then
                                ' Range line: the first three hex values are the low code, high
                                ' code and first target. "<0003> <0005> <0041>" maps codes 3, 4
                                ' and 5 to 0x41, 0x42 and 0x43.
                                For j As Integer = 0 To StreamString.Length - 1
                                    If StreamString.Substring(j, 1) = "<" Then
                                        Dim jFirst As Integer = StreamString.IndexOf(">", j)
                                        sThis = StreamString.Substring(j + 1, jFirst - j - 1)
                                        iValueFrom = CInt("&h" + sThis)
                                        If iValueTo = -1 Then
                                            iValueTo = iValueFrom
                                        Else
                                            If iValueEnd = -1 Then
                                                iValueEnd = iValueFrom
                                            Else
                                                If iCompare = -1 Then
                                                    iCompare = iValueFrom
                                                End If
                                            End If
                                        End If
                                        ' Moves j to just before the ">", so the loop's increment
                                        ' resumes the scan at the ">".
                                        j = j + (jFirst - j - 1)
                                    End If
                                Next
                                For k As Integer = iValueTo To iValueEnd
                                    c_def.Cmap(k) = iCompare
                                    iCompare = iCompare + 1
                                Next
                            Else
                                ' Pair line: the first hex value is the code and the second is its
                                ' target, so "<0003> <0041>" maps code 3 to 0x41. An unreadable
                                ' value keeps the previous number.
                                For j As Integer = 0 To StreamString.Length - 1
                                    If j < 0 Then Exit For
                                    If StreamString.Substring(j, 1) = "<" Then
                                        Dim jFirst As Integer = StreamString.IndexOf(">", j)
                                        If jFirst < 0 Then Exit For
                                        sThis = StreamString.Substring(j + 1, jFirst - j - 1)
                                        Try
                                            iValueFrom = CInt("&h" + sThis)
                                        Catch

                                        End Try
                                        If iValueTo = -1 Then
                                            iValueTo = iValueFrom
                                        Else
                                            If iCompare = -1 Then
                                                iCompare = iValueFrom
                                            End If
                                        End If

                                        j = j + (jFirst - j - 1)
                                    End If

                                Next
                                ' A line with fewer than two values ends processing of the rest of
                                ' this buffer entry's lines.
                                If iCompare < 0 Then Exit For
                                c_def.Cmap(iValueTo) = iCompare
                            End If
                        End If
                    End If

                Next
            Next
        Catch ex As Exception

        End Try

    End Sub
    '---------------------------------------------------------------------------
    Function ClosePdfStream() As Boolean
        Try
            ' Closes the file stream opened in Init and releases the xref table. Both fields are
            ' set to Nothing afterwards, so the instance cannot be parsed again without another
            ' call to Init.
            c_def.Reader.Close()
            c_def.Tabxref.Dispose()
        Catch ex As Exception

        Finally
            c_def.Reader.Dispose()
            c_def.Reader = Nothing
            c_def.Tabxref = Nothing
        End Try
        Return True
    End Function
    '---------------------------------------------------------------------------
    Shared Function ReadForward(StreamTextFile As IO.Stream, Bytes As Integer, SeekPos As Integer) As String()

        Try

            ' Reads Bytes bytes from SeekPos, decodes them as ASCII and splits them on LF. If the
            ' read returns fewer bytes, the rest of the buffer stays zero; any error returns
            ' Nothing.
            StreamTextFile.Seek(SeekPos, System.IO.SeekOrigin.Begin)
            Dim ReadByte(Bytes - 1) As Byte
            StreamTextFile.Read(ReadByte, 0, ReadByte.Length)
            Dim ActualBuffer As String = System.Text.Encoding.ASCII.GetString(ReadByte)

            Return Split(ActualBuffer, vbLf)

        Catch ex As Exception

        End Try

        Return Nothing


    End Function
    '---------------------------------------------------------------------------
    Function ReadReverse(ByVal StreamTextFile As IO.Stream, ByVal iBlockSize As Integer) As String
        'ReadReverse(the FileStream that was created to read the file, whatever size the view buffer is set to)
        'Reads the file backwards, one block from the end
        Try
            ' Records the stream length in c_def.EOF. It then returns only the last block: for a
            ' 1,000-byte file and a 4,096-byte block, the block shrinks to 1,000 and the whole
            ' file is returned.
            c_def.EOF = StreamTextFile.Seek(0, System.IO.SeekOrigin.End)
            c_def.EOF = StreamTextFile.Position

            While StreamTextFile.Position > 0

                If StreamTextFile.Position <= iBlockSize Then
                    iBlockSize = StreamTextFile.Position
                End If

                Dim ReadBytes(iBlockSize - 1) As Byte
                StreamTextFile.Seek((-1 * iBlockSize), System.IO.SeekOrigin.Current)

                StreamTextFile.Read(ReadBytes, 0, ReadBytes.Length)
                ' Seeks back by the block size after reading, so the position ends at the start of
                ' the returned block; an empty stream skips the loop and returns Nothing.
                StreamTextFile.Seek((-1 * iBlockSize), System.IO.SeekOrigin.Current)

                Dim ActualBuffer As String = System.Text.Encoding.ASCII.GetString(ReadBytes)

                Return ActualBuffer
            End While
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    '---------------------------------------------------------------------------
    Private Function InflateLimited(ByVal data() As Byte, ByVal maxBytes As Long) As Byte()
        ' Inflates zlib data with Ionic.Zlib in 8 KB reads and stops once the output reaches
        ' maxBytes. The last read can go past the cap by less than 8,192 bytes, which Init's
        ' length check still catches.
        Using input As New IO.MemoryStream(data)
            Using zs As New Ionic.Zlib.ZlibStream(input, Ionic.Zlib.CompressionMode.Decompress)
                Using output As New IO.MemoryStream()
                    Dim buffer(8191) As Byte
                    Dim n As Integer = zs.Read(buffer, 0, buffer.Length)
                    While n > 0
                        output.Write(buffer, 0, n)
                        If output.Length >= maxBytes Then Exit While
                        n = zs.Read(buffer, 0, buffer.Length)
                    End While
                    Return output.ToArray()
                End Using
            End Using
        End Using
    End Function
    '---------------------------------------------------------------------------
    Private Sub LoadDefaultCmap()
        Try
            ' Builds the identity map: entry n holds n for n from 0 to 0xFFFF, so any 16-bit code
            ' can be used as an index.
            c_def.Cmap = New ArrayList
            For i As Long = &H0 To &HFFFF

                c_def.Cmap.Add(i)
            Next
        Catch ex As Exception

        End Try
    End Sub


End Class
