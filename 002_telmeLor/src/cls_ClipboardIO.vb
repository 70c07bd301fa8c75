''' <summary>Class containing the listview setup common routines.</summary>
Public Class a_cyviTiaLVSetup
    ''' <summary>
    ''' Parent object whose ListView and Setup members every validating accessor here reaches
    ''' through; the constructor stores it and nothing in this class replaces it.
    ''' </summary>
    Private owner As CyviTia
    Public Sub New(ByVal Parent As CyviTia)
        owner = Parent
    End Sub
    ''' <summary>
    ''' Backing value for DefaultWidth. Assigning DefaultWidth also copies the new value into every
    ''' per-field column size.
    ''' </summary>
    Protected a_lvwWidth As Integer = 80
    Protected a_lvwMax As Integer = 0
    ''' <summary>
    ''' Starts as the not-defined enum member. The SkipFieldIsBlank setter replaces it with a field
    ''' index no greater than the last DbFields index.
    ''' </summary>
    Protected a_lvwSkipFieldBlank As CyviTia.eField = CyviTia.eField.FieldIsNotDefined
    ''' <summary>
    ''' Not read or written by any accessor in this class; subclasses see it because it is
    ''' Protected.
    ''' </summary>
    Protected a_UseidxMemListview As Boolean = True
    Protected a_ForbidResize As Boolean = False
    Protected a_NoResize As Boolean = False
    ''' <summary>
    ''' A plain flag with no validation. Both accessors only read or write it, so a caller sets it
    ''' and whatever loop polls it decides when to stop.
    ''' </summary>
    Protected a_CancelRequest As Boolean = False
    ''' <summary>
    ''' Defaults to 500. The accessor stores any Integer without a range check.
    ''' </summary>
    Protected a_CancelIncrement As Integer = 500

    ''' <summary>
    ''' If cyviTiaException returns instead of throwing, a getter in this file that hits an error
    ''' returns the type default: False, 0, or "".
    ''' </summary>
    Public Property CancelRequest() As Boolean
        Get
            Try
                Return a_CancelRequest
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                a_CancelRequest = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    Public Property CancelIncrement() As Integer
        Get
            Try
                Return a_CancelIncrement
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                a_CancelIncrement = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Applies one width to every field at once; SetColumnWidth changes a single field afterwards.
    ''' </summary>
    Public Property DefaultWidth() As Integer
        Get
            Try
                Return a_lvwWidth
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                ' The setup check runs before any state changes, so if it throws, neither the
                ' stored default nor the column sizes are touched.
                owner.ListView.CheckListViewSetup("cyviTia.ListView.Setup.SetDefaultWidth()", True)
                a_lvwWidth = value
                ' Walks lvwSize from index 0 to Count - 1. With four fields and a value of 120,
                ' entries 0 through 3 all become 120, replacing any widths set earlier through
                ' SetColumnWidth.
                For x As Integer = 0 To owner.Setup.FieldMaps.lvwSize.Count - 1
                    owner.Setup.FieldMaps.lvwSize(x) = value
                Next
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    Public Property MaxRecords() As Integer
        Get
            Try
                Return a_lvwMax
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                ' As with DefaultWidth, the setup check comes before the assignment, so a failed
                ' check leaves the old maximum in place.
                owner.ListView.CheckListViewSetup("cyviTia.ListView.Setup.MaxRecords()", True)
                a_lvwMax = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The backing field is CyviTia.eField but the property is Integer, so values convert
    ''' implicitly in both directions.
    ''' </summary>
    Public Property SkipFieldIsBlank() As Integer
        Get
            Try
                Return a_lvwSkipFieldBlank
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                owner.ListView.CheckListViewSetup("cyviTia.ListView.Setup.SkipFieldIsBlank()", True)
                ' Only the upper bound is tested. With 5 DbFields the last valid index is 4: a
                ' value of 4 is stored and 5 throws, leaving the previous value unchanged.
                If value > owner.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Error in cyviTia.ListView.Setup.SkipFieldBlank. Field: " & value.ToString & Constants.cyviTiaFieldOutOfBounds)
                a_lvwSkipFieldBlank = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' As the class's Default property, setup(n) reads or writes the string format of field n in
    ''' the shared FieldMaps.FieldStringFormat table.
    ''' </summary>
    Default Public Property SetFieldStringFormat(ByVal FieldEnum As Integer) As String
        Get
            ' Preset so that the getter has a defined result when the catch path runs and
            ' cyviTiaException returns.
            SetFieldStringFormat = ""
            Try
                owner.ListView.CheckListViewSetup("cyviTia.Listview.Setup.SetFieldStringFormat", True)
                ' -1 is rejected on its own, before the range check, so the caller gets a message
                ' about defining the field enum rather than an out-of-bounds message.
                If FieldEnum = -1 Then Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                ' Same upper-bound rule as SkipFieldIsBlank: the index must be at most
                ' DbFields.Count - 1, which is checked against the field list and not the format
                ' table.
                If FieldEnum > owner.Setup.FieldMap.DbFields.Count - 1 Then _
                    Throw New InvalidOperationException("Value passed to cyviTia.Listview.Setup.SetFieldStringFormat(FieldEnum) " & FieldEnum.ToString & " is greater than the total elements defined as cyviTia Fields " & owner.Setup.FieldMap.DbFields.Count)
                Dim x = owner.Setup.FieldMaps.FieldStringFormat(FieldEnum)
                Return x
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As String)
            Try
                owner.ListView.CheckListViewSetup("cyviTia.ListView.Setup.SetFieldStringFormat()", True)
                If FieldEnum = -1 Then Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                If FieldEnum > owner.Setup.FieldMap.DbFields.Count - 1 Then _
                    Throw New InvalidOperationException("Value passed to cyviTia.Listview.Setup.SetFieldStringFormat(FieldEnum) " & FieldEnum.ToString & " is greater than the total elements defined as cyviTia Fields " & owner.Setup.FieldMap.DbFields.Count)
                owner.Setup.FieldMaps.FieldStringFormat(FieldEnum) = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Unlike the simpler flags in this class, both the getter and the setter run the list-view
    ''' setup check before touching the field.
    ''' </summary>
    Public Property ForbidResize() As Boolean
        Get
            Try
                owner.ListView.CheckListViewSetup("cyviTia.ListView.Setup.ForbidResize()", True)
                Return a_ForbidResize
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                owner.ListView.CheckListViewSetup("cyviTia.ListView.Setup.ForbidResize()", True)
                a_ForbidResize = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Sets the width of one field by writing into the same lvwSize table that DefaultWidth fills
    ''' for all fields.
    ''' </summary>
    Public Property SetColumnWidth(ByVal FieldEnum As Integer) As Integer
        Get

        End Get
        Set(ByVal value As Integer)
            Try
                ' cyviTiaHandlingEvent is raised around the write and lowered again on both the
                ' normal path and the catch path, so it is never left set after this setter
                ' finishes.
                owner.ListView.cyviTiaHandlingEvent = True
                If FieldEnum > owner.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Error in cyviTia.ListView.SetColumnWidth. Field number: " & FieldEnum.ToString & Constants.cyviTiaFieldOutOfBounds)

                ' No list-view setup check runs here, unlike DefaultWidth; only the field index is
                ' validated.
                owner.Setup.FieldMaps.lvwSize(FieldEnum) = value

                owner.ListView.cyviTiaHandlingEvent = False
            Catch ex As Exception
                ' Cleared before the exception is reported, so the flag is reset even if
                ' cyviTiaException throws.
                owner.ListView.cyviTiaHandlingEvent = False
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the column heading text for one field in FieldMaps.lvwAlias. It guards with
    ''' CheckClosed instead of CheckListViewSetup.
    ''' </summary>
    Public Property ColAlias(ByVal FieldEnum As Integer) As String
        Get
            ColAlias = ""
            Try
                ' If CheckClosed returns False, Exit Property leaves the getter with the ""
                ' assigned above, and the setter with no change.
                If Not owner.Setup.CheckClosed("cyviTia.ListView.Setup.ColAlias", False) Then Exit Property
                If FieldEnum > owner.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Error in cyviTia.ListView.ColAlias. Field: " & FieldEnum.ToString & Constants.cyviTiaFieldOutOfBounds)
                ' CStr converts the stored entry to a String before returning it.
                ColAlias = CStr(owner.Setup.FieldMaps.lvwAlias(FieldEnum))
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As String)
            Try
                If Not owner.Setup.CheckClosed("cyviTia.ListView.Setup.ColAlias", False) Then Exit Property
                If FieldEnum > owner.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Error in cyviTia.ListView.ColAlias. Field: " & FieldEnum.ToString & Constants.cyviTiaFieldOutOfBounds)
                owner.Setup.FieldMaps.lvwAlias(FieldEnum) = value

            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property


End Class

''' <summary>
''' Holds the per-read options. The skip-blank settings are stored per field in the owner's
''' FieldMaps; the remaining options are plain values kept in this object.
''' </summary>
Public Class a_cyviTiaReadOptions
    Protected a_AllowDuplicateFields As Boolean = False
    ''' <summary>
    ''' Set to 0 in the constructor. The accessor accepts any Integer without validation.
    ''' </summary>
    Protected a_MaxRecords As Integer
    Protected a_SkipBlankRecords As Boolean = False
    Protected a_CancelRequest As Boolean = False
    Dim owner As CyviTia
    Friend Sub New(ByVal Parent As CyviTia)
        owner = Parent
        a_MaxRecords = 0
    End Sub
    ''' <summary>Individual field has a blank string value to be skipped during cyviTia.ReadFile.</summary>
    Default Public Property SkipBlankRecords(ByVal FieldENum As Integer) As Boolean
        Get
            Try
                ' A False result from CheckClosed exits the getter early; the Boolean return then
                ' takes its default of False.
                If Not owner.Setup.CheckClosed("cyviTia.Setup.CheckConnection", False) Then Exit Property
                ' -1 gets its own message before the general upper-bound test, matching the other
                ' FieldEnum indexers.
                If FieldENum = -1 Then Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                If FieldENum > owner.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Value passed to cyviTia.DB.ReadOptions.SkipBlankRecords(FieldEnum) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & owner.Setup.FieldMap.DbFields.Count)

                ' The stored entry is the Boolean the setter wrote (False by default), as the
                ' readers test it.
                If owner.Setup.FieldMaps.FieldReadSkipBlank(FieldENum) = True Then Return True Else Return False
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                If Not owner.Setup.CheckClosed("cyviTia.Setup.CheckConnection", False) Then Exit Property
                If FieldENum = -1 Then Throw New InvalidOperationException("A public enum - FieldEnum must be defined in the caller. The enum elements must match the fieldnames used.")
                If FieldENum > owner.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("Value passed to cyviTia.DB.ReadOptions.SkipBlankRecords(FieldEnum) " & FieldENum.ToString & " is greater than the total elements defined as cyviTia Fields " & owner.Setup.FieldMap.DbFields.Count)

                ' The Boolean is written into the same per-field entry that the getter
                ' and the readers compare against True.
                owner.Setup.FieldMaps.FieldReadSkipBlank(FieldENum) = value
                ' This map-wide flag is set to True on every successful write, including a write
                ' of False, and nothing in these classes sets it back.
                owner.Setup.FieldMaps.DoReadSkipBlank = True
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' A separate flag from the list-view setup's CancelRequest; setting one does not change the
    ''' other.
    ''' </summary>
    Public Property CancelRequest() As Boolean
        Get
            Try
                Return a_CancelRequest
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                a_CancelRequest = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Stored without validation; nothing in this class reads it back except the getter.
    ''' </summary>
    Public Property AllowDuplicateFieldNames() As Boolean
        Get
            Try
                Return a_AllowDuplicateFields
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                a_AllowDuplicateFields = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    Public Property MaxRecords() As Integer
        Get
            Try
                Return a_MaxRecords
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                a_MaxRecords = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

