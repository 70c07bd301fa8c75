Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO.FileSystem

Public Class CyviTia
    ''' <summary>
    ''' A public enum - eFields - must be 'defined in the caller' - as a public enum duplicating the exact field names being used. This code must be appended to the end of
    ''' lanmeFen's cyviTiaFieldMap.vb file within the CyviTia.vb namespace. Pls follow this comment code with the defined constant as INDEX This is the new enum format.
    ''' </summary>
    Public Enum eField
        ''' <summary>
        ''' -1 is the value FieldWithValidate and AsyncField reject as an undefined field.
        ''' </summary>
        FieldIsNotDefined = -1
        None = 0
    End Enum
    Public Enum DataType
        [Text] = 0
        DateTime = 1
        DateOnly = 2
        TimeOnly = 3
        Currency = 4
        Numeric = 5
        Tiny = 6
        Boolean_ = 7
        Single_ = 8
        SmallInt = 9
        Decimal_ = 10
        Double_ = 11
        Binary = 12
        ''' <summary>
        ''' The names the comparers and the ListView formatting use for the types above. UseFieldMap
        ''' is the -1 that FieldOverrideType holds until a type is set.
        ''' </summary>
        UseFieldMap = -1
        [Double] = Double_
        [Date] = DateOnly
        Time = TimeOnly
        BigInteger = Numeric
        UsesDouble = Double_
        UsesNumeric = Numeric
        UsesDecimal = Decimal_
        UsesBoolean = Boolean_
        UsesByte = Tiny
        UsesSingle = Single_
        UsesShort = SmallInt
        UsesLong = Numeric
        UsesDate = DateOnly
        UsesDateTime = DateTime
        UsesDateOptional = TimeOnly
    End Enum
    Public Enum dbFormat
        Unknown = 0
        CSV = 1
        DBF = 2
        JET = 3
        MDB = 4
        MYSQL = 5
        TAB = 6
        TEXT = 7
        XLS = 8
        ''' <summary>
        ''' Other names of the formats above: the three text formats that need no OLE DB
        ''' connection, and Jet.
        ''' </summary>
        cyviTia_CharDelimited = TAB
        cyviTia_FixedWidth = TEXT
        cyviTia_XML = CSV
        DELIMDQUOTE = TEXT
        JET_OLEDB_4_0 = JET
    End Enum
    ''' <summary>
    ''' No explicit values, so members number from 0 in declaration order. Inserting or
    ''' reordering a member shifts every value after it.
    ''' </summary>
    Public Enum Report_FontSize
        F8
        F8Bold
        F8BUL
        F10
        F10Bold
        F10BUL
        F12
        F12Bold
        F12BUL
        F14
        F14Bold
        F14BUL
    End Enum
    ''' <summary>
    ''' These numbers differ from DataType's (Currency is 1 here and 4 there), so a value of one
    ''' enum cannot be cast to the other.
    ''' </summary>
    Friend Enum Sorted_By
        Text = 0
        Currency = 1
        Numeric = 2
        DateTime = 3
        SmallInt = 4
        TinyInt = 5
        ''' <summary>
        ''' The names the lookup uses: its 20-digit key is the sort's Numeric key.
        ''' </summary>
        Decimal_ = Numeric
        [Double] = Numeric
        [Single] = Numeric
        Tiny = TinyInt
        DateOnly = DateTime
        TimeOnly = DateTime
    End Enum
    Public Enum Selection_Type
        Single_Selection = 0
        Multiple_Selection = 1
    End Enum

    Public Enum Schema_Allow_Nulls
        NullAllowed = 0
        NoNullsAllowed = 1
    End Enum
    Public Enum Schema_Is_Indexed
        NotIndexed = 0
        Indexed_NoDups = 1
        Indexed_AllowDups = 2
    End Enum

    ''' <summary>
    ''' Shared, so it is computed once when the type is first used and every CyviTia instance
    ''' sees the same value; no instance can hold its own.
    ''' </summary>
    Public Shared encryptkey As String = a_cyviTia_IO.KeyDecryptIt("000-000-000-000-000-0")

    ''' <summary>
    ''' Interop Access objects for manipulating the Select Field Enum Mapping Interface.
    ''' Also has local methods for manipulating the Idx in memory table Row's and index handlers.
    ''' </summary>
    ''' <remarks></remarks>
    Public Util As a_cyviTiaUtil
    Friend IO As a_cyviTia_IO
    Public Setup As a_cyviTiaSetup
    Public Report As a_cyviTiaReport
    Public Progress As a_cyviTiaProgress
    Public DB As a_cyviTia_DB
    Public Sort As a_cyviTiaSort
    Public ListView As a_cyviTiaListView
    Public Lookup As a_cyviTiaLookup
    Public Debug As a_cyviTiaDebug
    Public Update As a_cyviTiaUpdate
    Public Data As a_cyviTiaData
    Public Schema As a_cyviTiaSchema
    Friend _Count As Integer
    ''' <summary>
    ''' An Integer field starts at 0, not -1. Until Read, Write or the Index setter runs, _Index
    ''' is 0 while DataRow is still Nothing.
    ''' </summary>
    Friend _Index As Integer
    ''' <summary>
    ''' Also starts at 0 while AsyncDataRow is still Nothing. It moves independently of _Index.
    ''' </summary>
    Friend _AsyncIndex As Integer
    Public DataHolder As a_cyviTiaSet
    Friend NewDataHolder As a_cyviTiaSet
    Friend NewDataUpdated As a_cyviTiaSet
    Friend _MergedTable As CyviTia
    ''' <summary>
    ''' Starts True. Read sets it False and ReadMerge sets it True.
    ''' </summary>
    Public Read_IsMerged As Boolean = True
    Public ReadError As Boolean = False
    Friend DataUpdated As a_cyviTiaSet
    Friend DataRow As a_cyviTiaSet
    Friend AsyncDataRow As a_cyviTiaSet
    Friend DataFields As a_cyviTiaSet
    Friend DFields As a_cyviTiaSet
    Friend lvwColumnSorter As _lvwColumnSorter
    ''' <summary>
    ''' While True, FieldWithValidate and AsyncField read empty strings and drop writes, and
    ''' GetData returns Nothing.
    ''' </summary>
    Friend SkipThisDatabase As Boolean = False
    Friend ConnectionInitialized As Boolean = False

    ''' <summary>
    ''' Core class to cyviTiaDB Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Setup and IO are created first, and every helper except Debug receives Me.
        Try
            Setup = New a_cyviTiaSetup(Me)
            IO = New a_cyviTia_IO(Me)
            Util = New a_cyviTiaUtil(Me)
            Progress = New a_cyviTiaProgress(Me)
            DB = New a_cyviTia_DB(Me)
            ListView = New a_cyviTiaListView(Me)
            Sort = New a_cyviTiaSort(Me)
            Lookup = New a_cyviTiaLookup(Me)
            Debug = New a_cyviTiaDebug
            Update = New a_cyviTiaUpdate(Me)
            Data = New a_cyviTiaData(Me)
            Schema = New a_cyviTiaSchema(Me)
            DataHolder = New a_cyviTiaSet
            DataUpdated = New a_cyviTiaSet
            Report = New a_cyviTiaReport(Me)
            lvwColumnSorter = New _lvwColumnSorter(Me)
        Catch ex As Exception
            ' An exception here goes to cyviTiaException instead of the caller, so construction
            ' can finish with some of these members still Nothing.
            cyviTiaException(ex, "")
        End Try
    End Sub

#Region " Properties "
    ''' <summary> 
    ''' Again like Index, Count is a MultiMode property. However, If you are in non-update mode, the count is the same as the records read. 
    ''' When you make you cyviTia.DB.UpdateMode = True then Count becomes the count of records in your cyviTiaSet in memory. Before update, then the count returned to you 
    ''' is the count of the modified modcoll at the time of running.
    ''' </summary>
    ''' <value>The max value of the Count field is the max. or last row + 1.</value>
    ''' <returns>Returns an integer of max rows in the cyviTiaSet</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            ' Returns _Count only. Nothing in this class assigns it, and the Index setters
            ' check bounds against DataHolder.Count.
            Try
                Return Me._Count
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
    End Property
    ''' <summary>
    ''' This property will set or get the Field’s contents at anytime by passing in the appropriate Field enum for the FieldEnum param.
    ''' </summary>
    ''' <param name="FieldEnum">You pass in the FieldEnum parameter as an enumerated value based on your database schema.</param>
    ''' <value>This property will set or get the Field contents at anytime by passing in the appropriate Field enum for the FieldEnum param.</value>
    ''' <returns>This returns a one member array, each field within a row being accessed as a member of that array one at a time in a row by row way.</returns>
    ''' <remarks>This is relative to the current index row pointer which can be set by cyviTia.Lookup.Lookup() or NEXT() functions.</remarks>
    Default Public Property Field(ByVal FieldEnum As Integer) As String
        '  Moves the fields from the Modification Collection into the DB
        '  a row object Array() every GET operation on the field collection will read the array by 
        '  default. When you setting a field, first you need to [AutoSet] the value in the Array
        '  by setting the field property through a call to myDB.Field(FieldEnum.Name), then next
        '  you WRITE the settings to the ModCol, so we AutoWrite value to the ModCol.
        Get
            Dim Debug_DebugMode As Boolean = False
            Try
                ' is set to NOTHING when SOME LOOKUP() is done and nothing found. 
                If Me._Index >= 0 AndAlso Not DataRow Is Nothing Then
                    Return DataRow(FieldEnum)
                Else
                    ' DataRow is Nothing until Index has selected a row. Reading a field
                    ' before that always ends up in the catch below.
                    Throw New InvalidOperationException("bug")
                End If

            Catch ex As Exception
                ' The exception is rethrown only when both the shared debug flag and
                ' Debug_DebugMode are off. Debug_DebugMode is never set in this getter, so
                ' outside debug mode every failure reaches the caller as an
                ' InvalidOperationException carrying only the message. The original exception
                ' is kept in Debug.Exception. In debug mode it goes to cyviTiaException and the
                ' getter returns an empty string.
                If Not Debug.UseDebugMode And Not Debug_DebugMode Then
                    Debug.Exception = ex
                    Throw New InvalidOperationException(ex.Message)
                End If
                cyviTiaException(ex, "")
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Dim Debug_DebugMode As Boolean = False
            ' set the value in the table
            Try
                ' This setter checks _Index but not FieldEnum, so it relies on Index
                ' having already selected a row. FieldWithValidate makes both checks.
                If Me._Index < 0 Then
                    Throw New InvalidOperationException("cyviTia.Index = # must be used before cyviTia.Field(FieldEnum) to point to the current row in the cyviTiaSet.")
                End If
                Me.DataRow(FieldEnum) = value
                ' The row is flagged in DataUpdated at the same position as _Index, using
                ' Constants.cyviTia_Index_Updated as the mark.
                Me.DataUpdated(Me._Index) = Constants.cyviTia_Index_Updated
            Catch ex As Exception
                If Not Debug.UseDebugMode And Not Debug_DebugMode Then
                    Debug.Exception = ex
                    Throw New InvalidOperationException(ex.Message)
                End If
                cyviTiaException(ex, "")
                value = ""
                Return
            End Try
            value = ""
            Return
        End Set
    End Property
    ''' <summary>
    ''' Field under the name CopyFieldsSameName uses.
    ''' </summary>
    Public Property Item(ByVal FieldEnum As Integer) As String
        Get
            Return Field(FieldEnum)
        End Get
        Set(ByVal value As String)
            Field(FieldEnum) = value
        End Set
    End Property
    ''' <summary>
    ''' With validation
    ''' This property will set or get the Field’s contents at anytime by passing in the appropriate Field enum for the FieldEnum param.
    ''' </summary>
    ''' <param name="FieldEnum">You pass in the FieldEnum parameter as an enumerated value based on your database schema.</param>
    ''' <value>This property will set or get the Field contents at anytime by passing in the appropriate Field enum for the FieldEnum param.</value>
    ''' <returns>This returns a one member array, each field within a row being accessed as a member of that array one at a time in a row by row way.</returns>
    ''' <remarks>This is relative to the current index row pointer which can be set by cyviTia.Lookup.Lookup() or NEXT() functions.</remarks>
    Public Property FieldWithValidate(ByVal FieldEnum As Integer) As String
        '  Moves the fields from the Modification Collection into the DB
        '  a row object Array() every GET operation on the field collection will read the array by 
        '  default. When you setting a field, first you need to [AutoSet] the value in the Array
        '  by setting the field property through a call to myDB.Field(FieldEnum.Name), then next
        '  you WRITE the settings to the ModCol, so we AutoWrite value to the ModCol.
        Get
            Dim Debug_DebugMode As Boolean = False
            Try
                If False Then
                    Debug_DebugMode = True
                    Throw New InvalidOperationException("Lookup Performed: Item not found. Cannot retrieve cyviTia.Field.")
                End If
                ' When no row is selected (_Index is -1) or SkipThisDatabase is set, the
                ' getter returns an empty string without touching DataRow.
                If Me._Index >= 0 And SkipThisDatabase = False Then
                    If FieldEnum = -1 Then
                        ' Debug_DebugMode is set before the throw so that, even outside debug
                        ' mode, this validation error is sent to cyviTiaException with an
                        ' empty-string return instead of being rethrown. -1 is
                        ' eField.FieldIsNotDefined.
                        Debug_DebugMode = True
                        Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                    End If
                    ' Valid positions run from 0 to DbFields.Count - 1. With 5 mapped fields,
                    ' 4 is accepted and 5 is rejected.
                    If FieldEnum > Me.Setup.FieldMap.DbFields.Count - 1 Then
                        Debug_DebugMode = True
                        Throw New InvalidOperationException("Value passed to cyviTia.Field(FieldEnum) " & FieldEnum.ToString & " is greater than the total elements defined as cyviTia Fields " & Me.Setup.FieldMap.DbFields.Count)
                    End If
                    Return DataRow(FieldEnum)
                End If
            Catch ex As Exception
                If Not Debug.UseDebugMode And Not Debug_DebugMode Then
                    Debug.Exception = ex
                    Throw New InvalidOperationException(ex.Message)
                End If
                cyviTiaException(ex, "")
                Return ""
            End Try
            Return ""
        End Get
        Set(ByVal value As String)
            Dim Debug_DebugMode As Boolean = False
            ' set the value in the table
            Try
                ' Once a lookup has run and found nothing, writes are refused until
                ' LookupPerformed is cleared. Reading or setting Index or AsyncIndex clears
                ' it.
                If Me.IO.LookupPerformed = True And Me.IO.LookupWasFound = False Then
                    Debug_DebugMode = True
                    Throw New InvalidOperationException("cyviTia.Index = # must be used before cyviTia.Field(FieldEnum) to point to the current row in the cyviTiaSet.")
                End If
                ' With no row selected or SkipThisDatabase set, the assigned value is dropped
                ' without any error.
                If Me._Index >= 0 And SkipThisDatabase = False Then
                    If FieldEnum = -1 Then
                        Debug_DebugMode = True
                        Throw New InvalidOperationException("A public enum - efields must be defined in the caller. The enum elements must match the fieldnames used.")
                    End If
                    ' Same upper bound as the getter: 0 to DbFields.Count - 1.
                    If FieldEnum > Me.Setup.FieldMap.DbFields.Count - 1 Then
                        Debug_DebugMode = True
                        Throw New InvalidOperationException("Value passed to cyviTia.Field(FieldEnum) " & FieldEnum.ToString & " is greater than the total elements defined as cyviTia Fields " & Me.Setup.FieldMap.DbFields.Count)
                    End If
                    If Me._Index < 0 Then
                        value = ""
                        Return
                    End If
                    Me.DataRow(FieldEnum) = value
                    Me.DataUpdated(Me._Index) = Constants.cyviTia_Index_Updated ' MAXINT is the update id
                    Return
                End If
            Catch ex As Exception
                If Not Debug.UseDebugMode And Not Debug_DebugMode Then
                    Debug.Exception = ex
                    Throw New InvalidOperationException(ex.Message)
                End If
                cyviTiaException(ex, "")
                value = ""
                Return
            End Try
            value = ""
            Return
        End Set
    End Property
    ''' <summary>
    ''' This property will set or get the Field’s contents at anytime by passing in the appropriate Field enum for the FieldEnum param.
    ''' </summary>
    ''' <param name="FieldEnum">You pass in the FieldEnum parameter as an enumerated value to the cyviTia.Field() member.</param>
    ''' <value>This property will set or get the Field contents at anytime by passing in the appropriate Field enum for the FieldEnum param.</value>
    ''' <returns>This returns a one member array, each field within a row being accessed as a member of that array one at a time in a row by row way.</returns>
    ''' <remarks>This is relative to the current index row pointer which can be set by cyviTia.Lookup.Lookup() or NEXT() functions.</remarks>
    Public Property AsyncField(ByVal FieldEnum As Integer) As String
        '  Moves the fields from the Modification Collection into the DB
        '  a row object Array() every GET operation on the field collection will read the array by 
        '  default. When you setting a field, first you need to [AutoSet] the value in the Array
        '  by setting the field property through a call to myDB.Field(FieldEnum.Name), then next
        '  you WRITE the settings to the ModCol, so we AutoWrite value to the ModCol.
        '   This syntax sets the FILED VALUE AT THE LOCATION OF THE Lookup() Found Row SAME ROW AS THE INDEX!
        Get
            Dim Debug_DebugMode As Boolean = False
            Try
                If False Then
                    Debug_DebugMode = True
                    Throw New InvalidOperationException("Lookup Performed: Item not found. Cannot retrieve cyviTia.Field.")
                End If
                ' A negative AsyncIndex reads as an empty string, with no error.
                If _AsyncIndex < 0 Then
                    Return ""
                End If

                If Me._AsyncIndex >= 0 And SkipThisDatabase = False Then
                    If FieldEnum = -1 Then
                        Debug_DebugMode = True
                        Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                    End If
                    If FieldEnum > Me.Setup.FieldMap.DbFields.Count - 1 Then
                        Debug_DebugMode = True
                        Throw New InvalidOperationException("Value passed to cyviTia.AsyncField(FieldEnum) " & FieldEnum.ToString & " is greater than the total elements defined as cyviTia Fields " & Me.Setup.FieldMap.DbFields.Count)
                    End If
                    ' Reads go through AsyncDataRow, the row chosen by AsyncIndex. It can
                    ' differ from the row behind Field.
                    Return AsyncDataRow(FieldEnum)
                End If
            Catch ex As Exception
                If Not Debug.UseDebugMode And Not Debug_DebugMode Then
                    Debug.Exception = ex
                    Throw New InvalidOperationException(ex.Message)
                End If
                cyviTiaException(ex, "")
                Return ""
            End Try
            Return Nothing
        End Get
        Set(ByVal value As String)
            Dim Debug_DebugMode As Boolean = False
            ' set the value in the table
            Try
                ' With _AsyncIndex negative or SkipThisDatabase set, the assigned value is
                ' dropped.
                If Me._AsyncIndex >= 0 And SkipThisDatabase = False Then
                    If FieldEnum = -1 Then
                        Debug_DebugMode = True
                        Throw New InvalidOperationException("A public enum - efields must be defined in the caller. The enum elements must match the fieldnames used.")
                    End If
                    If FieldEnum > Me.Setup.FieldMap.DbFields.Count - 1 Then
                        Debug_DebugMode = True
                        Throw New InvalidOperationException("Value passed to cyviTia.AsyncField(FieldEnum) " & FieldEnum.ToString & " is greater than the total elements defined as cyviTia Fields " & Me.Setup.FieldMap.DbFields.Count)
                    End If
                    If Me._AsyncIndex < 0 Then
                        value = ""
                        Return
                    End If
                    Me.AsyncDataRow(FieldEnum) = value
                    ' Writes through the async cursor flag DataUpdated at _AsyncIndex, so they
                    ' count against that row exactly like writes through Field.
                    Me.DataUpdated(Me._AsyncIndex) = Constants.cyviTia_Index_Updated ' MAXINT is the update id
                    Return
                End If
            Catch ex As Exception
                If Not Debug.UseDebugMode And Not Debug_DebugMode Then
                    Debug.Exception = ex
                    Throw New InvalidOperationException(ex.Message)
                End If
                cyviTiaException(ex, "")
                value = ""
                Return
            End Try
            value = ""
            Return
        End Set
    End Property
    ''' <summary>
    ''' This property will return or set the latest index count position in the cyviTiaSet. It is very handy to to "look up & set" values within the same row or in sequential rows,
    ''' enabling very fluid operations on your idx in memory database object. You can set this at any time without harm, so long as you set it to < Count property. Once Set,
    ''' you can use this property and the DB.Field(FieldEnum) property to look at all fields or update any field in the current “Index” cyviTiaSet row. 
    ''' The DB.Field is relative to the index row being manipulated.
    ''' </summary>
    ''' <value>This property will return or set the latest index count position in the cyviTiaSet</value>
    ''' <returns>Returns the current index row position of the cyviTiaSet.Field(FieldEnum)</returns>
    ''' <remarks>It is very handy to to "look ups" and set values within the same row or in sequential rows, enabling very fluid operations on your idx memdb object. 
    ''' You can set this at any time without harm, so long as you set it to < cyviTia.Count. Once Set, you can use this property and the DB.Field(FieldEnum) property to look at 
    ''' all fields of the row or update any field in the current “Index’ row. The DB.Field is relative to where the index is currently pointing.</remarks>
    Public Property Index() As Integer
        Get
            Try
                ' Inside a property Get, assigning to the property's own name sets the return
                ' value; it does not call the setter.
                Index = Me._Index
                ' Reading Index has a side effect: it clears IO.LookupPerformed. After a
                ' lookup that found nothing, merely reading Index switches off the guards in
                ' the FieldWithValidate setter and in GetData.
                Me.IO.LookupPerformed = False
                Return Index
            Catch ex As Exception
                cyviTiaException(ex, "")
                Return -1
            End Try
        End Get
        Set(ByVal value As Integer)
            ' This property also sets the Idx data row to the DB.Index value. Simplifies everything since
            ' No need to specify a row object set, since DB row is atached to INDEX
            Try
                Me.IO.LookupPerformed = False
                ' set count too
                Me._Index = value
                ' Out-of-range values become -1. With DataHolder.Count = 10, setting 10 or 25
                ' gives -1, setting 3 selects row 3, and any negative value gives -1. DataRow
                ' is replaced only on the in-range branch, so after a -1 it still refers to
                ' the last row selected.
                If Me._Index >= Me.DataHolder.Count Then
                    Me._Index = -1
                ElseIf Me._Index >= 0 And Me.DataHolder.Count > 0 Then
                    ' Item(value) uses the same number just stored in _Index, so DataRow and
                    ' _Index stay paired. The Field setter depends on that pairing when it
                    ' flags DataUpdated(_Index).
                    Me.DataRow = Me.DataHolder.Item(value)
                Else
                    Me._Index = -1
                End If
                Return
            Catch ex As Exception
                If Not Debug.UseDebugMode Then
                    Debug.Exception = ex
                    Throw New InvalidOperationException(ex.Message)
                End If
                cyviTiaException(ex, "")
            End Try
            Return
        End Set
    End Property
    ''' <summary>
    ''' This property will return or set the latest AsyncIndex count position in the cyviTiaSet. It is very handy to "look up & set" values within the same row or in sequential rows,
    ''' enabling very fluid operations on your idx in memory database object. You can set this at any time without harm, so long as you set it to less than Count property=. Once Set,
    ''' you can use this property and the DB.AsyncField(AsyncFieldEnum) property to look at all fields or update any field in the current “A’ cyviTiaSet row. The DB.AscField is relative 
    ''' to the index row being manipulated. When you are using the cyviTia.Lookup.Lookup() function it will always set the AsyncIndex and DB.Index to the same index row. Lookups will not
    '''  move the index away on a Next() operation on the looked up row. That is the purpose of the AsyncIndex and  DB.AsyncField(FieldEnum).
    ''' </summary>
    ''' <value>This property will return or set the latest AsyncIndex count position in the cyviTiaSet. It is very handy to to "look ups" and set values within the same row or in sequential rows,
    ''' enabling very fluid operations on your idx memdb object. You can set this at any time without harm, so long as you set it to < cyviTia.Count. Once Set, you can use this property and the DB.AsyncField(FieldEnum) 
    ''' property to look at all fields of the row or update any field in the current “AsyncIndex’ row. The DB.Ascfield is relative to where the AsyncIndex is currently pointing.</value>
    ''' <returns>Returns the latest index count position in the cyviTiaSet</returns>
    ''' <remarks>This property will be set to the original setting of cyviTia.Lookup.Lookup() each time the a Lookup() operation is done!</remarks>
    Public Property AsyncIndex() As Integer
        Get
            Try
                ' As with Index, reading AsyncIndex clears IO.LookupPerformed.
                AsyncIndex = Me._AsyncIndex
                Me.IO.LookupPerformed = False
            Catch ex As Exception
                cyviTiaException(ex, "")
                Index = -1
            End Try
        End Get
        Set(ByVal value As Integer)
            ' This property also sets the Idx data row to the DB.AsyncIndex value. Simplifies everything since
            ' No need to specify a row object set, since DB row is atached to INDEX
            Try
                Me.IO.LookupPerformed = False
                ' set count too
                Me._AsyncIndex = value
                ' Same upper bound as Index, but a negative value is stored as given instead
                ' of being turned into -1. AsyncDataRow is left unchanged in both out-of-range
                ' cases. This setter never touches _Index or DataRow.
                If Me._AsyncIndex >= Me.DataHolder.Count Then
                    Me._AsyncIndex = -1
                ElseIf Me._AsyncIndex >= 0 And Me.DataHolder.Count > 0 Then
                    ' Only the async cursor moves here. Field keeps reading the row selected
                    ' by Index.
                    Me.AsyncDataRow = Me.DataHolder.Item(value)
                End If
            Catch ex As Exception
                If Not Debug.UseDebugMode Then
                    Debug.Exception = ex
                    Throw New InvalidOperationException(ex.Message)
                End If
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property


    ''' <summary>
    ''' The GetData() function is an internal function, which looks up the data found at by searching for the field in the fieldnamearray set. This returns the data for the idx field contents as string.
    ''' </summary>
    ''' <param name="Field">Field as a string must be defined in the cfg format.</param>
    ''' <returns>This internal class function, gets the field from the fielddata</returns>
    ''' <remarks>This function should not be exposed as we only us an enumerated fieldobj across the load to idx.</remarks>
    Friend ReadOnly Property GetData(ByVal Field As String) As String
        ' This all but dictionary item performs a lazy lookup to a specific row which can be done a row at a time
        Get
            Dim fd As String = Nothing
            Try
                ' After a lookup that found nothing, access by name fails here unless Index or
                ' AsyncIndex has been read or set since.
                If Me.IO.LookupPerformed = True And Me.IO.LookupWasFound = False Then
                    Throw New InvalidOperationException("Error cyviTia.Lookup.Lookup() - Returned False. Cannot index or retrieve data, as it does not exist")
                End If
                ' Returns Nothing, not an empty string, when no row is selected, when
                ' SkipThisDatabase is set, or when an exception was handled.
                If Me._Index >= 0 And SkipThisDatabase = False Then
                    fd = Me.Setup.RetreiveDataField(Field)
                    Return fd
                End If
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
    End Property
