' Finds records by building a fixed-width search key and binary-searching the sorted key list kept
' by the Sort object, then moves the current record (or the async index) to the matching row; it
' also sorts a ListView by clicked column, counts JET rows and drives a progress bar. The two
' Lookup overloads and AsyncLookup pad each key field to its SortLength and append a seven-digit
' occurrence counter, so the text matches the stored key exactly. With MultiKey (or AsyncMultiKey)
' on, each successful call advances that counter so repeated calls step through duplicate keys; a
' miss resets it to zero. pbSetup saves the label and group box templates in SavePbLabelText and
' SavePbGroupText, and PbUpdate formats from them, so pbSetup has to run before PbUpdate.
Option Explicit On
Imports System.Windows.Forms

Partial Friend Class a_cyviTia_IO
    Implements System.IDisposable


#Region "Private class data member declarations"

#End Region

    ''' <summary>
    ''' Builds a search key from the current record of MainTable, field by field in LookupSet order,
    ''' and searches this table's KeyLookup for it. The fields are paired by position, so both
    ''' tables need lookup sets of equal length. Returns True and moves this table's current record
    ''' on a match. Returns False and moves to row 0 when there is no match. Any exception,
    ''' including the precondition failures below, also ends in False.
    ''' </summary>
    Friend Function Lookup(ByVal MainTable As CyviTia) As Boolean

        Dim BaseIndex As Integer
        Dim Comp1 As String

        Dim Comp2 As String
        Dim TempNumeric As Double
        Dim TempDate As Date
        Dim StartPos As Integer
        Dim WriteLength As Integer

        Dim CyviTiaLoop As Integer
        ' Character offset, inside a stored key, where the seven-digit row number begins.
        Dim LookupIndexTranslation As Integer
        Dim LookupLoop As Integer

        Try
            LookupWasFound = False
            LookupPerformed = False
            If cyviTia.Sort.KeyLookup Is Nothing Or CyviTia.Sort.KeyLookup Is Nothing Then
                Throw New InvalidOperationException("cyviTia.Lookup.Lookup(MainTable) requires cyviTia.Sort.SetLookup be performed on BOTH tables.")
            End If

            ' Checked before any key is built, so a stale key list is never searched.
            If cyviTia.Lookup.IsDirty Then
                Throw New InvalidOperationException("cyviTia.Lookup.Lookup(MainTable) - Cannot perform a lookup due to changes in the key(s). You must re-sort the base table calling cyviTia.Lookup.")
            End If
            If MainTable.Lookup.IsDirty Then
                Throw New InvalidOperationException("cyviTia.Lookup.Lookup(MainTable) - Cannot perform a lookup due to changes in the key(s). You must re-sort the MainTable table specified in the LookupTable - cyviTia.Lookup.Lookup(LookupTab)")
            End If
            ' A negative _Index means no current record has been selected yet.
            If cyviTia._Index < 0 Then
                Throw New InvalidOperationException("cyviTia.Lookup.Lookup(MainTable) - Cannot proceed - Call the index function on the Main table to access the current record")
            End If

            If MainTable.Lookup.LookupSet.Count - 1 <> cyviTia.Lookup.LookupSet.Count - 1 Then
                Throw New InvalidOperationException("cyviTia.Lookup.Lookup(MainTable) - Error: Current table: " & cyviTia.DB.TableName & " must have the same number of fields as the Lookup Table: " & MainTable.DB.TableName)
            End If

            ' Comp1 accumulates the full search key, one padded field after another.
            Comp1 = ""
            ' 11/02/10 - Make sure we have blanks for the search in the left most column of the comparison string
            For CyviTiaLoop = 0 To MainTable.Lookup.LookupSet.Count - 1
                ' Reads the value of the mapped field from MainTable's current record as text.
                Comp2 = MainTable(CInt(MainTable.Lookup.LookupSet(CyviTiaLoop)))

                ' A type of zero or less leaves the value as plain text. Other types are
                ' reformatted so the text sorts in the same order as the values.
                If MainTable.Lookup.LookupSetType(CyviTiaLoop) > 0 Then
                    Select Case MainTable.Lookup.LookupSetType(CyviTiaLoop)
                        Case (CyviTia.DataType.Currency),
                            (CyviTia.DataType.Decimal_),
                            (CyviTia.DataType.Double_),
                            (CyviTia.DataType.Single_)
                            ' Text that does not parse becomes "0", not an error. Parsed values
                            ' get 15 integer digits and 12 decimals, so the key is 28 characters
                            ' before padding.
                            If Double.TryParse(Comp2, TempNumeric) Then
                                Comp2 = TempNumeric.ToString("000000000000000.000000000000")
                            Else
                                Comp2 = "0"
                            End If
                        Case (CyviTia.DataType.Numeric)
                            If Comp2 <> "" Then
                                ' CLng throws on non-numeric text, and the outer Catch then
                                ' makes the lookup return False. For example, 42 becomes
                                ' "00000000000000000042", the sort's key.
                                Comp2 = cyviTia.Sort.IntegerSortKey(CLng(Comp2), 20)
                            Else
                                Comp2 = "0"
                            End If
                            ' Writes the width back into this table's Sort, so the padding step
                            ' below cuts and pads this field to 20.
                            cyviTia.Sort.SortLength(CyviTiaLoop) = 20

                        Case CyviTia.DataType.SmallInt
                            If Comp2 <> "" Then
                                ' CInt throws on non-numeric text or on values beyond the Integer
                                ' range, and the outer Catch then returns False. The key width is
                                ' 10.
                                Comp2 = cyviTia.Sort.IntegerSortKey(CInt(Comp2), 10)
                            Else
                                Comp2 = "0"
                            End If
                            cyviTia.Sort.SortLength(CyviTiaLoop) = 10
                        Case CyviTia.DataType.Tiny
                            If Comp2 <> "" Then
                                ' Same as SmallInt but keyed at width 6.
                                Comp2 = cyviTia.Sort.IntegerSortKey(CInt(Comp2), 6)
                            Else
                                Comp2 = "0"
                            End If
                            cyviTia.Sort.SortLength(CyviTiaLoop) = 6
                        Case (CyviTia.DataType.DateTime),
                            (CyviTia.DataType.DateOnly),
                            (CyviTia.DataType.TimeOnly)
                            If Comp2 <> "" Then
                                ' Text that is not a date becomes an empty field, and an empty
                                ' value stays empty. The pattern runs from year down to seconds on
                                ' a 24-hour clock, with the AM/PM designator at the end, so keys
                                ' order by time.
                                If Date.TryParse(Comp2, TempDate) Then
                                    Comp2 = Format(CDate(Comp2), "yyyyMMddHHmmsstt")
                                Else
                                    Comp2 = ""
                                End If
                            End If
                    End Select
                End If
                ' The width comes from this table's Sort at the same position, which can differ
                ' from MainTable's own width for the field.
                WriteLength = CInt(cyviTia.Sort.SortLength(CyviTiaLoop))

                ' A field 20 wide is padded with spaces or cut to exactly 20 characters, as the
                ' sort does. For example, "ABC" becomes "ABC" plus 17 spaces. Other widths
                ' are padded or cut to their own width.
                Select Case WriteLength
                    Case Is = 20
                        If Comp2.Length < 20 Then
                            Comp1 &= Comp2 & "                       ".Substring(0, 20 - Comp2.Length)
                        Else
                            Comp1 &= Comp2.Substring(0, 20)
                        End If
                    Case Else
                        If Comp2.Length > WriteLength Then
                            Comp2 = Comp2.Substring(0, WriteLength)
                        End If
                        Comp1 &= Comp2
                        For StartPos = 0 To WriteLength - Comp2.Length - 1
                            Comp1 &= " "
                        Next
                End Select
            Next

            ' Appends the occurrence counter as seven digits: 0 gives "0000000" and 3 gives
            ' "0000003". An exact match needs a stored key with the same suffix. With MultiKey on,
            ' successive calls therefore look for suffix 0, then 1, and so on.
            Comp1 &= _LookupIndex.ToString("0000000")
            ' When CaseSensitive is False the search text is upper-cased. Stored keys must follow
            ' the same rule for BinarySearch to find an exact match.
            If cyviTia.Sort.CaseSensitive = False Then Comp1 = Comp1.ToUpper()
            ' BinarySearch returns a non-negative position only on an exact match. It relies on
            ' KeyLookup being sorted in the comparer's order.
            BaseIndex = cyviTia.Sort.KeyLookup.BinarySearch(Comp1)

            If BaseIndex >= 0 Then
                Lookup = True
                ' Sums the field widths to find where the row number starts. For example, widths
                ' of 20 and 10 give an offset of 30, so characters 30 to 36 hold the row.
                LookupIndexTranslation = 0
                ' Move thru the lookup up array and build the index
                For LookupLoop = 0 To cyviTia.Lookup.LookupSet.Count - 1
                    LookupIndexTranslation = CInt(LookupIndexTranslation + cyviTia.Sort.SortLength(LookupLoop))
                Next
                ' Parse, and convert the string index to the numeric index
                CyviTiaLoop = CInt(Val(cyviTia.Sort.KeyLookupWithIndex(BaseIndex).ToString.Substring(LookupIndexTranslation, 7)))
                ' The entry at the same position in KeyLookupWithIndex carries the row number. Val
                ' reads its seven digits as a number, such as "0000042" giving row 42.
                If CyviTiaLoop >= 0 Then
                    cyviTia._Index = CyviTiaLoop
                    ' Both _Index and DataRow are updated together, so readers of either see the
                    ' found record.
                    cyviTia.DataRow = DirectCast(cyviTia.DataHolder(cyviTia._Index), a_cyviTiaSet)
                Else
                    Throw New InvalidOperationException("cyviTia.Lookup.Lookup(LookupTab) - Internal error in cyviTia lookup logic. Internal index was not found in the lookup table")
                End If
            Else
                Lookup = False
            End If
            ' On a miss the counter restarts and row 0 becomes current. LookupPerformed is set
            ' True here, while a match leaves it at the False set at the start.
            If Lookup = False Then
                _LookupIndex = 0
                cyviTia._Index = 0
                cyviTia.DataRow = DirectCast(cyviTia.DataHolder(cyviTia._Index), a_cyviTiaSet)
                cyviTia.IO.LookupWasFound = False
                cyviTia.IO.LookupPerformed = True
            Else
                ' Advancing the counter makes the next call with the same key look for the next
                ' duplicate.
                _LookupIndex += 1
                cyviTia.IO.LookupWasFound = True
            End If

            ' With MultiKey off the suffix is always 0, so every call finds the first record that
            ' has the key.
            If MultiKey = False Then _LookupIndex = 0

        Catch ex As Exception
            ' The exception is passed to modUtils.cyviTiaException and the result is set to False.
            modUtils.cyviTiaException(ex, "")
            Lookup = False
        End Try

    End Function

    ''' <summary>
    ''' Looks up a single search value against a one-field lookup set. The value is converted to the
    ''' key form of the table's sort type, padded to the field width, suffixed with the occurrence
    ''' counter and binary-searched. On a match the current record moves to the found row. On a miss
    ''' it moves to row 0 when any rows exist.
    ''' </summary>
    Friend Function Lookup(ByVal InData As String) As Boolean

        Dim BaseIndex As Integer
        Dim CmpStr As String

        Dim Comp2 As String
        Dim TempDate As Date
        Dim StartPos As Integer
        Dim WriteLength As Integer

        Dim CyviTiaKeyLength As Integer
        Dim LookupIndexTranslation As Integer
        Dim LookupLoop As Integer

        Try
            ' Three preconditions apply: SetLookup must have run, the keys must not be dirty, and
            ' exactly one lookup field is allowed.
            If cyviTia.Lookup.LookupSet Is Nothing Then
                Throw New InvalidOperationException("cyviTia.Lookup.Lookup(SearchString) -  cyviTia.Sort.SetLookup must be called before the Lookup function can be used.")
            End If
            If cyviTia.Lookup.IsDirty Then Throw New InvalidOperationException("cyviTia.Lookup.Lookup(SearchString) - Cannot perform a lookup due to changes in the key(s). You must re-sort the cyviTiaSet.")
            If cyviTia.Lookup.LookupSet.Count <> 1 Then
                Throw New InvalidOperationException("cyviTia.Lookup.Lookup(SearchString) - Only one field can be used for the lookup. Make sure only one field is added to cyviTia.Sort.Add(Fields).")
            End If

            ' Comp2 is a run of spaces 10 longer than the field width, long enough to supply any
            ' padding needed below.
            WriteLength = CInt(cyviTia.Sort.SortLength(0))
            Comp2 = StrDup(WriteLength + 10, " ")
            CmpStr = ""
            ' Conversion follows the sort's overall SortedBy type and runs only when the key list
            ' has entries. Text sorts use the value unchanged.
            If cyviTia.Sort.SortedBy <> CyviTia.Sorted_By.Text Then
                If cyviTia.Sort.KeyLookup.Count > 0 Then
                    Select Case cyviTia.Sort.SortedBy
                        Case CyviTia.Sorted_By.Currency
                            ' The sort's key: 12.5 becomes "000000000000012.500000000000".
                            InData = Val(InData).ToString("000000000000000.000000000000")
                        Case CyviTia.Sorted_By.Decimal_, CyviTia.Sorted_By.Double, CyviTia.Sorted_By.Single
                            ' Val reads only the leading numeric part of the text, so "12abc"
                            ' gives 12 and "" gives 0. CLng then rounds to a whole number, so
                            ' "7.6" gives 8, keyed at width 20.
                            InData = cyviTia.Sort.IntegerSortKey(CLng(Val(InData)), 20)
                        Case CyviTia.Sorted_By.SmallInt
                            ' Same integer keying at width 10.
                            InData = cyviTia.Sort.IntegerSortKey(CLng(Val(InData)), 10)
                        Case CyviTia.Sorted_By.Tiny
                            ' Same integer keying at width 6.
                            InData = cyviTia.Sort.IntegerSortKey(CLng(Val(InData)), 6)
                        Case CyviTia.Sorted_By.DateTime, CyviTia.Sorted_By.DateOnly, CyviTia.Sorted_By.TimeOnly
                            If InData <> "" Then
                                ' CDate throws on text that is not a date, and the outer Catch
                                ' handles it. An empty value is searched as blanks.
                                InData = Format(CDate(InData), "yyyyMMddHHmmsstt")
                            End If
                    End Select
                End If
            End If

            Select Case WriteLength
                Case Is = 20
                    If InData.Length < 20 Then
                        ' Pads a short value to exactly 20 characters using the spaces in Comp2.
                        ' For example, "AB" gains 18 spaces.
                        CmpStr &= InData & Comp2.Substring(0, 20 - InData.Length)
                    Else
                        CmpStr &= InData.Substring(0, 20)
                    End If
                Case Else
                    If InData.Length > WriteLength Then
                        InData = InData.Substring(0, WriteLength)
                    End If
                    CmpStr &= InData
                    ' A failure while padding returns False at once, leaving _LookupIndex and the
                    ' lookup flags as they were.
                    Try
                        If WriteLength - InData.Length > 0 Then
                            CmpStr &= Comp2.Substring(0, WriteLength - InData.Length)
                        End If
                    Catch ex As Exception
                        Return False
                    End Try
            End Select

            ' Same seven-digit occurrence suffix as the table-to-table overload, so duplicates are
            ' reached the same way.
            CmpStr &= _LookupIndex.ToString("0000000")
            If cyviTia.Sort.CaseSensitive = False Then CmpStr = CmpStr.ToUpper()
            BaseIndex = cyviTia.Sort.KeyLookup.BinarySearch(CmpStr)
            ' Stores the raw search result, negative on a miss, on the Sort object so other code
            ' can read the matched position.
            cyviTia.Sort.KeyLookupIndex = BaseIndex
            If BaseIndex >= 0 Then
                Lookup = True
                LookupIndexTranslation = 0
                ' Move thru the lookup up array and build the index
                For LookupLoop = 0 To cyviTia.Lookup.LookupSet.Count - 1
                    LookupIndexTranslation = CInt(LookupIndexTranslation + cyviTia.Sort.SortLength(LookupLoop))
                Next
                ' Parse, and convert the string index to the numeric index
                CyviTiaKeyLength = CInt(Val(cyviTia.Sort.KeyLookupWithIndex(BaseIndex).ToString.Substring(LookupIndexTranslation, 7)))
                ' Reads the row number that follows the key in the matching KeyLookupWithIndex
                ' entry, at the offset summed just above.
                If CyviTiaKeyLength >= 0 Then
                    cyviTia._Index = CyviTiaKeyLength
                    cyviTia.DataRow = DirectCast(cyviTia.DataHolder(cyviTia._Index), a_cyviTiaSet)
                Else
                    Throw New InvalidOperationException("cyviTia.Lookup.Lookup(SearchString) - Internal error in cyviTia lookup logic. Internal index was not found in the lookup table")
                End If
            Else
                Lookup = False
            End If
            If Lookup = False Then
                _LookupIndex = 0
                cyviTia._Index = 0
                ' The count check keeps an empty table from being indexed at row 0.
                If cyviTia.DataHolder.Count > 0 Then cyviTia.DataRow = DirectCast(cyviTia.DataHolder(cyviTia._Index), a_cyviTiaSet)
                cyviTia.IO.LookupWasFound = False
                cyviTia.IO.LookupPerformed = True
            Else
                ' Both flags are set True on a match. The next call with MultiKey on looks for the
                ' following duplicate.
                _LookupIndex += 1
                cyviTia.IO.LookupWasFound = True
                cyviTia.IO.LookupPerformed = True

            End If
            If Me.MultiKey = False Then _LookupIndex = 0
        Catch ex As Exception
            ' When UseDebugMode is False, the exception is kept in Debug.Exception and rethrown
            ' with the same message. Otherwise it is reported and False is returned. This applies
            ' to the precondition failures too.
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            modUtils.cyviTiaException(ex, "")
            Lookup = False
        End Try

    End Function
    ''' <summary>
    ''' Works like the single-value Lookup, but with its own counter (_AsyncLookupIndex) and its own
    ''' switch (AsyncMultiKey). A match sets only cyviTia.AsyncIndex, so _Index and DataRow are left
    ''' untouched. A miss sets AsyncIndex to 0. The shared LookupWasFound and LookupPerformed flags
    ''' are still updated.
    ''' </summary>
    Friend Function AsyncLookup(ByVal InData As String) As Boolean
        Dim BaseIndex As Integer
        Dim CmpStr As String

        Dim Comp2 As String
        Dim TempDate As Date
        Dim StartPos As Integer
        Dim WriteLength As Integer

        Dim CyviTiaLoop As Integer
        Dim CyviTiaKeyLength As Integer
        Dim LookupIndexTranslation As Integer
        Dim LookupLoop As Integer

        Try
            If cyviTia.Lookup.LookupSet Is Nothing Then
                Throw New InvalidOperationException("cyviTia.Lookup.AsyncLookup(SearchString) -  cyviTia.Sort.SetLookup must be called before the Lookup function can be used.")
            End If
            If cyviTia.Lookup.IsDirty Then Throw New InvalidOperationException("cyviTia.Lookup.AsyncLookup(SearchString) - Cannot perform a lookup due to changes in the key(s). You must re-sort the cyviTiaSet.")
            If cyviTia.Lookup.LookupSet.Count <> 1 Then
                Throw New InvalidOperationException("cyviTia.Lookup.AsyncLookup(SearchString) - Only one field can be used for the lookup. Make sure only one field is added to cyviTia.Sort.Add(Fields).")
            End If

            ' Width, padding source and conversions match the single-value Lookup, so the same
            ' input yields the same key text.
            WriteLength = CInt(cyviTia.Sort.SortLength(0))
            Comp2 = StrDup(WriteLength + 10, " ")
            CmpStr = ""
            If cyviTia.Sort.SortedBy <> CyviTia.Sorted_By.Text Then
                If cyviTia.Sort.KeyLookup.Count > 0 Then
                    Select Case cyviTia.Sort.SortedBy
                        Case CyviTia.Sorted_By.Currency
                            InData = Val(InData).ToString("000000000000000.000000000000")
                        Case CyviTia.Sorted_By.Decimal_, CyviTia.Sorted_By.Double, CyviTia.Sorted_By.Single
                            InData = cyviTia.Sort.IntegerSortKey(CLng(Val(InData)), 20)
                        Case CyviTia.Sorted_By.SmallInt
                            InData = cyviTia.Sort.IntegerSortKey(CLng(Val(InData)), 10)
                        Case CyviTia.Sorted_By.Tiny
                            InData = cyviTia.Sort.IntegerSortKey(CLng(Val(InData)), 6)
                        Case CyviTia.Sorted_By.DateTime, CyviTia.Sorted_By.DateOnly, CyviTia.Sorted_By.TimeOnly
                            If InData <> "" Then
                                InData = Format(CDate(InData), "yyyyMMddHHmmsstt")
                            End If
                    End Select
                End If
            End If

            Select Case WriteLength
                Case Is = 20
                    If InData.Length < 20 Then
                        CmpStr &= InData & Comp2.Substring(0, 20 - InData.Length)
                    Else
                        CmpStr &= InData.Substring(0, 20)
                    End If
                Case Else
                    If InData.Length > WriteLength Then
                        InData = InData.Substring(0, WriteLength)
                    End If
                    CmpStr &= InData
                    ' After truncation the pad length is never negative. This branch has no inner
                    ' Try, so any failure here goes to the outer Catch.
                    CmpStr &= Comp2.Substring(0, WriteLength - InData.Length)
            End Select

            ' Uses the async counter, so a multi-key walk here does not disturb one running
            ' through Lookup.
            CmpStr &= _AsyncLookupIndex.ToString("0000000")
            If cyviTia.Sort.CaseSensitive = False Then CmpStr = CmpStr.ToUpper()
            BaseIndex = cyviTia.Sort.KeyLookup.BinarySearch(CmpStr)

            If BaseIndex >= 0 Then
                AsyncLookup = True
                LookupIndexTranslation = 0
                ' Move thru the lookup up array and build the index
                For LookupLoop = 0 To cyviTia.Lookup.LookupSet.Count - 1
                    LookupIndexTranslation = CInt(LookupIndexTranslation + cyviTia.Sort.SortLength(LookupLoop))
                Next
                ' Parse, and convert the string index to the numeric index
                CyviTiaKeyLength = CInt(Val(cyviTia.Sort.KeyLookupWithIndex(BaseIndex).ToString.Substring(LookupIndexTranslation, 7)))
                If CyviTiaKeyLength >= 0 Then
                    ' Only the async position moves; the current record stays where it was.
                    cyviTia.AsyncIndex = CyviTiaKeyLength
                Else
                    Throw New InvalidOperationException("cyviTia.Lookup.AsyncLookup(SearchString) - Internal error in cyviTia lookup logic. Internal index was not found in the lookup table")
                End If
            Else
                AsyncLookup = False
            End If

            ' A miss resets both the async counter and AsyncIndex to 0.
            If AsyncLookup = False Then
                _AsyncLookupIndex = 0
                cyviTia.AsyncIndex = 0
                cyviTia.IO.LookupWasFound = False
                cyviTia.IO.LookupPerformed = True
            Else
                _AsyncLookupIndex += 1
                cyviTia.IO.LookupWasFound = True
                cyviTia.IO.LookupPerformed = True
            End If
            ' With AsyncMultiKey off the suffix is always 0, so every call finds the first
            ' duplicate.
            If AsyncMultiKey = False Then _AsyncLookupIndex = 0
        Catch ex As Exception
            ' Same error handling as Lookup: rethrow with the message unless debug mode is on.
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            modUtils.cyviTiaException(ex, "")
            AsyncLookup = False
        End Try

    End Function
    ''' <summary>
    ''' Handles a ListView column click with the shared cyviTia.lvwColumnSorter. Clicking the column
    ''' already sorted flips its order. Clicking another column sorts that column ascending.
    ''' </summary>
    Friend Sub SortLvw(ByVal lvw As ListView, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

        Try
            lvw.ListViewItemSorter = cyviTia.lvwColumnSorter

            ' Comparing with the stored SortColumn tells a repeat click apart from a click on a
            ' new column.
            If e.Column = cyviTia.lvwColumnSorter.SortColumn Then
                ' Reverse the current sort direction for this column.
                If cyviTia.lvwColumnSorter.Order = SortOrder.Ascending Then
                    cyviTia.lvwColumnSorter.Order = SortOrder.Descending
                Else
                    cyviTia.lvwColumnSorter.Order = SortOrder.Ascending
                End If
            Else
                ' Set the column number that is to be sorted; default to ascending.
                cyviTia.lvwColumnSorter.SortColumn = e.Column
                cyviTia.lvwColumnSorter.Order = SortOrder.Ascending
            End If

            ' Perform the sort with these new sort options.
            lvw.Sort()
        Catch ex As Exception
            modUtils.cyviTiaException(ex, "")
        End Try
    End Sub

#Region "SQL Server"



    ''' <summary>
    ''' Counts rows through OleDb with "select count (field) from" the table's join statement. The
    ''' field is the first non-empty entry in the field map. In SQL, COUNT of a column counts only
    ''' rows where that column is not null.
    ''' </summary>
    Private Function GetCountJET() As Integer

        GetCountJET = 0
        Dim OleDbReader As OleDb.OleDbDataReader = Nothing

        Try
            Dim QryFirstFld As String = ""
            ' Skips empty entries in the map and stops at the first mapped database field.
            For i As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                If cyviTia.Setup.FieldMap.DbFields(i) <> "" Then
                    QryFirstFld = CType(cyviTia.Setup.FieldMap.DbFields(i), String)
                    Exit For
                End If
            Next
            ' With no mapped field there is nothing to count, so this raises an error instead of
            ' running the query.
            If QryFirstFld = "" Then
                Throw New InvalidOperationException("Error - All db fields are missing because they do not exist in the table.")
            End If

            Dim RecordCount As String = "select count (" & QryFirstFld & ")  from " & cyviTia.DB.SQLJoinStmt

            ' Set up the oldbcmd object
            OleDBCmd.Connection = OleDbConnection

            OleDBCmd.CommandText = RecordCount
            OleDbReader = OleDBCmd.ExecuteReader()

            ' A count query returns one row, so the loop leaves that single value as the result.
            While OleDbReader.Read
                GetCountJET = CInt(OleDbReader.GetInt32(0))
            End While

            OleDbReader.Close()
            OleDbReader = Nothing

        Catch ex As Exception
            ' When UseDebugMode is False the original message is rethrown. Otherwise a generic JET
            ' error is raised.
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            Throw New InvalidOperationException("JET database error occured.")
        End Try

    End Function

