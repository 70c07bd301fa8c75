''' <summary>
''' Builds fixed-width text keys from chosen columns of the owning Table, sorts them and reorders
''' the table's records to match. A caller resets the builder, adds key columns with widths, may
''' export them to the table's cursors, then builds; the many alias methods map onto these four
''' steps. The three column lists hold one entry per added column, and IsReset, IsBuilt and
''' AppendRowNumbers enforce the order: columns can be added only after a reset, export fails after
''' a build, and only an export before the build keeps the finished keys. Each key is the padded,
''' formatted column text followed by a row number, which the build reads back to place each record.
''' </summary>
Public NotInheritable Class SortKeyBuilder
    ''' <summary>
    ''' ColumnIndexes, ColumnWidths and ColumnTypes are parallel: entry i of each describes the i-th
    ''' key column added, in the order the columns were added. They stay Nothing until the first
    ''' Reset, so GetColumnWidth or a build before then has no list to read.
    ''' </summary>
    Friend ColumnIndexes As ObjectList
    Friend ColumnWidths As ObjectList
    Friend ColumnTypes As ObjectList
    ''' <summary>
    ''' Set by BuildSortedRows while it scans the key columns; each column overwrites it, so
    ''' afterwards it holds the kind of the last key column only.
    ''' </summary>
    Friend CurrentColumnKind As Table.ColumnKind
    ''' <summary>
    ''' When False, each built key is upper-cased before its row number is appended, so keys
    ''' differing only in case become equal; when True keys keep their case.
    ''' </summary>
    Protected IsActive As Boolean = False
    Friend SortDirection As Windows.Forms.SortOrder
    ''' <summary>
    ''' Set after a successful build and cleared only by Reset; ExportColumns refuses to run while
    ''' it is True.
    ''' </summary>
    Private IsBuilt As Boolean = False
    ''' <summary>
    ''' Reset sets this False and ExportColumns sets it True; during a build it decides whether row
    ''' suffixes are rewritten to new positions and whether SortKeys and GroupKeys survive the
    ''' build.
    ''' </summary>
    Friend AppendRowNumbers As Boolean = True
    ''' <summary>
    ''' True from Reset until a successful BuildFromWidths; RegisterColumn requires it, and Sort()
    ''' uses it to choose between starting over and building.
    ''' </summary>
    Private IsReset As Boolean = False
    Public SortKeys As ObjectList
    Public GroupKeys As ObjectList
    Public PendingCount As Integer
    ''' <summary>
    ''' Any non-zero value makes the build shrink a sole key column to its longest value, whatever
    ''' the column's width or the record count.
    ''' </summary>
    Public WideMode As Integer
    ''' <summary>
    ''' Hand-off from AddColumn to RegisterColumn: the width of the column being registered.
    ''' RegisterColumn sets it to 0 after use and falls back to 20 when it finds 0.
    ''' </summary>
    Private NextWidth As Integer = 20
    Private Owner As Table

    ''' <summary>
    ''' IsReset starts False, so no column can be registered until Reset has run.
    ''' </summary>
    Friend Sub New(ByVal table As Table)
        Owner = table
        IsReset = False
    End Sub

    Public Function Reset() As Boolean
        Dim Success As Boolean

        Try
            Success = True
            ' When ValidateFlag returns False nothing is cleared and the method returns False.
            If Not Owner.Schema.ValidateFlag(StringTable.GetString(-1894266139), False) Then Success = False : GoTo EndProcessingNow

            ' Reset also turns off the wide-column shrink, so WideMode has to be set again after
            ' each Reset when it is wanted.
            WideMode = 0
            If Me.ColumnIndexes IsNot Nothing Then
                ColumnIndexes.Clear()
                Me.ColumnIndexes = Nothing
            End If
            Me.ColumnIndexes = New ObjectList
            If ColumnWidths IsNot Nothing Then
                ColumnWidths.Clear()
                Me.ColumnWidths = Nothing
            End If
            Me.ColumnWidths = New ObjectList
            If ColumnTypes IsNot Nothing Then
                ColumnTypes.Clear()
                Me.ColumnTypes = Nothing
            End If
            Me.ColumnTypes = New ObjectList
            ' The cursors' key column list is left Nothing rather than empty; ExportColumns
            ' creates a new one, and the build only rebuilds or groups keys by it when it exists.
            If Owner.Cursors.KeyColumnList IsNot Nothing Then
                Owner.Cursors.KeyColumnList.Clear()
                Owner.Cursors.KeyColumnList = Nothing
            End If
            Owner.Cursors.KeyColumnList = Nothing
            SetSortDirection(Windows.Forms.SortOrder.None)

            If GroupKeys IsNot Nothing Then GroupKeys.Clear() : GroupKeys = Nothing
            If SortKeys IsNot Nothing Then SortKeys.Clear() : SortKeys = Nothing

            ' With AppendRowNumbers False, a build run straight after adding columns drops its
            ' keys; ExportColumns must run in between to keep them.
            IsBuilt = False : AppendRowNumbers = False : IsReset = True
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            Success = False
        End Try
