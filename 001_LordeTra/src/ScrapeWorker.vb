' Builds and queries a word index over the files listed in the session. RunScan reads the text of
' each enabled file and AddWords buffers every word occurrence in Session2.Words. BuildWordIndex
' moves that buffer into per-bucket index tables and the WordIndex word list, and WriteIndexFiles
' packs each word's index rows into deflate-compressed blocks in matching data files.
' LoadSelectedItems answers a search by looking the words up in WordIndex, pulling their
' occurrences from either the live index tables or the compressed blocks, marking consecutive
' positions as phrases and filling Session2.SearchHits. Scan and search share objIE's session
' tables, their current rows and sort orders, and volatile flags: ViewStyle asks the scan to
' pause, PauseForUiRequest answers through ColorMode, and _scanState drives cancelling through
' CheckCancel.
Imports System.IO
Imports System.Threading

''' <summary>
''' Holds one scan's working tables and the search state. Every session table it reads or writes is
''' reached through objIE, so it must be constructed with the main form that owns Session2.
''' </summary>
Public NotInheritable Class ScrapeWorker

    ''' <summary>
    ''' Main form passed to New. It supplies the session tables (Files, Directories, Words,
    ''' WordIndex, IndexTables, DataTables), the progress controls and the volatile flag fields that
    ''' these methods read and write.
    ''' </summary>
    Private objIE As LordeTra.frmMain

    ''' <summary>
    ''' Number of values in SearchIndexTable.eField, set in New. WriteCompressedData writes exactly
    ''' this many fields per index row, and ReadCompressedRecords expects the same number.
    ''' </summary>
    Private fieldCount As Integer = 0

    Private undoTable As UndoTable

    ''' <summary>
    ''' Set once RemoveStopWords has run in the current RunScan, so that only the first
    ''' BuildWordIndex flush filters the index tables. RunScan clears it at start.
    ''' </summary>
    Private stopWordsRemoved As Boolean = False

    ''' <summary>
    ''' Scan-time list of file rows, built from Session2.Files at the start of RunScan and closed in
    ''' its Finally block. LookupPageName and the file loop both move its current row.
    ''' </summary>
    Private fileTable As FileUndoSchema

    ''' <summary>
    ''' Directory rows sorted for LookupPageName. They are built and closed together with fileTable
    ''' in RunScan, so outside a scan this field is Nothing, the lookup throws inside its Try and
    ''' returns an empty string.
    ''' </summary>
    Private folderTable As DirectoryUpdate

    ''' <summary>
    ''' Rows of each phrase run checked by the last LoadSelectedItems call. Rows are copied here
    ''' whether or not their word ids matched the typed order, and the table is replaced on every
    ''' search.
    ''' </summary>
    Friend _pendingEntries As SearchIndexTable = New SearchIndexTable

    ''' <summary>
    ''' Guard that makes LoadSelectedItems return at once while a search is still in progress, for
    ''' example when a second find arrives while the first is pumping messages with
    ''' Application.DoEvents. Every exit path of that method resets it.
    ''' </summary>
    Private isLoading As Boolean = False

    ''' <summary>
    ''' Words added since RunScan began, counted across all files. AddWords refreshes the status
    ''' label each time this count reaches a multiple of 1000.
    ''' </summary>
    Private wordCounter As Integer = 0

    ''' <summary>
    ''' Counts the eField values one by one into fieldCount; for example, an enum with three values
    ''' leaves fieldCount at 3. Errors are swallowed.
    ''' </summary>
    Public Sub New(ByVal parent As LordeTra.frmMain)
        Try
            objIE = parent
            For Each fld As Integer In System.Enum.GetValues(GetType(SearchIndexTable.eField))
                fieldCount += 1
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the directory text for a file row. It selects the row (an empty rowIndex keeps
    ''' fileTable's current row), finds that file's column 0 in folderTable under the column-2 sort
    ''' that RunScan sets up, and returns the found row's column 1. A missing directory or any error
    ''' gives an empty string. The call leaves fileTable on rowIndex, so a caller that needs another
    ''' row must reselect it.
    ''' </summary>
    Friend Function LookupPageName(ByVal rowIndex As String) As String

        Dim rv As String = String.Empty
        Try
            If rowIndex <> String.Empty Then
                fileTable.SelectRecord(CInt(rowIndex))
            End If
            folderTable.Cursors.Reset()
            If folderTable.Cursors.Find(fileTable.GetValue(0)) Then
                rv = folderTable.GetValue(1)
            End If
        Catch e As System.Exception

        End Try
        Return rv

    End Function

    ''' <summary>
    ''' Runs a whole indexing pass. It copies the file and directory lists, reloads WordIndex, reads
    ''' the text of every file not yet marked done, buffers its words and flushes the buffer into
    ''' the index tables as the buffer grows. It then writes the compressed data files and marks all
    ''' files done. An early return on cancel, or on a False from BuildWordIndex, skips the writing.
    ''' The Finally block still closes the working tables and clears ImportMode and ZoomMode.
    ''' </summary>
    Friend Sub RunScan()
        Dim extensions As ArrayList
        Dim tempFile As String
        Dim warned As Boolean
        Dim progressFormat As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim text As String
        Dim pageName As String
        Dim fileIndex As Integer
        Dim fileName As String
        Dim recordIndex As Integer
        Dim fullPath As String
        Dim ext As String
        Dim n As Integer

        Try
            ' CloseRequested = 1 marks a scan in progress. While it is set, LoadSelectedItems asks
            ' the user before searching. ResetProgressUi clears it.
            Thread.VolatileWrite(objIE.CloseRequested, 1)
            ' Per-scan state: stop-word filtering runs again on the first flush, and the word
            ' status count restarts at zero.
            stopWordsRemoved = False
            wordCounter = 0
            objIE.PreviewForm.lblIndexStatus.Text = StringTable.GetString(-1894258138)
            objIE.PreviewForm.lblIndexStatus.Visible = True
            undoTable = New UndoTable
            fileTable = New FileUndoSchema
            ' A fresh WordSchema empties the occurrence buffer that AddWords fills and
            ' BuildWordIndex drains.
            objIE.Session2.Words = New WordSchema
            ' GetCursor is used here and throughout as a table's row count, so this loop copies
            ' rows 0 to count-1 of Session2.Files into fileTable.
            For i = 0 To objIE.Session2.Files.GetCursor() - 1
                objIE.Session2.Files.SelectRecord(i)
                fileTable.Counters.AddRow()
                fileTable.Counters.AddRow(objIE.Session2.Files)
            Next
            folderTable = New DirectoryUpdate
            For j = 0 To objIE.Session2.Directories.GetCursor() - 1
                objIE.Session2.Directories.SelectRecord(j)
                folderTable.Counters.AddRow()
                folderTable.Counters.AddRow(objIE.Session2.Directories)
            Next
            ' folderTable is sorted on column 2 with the configured width, so that
            ' LookupPageName's Find can match a file's column 0 against it.
            folderTable.Sorter.Define()
            folderTable.Sorter.Define(2, AppSettings.ResourceLimit02)
            folderTable.Sorter.Build()
            folderTable.Sorter.Apply()
            ' With ZoomMode 1, the existing index is loaded, and the index tables and WordIndex
            ' are saved, before WordIndex is closed and reopened below.
            If Thread.VolatileRead(objIE.ZoomMode) = 1 Then
                objIE.Session2.LoadIndex()
                SaveIndexTables()
                objIE.Session2.WordIndex.Counters.Save(False)
            End If
            ' progressFormat takes a current value and a total. The labels start with a fixed
            ' table string as the current value and the file count as the total.
            progressFormat = StringTable.GetString(-1894258171)
            objIE.PreviewForm.lblProgress.Text = String.Format(progressFormat, StringTable.GetString(-1894297362), fileTable.GetCursor().ToString())
            objIE.ExportFilterValue.lblProgress.Text = String.Format(progressFormat, StringTable.GetString(-1894297362), fileTable.GetCursor().ToString())
            objIE.PreviewForm.lblProgress.BringToFront()
            objIE.ExportFilterValue.lblStatus.Text = StringTable.GetString(-1894257732)
            objIE.PreviewForm.lblCurrentFile.BringToFront()
            objIE.PreviewForm.lblCurrentFile.Text = StringTable.GetString(-1894257732)
            objIE.PreviewForm.lblWordCount.Text = String.Format(AppSettings.ResourceText49, StringTable.GetString(-1894297362))
            objIE.PreviewForm.lblWordCount.Visible = True
            objIE.PreviewForm.pnlProgress.BringToFront()
            objIE.CountLabel2.Text = String.Format(progressFormat, StringTable.GetString(-1894297362), fileTable.GetCursor().ToString())
            ' All three progress bars count files here, so each Maximum is the number of rows in
            ' fileTable and each file advances them by one.
            objIE.StatusProgressBar.Maximum = fileTable.GetCursor()
            objIE.StatusProgressBar.Value = 0
            objIE.PreviewForm.pbProgress.Maximum = fileTable.GetCursor()
            objIE.PreviewForm.pbProgress.Value = 0
            objIE.ExportFilterValue.pbProgress.Maximum = fileTable.GetCursor()
            objIE.ExportFilterValue.pbProgress.Value = 0
            objIE.ExportFilterValue.lblTitle.Text = StringTable.GetString(-1894257768)
            ' ClickCount is the entry-limit flag. BuildWordIndex sets it to 1 once the tables it
            ' closes exceed 45,000,000 rows, which stops the file loop and skips the final flush.
            Thread.VolatileWrite(objIE.ClickCount, 0)
            ' WordIndex is closed and reloaded, with ZoomMode choosing the LoadIndex argument. The
            ' word sort that follows uses width 30, the same cap that AddWords puts on each word.
            objIE.Session2.WordIndex.Close()
            objIE.Session2.WordIndex = Nothing
            If Thread.VolatileRead(objIE.ZoomMode) = 0 Then
                objIE.Session2.LoadIndex(True)
            Else
                objIE.Session2.LoadIndex(False)
            End If
            objIE.Session2.WordIndex.Sorter.Define()
            objIE.Session2.WordIndex.Sorter.Define(0, 30)
            objIE.Session2.WordIndex.Sorter.Build()
            objIE.Session2.WordIndex.Sorter.Apply()

            'collect the file types that are enabled for scanning
            extensions = New ArrayList
            ' Only non-empty column 1 values are collected. ArrayList.Contains compares them
            ' exactly with extensions taken from the upper-cased path, so an entry matches only if
            ' it is stored in upper case.
            For k = 0 To objIE.Session2.FileTypes.GetCursor() - 1
                objIE.Session2.FileTypes.SelectRecord(k)
                If objIE.Session2.FileTypes.GetValue(1) <> String.Empty Then
                    extensions.Add(objIE.Session2.FileTypes.GetValue(1))
                End If
            Next
            ' warned makes the early flush at 20,000 buffered words happen only once per scan.
            ' After that, the buffer is flushed only when it holds more than 600,000 rows.
            warned = False
            For fileIndex = 0 To fileTable.GetCursor() - 1
                ' The count labels show fileIndex + 1 of the total, so the first file reads as 1
                ' of N.
                objIE.PreviewForm.lblProgress.Text = String.Format(progressFormat, (fileIndex + 1).ToString(), fileTable.GetCursor().ToString())
                objIE.ExportFilterValue.lblProgress.Text = String.Format(progressFormat, (fileIndex + 1).ToString(), fileTable.GetCursor().ToString())
                Try
                    objIE.CountLabel2.Text = String.Format(progressFormat, (fileIndex + 1).ToString(), fileTable.GetCursor().ToString())
                    ' The guard keeps Value within Maximum, because setting a ProgressBar value
                    ' above Maximum throws. The surrounding Try also keeps a failed UI update from
                    ' stopping the scan.
                    If objIE.StatusProgressBar.Value < objIE.StatusProgressBar.Maximum Then
                        objIE.StatusProgressBar.Value += 1
                        objIE.PreviewForm.pbProgress.Value += 1
                        objIE.ExportFilterValue.pbProgress.Value += 1
                    End If
                Catch ex As Exception
                End Try
                fileTable.SelectRecord(fileIndex)
                ' A non-empty column 10 marks a file as already indexed. A completed scan sets
                ' this column on every Files row, so a rerun reads only rows whose column 10 is
                ' still empty.
                If fileTable.GetValue(10) <> String.Empty Then
                    Continue For
                End If
                text = Nothing
                ' recordIndex saves the row position, because LookupPageName, the pause handler
                ' and DoEvents can leave fileTable on another row. The row is reselected before
                ' reading and again after extraction.
                recordIndex = fileTable.GetRecordIndex()
                pageName = LookupPageName(CStr(fileIndex))
                fileName = fileTable.GetValue(2)
                ' The full path joins the directory text from LookupPageName, a fixed table string
                ' and the file's column 2.
                fullPath = pageName & StringTable.GetString(-1894306900) & fileName
                objIE.PreviewForm.lblCurrentFile.Text = fileName
                ' Pause points come before and after each read and inside AddWords, so a search
                ' that sets ViewStyle waits only for the current step.
                If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                    PauseForUiRequest()
                End If
                ' Cancelling is checked once per file. A confirmed cancel returns without writing
                ' any index files, although Finally still closes the tables.
                If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                    Return
                End If
                ' DoEvents lets the progress labels repaint and lets queued UI events run between
                ' files.
                Application.DoEvents()
                fileTable.SelectRecord(recordIndex)

                'read the text of the document by its type
                Select Case Path.GetExtension(fullPath.ToUpper())
                    ' Each special extension is compared with the upper-cased extension. Its
                    ' reader runs only if that type's own table string is in the enabled list, and
                    ' any reader exception leaves text as Nothing.
                    Case StringTable.GetString(-1894257672)
                        Try
                            If extensions.Contains(StringTable.GetString(-1894262374)) Then
                                text = ReadWithConverter(fullPath)
                            End If
                        Catch ex As Exception
                        End Try
                    Case StringTable.GetString(-1894257683)
                        Try
                            If extensions.Contains(StringTable.GetString(-1894262388)) Then
                                text = RunExternalTool(fullPath)
                            End If
                        Catch ex As Exception
                        End Try
                    Case StringTable.GetString(-1894257690)
                        Try
                            If extensions.Contains(StringTable.GetString(-1894262394)) Then
                                text = DecodeText(fullPath)
                            End If
                        Catch ex As Exception
                        End Try
                    Case Else
                        ' Any other extension is looked up without its leading dot: for NOTE.LOG,
                        ' GetExtension gives .LOG and Substring(1) gives LOG. A path without an
                        ' extension yields an empty string, which fails the length test and is
                        ' skipped.
                        ext = Path.GetExtension(fullPath.ToUpper())
                        If ext.Length > 1 AndAlso extensions.Contains(ext.Substring(1, ext.Length - 1)) Then
                            text = ReadPlainText(fullPath)
                        End If
                End Select
                Application.DoEvents()
                If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                    PauseForUiRequest()
                End If
                ' The text is upper-cased before splitting, and fileTable column 8 is passed as
                ' the file id stored with each occurrence. Text that is Nothing or empty adds no
                ' words.
                fileTable.SelectRecord(recordIndex)
                If text IsNot Nothing AndAlso text.Length > 0 Then
                    AddWords(text.ToUpper(), fileTable.GetValue(8))
                    If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                        PauseForUiRequest()
                    End If
                End If
                ' The buffer size is checked only after each file, so one large file can push it
                ' well past either threshold before a flush happens.
                If Not warned AndAlso objIE.Session2.Words.GetCursor() > 20000 Then
                    objIE.CountLabel2.Text = StringTable.GetString(-1894257702)
                    objIE.PreviewForm.lblCurrentFile.Text = StringTable.GetString(-1894257702)
                    objIE.ExportFilterValue.lblStatus.Text = StringTable.GetString(-1894257702)
                    ' A False result means the flush was cancelled or met a pending table. The
                    ' scan then stops without writing the data files.
                    If Not BuildWordIndex() Then
                        Return
                    End If
                    objIE.ExportFilterValue.lblStatus.Text = StringTable.GetString(-1894257732)
                    objIE.PreviewForm.lblCurrentFile.Text = StringTable.GetString(-1894257732)
                    objIE.CountLabel2.Text = StringTable.GetString(-1894257732)
                    warned = True
                End If
                ' Above 600,000 buffered occurrences, the buffer is flushed after every file.
                ' AddWords itself stops adding above 1,200,000, so a large file read between
                ' flushes can be cut short.
                If objIE.Session2.Words.GetCursor() > 600000 Then
                    objIE.CountLabel2.Text = StringTable.GetString(-1894257702)
                    objIE.PreviewForm.lblCurrentFile.Text = StringTable.GetString(-1894257702)
                    objIE.ExportFilterValue.lblStatus.Text = StringTable.GetString(-1894257702)
                    If Not BuildWordIndex() Then
                        Return
                    End If
                    ' If the flush pushed the index over its entry limit, no further files are
                    ' read, but the tables built so far are still written out below.
                    If Thread.VolatileRead(objIE.ClickCount) = 1 Then
                        Exit For
                    End If
                    objIE.ExportFilterValue.lblStatus.Text = StringTable.GetString(-1894257732)
                    objIE.PreviewForm.lblCurrentFile.Text = StringTable.GetString(-1894257732)
                    objIE.CountLabel2.Text = StringTable.GetString(-1894257732)
                End If
            Next
            ' The final flush moves the words still in the buffer into the index tables, unless
            ' the entry limit already stopped the scan.
            objIE.CountLabel2.Text = StringTable.GetString(-1894257702)
            objIE.PreviewForm.lblCurrentFile.Text = StringTable.GetString(-1894257727)
            objIE.ExportFilterValue.lblStatus.Text = StringTable.GetString(-1894257727)
            If Thread.VolatileRead(objIE.ClickCount) = 0 AndAlso Not BuildWordIndex() Then
                Return
            End If
            objIE.CountLabel2.Text = StringTable.GetString(-1894257873)
            objIE.PreviewForm.lblCurrentFile.Text = StringTable.GetString(-1894257873)
            objIE.ExportFilterValue.lblStatus.Text = StringTable.GetString(-1894257873)
            WriteIndexFiles()
            ' Only with _scanState 0 are all Files rows marked done in column 10 and the index
            ' reloaded. Otherwise the rows stay unmarked and the next scan reads them again.
            If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 0 Then
                For n = 0 To objIE.Session2.Files.GetCursor() - 1
                    objIE.Session2.Files.SelectRecord(n)
                    objIE.Session2.Files.SetValue(10, StringTable.GetString(-1894315948))
                Next
                objIE.Session2.LoadIndex(False, StringTable.GetString(-1894316815))
            End If
            ResetProgressUi()
            objIE.PreviewForm.lblCurrentFile.SendToBack()
            objIE.PreviewForm.lblCurrentFile.Text = StringTable.GetString(-1894257903)
            objIE.PreviewForm.lblIndexStatus.Visible = False
            ' A temporary file in the app data folder, named by a table string, is removed once
            ' the scan completes.
            tempFile = AppSettings.AppDataFolder & StringTable.GetString(-1894263849)
            If My.Computer.FileSystem.FileExists(tempFile) Then
                My.Computer.FileSystem.DeleteFile(tempFile)
            End If
        Catch ex As Exception
            ' On an error the progress UI is restored. This also clears CloseRequested, so
            ' searches stop asking about a running scan.
            ResetProgressUi()
        Finally
            ' These steps run on every exit, whether the scan completed, returned early or failed.
            fileTable.Close()
            fileTable = Nothing
            folderTable.Close()
            folderTable = Nothing
            Thread.VolatileWrite(objIE.ImportMode, 0)
            Thread.VolatileWrite(objIE.ZoomMode, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a cancel request. With _scanState 1 it asks the user: on Yes it shows the info
    ''' message, restores the progress UI, sets CloseConfirmed, returns WordIndex to its saved row
    ''' and returns True so the caller aborts; on No it sets _scanState back to 0 and the scan
    ''' continues. With _scanState 2 it calls ScanWorker.StopScan, restores the WordIndex row and
    ''' returns False. Errors return False.
    ''' </summary>
    Private Function CheckCancel() As Boolean
        Dim recordIndex As Integer
        Try
            recordIndex = objIE.Session2.WordIndex.GetRecordIndex()
            If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 Then
                If objIE.Archive.ShowMessageCore(StringTable.GetString(-1894257807), StringTable.GetString(-1894257822), MessageBar.MessageButtons.YesNo, -1, -1, True) = MsgBoxResult.Yes Then
                    ShowInfoDialog()
                    ResetProgressUi()
                    Thread.VolatileWrite(objIE.CloseConfirmed, 1)
                    objIE.Session2.WordIndex.SelectRecord(recordIndex)
                    Return True
                End If
                Thread.VolatileWrite(objIE.ExportFilterValue._scanState, 0)
                Return False
            End If
            If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 2 Then
                objIE.ScanWorker.StopScan()
                objIE.Session2.WordIndex.SelectRecord(recordIndex)
                Return False
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Puts WordIndex back on the word-id sort (column 1) that the search and data-writing lookups
    ''' use. It also hides the progress bars and panels and clears CloseRequested, which ends the
    ''' running-scan state that LoadSelectedItems checks. Failures are ignored, so error paths can
    ''' call it.
    ''' </summary>
    Private Sub ResetProgressUi()
        Try
            objIE.Session2.WordIndex.Sorter.Define()
            objIE.Session2.WordIndex.Sorter.Define(1, 10)
            objIE.Session2.WordIndex.Sorter.Build()
            objIE.Session2.WordIndex.Sorter.Apply()
            objIE.PreviewForm.lblProgress.SendToBack()
            objIE.PreviewForm.pbProgress.Visible = False
            objIE.StatusProgressBar.Visible = False
            objIE.PreviewForm.pbProgress.Visible = False
            objIE.PreviewForm.pnlProgress.SendToBack()
            objIE.CountLabel2.Text = String.Empty
            objIE.ExportFilterValue.SendToBack()
            Thread.VolatileWrite(objIE.CloseRequested, 0)
            objIE.PreviewForm.lblCurrentFile.Text = StringTable.GetString(-1894259471)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows an OK-only message from the string table; CheckCancel calls it after the user confirms
    ''' cancelling.
    ''' </summary>
    Public Sub ShowInfoDialog()
        Try
            objIE.Archive.ShowMessageCore(StringTable.GetString(-1894259503), StringTable.GetString(-1894259657), MessageBar.MessageButtons.OkOnly, -1, -1, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text that DocumentTextExtractor reads from the file. If extraction throws it
    ''' returns an empty string, which RunScan treats as no text.
    ''' </summary>
    Public Function ReadWithConverter(ByVal fileName As String) As String
        Dim rv As String = String.Empty
        Try
            objIE.CalendarState = New DocumentTextExtractor
            rv = objIE.CalendarState.ReadDocumentText(fileName)
            objIE.CalendarState = Nothing
        Catch ex As Exception
        Finally
            ' A fresh DocumentTextExtractor is used for each file and is cleared even when reading throws.
            objIE.CalendarState = Nothing
        End Try
        Return rv
    End Function

    ''' <summary>
    ''' Delegates to objIE.EmailState.ExtractText. An exception gives an empty string, which RunScan
    ''' skips like a file with no words.
    ''' </summary>
    Public Function DecodeText(ByVal fileName As String) As String
        Dim rv As String = String.Empty
        Try
            rv = objIE.EmailState.ExtractText(fileName)
        Catch ex As Exception
        End Try
        Return rv
    End Function

    ''' <summary>
    ''' Runs a helper executable from the application folder, passing the file name wrapped in a
    ''' table string on each side as its only argument, and returns everything the helper writes to
    ''' standard output. A failure to start or read gives an empty string. The process object is
    ''' closed and disposed in every case.
    ''' </summary>
    Public Function RunExternalTool(ByVal fileName As String) As String
        Dim rv As String = String.Empty
        Dim proc As Process = New Process
        Try
            proc.StartInfo.FileName = Path.GetDirectoryName(Application.ExecutablePath) & StringTable.GetString(-1894259595)
            proc.StartInfo.WorkingDirectory = Path.GetDirectoryName(Application.ExecutablePath)
            proc.StartInfo.Arguments = StringTable.GetString(-1894308724) & fileName & StringTable.GetString(-1894308724)
            proc.StartInfo.UseShellExecute = False
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.CreateNoWindow = True
            proc.Start()
            ' Standard output is read to the end before WaitForExit. Waiting first could block
            ' forever once the child fills the output pipe and waits for a reader.
            rv = proc.StandardOutput.ReadToEnd()
            proc.WaitForExit()
        Catch ex As Exception
        Finally
            proc.Close()
            proc.Dispose()
            proc = Nothing
        End Try
        Return rv
    End Function

    ''' <summary>
    ''' Reads the whole file with File.ReadAllText. A missing file or a read error returns Nothing,
    ''' which RunScan skips.
    ''' </summary>
    Private Function ReadPlainText(ByVal fileName As String) As String
        Dim rv As String = Nothing
        If Not My.Computer.FileSystem.FileExists(fileName) Then
            Return Nothing
        End If
        Try
            rv = File.ReadAllText(fileName)
        Catch ex As Exception
        End Try
        Return rv
    End Function

    ''' <summary>
    ''' Splits already upper-cased text into words and appends one Words row per occurrence: column
    ''' 0 holds the word cut to 30 characters, column 1 the file id, and column 2 the word's ordinal
    ''' in this text starting at 0. A word starts at a character inside the range bounded by two
    ''' table strings, or at one of several listed characters when the next character is in that
    ''' range. It runs until the first character outside the range. Any error ends the text
    ''' silently.
    ''' </summary>
    Private Sub AddWords(ByVal text As String, ByVal fileId As String)
        Dim length As Integer
        Dim pos As Integer
        Dim wordPos As Integer
        Dim isWordStart As Boolean
        Dim ch As String
        Dim endPos As Integer
        Dim word As String

        Try
            pos = 0
            wordPos = 0
            length = text.Length
            ' pos walks the text one character at a time. After a word it is set to endPos - 1, so
            ' the increment at the bottom resumes just past the word: a word at positions 4 to 6
            ' gives endPos 7, pos becomes 6, then 7.
            Do While pos < length
                If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                    PauseForUiRequest()
                End If
                ch = text.Substring(pos, 1)
                isWordStart = False
                Select Case text.Substring(pos, 1)
                    Case StringTable.GetString(-1894259606), StringTable.GetString(-1894267187), StringTable.GetString(-1894259614), StringTable.GetString(-1894259614), StringTable.GetString(-1894272102), StringTable.GetString(-1894259622), StringTable.GetString(-1894309233)
                        ' A listed character starts a word only when a following character exists
                        ' and lies in range. The listed character stays part of the word, because
                        ' the substring starts at pos.
                        If pos < length - 1 Then
                            If text.Substring(pos + 1, 1) >= StringTable.GetString(-1894293712) And text.Substring(pos + 1, 1) <= StringTable.GetString(-1894293720) Then
                                isWordStart = True
                            End If
                        End If
                    Case Else
                        If text.Substring(pos, 1) >= StringTable.GetString(-1894293712) And text.Substring(pos, 1) <= StringTable.GetString(-1894293720) Then
                            isWordStart = True
                        End If
                End Select
                If isWordStart Then
                    endPos = pos + 1
                    Do While endPos < length
                        If text.Substring(endPos, 1) < StringTable.GetString(-1894293712) Or text.Substring(endPos, 1) > StringTable.GetString(-1894293720) Then
                            Exit Do
                        End If
                        endPos += 1
                    Loop
                    If pos <> endPos Then
                        If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                            PauseForUiRequest()
                        End If
                        word = text.Substring(pos, endPos - pos)
                        ' The limit is tested before adding, so Words can hold at most 1,200,001
                        ' rows, and the rest of this text is dropped without notice.
                        If objIE.Session2.Words.GetCursor() > 1200000 Then
                            Return
                        End If
                        wordCounter += 1
                        objIE.Session2.Words.Counters.AddRow()
                        ' CInt followed by ToString normalises the id, so a column 8 value of 007
                        ' is stored as 7. A non-numeric id throws and ends this file's words.
                        objIE.Session2.Words.SetValue(1, CInt(fileId).ToString())
                        objIE.Session2.Words.SetValue(2, wordPos.ToString())
                        ' Words longer than 30 characters keep their first 30, so two long words
                        ' that share those characters become the same entry.
                        If word.Length > 30 Then
                            word = word.Substring(0, 30)
                        End If
                        objIE.Session2.Words.SetValue(0, word)
                        pos = endPos - 1
                        ' wordPos numbers words consecutively within one file. LoadSelectedItems
                        ' treats positions n and n+1 in the same file as adjacent when it matches
                        ' phrases.
                        wordPos += 1
                        ' The status label refreshes on every thousandth word: a wordCounter of
                        ' 3000 updates it, 3001 does not.
                        If wordCounter Mod 1000 = 0 Then
                            objIE.PreviewForm.lblIndexStatus.Text = wordCounter.ToString(StringTable.GetString(-1894259630)) & StringTable.GetString(-1894259267)
                        End If
                    End If
                End If
                pos += 1
            Loop
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Drains the Words buffer into the index tables. Buffered words are sorted, and each word is
    ''' sent to the index table chosen from its first two characters. Words not yet known get ids
    ''' after the last WordIndex row and are merged into WordIndex. Each occurrence becomes a row of
    ''' word id, file id and position. The method returns False only on a confirmed cancel or when a
    ''' table reports IsPending; an exception shows a message box and still returns True.
    ''' </summary>
    Private Function BuildWordIndex() As Boolean
        Dim wordId As Integer
        Dim tableNo As Integer
        Dim table As SearchIndexTable
        Dim progressFormat As String
        Dim newWords As WordLookupTable
        Dim nextWordId As Integer
        Dim lastWord As String
        Dim totalEntries As Integer
        Dim i As Integer
        Dim bucket As Integer
        Dim word As String
        Dim j As Integer

        Try
            ' RemoveStopWords runs only on the first flush of a scan, before any new rows are
            ' appended, so later flushes do not filter again.
            If Not stopWordsRemoved Then
                RemoveStopWords()
                stopWordsRemoved = True
            End If
            ' WordIndex is sorted by word text, so that Cursors.Find below can check whether a
            ' buffered word is already known.
            objIE.Session2.WordIndex.Sorter.Define()
            objIE.Session2.WordIndex.Sorter.Define(0, 30)
            objIE.Session2.WordIndex.Sorter.Build()
            objIE.Session2.WordIndex.Sorter.Apply()
            newWords = New WordLookupTable
            ' The total shown is IndexTables.Count - 1, which matches the highest table number
            ' displayed as the current value.
            progressFormat = StringTable.GetString(-1894259291)
            objIE.PreviewForm.lblProgress.Text = String.Format(progressFormat, StringTable.GetString(-1894315122), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
            objIE.ExportFilterValue.lblProgress.Text = String.Format(progressFormat, StringTable.GetString(-1894315122), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
            objIE.PreviewForm.lblProgress.BringToFront()
            objIE.ExportFilterValue.lblProgress.BringToFront()
            ' Sorting the buffer by word makes all occurrences of one word consecutive. The open
            ' table is switched only when the computed bucket differs from the current one.
            objIE.Session2.Words.Sorter.Define()
            objIE.Session2.Words.Sorter.Define(0, 30)
            objIE.Session2.Words.Sorter.Apply()
            If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                Return False
            End If
            table = Nothing
            tableNo = -1
            wordId = 0
            ' An empty buffer skips the loop but still reaches the buffer reset and the WordIndex
            ' merge and reload below.
            If objIE.Session2.Words.GetCursor() > 0 Then
                objIE.Session2.Words.SelectRecord(0)
                lastWord = String.Empty
                ' New word ids continue from the current WordIndex row count: with 120 rows, the
                ' first new word gets id 120 and the next gets 121.
                nextWordId = objIE.Session2.WordIndex.GetCursor()
                totalEntries = 0
                objIE.PreviewForm.lblWordCount.Text = String.Format(AppSettings.ResourceText49, StringTable.GetString(-1894297362))
                ' The loop runs one step past the last row. On that pass the record-index tests
                ' for -1 close the open table and leave the loop, so the last table is repaired
                ' and counted like the others.
                For i = 0 To objIE.Session2.Words.GetCursor()
                    Application.DoEvents()
                    If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                        Return False
                    End If
                    objIE.Session2.Words.SelectRecord(i)
                    word = objIE.Session2.Words.GetValue(0)

                    'pick the index table by the first letters of the word
                    If objIE.Session2.Words.GetRecordIndex() >= 0 Then
                        ' Each leading character gets two tables: bucket = (character code - 65) *
                        ' 2, plus 1 when the second character is above a table string. A word with
                        ' code 67 whose second character is above that string goes to table 5, and
                        ' a one-letter word with code 67 goes to table 4. Words starting with a
                        ' listed character go to table 53 or 54.
                        bucket = (Asc(word.Substring(0, 1)) - 65) * 2
                        Select Case word.Substring(0, 1)
                            Case StringTable.GetString(-1894259606), StringTable.GetString(-1894267187), StringTable.GetString(-1894259614), StringTable.GetString(-1894259614), StringTable.GetString(-1894272102), StringTable.GetString(-1894259622), StringTable.GetString(-1894309233)
                                bucket = 53
                        End Select
                        If word.Length > 1 AndAlso word.Substring(1, 1) > StringTable.GetString(-1894259203) Then
                            bucket += 1
                        End If
                    End If
                    ' When the bucket changes, the previous table is repaired, counted and closed
                    ' before the next one opens. tableNo stays -1 until the first table opens, so
                    ' nothing is closed for the first word.
                    If bucket <> tableNo Or objIE.Session2.Words.GetRecordIndex() = -1 Then
                        If tableNo > -1 Then
                            objIE.PreviewForm.lblProgress.Text = String.Format(progressFormat, tableNo.ToString(), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
                            objIE.ExportFilterValue.lblProgress.Text = String.Format(progressFormat, tableNo.ToString(), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
                            table.Repair()
                            totalEntries += table.GetCursor()
                            objIE.PreviewForm.lblWordCount.Text = String.Format(AppSettings.ResourceText49, totalEntries.ToString(StringTable.GetString(-1894259211)))
                            ' totalEntries sums the rows of the tables closed during this call.
                            ' Passing 45,000,000 sets ClickCount to 1 and shows the message once,
                            ' and RunScan reads that flag to stop.
                            If totalEntries > 45000000 And Not Thread.VolatileRead(objIE.ClickCount) = 1 Then
                                Thread.VolatileWrite(objIE.ClickCount, 1)
                                objIE.Archive.ShowMessageCore(StringTable.GetString(-1894259231), AppSettings.ConfigFileName & StringTable.GetString(-1894259258), MessageBar.MessageButtons.OkOnly, -1, -1, True)
                            End If
                            table.Close()
                            If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                                PauseForUiRequest()
                            End If
                        End If
                        If objIE.Session2.Words.GetRecordIndex() <= -1 Then
                            Exit For
                        End If
                        tableNo = bucket
                        table = objIE.Session2.IndexTables(tableNo)
                        If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                            Return False
                        End If
                        ' CompactFile runs before the IsPending check. A pending table aborts the
                        ' whole flush with a message and a progress reset, and the Finally block
                        ' still replaces the buffer.
                        table.CompactFile()
                        If table.IsPending Then
                            objIE.Archive.ShowMessageCore(StringTable.GetString(-1894259341), StringTable.GetString(-1894259373), MessageBar.MessageButtons.OkOnly, -1, -1, True)
                            ResetProgressUi()
                            Return False
                        End If
                        If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                            Return False
                        End If
                        If table.GetRecordIndex() < 0 Then
                            table.SelectRecord(0)
                        End If
                    End If
                    ' Only the first occurrence of each distinct word is looked up; later
                    ' occurrences reuse wordId, which relies on the buffer being sorted by word.
                    If Not objIE.Session2.Words.GetValue(0) = lastWord And objIE.Session2.Words.GetRecordIndex() >= 0 Then
                        ' newWords is merged into WordIndex only after the loop, so the lastWord
                        ' check is what keeps a repeated new word from receiving a second id.
                        ' Column 2 of the queued row records the table that holds the word's rows.
                        If Not objIE.Session2.WordIndex.Cursors.Find(objIE.Session2.Words.GetValue(0)) Then
                            With newWords
                                .Counters.AddRow()
                                .SetValue(0, objIE.Session2.Words.GetValue(0))
                                .SetValue(1, nextWordId.ToString())
                                .SetValue(2, tableNo.ToString())
                            End With
                            wordId = nextWordId
                            nextWordId += 1
                        Else
                            wordId = CInt(objIE.Session2.WordIndex.GetValue(1))
                        End If
                        lastWord = objIE.Session2.Words.GetValue(0)
                    End If
                    ' Each occurrence becomes one index row with column 0 the word id, column 1
                    ' the file id and column 2 the position. This is the layout that
                    ' CollectMatches and the compressed writer read back.
                    table.Counters.AddRow()
                    table.SetValue(1, objIE.Session2.Words.GetValue(1))
                    table.SetValue(2, objIE.Session2.Words.GetValue(2))
                    table.SetValue(0, wordId.ToString())
                    Application.DoEvents()
                Next
                If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                    Return False
                End If
            End If
            ' The buffer is saved, closed and replaced, so later AddWords calls count from zero
            ' toward the flush thresholds.
            objIE.Session2.Words.Counters.Save(False)
            objIE.Session2.Words.Close()
            objIE.Session2.Words = Nothing
            objIE.Session2.Words = New WordSchema
            ' New words enter WordIndex only now. Their column 2 is what searches use to pick
            ' IndexTables and DataTables.
            For j = 0 To newWords.GetCursor() - 1
                newWords.SelectRecord(j)
                objIE.Session2.WordIndex.Counters.AddRow()
                objIE.Session2.WordIndex.Counters.AddRow(newWords)
            Next
            newWords.Counters.Save(False)
            newWords.Close()
            newWords = Nothing
            ' WordIndex is re-sorted by word, then reloaded and repaired, so that later flushes
            ' and searches see the merged list.
            objIE.Session2.WordIndex.Sorter.Define()
            objIE.Session2.WordIndex.Sorter.Define(0, 30)
            objIE.Session2.WordIndex.Sorter.Build()
            objIE.Session2.WordIndex.Sorter.Apply()
            objIE.Session2.LoadIndex(False, StringTable.GetString(-1894316815))
            objIE.Session2.WordIndex.IsDirty = False
            objIE.Session2.WordIndex.Repair()
            If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                Return False
            End If
            objIE.ExportFilterValue.pnlResults.BringToFront()
        Catch ex As Exception
            ' The error is reported with its message, source and stack trace, and the method still
            ' returns True, so RunScan carries on.
            MsgBox(StringTable.GetString(-1894258974) & ex.Message & StringTable.GetString(-1894259157) & ex.Source & StringTable.GetString(-1894259178) & ex.StackTrace, MsgBoxStyle.OkOnly)
        Finally
            If objIE.Session2.Words IsNot Nothing Then
                objIE.Session2.Words.Counters.Save(False)
                objIE.Session2.Words.Close()
                objIE.Session2.Words = Nothing
                objIE.Session2.Words = New WordSchema
            End If
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Removes index rows that match AlertState.ExcludedWords. For each index table it sorts on
    ''' column 1 and, for every excluded entry, clears column 1 of each row that FindNext finds for
    ''' the entry's column 8. If anything was cleared, the table is rebuilt from the rows whose
    ''' column 1 is still set. An empty exclusion list returns True at once; a cancel, an error and
    ''' a full run all return False.
    ''' </summary>
    Private Function RemoveStopWords() As Boolean
        Dim table As SearchIndexTable
        Dim progressFormat As String
        Dim scratchWords As WordLookupTable
        Dim i As Integer
        Dim changed As Boolean
        Dim displayNo As Integer
        Dim j As Integer
        Dim kept As SearchIndexTable
        Dim k As Integer

        Try
            table = Nothing
            ' With no exclusions there is nothing to filter, so the tables are not opened at all.
            If objIE.AlertState.ExcludedWords.GetCursor() = 0 Then
                Return True
            End If
            scratchWords = New WordLookupTable
            progressFormat = StringTable.GetString(-1894259073)
            objIE.PreviewForm.lblProgress.Text = String.Format(progressFormat, StringTable.GetString(-1894315122), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
            objIE.ExportFilterValue.lblProgress.Text = String.Format(progressFormat, StringTable.GetString(-1894315122), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
            objIE.PreviewForm.lblProgress.BringToFront()
            objIE.ExportFilterValue.lblProgress.BringToFront()
            ' The exclusion list is sorted on its column 8 with the configured width before the
            ' table loop.
            objIE.AlertState.ExcludedWords.Sorter.Define()
            objIE.AlertState.ExcludedWords.Sorter.Define(8, AppSettings.ResourceLimit02)
            objIE.AlertState.ExcludedWords.Sorter.Build()
            objIE.AlertState.ExcludedWords.Sorter.Apply()
            If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                Return False
            End If
            For i = 0 To objIE.Session2.IndexTables.Count - 1
                If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                    PauseForUiRequest()
                End If
                If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                    Return False
                End If
                table = objIE.Session2.IndexTables(i)
                ' displayNo shows table 0 as 1, so the first two tables both display as 1.
                displayNo = i
                If displayNo = 0 Then
                    displayNo = 1
                End If
                objIE.PreviewForm.lblProgress.Text = String.Format(progressFormat, displayNo.ToString(), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
                objIE.ExportFilterValue.lblProgress.Text = String.Format(progressFormat, displayNo.ToString(), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
                table.CompactFile()
                changed = False
                If table.GetCursor() > 0 Then
                    table.Sorter.Define()
                    table.Sorter.Define(1, 10)
                    table.Sorter.Build()
                    table.Sorter.Apply()
                    For j = 0 To objIE.AlertState.ExcludedWords.GetCursor() - 1
                        objIE.AlertState.ExcludedWords.SelectRecord(j)
                        ' FindNext is called until it fails, so every matching row is cleared, not
                        ' only the first. Clearing column 1 marks the row for removal below.
                        Do While table.Cursors.FindNext(objIE.AlertState.ExcludedWords.GetValue(8))
                            table.SetValue(1, String.Empty)
                            changed = True
                        Loop
                    Next
                    If changed Then
                        ' The kept rows replace table.Records, and then Flush and Repair run on
                        ' the shortened table.
                        kept = New SearchIndexTable
                        For k = 0 To table.GetCursor() - 1
                            table.SelectRecord(k)
                            If table.GetValue(1) <> String.Empty Then
                                kept.Counters.AddRow()
                                kept.Counters.AddRow(table)
                            End If
                        Next
                        table.Records = kept.Records
                        table.Counters.Flush()
                        table.Repair()
                    End If
                    table.Close()
                End If
                If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                    Return False
                End If
            Next
            objIE.AlertState.ExcludedWords.Counters.Save(False)
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Turns each index table into a compressed data file and records, for each word, where its
    ''' rows are stored. WordIndex is first cut to rows that have a word id and sorted by id. Each
    ''' table is then sorted by word id and scanned for runs of equal ids. Each run's first row, end
    ''' and length are stored on the word's WordIndex row and copied into an entries list for
    ''' WriteCompressedData. Returns False only on a confirmed cancel; errors are swallowed and give
    ''' True.
    ''' </summary>
    Private Function WriteIndexFiles() As Boolean
        Dim dataTable As SearchIndexTable
        Dim kept As WordLookupTable
        Dim indexTable As SearchIndexTable
        Dim progressFormat As String
        Dim totalEntries As Integer
        Dim i As Integer
        Dim tableNo As Integer
        Dim entries As WordLookupTable
        Dim runLength As Integer
        Dim lastWord As String
        Dim started As Integer
        Dim isNewWord As Boolean
        Dim r As Integer
        Dim currentWord As String
        Dim n As Integer
        Dim endIndex As Integer
        Dim attempts As Integer
        Dim p As Integer

        Try
            If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                Return False
            End If
            progressFormat = StringTable.GetString(-1894259117)
            objIE.ExportFilterValue.lblTitle.Text = StringTable.GetString(-1894258780)
            objIE.PreviewForm.lblProgress.Text = StringTable.GetString(-1894258814)
            objIE.ExportFilterValue.lblProgress.Text = String.Format(progressFormat, StringTable.GetString(-1894315122), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
            objIE.PreviewForm.lblProgress.BringToFront()
            ' From here on the progress bars count tables instead of files.
            objIE.StatusProgressBar.Maximum = CInt(objIE.Session2.IndexTables.Count.ToString())
            objIE.StatusProgressBar.Value = 0
            objIE.PreviewForm.pbProgress.Maximum = CInt(objIE.Session2.IndexTables.Count.ToString())
            objIE.PreviewForm.pbProgress.Value = 0
            objIE.ExportFilterValue.pbProgress.Maximum = CInt(objIE.Session2.IndexTables.Count.ToString())
            objIE.ExportFilterValue.pbProgress.Value = 0
            objIE.PreviewForm.lblWordCount.Text = String.Format(AppSettings.ResourceText49, StringTable.GetString(-1894297362))
            ' Rows without a word id are dropped. Each kept row's column 6 is preset to a marker
            ' table string, which a run found later overwrites with its length.
            kept = New WordLookupTable
            For i = 0 To objIE.Session2.WordIndex.GetCursor() - 1
                objIE.Session2.WordIndex.SelectRecord(i)
                If objIE.Session2.WordIndex.GetValue(1) <> String.Empty Then
                    objIE.Session2.WordIndex.SetValue(6, StringTable.GetString(-1894297362))
                    kept.Counters.AddRow()
                    kept.Counters.AddRow(objIE.Session2.WordIndex)
                End If
            Next
            objIE.Session2.WordIndex.Records = Nothing
            objIE.Session2.WordIndex.Records = kept.Records
            indexTable = Nothing
            dataTable = Nothing
            ' Sorted by word id (column 1), because the index tables identify words by id and
            ' Cursors.Find below searches with that id.
            objIE.Session2.WordIndex.Sorter.Define()
            objIE.Session2.WordIndex.Sorter.Define(1, 10)
            objIE.Session2.WordIndex.Sorter.Build()
            objIE.Session2.WordIndex.Sorter.Apply()
            totalEntries = 0
            For tableNo = 0 To objIE.Session2.IndexTables.Count - 1
                If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                    PauseForUiRequest()
                End If
                If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                    Return False
                End If
                objIE.StatusProgressBar.Value += 1
                objIE.PreviewForm.pbProgress.Value += 1
                objIE.ExportFilterValue.pbProgress.Value += 1
                indexTable = objIE.Session2.IndexTables(tableNo)
                dataTable = objIE.Session2.DataTables(tableNo)
                objIE.PreviewForm.lblProgress.Text = String.Format(progressFormat, tableNo.ToString(), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
                objIE.ExportFilterValue.lblProgress.Text = String.Format(progressFormat, tableNo.ToString(), objIE.Session2.IndexTables.Count - CDbl((1).ToString()))
                indexTable.CompactFile()
                totalEntries += indexTable.GetCursor()
                objIE.PreviewForm.lblWordCount.Text = String.Format(AppSettings.ResourceText49, totalEntries.ToString(StringTable.GetString(-1894259211)))
                indexTable.Sorter.Define()
                ' Sorting each table on column 0 makes all rows of one word id consecutive, so a
                ' run is a stretch of equal ids.
                indexTable.Sorter.Define(0, 10)
                indexTable.Sorter.Apply()
                entries = New WordLookupTable
                ' entries starts empty for every table and collects one row per word run. With no
                ' WordIndex rows or an empty table it stays empty, and WriteCompressedData still
                ' deletes the old data file.
                If objIE.Session2.WordIndex.GetCursor() > 0 And indexTable.GetCursor() > 0 Then
                    lastWord = String.Empty
                    started = -1
                    runLength = -1
                    ' r runs one past the last row, so the final run is closed on a pass with no
                    ' selected record. Example: a word whose rows are 10 to 14, followed by
                    ' another word at row 15, gets column 3 = 10, column 6 = 5 and column 5 = 16.
                    For r = 0 To indexTable.GetCursor()
                        Application.DoEvents()
                        ' A pause may re-sort WordIndex or move its row, so the current word is
                        ' remembered and its row found again by a linear scan afterwards.
                        If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                            currentWord = objIE.Session2.WordIndex.GetValue(0)
                            If Not PauseForUiRequest() Then
                                objIE.Session2.WordIndex.Sorter.Define()
                                objIE.Session2.WordIndex.Sorter.Define(1, 10)
                                objIE.Session2.WordIndex.Sorter.Apply()
                            End If
                            For n = 0 To objIE.Session2.WordIndex.GetCursor() - 1
                                objIE.Session2.WordIndex.SelectRecord(n)
                                If objIE.Session2.WordIndex.GetValue(0) = currentWord Then
                                    Exit For
                                End If
                            Next
                        End If
                        If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                            Return False
                        End If
                        indexTable.SelectRecord(r)
                        isNewWord = False
                        If indexTable.GetRecordIndex() = -1 Then
                            isNewWord = True
                        ElseIf indexTable.GetValue(0) <> lastWord Then
                            isNewWord = True
                        End If
                        If isNewWord Then
                            ' started >= 0 means a run is open; the first new word in a table only
                            ' opens one. The run's WordIndex row is copied into entries along with
                            ' its own WordIndex row number in column 4, which WriteCompressedData
                            ' uses to write the offset back.
                            If started >= 0 Then
                                objIE.Session2.WordIndex.SetValue(6, runLength.ToString())
                                endIndex = indexTable.GetRecordIndex()
                                If endIndex < 0 Then
                                    endIndex = indexTable.GetCursor()
                                End If
                                objIE.Session2.WordIndex.SetValue(5, CStr(endIndex + 1))
                                entries.Counters.AddRow()
                                entries.Counters.AddRow(objIE.Session2.WordIndex)
                                entries.SetValue(4, objIE.Session2.WordIndex.GetRecordIndex().ToString())
                            End If
                            started = 0
                            If indexTable.GetRecordIndex() >= 0 Then
                                attempts = 0
                                If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                                    PauseForUiRequest()
                                End If
                                ' The lookup re-sorts WordIndex on column 1 and retries. It gives
                                ' up after four failed Finds, and a failing SetValue re-sorts and
                                ' tries again.
                                Do
                                    If objIE.Session2.WordIndex.Cursors.Current Is Nothing Then
                                        objIE.Session2.WordIndex.Sorter.Define()
                                        objIE.Session2.WordIndex.Sorter.Define(1, 10)
                                        objIE.Session2.WordIndex.Sorter.Build()
                                        objIE.Session2.WordIndex.Sorter.Apply()
                                    End If
                                    If objIE.Session2.WordIndex.Cursors.Find(indexTable.GetValue(0)) Then
                                        Try
                                            objIE.Session2.WordIndex.SetValue(3, indexTable.GetRecordIndex().ToString())
                                            runLength = 0
                                            Exit Do
                                        Catch ex As Exception
                                            objIE.Session2.WordIndex.Sorter.Define()
                                            objIE.Session2.WordIndex.Sorter.Define(1, 10)
                                            objIE.Session2.WordIndex.Sorter.Build()
                                            objIE.Session2.WordIndex.Sorter.Apply()
                                        End Try
                                    Else
                                        objIE.Session2.WordIndex.Sorter.Define()
                                        objIE.Session2.WordIndex.Sorter.Define(1, 10)
                                        objIE.Session2.WordIndex.Sorter.Build()
                                        objIE.Session2.WordIndex.Sorter.Apply()
                                        attempts += 1
                                        If attempts > 3 Then
                                            Exit Do
                                        End If
                                    End If
                                Loop
                            End If
                            lastWord = indexTable.GetValue(0)
                        End If
                        runLength += 1
                    Next
                End If
                ' The data for this table is written before the table is repaired and closed,
                ' because WriteCompressedData reads the rows through indexTable.Records.
                WriteCompressedData(indexTable, dataTable, entries)
                entries.Close()
                entries = Nothing
                indexTable.Repair()
                indexTable.Close()
                indexTable = Nothing
            Next
            ' Rows whose column 6 still holds the preset marker had no rows in any table. Clearing
            ' their word and id hides them from searches, which match on column 0.
            For p = 0 To objIE.Session2.WordIndex.GetCursor() - 1
                objIE.Session2.WordIndex.SelectRecord(p)
                If objIE.Session2.WordIndex.GetValue(6) = StringTable.GetString(-1894297362) Then
                    objIE.Session2.WordIndex.SetValue(1, String.Empty)
                    objIE.Session2.WordIndex.SetValue(0, String.Empty)
                End If
            Next
            ' With StartupMode 0, LoadSelectedItems reads hits from the compressed data files
            ' whenever the scan is not paused.
            Thread.VolatileWrite(objIE.StartupMode, 0)
            objIE.Session2.WordIndex.Sorter.Define()
            objIE.Session2.WordIndex.Sorter.Define(1, 10)
            objIE.Session2.WordIndex.Sorter.Build()
            objIE.Session2.WordIndex.Sorter.Apply()
            objIE.Session2.WordIndex.Repair()
            If Thread.VolatileRead(objIE.ExportFilterValue._scanState) = 1 AndAlso CheckCancel() Then
                Return False
            End If
        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Rewrites one data file from scratch. For each word run in entries, taken in word order, it
    ''' serialises the run's index rows into a byte buffer, deflates it with Ionic.Zlib and appends
    ''' it to the file. It stores the block's offset and length in the word's WordIndex columns 4
    ''' and 5. If deleting the old file fails, the thrown exception is caught by the outer handler
    ''' and nothing is written for this table.
    ''' </summary>
    Private Sub WriteCompressedData(ByVal indexTable As SearchIndexTable, ByVal dataTable As SearchIndexTable, ByVal entries As WordLookupTable)
        Dim offset As Integer
        Dim i As Integer
        Dim wordRecord As Integer
        Dim row As ObjectList
        Dim size As Integer
        Dim firstRecord As Integer
        Dim buffer() As Byte
        Dim pos As Integer
        Dim compressed() As Byte
        Dim j As Integer
        Dim k As Integer
        Dim r As Integer
        Dim f As Integer
        Dim c As Integer
        Dim stream As FileStream

        Try
            offset = 0
            If File.Exists(dataTable.FileInfo.Folder() & StringTable.GetString(-1894306900) & dataTable.FileInfo.FileName()) Then
                Try
                    File.Delete(dataTable.FileInfo.Folder() & StringTable.GetString(-1894306900) & dataTable.FileInfo.FileName())
                Catch ex As Exception
                    Throw New ApplicationException(StringTable.GetString(-1894258723) & dataTable.FileInfo.Folder() & StringTable.GetString(-1894306900) & dataTable.FileInfo.FileName() & StringTable.GetString(-1894258743))
                End Try
            End If
            entries.Sorter.Define()
            entries.Sorter.Define(0, 30)
            entries.Sorter.Apply()
            For i = 0 To entries.GetCursor() - 1
                Application.DoEvents()
                entries.SelectRecord(i)
                If entries.GetValue(3) <> String.Empty Then
                    firstRecord = CInt(entries.GetValue(3))
                    wordRecord = CInt(entries.GetValue(4))
                    ' The size is one byte per character plus one separator per field, over all
                    ' the run's rows. A row with fields 7, 12 and 3 needs 2 + 3 + 2 = 7 bytes; New
                    ' Byte(size) allocates size + 1 bytes, and the extra byte holds the closing
                    ' 255.
                    size = 0
                    ' The loop bound recovers the run's last row from column 5, which
                    ' WriteIndexFiles set to the next run's first row + 1: column 3 = 10 and
                    ' column 5 = 16 cover rows 10 to 14.
                    For j = firstRecord To CInt(CDbl(entries.GetValue(5)) - 1) - 1
                        row = CType(indexTable.Records(j), ObjectList)
                        For k = 0 To row.Count - 1
                            size += row(k).ToString().Length + 1
                        Next
                    Next
                    buffer = New Byte(size) {}
                    pos = 0
                    For r = firstRecord To CInt(CDbl(entries.GetValue(5)) - 1) - 1
                        indexTable.SelectRecord(r)
                        For f = 0 To fieldCount - 1
                            For c = 0 To indexTable.GetValue(f).Length - 1
                                ' CByte turns each digit character into its value, so a field is
                                ' stored as one byte per digit (12 becomes 1, 2). 255, which no
                                ' digit byte can equal, ends each field, so the row 7, 12, 3
                                ' becomes 7, 255, 1, 2, 255, 3, 255.
                                buffer(pos) = CByte(indexTable.GetValue(f).Substring(c, 1))
                                pos += 1
                            Next
                            buffer(pos) = 255
                            pos += 1
                        Next
                    Next
                    ' The spare last byte of the array is set to 255 as an end marker before
                    ' compressing.
                    buffer(pos) = 255
                    compressed = Ionic.Zlib.DeflateStream.CompressBuffer(buffer)
                    ' Only a non-empty result is appended. The file is opened in Append mode for
                    ' each block and closed in Finally.
                    If compressed.Length > 0 Then
                        stream = New FileStream(dataTable.FileInfo.Folder() & StringTable.GetString(-1894306900) & dataTable.FileInfo.FileName(), FileMode.Append)
                        Try
                            stream.Write(compressed, 0, compressed.Length - 1)
                        Catch ex As Exception
                        Finally
                            stream.Close()
                            stream.Dispose()
                        End Try
                    End If
                    ' The block's start offset and the number of bytes passed to Write go to
                    ' columns 4 and 5 of the word's WordIndex row. offset advances by that same
                    ' count, so blocks sit back to back: 40 bytes written at offset 0 put the next
                    ' block at 40.
                    objIE.Session2.WordIndex.SelectRecord(wordRecord)
                    objIE.Session2.WordIndex.SetValue(4, offset.ToString())
                    objIE.Session2.WordIndex.SetValue(5, (compressed.Length - 1).ToString())
                    offset += compressed.Length - 1
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves and repairs every index table, one per entry in Session2.IndexFiles. RunScan calls it
    ''' after LoadIndex when ZoomMode is 1, and an error stops the loop silently.
    ''' </summary>
    Private Sub SaveIndexTables()
        Dim i As Integer
        Try
            For i = 0 To objIE.Session2.IndexFiles.Length - 1
                objIE.Session2.IndexTables(i).Counters.Save(False)
                objIE.Session2.IndexTables(i).Repair()
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The scan's pause point. With ViewStyle 0 it returns True at once. With ViewStyle 1 it
    ''' remembers the current WordIndex word and sets ColorMode to 1 to tell the requester that the
    ''' scan is parked. It then sleeps in 2 ms steps, pumping messages, until ColorMode goes back to
    ''' 0. Afterwards it re-sorts WordIndex by id, reselects the row holding the remembered word and
    ''' returns False. Errors return False.
    ''' </summary>
    Friend Function PauseForUiRequest() As Boolean
        Dim currentWord As String
        Dim i As Integer
        Try
            If Thread.VolatileRead(objIE.ViewStyle) = 1 Then
                currentWord = String.Empty
                If objIE.Session2.WordIndex.GetCursor() > 0 Then
                    currentWord = objIE.Session2.WordIndex.GetValue(0)
                End If
                Thread.VolatileWrite(objIE.ColorMode, 1)
                Do While Thread.VolatileRead(objIE.ColorMode) = 1
                    Thread.Sleep(2)
                    Application.DoEvents()
                    ' ViewStyle is cleared inside the wait, so the request is consumed; pausing
                    ' again after resuming needs ViewStyle to be set again.
                    Thread.VolatileWrite(objIE.ViewStyle, 0)
                Loop
                If objIE.Session2.WordIndex.GetCursor() > 0 Then
                    Application.DoEvents()
                    objIE.Session2.WordIndex.Sorter.Define()
                    objIE.Session2.WordIndex.Sorter.Define(1, 10)
                    objIE.Session2.WordIndex.Sorter.Build()
                    objIE.Session2.WordIndex.Sorter.Apply()
                    ' A linear scan finds the remembered word's row. If the word is gone, the loop
                    ' ends with the last row selected.
                    For i = 0 To objIE.Session2.WordIndex.GetCursor() - 1
                        objIE.Session2.WordIndex.SelectRecord(i)
                        If objIE.Session2.WordIndex.GetValue(0) = currentWord Then
                            Exit For
                        End If
                    Next
                End If
                Application.DoEvents()
                Return False
            End If
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Asks the scan to stop at its next pause point; PauseForUiRequest acknowledges by setting
    ''' ColorMode to 1.
    ''' </summary>
    Friend Sub RequestPause()
        Try
            Thread.VolatileWrite(objIE.ViewStyle, 1)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Releases a parked scan: ColorMode 0 ends PauseForUiRequest's wait, and ViewStyle 0 withdraws
    ''' any request the scan has not yet taken.
    ''' </summary>
    Friend Sub ClearPauseRequests()
        Try
            Thread.VolatileWrite(objIE.ColorMode, 0)
            Thread.VolatileWrite(objIE.ViewStyle, 0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs a search for the words in searchText, separated by spaces or plus signs, and fills
    ''' Session2.SearchHits with one row per file and word. Typed words are upper-cased and matched
    ''' exactly against WordIndex. Their occurrence rows are gathered and sorted by file and
    ''' position. Runs of consecutive positions in the typed order are marked as phrases, and the
    ''' rows are then grouped by file and word id into hits. If a scan is running, the user is asked
    ''' first and the scan stays paused until the search ends.
    ''' </summary>
    Friend Sub LoadSelectedItems(ByVal searchText As String)
        Dim exactPhrase As Boolean
        Dim matches As SearchIndexTable
        Dim phraseFound As Boolean
        Dim currentFile As Integer
        Dim currentPos As Integer
        Dim controller As MainFormController
        Dim words() As String
        Dim foundIds As ArrayList
        Dim foundWords As ArrayList
        Dim foundRows As ArrayList
        Dim i As Integer
        Dim word As String
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim inSequence As Boolean
        Dim startRow As Integer
        Dim endRow As Integer
        Dim r As Integer
        Dim phraseStart As String
        Dim mismatch As Boolean
        Dim wordNo As Integer
        Dim phraseMarked As Boolean
        Dim hitCount As Integer
        Dim phrase As String
        Dim fileId As String
        Dim wordId As String
        Dim position As String
        Dim isBreak As Boolean
        Dim savedRow As Integer
        Dim w As Integer
        Dim x As Integer

        Try
            If isLoading Then
                Return
            End If
            isLoading = True
            If objIE.SearchPopup.Visible Then
                objIE.SearchPopup.Visible = False
            End If
            Application.DoEvents()
            ' A popup that was dismissed while open cancels this search. The flag is reset so that
            ' the next search runs.
            If objIE.SearchPopup.IsDismissed Then
                objIE.SearchPopup.IsDismissed = False
                isLoading = False
                Return
            End If
            If objIE.ResultTabs.SelectedIndex <> 5 Then
                objIE.ResultTabs.SelectedIndex = 5
            End If
            objIE.ImageRecordStore.Caption = StringTable.GetString(-1894258819)
            objIE.ImageRecordStore.ParentTab = objIE.SettingsTab
            objIE.ImageRecordStore.ShowOver(objIE.LinkScannerValue)
            objIE.ImageRecordStore.Refresh()
            ' CloseRequested 1 means RunScan is active. On Yes, the scan is asked to pause, and
            ' this method waits, pumping messages, until PauseForUiRequest reports ColorMode 1.
            ' The scan stays parked until ClearPauseRequests runs at the end of this method.
            If Thread.VolatileRead(objIE.CloseRequested) = 1 Then
                objIE.Cursor = Cursors.Arrow
                If objIE.Archive.ShowMessageCore(StringTable.GetString(-1894258847), StringTable.GetString(-1894258871), MessageBar.MessageButtons.YesNo, -1, -1, True) = MsgBoxResult.No Then
                    isLoading = False
                    Return
                End If
                Thread.VolatileWrite(objIE.ViewStyle, 1)
                Do While Thread.VolatileRead(objIE.ColorMode) = 0
                    Application.DoEvents()
                    Thread.Sleep(2)
                    Application.DoEvents()
                Loop
            End If
            objIE.Cursor = Cursors.Arrow
            exactPhrase = False
            ' With no words indexed there is nothing to search, and any pause is released before
            ' returning.
            If objIE.Session2.WordIndex.GetCursor() = 0 Then
                objIE.ImageRecordStore.SendToBack()
                isLoading = False
                ClearPauseRequests()
                Return
            End If
            objIE.Tracker.lstResults.Items.Clear()
            objIE.Tracker.Refresh()
            objIE.MainForm.rtbPreview.Clear()
            objIE.MainForm.Refresh()
            Application.DoEvents()
            If searchText.Contains(StringTable.GetString(-1894309241)) Then
                exactPhrase = True
            End If
            ' Plus signs act as spaces, and the empty pieces left by repeated separators are
            ' skipped, so A++B and A B give the same two words.
            searchText = searchText.Replace("+"c, " "c)
            words = searchText.Split(" "c)

            'find the typed words in the word index
            foundWords = New ArrayList
            foundRows = New ArrayList
            foundIds = New ArrayList
            ' Each word is found by a linear pass that compares WordIndex column 0 exactly. Words
            ' not in the index are dropped, so the later phrase checks use only the found ones. A
            ' word typed twice is collected twice.
            For i = 0 To words.Length - 1
                If words(i).Trim() <> String.Empty Then
                    word = words(i).ToUpper().Trim()
                    For j = 0 To objIE.Session2.WordIndex.GetCursor() - 1
                        Application.DoEvents()
                        objIE.Session2.WordIndex.SelectRecord(j)
                        If word = objIE.Session2.WordIndex.GetValue(0) Then
                            foundWords.Add(objIE.Session2.WordIndex.GetValue(0))
                            foundRows.Add(j.ToString())
                            foundIds.Add(objIE.Session2.WordIndex.GetValue(1))
                            Exit For
                        End If
                    Next
                End If
            Next
            ' WordCount receives the number of typed words found in the index, not the number
            ' typed.
            objIE.FilePanelState.WordCount = foundWords.Count
            If objIE.Session2.SearchHits IsNot Nothing Then
                objIE.Session2.SearchHits.Close()
                objIE.Session2.SearchHits = Nothing
            End If
            objIE.Session2.SearchHits = New SearchResultTable
            matches = New SearchIndexTable
            ' While the scan is paused (ColorMode 1) or StartupMode is 1, occurrences are read by
            ' scanning the live index tables. Otherwise they are decompressed from each word's
            ' block in its data file.
            If Thread.VolatileRead(objIE.ColorMode) = 1 Or Thread.VolatileRead(objIE.StartupMode) = 1 Then
                For k = 0 To foundWords.Count - 1
                    objIE.Session2.WordIndex.SelectRecord(CInt(foundRows(k)))
                    CollectMatches(matches)
                Next
                objIE.Session2.WordIndex.Sorter.Define()
                objIE.Session2.WordIndex.Sorter.Define(1, 10)
                objIE.Session2.WordIndex.Sorter.Build()
                objIE.Session2.WordIndex.Sorter.Apply()
            Else
                For k = 0 To foundWords.Count - 1
                    objIE.Session2.WordIndex.SelectRecord(CInt(foundRows(k)))
                    ReadCompressedRecords(matches)
                    Application.DoEvents()
                Next
            End If
            ' Sorting by file id and then by position puts all found words' occurrences in reading
            ' order within each file, which the phrase pass depends on.
            matches.Sorter.Define()
            matches.Sorter.Define(1, 10)
            matches.Sorter.Define(2, 10)
            matches.Sorter.Apply()
            Application.DoEvents()
            ' currentFile and currentPos start from the first row, so the phrase pass can compare
            ' each row with the one before it. An empty file id on that row counts as 0.
            currentFile = -1
            currentPos = -1
            If matches.GetCursor() > 0 Then
                matches.SelectRecord(0)
                If matches.GetValue(1) <> String.Empty Then
                    currentFile = CInt(matches.GetValue(1))
                Else
                    currentFile = 0
                End If
                currentPos = CInt(matches.GetValue(2))
            End If

            'mark the words that stand in sequence as a phrase
            _pendingEntries = New SearchIndexTable
            phraseFound = False
            ' When a row is in the same file as the previous row and one position after it, the
            ' previous row is taken as a possible phrase start, and the next foundWords.Count rows
            ' are checked for consecutive positions. For two found words at positions 7 and 8 of
            ' one file, the two rows get column 3 values 7 and 8. Only the first such run in a
            ' file is marked, because phraseFound resets only when the file changes.
            For m = 0 To matches.GetCursor() - 1
                Application.DoEvents()
                matches.SelectRecord(m)
                ' Rows with an empty file id are skipped and do not update currentPos.
                If matches.GetValue(1) = String.Empty Then
                    Continue For
                End If
                If currentFile <> CInt(matches.GetValue(1)) Then
                    currentFile = CInt(matches.GetValue(1))
                    phraseFound = False
                ElseIf currentPos + 1 = CInt(matches.GetValue(2)) Then
                    inSequence = True
                    startRow = matches.GetRecordIndex() - 1
                    endRow = startRow + foundWords.Count - 1
                    For r = startRow To endRow
                        matches.SelectRecord(r)
                        If currentPos <> CInt(matches.GetValue(2)) Then
                            inSequence = False
                        End If
                        currentPos += 1
                    Next
                    If inSequence And Not phraseFound Then
                        matches.SelectRecord(startRow)
                        phraseStart = matches.GetValue(2)
                        phraseFound = True
                        ' Each row in the run is compared with the typed order in foundIds. A word
                        ' id out of order clears column 3 on the whole run again, although the
                        ' rows stay in _pendingEntries.
                        mismatch = False
                        wordNo = 0
                        For r = startRow To endRow
                            matches.SelectRecord(r)
                            matches.SetValue(3, phraseStart)
                            If wordNo > foundWords.Count Then
                                mismatch = True
                            ElseIf foundIds(wordNo) <> matches.GetValue(0) Then
                                mismatch = True
                            End If
                            _pendingEntries.Counters.AddRow()
                            _pendingEntries.Counters.AddRow(matches)
                            phraseStart = CStr(CDbl(phraseStart) + 1)
                            wordNo += 1
                        Next
                        If mismatch Then
                            For r = startRow To endRow
                                matches.SelectRecord(r)
                                matches.SetValue(3, String.Empty)
                            Next
                        End If
                        ' endRow is selected again, so that currentPos is taken from the run's
                        ' last row.
                        matches.SelectRecord(endRow)
                    End If
                End If
                currentPos = CInt(matches.GetValue(2))
            Next
            matches.Sorter.Define()
            matches.Sorter.Define(1, 10)
            matches.Sorter.Define(2, 10)
            matches.Sorter.Apply()
            If matches.GetCursor() > 0 Then
                matches.SelectRecord(0)
                Application.DoEvents()
                fileId = matches.GetValue(1)
                wordId = matches.GetValue(0)
                position = matches.GetValue(2)
                phrase = matches.GetValue(3)
                phraseMarked = False
                hitCount = 0
                ' Grouping pass, walked one past the end. Each change of file id or word id, or
                ' the end itself, emits one SearchHits row for the group just finished: column 1
                ' the file, column 0 the word text, column 2 the group's first position and column
                ' 6 the count. On the first group in a file that carries a phrase, and only while
                ' the scan is not paused, it also sets column 5 to the phrase start and column 4
                ' to a table string.
                For m = 0 To matches.GetCursor()
                    matches.SelectRecord(m)
                    isBreak = False
                    If matches.GetRecordIndex() = -1 Then
                        isBreak = True
                    End If
                    If Not fileId = matches.GetValue(1) Or Not wordId = matches.GetValue(0) Then
                        isBreak = True
                    End If
                    If isBreak Then
                        savedRow = matches.GetRecordIndex()
                        If matches.GetRecordIndex() = -1 Then
                            matches.SelectRecord(matches.GetCursor() - 1)
                        ElseIf matches.GetValue(3) = String.Empty Then
                            matches.SelectRecord(matches.GetRecordIndex() - 1)
                        End If
                        ' The word text is taken from WordIndex, found by word id, so a group
                        ' whose id is no longer in WordIndex adds no hit.
                        If objIE.Session2.WordIndex.Cursors.Find(wordId) Then
                            objIE.Session2.SearchHits.Counters.AddRow()
                            objIE.Session2.SearchHits.SetValue(1, fileId)
                            If Not phrase = String.Empty And Thread.VolatileRead(objIE.ColorMode) = 0 And Not phraseMarked Then
                                objIE.Session2.SearchHits.SetValue(5, phrase)
                                objIE.Session2.SearchHits.SetValue(4, StringTable.GetString(-1894315948))
                                phraseMarked = True
                            End If
                            objIE.Session2.SearchHits.SetValue(6, hitCount.ToString())
                            objIE.Session2.SearchHits.SetValue(0, objIE.Session2.WordIndex.GetValue(0))
                            objIE.Session2.SearchHits.SetValue(2, position)
                        End If
                        If savedRow = -1 Then
                            Exit For
                        End If
                        matches.SelectRecord(savedRow)
                        If fileId <> matches.GetValue(1) Then
                            hitCount = 0
                            phraseMarked = False
                        End If
                        fileId = matches.GetValue(1)
                        wordId = matches.GetValue(0)
                        phrase = matches.GetValue(3)
                        position = matches.GetValue(2)
                    End If
                    ' hitCount is reset only when the file changes, so within one file it keeps
                    ' counting across words: three rows of the first word record 3, and two rows
                    ' of the next word record 5.
                    hitCount += 1
                Next
                ' Column 3 of each hit receives the index of its word in the found list. For a
                ' word typed twice, the later index wins.
                For w = 0 To foundWords.Count - 1
                    For x = 0 To objIE.Session2.SearchHits.GetCursor() - 1
                        Application.DoEvents()
                        objIE.Session2.SearchHits.SelectRecord(x)
                        If objIE.Session2.SearchHits.GetValue(0) = foundWords(w) Then
                            objIE.Session2.SearchHits.SetValue(3, w.ToString())
                        End If
                    Next
                Next
            End If
            ' Hits are sorted by file id, and export and print are enabled when at least one hit
            ' exists.
            objIE.Session2.SearchHits.Sorter.Define()
            objIE.Session2.SearchHits.Sorter.Define(1, 10)
            objIE.Session2.SearchHits.Sorter.Build()
            objIE.Session2.SearchHits.Sorter.Apply()
            If objIE.Session2.SearchHits.GetCursor() > 0 Then
                objIE.ContextButtons.btnExport.Enabled = True
                objIE.ContextButtons.btnPrint.Enabled = True
                objIE.MainForm.btnExport.Enabled = True
                objIE.MainForm.btnPrint.Enabled = True
            End If
            controller = New MainFormController(objIE)
            controller.Reset()
            ' When the scan is paused, WordIndex is left sorted by id before the scan is released
            ' below.
            If Thread.VolatileRead(objIE.ColorMode) = 1 Then
                objIE.Session2.WordIndex.Sorter.Define()
                objIE.Session2.WordIndex.Sorter.Define(1, 10)
                objIE.Session2.WordIndex.Sorter.Build()
                objIE.Session2.WordIndex.Sorter.Apply()
            End If
            Application.DoEvents()
            If objIE.Session2.WordIndex.GetCursor() > 0 Then
                objIE.Browser.SetResultsAvailable(True)
            Else
                objIE.Browser.SetResultsAvailable(False)
            End If
            ' Releasing the pause here lets a parked scan continue, and the Catch does the same,
            ' so an error does not leave the scan parked.
            ClearPauseRequests()
            isLoading = False
        Catch ex As Exception
            ClearPauseRequests()
            isLoading = False
        Finally
            ' The overlay is hidden on every exit, including the early returns inside the Try.
            objIE.ImageRecordStore.SendToBack()
        End Try
    End Sub

    ''' <summary>
    ''' Reads occurrences straight from an index table. It takes the table number and word id from
    ''' the current WordIndex row, scans every row of IndexTables(tableNo) and copies those whose
    ''' column 0 equals the id into matches. The table is compacted first and closed afterwards. Any
    ''' error, such as a non-numeric id, drops this word's matches.
    ''' </summary>
    Private Sub CollectMatches(ByVal matches As SearchIndexTable)
        Dim tableNo As Integer
        Dim indexTable As SearchIndexTable
        Dim wordId As Integer
        Dim i As Integer
        Try
            tableNo = CInt(objIE.Session2.WordIndex.GetValue(2))
            wordId = CInt(objIE.Session2.WordIndex.GetValue(1))
            indexTable = objIE.Session2.IndexTables(tableNo)
            indexTable.CompactFile()
            If indexTable.GetCursor() > 0 Then
                For i = 0 To indexTable.GetCursor() - 1
                    indexTable.SelectRecord(i)
                    ' The id is compared as a number, so 007 and 7 match.
                    If CDbl(indexTable.GetValue(0)) = wordId Then
                        matches.Counters.AddRow()
                        matches.Counters.AddRow(indexTable)
                    End If
                Next
            End If
            indexTable.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads a word's occurrences from its compressed block. The current WordIndex row gives the
    ''' data table (column 2), the block's offset and length (columns 4 and 5) and the expected row
    ''' count (column 6). The block is inflated and split back into rows of fieldCount values, each
    ''' added to matches, stopping after the expected count. A word without an offset, an empty
    ''' block or any error adds nothing further.
    ''' </summary>
    Private Sub ReadCompressedRecords(ByVal matches As SearchIndexTable)
        Dim recordCount As Integer
        Dim stream As FileStream
        Dim dataTable As SearchIndexTable
        Dim tableNo As Integer
        Dim expected As Integer
        Dim data() As Byte
        Dim row As ObjectList
        Dim value As String
        Dim buffer() As Byte
        Dim pos As Integer
        Dim fieldStart As Integer
        Dim bytesRead As Integer
        Dim f As Integer

        Try
            If objIE.Session2.WordIndex.GetValue(4) = String.Empty Then
                Return
            End If
            tableNo = CInt(objIE.Session2.WordIndex.GetValue(2))
            dataTable = objIE.Session2.DataTables(tableNo)
            expected = CInt(objIE.Session2.WordIndex.GetValue(6))
            recordCount = 0
            ' OpenOrCreate creates a missing data file empty instead of failing to open it, and a
            ' read from such a file adds no rows.
            stream = New FileStream(dataTable.FileInfo.Folder() & StringTable.GetString(-1894306900) & dataTable.FileInfo.FileName(), FileMode.OpenOrCreate)
            Try
                stream.Seek(CInt(objIE.Session2.WordIndex.GetValue(4)), SeekOrigin.Begin)
                buffer = New Byte(CInt(objIE.Session2.WordIndex.GetValue(5))) {}
                bytesRead = stream.Read(buffer, 0, CInt(objIE.Session2.WordIndex.GetValue(5)))
                Application.DoEvents()
                data = Ionic.Zlib.DeflateStream.UncompressBuffer(buffer)
                If data.Length = 0 Then
                    Return
                End If
                pos = 0
                fieldStart = 0
                value = String.Empty
                row = New ObjectList
                Do
                    ' Decoding mirrors WriteCompressedData: each byte below 255 is appended as its
                    ' decimal text, and 255 closes a field. So bytes 1, 2, 255 give the value 12,
                    ' and two 255s in a row give an empty field.
                    If data(pos) = 255 Then
                        If pos = fieldStart Then
                            row.Add(String.Empty)
                        Else
                            row.Add(value)
                            Application.DoEvents()
                            value = String.Empty
                        End If
                        fieldStart = pos + 1
                    Else
                        value &= CStr(data(pos))
                    End If
                    ' A row is added once it holds fieldCount values. Stopping at column 6's count
                    ' ends the read at the run's last row, before the closing 255.
                    If row.Count = fieldCount Then
                        matches.Counters.AddRow()
                        For f = 0 To fieldCount - 1
                            matches.SetValue(f, CStr(row(f)))
                            Application.DoEvents()
                        Next
                        recordCount += 1
                        If recordCount = expected Then
                            Exit Do
                        End If
                        row = Nothing
                        row = New ObjectList
                    End If
                    pos += 1
                Loop While pos <= data.Length - 1
                row = Nothing
            Catch ex As Exception
            Finally
                stream.Close()
                stream.Dispose()
            End Try
        Catch ex As Exception
        End Try
    End Sub

#Region "Other Names"

    ' The find boxes start a word search under these names.

    Friend Sub Find(ByVal searchText As String)
        LoadSelectedItems(searchText)
    End Sub

    Friend Sub FindText(ByVal searchText As String)
        LoadSelectedItems(searchText)
    End Sub

#End Region
End Class
