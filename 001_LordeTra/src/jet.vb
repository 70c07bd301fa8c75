''' <summary>
''' Collects column definitions before a table is opened, turns them into per-table header layouts
''' on opening, and then serves per-column settings and name-based value lookups for the owning
''' Table. AddColumn works only while the editor is closed: it normalises each name, appends it to a
''' holder in PendingColumns, and pushes one default into each per-column list of the owner's
''' Schema.ColumnData. Open marks the editor open and has SchemaInitializer build the TableLayouts
''' in ColumnData.BookPanelControl. It then selects the first layout as CurrentTable, checks its
''' headers and opens storage. From then on the row-indexed getters and setters, ValidateFlag and
''' RowCursor's calls need the open state, which AddColumn refuses.
''' </summary>
Public NotInheritable Class FieldSchemaEditor

    ''' <summary>
    ''' DatabaseSource entries; Open adds Session.FileInfo and CheckDuplicateHeaders walks them
    ''' alongside BookPanelControl by the same index.
    ''' </summary>
    Friend Tables As ObjectList
    Friend Initializer As SchemaInitializer
    Friend Session As Table
    ''' <summary>
    ''' Per-column lists kept in step by position: AddColumn appends one entry to ten of them, so
    ''' index n in each describes column n; BookPanelControl instead holds the TableLayouts built by
    ''' SchemaInitializer.
    ''' </summary>
    Friend ColumnData As ToolbarControlSet
    ''' <summary>
    ''' The layout chosen by Open (BookPanelControl index 0); its Headers count bounds every row
    ''' check, and its Aliases and Defaults serve LookupValue and SetLookupValue.
    ''' </summary>
    Friend CurrentTable As TableLayout
    ''' <summary>
    ''' Holder that AddColumn appends names to and checks duplicates against; a new one is started
    ''' whenever the owner's Schema.IsDirty is False.
    ''' </summary>
    Friend CurrentColumns As ControlSetHolder
    ''' <summary>
    ''' Holders in order of creation; SchemaInitializer needs at least one and sizes the layouts
    ''' from the first.
    ''' </summary>
    Friend PendingColumns As ObjectList
    ''' <summary>
    ''' When True, ValidateFlag rejects callers that pass allowExclusive = False.
    ''' </summary>
    Friend IsExclusive As Boolean = False
    Friend IsReadOnly As Boolean = False
    ''' <summary>
    ''' Set by Open and never cleared here, so it also stays True when Open returns False, and a
    ''' second Open then throws.
    ''' </summary>
    Friend _isOpen As Boolean
    Friend IsDirty As Boolean = False
    Friend EnabledState As Boolean = False

    ''' <summary>
    ''' Creates all eleven ColumnData lists empty and keeps the owning Table; any exception is only
    ''' logged, so later members may meet Nothing.
    ''' </summary>
    Friend Sub New(ByRef owner As Table)
        Try
            Session = owner
            Tables = New ObjectList
            Initializer = New SchemaInitializer(owner)
            ColumnData = New ToolbarControlSet
            ColumnData.ToolStripControl = New ObjectList
            ColumnData.TopicsButtonControl = New ObjectList
            ColumnData.BookmarkButtonControl = New ObjectList
            ColumnData.SeparatorControl = New ObjectList
            ColumnData.UpdateButtonControl = New ObjectList
            ColumnData.AlertButtonControl = New ObjectList
            ColumnData.SideBySideButtonControl = New ObjectList
            ColumnData.ToolTipControl = New ObjectList
            ColumnData.FrameControl = New ObjectList
            ColumnData.MainControl = New ObjectList
            ColumnData.BookPanelControl = New ObjectList
            IsDirty = False
            PendingColumns = New ObjectList
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Sub