EndProcessingNow:
        Return Success
    End Function

#Region "Other names"

    ' DataTransfer's seek methods read the built keys under these names: Keys holds the group
    ' keys (column part and repeat number) they search, Entries the sort keys whose suffix gives
    ' the record position.

    ' The callers' words for the four steps of a sort: Reset (start over), AddColumn (a key
    ' column and its width), ExportColumns (keep the key columns for look-ups) and
    ' BuildFromWidths (build the keys and put the records in their order).

    Public Function Clear() As Boolean
        Return Reset()
    End Function

    Public Function ClearKeys() As Boolean
        Return Reset()
    End Function

    Public Function Define() As Boolean
        Return Reset()
    End Function

    Public Function SortBy() As Boolean
        Return Reset()
    End Function

    Public Function SetKey() As Boolean
        Return Reset()
    End Function

    Public Function Add(ByVal Position As Integer, ByVal Width As Integer) As Boolean
        Return AddColumn(Position, Width)
    End Function

    Public Function AddKey(ByVal Position As Integer, ByVal Width As Integer) As Boolean
        Return AddColumn(Position, Width)
    End Function

    Public Function Define(ByVal Position As Integer, ByVal Width As Integer) As Boolean
        Return AddColumn(Position, Width)
    End Function

    Public Function SortBy(ByVal Position As Integer, ByVal Width As Integer) As Boolean
        Return AddColumn(Position, Width)
    End Function

    Public Function SetKey(ByVal Position As Integer, ByVal Width As Integer) As Boolean
        Return AddColumn(Position, Width)
    End Function

    Public Function Build() As Boolean
        Return ExportColumns()
    End Function

    Public Function Prepare() As Boolean
        Return ExportColumns()
    End Function

    Public Function Invert() As Boolean
        Return ExportColumns()
    End Function

    Public Function Apply() As Boolean
        Return BuildFromWidths()
    End Function

    ''' <summary>
    ''' Builds as BuildFromWidths and Apply do, for callers whose other work must not stop with the sort. The
    ''' row-suffix format is a hidden string (StringTable), so the build of a table with rows
    ''' fails here; the failure is logged, the records keep their order and False is returned.
    ''' </summary>
    Public Function ApplyOrKeepOrder() As Boolean
        Try
            ' BuildFromWidths reports a failed build by throwing InvalidOperationException;
            ' catching it here turns that into a False return.
            Return BuildFromWidths()
        Catch ex As Exception
            ErrorLogger.Log(ex, "SortKeyBuilder.ApplyOrKeepOrder")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Before any key column is added Sort starts over (Reset); once the columns are added it
    ''' builds the keys.
    ''' </summary>
    Public Function Sort() As Boolean
        If IsReset Then Return BuildFromWidths()
        Return Reset()
    End Function

    Public Function Sort(ByVal Position As Integer, ByVal Width As Integer) As Boolean
        Return AddColumn(Position, Width)
    End Function

    Public Function SetSort() As Boolean
        Return Reset()
    End Function

    Public Function SetSort(ByVal Position As Integer, ByVal Width As Integer) As Boolean
        Return AddColumn(Position, Width)
    End Function

    Public Sub SetSort(ByVal NewValue As Windows.Forms.SortOrder)
        SetSortDirection(NewValue)
    End Sub

    Public Function Populate() As Boolean
        Return Reset()
    End Function

    Public Function Populate(ByVal Position As Integer, ByVal Width As Integer) As Boolean
        Return AddColumn(Position, Width)
    End Function

    Public Function Validate() As Boolean
        Return ExportColumns()
    End Function

    Public Function Reverse() As Boolean
        Return ExportColumns()
    End Function

    Public Function Complete() As Boolean
        Return BuildFromWidths()
    End Function

    Public Function Commit() As Boolean
        Return BuildFromWidths()
    End Function

    Public Function Export() As Boolean
        Return BuildFromWidths()
    End Function

    Public Function Refresh() As Boolean
        Return BuildFromWidths()
    End Function

    Public Sub SetOrder(ByVal NewValue As Windows.Forms.SortOrder)
        SetSortDirection(NewValue)
    End Sub

    ''' <summary>Non-zero: a single wide key column shrinks to its longest value (WideMode).</summary>
    Public Property Direction() As Integer
        Get
            Return WideMode
        End Get
        Set(ByVal value As Integer)
            WideMode = value
        End Set
    End Property

    ''' <summary>The last position a key search found, or where it would insert.</summary>
    Friend LastPosition As Integer = -1

    Public ReadOnly Property Keys() As ObjectList
        Get
            Return GroupKeys
        End Get
    End Property

    Public ReadOnly Property Entries() As ObjectList
        Get
            Return SortKeys
        End Get
    End Property

    Friend ReadOnly Property Widths() As ObjectList
        Get
            Return ColumnWidths
        End Get
    End Property

    Friend ReadOnly Property KeyKind() As Table.ColumnKind
        Get
            Return CurrentColumnKind
        End Get
    End Property

    ''' <summary>Keys keep their case while the sorter is active.</summary>
    Public Function IsCaseSensitive() As Boolean
        Return GetIsActive()
    End Function

#End Region

#Region "Properties"

    Public Function GetSortDirection() As Windows.Forms.SortOrder
        Dim Retval As Windows.Forms.SortOrder

        Retval = SortDirection
        Return Retval
    End Function

    Public Sub SetSortDirection(ByVal NewValue As Windows.Forms.SortOrder)
        SortDirection = NewValue
    End Sub

    Public Function GetIsActive() As Boolean
        Try
            Return IsActive
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Function

    Public Sub SetIsActive(ByVal NewValue As Boolean)
        Try
            IsActive = NewValue
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try
    End Sub
#End Region

    Public Function GetColumnWidth(ByVal Position As Integer) As Object
        Dim Retval As Object

        ' Position indexes the added key columns in their order (0 for the first), not the table's
        ' column positions.
        Retval = ColumnWidths.Item(Position)

        Return Retval
    End Function

    Public Sub SetColumnWidth(ByVal Position As Integer, ByVal Widths As Object)
        ' A width set here after the columns are added is used by the next build, except that the
        ' build forces Numeric, SmallInt and Tiny columns to 20, 10 and 6.
        ColumnWidths.Item(Position) = Widths
    End Sub

#Region "Build"

    ''' <summary>
    ''' Checks the schema flag, clears the storage end flag and runs BuildSortedRows; only on
    ''' success is IsReset cleared, so a later Sort() starts over. A False from BuildSortedRows and
    ''' errors raised during the build are recorded with the owner's error handler and rethrown as
    ''' InvalidOperationException with the same message, so callers see True, False (flag check
    ''' only) or an exception.
    ''' </summary>
    Public Function BuildFromWidths() As Boolean
        Dim totalWidth As Integer
        Dim Success As Boolean

        Try
            Success = True
            If Not Owner.Schema.ValidateFlag(StringTable.GetString(-1894266168), False) Then Success = False : GoTo EndProcessingNow

            totalWidth = 0
            For KeyColOn As Integer = 0 To ColumnWidths.Count - 1
                totalWidth += ColumnWidths.Item(KeyColOn)
            Next KeyColOn

            Owner.Storage.IsAtEnd = False
            If Not BuildSortedRows() Then
                Throw New InvalidOperationException(StringTable.GetString(-1894266319))
            End If
            IsReset = False
        Catch ex As Exception
            If ex.Message.Contains(StringTable.GetString(-1894266334)) Then
                MsgBox(StringTable.GetString(-1894266351), MsgBoxStyle.OkOnly)
                Process.GetCurrentProcess.Kill()
            End If
            Owner.ErrorHandler.SetLastException(ex)
            Throw New InvalidOperationException(ex.Message)
        Finally
        End Try
EndProcessingNow:
        Return Success

    End Function

    ''' <summary>
    ''' Appends the table column at Position to the key: its type (an AlertButtonControl entry other
    ''' than -1 replaces the ToolStripControl type), its position and its width from NextWidth. A
    ''' prior Reset is required, and a Position beyond the last header fails; errors are logged and
    ''' returned as False.
    ''' </summary>
    Public Function RegisterColumn(ByVal Position As Integer) As Boolean
        Dim columnType As Integer
        Dim Success As Boolean = True

        Try
            If Not Owner.Schema.ValidateFlag(StringTable.GetString(-1894265934), False) Then Success = False : GoTo EndProcessingNow
            ' A direct call, after the previous registration left NextWidth at 0, uses the default
            ' width 20.
            If NextWidth = 0 Then NextWidth = 20
            If IsReset = False Then Throw New InvalidOperationException(StringTable.GetString(-1894265960))
            If Position > Owner.Schema.CurrentTable.Headers.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894266058) & Position.ToString & Defaults.DefaultText)
            End If

            ' AlertButtonControl, when not -1, overrides the stored type. The width choice below still uses the
            ' ToolStripControl type.
            columnType = Owner.Schema.ColumnData.ToolStripControl.Item(Position)
            If Owner.Schema.ColumnData.AlertButtonControl.Item(Position) <> -1 Then
                columnType = Owner.Schema.ColumnData.AlertButtonControl.Item(Position)
            End If

            ColumnTypes.Add(columnType)
            ColumnIndexes.Add(Position)
            Select Case Owner.Schema.ColumnData.ToolStripControl.Item(Position)
                ' Floating-point and currency columns get width 30 whatever width was asked for;
                ' e.g. AddColumn(3, 12) on a Double column stores 30, not 12.
                Case Table.FieldType.Currency, Table.FieldType.Decimal_, Table.FieldType.Double_, Table.FieldType.Single_
                    NextWidth = 30
            End Select
            ColumnWidths.Add(Me.NextWidth)
            ' Zeroed so a later direct RegisterColumn call falls back to 20 instead of reusing
            ' this column's width.
            NextWidth = 0

        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            Success = False
        End Try
EndProcessingNow:
        Return Success

    End Function

    ''' <summary>
    ''' Width 0 means the default 20. Other widths reach RegisterColumn through NextWidth and may
    ''' still be replaced there (30 for floating types) or at build time.
    ''' </summary>
    Public Function AddColumn(ByVal Position As Integer, ByVal Width As Integer) As Boolean
        Dim Success As Boolean

        Try
            Success = True
            If Width = 0 Then Me.NextWidth = 20 Else NextWidth = Width
            If Not RegisterColumn(Position) Then Success = False
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            Success = False
        End Try
        Return Success

    End Function

    ''' <summary>
    ''' Builds one key per record, sorts the keys, then walks them in order and gathers each record
    ''' into a new list that replaces Owner.Records. Owner.RecordIndex and Owner.Values serve as the
    ''' cursor for every read and are left on the last record visited. When AppendRowNumbers is set,
    ''' the key suffixes are renumbered to the new positions and GroupKeys receives each key's
    ''' column part plus a repeat number.
    ''' </summary>
    Friend Function BuildSortedRows() As Boolean
        Dim recordCount As Double = Owner.Records.Count
        Dim Success As Boolean
        Dim SortMatch As String
        Dim countText As String
        Dim CountRows As Integer
        Dim padding As String
        Dim SortRowE As ObjectList
        Dim oOnPosition As Integer
        Dim maxLength As Integer
        Dim onPosLng As Integer
        Dim Producer As Integer
        Dim ChBuildTemp As String
        Dim cellText As String
        Dim columnWidth As Integer
        Dim parsedNumber As Double
        Dim parsedDate As Date
        Dim recordPosition As Integer
        Dim groupKey As String
        Dim keyText As String
        Dim keyWidth As Integer

        Dim iter As Integer = 1
        ' recordCount is a Double and the string "1" is converted, so countText is the highest row
        ' index as text; e.g. 250 records give "249" and a three-character SortMatch, whose length
        ' is also the number of characters read back as the row suffix. With no records countText
        ' is "-1".
        countText = recordCount - iter.ToString
        SortMatch = String.Empty
        For i As Integer = 0 To countText.Length - 1
            SortMatch &= StringTable.GetString(-1894297362)
        Next i
        Success = True
        Try
            ' The scan only sets the column kind and fixes some widths; the per-value formatting
            ' below uses ColumnTypes again.
            CurrentColumnKind = Table.ColumnKind.Character
            For oOnPosition = 0 To Me.ColumnIndexes.Count - 1
                Select Case ColumnTypes.Item(oOnPosition)
                    Case Table.FieldType.Currency, Table.FieldType.Decimal_, Table.FieldType.Double_, Table.FieldType.Single_
                        CurrentColumnKind = Table.ColumnKind.Currency
                    Case Table.FieldType.Numeric
                        ' These widths replace whatever was stored when the column was added, so
                        ' Numeric, SmallInt and Tiny key columns always have 20, 10 and 6
                        ' characters.
                        ColumnWidths.Item(oOnPosition) = 20
                        CurrentColumnKind = Table.ColumnKind.Numeric
                    Case Table.FieldType.SmallInt
                        ColumnWidths.Item(oOnPosition) = 10
                        CurrentColumnKind = Table.ColumnKind.SmallInt
                    Case Table.FieldType.Tiny
                        ColumnWidths.Item(oOnPosition) = 6
                        CurrentColumnKind = Table.ColumnKind.Tiny
                    Case Table.FieldType.DateTime, Table.FieldType.DateOnly, Table.FieldType.TimeOnly
                        CurrentColumnKind = Table.ColumnKind.DateTime
                    Case Else
                        CurrentColumnKind = Table.ColumnKind.Character
                End Select
            Next oOnPosition

            If ColumnIndexes.Count = 1 Then
                ' And binds tighter than Or, so this reads (width over 256 and more than 5000
                ' records) or WideMode non-zero. maxLength starts at 10, so the new width is never
                ' below 11; e.g. a longest value of 40 characters gives 41.
                If ColumnWidths(0) > 256 And Owner.Records.Count > 5000 Or WideMode Then
                    maxLength = 10
                    For onPosLng = 0 To Owner.Records.Count - 1
                        Owner.RecordIndex = onPosLng
                        Owner.Values = Owner.Records.Item(Owner.RecordIndex)
                        If Owner.Values.Item(ColumnIndexes.Item(0)).ToString.Length > maxLength Then
                            maxLength = Owner.Values.Item(ColumnIndexes.Item(0)).ToString.Length
                        End If

                    Next onPosLng
                    ColumnWidths.Item(0) = maxLength + 1
                End If
            End If
            ' padding is built after the shrink, so its length is the widest column's final width.
            ' Substring calls below need it to be at least as long as the width they pad to.
            columnWidth = 0
            For oOnPosition = 0 To ColumnWidths.Count - 1
                If CInt(ColumnWidths(oOnPosition)) > columnWidth Then columnWidth = CInt(ColumnWidths(oOnPosition))
            Next oOnPosition
            padding = StrDup(columnWidth, StringTable.GetString(-1894310039))
            GroupKeys = Nothing
            If Owner.Buffers Is Nothing = False Then
                If Owner.Buffers.GetListView() Is Nothing = False Then
                    Owner.Buffers.RecordsSorted = True
                End If
            End If

            ' SortRowE collects the records in sorted order; it replaces Owner.Records only after
            ' every key's suffix has been read.
            SortRowE = New ObjectList
            SortKeys = New ObjectList
            ' GroupKeys is new and empty here and is only filled after the records are reordered.
            GroupKeys = New ObjectList
            Try
                For rowLine As Integer = 0 To Owner.Records.Count - 1

                    Owner.RecordIndex = rowLine
                    Owner.Values = Owner.Records.Item(Owner.RecordIndex)
                    ChBuildTemp = String.Empty

                    For CtlOrder As Integer = 0 To ColumnIndexes.Count - 1
                        ' Each key is the column values in the order added, each cut or padded to
                        ' its column width, so every key has the same length (Producer, summed
                        ' below) before its suffix.
                        cellText = Owner.GetValue(CInt(ColumnIndexes.Item(CtlOrder)))
                        ' Types of 0 or less keep the raw text; others are reformatted by type
                        ' first.
                        If Me.ColumnTypes(CtlOrder) > 0 Then
                            parsedNumber = 0.0
                            Select Case Me.ColumnTypes(CtlOrder)
                                Case Table.FieldType.Currency, Table.FieldType.Decimal_, Table.FieldType.Double_, Table.FieldType.Single_
                                    ' Text that does not parse as a number becomes one fixed
                                    ' string, so all such rows share the same key part for this
                                    ' column.
                                    If Double.TryParse(cellText, parsedNumber) Then
                                        cellText = parsedNumber.ToString(StringTable.GetString(-1894288591))
                                    Else
                                        cellText = StringTable.GetString(-1894297362)
                                    End If
                                Case Table.FieldType.Numeric
                                    ' An empty value becomes the format string itself. CLng throws
                                    ' on non-numeric text, which goes to the inner Catch.
                                    If cellText = String.Empty = False Then
                                        cellText = CLng(cellText).ToString(StringTable.GetString(-1894288622))
                                    Else
                                        cellText = StringTable.GetString(-1894288622)
                                    End If
                                Case Table.FieldType.SmallInt
                                    If cellText = String.Empty = False Then
                                        ' iter is reused as scratch; CInt throws on non-numeric or
                                        ' out-of-range text, which the inner Catch handles like
                                        ' any other error.
                                        iter = CInt(cellText)
                                        cellText = iter.ToString(StringTable.GetString(-1894288521))
                                    Else
                                        cellText = StringTable.GetString(-1894288521)
                                    End If
                                Case Table.FieldType.Tiny
                                    If cellText = String.Empty = False Then
                                        iter = CInt(cellText)
                                        cellText = iter.ToString(StringTable.GetString(-1894287452))
                                    Else
                                        cellText = StringTable.GetString(-1894287452)
                                    End If
                                Case Table.FieldType.DateTime, Table.FieldType.DateOnly, Table.FieldType.TimeOnly
                                    ' An unparseable date becomes empty and is padded out, so all
                                    ' such rows share the same key part for this column.
                                    If Date.TryParse(cellText, parsedDate) Then
                                        cellText = Format(CDate(cellText),  _
                                            StringTable.GetString(-1894288538))
                                    Else
                                        cellText = String.Empty
                                    End If
                            End Select
                        End If
                        columnWidth = CInt(ColumnWidths.Item(CtlOrder))
                        Select Case columnWidth
                            ' For width 20, text of 20 or more is cut to 20 and shorter text
                            ' padded, the same result as the general branch. In the general
                            ' branch, width 8 turns "ABC" into "ABC" plus 5 padding characters and
                            ' "ABCDEFGHIJ" into "ABCDEFGH".
                            Case Is = 20
                                If cellText.Length < 20 Then
                                    ChBuildTemp =  _
                                        String.Concat(ChBuildTemp, cellText, padding.Substring(0, 20 - cellText.Length))
                                Else
                                    ChBuildTemp &= cellText.Substring(0, 20)
                                End If
                            Case Else
                                If cellText.Length > columnWidth Then
                                    cellText = cellText.Substring(0, columnWidth)
                                End If
                                ChBuildTemp &= cellText
                                ChBuildTemp &= padding.Substring(0, columnWidth - cellText.Length)

                        End Select
                    Next CtlOrder
                    ' Upper-casing comes after padding and before the suffix, so the row number is
                    ' never affected.
                    If GetIsActive() = False Then
                        ChBuildTemp = ChBuildTemp.ToUpper
                    End If
                    ' The row suffix keeps keys distinct even when their column parts match, and
                    ' records which record each key came from.
                    ChBuildTemp &= (rowLine.ToString(SortMatch))
                    Me.SortKeys.Add(ChBuildTemp)

                Next rowLine

                ' With a direction set, the comparer is handed this builder; with None both lists
                ' use their default Sort, and GroupKeys is still empty at this point.
                If SortDirection <> Windows.Forms.SortOrder.None Then
                    Dim zSortOrder As New SortOrderComparer(Me)

                    SortKeys.Sort(zSortOrder)
                Else
                    GroupKeys.Sort()
                    SortKeys.Sort()
                End If

                Producer = 0
                ' Producer is the total key width, the offset where the row suffix starts; it is
                ' summed after the shrink, so it matches the keys built above.
                For widthIndex As Integer = 0 To ColumnWidths.Count - 1
                    Producer += ColumnWidths.Item(widthIndex)
                Next widthIndex


                For onPosition As Integer =  _
                    0 To Me.SortKeys.Count - 1

                    recordPosition =  _
                        CInt(Val(SortKeys.Item(onPosition).ToString.Substring(Producer, SortMatch.Length)))
                    If recordPosition >= 0 Then
                        Owner.RecordIndex = recordPosition
                        Owner.Values = Owner.Records.Item(Owner.RecordIndex)
                        SortRowE.Add(Owner.Values)
                        If Owner.Buffers IsNot Nothing Then
                            If Owner.Buffers.RowIndexMap IsNot Nothing Then
                                ' Buffers.RowIndexMap is only overwritten within its current length. It
                                ' maps each sorted position to the record's former position.
                                If SortRowE.Count <= Owner.Buffers.RowIndexMap.Count Then
                                    Owner.Buffers.RowIndexMap.Item(SortRowE.Count - 1) = recordPosition
                                End If
                            End If
                        End If
                        ' When keys are kept, each suffix is rewritten to the record's new
                        ' position, so the suffixes in Entries match the reordered Records and the
                        ' old row number is no longer in the key.
                        If Me.AppendRowNumbers Then
                            iter = SortRowE.Count - 1
                            Me.SortKeys.Item(onPosition) =  _
                                Me.SortKeys.Item(onPosition).ToString.Substring(0, Producer) &  _
                                (iter.ToString(StringTable.GetString(-1894282067)))
                        End If
                    Else
                        ' A key whose suffix gives no record position fails the build before
                        ' Records is replaced, so no record is lost.
                        Throw New InvalidOperationException(StringTable.GetString(-1894282077))
                    End If
                Next onPosition


                Owner.Records = Nothing
                Owner.Records = SortRowE
                ' Without ExportColumns since the last Reset, both key lists are dropped here and
                ' Keys and Entries are Nothing after the build.
                If Me.AppendRowNumbers = False Then
                    Me.SortKeys = Nothing
                    Me.GroupKeys = Nothing
                Else
                    If Owner.Cursors.KeyColumnList IsNot Nothing Then
                        ' When the exported columns differ in count from the sort columns, keys
                        ' are rebuilt in the new record order from KeyColumnList, using raw values
                        ' (no type formatting) and the width at the same position in ColumnWidths;
                        ' the suffix is the record's new position.
                        If Me.ColumnIndexes.Count <> Owner.Cursors.KeyColumnList.Count Then
                            Me.SortKeys = New ObjectList
                            Me.GroupKeys = New ObjectList
                            For rowPosition As Integer = 0 To Owner.Records.Count - 1
                                Owner.RecordIndex = rowPosition
                                Owner.Values =  _
                                    Owner.Records.Item(Owner.RecordIndex)
                                groupKey = String.Empty
                                For columnPosition As Integer =  _
                                    0 To Owner.Cursors.KeyColumnList.Count - 1
                                    keyText =  _
                                        Owner.GetValue(CInt(Owner.Cursors.KeyColumnList.Item(columnPosition)))
                                    keyWidth = CInt(ColumnWidths.Item(columnPosition))
                                    Select Case keyWidth
                                        Case Is = 20
                                            If keyText.Length < 20 Then
                                                groupKey =  _
                                                    String.Concat(groupKey, keyText, padding.Substring(0, 20 - keyText.Length))
                                            Else
                                                groupKey &=  _
                                                    keyText.Substring(0, 20)
                                            End If
                                        Case Else
                                            If keyText.Length > keyWidth Then
                                                keyText = keyText.Substring(0, keyWidth)
                                            End If
                                            groupKey &= keyText
                                            groupKey &= padding.Substring(0, keyWidth - keyText.Length)
                                    End Select
                                Next columnPosition

                                If GetIsActive() = False Then
                                    groupKey = groupKey.ToUpper
                                End If
                                Me.GroupKeys.Add(groupKey)

                                groupKey &= (rowPosition.ToString(StringTable.GetString(-1894282067)))
                                Me.SortKeys.Add(groupKey)

                            Next rowPosition
                        Else
                            ' Otherwise each group key is the sort key without its suffix: its
                            ' first Producer characters.
                            If GroupKeys Is Nothing = False Then GroupKeys.Clear() : GroupKeys = Nothing
                            Me.GroupKeys = New ObjectList
                            For CountRows = 0 To SortKeys.Count - 1
                                GroupKeys.Add(SortKeys.Item(CountRows).ToString.Substring(0, Producer))
                            Next CountRows
                        End If
                    End If
                    ' Repeat numbers count runs of consecutive equal keys, so keys A, A, B get
                    ' repeat numbers 0, 1 and 0; equal keys get increasing numbers only when they
                    ' sit next to each other in GroupKeys.
                    Dim duplicateCount As Integer = 0
                    Dim previousKey As String = CInt(0)
                    For cntr As Integer = 0 To Me.GroupKeys.Count - 1
                        If GroupKeys.Item(cntr).ToString = previousKey Then
                            duplicateCount += 1
                        Else
                            previousKey = GroupKeys.Item(cntr).ToString
                            duplicateCount = 0
                        End If
                        GroupKeys.Item(cntr) =  _
                            GroupKeys.Item(cntr).ToString & duplicateCount.ToString((StringTable.GetString(-1894282067)))
                    Next cntr
                End If
                ' More than 10000 rows triggers a full garbage collection once the list is
                ' released.
                If SortRowE.Count > 10000 Then
                    SortRowE = Nothing
                    GC.Collect()

                Else
                    SortRowE = Nothing

                End If
                ' The owner's cursor is left at the record count after a build.
                Owner.Cursor = Owner.Records.Count

                ' IsBuilt now blocks ExportColumns until the next Reset.
                IsBuilt = True
            Catch ex As Exception
                ' When ReportErrors is false the error is reported and rethrown. Otherwise it is only
                ' logged and the method returns False.
                If Not Owner.ErrorHandler.ReportErrors Then
                    Owner.ErrorHandler.SetLastException(ex)
                    Success = False
                    Throw New InvalidOperationException(ex.Message)
                End If
                Success = False
                ErrorLogger.LogError(ex, String.Empty)
                GoTo EndProcessingNow
            End Try

            ' Reached only when the inner Try completes; after a logged error the GoTo skips it
            ' and IndexDirty keeps its value.
            Owner.Cursors.IndexDirty = False
        Catch ex As Exception
            ' Success is still True only for errors raised outside the inner Try (the type scan,
            ' the shrink, the padding); those are recorded and rethrown. The exception thrown by
            ' the inner handler arrives here with Success already False, so it ends in a return of
            ' False.
            If Success = True Then
                Owner.ErrorHandler.SetLastException(ex)
                Success = False
                Throw New InvalidOperationException(ex.Message)
            End If
        End Try
