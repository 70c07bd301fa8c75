Option Explicit On

Imports System.Data.OleDb

''' <summary>
''' Reads the schema of the tables behind an open OLE DB connection and fills, for each mapped
''' field, Setup.FieldMaps.DataType, FieldNoNulls and FieldIndexes. A field named "Table.Field"
''' is looked up in that table, any other in DB.TableName (or in the FROM text when it names a
''' single table). A field the schema does not hold keeps the values AddDBField gave it.
''' </summary>
Public Class a_cyviTiaSchema

    Private cyviTia As CyviTia

    Friend Sub New(ByVal Parent As CyviTia)
        Try
            cyviTia = Parent
        Catch excep As Exception
            cyviTiaException(excep, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the field types, null flags and index flags from the schema of the open connection
    ''' cyviTia.IO.OleDbConnection. Returns False when the schema cannot be read.
    ''' </summary>
    Public Function GetDatabaseSchema() As Boolean
        Dim Columns As New Dictionary(Of String, DataTable)
        Dim Indexes As New Dictionary(Of String, DataTable)
        Try
            Dim cn As OleDbConnection = cyviTia.IO.OleDbConnection
            If cn Is Nothing OrElse cn.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("cyviTia.Schema.GetDatabaseSchema - the OleDbConnection is not open.")
            End If
            ' The table a plain field name belongs to
            Dim DefaultTable As String = cyviTia.DB.TableName
            If DefaultTable = "" And cyviTia.DB.SQLJoinStmt <> "" Then
                Dim j As String = cyviTia.DB.SQLJoinStmt.Replace("[", "").Replace("]", "").Trim
                If Not (j.Contains(",") Or j.Contains(" ") Or j.Contains("(")) Then DefaultTable = j
            End If

            For i As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                Dim FieldName As String = cyviTia.Setup.FieldMap.DbFields(i)
                If FieldName = "" Then Continue For
                Dim TableName As String = DefaultTable
                Dim dotPos As Integer = FieldName.IndexOf(".")
                If dotPos > 0 Then
                    TableName = FieldName.Substring(0, dotPos)
                    FieldName = FieldName.Substring(dotPos + 1)
                End If
                If cyviTia.IO.IsOracleDB Then TableName = TableName.ToUpper
                Dim Key As String = TableName.ToUpper

                If Not Columns.ContainsKey(Key) Then
                    Dim tn As Object = Nothing
                    If TableName <> "" Then tn = TableName
                    Columns(Key) = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tn, Nothing})
                    Try
                        Indexes(Key) = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Indexes, New Object() {Nothing, Nothing, Nothing, Nothing, tn})
                    Catch ex As Exception
                        ' A provider without an index rowset leaves every field not indexed.
                        Indexes(Key) = Nothing
                    End Try
                End If

                For Each Row As DataRow In Columns(Key).Rows
                    If Row("COLUMN_NAME").ToString.ToUpper = FieldName.ToUpper Then
                        cyviTia.Setup.FieldMaps.DataType(i) = FieldDataType(CInt(Row("DATA_TYPE")))
                        If Not IsDBNull(Row("IS_NULLABLE")) AndAlso CBool(Row("IS_NULLABLE")) Then
                            cyviTia.Setup.FieldMaps.FieldNoNulls(i) = CyviTia.Schema_Allow_Nulls.NullAllowed
                        Else
                            cyviTia.Setup.FieldMaps.FieldNoNulls(i) = CyviTia.Schema_Allow_Nulls.NoNullsAllowed
                        End If
                        Exit For
                    End If
                Next

                cyviTia.Setup.FieldMaps.FieldIndexes(i) = CyviTia.Schema_Is_Indexed.NotIndexed
                If Not Indexes(Key) Is Nothing Then
                    For Each Row As DataRow In Indexes(Key).Rows
                        If Row("COLUMN_NAME").ToString.ToUpper = FieldName.ToUpper Then
                            If Not IsDBNull(Row("UNIQUE")) AndAlso CBool(Row("UNIQUE")) Then
                                cyviTia.Setup.FieldMaps.FieldIndexes(i) = CyviTia.Schema_Is_Indexed.Indexed_NoDups
                                Exit For
                            End If
                            cyviTia.Setup.FieldMaps.FieldIndexes(i) = CyviTia.Schema_Is_Indexed.Indexed_AllowDups
                        End If
                    Next
                End If
            Next
            Return True

        Catch ex As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The cyviTia type of an OLE DB column type (the DATA_TYPE of the Columns rowset).
    ''' </summary>
    Friend Shared Function FieldDataType(ByVal OleDbType As Integer) As CyviTia.DataType
        ' The two enums give a type the same number; eOleDbType also names the binary kinds.
        Select Case OleDbType
            Case DbTypeENum.DBTYPE_I2, DbTypeENum.DBTYPE_UI2
                Return CyviTia.DataType.SmallInt
            Case DbTypeENum.DBTYPE_I4, DbTypeENum.DBTYPE_UI4, DbTypeENum.DBTYPE_I8, DbTypeENum.DBTYPE_UI8
                Return CyviTia.DataType.Numeric
            Case DbTypeENum.DBTYPE_I1, DbTypeENum.DBTYPE_UI1
                Return CyviTia.DataType.Tiny
            Case DbTypeENum.DBTYPE_R4
                Return CyviTia.DataType.Single_
            Case DbTypeENum.DBTYPE_R8
                Return CyviTia.DataType.Double_
            Case DbTypeENum.DBTYPE_CY
                Return CyviTia.DataType.Currency
            Case DbTypeENum.DBTYPE_DECIMAL, DbTypeENum.DBTYPE_NUMERIC, DbTypeENum.DBTYPE_VARNUMERIC
                Return CyviTia.DataType.Decimal_
            Case DbTypeENum.DBTYPE_BOOL
                Return CyviTia.DataType.Boolean_
            Case DbTypeENum.DBTYPE_DATE, DbTypeENum.DBTYPE_DBTIMESTAMP, DbTypeENum.DBTYPE_FILETIME
                Return CyviTia.DataType.DateTime
            Case DbTypeENum.DBTYPE_DBDATE
                Return CyviTia.DataType.DateOnly
            Case DbTypeENum.DBTYPE_DBTIME
                Return CyviTia.DataType.TimeOnly
            Case DbTypeENum.DBTYPE_BYTES, eOleDbType.VarBinary, eOleDbType.LongVarBinary
                Return CyviTia.DataType.Binary
            Case Else
                Return CyviTia.DataType.Text
        End Select
    End Function

End Class
