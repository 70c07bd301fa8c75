''' <summary>
''' Checks a table's schema before rows are read from a database source, and maps the source's
''' column types to the table's field types (Table.Relations).
''' </summary>
Public NotInheritable Class RelationManager

    Private _owner As Table

    ''' <summary>When set, the first row read takes each column's type from the source.</summary>
    Friend MapTypes As Boolean = False

    Friend Sub New(ByVal owner As Table)
        _owner = owner
    End Sub

    ''' <summary>
    ''' True when the schema is open and names at least one field. Otherwise the failure is
    ''' recorded in the table's ErrorHandler and False is returned.
    ''' </summary>
    Public Function Validate() As Boolean
        Try
            If Not _owner.Schema.IsReady OrElse _owner.Schema.Fields.Names.Count = 0 Then
                Throw New InvalidOperationException(StringTable.GetString(-1894266541))
            End If
            Return True
        Catch ex As Exception
            _owner.ErrorHandler.SetLastException(ex)
            ErrorLogger.LogError(ex, String.Empty)
            Return False
        End Try
    End Function

    ''' <summary>The FieldType for an OLE DB data type name such as DBTYPE_I4.</summary>
    Public Function MapFieldType(ByVal typeName As String) As Table.FieldType
        Select Case typeName.ToUpperInvariant()
            Case "DBTYPE_DATE", "DBTYPE_DBTIMESTAMP", "DBTYPE_FILETIME"
                Return Table.FieldType.DateTime
            Case "DBTYPE_DBDATE"
                Return Table.FieldType.DateOnly
            Case "DBTYPE_DBTIME"
                Return Table.FieldType.TimeOnly
            Case "DBTYPE_CY"
                Return Table.FieldType.Currency
            Case "DBTYPE_I4", "DBTYPE_I8", "DBTYPE_UI4", "DBTYPE_UI8"
                Return Table.FieldType.Numeric
            Case "DBTYPE_I2", "DBTYPE_UI2"
                Return Table.FieldType.SmallInt
            Case "DBTYPE_UI1", "DBTYPE_I1"
                Return Table.FieldType.Tiny
            Case "DBTYPE_BOOL"
                Return Table.FieldType.Boolean_
            Case "DBTYPE_R4"
                Return Table.FieldType.Single_
            Case "DBTYPE_DECIMAL", "DBTYPE_NUMERIC", "DBTYPE_VARNUMERIC"
                Return Table.FieldType.Decimal_
            Case "DBTYPE_R8"
                Return Table.FieldType.Double_
            Case "DBTYPE_BYTES", "DBTYPE_BINARY", "DBTYPE_VARBINARY", "DBTYPE_LONGVARBINARY"
                Return Table.FieldType.Binary
            Case Else
                Return Table.FieldType.Text
        End Select
    End Function

End Class
