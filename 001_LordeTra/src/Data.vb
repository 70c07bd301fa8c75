' Keeps a table's records list editable in place. RowEditor appends, inserts, clears, compacts,
' backs up and restores records, and copies same-named columns in from another table; FileExporter
' writes the records through GZip to a file; TableLayout holds the column name lists. All of them
' work on one shared Table. Every append, insert and removal changes its Records list and the
' parallel Modified2 list together, so the two stay the same length, and then sets Cursor to the
' new record count. Most operations first ask Schema.IsDataAvailable and return False when it
' refuses. Deleting takes two steps: ClearCurrentRow leaves a Nothing in Records, and
' RemoveDeletedRows later drops those entries.
Option Explicit On 

Imports System.IO
Imports System.IO.Compression
Imports System.Text

#Region "This Is the object model."

''' <summary>
''' Edits the records of the Table given to the constructor. Backup and BackupCount hold one saved
''' record, and the index it came from, between BackupRows and RestoreRows.
''' </summary>
Public NotInheritable Class RowEditor
    Private _document As Table
    Friend Backup As ObjectList
    Friend BackupCount As Integer
    ''' <summary>
    ''' BackupCount starts at 0, so it means something only after BackupRows has run; RestoreRows
    ''' refuses while Backup is Nothing.
    ''' </summary>
    Friend Sub New(ByVal document As Table)
        BackupCount = 0
        _document = document
    End Sub

#Region "Methods for changing data."

    ''**********************************************
    ''* Name: AppendRowFromCurrent
    ''* add a new record at the END of the records list
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function AppendRowFromCurrent() As Boolean
        ' Builds a record of the schema's defaults, one field per header, appends it at the end
        ' and selects it with SelectRecord. No value is taken from the current record.
        Dim i As Integer
        Try
            ' The function name holds the result: it stays True unless the availability check or
            ' the Catch below sets False.
            AppendRowFromCurrent = True           'Set success flag.
            '
            If Not (_document.Schema.IsDataAvailable("AddLink", False)) Then
                AppendRowFromCurrent = False : Exit Function
            End If
            'Appends a record of default values at END of records list.
            '
            _document.Pending = New ObjectList
            '
            For i = 0 To _document.Schema.Layout.Headers.Count - 1
                ' A default whose text is empty is stored as String.Empty, so each field holds
                ' either a non-empty default or an empty string. For defaults "A", "" and 5 the
                ' new record is A, an empty string, 5.
                If _document.Schema.DefaultRecord.Fields(i).ToString <> String.Empty Then
                    _document.Pending.Add(_document.Schema.DefaultRecord.Fields(i))
                Else
                    _document.Pending.Add(String.Empty)
                End If
            Next
            '
            _document.Records.Add(_document.Pending)
            ' Modified2 gets a matching Nothing so that index i names the same record in both
            ' lists.
            _document.Modified2.Add(Nothing)
            ' Cursor follows the record count. With 4 records before, the new record is index 4,
            ' Cursor becomes 5 and SelectRecord(4) makes it current.
            _document.Cursor = _document.Records.Count
            _document.SelectRecord(_document.Records.Count - 1)
            ' Like the other insert and remove methods here, it ends by clearing the storage dirty
            ' flag and marking the index count current.
            _document.Storage.IsDirty = False
            _document.Cursors.IsIndexCountCurrent = True
            '
        Catch ex As Exception

            ' With ReportErrors off, the exception is stored for the caller to read through
            ' GetLastException; with it on, ErrorLogger shows it. Either way the result is False.
            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function


    ''' <summary>Set off while a batch of rows is added; nothing is saved on its own meanwhile.</summary>
    Friend AutoSave As Boolean = True

    Public Sub SetAutoSave(ByVal value As Boolean)
        AutoSave = value
    End Sub

    ''' <summary>
    ''' SetListInSync and SetActive both set the same AutoSave flag as SetAutoSave.
    ''' </summary>
    Public Sub SetListInSync(ByVal value As Boolean)
        SetAutoSave(value)
    End Sub

    Public Sub SetActive(ByVal value As Boolean)
        SetAutoSave(value)
    End Sub

    ' Other names of AppendRowFromCurrent (a new record of defaults at the end, selected) and of
    ' CopyMatchingColumns (fill it from another table's current record).

    Public Function AddRow() As Boolean
        Return AppendRowFromCurrent()
    End Function

    ''' <summary>
    ''' InsertRow without arguments appends at the end, like AddRow; only InsertRow(Boolean) inserts
    ''' at the current position.
    ''' </summary>
    Public Function InsertRow() As Boolean
        Return AppendRowFromCurrent()
    End Function

    Public Function InsertRow(ByVal source As Table) As Boolean
        Return CopyMatchingColumns(source)
    End Function

    Public Function AddRow(ByVal source As Table) As Boolean
        Return CopyMatchingColumns(source)
    End Function

    Public Function AddNew() As Boolean
        Return AppendRowFromCurrent()
    End Function

    Public Function AddNew(ByVal source As Table) As Boolean
        Return CopyMatchingColumns(source)
    End Function

    Public Function AddRecord() As Boolean
        Return AppendRowFromCurrent()
    End Function

    Public Function Add(ByVal source As Table) As Boolean
        Return CopyMatchingColumns(source)
    End Function

    Public Function CopyRecord(ByVal source As Table) As Boolean
        Return CopyMatchingColumns(source)
    End Function

    Public Function CopyFrom(ByVal source As Table) As Boolean
        Return CopyMatchingColumns(source)
    End Function

    Public Function AddItem() As Boolean
        Return AppendRowFromCurrent()
    End Function

    Public Function Accumulate() As Boolean
        Return AppendRowFromCurrent()
    End Function

    Public Function Accumulate(ByVal source As Table) As Boolean
        Return CopyMatchingColumns(source)
    End Function

    Public Function Clear() As Boolean
        ' Clear with no argument appends a default record; Clear(Boolean) further down empties the
        ' whole list instead.
        Return AppendRowFromCurrent()
    End Function

    ' Other names of ClearCurrentRow (mark the current record deleted) and RemoveDeletedRows
    ' (drop the marked records and count the records again, also after Records was replaced or
    ' records were changed).

    Public Function RemoveSelected() As Boolean
        Return ClearCurrentRow()
    End Function

    Public Function Refresh() As Boolean
        Return RemoveDeletedRows()
    End Function

    Public Function DeleteCurrent() As Boolean
        Return ClearCurrentRow()
    End Function

    Public Function Apply() As Boolean
        Return RemoveDeletedRows()
    End Function

    Public Function Compact() As Boolean
        Return RemoveDeletedRows()
    End Function

    ''' <summary>
    ''' Flush() compacts away the cleared records, while Flush(Boolean) further down empties the
    ''' list.
    ''' </summary>
    Public Function Flush() As Boolean
        Return RemoveDeletedRows()
    End Function

    Public Function Save(Optional ByVal resetBuffers As Boolean = False) As Boolean
        Return RemoveDeletedRows()
    End Function

    Public Function Commit(Optional ByVal resetBuffers As Boolean = False) As Boolean
        Return RemoveDeletedRows()
    End Function