EndProcessingNow:
        Return Success

    End Function

    ''' <summary>
    ''' Copies the sorter's key column positions and types from Owner.Sorter into the cursors'
    ''' KeyColumnList and KeyTypeList and sets AppendRowNumbers so the next build keeps its keys. It
    ''' belongs after the columns are added and before the build; after a build it fails until
    ''' Reset.
    ''' </summary>
    Public Function ExportColumns() As Boolean
        Dim Success As Boolean
        Dim columnType As Integer

        Try
            Success = True
            If Not Owner.Schema.ValidateFlag(StringTable.GetString(-1894265998), False) Then Success = False : GoTo EndProcessingNow

            If IsBuilt = True Then Throw New InvalidOperationException(StringTable.GetString(-1894266026))
            AppendRowNumbers = True
            ' And evaluates both sides; this check raises its own error only when both lists are
            ' Nothing.
            If Owner.Cursors.KeyColumnList Is Nothing And Owner.Sorter.ColumnIndexes Is Nothing Then
                Throw New InvalidOperationException(StringTable.GetString(-1894267754))
            End If
            ' Both cursor lists are replaced on each call, so exporting twice leaves one copy of
            ' the columns.
            Owner.Cursors.KeyColumnList = New ObjectList
            Owner.Cursors.KeyTypeList = New ObjectList
            For columnPosition As Integer = 0 To Owner.Sorter.ColumnIndexes.Count - 1
                Owner.Cursors.KeyColumnList.Add(Owner.Sorter.ColumnIndexes.Item(columnPosition))
                columnType = Owner.Sorter.ColumnTypes.Item(columnPosition)
                Owner.Cursors.KeyTypeList.Add(columnType)
            Next columnPosition
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
            Success = False
        End Try
EndProcessingNow:
        Return Success
    End Function

#End Region


End Class