#End Region

#Region " Database Open Routines "
    ''' <summary>
    ''' Returns a TRUE/FALSE if Database is Locked. DB must be inited with .pathname & .filename set
    ''' </summary>
    ''' <returns>Returns an integer total number of records read into the table</returns>
    ''' <remarks>
    ''' Open and closes file immediately to check if locked. Cost ~as if you were doing a DB.Read(). Only checks for CSV, DBF, TAB, TEXT, XLS.
    ''' </remarks>
    Public Function IsLocked() As Boolean
        Try
            ' When CheckClosed rejects the call, the file is reported as not locked.
            If Not Me.Setup.CheckClosed("cyviTia.IsLocked()", False) Then
                IsLocked = False
                Exit Function
            End If
            ' Main idx read objects
            Select Case Me.DB.DBFormat
                ' JET, MDB, MYSQL and Unknown are never probed and always report not locked.
                Case dbFormat.CSV, dbFormat.DBF, dbFormat.TAB, dbFormat.TEXT, dbFormat.XLS
                    ' Check if locked exclusively - handler errors only, as all fine
                    Dim sr As System.IO.StreamReader
                    Try
                        ' A missing file reports not locked.
                        If My.Computer.FileSystem.FileExists(Me.DB.PathName & "\" & Me.DB.FileName) Then
                            ' StreamReader opens the file for reading with read sharing, so
                            ' the open fails when another handle has it open for writing. Any
                            ' failure to open, including an access or path error, is reported
                            ' as locked.
                            sr = New System.IO.StreamReader(Me.DB.PathName & "\" & Me.DB.FileName)
                            sr.Close()
                        End If
                    Catch
                        IsLocked = True
                        Exit Function
                    End Try
            End Select
        Catch ex As Exception
            ' Any other failure is also reported as locked.
            IsLocked = True
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Read() - This functions opens the file and reads data based on the DB.ReadOptions and the DB.Db object variables. Data will be read into the 
    ''' cyviTiaSet for reading or updating/insert or deleting. After Data is processed from the table to the caller, the caller can use the DB.Update.UpdateRow() or DB.Update.UpdateRow() 
    ''' to update the values into the cyviTiaSet then use the DB.UpdateMode(eBoolean) to update the in-memory table with changes. Additional rows can be inserted by using the 
    ''' cyviTia.Insert.InsertRow() method.
    ''' </summary>
    ''' <returns>Returns an integer total number of records read into the table</returns>
    ''' <remarks>When you want to edit the data you open your DB into the memory table, going directly to the record and the field that you want to modify without interating which 
    ''' executes incrementally an enumeration faster in memory than iterating through record by record until we get to the lookup condition. Once you modify your changed values, 
    ''' you then just need to call the DB.UpdateMode(eBoolean) to update the current values of the in-memory DB incrementally and call DB.Write() when you want to write out the values.</remarks>
    Public Function Read() As Integer
        Try
            ' Cleared first so an error flag left by an earlier read does not carry into this
            ' one.
            ReadError = False
            If Not Me.Setup.CheckClosed("cyviTia.Read()", False) Then
                Return -1
            Else
                Me.IO.LookupPerformed = False
                ' The connection is set up again on every Read, whatever ConnectionInitialized
                ' says.
                Me.IO.SetConnection(False) ' Check control of readopts.dosort for reading sorted values by other than INDEX column.
                ' Marks a plain read. ReadMerge sets the same flag to True.
                Read_IsMerged = False
                ' Main idx read objects
                Read = Me.IO.ReadDB
                ' Read leaves no row selected, so callers must set Index before using Field.
                ' _Index is assigned directly, which leaves DataRow pointing at whatever row
                ' it held before the read.
                Me._Index = -1
            End If
        Catch ex As Exception
            ' In a single-line If, every statement after a colon belongs to the Then part.
            ' Outside debug mode the exception is stored and rethrown as
            ' InvalidOperationException, and the two lines below run only in debug mode.
            If Not Debug.UseDebugMode Then Debug.Exception = ex : Throw New InvalidOperationException(ex.Message)
            cyviTiaException(ex, "")
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' ReadMergeClose() -- Used internally only to close the open file. If the file was open in MERGE mode then the files are merged into the current table. Readopts are ignored.
    ''' </summary>
    ''' <returns>Returns TRUE if file was merged correctly or FALSE if file was opened in normal read mode.</returns>
    ''' <remarks>Open file in MERGE mode by simply calling cyviTia.ReadMerge() which opens the file and returns. To close call ReadMergeClose() and this function will merge the source 
    ''' into the open cyviTiaDB Instance. (We don't merge on reading the file in.)</remarks>
    Public Function ReadMergeClose() As Boolean
        Try
            If Not Me.Setup.CheckClosed("ReadMergeClose()", False) Then Return False
            Me.IO.LookupPerformed = False
            Me.IO.SetConnection(False) ' Check control of readopts.dosort for reading sorted values by other than INDEX column.
            ' Main idx read objects
            If Not _MergedTable Is Nothing Then
                ' Closed in the order sr, gz, mem. All three references are then cleared so IO
                ' does not keep closed streams.
                Me.IO.sr.Close()
                Me.IO.gz.Close()
                Me.IO.mem.Close()
                Me.IO.sr = Nothing
                Me.IO.gz = Nothing
                Me.IO.mem = Nothing
                Return True
            Else
                Throw New InvalidOperationException("ReadMergeClose() - No Open Database was found.")
            End If
        Catch ex As Exception
            ' Unlike Read, a failure here never reaches the caller outside debug mode. The
            ' exception is only stored in Debug.Exception and False is returned.
            If Not Debug.UseDebugMode Then Debug.Exception = ex : Return False
            cyviTiaException(ex, "")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' ReadMerge() - Opens the cyviTiaDB object & a MemSet for other dbs to merge into in-memory cyviTiaDB. Use to merge different databases together.
    ''' You must open the Db up in MERGE mode - by calling ReadMerge() to bring the object into your code and resolve the file as opened with DB.Pathname &
    '''  DB.Filename presets. The Merged db's get added to the end of the DB after the source has already been opened.
    ''' </summary>
    ''' <returns>Returns an integer total number of records read into the table</returns>
    ''' <remarks>You must call ReadMerge() once to merge the database. If successful the file will be open for reading and merging it with the open table. Merge db will be always
    ''' appended to bottom of the opened db. Finally close the db using cyvitia.DB.ReadMergeClose() or cyviTia.DB.WriteMergeClose() function to finish the read - or write depending on
    ''' which operation was needed.</remarks>
    Public Function ReadMerge(ByVal TableToRead As CyviTia) As Integer
        Try
            If Not Me.Setup.CheckClosed("cyviTia.ReadMerge()", False) Then
                Return -1
            Else
                Me.IO.LookupPerformed = False
                ' Merge reads always switch compression on, and the setting stays on after
                ' this call.
                Me.DB.UseCompression = True
                Me.Read_IsMerged = True
                ' _MergedTable is assigned after SetConnection and before ReadDB runs.
                ' ReadMergeClose later requires it to be non-Nothing.
                Me.IO.SetConnection(False) ' Check control of readopts.dosort for reading sorted values by other than INDEX column.
                ' Main idx read objects
                Me._MergedTable = TableToRead
                ' Main idx read objects
                ReadMerge = Me.IO.ReadDB
                ' No row is selected after the merge read, as with Read.
                Me._Index = -1
            End If
        Catch ex As Exception
            If Not Debug.UseDebugMode Then Debug.Exception = ex : Throw New InvalidOperationException(ex.Message)
            cyviTiaException(ex, "")
            Return -1
        End Try
    End Function
