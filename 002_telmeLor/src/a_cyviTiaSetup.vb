Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic
Imports System.data.OleDb

''' <summary>The a_cyviTiaSetup class contains functions for define the cyviTia database and its fields that is used to load data.
'''  All functions in cyviTia.Setup must be accessed prior to processing any data. Use of other functions outside of this module before 
'''  calling close in the Setup module will raise an error. Once all setup functions have been called and data is set to cyviTia, then call Close.
'''  Even after Close has been called, you can freely add/remove data from cyviTia.Records, but you cannot redefine the database schema.
'''  To start anew for another database, total re-initialization is required to setup a new database definition.
''' </summary>
''' <remarks>
''' </remarks>
Public Class a_cyviTiaSetup
    ' This class holds references to cyviTia Fields and DB objects
    ' When UseDB is called, Fields and applicable DB Properties are assigned to the currently used DB. 
    ' Properties and Methods are called, but we are actually working on references, so we are setting properties in the DB, etc.
    ' Each time we call useDB, the references are reassigned to the various classes so the Get and Set properties from the DB Class always refer
    '  to the current database.

    ' Hold certain library items as either a loc property or coll property
    Friend cyviTiaSetupContainer As a_cyviTiaSet
    Friend Fields As a_cyviTiaSetupMaps
    Friend cyviTia As CyviTia
    ' A-B-C-add more as required
    Friend FieldMaps As cyviTiaFieldMaps   '  holds a collection of collections of FieldMap objects per DB index, all parralelling the cyviTia attributes
    ''' <summary>
    ''' Points at the map for the current DB; Close sets it to FieldMaps.Maps entry 0. Field
    ''' lookups read DbFields, DbFieldsSorted and DbFieldsSortedIndex from it.
    ''' </summary>
    Friend FieldMap As a_cyviTiaFieldMap         '   Current fieldmap being used
    Friend FieldMapCollection As cyviTiaSetupMap
    Friend FieldContainer As a_cyviTiaSet
    ''' <summary>
    ''' While True, CheckClosed rejects every caller that does not pass DoingDelete = True.
    ''' </summary>
    Friend DeleteWasUsed As Boolean = False
    Friend DeleteListView As Boolean = False
    ''' <summary>
    ''' False until Close runs. CheckOpen needs it False, while CheckClosed and the per-field
    ''' properties need it True. A second Close throws.
    ''' </summary>
    Friend cyviTiaClosed As Boolean
    ''' <summary>
    ''' While False, each AddDBField call creates a new cyviTiaSetupMap and adds it to
    ''' FieldContainer.
    ''' </summary>
    Friend FirstCallComplete As Boolean = False
    Friend _MergedDatabase As Boolean = False
    ''' <summary>
    ''' Builds empty containers only; fields come later through AddDBField. Errors here go to
    ''' cyviTiaException.
    ''' </summary>
    Friend Sub New(ByRef Parent As CyviTia)

        Try
            ' Get reference to the parent object 
            cyviTia = Parent
            cyviTiaSetupContainer = New a_cyviTiaSet
            Fields = New a_cyviTiaSetupMaps(Parent)

            ' Init FieldMaps, to simplify future development, init every field map attribute to an new a_cyviTia Set
            ' Each additional AddDB call at index = 1-max will add an a_cyviTiaSet entry into each attribute. cyviTia.DB.set property will change the current idx value which corresponds with the attributes
            ' present in the FieldMaps object.
            FieldMaps = New cyviTiaFieldMaps
            ' Each attribute list starts empty and must exist before the first AddDBField.
            ' That call appends one element to each list per field, so index N in every list
            ' belongs to the Nth field added.
            FieldMaps.DataType = New a_cyviTiaSet
            FieldMaps.DataDefaultValue = New a_cyviTiaSet
            FieldMaps.lvwSize = New a_cyviTiaSet
            FieldMaps.lvwAlias = New a_cyviTiaSet
            FieldMaps.FieldStringFormat = New a_cyviTiaSet
            FieldMaps.FieldOverrideType = New a_cyviTiaSet
            FieldMaps.FieldOverrideNull = New a_cyviTiaSet
            FieldMaps.FieldNoNulls = New a_cyviTiaSet
            FieldMaps.FieldIndexes = New a_cyviTiaSet
            FieldMaps.FieldReadSkipBlank = New a_cyviTiaSet
            ' Maps is not appended by AddDBField. Close casts its entry 0 to the current
            ' FieldMap, and the indexer throws if it is still empty.
            FieldMaps.Maps = New a_cyviTiaSet

            ' Flag to detect the vary first call to DB.Fieldname
            FirstCallComplete = False
            ' Container for the FieldMaps
            FieldContainer = New a_cyviTiaSet

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' This is the default property, so cyviTia.Setup(FieldEnum) = "Name" works too. The Set
    ''' ignores FieldEnum and appends in call order, so the Nth call owns index N of every
    ''' FieldMaps list.
    ''' </summary>
    Default Property AddDBField(ByVal FieldEnum As Integer) As String
        ' Allows use of cyviTia.Setup.AddDBField(FieldEnum) = "Field1". Call it once for each field.
        Get
            ' Reading gives this fixed text, never a stored field name.
            Return "Can't Use Get"
        End Get
        Set(ByVal Value As String)
            '   Note: to bypass the enum compiler restrictions, 
            '   an "_" followed by a digit is deleted (for enum only, use _1 or _2 for a field name starting with a digit).
            '   A single "_" in the middle of the field name will be converted to ".", two "_" will be converted to a single "_"

            Try
                ' Once Close has run, CheckOpen returns False, so the schema cannot grow after
                ' Close.
                If CheckOpen("AddDBField") = False Then Exit Property
                Dim FldValue As String = Value
                Dim i As Integer
                Dim j As Integer
                ' The end value is evaluated once, before FldValue shrinks. The inner test
                ' keeps Substring(i + 1, 1) inside the shortened string. Example: "_1st_Qty"
                ' becomes "1st_Qty".
                For i = 0 To FldValue.Length - 2
                    If i < FldValue.Length - 1 Then
                        If FldValue.Substring(i, 1) = "_" And FldValue.Substring(i + 1, 1) >= "0" And FldValue.Substring(i + 1, 1) <= "9" Then
                            FldValue = FldValue.Substring(0, i) & FldValue.Substring(i + 1, FldValue.Length - i - 1)
                        End If
                    End If
                Next
                ' Second pass: "__" collapses to one "_" and a lone "_" becomes ".". Example:
                ' "Cust_Name" gives "Cust.Name" and "Cust__Name" gives "Cust_Name".
                i = 0
                Do While True
                    ' The last character is never tested, so a trailing "_" is kept as is.
                    If i <= FldValue.Length - 2 Then
                        ' After dropping the first "_", i moves past the kept "_" so it is not
                        ' turned into "." on the next step.
                        If FldValue.Substring(i, 2) = "__" Then
                            FldValue = FldValue.Substring(0, i) & FldValue.Substring(i + 1, FldValue.Length - i - 1)
                            i = i + 1
                        ElseIf FldValue.Substring(i, 1) = "_" And FldValue.Substring(i + 1, 1) <> "_" Then
                            FldValue = FldValue.Substring(0, i) & "." & FldValue.Substring(i + 1, FldValue.Length - i - 1)
                            i = i + 1
                        Else
                            i = i + 1
                        End If
                    Else
                        Exit Do
                    End If
                Loop
                If Not cyviTia.Setup.FirstCallComplete Then
                    FieldMapCollection = New cyviTiaSetupMap
                    FieldContainer.Add(FieldMapCollection)
                End If
                ' Test to make sure it has not been added before
                For j = 0 To FieldMapCollection.MapField.Count - 1
                    If FldValue.ToUpper = CStr(FieldMapCollection.MapField.Item(j)).ToUpper Then
                        Throw New InvalidOperationException("cyviTia.Setup.AddDBField - Attempted to add the same fieldname twice.")
                    End If
                Next
                ' Add an 'empty' attribute element
                ' Add an empty element to hold the field type
                cyviTia.Setup.FieldMaps.DataType.Add(CyviTia.DataType.Text)
                ' Add an empty element to hold the DataDefault value as a string
                cyviTia.Setup.FieldMaps.DataDefaultValue.Add("")
                ' Add the default lvwWidth
                cyviTia.Setup.FieldMaps.lvwSize.Add(cyviTia.ListView.Setup.DefaultWidth)
                ' Add an empty alias
                cyviTia.Setup.FieldMaps.lvwAlias.Add("")
                ' Allow field override for fieldtype on a per listview basis. Either leave at -1, no override
                cyviTia.Setup.FieldMaps.FieldOverrideType.Add( -1)
                ' New fields default to NoNullsAllowed and not indexed. Per-field type and
                ' null overrides start at -1, meaning none.
                cyviTia.Setup.FieldMaps.FieldNoNulls.Add(CyviTia.Schema_Allow_Nulls.NoNullsAllowed)
                ' Allow field override on null storage on a per listview basis. Either leave at -1, no override
                cyviTia.Setup.FieldMaps.FieldOverrideNull.Add( -1)
                ' Place holder for the string format for the field for display
                cyviTia.Setup.FieldMaps.FieldStringFormat.Add("")
                ' Flag to allow override of normally omitting storage of a blank value of this field for this lvwindex
                cyviTia.Setup.FieldMaps.FieldReadSkipBlank.Add(False)
                ' Default to not indexed
                cyviTia.Setup.FieldMaps.FieldIndexes.Add(CyviTia.Schema_Is_Indexed.NotIndexed)
                ' Add the next field for this index in this array
                FieldMapCollection.MapField.Add(FldValue)

            Catch ex As Exception
                ' Outside debug mode the error is rethrown as a new InvalidOperationException
                ' carrying only the message. In debug mode it goes to cyviTiaException instead.
                If Not (cyviTia.Debug.UseDebugMode) Then
                    Throw New InvalidOperationException(ex.Message)
                Else
                    Call modUtils.cyviTiaException(ex, "")
                End If
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Reads or writes the display format of one field, only after Close. FieldEnum -1 and
    ''' values past the current map's field count are refused.
    ''' </summary>
    Property SetFieldStringFormat(ByVal FieldEnum As Integer) As String
        Get
            Dim MyFormat As String = ""
            Try
                If Not cyviTiaClosed Then
                    Throw New InvalidOperationException("Error in cyviTia.Setup.SetFieldStringFormat - cyviTia.Setup.Close must be called to initialize fieldnames.")
                End If
                If FieldEnum = -1 Then
                    Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                End If
                ' The bound is the current FieldMap's field count. A value below -1 passes
                ' these tests and fails in the ArrayList indexer, landing in the same catch.
                If FieldEnum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then
                    Throw New InvalidOperationException("Value passed to cyviTia.Field(FieldEnum) " & FieldEnum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)
                End If
                MyFormat = CStr(FieldMaps.FieldStringFormat(FieldEnum))
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            End Try
            ' Stays "" if a check or the lookup fails and control comes back from the catch.
            Return MyFormat
        End Get
        Set(ByVal Value As String)
            Try
                If Not cyviTiaClosed Then
                    Throw New InvalidOperationException("Error in cyviTia.Setup.SetFieldStringFormat - cyviTia.Setup.Close must be called to initialize fieldnames.")
                End If
                If FieldEnum = -1 Then
                    Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                End If
                If FieldEnum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then
                    Throw New InvalidOperationException("Value passed to cyviTia.Field(FieldEnum) " & FieldEnum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)
                End If
                FieldMaps.FieldStringFormat(FieldEnum) = Value
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Protected, so only this class and derived classes reach it. It works on
    ''' FieldOverrideNull, whose -1 default means no per-field override.
    ''' </summary>
    Protected Property SetFieldNullable(ByVal FieldENum As Integer) As CyviTia.Schema_Allow_Nulls
        Get
            Dim res As CyviTia.Schema_Allow_Nulls
            Try
                If Not cyviTiaClosed Then
                    ' Tell 'em to close the databaes and fix their code. Idiot-proof testing. Sigh
                    Throw New InvalidOperationException("Error in cyviTia.Setup.SetFieldNullable - cyviTia.Setup.Close must be called before SetFieldNullable.")
                End If
                If FieldENum = -1 Then
                    Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                End If
                If FieldENum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then
                    Throw New InvalidOperationException("Value passed to cyviTia.Setup.SetFieldNullable(FieldEnum) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)
                End If
                ' Array was allocated at initialization
                res = CType(FieldMaps.FieldOverrideNull(FieldENum), CyviTia.Schema_Allow_Nulls)
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            Finally
            End Try
            ' Holds the enum's zero value if a check fails and control comes back from the
            ' catch.
            Return res
        End Get
        Set(ByVal Value As CyviTia.Schema_Allow_Nulls)
            Try
                If Not (cyviTiaClosed) Then
                    ' Tell 'em to close the databaes and fix their code. Idiot-proof testing. Sigh
                    Throw New InvalidOperationException("Error in cyviTia.Setup.SetFieldNullable - cyviTia.Setup.Close must be called to initialize fieldnames.")
                End If
                If FieldENum = -1 Then
                    Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                End If
                If FieldENum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then
                    Throw New InvalidOperationException("Value passed to cyviTia.Setup.SetFieldNullable(FieldEnum) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)
                End If
                ' Array was allocated at initialization
                cyviTia.Setup.FieldMaps.FieldOverrideNull(FieldENum) = Value
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Readable only after Close; before that the getter reports an error and returns False.
    ''' </summary>
    Property MergedDatabase() As Boolean
        Get
            Dim res As Boolean
            Try
                If Not (cyviTiaClosed) Then
                    Throw New InvalidOperationException("Error in cyviTia.Setup.MergedDatabase- cyviTia.Setup.Close must be called before MergedDatabase.")
                End If
                res = _MergedDatabase
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            Finally
            End Try
            Return res
        End Get
        Set(ByVal Value As Boolean)
            Try
                If Not (cyviTiaClosed) Then
                    ' Tell 'em to close the databaes and fix their code. Idiot-proof testing. Sigh
                    Throw New InvalidOperationException("Error in cyviTia.Setup.MergedDatabase - cyviTia.Setup.Close must be called before MergedDatabase.")
                End If
                _MergedDatabase = Value
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            Finally
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Works on FieldOverrideType, not FieldMaps.DataType, so Text stays the base type. The
    ''' getter yields -1 for a field with no override.
    ''' </summary>
    Property SetFieldType(ByVal FieldENum As Integer) As CyviTia.DataType
        Get
            Dim MyDataType As CyviTia.DataType
            Try
                If Not cyviTiaClosed Then
                    ' Tell 'em to close the databaes and fix their code. Idiot-proof testing. Sigh
                    Throw New InvalidOperationException("Error in cyviTia.Setup.SetFieldType - cyviTia.Setup.Close must be called before SetFieldType.")
                End If
                If FieldENum = -1 Then
                    Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                End If
                If FieldENum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then
                    Throw New InvalidOperationException("Value passed to cyviTia.Setup.SetFieldType(FieldEnum) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)
                End If
                ' Array was allocated at initialization
                MyDataType = CType(FieldMaps.FieldOverrideType(FieldENum), CyviTia.DataType)
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            Finally
            End Try
            Return MyDataType
        End Get
        Set(ByVal Value As CyviTia.DataType)
            Try
                If Not cyviTiaClosed Then
                    ' Tell 'em to close the databaes and fix their code. Idiot-proof testing. Sigh
                    Throw New InvalidOperationException("Error in cyviTia.Setup.SetFieldType - cyviTia.Setup.Close must be called to initialize fieldnames.")
                End If
                If FieldENum = -1 Then
                    Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                End If
                If FieldENum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then
                    Throw New InvalidOperationException("Value passed to cyviTia.Setup.SetFieldType(FieldEnum) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & cyviTia.Setup.FieldMap.DbFields.Count)
                End If
                ' Array was allocated at initialization
                FieldMaps.FieldOverrideType(FieldENum) = Value
            Catch ex As Exception
                Call modUtils.cyviTiaException(ex, "")
            Finally
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Ends setup. It locks the schema, makes container entry 0 the current DB, checks field
    ''' names and tests the connection. It returns False when the connection test fails, or in
    ''' debug mode after an error.
    ''' </summary>
    Public Function Close() As Boolean
        Try
            Close = True
            If cyviTiaClosed Then
                Throw New InvalidOperationException("cyviTia.Setup.Close was called more than once. Cannot continue.")
            Else
                ' The flag is set before anything else, so AddDBField refuses further fields
                ' even if a later step here fails.
                cyviTiaClosed = True
            End If
            Call Fields.Close()
            Try
                ' Now modify the attributes to make DB(0) the target of fields assigned via DB.set.fields() 
                '  set the current FieldMap to the first one
                cyviTiaSetupContainer.Add(cyviTia.DB)
                cyviTia.DB = CType(cyviTiaSetupContainer.Item(0), a_cyviTia_DB)
                FieldMap = CType(FieldMaps.Maps.Item(0), a_cyviTiaFieldMap)
                cyviTia.DataFields = FieldMap.DbFields
                ' Use runs before the connection test, so a repeated field name is reported
                ' before any connection is tried.
                Call Use()
                If CheckConnection = False Then
                    Close = False
                    Exit Function
                End If
            Catch ex As Exception
                ' This catch covers binding, validation and the connection; the outer one
                ' covers the second-Close throw. Outside debug mode both rethrow with only the
                ' message.
                If Not (cyviTia.Debug.UseDebugMode) Then
                    Throw New InvalidOperationException(ex.Message)
                Else
                    Call modUtils.cyviTiaException(ex, "")
                    Close = False
                End If
            Finally
            End Try
        Catch ex As Exception
            If Not (cyviTia.Debug.UseDebugMode) Then
                Throw New InvalidOperationException(ex.Message)
            Else
                Call modUtils.cyviTiaException(ex, "")
                Close = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the value of a named field in the current row as a string. cyviTia._Index must be
    ''' 0 or more first.
    ''' </summary>
    Friend Function RetreiveDataField(ByVal DataField As String) As String
        RetreiveDataField = ""
        Dim TestIndex As Integer

        Try
            'cyviTia.Index MUST be called first.
            If cyviTia._Index < 0 Then
                If cyviTia._Index < 0 Then Throw New InvalidOperationException("Error - cyviTia.Field(FieldEnum): cyviTia.Index must be called before accessing data")
            End If
            ' The search key is the uppercased name padded to 20, so DbFieldsSorted must be
            ' sorted and hold names in that same form. DbFieldsSortedIndex must stay parallel
            ' to it, entry for entry.
            TestIndex = FieldMap.DbFieldsSorted.BinarySearch(a_cyviTiaUtil.PadString(DataField.ToUpper, 20))
            If TestIndex >= 0 Then
                ' Characters 20-24 of each index entry hold the column position as digits.
                ' Example: "00003" there gives column 3 of DataRow, since Val reads it as 3.
                RetreiveDataField = CStr(FieldMap.DbFieldsSortedIndex.Item(TestIndex))
                ' Extract the index into cyviTiaFields and use the index to access the data value. Once again, &Data.Staged cyviTiaFields needs to be mirror image of &cyviTiaFields
                RetreiveDataField = CStr(cyviTia.DataRow.Item(CInt(Val(RetreiveDataField.Substring(20, 5)))))
            Else
                ' Internal error - the field is not in the sorted field listing
                Throw New InvalidOperationException("cyviTia Internal Error - Field: " & DataField & " was not found in the field listing.")
            End If

        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Writes a value into the named field of the current row and flags that row as updated. It
    ''' uses the same lookup and precondition as RetreiveDataField.
    ''' </summary>
    Public Sub SetDataField(ByVal DataField As String, ByVal DataValue As String)
        Dim TestIndex As Integer
        ' Declared as Object, so Substring below is late-bound. That compiles only because
        ' this file does not turn Option Strict on.
        Dim cyviTiaFieldsIndex As Object
        Try
            'cyviTia.Index MUST be called first.
            If cyviTia._Index < 0 Then
                Throw New InvalidOperationException("Error - cyviTia.Field(FieldEnum): cyviTia.Index must be called before setting field data")
            End If

            TestIndex = FieldMap.DbFieldsSorted.BinarySearch(a_cyviTiaUtil.PadString(DataField.ToUpper, 20))
            If TestIndex >= 0 Then
                cyviTiaFieldsIndex = FieldMap.DbFieldsSortedIndex.Item(TestIndex)
                ' Extract the index into cyviTia.DataRows and use the index to store the new data. Once again, &Data.Staged cyviTiaFields needs to be mirror image of &cyviTiaFields
                cyviTia.DataRow.Item(CInt(Val(cyviTiaFieldsIndex.Substring(20, 5)))) = DataValue
                ' Mark the Data as changed for update to data file if edit is necessary.
                cyviTia.DataUpdated(cyviTia._Index) = Constants.cyviTia_Index_Updated
            Else
                ' Internal error - the field is not in the sorted field listing
                Throw New InvalidOperationException("cyviTia Internal Error - Field: " & DataField & " was not found in the field listing.")
            End If
        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' For the other formats, SetConnection must succeed before the OleDbConnection is opened.
    ''' </summary>
    Function CheckConnection() As Boolean
        ' Function checks to see that a connection can be made.
        CheckConnection = True
        ' Find the function to connect to the DB or data file
        Try
            Select Case cyviTia.DB.DBFormat
                ' Fixed-width, delimited and XML files need no OLE DB connection, so nothing
                ' is opened for them.
                Case CyviTia.dbFormat.cyviTia_FixedWidth, CyviTia.dbFormat.cyviTia_CharDelimited, CyviTia.dbFormat.cyviTia_XML
                Case Else
                    If cyviTia.IO.SetConnection(True) = False Then
                        CheckConnection = False
                        Exit Function
                    End If
                    cyviTia.IO.OleDbConnection.Open()
            End Select
        Catch ex As Exception
            ' Keep the exception for the calling module
            cyviTia.Debug.Exception = ex
            ' Errors are not raised here. The exception is kept in cyviTia.Debug.Exception for
            ' the caller and False is returned.
            CheckConnection = False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Guard for setup-only calls. It returns True before Close; after Close it reports through
    ''' cyviTiaException and returns False.
    ''' </summary>
    Friend Function CheckOpen(ByVal Funct As String) As Boolean
        Try
            CheckOpen = True

            If cyviTiaClosed Then
                Throw New InvalidOperationException("Error - do not call this function before calling cyviTia.Setup.Close() Function: " & Funct)
            End If
        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            CheckOpen = False
        End Try
    End Function

    ''' <summary>
    ''' Guard for data calls. It returns True only after Close, and otherwise reports through
    ''' cyviTiaException and returns False.
    ''' </summary>
    Friend Function CheckClosed(ByVal Funct As String, Optional ByVal DoingDelete As Boolean = False) As Boolean
        Try
            CheckClosed = True
            If Not cyviTiaClosed Then
                Throw New InvalidOperationException("cyviTia.Setup.Close() must be invoked before executing: -> " & Funct)
            End If
            ' Once a delete or insert has set DeleteWasUsed, only callers passing DoingDelete
            ' = True get through.
            If Not DoingDelete And DeleteWasUsed Then
                ' Have to do this because of Nullable fields reference and we can't use DeleteAtIndex. Ouch.
                Throw New InvalidOperationException(Funct & ": DeleteAtIndex or InsertAtIndex function caused data out of sync conditions. Use cyviTia.Data.Reindex() to reset indexes. Reload all Listviews associated with the cyviTiaSet.")
            End If
        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
            CheckClosed = False
        End Try
    End Function

    ''' <summary>
    ''' Makes the first container DB current along with its field map. Unless
    ''' AllowDuplicateFieldNames is set, it rejects field names that repeat, ignoring case.
    ''' </summary>
    Private Sub Use()
        ' Assign Fields to the spec'd db object
        ' Throw an error if fieldnames don't match or a field is omitted between the user application and the definition for this DB
        Dim i As Integer
        Dim l As a_cyviTia_DB
        Dim j As Integer
        Dim iMapField1 As String
        Dim k As Integer
        Dim iMapField2 As String
        Try

            ' ***************************************************************************************************************
            '	Module Use needs to do the following
            '	1)	Set the current DB attribute - traversing the DB items
            '	2)	Set the current datafields attribute
            '**************************************************************************************************************

            cyviTia.DB = Nothing
            ' The container and FieldMaps.Maps are walked in step, so entry i of each must
            ' belong to the same DB.
            For i = 0 To cyviTiaSetupContainer.Count - 1
                l = CType(cyviTiaSetupContainer.Item(i), a_cyviTia_DB)
                cyviTia.DB = l
                FieldMap = CType(FieldMaps.Maps.Item(i), a_cyviTiaFieldMap)
                ' need to do this twice to detect duplicates.
                If Not cyviTia.DB.ReadOptions.AllowDuplicateFieldNames Then
                    ' Compares every name with all later names, so the cost grows with the
                    ' square of the field count. "Name" and "NAME" count as a duplicate.
                    For j = 0 To FieldMap.DbFields.Count - 1
                        ' Test all fields in the array until last - 1
                        ' Assign the current array index for the field
                        iMapField1 = CStr(FieldMap.DbFields.Item(j))
                        ' And start the second compare loop to the end of the array
                        ' if AllowDuplicate fieldnames is false, then check to see if there are any duplicates in the fieldnames. If there are duplicates, the installer will have to install
                        ' allow dups and remap the attributes via a customized dbmapfield setting. This is almost never an issue, unless the database is using _1, _2 _3 _4 etc. to flag duplicates
                        For k = j + 1 To FieldMap.DbFields.Count - 1
                            iMapField2 = CStr(FieldMap.DbFields.Item(k))
                            ' Parses as (a = b) = True, so it is a case-insensitive equality
                            ' test of the two names.
                            If iMapField1.ToUpper = iMapField2.ToUpper = True Then
                                ' Name collision - 
                                Throw New InvalidOperationException("cyviTia.Setup.Addfield -- Field: " & iMapField1 & " was defined more than once. Use ReadOptions.AllowDuplicateFields to bypass")
                            End If
                        Next
                    Next
                End If
                ' Returns after the first entry, so cyviTia.DB and FieldMap stay on entry 0 and
                ' later entries are never checked.
                Exit Sub
            Next


        Catch ex As Exception
            Call modUtils.cyviTiaException(ex, "")
        End Try

    End Sub

End Class
