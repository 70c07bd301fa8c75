' Writes the rows held in a CyviTia object to a gzip-compressed, tab-format file and reads such a
' file back into it. The constructor keeps the object, and both methods act only when
' Setup.CheckClosed returns True. Writing builds a heading line from the non-empty field-map
' names, then writes one line per DataHolder row through a StreamWriter over a GZipStream over a
' FileStream. Reading sets DB.UseCompression and hands the work to IO.TabRead. Outside debug mode,
' failures are kept in Debug.Exception and rethrown as InvalidOperationException; in debug mode
' they go to cyviTiaException.
Imports System
Imports System.IO
Imports System.IO.Compression
Imports Deflate
Public Class a_cyviTiaCompress
    Private memObj As telmeLor.CyviTia
    Public Sub New(ByVal IdMem As telmeLor.CyviTia)
        Try
            memObj = IdMem
        Catch ex As Exception
            cyviTiaException(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when CheckClosed passes and the write completes. Formats other than TAB
    ''' end in False and are reported through cyviTiaException.
    ''' </summary>
    Public Function WriteCompressed() As Boolean
        Try
            If memObj.Setup.CheckClosed("cyviTia.Data.Compress.WriteCompressed()", False) = True Then
                ' Set before writing so that every path finishing without error returns True; when
                ' CheckClosed returns False, the function keeps its default of False.
                WriteCompressed = True
                Dim fmt As CyviTia.dbFormat = memObj.DB.DBFormat
                Select Case fmt
                    Case CyviTia.dbFormat.TAB
                        Dim OutFile As FileStream = Nothing
                        Dim ZipOut As System.IO.Compression.GZipStream = Nothing
                        Dim oLine As System.IO.StreamWriter = Nothing
                        Try
                            OutFile = New FileStream(memObj.DB.PathName() & "\" & memObj.DB.FileName, FileMode.Create)
                            ZipOut = New System.IO.Compression.GZipStream(OutFile, CompressionMode.Compress)
                            ' The gzip stream now owns the file stream, so the cleanup below
                            ' closes only the outermost stream.
                            OutFile = Nothing
                            oLine = New StreamWriter(ZipOut)
                            Dim heading As String = ""
                            Dim fldCnt As Integer
                            For fldCnt = 0 To memObj.Setup.FieldMap.DbFields.Count - 1
                                If memObj.Setup.FieldMap.DbFields(fldCnt) <> "" Then
                                    ' Each name is followed by eoField, including the last, and
                                    ' the line ends with eoLine: fields A and B give A, eoField,
                                    ' B, eoField, eoLine.
                                    heading = heading & (memObj.Setup.FieldMap.DbFields(fldCnt) & a_cyviTiaUtil.eoField)
                                End If
                            Next
                            heading = heading & a_cyviTiaUtil.eoLine
                            If memObj.DB.DBFormat = CyviTia.dbFormat.TAB Then
                                oLine.Write(heading)
                            End If

                            For cnt As Integer = 0 To memObj.DataHolder.Count - 1
                                Dim dr As a_cyviTiaSet = memObj.DataHolder(cnt)
                                For i As Integer = 0 To memObj.DFields.Count - 1
                                    ' Each row writes DFields.Count values by position, each
                                    ' followed by eoField, so a row 1, 2 becomes 1, eoField, 2,
                                    ' eoField, eoLine.
                                    oLine.Write(dr(i) & a_cyviTiaUtil.eoField)
                                Next
                                oLine.Write(a_cyviTiaUtil.eoLine)
                            Next
                            ' Closing the writer flushes it and closes the gzip stream, which
                            ' writes the gzip trailer and closes the file.
                            oLine.Close()
                            oLine.Dispose()
                            oLine = Nothing
                        Catch ex As Exception
                            ' The outermost open stream is closed first; it closes the ones below it.
                            Try
                                If Not oLine Is Nothing Then
                                    oLine.Close()
                                ElseIf Not ZipOut Is Nothing Then
                                    ZipOut.Close()
                                ElseIf Not OutFile Is Nothing Then
                                    OutFile.Close()
                                End If
                            Catch exClose As Exception
                            End Try
                            If memObj.Debug.UseDebugMode = False Then
                                memObj.Debug.Exception = ex
                                ' This throw, like the Case Else throw below, lands in the outer
                                ' Catch, which reports it through cyviTiaException and returns
                                ' False.
                                Throw New InvalidOperationException(ex.Message())
                            Else
                                cyviTiaException(ex, "")
                                WriteCompressed = False
                            End If
                        End Try
                    Case Else
                        WriteCompressed = False
                        Throw New InvalidOperationException("CyviTia.Data.Compress.WriteCompressed: Only TAB formats are supported currently.")
                End Select

            End If
        Catch ex As Exception
            WriteCompressed = False
            cyviTiaException(ex, "")
        End Try
    End Function
    Public Function ReadCompressed() As Integer
        Try
            If memObj.Setup.CheckClosed("cyviTia.Data.Compress.ReadeCompressed()", False) = True Then
                If memObj.DB.TableExists = False Then
                    Throw New InvalidOperationException("cyviTia.Data.Compress.ReadCompressed -- Database not found -> " & memObj.DB.PathName() & "\" & memObj.DB.FileName & " <- Cannot perform read.")
                Else
                    If memObj.DB.TableExists Then
                        ' WriteCompressed always writes gzip.
                        memObj.DB.UseCompression = True
                        ' The row count from TabRead is both the return value and the object's
                        ' stored count.
                        ReadCompressed = memObj.IO.TabRead()
                        memObj._Count = ReadCompressed
                    Else
                        ReadCompressed = -1
                    End If
                End If
            End If
        Catch ex As Exception
            If memObj.Debug.UseDebugMode = False Then
                memObj.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message())
            Else
                cyviTiaException(ex, "")
                ' In debug mode a failed read returns 0, the same value returned when CheckClosed
                ' returns False.
                ReadCompressed = 0
            End If
        End Try
    End Function
End Class