#End Region 'These methods change data.

#Region "Methods for inserting and deleting records."

    ''**********************************************
    ''* Name: AppendRowFromCurrentUnselected
    ''* adds new record at END of records list
    ''* and selects it through the alternate index.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function AppendRowFromCurrentUnselected() As Boolean
        ' Same steps as AppendRowFromCurrent, except that the new last record is selected with
        ' SelectAltRecord instead of SelectRecord.
        Dim i As Integer
        Try
            AppendRowFromCurrentUnselected = True
            '
            If Not (_document.Schema.IsDataAvailable("AddLink", False)) Then
                AppendRowFromCurrentUnselected = False : Exit Function
            End If
            '
            _document.Pending = New ObjectList
            '
            For i = 0 To _document.Schema.Layout.Headers.Count - 1
                If _document.Schema.DefaultRecord.Fields(i).ToString <> String.Empty Then
                    _document.Pending.Add(_document.Schema.DefaultRecord.Fields(i))
                Else
                    _document.Pending.Add(String.Empty)
                End If
            Next
            '
            _document.Records.Add(_document.Pending)
            _document.Modified2.Add(Nothing)
            _document.Cursor = _document.Records.Count
            _document.SelectAltRecord(_document.Records.Count - 1)
            _document.Storage.IsDirty = False
            _document.Cursors.IsIndexCountCurrent = True
            '
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function

    ''**********************************************
    ''* Name: ClearCurrentRow
    ''* Clears the current record of the records list.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function ClearCurrentRow() As Boolean
        ' Deletes only logically. The current slot in Records becomes Nothing and Modified2 keeps
        ' its entry, so counts and indexes stay the same until RemoveDeletedRows drops the Nothing
        ' entries.
        Try
            ClearCurrentRow = True           'Set success flag.
            '
            If Not (_document.Schema.IsDataAvailable("Clear Links", True)) Then
                ClearCurrentRow = False : Exit Function
            End If
            '
            If _document.RecordIndex > -1 Then
                _document.Records(_document.RecordIndex) = Nothing
            End If
            '
            _document.Schema.IsBOF = True
            _document.Schema.IsEOF = True
            _document.Storage.IsDirty = False
            _document.Cursors.IsIndexCountCurrent = True
            _document.Cursor = _document.Records.Count
            '
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function

    ''**********************************************
    ''* Name: InsertRow
    ''* Inserts a record at the current position of the records list,
    ''* either a copy of the current record or default values.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function InsertRow(ByVal copyCurrent As Boolean) As Boolean
        ' Inserts a new record before the current one and makes the new record current, taking its
        ' fields either from the current record or from the defaults.
        Dim newRow As ObjectList
        Dim j As Integer
        Try
            InsertRow = True
            If Not (_document.Schema.IsDataAvailable("Insert Record", True)) Then
                InsertRow = False : Exit Function
            End If
            ' Inserts record at the current position (logical prior row).
            '
            If _document.Records.Count = 0 Then
                Throw New InvalidOperationException("Insert Record: " & "Not Valid on an Empty Galleries Names Information or a Deleted Row.")
            End If

            ' Both sides are evaluated because Or does not short-circuit. The position must be
            ' from 0 to GetCursor() - 1.
            If _document.RecordIndex < 0 Or _document.RecordIndex >= _document.GetCursor() Then
                ' This error should NEVER occur.
                Throw New InvalidOperationException("Insert Record: " & "Invalid position in LINKs list. " & "Close the program and re-open the program and " & "try the operation again. If this error occurs again, report " & "it by e-mail " & "specifying ALL steps needed to reproduce the error.")
            End If
            '
            newRow = New ObjectList
            ' Each field comes from Values, the current record, when copyCurrent is True.
            ' Otherwise it comes from the defaults, with the same empty-string rule as
            ' AppendRowFromCurrent.
            For j = 0 To _document.Schema.Layout.Headers.Count - 1
                If copyCurrent Then
                    newRow.Add(_document.Values(j))
                ElseIf _document.Schema.DefaultRecord.Fields(j).ToString <> String.Empty Then
                    newRow.Add(_document.Schema.DefaultRecord.Fields(j))
                Else
                    newRow.Add(String.Empty)
                End If
            Next
            ' Insert moves the current record and all records after it down by one. With
            ' RecordIndex 2 in five records, the new row becomes index 2, the old record 2 moves
            ' to 3, and Cursor becomes 6.
            _document.Records.Insert(_document.RecordIndex, newRow)
            ' Modified2 gets its Nothing at the same index so that entries stay matched to their
            ' records after the shift.
            _document.Modified2.Insert(_document.RecordIndex, Nothing)
            _document.Cursor = _document.Records.Count
            '
            _document.Values = CType(_document.Records(_document.RecordIndex), ObjectList)
            _document.Schema.IsEOF = True
            _document.Storage.IsDirty = False
            _document.Cursors.IsIndexCountCurrent = True
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function

    ''**********************************************
    ''* Name: RemoveLastRow
    ''* Removes the last record from the records list.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function RemoveLastRow() As Boolean
        ' Removes the last record, whichever record is current.
        Try
            RemoveLastRow = True           'Set success flag.
            '
            If Not (_document.Schema.IsDataAvailable("Delete Record", False)) Then
                RemoveLastRow = False : Exit Function
            End If
            '
            _document.Records.RemoveAt(_document.Records.Count - 1)
            ' The last Modified2 entry goes with it so the two lists keep equal length.
            _document.Modified2.RemoveAt(_document.Modified2.Count - 1)
            _document.Cursor = _document.Records.Count
            ' RecordIndex is moved back only when it pointed at the removed record.
            If _document.RecordIndex >= _document.Records.Count Then
                ' With 3 records and RecordIndex 2, the count drops to 2 and RecordIndex moves to
                ' 1; with RecordIndex 0 nothing moves. When the last record is gone, RecordIndex
                ' becomes -1 and Values is left as it was.
                _document.RecordIndex = _document.Records.Count - 1
                If _document.RecordIndex > -1 Then _document.Values = CType(_document.Records(_document.RecordIndex), ObjectList)
            End If
            _document.Storage.IsDirty = False
            _document.Cursors.IsIndexCountCurrent = True
            '
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function

    ''**********************************************
    ''* Name: RemoveDeletedRows
    ''* Rebuilds the records list without the
    ''* records that were cleared.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function RemoveDeletedRows() As Boolean
        ' Compacts the records list by copying every non-Nothing record, in order, into a new list
        ' that then replaces Records.
        Dim i As Integer
        Try
            RemoveDeletedRows = True
            '
            ' Reset some needed variables:
            _document.Schema.IsBOF = False
            _document.Schema.IsEOF = False
            If Not (_document.Schema.IsDataAvailable(StringTable.GetString(-1894283880), False)) Then
                RemoveDeletedRows = False : Exit Function
            End If
            '
            _document.Indexes = New ObjectList
            _document.DeletedRows = New ObjectList
            ' Example: Records A, Nothing, C becomes A, C, and Modified2 becomes two Nothing
            ' entries. Earlier Modified2 entries are not carried over.
            For i = 0 To _document.Records.Count - 1
                If _document.Records(i) IsNot Nothing Then
                    _document.Indexes.Add(_document.Records(i))
                    _document.DeletedRows.Add(Nothing)
                End If
            Next
            _document.Records = _document.Indexes
            _document.Modified2 = _document.DeletedRows
            ' RecordIndex and Values are left as they were.
            _document.Cursor = _document.Records.Count
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function

    ''**********************************************
    ''* Name: BackupRows
    ''* Keeps a copy of the current record.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function BackupRows() As Boolean
        ' Saves one record. The current index goes to BackupCount and each header's value from
        ' Values goes to Backup, replacing any earlier backup.
        Dim i As Integer
        Try
            BackupRows = True
            If Not (_document.Schema.IsDataAvailable(StringTable.GetString(-1894283902), False)) Then
                BackupRows = False : Exit Function
            End If
            BackupCount = _document.GetRecordIndex()
            Backup = New ObjectList
            For i = 0 To _document.Schema.Layout.Headers.Count - 1
                Backup.Add(_document.Values(i))
            Next
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function

    ''**********************************************
    ''* Name: RestoreRows
    ''* Writes the kept copy back into its record.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function RestoreRows() As Boolean
        ' Puts Backup back into the record at BackupCount, then returns to the record that was
        ' current. Backup is then set to Nothing, so each backup can be restored once and a second
        ' call throws.
        Dim currentIndex, i As Integer
        Try
            RestoreRows = True
            If Not (_document.Schema.IsDataAvailable(StringTable.GetString(-1894283812), False)) Then
                RestoreRows = False : Exit Function
            End If
            If Backup Is Nothing Then
                Throw New InvalidOperationException(StringTable.GetString(-1894283973))
            End If
            currentIndex = _document.RecordIndex
            ' The saved index is selected before Values is written. BackupCount is a position, so
            ' inserts or removals before it since BackupRows change which record receives the
            ' values.
            _document.SelectRecord(BackupCount)
            For i = 0 To _document.Schema.Layout.Headers.Count - 1
                _document.Values(i) = Backup(i)
            Next
            Backup = Nothing
            _document.SelectRecord(currentIndex)
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function

    ''**********************************************
    ''* Name: AddRowAndSelect
    ''* Appends a copy of the current record at the END
    ''* of the records list and selects it.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function AddRowAndSelect() As Boolean
        ' Appends a copy of the current record's values and makes the copy current. RecordIndex
        ' and Values are set directly rather than through SelectRecord.
        Dim i As Integer
        Try
            AddRowAndSelect = True
            If Not (_document.Schema.IsDataAvailable(StringTable.GetString(-1894283929), False)) Then
                AddRowAndSelect = False : Exit Function
            End If
            ' A current record is required because its Values are the source of the copy.
            If _document.RecordIndex = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894283958))
            End If
            _document.Pending = New ObjectList
            For i = 0 To _document.Schema.Layout.Headers.Count - 1
                _document.Pending.Add(_document.Values(i))
            Next
            _document.Records.Add(_document.Pending)
            _document.Modified2.Add(Nothing)
            _document.Cursor = _document.Records.Count
            _document.RecordIndex = _document.Records.Count - 1
            _document.Values = CType(_document.Records(_document.RecordIndex), ObjectList)
            _document.Storage.IsDirty = False
            _document.Cursors.IsIndexCountCurrent = True
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function

