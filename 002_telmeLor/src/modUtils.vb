''' <summary>
''' Module of shared helpers: two enums that give names to the same numeric database type codes, an
''' error reporter that shows an exception's message and stack trace in a modal box through
''' MyMsgBox, and a sort-order toggle. The catch blocks in a_cyviTiaUtil report their errors through
''' cyviTiaException.
''' </summary>
Module modUtils

	'see ADOX 2.8 docs
    Friend Enum DbTypeENum
        DBTYPE_EMPTY = 0
        DBTYPE_NULL = 1
        DBTYPE_I2 = 2
        DBTYPE_I4 = 3
        DBTYPE_R4 = 4
        DBTYPE_R8 = 5
        DBTYPE_CY = 6
        DBTYPE_DATE = 7
        DBTYPE_BSTR = 8
        DBTYPE_IDISPATCH = 9
        DBTYPE_ERROR = 10
        DBTYPE_BOOL = 11
        DBTYPE_VARIANT = 12
        DBTYPE_IUNKNOWN = 13
        DBTYPE_DECIMAL = 14
        DBTYPE_UI1 = 17
        DBTYPE_I1 = 16
        DBTYPE_UI2 = 18
        DBTYPE_UI4 = 19
        DBTYPE_I8 = 20
        DBTYPE_UI8 = 21
        DBTYPE_GUID = 72
        DBTYPE_FILETIME = 64
        DBTYPE_BYTES = 128
        DBTYPE_STR = 129
        DBTYPE_WSTR = 130
        DBTYPE_WCHAR = 130
        DBTYPE_NUMERIC = 131
        DBTYPE_UDT = 132
        DBTYPE_DBDATE = 133
        DBTYPE_DBTIME = 134
        DBTYPE_DBTIMESTAMP = 135
        DBTYPE_HCHAPTER = 136
        DBTYPE_PROPVARIANT = 138
        DBTYPE_VARNUMERIC = 139
        DBTYPE_VARCHAR = 200
        DBTYPE_LONGVARCHAR = 201
        DBTYPE_WVARCHAR = 202
        DBTYPE_WLONGVARCHAR = 203
    End Enum

    ''' <summary>
    ''' Uses the same codes as DbTypeENum under shorter names, plus 204 and 205, which DbTypeENum
    ''' lacks.
    ''' </summary>
    Friend Enum eOleDbType
        Empty = 0
        SmallInt = 2
        Integerdb = 3
        Singledb = 4
        Doubledb = 5
        Currency = 6
        Datedb = 7
        BSTR = 8
        IDispatch = 9
        Errordb = 10
        Booleandb = 11
        Variantdb = 12
        IUnknown = 13
        Decimaldb = 14
        TinyInt = 16
        UnsignedTinyInt = 17
        UnsignedSmallInt = 18
        UnsignedInt = 19
        BigInt = 20
        UnsignedBigInt = 21
        Filetime = 64
        Guid = 72
        Binary = 128
        chardb = 129
        WChar = 130
        Numeric = 131
        DBDate = 133
        DBTime = 134
        DBTimeStamp = 135
        PropVariant = 138
        VarNumeric = 139
        VarChar = 200
        LongVarChar = 201
        VarWChar = 202
        LongVarWChar = 203
        VarBinary = 204
        LongVarBinary = 205
    End Enum

    ''' <summary>
    ''' Shows a modal box with only an OK button, so the caller waits until the user dismisses it.
    ''' MyMsgBox then replaces the title with its fixed error title.
    ''' </summary>
    Friend Sub cyviTiaException(ByVal ex As Exception, Optional ByVal ExtraMessage As String = "")
        Dim msg As String = ""
        ' An empty ExtraMessage skips the prefix. For example, "Load" with the exception message
        ' "Bad" gives "Load Bad" followed by the stack trace.
        If ExtraMessage <> "" Then
            msg = ExtraMessage & " " & ex.Message & "          ----- Stack trace:" & ex.StackTrace
        Else
            msg = ex.Message & "            ----- Stack trace:" & ex.StackTrace
        End If

        MyMsgBox.Show(msg, System.Windows.Forms.MessageBoxButtons.OK)

    End Sub

    ''' <summary>
    ''' Only Descending maps to Ascending. Ascending and None both give Descending.
    ''' </summary>
    Friend Function ToggleSort(ByVal sort As System.Windows.Forms.SortOrder) As System.Windows.Forms.SortOrder
        Try
            If sort = System.Windows.Forms.SortOrder.Descending Then
                Return System.Windows.Forms.SortOrder.Ascending
            Else
                Return System.Windows.Forms.SortOrder.Descending
            End If
        Catch ex As Exception
            Call cyviTiaException(ex)
        End Try
    End Function

End Module