End Class

''' <summary>
''' Holds the per-write options. Only SkipFieldIsBlank validates its input against the owner's field
''' count; the others store whatever is assigned.
''' </summary>
Public Class a_cyviTiaWriteOptions
    Dim owner As CyviTia
    Friend Sub New(ByVal Parent As CyviTia)
        owner = Parent
        ' Assigned through the property rather than the field, so the same handler applies; the
        ' field initializer already gives the same values.
        FieldBeginsWith = ""
        FileToBeDeleted = False
    End Sub


    Protected a_AppendRecords As Boolean = False
    ''' <summary>
    ''' Returned unchanged by FieldBeginsWith. Its getter is the only one here that explicitly
    ''' returns "" on the catch path.
    ''' </summary>
    Protected a_FieldBeginsWith As String = ""
    ''' <summary>
    ''' Kept as the enum type but exposed as Integer by SkipFieldIsBlank, so the value converts
    ''' implicitly in both directions.
    ''' </summary>
    Protected a_SkipFieldKey As CyviTia.eField = CyviTia.eField.FieldIsNotDefined
    ''' <summary>
    ''' Friend, so only code in the same assembly can read or change it. It has no public accessor.
    ''' </summary>
    Friend FileToBeDeleted As Boolean = False
    Protected a_MaxRecords As Integer = 0

    ''' <summary>
    ''' Separate from ReadOptions.MaxRecords and from the list-view setup's MaxRecords; each object
    ''' keeps its own value.
    ''' </summary>
    Public Property MaxRecords() As Integer
        Get
            Try
                Return a_MaxRecords
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                a_MaxRecords = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    Public Property AppendRecords() As Boolean
        Get
            Try
                Return a_AppendRecords
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                a_AppendRecords = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so it starts as False until NoNullsAllowed is assigned.
    ''' </summary>
    Protected a_ForceNoNulls As Boolean
    Public Property FieldBeginsWith() As String
        Get
            Try
                Return a_FieldBeginsWith
            Catch ex As Exception
                cyviTiaException(ex, "")
                ' Explicit fallback so the getter yields an empty string when cyviTiaException
                ' returns instead of throwing.
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                a_FieldBeginsWith = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property


    Public Property NoNullsAllowed() As Boolean
        Get
            Try
                Return a_ForceNoNulls
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                a_ForceNoNulls = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>Optional. Used for multiclipboards when the current field value is blank - records are NOT written to the fixed length file. This property is not set by cyviTia, set by the calling program.</summary>
    Public Property SkipFieldIsBlank() As Integer
        Get
            Try
                Return a_SkipFieldKey
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                ' Only values above the last DbFields index are rejected. With 3 fields, 2 is
                ' accepted and 3 throws, leaving the previous value in place.
                If value > owner.Setup.FieldMap.DbFields.Count - 1 Then Throw New InvalidOperationException("cyviTia.DB.WriteOptions.SkipFieldIsBlank. Field: " & value.ToString & Constants.cyviTiaFieldOutOfBounds)
                a_SkipFieldKey = value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

End Class