#End Region

    ' This subroutine calculates how often we need to up-date the status bar labels

    Friend Function pbSetup(ByVal TotalRecordCount As Integer) As Integer
        ' Set the progress bar label text (if it exists) incl. total record count
        Try
            ' Prepares the progress display and returns how many records to process between
            ' updates. The bar runs from 0 to Progress_Bar_Increment, so it counts PbUpdate calls
            ' rather than records. Each control is touched only when it is set.
            If cyviTia.Progress.ProgressBar IsNot Nothing Then
                cyviTia.Progress.ProgressBar.Minimum = 0
                cyviTia.Progress.ProgressBar.Maximum = CInt(Progress_Bar_Increment)
                cyviTia.Progress.ProgressBar.Value = 0
                cyviTia.Progress.ProgressForm.Show()
                cyviTia.Progress.ProgressForm.Refresh()
                cyviTia.Progress.ProgressBar.Visible = True
            End If

            ' Keeps the label's template text, then fills in the placeholders. With both {0} and
            ' {1}, "Record {0} of {1}" and 3000 records give "Record 0 of 3,000". With only {0},
            ' the total goes there. The "#,###" format turns a total of 0 into an empty string.
            If cyviTia.Progress.ProgressLabel IsNot Nothing And cyviTia.Progress.ProgressLabel IsNot Nothing Then
                SavePbLabelText = cyviTia.Progress.ProgressLabel.Text
                If SavePbLabelText.Contains("{1}") And SavePbLabelText.Contains("{0}") Then
                    cyviTia.Progress.ProgressLabel.Text = String.Format(SavePbLabelText, "0", TotalRecordCount.ToString("#,###"))
                ElseIf SavePbLabelText.Contains("{0}") Then
                    cyviTia.Progress.ProgressLabel.Text = String.Format(SavePbLabelText, TotalRecordCount.ToString("#,###"))
                Else
                    cyviTia.Progress.ProgressLabel.Text = SavePbLabelText
                End If
                cyviTia.Progress.ProgressLabel.Visible = True
            End If

            ' Same template handling for the group box title, saved separately in SavePbGroupText.
            If cyviTia.Progress.ProgressForm IsNot Nothing And cyviTia.Progress.ProgressGroupBox IsNot Nothing Then
                ' Save the label text...and add in total record count
                SavePbGroupText = cyviTia.Progress.ProgressGroupBox.Text
                If SavePbGroupText.Contains("{1}") And SavePbGroupText.Contains("{0}") Then
                    cyviTia.Progress.ProgressGroupBox.Text = String.Format(SavePbGroupText, "0", TotalRecordCount.ToString("#,###"))
                ElseIf SavePbGroupText.Contains("{0}") Then
                    cyviTia.Progress.ProgressGroupBox.Text = String.Format(SavePbGroupText, TotalRecordCount.ToString("#,###"))
                Else
                    cyviTia.Progress.ProgressGroupBox.Text = SavePbGroupText
                End If
                cyviTia.Progress.ProgressGroupBox.Visible = True
            End If

            ' Records per update is the total divided by the increment, at least 20. For example,
            ' with an increment of 100, 3000 records give 30 and 1000 records give 10, which is
            ' raised to 20. On an exception -1 is returned.
            pbSetup = CInt(TotalRecordCount / Progress_Bar_Increment)
            If pbSetup < 20 Then pbSetup = 20
            If pbSetup = 0 Then pbSetup = 1
            ' This processes calls every n records to fill the sort object with keys
        Catch ex As Exception
            modUtils.cyviTiaException(ex, "")
            pbSetup = -1
        End Try

    End Function


    ''' <summary>
    ''' Advances the bar one step per call and refreshes the label and group box texts from the
    ''' templates saved by pbSetup. The texts show a rounded record position and the total.
    ''' </summary>
    Friend Sub PbUpdate(ByVal CurrRec As Integer, ByVal TotalCount As Integer, Optional ByVal IsLastCall As Boolean = False)


        ' IsLastCall is true when we call from within the PopDataTable during the last DataReader.Read()
        ' - This allows us to increment the value of the progress bar

        ' IsLastCall is true when we call from within the FillKeyArray method in MYSORT.VB
        ' - At the completion of the array filling, we need to set the pb value to the max, or we will be off by the actual increment value. (Total / pbincrement)
        ' Example: If TotalCount = 3000, and the increment was 30, then we would only get to 2970 instead of 3000.
        ' Usually no one notices this unless you have a small increment value. Don't' let the user specify it.
        Try

            '   10/12/2006 - Modified to account for a progress bar less than the total count, but greater than 100
            '                This fixes an error situation that manifested itself when the progress bar was less than 100.
            '   10/15/2003 - Corrected symetry problem with progress label and progress bar
            '- House the label text BEFORE (when call to FillKey is made) using the pbsetup command (TheLabel.text)
            '- Save that text and up-date the progress label during each progress update



            If cyviTia.Progress.ProgressBar IsNot Nothing And cyviTia.Progress.ProgressForm IsNot Nothing Then
                ' The step is capped at Maximum, so extra calls do not push Value out of range.
                If cyviTia.Progress.ProgressBar.Value < cyviTia.Progress.ProgressBar.Maximum Then
                    cyviTia.Progress.ProgressBar.Value += 1
                End If
                ' The last call fills the bar. Otherwise rounding in pbSetup can leave it short,
                ' for example at 29 of 30 steps.
                If IsLastCall Then
                    cyviTia.Progress.ProgressBar.Value = cyviTia.Progress.ProgressBar.Maximum
                End If
            End If

            If cyviTia.Progress.ProgressForm IsNot Nothing And cyviTia.Progress.ProgressLabel IsNot Nothing Then
                ' Make sure the label is reset
                cyviTia.Progress.ProgressLabel.Text = SavePbLabelText
                ' Reduce the number of refreshes by a factor of 1/100
                If Not IsLastCall Then
                    ' Above 100, and except on the last call, the position is rounded to hundreds:
                    ' 1250 gives 1200 and 1260 gives 1300, since CInt rounds the quotient to the
                    ' nearest even integer at .5.
                    If CurrRec > 100 Then
                        CurrRec = CInt(CurrRec / 100)
                        CurrRec = CurrRec * 100
                    End If
                End If
                If SavePbLabelText.Contains("{1}") And SavePbLabelText.Contains("{0}") Then
                    ' Both numbers are shown plus one. For example, CurrRec 1260 and TotalCount
                    ' 2999 give "1,301" and "3,000".
                    cyviTia.Progress.ProgressLabel.Text = String.Format(SavePbLabelText, (CurrRec + 1).ToString("#,##0"), (TotalCount + 1).ToString("#,##0"))
                ElseIf cyviTia.Progress.ProgressLabel.Text.Contains("{0}") Then
                    cyviTia.Progress.ProgressLabel.Text = String.Format(SavePbLabelText, (CurrRec + 1).ToString("#,##0"))
                Else
                    cyviTia.Progress.ProgressLabel.Text = SavePbLabelText
                End If
                ' Refresh repaints at once, so the new text shows while a long loop keeps the UI
                ' thread busy.
                cyviTia.Progress.ProgressLabel.Refresh()

            End If
            If cyviTia.Progress.ProgressForm IsNot Nothing And cyviTia.Progress.ProgressGroupBox IsNot Nothing Then
                ' Make sure the label is reset
                cyviTia.Progress.ProgressGroupBox.Text = SavePbGroupText
                ' Reduce the number of refreshes by a factor of 1/100
                If Not IsLastCall Then
                    ' Rounding an already rounded value leaves it unchanged, so rounding here
                    ' again after the label block does no harm.
                    If CurrRec > 100 Then
                        CurrRec = CInt(CurrRec / 100)
                        CurrRec = CurrRec * 100
                    End If
                End If
                If SavePbGroupText.Contains("{1}") And SavePbGroupText.Contains("{0}") Then
                    ' Same formatting as the label, using the group box template.
                    cyviTia.Progress.ProgressGroupBox.Text = String.Format(SavePbGroupText, (CurrRec + 1).ToString("#,##0"), (TotalCount + 1).ToString("#,##0"))
                ElseIf SavePbGroupText.Contains("{0}") Then
                    cyviTia.Progress.ProgressGroupBox.Text = String.Format(SavePbGroupText, (CurrRec + 1).ToString("#,##0"))
                Else
                    cyviTia.Progress.ProgressGroupBox.Text = SavePbGroupText
                End If
                cyviTia.Progress.ProgressGroupBox.Refresh()
            End If
        Catch ex As Exception
            ' Exceptions are handed to modUtils.cyviTiaException, and the method returns without
            ' retrying the update.
            modUtils.cyviTiaException(ex, "")
        End Try

    End Sub


End Class