#End Region 'These methods insert and delete records from a records list.

#Region "Methods for copying columns between tables."

    ''**********************************************
    ''* Name: CopyMatchingColumns
    ''* Copies the values of the columns with the same
    ''* name from the current record of another table.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function CopyMatchingColumns(ByVal source As Table) As Boolean
        ' Fills the current record here from the current record of another table, column by
        ' column, where the header names match.
        Dim columnName As String
        Dim i, j As Integer
        Try
            CopyMatchingColumns = True
            If source Is Nothing Then
                Throw New InvalidOperationException(StringTable.GetString(-1894283557))
            End If
            ' Both tables need a current record: the source's values are read with GetValue and
            ' this table's values are written with SetValue.
            If source.RecordIndex = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894283770))
            End If
            If _document.RecordIndex = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894283380))
            End If
            ' Names are compared without regard to case through ToUpper. Example: headers Name,
            ' Age here and AGE, City in the source copy source column 0 into column 1 here and
            ' leave Name unchanged. If the source has two headers with the same name, the later
            ' one wins because both are written in turn.
            For i = 0 To _document.Schema.Layout.Headers.Count - 1
                columnName = CStr(_document.Schema.Layout.Headers(i))
                For j = 0 To source.Schema.Layout.Headers.Count - 1
                    If columnName.ToUpper = source.Schema.Layout.Headers(j).ToString.ToUpper Then
                        _document.SetValue(i, source.GetValue(j))
                    End If
                Next
            Next
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function

    ''**********************************************
    ''* Name: ExchangeMatchingColumns
    ''* Copies the values of the columns with the same
    ''* name from the alternate record of another table.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function ExchangeMatchingColumns(ByVal source As Table) As Boolean
        ' Works like CopyMatchingColumns but on the alternate records: both tables need an
        ' AltRecordIndex, and values go through GetAltField and SetAltField. Values flow only from
        ' the source into this table.
        Dim columnName As String
        Dim i, j As Integer
        Try
            ExchangeMatchingColumns = True
            If source Is Nothing Then
                Throw New InvalidOperationException(StringTable.GetString(-1894283557))
            End If
            If source.AltRecordIndex = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894283770))
            End If
            If _document.AltRecordIndex = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894283380))
            End If
            ' Before copying, both tables' Values are pointed at their alternate records, so this
            ' call changes Values on both tables as a side effect.
            source.Values = CType(source.Records(source.GetAltRecordIndex()), ObjectList)
            _document.Values = CType(_document.Records(_document.GetAltRecordIndex()), ObjectList)
            For i = 0 To _document.Schema.Layout.Headers.Count - 1
                columnName = CStr(_document.Schema.Layout.Headers(i))
                For j = 0 To source.Schema.Layout.Headers.Count - 1
                    If columnName.ToUpper = source.Schema.Layout.Headers(j).ToString.ToUpper Then
                        _document.SetAltField(i, source.GetAltField(j))
                    End If
                Next
            Next
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Return False
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
                Return False
            End If
        End Try
    End Function