#End Region

#Region " Database Update Routines "
    ''' <summary>
    ''' InsertAll() - Inserts all Rows in the memory table to the Current Table. Uses a pre-opened connection and association to begin using an open table for inserting rows. 
    ''' This method inserts all of the Rows.
    ''' </summary>
    ''' <returns>Returns an integer total number of records read into the table</returns>
    ''' <remarks>Append Property - If false, the ReadOpts.ClearTablesFirst property must be <b>true</b> for this method (currently implemented only in Access DB.) it will  return all 
    ''' objects fully associated and export via disk as it pushes the data. If false, it merely  begins the appending of row memory cyviTiaDB rows to the opened existing table. When 
    ''' finished, it releases all SQL objects & closes the connection.<br />
    ''' In MODE AND IN THIS METHOD, THIS INSERTS ALL ROWS WITHIN THE cyviTiaSet. IT DOES NOT TOUCH THE DB.UpdateMode OR DELETEDMODE PROPERTIES.<br /><br />
    ''' 
    ''' Normally, you just use the cyviTiaSet, which holds the current Idx-In-Memory Table for read or write. However. if you are exporting into other systems and need to handle XML data, 
    ''' you will need to export the data to another XML file, that is when this function comes into play. When is exported to a table, it can update, insert or delete it into 
    ''' the table based on index, and other properties Primary Key, PK String and Query conditions checking. If extends existing rows, they must have a primary key that is used for 
    ''' the index. If updates, where updates or otherwise.<br />
    ''' All asyncronous calls must be made through this interface. Since they are the only way to sync with other than current table. Lookup and other functions can select records 
    ''' from the table into a memory object. If the eBoolean = true, then the CONNECTION to the current table is kept active until False is set and all inserts, modifications and 
    ''' deletions are not saved until closing is done. 
    ''' </remarks>
    Public Function InsertAll() As Integer
        Try
            If Not Me.Setup.CheckClosed("InsertAll()", False) Then
                Return -1
            Else
                ' Main idx read objects
                Me.DB.WriteOptions.AppendRecords = True ' Must set for this connection value
                ' The connection is set up only on the first InsertAll or InsertSQLAtIndex
                ' call for this instance, and later calls reuse it. Read and Write never set
                ' ConnectionInitialized.
                If Not Me.ConnectionInitialized Then
                    Me.IO.LookupPerformed = False
                    Me.IO.SetConnection(False)
                    Me.ConnectionInitialized = True
                End If

                ' DatabaseFieldsSave is paired with DatabaseFieldsRestore after the write. On
                ' the -1 return below, or on an exception, the restore still runs and
                ' AppendRecords is switched back off.
                Me.Util.DatabaseFieldsSave()
                Try
                    ' Check if need to create missing fields
                    If Not Me.IO.CheckEachField() Then
                        Return -1
                    End If
                    ' Main idx read objects
                    InsertAll = Me.IO.WriteDB(False)
                Finally
                    ' AppendRecords is switched back off only after WriteDB has returned.
                    Me.DB.WriteOptions.AppendRecords = False ' Must set for this connection value
                    Me.Util.DatabaseFieldsRestore()
                End Try
            End If
        Catch ex As Exception
            ' Outside debug mode, failures return -1 and the exception is only stored in
            ' Debug.Exception.
            If Not Debug.UseDebugMode Then Debug.Exception = ex : Return -1
            cyviTiaException(ex, "")
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' InsertSQLAtIndex() - Inserts all SQL Rows in the memory table to the Current Table via the SQLColl. Uses a pre-opened connection and association to begin using an open table. This is 
    ''' similar to InsertAll(), except that it uses the SQLData to insert data and updates into the table. SQL must define everything. This inserts the data SQL until everything is finished or 
    ''' until Row# eof.
    ''' </summary>
    ''' <returns>Returns an integer total number of records read into the table</returns>
    ''' <remarks>
    ''' Append Property - If false, the ReadOpts.ClearTablesFirst property must be <b>true</b> for this method (currently implemented only in Access DB.) it will  return all objects fully 
    ''' associated and export via disk as it pushes the data. If false, it merely  begins the appending of row memory cyviTiaDB rows to the opened existing table. When finished, 
    ''' it releases all SQL objects & closes the connection.<br />
    ''' In MODE AND IN THIS METHOD, THIS INSERTS ALL ROWS WITHIN THE cyviTiaSet. IT DOES NOT TOUCH THE DB.UpdateMode OR DELETEDMODE PROPERTIES.
    ''' </remarks>
    Public Function InsertSQLAtIndex() As Integer
        Try
            If Not Me.Setup.CheckClosed("InsertSQLAtIndex()", False) Then
                Return -1
            Else
                ' Main idx read objects
                Me.DB.WriteOptions.AppendRecords = True ' Must set for this connection value
                ' Same one-time connection setup as InsertAll, shared through the same
                ' ConnectionInitialized flag.
                If Not Me.ConnectionInitialized Then
                    Me.IO.LookupPerformed = False
                    Me.IO.SetConnection(False)
                    Me.ConnectionInitialized = True
                End If


                ' Same sequence as InsertAll, except that WriteDB is called with True and the
                ' fields are restored before AppendRecords is cleared. The same early-return
                ' and exception paths still run the restore.
                Me.Util.DatabaseFieldsSave()
                Try
                    ' Check if need to create missing fields
                    If Not Me.IO.CheckEachField() Then
                        Return -1
                    End If
                    ' Main idx read objects
                    InsertSQLAtIndex = Me.IO.WriteDB(True)
                Finally
                    Me.Util.DatabaseFieldsRestore()
                    Me.DB.WriteOptions.AppendRecords = False ' Must set for this connection value
                End Try
            End If
        Catch ex As Exception
            If Not Debug.UseDebugMode Then Debug.Exception = ex : Return -1
            cyviTiaException(ex, "")
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' WriteMerged() - opens stream to write into a memory object. Current idx db open becomes resident in memory. 
    ''' Opens the file in WriteMerge() mode. Use the closing function when finished to close the file fully into the opened idx stream memory object.
    ''' </summary>
    ''' <param name="TabToWrite">Opens stream to write into a memory object. Current idx db open becomes resident in memory. Opens the file in WriteMerge() mode. 
    ''' Use the closing function when finished to close the file fully into the opened idx stream memory object.</param>
    ''' <returns>Returns an integer total number of records read into the table</returns>
    ''' <remarks>Open filestream for writing. Closed using WriteMergeClose() function. Writes to current open database memory - sum of cyviTiaSet + cyviTiaSet becomes a new db opened.
    ''' CloseWMerge finishes the writing into a mem object... top db is written first. In the future we'll add merger operators. Must specify a filename and path for output.<br />
    ''' ReadMerge() and ReadMergeClose() , WriteMerge and WriteMergeClose() functions interface to allow other file system db selections of fields to push into. Open the other db as a 
    ''' temporary db object, open the database handle and push the data. Images will be packed with GIF and output as so. It is the user's responsibility to manage the contents of that 
    ''' files image disk content. The fieldvalue in a packed db can be easily resolved with the idx. As the idx holds the data. Pay attention to the user field comment when defining your 
    ''' idx filed output object. image is not typed as this always set as text and is not accessed within the normal usage (search) of an idx. They are only accessed after the match 
    ''' (if one can be found) by using a memory idx of only one row. That table (that is a member object) can find the file by field name without opening the disk image until ready to 
    ''' access it - all off the idx memory object member's "image field".<br />
    ''' For documents, the idx must hold a FileName field, which must be unqiue (a unique parameter) in the DB. ( This is a new requirement for document storage - PK.) FIELD ATTRIBUTES, 
    ''' inclusive with AUNNumber lookup and indexing functions, perform field associations to facilitate file retrieval with an indexed field that points to an image via a field ata 
    ''' effectively mapping the idx to the table easily with little mapping overhead. The fields must be updated for those values. These functions will automatically run an index by that 
    ''' field. The file and extension can be retreived from any idx. In this manner the idx is always looking at a memory table object with an index set within the holder object of
    ''' the table object. (similar to a view). <br />
    ''' So the idx can hold the table, or a view of the current co-dependent table that sets an index to a table. In this mode, it is truly a stationary object class for pointing to a 
    ''' dynamic function that it relies on. When it is fully independent from other objects, it is in idx-list mode. It operates on the table does an index and a selection and resolves the 
    ''' sole function of an idx object -- to hold an index to an object and a set of objects in a table that is losslessly indexed..<br />
    ''' When an AUNNumber and a Field Attribute is combined, the image (like the file name) is a result of the index field selected for any increment of a file name. It is usually defined in the
    ''' field attribute file name and extension set at the mapping back to a disk title and file name. So for each index increment, the file and  the file name increment functionally without 
    ''' having to use the original username built into the table. Leaving the file name to be contained within the idx in memory. So the idx total of data and filename (say image link) in a 
    ''' single object does not need to connect to the table again until ready to retrieve the link to a file name. They can be different, the idx can not change the table as no selections can 
    ''' done to it by security.<br />
    ''' Therefore, when designing a table, set a FILE Flag that is a pointer to the file name and that field will be mapped automatically to the idx & pulled to it during Read() or Merge() 
    ''' operations. Set the SELECTOR & KEY set by the FLAG to FILE.<br />
    ''' For lookups of images when a map to a fieldname has occurred, the key to then use the idx base function field with Key FLAG = IMAGE.<br />
    ''' For pictures, the key to use is the field with KEY.FLAG = IMAGE. The idx base is also available to be set to resolve a CODEBASE that points to programmable interpreters. So a CODE 
    ''' can C, VB whatever. It is just a number that when resolved by a lookup of the code, it returns a field that can set a variable for VBScript or JavaScript or perl or C, that 
    ''' executes dynamically at runtime. So runcode(byname : string) as string allows for interactive code modules to be ran from anywhere, but by maintaining a DB structure of database
    ''' to language control, as That's what a CODE object with spawn does.<br />
    ''' So of course for code data, usually multiline to be used by VB and SQL that is usually now deemed as image which needs to be opened in front of a text reader with file open to 
    ''' code complier. For DB that are time linked, the SELECTOR is set to TIME and ask for time, so the idx holds all the user lookups by time, and just displays the closest real time 
    ''' lookup and database DB. An DB is just a database of functions that is stationary but it's base code changes. So every attribute with IDX can be DB of code that can be loaded. 
    ''' as they do not change table contents but are the contents of a code table. Syncronizing a time code allows for realtime component objects that can self update. Large templates 
    ''' code objects can self update and be absolutly documented within the template. Simplifying and empowering engineering.
    ''' </remarks>
    Public Function WriteMerged(ByVal TabToWrite As CyviTia) As Integer
        Try
            If Not Me.Setup.CheckClosed("WriteMerged()", False) Then
                Return -1
            Else
                Me.IO.LookupPerformed = False
                Me.IO.SetConnection(False)
                ' _MergedTable is set before WriteDB runs. WriteMergeClose requires it to be
                ' non-Nothing.
                Me._MergedTable = TabToWrite
                ' Main idx read objects
                WriteMerged = Me.IO.WriteDB(False)
                ' No row is selected after the write, matching Read and Write.
                Me._Index = -1
            End If
        Catch ex As Exception
            If Not Debug.UseDebugMode Then Debug.Exception = ex : Return -1
            cyviTiaException(ex, "")
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' WriteMergeClose() - Closes the file previously opened in WriteMerge mode. Rest of options ignored. The WriteMergeClose() function performs the close of the file after 
    ''' it has been written to. This methods calls the GZIP object to flushes and closes the IO file properly.<br />
    ''' Functional closing of all objects close used to close all the streams and memory objects. It 'only' should be called when idx is ready to output a ready idx in Read/Merge 
    ''' or Write (API) Mode. - opens a read and write IO stream to disk.<br />
    ''' Closes all files opened in MEM mode in any way. Write for IDX within another IDX or a DB. Needs to get the fieldenum or fieldvalue for db, but only a value for IDX, but the 
    ''' two objects may be of differnet formats. Same format to same format is a straight read - compress memory write simple mode. This is the case for same DB types. FieldMapping a 
    ''' field to the idx is not required if both are of the same type. The PK flag becomes a format locator and helps to find the exact data when writing the data to idx base file. For the 
    ''' idx we keep the FILE FLAG exact filenames that are written to support backups to cyviTiaDB type format for support. (CYVITIA SUPPORT) current id's based on only one flag base or 
    ''' partial assembly. The PK will set exactly a filename and specify a format. A folder in pathname optionally allows any device type or internet address. also contains the data (as 
    ''' the name of the folder contains the format to access the data from(a row host system format spec'd for URL or i.use). The key is the entire screen name and database name.  I working 
    ''' to not be limited to any specific system objects. - (windows!) single/multi-user shared idx files. These will be identified either by File System or by key field lookup. In other 
    ''' cases, the File Name protocol is used to reflect/resolve a filename that contains information to resolve an idx with data which it passes to r/w idx file.<br />
    ''' Opens a WRITE_MERGE and READ_MERGE idx in memory/disk to disk file process. This opens a memory process till closed on a database. WRITEMERGE opens a read and write IDX to Memory 
    ''' stream in either format types. (idx,tab(lisi),dbf,mdb,xls(lisi),csv (lisi),code|knl (idx),tgz,mht,imp(xml text),mxml,txt (idx)(html,log),mht,oft, un-dotted/undotted (lisi),
    ''' text,bin(impress only chunked crypt format),etc. This is the complete base object, with either resolution to the tail or left set to the DB. this obejct allows for a complete
    '''  set of objects (as defined within the collection to be held by idx, that base is cloned to COL chunks of the idx for scaled/chunked parallel processing.<br />
    ''' WRITE RULES<br />
    ''' Writes the data up to the index and the last Count of updated or added records. If asked to use an ID/DB pair, the the ID based modifications 
    ''' precedence over the last update, which was a save operation. It always compares ID if DB is deliberatley called only to save the later data time.<br />
    ''' by ID no time, Making it possible to go back to an earlier save, undoing the last save, if ID is set.<br />
    ''' if ID is undo on first successful save, against an open db. Writes to disk with protection - notification of lock. 'See those functions' information for all the 
    ''' structure of the data here which is basically everything that idx needs when opening file and readying it for updates. File type encoder and other protections.<br />
    ''' OPEN STREAM for reading and or writing in the same file, object defined by fieldname and datatype objects used to open a file and for type of stream. Since formatted 
    ''' streams open output file exclusively to a holder (since you cannot read and write from or to the same stream, you can create a new open stream of of the temp work files, 
    ''' then close the original stream for output. Editors can open a IO stream to create a new data stream without having to destroy the original one until ready to erase and 
    ''' rename the working file. This way if error occurs you can return original file and not destroy anything - yet. Supports Versioning itself. A History setting change can 
    ''' reset previous version info.<br />
    ''' if asked to update one, the editor save the stream and then edits the original untill finished, allowing you to press undo to return to the lastfile type.<br />
    ''' Opens/Closes stream to merge just opens teh file and waits to return - without any setting of the stream or table when opening or closing.
    ''' </remarks>
    Public Function WriteMergeClose() As Boolean
        Try
            If Not Me.Setup.CheckClosed("WriteMergedClose()", False) Then Return False
            Me.IO.LookupPerformed = False
            Me.IO.SetConnection(False) ' Check control of readopts.dosort for reading sorted values by other than INDEX column.
            ' Main idx read objects
            If Not _MergedTable Is Nothing Then
                ' Same order and clearing as ReadMergeClose, with the writer sw in place of
                ' sr.
                Me.IO.sw.Close()
                Me.IO.gz.Close()
                Me.IO.mem.Close()
                Me.IO.sw = Nothing
                Me.IO.gz = Nothing
                Me.IO.mem = Nothing
                Return True
            Else
                Throw New InvalidOperationException("WriteMergeClose() - No Open Database was found.")
            End If
        Catch ex As Exception
            ' As in ReadMergeClose, outside debug mode a failure comes back only as False,
            ' with the exception kept in Debug.Exception.
            If Not Debug.UseDebugMode Then Debug.Exception = ex : Return False
            cyviTiaException(ex, "")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Write() - Writes idx memory database and memory values to disk up to the index and the last Count of updated or added records. If asked to use an ID/DB pair, 
    ''' the the ID based modifications precedence over the last update, which was a save operation. It always compares ID if DB is deliberatley called only to save the
    ''' later data time.<br />
    ''' by ID no time, Making it possible to go back to an earlier save, undoing the last save, if ID is set.<br />
    ''' if ID is undo on first successful save, against an open db. Writes to disk with protection - notification of lock. 'See those functions' information for all the 
    ''' structure of the data here which is basically everything that idx needs when opening file and readying it for updates. File type encoder and other protections.<br />
    ''' OPEN STREAM for reading and or writing in the same file, object defined by fieldname and datatype objects used to open a file and for type of stream. Since formatted 
    ''' streams open output file exclusively to a holder (since you cannot read and write from or to the same stream, you can create a new open stream of of the temp work files, 
    ''' then close the original stream for output. Editors can open a IO stream to create a new data stream without having to destroy the original one until ready to erase and 
    ''' rename the working file. This way if error occurs you can return original file and not destroy anything - yet. Supports Versioning itself. A History setting change can 
    ''' reset previous version info.<br />
    ''' if asked to update one, the editor save the stream and then edits the original untill finished, allowing you to press undo to return to the lastfile type.
    ''' </summary>
    ''' <returns>Returns an integer total number of records read into the table</returns>
    ''' <remarks>When writing data back to DB , until DB.Write() you are working in memory image with you db table in memory. When you write the data then 
    ''' it uses your DB.Write settings to write out both the inMemory image. You cannot both write the menory data out and keep it in memory. So when you Write(), the 
    ''' data memory imae is released and ending the current idx object. BE WARNED: You loose your table when you call a Write(), as this changes the current state of 
    ''' the data to be written out.<br />
    ''' It is a good ideal to always write with a different compression setting so that your file will automatically keep the old data if the write was successful. WriteOpts.raw is
    ''' a good way to write out raw data with not compression until verified. Also the the function should create a different folder for the IDX so it does not exist with the table - 
    ''' so as to not participate in directory structure data until the db is selected by a merge. In this way the Idx never exists independent until selected as an idx with 
    ''' matching resolvable IDX to DB data association.</remarks>
    Public Function Write() As Integer
        Try
            If Not Me.Setup.CheckClosed("Write()", False) Then
                Return -1
            Else
                Me.IO.LookupPerformed = False
                Me.IO.SetConnection(False) ' Check control of readopts.dosort for reading sorted values by other than INDEX column.
                ' Main idx read objects
                Write = Me.IO.WriteDB(False)
                ' After Write no row is selected. Index must be set again before Field is
                ' used.
                Me._Index = -1
            End If
        Catch ex As Exception
            ' Unlike Read, Write does not rethrow outside debug mode. A -1 return is the only
            ' sign of failure, and the exception is in Debug.Exception.
            If Not Debug.UseDebugMode Then Debug.Exception = ex : Return -1
            cyviTiaException(ex, "")
            Return -1
        End Try
    End Function
#End Region

End Class
