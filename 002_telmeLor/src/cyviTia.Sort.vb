' Reorders the parent's record rows by one or more fields. Each row gets a fixed-width text key
' built from its field values plus its original position. The keys are sorted, and the rows are
' rebuilt in key order from the position read back off each key. Fields are registered through
' Initialize and then Add or Slow_Add, which fill three parallel sets of field number, type and
' key width at matching positions. SetLookup may follow to copy those fields into the parent's
' lookup, so that Sort keeps KeyLookup and KeyLookupWithIndex after swapping in the reordered
' DataHolder. A completed Sort clears IsInitialized, so Initialize must run again before more
' fields are added.
Imports Winforms = System.Windows.Forms

Public Class a_cyviTiaSort

    ''' <summary>
    ''' Field numbers to sort on, in priority order; SortLength and SortType hold each field's key
    ''' width and data type at the same position, because Slow_Add appends to all three together.
    ''' </summary>
    Friend SortSet As a_cyviTiaSet
    Friend SortLength As a_cyviTiaSet
    Friend SortType As a_cyviTiaSet
    ''' <summary>
    ''' Sortit sets this once per sort field in turn, so only the last field's type decides its
    ''' final value.
    ''' </summary>
    Friend SortedBy As CyviTia.Sorted_By
    Protected a_CaseSensitive As Boolean = False

    ''' <summary>
    ''' Any value other than None makes Sortit sort with cyviTiaSortComp instead of the set's own
    ''' Sort; Initialize resets it to None.
    ''' </summary>
    Friend _Sort_By As Winforms.SortOrder
    ''' <summary>
    ''' True after a successful Sortit and False again after Initialize; SetLookup refuses to run
    ''' while it is True.
    ''' </summary>
    Dim IsSorted As Boolean = False
    ''' <summary>
    ''' Initialize sets this False and SetLookup sets it True, so the True default only holds before
    ''' the first Initialize.
    ''' </summary>
    Friend KeepKeyIndex As Boolean = True

    ''' <summary>
    ''' Slow_Add requires this; Initialize sets it and a finished Sort clears it.
    ''' </summary>
    Dim IsInitialized As Boolean = False
    ''' <summary>
    ''' Full sort keys, each ending in a row position; after Sortit with KeepKeyIndex on, that
    ''' position is the row's new place in DataHolder, written as 7 digits.
    ''' </summary>
    Public KeyLookupWithIndex As a_cyviTiaSet
    ''' <summary>
    ''' Keys without the position, each given a 7-digit counter of earlier equal keys at the end of
    ''' Sortit.
    ''' </summary>
    Public KeyLookup As a_cyviTiaSet
    Public KeyLookupIndex As Integer
    ''' <summary>
    ''' Any nonzero value makes Sortit shrink a single sort field's width to its longest value,
    ''' whatever the row count.
    ''' </summary>
    Public ShortenFields As Integer
    ''' <summary>
    ''' Width handed from Add to Slow_Add; Slow_Add resets it to 0 after use, so a later direct
    ''' Slow_Add falls back to 20.
    ''' </summary>
    Dim FieldLengthForSort As Integer = 20 'This should be initialized only once.
    Dim ParentMem As CyviTia

    Friend Sub New(ByVal Parent As CyviTia)
        ParentMem = Parent
        IsInitialized = False
    End Sub

    ''' <summary>
    ''' Returns False without changing anything when the parent's CheckClosed check fails. It also
    ''' returns False when any step throws, after passing the error to cyviTiaException.
    ''' </summary>
    Public Function Initialize() As Boolean
        Try
            Initialize = True
            If Not ParentMem.Setup.CheckClosed("cyviTia.Sort.Initialize", False) Then
                Initialize = False
                Exit Function
            End If
            '... reset all necessary pointers.
            ShortenFields = 0
            ' Fresh empty sets replace any earlier ones, so fields added before this call take no
            ' part in the next Sort.
            If Not (SortSet Is Nothing) Then
                SortSet.Clear()
                SortSet = Nothing
            End If
            SortSet = New a_cyviTiaSet
            If Not (SortLength Is Nothing) Then
                SortLength.Clear()
                SortLength = Nothing
            End If
            SortLength = New a_cyviTiaSet
            If Not (SortType Is Nothing) Then
                SortType.Clear()
                SortType = Nothing
            End If
            SortType = New a_cyviTiaSet
            ' The parent's lookup field list is dropped too, so SetLookup has to run again after
            ' each Initialize for lookup keys to be rebuilt.
            If Not (ParentMem.Lookup.LookupSet Is Nothing) Then
                ParentMem.Lookup.LookupSet.Clear()
                ParentMem.Lookup.LookupSet = Nothing
            End If
            ParentMem.Lookup.LookupSet = Nothing
            Sort_By = Winforms.SortOrder.None
            If Not (KeyLookup Is Nothing) Then
                KeyLookup.Clear()
                KeyLookup = Nothing
            End If
            If Not (KeyLookupWithIndex Is Nothing) Then
                KeyLookupWithIndex.Clear()
                KeyLookupWithIndex = Nothing
            End If
            IsSorted = False
            ' Only SetLookup turns this back on, so keeping lookup keys must be requested anew for
            ' each sort.
            KeepKeyIndex = False
            IsInitialized = True
        Catch fail As Exception
            cyviTiaException(fail, "")
            Initialize = False
        End Try
    End Function

    Public Property Sort_By() As Winforms.SortOrder
        Get
            Return _Sort_By
        End Get
        Set(ByVal Value As Winforms.SortOrder)
            _Sort_By = Value
        End Set
    End Property

    Public Property CaseSensitive() As Boolean
        Get
            Try
                CaseSensitive = a_CaseSensitive
            Catch fail As Exception
                cyviTiaException(fail, "")
            End Try
        End Get

        Set(ByVal Value As Boolean)
            Try
                a_CaseSensitive = Value
            Catch fail As Exception
                cyviTiaException(fail, "")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Reads or replaces a key width by its position among the added sort fields, the same index
    ''' SortSet and SortType use, not by database field number.
    ''' </summary>
    Default Public Property SetLength(ByVal FieldEnum As Integer) As Object
        Get
            Return SortLength.Item(FieldEnum)
        End Get
        Set(ByVal Value As Object)
            SortLength.Item(FieldEnum) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns False only when CheckClosed fails; every other failure, including Sortit returning
    ''' False, ends in a thrown InvalidOperationException carrying the message.
    ''' </summary>
    Public Function Sort() As Boolean
        Try
            Sort = True
            If Not ParentMem.Setup.CheckClosed("cyviTia.Sort.Sort", False) Then
                Sort = False
                Exit Function
            End If
            Dim Fieldlen As Integer = 0
            Dim Fieldindex As Integer
            For Fieldindex = 0 To SortLength.Count - 1
                Fieldlen = CInt(Fieldlen + SortLength.Item(Fieldindex))
            Next

            ' Marks earlier lookup results as stale before the rows move.
            ParentMem.IO.LookupPerformed = False
            If Not (Sortit()) Then
                Throw New InvalidOperationException("Aborted Sort")
            End If
            ' After a successful sort, no more fields can be added until Initialize runs again.
            IsInitialized = False
        Catch fail As Exception
            ' An out-of-memory failure, recognised only by the word Memory in its message, shows a
            ' notice and ends the process at once instead of rethrowing.
            If fail.Message.Contains("Memory") Then
                MsgBox("Application has run out of memory. Data integrity is intact. Restart application to correct.")
                Process.GetCurrentProcess.Kill()
            End If
            ' Any other failure is recorded in Debug.Exception and rethrown as
            ' InvalidOperationException with the same message; the original exception type is not
            ' kept.
            ParentMem.Debug.Exception = fail
            Throw New InvalidOperationException(fail.Message)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Appends one sort field, its type and its key width to the three parallel sets. The width
    ''' comes from FieldLengthForSort, which Add may set just before; otherwise it is 20.
    ''' </summary>
    Public Function Slow_Add(ByVal FieldEnum As Integer) As Boolean
        Slow_Add = True
        Try
            If Not ParentMem.Setup.CheckClosed("cyviTia.Sort.Add", False) Then
                Slow_Add = False
                Exit Function
            End If
            If FieldLengthForSort = 0 Then
                FieldLengthForSort = 20
            End If

            If Not IsInitialized Then
                Throw New InvalidOperationException("Before a sort field can be added, the sort set must be initialized. Use cyviTia.Sort.Initialize.")
            ElseIf FieldEnum > ParentMem.Setup.FieldMap.DbFields.Count - 1 Then
                Throw New InvalidOperationException("Error in cyviTia.ListView.SkipFieldBlank. Field: " & FieldEnum.ToString & Constants.cyviTiaFieldOutOfBounds)
            End If
            Dim cyviTiaDataType As Integer = ParentMem.Setup.FieldMaps.DataType(FieldEnum)
            ' A field's override type, when it is not -1, replaces its mapped type for key
            ' building.
            If ParentMem.Setup.FieldMaps.FieldOverrideType(FieldEnum) <> -1 Then
                cyviTiaDataType = ParentMem.Setup.FieldMaps.FieldOverrideType(FieldEnum)
            End If
            SortType.Add(cyviTiaDataType)
            SortSet.Add(FieldEnum)
            ' The width of 30 for floating types follows the mapped DataType, not the override,
            ' and replaces any width passed to Add. It leaves room for the 28-character number
            ' format Sortit uses.
            Select Case ParentMem.Setup.FieldMaps.DataType(FieldEnum)
                Case CyviTia.DataType.Currency, _
                CyviTia.DataType.Decimal_, _
                CyviTia.DataType.Double_, _
                CyviTia.DataType.Single_
                    FieldLengthForSort = 30
            End Select
            SortLength.Add(FieldLengthForSort)
            FieldLengthForSort = 0
        Catch fail As Exception
            cyviTiaException(fail, "")
            Slow_Add = False
        End Try
    End Function
    ''' <summary>
    ''' Sets the width for this one field only (0 means 20) and delegates to Slow_Add; for example,
    ''' Add(3, 40) gives field 3 a 40-character key slot unless it is a floating type.
    ''' </summary>
    Public Function Add(ByVal FieldEnum As Integer, ByVal DataSizeForSort As Integer) As Boolean
        Try
            Add = True
            If DataSizeForSort = 0 Then
                FieldLengthForSort = 20
            Else
                FieldLengthForSort = DataSizeForSort
            End If

            Add = Slow_Add(FieldEnum)
        Catch fail As Exception
            cyviTiaException(fail, "")
            Add = False
        End Try
    End Function
    Friend Function IntegerSortKey(ByVal Num As Long, ByVal Width As Integer) As String
        ' Non-negative values are zero-padded to Width; for example, 42 with Width 6 gives 000042.
        If Num >= 0 Then Return Num.ToString(StrDup(Width, "0"c))
        ' A negative value keeps the width: a "!", then its distance below 10^(Width-1) in
        ' Width-1 digits, so values nearer zero sort later. The keys are compared by culture,
        ' which ignores a "-" but puts "!" before every digit.
        Dim Bound As Decimal = 1D
        ' Bound becomes 10^(Width-1), which is 100000 for Width 6, so -42 becomes !99958 and -1
        ' becomes !99999, placing -42 first.
        For x As Integer = 1 To Width - 1
            Bound *= 10D
        Next
        Return "!" & (Bound + Num).ToString(StrDup(Width - 1, "0"c))
    End Function
    ''' <summary>
    ''' Builds a key per row, sorts the keys, then rebuilds DataHolder in key order. Failures while
    ''' building or sorting keys make it return False; errors in the earlier setup steps are
    ''' rethrown as InvalidOperationException.
    ''' </summary>
    Friend Function Sortit() As Boolean
        '..Setup for this function.
        Dim MaxVal As Double = CDbl(ParentMem.DataHolder.Count)
        ' Zeroes gets one zero per digit of the highest row position; for example, 1500 rows give
        ' 1499 and so 0000. Each row's position is appended at this fixed width, so it can be cut
        ' back out of the sorted key.
        Dim MaxLen As String = (MaxVal - 1).ToString

        Dim Zeroes As String = ""
        For x As Integer = 0 To MaxLen.Length - 1
            Zeroes = Zeroes & "0"
        Next

        Sortit = True
        Try
            '..First look thru the sort fields and determine the largest integer, decimal, currency values so
            '..we can pad zeroes in front of smaller numbers.
            SortedBy = CyviTia.Sorted_By.Text
            ' Integer types get widths matching the IntegerSortKey widths used below (20, 10 and
            ' 6), while floating types keep the 30 set by Slow_Add.
            For Fieldindex As Integer = 0 To SortSet.Count - 1
                Select Case SortType(Fieldindex)
                    Case CyviTia.DataType.Currency, _
                        CyviTia.DataType.Decimal_, _
                        CyviTia.DataType.Double_, _
                        CyviTia.DataType.Single_
                        SortedBy = CyviTia.Sorted_By.Currency
                    Case CyviTia.DataType.Numeric
                        SortLength(Fieldindex) = 20
                        SortedBy = CyviTia.Sorted_By.Numeric
                    Case CyviTia.DataType.SmallInt
                        SortLength(Fieldindex) = 10
                        SortedBy = CyviTia.Sorted_By.SmallInt
                    Case CyviTia.DataType.Tiny
                        SortLength(Fieldindex) = 6
                        SortedBy = CyviTia.Sorted_By.TinyInt
                    Case CyviTia.DataType.DateTime, _
                        CyviTia.DataType.DateOnly, _
                        CyviTia.DataType.TimeOnly
                        SortedBy = CyviTia.Sorted_By.DateTime
                    Case Else
                        SortedBy = CyviTia.Sorted_By.Text
                End Select
            Next

            'If... Then added below to ensure that the data that is kept in memory is not too big.
            If SortSet.Count = 1 Then
                ' By operator precedence, this reads (width over 256 And more than 5000 rows) Or
                ' ShortenFields nonzero. The new width is the longest raw value of that field, at
                ' least 10, plus one.
                If SortLength(0) > 256 And ParentMem.DataHolder.Count > 5000 Or ShortenFields Then
                    Dim maxlength As Integer = 10
                    For RecordIndex As Integer = 0 To ParentMem.DataHolder.Count - 1
                        ParentMem._Index = RecordIndex
                        ParentMem.DataRow = DirectCast(ParentMem.DataHolder(ParentMem._Index), a_cyviTiaSet)
                        If ParentMem.DataRow(SortSet(0)).ToString.Length > maxlength Then
                            maxlength = ParentMem.DataRow(SortSet(0)).ToString.Length
                        End If
                    Next
                    SortLength(0) = maxlength + 1
                End If
            End If
            'End if statement that attempts to shorten the data holder size.

            Dim FillLen As Integer = 20
            ' FillSpaces must be at least as long as any field width, since padding is cut from
            ' it; the floor of 20 covers the default width.
            For Fieldindex As Integer = 0 To SortLength.Count - 1
                If CInt(SortLength(Fieldindex)) > FillLen Then FillLen = CInt(SortLength(Fieldindex))
            Next
            Dim FillSpaces As String = StrDup(FillLen, " ")

            KeyLookup = Nothing
            If Not (ParentMem.ListView Is Nothing OrElse ParentMem.ListView.MyListview Is Nothing) Then
                ParentMem.ListView.SortedidxMemSet = True
            End If
            Dim SortedDataHolder As New a_cyviTiaSet
            KeyLookupWithIndex = New a_cyviTiaSet
            KeyLookup = New a_cyviTiaSet
            Try
                For RecordIndex As Integer = 0 To ParentMem.DataHolder.Count - 1
                    '...Get record to sort from cyviTia
                    ParentMem._Index = RecordIndex
                    ParentMem.DataRow = DirectCast(ParentMem.DataHolder(ParentMem._Index), a_cyviTiaSet)

                    Dim SortKeyStr As String = ""

                    For SortFieldIndex As Integer = 0 To SortSet.Count - 1
                        ' The field is read through the parent's default property after _Index and
                        ' DataRow have been positioned on this row.
                        Dim newval As String = ParentMem(CInt(SortSet(SortFieldIndex)))

                        ' Types whose value is not above zero keep their raw text.
                        If SortType(SortFieldIndex) > 0 Then
                            Dim dval As Double = 0
                            Select Case SortType(SortFieldIndex)
                                Case CyviTia.DataType.Currency, _
                                CyviTia.DataType.Decimal_, _
                                CyviTia.DataType.Double_, _
                                CyviTia.DataType.Single_
                                    ' Floating values become 15 integer digits and 12 decimal
                                    ' digits; for example, 12.5 gives
                                    ' 000000000000012.500000000000. Text that does not parse
                                    ' becomes 0.
                                    If Double.TryParse(newval, dval) Then
                                        newval = dval.ToString("000000000000000.000000000000")
                                    Else
                                        newval = "0" ' should not be here.  
                                    End If

                                Case CyviTia.DataType.Numeric
                                    If newval <> "" Then
                                        ' CLng throws on text that is not numeric or does not
                                        ' fit in a Long. The outer handler then aborts the
                                        ' whole sort.
                                        Dim intNum As Long = CLng(newval)
                                        newval = IntegerSortKey(intNum, 20)
                                    Else
                                        ' An empty value gets the same key as zero, so the two tie
                                        ' and only the appended row position separates them.
                                        newval = "00000000000000000000"
                                    End If

                                Case CyviTia.DataType.SmallInt
                                    If newval <> "" Then
                                        Dim intNum As Integer = CInt(newval)
                                        newval = IntegerSortKey(intNum, 10)
                                    Else
                                        newval = "0000000000"
                                    End If

                                Case CyviTia.DataType.Tiny
                                    If newval <> "" Then
                                        Dim intNum As Integer = CInt(newval)
                                        newval = IntegerSortKey(intNum, 6)
                                    Else
                                        newval = "000000"
                                    End If

                                Case CyviTia.DataType.DateTime, _
                                    CyviTia.DataType.DateOnly, _
                                    CyviTia.DataType.TimeOnly
                                    Dim datetimeval As DateTime

                                    ' Dates are written year first, down to seconds in 24-hour
                                    ' form, followed by the AM/PM designator. An unparsable date
                                    ' becomes empty and is then padded with spaces.
                                    If DateTime.TryParse(newval, datetimeval) Then
                                        newval = Format(CDate(newval), "yyyyMMddHHmmsstt")
                                    Else
                                        newval = ""
                                    End If
                            End Select
                        End If

                        ' Both branches give exactly sortsetlen characters per field, so each
                        ' field sits at a fixed offset. With widths 20 and 10, Smith and Ann give
                        ' Smith plus 15 spaces, then Ann plus 7 spaces: 30 characters in all.
                        Dim sortsetlen As Integer = CInt(SortLength(SortFieldIndex))
                        '...Default is 20 if not set.
                        If sortsetlen = 20 Then
                            '...This is to prevent junk data out of a database table.
                            If newval.Length < 20 Then
                                SortKeyStr = SortKeyStr & newval & FillSpaces.Substring(0, 20 - newval.Length)
                            Else
                                SortKeyStr = SortKeyStr & newval.Substring(0, 20)
                            End If
                        Else
                            '...This case is to force the truncated field to be appended to equal field lengths.
                            If newval.Length > sortsetlen Then newval = newval.Substring(0, sortsetlen)
                            SortKeyStr = SortKeyStr & newval
                            '..This will append spaces as padding to shorter field values.
                            SortKeyStr = SortKeyStr & FillSpaces.Substring(0, sortsetlen - newval.Length)
                        End If
                    Next
                    ' Upper-casing the whole key makes the order ignore case; the position digits
                    ' appended next are not affected.
                    If CaseSensitive = False Then
                        SortKeyStr = SortKeyStr.ToUpper
                    End If

                    ' The row's original position, for example 0042 for row 42 of 1500, makes
                    ' every key unique.
                    SortKeyStr = SortKeyStr & (RecordIndex).ToString(Zeroes)

                    KeyLookupWithIndex.Add(SortKeyStr)
                Next
                '...End of for-next loop that creates the sort key.

                If Not (Sort_By = Winforms.SortOrder.None) Then
                    ' Any order other than None hands the comparison to cyviTiaSortComp, which
                    ' receives this instance.
                    Dim mycomparer As New cyviTiaSortComp(Me)
                    KeyLookupWithIndex.Sort(mycomparer)
                Else
                    ' KeyLookup is still empty here, so only KeyLookupWithIndex changes.
                    KeyLookup.Sort()
                    KeyLookupWithIndex.Sort()
                End If

                '...EndPosition is at the end of the key
                Dim EndPosition As Integer = 0
                ' EndPosition is the total of the field widths, so the row position starts right
                ' after it; with widths 20 and 10, it is 30.
                For Fieldindex As Integer = 0 To SortLength.Count - 1
                    EndPosition = CInt(EndPosition + SortLength.Item(Fieldindex))
                Next

                '...retrieve the data from the IndexList into CyviTia Data Holder.
                For RecordIndex As Integer = 0 To KeyLookupWithIndex.Count - 1
                    ' Val reads the Zeroes.Length digits after EndPosition back into the row's old
                    ' position; for example, 0042 gives 42.
                    Dim Sortpointer As Integer = CInt(Val(KeyLookupWithIndex.Item(RecordIndex).ToString.Substring(EndPosition, Zeroes.Length)))
                    If Sortpointer >= 0 Then
                        ParentMem._Index = Sortpointer
                        ParentMem.DataRow = DirectCast(ParentMem.DataHolder.Item(ParentMem._Index), a_cyviTiaSet)
                        ' Rows are appended in sorted order, so SortedDataHolder.Count - 1 is the
                        ' row's new position.
                        SortedDataHolder.Add(ParentMem.DataRow)
                        '...Save the original index if specified by the user through ListView.Initialize,(RecordIndex)
                        If Not (ParentMem.ListView Is Nothing) AndAlso Not (ParentMem.ListView.OriginalIndex Is Nothing) Then
                            ' OriginalIndex maps each new position to the old one, but only for as
                            ' many entries as it already holds.
                            If SortedDataHolder.Count <= ParentMem.ListView.OriginalIndex.Count Then
                                ParentMem.ListView.OriginalIndex.Item(SortedDataHolder.Count - 1) = Sortpointer
                            End If
                        End If
                        If KeepKeyIndex = True Then
                            ' The old position is replaced by the new one in 7 digits, so a kept
                            ' key points into the reordered DataHolder.
                            KeyLookupWithIndex.Item(RecordIndex) = KeyLookupWithIndex.Item(RecordIndex).ToString.Substring(0, EndPosition) & (SortedDataHolder.Count - 1).ToString("0000000")
                        End If
                    End If
                Next

                ParentMem.DataHolder = Nothing
                ParentMem.DataHolder = SortedDataHolder
                If KeepKeyIndex = False Then
                    KeyLookupWithIndex = Nothing
                    KeyLookup = Nothing
                Else
                    If Not (ParentMem.Lookup.LookupSet Is Nothing) Then
                        ' When the lookup fields differ in number from the sort fields, keys are
                        ' rebuilt over the reordered rows from the lookup fields' raw text. This
                        ' uses no type conversion and reuses the sort widths by position.
                        If Not (SortSet.Count = ParentMem.Lookup.LookupSet.Count) Then
                            KeyLookupWithIndex = New a_cyviTiaSet
                            KeyLookup = New a_cyviTiaSet

                            For RecordIndex As Integer = 0 To ParentMem.DataHolder.Count - 1
                                ParentMem._Index = RecordIndex
                                ParentMem.DataRow = DirectCast(ParentMem.DataHolder(ParentMem._Index), a_cyviTiaSet)
                                Dim SortKeyStr As String = ""
                                For SortFieldIndex As Integer = 0 To ParentMem.Lookup.LookupSet.Count - 1
                                    Dim newval As String = ParentMem(CInt(ParentMem.Lookup.LookupSet(SortFieldIndex)))

                                    Dim sortsetlen As Integer = CInt(SortLength(SortFieldIndex))
                                    If sortsetlen = 20 Then
                                        If newval.Length < 20 Then
                                            SortKeyStr = SortKeyStr & newval & FillSpaces.Substring(0, 20 - newval.Length)
                                        Else
                                            SortKeyStr = SortKeyStr & newval.Substring(0, 20)
                                        End If
                                    Else
                                        If newval.Length > sortsetlen Then newval = newval.Substring(0, sortsetlen)
                                        SortKeyStr = SortKeyStr & newval
                                        SortKeyStr = SortKeyStr & FillSpaces.Substring(0, sortsetlen - newval.Length)
                                    End If
                                Next
                                If CaseSensitive = False Then
                                    SortKeyStr = SortKeyStr.ToUpper
                                End If
                                KeyLookup.Add(SortKeyStr)
                                SortKeyStr = SortKeyStr & (RecordIndex).ToString("0000000")
                                KeyLookupWithIndex.Add(SortKeyStr)
                            Next

                        Else
                            ' With the same field count, the lookup keys are the sorted keys cut
                            ' at EndPosition, so they stay in sorted order.
                            If Not (KeyLookup Is Nothing) Then
                                KeyLookup.Clear()
                                KeyLookup = Nothing
                            End If
                            KeyLookup = New a_cyviTiaSet
                            For RecordIndex As Integer = 0 To KeyLookupWithIndex.Count - 1
                                KeyLookup.Add(KeyLookupWithIndex.Item(RecordIndex).ToString.Substring(0, EndPosition))
                            Next
                        End If
                    End If

                    Dim Seq As Integer = 0
                    ' pkey starts as the text 0. Each run of equal consecutive keys is then
                    ' numbered from 0, so A, A, B become A0000000, A0000001, B0000000, making
                    ' every lookup key unique.
                    Dim pkey As String = 0
                    For RecordIndex As Integer = 0 To KeyLookup.Count - 1
                        If KeyLookup.Item(RecordIndex).ToString = pkey Then
                            Seq += 1
                        Else
                            pkey = KeyLookup.Item(RecordIndex).ToString
                            Seq = 0
                        End If
                        KeyLookup.Item(RecordIndex) = KeyLookup.Item(RecordIndex).ToString & Seq.ToString("0000000")
                    Next
                End If
                ' Past 10000 rows, dropping the temporary holder is followed by a forced garbage
                ' collection.
                If SortedDataHolder.Count > 10000 Then
                    SortedDataHolder = Nothing
                    GC.Collect()
                Else
                    SortedDataHolder = Nothing
                End If
                ' _Count is refreshed from the new holder.
                ParentMem._Count = ParentMem.DataHolder.Count
                IsSorted = True
            Catch ex As Exception
                ' Outside debug mode, the error is stored and rethrown, but Sortit is already
                ' False, so the outer handler lets it pass and the call returns False. In debug
                ' mode, the error goes to cyviTiaException instead.
                If Not ParentMem.Debug.UseDebugMode Then
                    ParentMem.Debug.Exception = ex
                    Sortit = False
                    Throw New InvalidOperationException(ex.Message)
                End If
                Sortit = False
                cyviTiaException(ex, "")
                Exit Function
            End Try
            ' Reached only after a successful rebuild, so the lookup is marked current.
            ParentMem.Lookup.IsDirty = False
        Catch ex As Exception
            ' Only errors raised before the inner Try, while Sortit is still True, are stored and
            ' rethrown here.
            If Sortit Then
                ParentMem.Debug.Exception = ex
                Sortit = False
                Throw New InvalidOperationException(ex.Message)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Copies the current sort fields and their types into the parent's lookup so that the next
    ''' Sort keeps its keys. It must follow the Adds and come before Sort, since it fails once
    ''' IsSorted is set until Initialize clears it.
    ''' </summary>
    Public Function SetLookup() As Boolean
        '...Each lookup field is enhanced by the key built for sorting
        Try
            SetLookup = True
            If Not ParentMem.Setup.CheckClosed("cyviTia.Sort.SetLookup", False) Then
                SetLookup = False
                Exit Function
            End If
            If IsSorted Then
                Throw New InvalidOperationException("cyviTia.Sort.SetLookup requires Sort.Initialize performed.")
            End If
            ' Turning KeepKeyIndex on is what makes Sortit keep KeyLookup and KeyLookupWithIndex.
            KeepKeyIndex = True

            ' The error is raised only when both sets are missing.
            If ParentMem.Lookup.LookupSet Is Nothing And ParentMem.Sort.SortSet Is Nothing Then
                Throw New InvalidOperationException("cyviTia.Sort.SetLookup requires one sort field to be defined. Use cyviTia.Sort.Add(FieldEnum)")
            End If

            ' When ParentMem.Sort's fields are the ones being sorted, LookupSet ends up the same
            ' length as SortSet, so Sortit cuts the lookup keys from the sorted keys.
            ParentMem.Lookup.LookupSet = New a_cyviTiaSet
            ParentMem.Lookup.LookupSetType = New a_cyviTiaSet
            For I As Integer = 0 To ParentMem.Sort.SortSet.Count - 1
                ParentMem.Lookup.LookupSet.Add(ParentMem.Sort.SortSet(I))
                Dim MyType As Integer = ParentMem.Sort.SortType(I)
                ParentMem.Lookup.LookupSetType.Add(MyType)
            Next
        Catch fail As Exception
            ' Any failure, including the order checks above, goes to cyviTiaException and returns
            ' False.
            cyviTiaException(fail, "")
            SetLookup = False
        End Try

    End Function
End Class