#End Region 'These methods copy columns between tables.

#Region "Methods for emptying the records list."

    ''**********************************************
    ''* Name: ResetRows
    ''* Empties the records list and resets the buffers.
    ''**********************************************
    Public Sub ResetRows(ByVal resetBuffers As Boolean)
        ' Replaces both lists with new empty ones, sets Cursor to 0 and RecordIndex to -1, then
        ' resets the active buffer if there is one, passing resetBuffers through.
        Try
            _document.Records = New ObjectList
            _document.Modified2 = New ObjectList
            _document.Cursor = 0
            _document.RecordIndex = -1
            If _document.Buffers.GetActiveBuffer() IsNot Nothing Then
                _document.Buffers.ResetBuffer(resetBuffers)
            End If
        Catch ex As Exception

            ' Being a Sub, it returns nothing; with ReportErrors off, the only sign of a failure
            ' is GetLastException.
            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Exit Sub
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
            End If
        End Try
    End Sub

    ''**********************************************
    ''* Name: ClearRows
    ''* Empties the records list.
    ''**********************************************
    Public Sub ClearRows()
        ' Does the same as ResetRows but leaves the buffers alone.
        Try
            _document.Records = New ObjectList
            _document.Modified2 = New ObjectList
            ' A Cursor of 0 and no current record match the new empty list.
            _document.Cursor = 0
            _document.RecordIndex = -1
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Exit Sub
            Else
                ErrorLogger.ShowErrorMessage(ex, String.Empty)
            End If
        End Try
    End Sub


    ' Other names of ResetRows (empty the records and the list) and ClearRows (empty the records).

    Public Sub Clear(ByVal resetBuffers As Boolean)
        ResetRows(resetBuffers)
    End Sub

    Public Sub ClearAll(ByVal resetBuffers As Boolean)
        ResetRows(resetBuffers)
    End Sub

    Public Sub Flush(ByVal resetBuffers As Boolean)
        ResetRows(resetBuffers)
    End Sub

    Public Sub ClearRecords(ByVal resetBuffers As Boolean)
        ResetRows(resetBuffers)
    End Sub

    Public Sub Reset(ByVal resetBuffers As Boolean)
        ResetRows(resetBuffers)
    End Sub

    Public Sub Reset()
        ' Reset() with no argument leaves the buffers alone, while Reset(Boolean) above also
        ' resets the active buffer.
        ClearRows()
    End Sub