#Region "Other names"

    ' The files reach the schema under words of their own. Each name below hands on to the member
    ' that does the work: AddColumn and SetColumnFlags define the columns, Open builds them,
    ' ValidateFlag checks the schema is open, ColumnData holds the per-column lists and
    ' CurrentTable the field names.

    Friend IsEditing As Boolean = False
    Friend IsEOF As Boolean = False
    Friend IsBOF As Boolean = False

    Public Sub DefineField(ByVal row As Integer, ByVal fieldvalue As String)
        AddColumn(row, fieldvalue)
    End Sub

    Public Sub DefineField(ByVal row As Integer, ByVal fieldType As Table.FieldType)
        SetColumnFlags(row, fieldType)
    End Sub

    Public Sub SetupColumn(ByVal row As Integer, ByVal fieldvalue As String)
        AddColumn(row, fieldvalue)
    End Sub

    Public Sub SetupColumn(ByVal row As Integer, ByVal fieldType As Table.FieldType)
        SetColumnFlags(row, fieldType)
    End Sub

    Public Sub CreateFieldEntries()
        Open()
    End Sub

    Public Sub SetDefaultArray()
        Open()
    End Sub

    Friend Function IsDataAvailable(ByVal caller As String, ByVal allowExclusive As Boolean) As Boolean
        Return ValidateFlag(caller, allowExclusive)
    End Function

    Friend Function HasEntry(ByVal caller As String, ByVal allowExclusive As Boolean) As Boolean
        Return ValidateFlag(caller, allowExclusive)
    End Function

    Friend Function ValidateState(ByVal caller As String, ByVal allowExclusive As Boolean) As Boolean
        Return ValidateFlag(caller, allowExclusive)
    End Function

    Friend ReadOnly Property IsReady() As Boolean
        Get
            Return _isOpen
        End Get
    End Property

    Friend ReadOnly Property Owner() As Table
        Get
            Return Session
        End Get
    End Property

    Friend ReadOnly Property Columns() As ToolbarControlSet
        Get
            Return ColumnData
        End Get
    End Property

    Friend ReadOnly Property Layout() As ToolbarControlSet
        Get
            Return ColumnData
        End Get
    End Property

    Friend ReadOnly Property DefaultRecord() As ToolbarControlSet
        Get
            Return ColumnData
        End Get
    End Property

    Friend ReadOnly Property Fields() As TableLayout
        Get
            Return CurrentTable
        End Get
    End Property

    Friend ReadOnly Property FieldSet() As TableLayout
        Get
            Return CurrentTable
        End Get
    End Property

    ''' <summary>True when a column was defined as Binary.</summary>
    Public Function HasBinaryColumns() As Boolean
        ' Columns added by AddColumn start at -1 here, and SetColumnFlags later stores their
        ' FieldType.
        For Each fieldType As Object In ColumnData.AlertButtonControl
            If CInt(fieldType) = Table.FieldType.Binary Then Return True
        Next
        Return False
    End Function

#End Region

    Public Function GetColumnName(ByVal row As Integer) As String
        GetColumnName = StringTable.GetString(-1894272065)
    End Function

    ''' <summary>
    ''' Each column name must be added before Open, and names are matched case-insensitively against
    ''' the current holder, so "Id" after "ID" throws.
    ''' </summary>
    Public Sub AddColumn(ByVal row As Integer, ByVal fieldvalue As String)
        Dim newval As String
        Dim c As Integer
        Dim i As Integer
        Dim x As Integer
        Try
            ' Once the editor is open, EnsureNotOpen logs and returns False, and the call quietly
            ' adds nothing.
            If Not EnsureNotOpen(StringTable.GetString(-1894272085)) Then Exit Sub

            newval = fieldvalue
            ' The For bound is fixed from the starting length, but the string shrinks as
            ' characters are removed, so the extra i < Length - 1 test keeps Substring(i + 1, 1)
            ' in range.
            For i = 0 To newval.Length - 2
                If i < newval.Length - 1 AndAlso newval.Substring(i, 1) = StringTable.GetString(-1894272102) _
                        AndAlso newval.Substring(i + 1, 1) >= StringTable.GetString(-1894297362) _
                        AndAlso newval.Substring(i + 1, 1) <= StringTable.GetString(-1894272110) Then
                    ' Removes the marker at i and keeps the following character, which now sits at
                    ' i; the loop then moves on to i + 1.
                    newval = newval.Substring(0, i) & newval.Substring(i + 1, newval.Length - i - 1)
                End If
            Next i
            c = 0
            ' Unlike the For loop above, Do While re-reads the length each pass, so removals and
            ' replacements are reflected at once.
            Do While c <= newval.Length - 2
                If newval.Substring(c, 2) = StringTable.GetString(-1894272118) Then
                    ' Drops the first character of the matched pair and steps past the second, so
                    ' that character is not examined again by the ElseIf branch.
                    newval = newval.Substring(0, c) & newval.Substring(c + 1, newval.Length - c - 1)
                    c += 1
                ElseIf newval.Substring(c, 1) = StringTable.GetString(-1894272102) And Not newval.Substring(c + 1, 1) = StringTable.GetString(-1894272102) Then
                    ' A lone marker not followed by another is replaced by a StringTable string,
                    ' and the index steps over only one character of it.
                    newval = newval.Substring(0, c) & StringTable.GetString(-1894293728) & newval.Substring(c + 1, newval.Length - c - 1)
                    c += 1
                Else
                    c += 1
                End If
            Loop

            ' Starting a fresh holder here decides how names are grouped; SchemaInitializer later
            ' puts the n-th name of every holder into layout n.
            If Not Session.Schema.IsDirty Then
                CurrentColumns = New ControlSetHolder
                PendingColumns.Add(CurrentColumns)
            End If

            For x = 0 To CurrentColumns._controls.Count - 1
                If newval.ToUpper = CStr(CurrentColumns._controls(x)).ToUpper Then
                    Throw New InvalidOperationException(StringTable.GetString(-1894272003))
                End If
            Next

            ' These ten Adds must stay together: GetColumnValue, GetColumnType and GetColumnFlags
            ' index the lists by the same column position.
            Session.Schema.ColumnData.ToolStripControl.Add(Table.FieldType.Text)
            Session.Schema.ColumnData.TopicsButtonControl.Add(String.Empty)
            Session.Schema.ColumnData.BookmarkButtonControl.Add(Session.Buffers.Formatter.EmptyValue())
            Session.Schema.ColumnData.SeparatorControl.Add(String.Empty)
            Session.Schema.ColumnData.AlertButtonControl.Add(-1)
            Session.Schema.ColumnData.ToolTipControl.Add(Table.NullPolicy.NoNullsAllowed)
            Session.Schema.ColumnData.SideBySideButtonControl.Add(-1)
            Session.Schema.ColumnData.UpdateButtonControl.Add(String.Empty)
            Session.Schema.ColumnData.MainControl.Add(False)
            Session.Schema.ColumnData.FrameControl.Add(Table.IndexKind.NotIndexed)
            CurrentColumns._controls.Add(newval)
        Catch ex As Exception
            ' With ContinueOnError False, the error is rethrown as an InvalidOperationException
            ' with only its message, and nothing is logged here.
            If Not Session.ErrorHandler.ContinueOnError Then
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the string slot filled with String.Empty by AddColumn; any failure is logged and
    ''' String.Empty is returned.
    ''' </summary>
    Public Function GetColumnValue(ByVal row As Integer) As String
        GetColumnValue = String.Empty
        Try
            If Not _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894272202))
            End If

            ' Only -1 is screened for below; with 3 headers, rows 0 to 2 pass and row 3 throws
            ' with the row and the header count in the message.
            If row = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If
            If row > Session.Schema.CurrentTable.Headers.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894272185) & row.ToString & _
                    StringTable.GetString(-1894284473) & CStr(Session.Schema.CurrentTable.Headers.Count))
            End If

            GetColumnValue = CStr(ColumnData.UpdateButtonControl(row))
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Function

    Public Sub SetColumnValue(ByVal row As Integer, ByVal fieldvalue As String)
        Try
            If Not _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894272202))
            End If

            If row = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If
            If row > Session.Schema.CurrentTable.Headers.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894272185) & row.ToString & _
                    StringTable.GetString(-1894284473) & CStr(Session.Schema.CurrentTable.Headers.Count))
            End If
            ColumnData.UpdateButtonControl(row) = fieldvalue
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the NullPolicy held in SideBySideButtonControl, which AddColumn seeds with -1; on
    ''' failure it logs and returns the enum's zero value.
    ''' </summary>
    Protected Function GetColumnType(ByVal row As Integer) As Table.NullPolicy
        Try
            If Not _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265708))
            End If

            If row = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If
            If row > Session.Schema.CurrentTable.Headers.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265810) & row.ToString & _
                    StringTable.GetString(-1894284473) & CStr(Session.Schema.CurrentTable.Headers.Count))
            End If
            ' The value is read from this editor's ColumnData, while SetColumnType below writes
            ' through Session.Schema.ColumnData.
            GetColumnType = CType(ColumnData.SideBySideButtonControl(row), Table.NullPolicy)
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Function

    Protected Sub SetColumnType(ByVal row As Integer, ByVal property_value As Table.NullPolicy)
        Try
            If Not _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265746))
            End If

            If row = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If
            If row > Session.Schema.CurrentTable.Headers.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265810) & row.ToString & _
                    StringTable.GetString(-1894284473) & CStr(Session.Schema.CurrentTable.Headers.Count))
            End If
            Session.Schema.ColumnData.SideBySideButtonControl(row) = property_value
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Returns EnabledState when open; when closed it logs and returns False.
    ''' </summary>
    Public Function IsEnabled() As Boolean
        Try
            If Not _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265469))
            End If
            IsEnabled = EnabledState
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Function

    Public Sub SetEnabled(ByVal value As Boolean)
        Try
            If Not _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265570))
            End If
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' On failure it logs and returns the FieldType zero value, not the -1 that AddColumn stored.
    ''' </summary>
    Public Function GetColumnFlags(ByVal row As Integer) As Table.FieldType
        Try
            If Not _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265164))
            End If

            If row = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If
            If row > Session.Schema.CurrentTable.Headers.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265130) & row.ToString & _
                    StringTable.GetString(-1894284473) & CStr(Session.Schema.CurrentTable.Headers.Count))
            End If
            GetColumnFlags = CType(ColumnData.AlertButtonControl(row), Table.FieldType)
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Function

    ''' <summary>
    ''' Because it requires the open state, the DefineField and SetupColumn overloads that take a
    ''' FieldType can only be used after Open.
    ''' </summary>
    Public Sub SetColumnFlags(ByVal row As Integer, ByVal property_value As Table.FieldType)
        Try
            If Not _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265318))
            End If

            If row = -1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894284413))
            End If
            If row > Session.Schema.CurrentTable.Headers.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265130) & row.ToString & _
                    StringTable.GetString(-1894284473) & CStr(Session.Schema.CurrentTable.Headers.Count))
            End If
            ColumnData.AlertButtonControl(row) = property_value
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Open returns True only when initialisation, the duplicate-header check and OpenCurrentTable
    ''' all succeed; the nested Try means failures in the inner steps still leave _isOpen set.
    ''' </summary>
    Public Function Open() As Boolean
        Try
            Open = True
            If _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894264909))
            End If
            ' Set before Initialize so that a second Open, even after a failed first one, is
            ' refused by the check above.
            _isOpen = True
            Initializer.Initialize()
            Try
                ' Session.FileInfo is put into Tables and read back from index 0, which becomes
                ' the source that CurrentTable below is paired with.
                Tables.Add(Session.FileInfo)
                Session.FileInfo = CType(Tables(0), DatabaseSource)
                CurrentTable = CType(ColumnData.BookPanelControl(0), TableLayout)
                ' Session.Tags shares the current table's header list.
                Session.Tags = CurrentTable.Headers
                ' CheckDuplicateHeaders rethrows InvalidOperationException, which lands in the
                ' inner Catch and makes Open return False, or rethrows when ContinueOnError is
                ' False.
                CheckDuplicateHeaders()
                If Not OpenCurrentTable() Then
                    Open = False
                    Exit Function
                End If
            Catch ex As Exception
                If Not Session.ErrorHandler.ContinueOnError Then
                    Throw New InvalidOperationException(ex.Message)
                End If
                ErrorLogger.Log(ex, String.Empty)
                Open = False
            End Try
        Catch ex As Exception
            If Not Session.ErrorHandler.ContinueOnError Then
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.Log(ex, String.Empty)
            Open = False
        End Try
    End Function

    ''' <summary>
    ''' Finds a field by name and returns its value from Session.Values for the current record,
    ''' logging and returning String.Empty when the name is absent or no record is positioned.
    ''' </summary>
    Friend Function LookupValue(ByVal fname As String) As String
        Dim s As String
        LookupValue = String.Empty
        Try
            If Session.RecordIndex < 0 AndAlso Session.RecordIndex < 0 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894264850))
            End If
            ' Aliases holds each header uppercased and fitted to 20 characters, then sorted, so
            ' the name is shaped the same way before the BinarySearch.
            Dim index As Integer = CurrentTable.Aliases.BinarySearch(TextFormatHelper.FitToWidth(fname.ToUpper, 20))
            If index >= 0 Then
                s = CStr(CurrentTable.Defaults(index))
                ' Each Defaults entry is a 20-character name followed by a 5-character position.
                ' For a header at position 2, Substring(20, 5) holds that 2, Val parses it, and
                ' Session.Values(2) is returned; this relies on Aliases and Defaults sorting to
                ' the same index.
                LookupValue = CStr(Session.Values(CInt(Val(s.Substring(20, 5)))))
                Exit Function
            End If
            Throw New InvalidOperationException(StringTable.GetString(-1894265071) & fname & StringTable.GetString(-1894264977))
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Function

    ''' <summary>
    ''' Writes a value by field name into Session.Values and marks the current record in
    ''' Session.Modified2.
    ''' </summary>
    Public Sub SetLookupValue(ByVal fname As String, ByVal fvalue As String)
        Dim index As Integer
        Dim entry As Object
        Try
            If Session.RecordIndex < 0 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894265024))
            End If
            index = CurrentTable.Aliases.BinarySearch(TextFormatHelper.FitToWidth(fname.ToUpper, 20))
            If index >= 0 Then
                entry = CurrentTable.Defaults(index)
                ' The position is read through a late-bound call on the Defaults entry, by a
                ' method name from StringTable, with arguments 20 and 5, matching the slice
                ' LookupValue takes directly.
                Session.Values(CInt(Val(CallByName(entry, StringTable.GetString(-1894266649), CallType.Get, 20, 5)))) = fvalue
                Session.Modified2(Session.RecordIndex) = Defaults.DefaultIndex
                Exit Sub
            End If
            Throw New InvalidOperationException(StringTable.GetString(-1894265071) & fname & StringTable.GetString(-1894264977))
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Text, Xml and Html sources return True without touching storage; any other kind must pass
    ''' Storage.Prepare(True) before its connection is opened.
    ''' </summary>
    Public Function OpenCurrentTable() As Boolean
        Try
            OpenCurrentTable = True
            Select Case Session.FileInfo.State()
                Case Table.SchemaKind.Text, Table.SchemaKind.Xml, Table.SchemaKind.Html
                    Exit Function
                Case Else
                    If Not Session.Storage.Prepare(True) Then
                        OpenCurrentTable = False
                        Exit Function
                    End If
                    Session.Storage.Connection.Open()
            End Select
        Catch ex As Exception
            ' Errors go to the session's ErrorHandler rather than ErrorLogger, and the result is
            ' False.
            Session.ErrorHandler.Handle(ex)
            OpenCurrentTable = False
        End Try
    End Function

    ''' <summary>
    ''' Guard for members that may run only before Open; returns False and logs, rather than
    ''' throwing, when already open.
    ''' </summary>
    Friend Function EnsureNotOpen(ByVal caller As String) As Boolean
        Try
            EnsureNotOpen = True
            If _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894266665) & caller)
            End If
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
            EnsureNotOpen = False
        End Try
    End Function

    ''' <summary>
    ''' Guard for members that need an open schema. It returns False and logs when the schema is
    ''' closed, or when IsExclusive is set and the caller passed allowExclusive = False.
    ''' </summary>
    Friend Function ValidateFlag(ByVal caller As String, ByVal allowExclusive As Boolean) As Boolean
        Try
            ValidateFlag = True
            If Not _isOpen Then
                Throw New InvalidOperationException(StringTable.GetString(-1894278449) & caller)
            End If
            If Not allowExclusive And IsExclusive Then
                Throw New InvalidOperationException(caller & StringTable.GetString(-1894266756))
            End If
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
            ValidateFlag = False
        End Try
    End Function

    ''' <summary>
    ''' Rejects two headers in one table that differ only by case, for sources whose reader is not
    ''' headerless.
    ''' </summary>
    Private Sub CheckDuplicateHeaders()
        Dim i As Integer
        Dim source As DatabaseSource
        Dim fname As String
        Dim c As Integer
        Dim x As Integer
        Dim fname2 As String
        Try
            ' FileInfo and CurrentTable are switched to each entry in turn, so on return they hold
            ' the entry last visited.
            Session.FileInfo = Nothing
            For i = 0 To Tables.Count - 1
                source = CType(Tables(i), DatabaseSource)
                Session.FileInfo = source
                CurrentTable = CType(ColumnData.BookPanelControl(i), TableLayout)
                If Not Session.FileInfo.Reader.IsHeaderless() Then
                    For c = 0 To CurrentTable.Headers.Count - 1
                        fname = CStr(CurrentTable.Headers(c))
                        For x = c + 1 To CurrentTable.Headers.Count - 1
                            fname2 = CStr(CurrentTable.Headers(x))
                            If fname.ToUpper = fname2.ToUpper Then
                                Throw New InvalidOperationException(StringTable.GetString(-1894266424) & fname & StringTable.GetString(-1894266591))
                            End If
                        Next x
                    Next c
                End If
                ' Returns after the first entry of Tables, so only index 0 is examined.
                Exit Sub
            Next i
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
            ' Only InvalidOperationException is passed on to Open; other errors are just logged.
            If TypeOf ex Is InvalidOperationException Then Throw
        End Try
    End Sub

End Class

''' <summary>
''' Builds the TableLayouts for the owning Table's schema from the holders collected by AddColumn;
''' Open calls Initialize once.
''' </summary>
Friend NotInheritable Class SchemaInitializer

    Private _session As Table

    Friend Sub New(ByRef owner As Table)
        Try
            _session = owner
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the schema's IsDirty, then fills layouts in two passes; each pass has its own Try, so
    ''' a failure in the first is logged and the second still runs on whatever layouts exist.
    ''' </summary>
    Friend Sub Initialize()
        _session.Schema.IsDirty = False
        Dim holder As ControlSetHolder
        Dim i As Integer
        Dim newLayout As TableLayout
        Dim h As Integer
        Dim current As ControlSetHolder
        Dim fname As String
        Dim target As TableLayout
        Dim c As Integer
        Dim t As Integer
        Dim entry As TableLayout
        Dim x As Integer
        Dim padded As String
        Try
            ' With no AddColumn call before Open, this throws, is logged, and no layouts are made,
            ' so Open later fails reading BookPanelControl(0).
            If _session.Schema.PendingColumns.Count = 0 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894266541))
            End If
            holder = CType(_session.Schema.PendingColumns(0), ControlSetHolder)
            ' One layout is created per name in the first holder.
            For i = 0 To holder._controls.Count - 1
                newLayout = New TableLayout
                newLayout.Headers = New ObjectList
                newLayout.Aliases = New ObjectList
                newLayout.Defaults = New ObjectList
                _session.Schema.ColumnData.BookPanelControl.Add(newLayout)
            Next i
            ' Holder names are spread by position: holders [A, B] and [C, D] give layout 0 headers
            ' A, C and layout 1 headers B, D. A later holder longer than the first makes
            ' BookPanelControl(c) fail, which is logged and ends the pass.
            For h = 0 To _session.Schema.PendingColumns.Count - 1
                current = CType(_session.Schema.PendingColumns(h), ControlSetHolder)
                For c = 0 To current._controls.Count - 1
                    fname = CStr(current._controls(c))
                    target = CType(_session.Schema.ColumnData.BookPanelControl(c), TableLayout)
                    target.Headers.Add(fname)
                Next c
            Next h
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try

        Try
            For t = 0 To _session.Schema.ColumnData.BookPanelControl.Count - 1
                entry = CType(_session.Schema.ColumnData.BookPanelControl(t), TableLayout)
                For x = 0 To entry.Headers.Count - 1
                    ' Headers are fitted to 20 characters so that a fixed Substring(20, 5) can
                    ' find the position field appended below.
                    padded = TextFormatHelper.FitToWidth(CStr(entry.Headers(x)), 20)
                    entry.Aliases.Add(padded.ToUpper)
                    ' The header's position in its layout is formatted and fitted to 5 characters;
                    ' Defaults keeps the header in its original case while Aliases holds the
                    ' uppercased form.
                    padded &= TextFormatHelper.FitToWidth(x.ToString(StringTable.GetString(-1894266127)), 5)
                    entry.Defaults.Add(padded)
                Next x
                ' Both lists are sorted so LookupValue can BinarySearch Aliases and use the found
                ' index in Defaults.
                entry.Aliases.Sort()
                entry.Defaults.Sort()
            Next t
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Sub

End Class

''' <summary>
''' Keeps a list of row numbers for the owning Table and reads records through its Storage, guarding
''' most calls with the schema's ValidateFlag.
''' </summary>
Public NotInheritable Class RowCursor

    ''' <summary>
    ''' Row numbers kept as strings in the order AddRow accepted them, duplicates included.
    ''' </summary>
    Friend RowIds As ObjectList
    Private _session As Table

    Friend Sub New(ByRef owner As Table)
        Try
            _session = owner
            RowIds = New ObjectList
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a row only when the schema is open and not exclusive, and when the row is below the
    ''' current table's header count.
    ''' </summary>
    Public Function AddRow(ByVal row As Integer) As Boolean
        Try
            AddRow = True
            If Not _session.Schema.ValidateFlag(StringTable.GetString(-1894267856), False) Then
                AddRow = False
                Exit Function
            End If
            If row > _session.Schema.CurrentTable.Headers.Count - 1 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894267885) & row.ToString & Defaults.DefaultText)
            End If
            RowIds.Add(row.ToString)
        Catch ex As Exception
            ' With ContinueOnError False, the ErrorHandler sees the error first and it is then
            ' rethrown; otherwise it is logged and False is returned.
            If Not _session.ErrorHandler.ContinueOnError Then
                _session.ErrorHandler.Handle(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.Log(ex, String.Empty)
            AddRow = False
        End Try
    End Function

    ''' <summary>The key fields (AddRow) under the name DataTransfer's database writes use.</summary>
    Friend ReadOnly Property KeyFields() As ObjectList
        Get
            Return RowIds
        End Get
    End Property

    Public Function SearchColumnSet(ByVal row As Integer) As Boolean
        Return AddRow(row)
    End Function

    ''' <summary>
    ''' Replaces the list instead of clearing it, so a list taken earlier through KeyFields keeps
    ''' its old rows.
    ''' </summary>
    Public Function ResetRows() As Boolean
        Try
            ResetRows = True
            If Not _session.Schema.ValidateFlag(StringTable.GetString(-1894267817), False) Then
                ResetRows = False
                Exit Function
            End If
            RowIds = New ObjectList
        Catch ex As Exception
            ErrorLogger.Log(ex, String.Empty)
            ResetRows = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the result of ReadRecord(False), or -1 when the schema check fails, when no record
    ''' is left, or when an error is absorbed under ContinueOnError.
    ''' </summary>
    Public Function ReadNextRecord() As Integer
        Try
            If Not _session.Schema.ValidateFlag(StringTable.GetString(-1894267469), False) Then
                ReadNextRecord = -1
                Exit Function
            End If
            ' Storage is prepared once per session with AutoConnect off; IsPrepared stops later
            ' reads from preparing it again.
            If Not _session.IsPrepared Then
                _session.Storage.AutoConnect = False
                _session.Storage.Prepare(False)
                _session.IsPrepared = True
            End If
            ' Items are loaded from the owner before moving and saved back only after a record is
            ' read; at the end of data the save is skipped.
            _session.Transaction.LoadItemsFromOwner()
            If Not _session.Storage.MoveNext() Then
                ReadNextRecord = -1
                Exit Function
            End If
            ReadNextRecord = _session.Storage.ReadRecord(False)
            _session.Transaction.SaveItemsToOwner()
        Catch ex As Exception
            If Not _session.ErrorHandler.ContinueOnError Then
                _session.ErrorHandler.Handle(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.Log(ex, String.Empty)
            ReadNextRecord = -1
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as ReadNextRecord but without the ValidateFlag check, and it passes True to
    ''' ReadRecord.
    ''' </summary>
    Public Function ReadFirstRecord() As Integer
        Try
            If Not _session.IsPrepared Then
                _session.Storage.AutoConnect = False
                _session.Storage.Prepare(False)
                _session.IsPrepared = True
            End If
            _session.Transaction.LoadItemsFromOwner()
            If Not _session.Storage.MoveNext() Then
                ReadFirstRecord = -1
                Exit Function
            End If
            ReadFirstRecord = _session.Storage.ReadRecord(True)
            _session.Transaction.SaveItemsToOwner()
        Catch ex As Exception
            If Not _session.ErrorHandler.ContinueOnError Then
                _session.ErrorHandler.Handle(ex)
                Throw New InvalidOperationException(ex.Message)
            End If
            ErrorLogger.Log(ex, String.Empty)
            ReadFirstRecord = -1
        End Try
    End Function

End Class