#End Region 'These methods empty the records list.

End Class 'RowEditor


''' <summary>
''' Writes the table's records to a GZip-compressed text file and reads the stored record index
''' back.
''' </summary>
Public NotInheritable Class FileExporter
    Private _document As Table
    Public Sub New(ByVal document As Table)
        Try
            _document = document
        Catch ex As Exception
            ErrorLogger.ShowErrorMessage(ex, String.Empty)
        End Try
    End Sub

#Region "Methods used only for compressed files."

    ''**********************************************
    ''* Name: SaveCompressed
    ''* Writes the records to a compressed file.
    ''* Returns Boolean indicating success or failure.
    ''**********************************************
    Public Function SaveCompressed() As Boolean
        ' Writes one header of the non-empty header names, each followed by PlaceholderCharA and
        ' the whole ended by PlaceholderCharB. It then writes every record field by field, each
        ' field followed by PlaceholderCharB, through a StreamWriter over a GZipStream over the
        ' file.
        Dim compressor As GZipStream
        Dim header As String
        Dim fileStream As FileStream
        Dim writer As StreamWriter
        Dim i As Integer
        Dim headerEncoding As UTF8Encoding
        Dim rowIndex As Integer
        Dim row As ObjectList
        Dim fieldEncoding As UTF8Encoding
        Dim fieldIndex As Integer
        Try
            ' If the availability check refuses, the function ends before SaveCompressed is set,
            ' so it returns the default False.
            If Not (_document.Schema.IsDataAvailable(StringTable.GetString(-1894282676), False)) Then
                Exit Function
            End If
            SaveCompressed = True       'Set success flag.
            ' Only the Compressed schema kind is written. Any other kind goes to the throw at the
            ' end, which the outer Catch turns into a shown message and False.
            If _document.FileInfo.GetSchemaKind() = Table.SchemaKind.Compressed Then
                Try
                    ' FileMode.Create overwrites an existing file of the same name. The path is
                    ' the directory, a separator string from StringTable and the file name.
                    fileStream = New FileStream(_document.FileInfo.GetDirectory() & StringTable.GetString(-1894306900) & _document.FileInfo.GetFileName(), FileMode.Create)
                    compressor = New GZipStream(fileStream, CompressionMode.Compress)
                    writer = New StreamWriter(compressor)
                    header = String.Empty
                    For i = 0 To _document.Schema.Layout.Headers.Count - 1
                        ' Empty names are left out. For headers Id, empty and Name, only Id and
                        ' Name appear, each followed by PlaceholderCharA.
                        If _document.Schema.Layout.Headers(i) <> String.Empty Then
                            header = header & (_document.Schema.Layout.Headers(i) & TextFormatHelper.PlaceholderCharA)
                        End If
                    Next
                    header &= TextFormatHelper.PlaceholderCharB
                    If _document.FileInfo.GetSchemaKind() = Table.SchemaKind.Compressed Then
                        headerEncoding = New UTF8Encoding
                        writer.Write(header)
                    End If
                    For rowIndex = 0 To _document.Records.Count - 1
                        row = CType(_document.Records(rowIndex), ObjectList)
                        ' The number of fields per row comes from Pending, the record most
                        ' recently built by an append method, not from the headers, so Pending
                        ' must be set before saving.
                        For fieldIndex = 0 To _document.Pending.Count - 1
                            fieldEncoding = New UTF8Encoding
                            ' Each field, with PlaceholderCharB appended, is passed through
                            ' CallByName late binding to a UTF8Encoding member named by a
                            ' StringTable entry, and the result is written.
                            writer.Write(CallByName(fieldEncoding, StringTable.GetString(-1894282333), CallType.Get, row(fieldIndex) & TextFormatHelper.PlaceholderCharB))
                        Next
                    Next
                    ' Closing the StreamWriter also closes the GZipStream and the FileStream
                    ' beneath it, which finishes the compressed data. The success flag set earlier
                    ' is then returned.
                    writer.Close()
                    writer.Dispose()
                    writer = Nothing
                    Exit Function
                Catch innerEx As Exception
                    Try
                        ' Only the outermost stream that exists is closed, since closing the
                        ' writer closes the compressor too. Close errors are swallowed, and the
                        ' FileStream is closed in any case.
                        If writer IsNot Nothing Then
                            writer.Close()
                        ElseIf compressor IsNot Nothing Then
                            compressor.Close()
                        End If
                    Catch
                    Finally
                        If fileStream IsNot Nothing Then fileStream.Close()
                    End Try
                    ' With ReportErrors off, the error is recorded and thrown again; the outer
                    ' Catch then catches it, shows it and returns False. With ReportErrors on, the
                    ' error is shown here and the result is False.
                    If Not _document.ErrorHandler.ReportErrors Then
                        _document.ErrorHandler.SetLastException(innerEx)
                        Throw New InvalidOperationException(innerEx.Message)
                    End If
                    ErrorLogger.ShowErrorMessage(innerEx, String.Empty)
                    SaveCompressed = False
                    Exit Function
                End Try
            End If
            SaveCompressed = False
            Throw New InvalidOperationException(StringTable.GetString(-1894282352))
        Catch ex As Exception
            SaveCompressed = False
            ErrorLogger.ShowErrorMessage(ex, String.Empty)
        End Try
    End Function

    ''**********************************************
    ''* Name: GetRowIndex
    ''* Reads the record index from the stored file.
    ''* Returns the index, or -1 if no file exists.
    ''**********************************************
    Public Function GetRowIndex() As Integer
        ' When the file exists, returns the index read by Storage.ReadRowIndex. A missing file
        ' raises an error whose text includes the full path. With ReportErrors on, that ends as a
        ' shown message and 0; with it off, the error is recorded and thrown on to the caller. A
        ' refused availability check also returns 0, the Integer default.
        Try
            If Not (_document.Schema.IsDataAvailable(StringTable.GetString(-1894282434), False)) Then
                Exit Function
            End If
            If Not _document.FileInfo.FileExists() Then
                Throw New InvalidOperationException(StringTable.GetString(-1894282483) & _document.FileInfo.GetDirectory() & StringTable.GetString(-1894306900) & _document.FileInfo.GetFileName() & StringTable.GetString(-1894287088))
            End If
            If _document.FileInfo.FileExists() Then
                GetRowIndex = _document.Storage.ReadRowIndex()
                Exit Function
            End If
            GetRowIndex = -1
        Catch ex As Exception

            If Not _document.ErrorHandler.ReportErrors Then
                _document.ErrorHandler.SetLastException(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.ShowErrorMessage(ex, String.Empty)
            GetRowIndex = 0
        End Try
    End Function

#End Region 'Methods used only with compressed files.

End Class 'FileExporter


''' <summary>
''' Holds the column name lists of a table, with Aliases and Defaults kept next to Headers.
''' </summary>
Friend NotInheritable Class TableLayout
    Friend Headers As ObjectList
    Friend Aliases As ObjectList
    Friend Defaults As ObjectList

    ' Other names of the field-name lists.
    Friend ReadOnly Property Fields() As ObjectList
        Get
            Return Headers
        End Get
    End Property

    Friend ReadOnly Property Names() As ObjectList
        Get
            Return Headers
        End Get
    End Property

End Class 'TableLayout

#End Region
