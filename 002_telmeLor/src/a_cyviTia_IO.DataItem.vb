Option Explicit On

Imports System.Data.OleDb

Partial Friend Class a_cyviTia_IO : Implements IDisposable

    ''' <summary>
    ''' Appends the reader's current row to DataHolder as one a_cyviTiaSet of strings, one per
    ''' column, with a Nothing entry in DataUpdated. Each value is read by the field's
    ''' Setup.FieldMaps.DataType and shaped by its FieldStringFormat; a null gives "" (or the
    ''' format applied to zero). On the first row a column whose type the schema left as Text but
    ''' that the reader delivers as another type takes the reader's type. With DoReadSkipBlank, a
    ''' row whose FieldReadSkipBlank field is blank or zero is not added. Returns 0, or -1 on an
    ''' error in debug mode.
    ''' </summary>
    Friend Function AddDataItem(ByVal reader As OleDbDataReader, ByVal firstRow As Boolean) As Integer
        Dim Result As Integer = 0
        Dim Value As String
        Dim SkipRow As Boolean = False
        Dim Row As New a_cyviTiaSet
        Dim Fmt As String
        Dim FieldType As CyviTia.DataType
        Dim Number As Long

        Try
            If firstRow Then
                For col As Integer = 0 To reader.FieldCount - 1
                    If col < cyviTia.Setup.FieldMaps.DataType.Count AndAlso cyviTia.Setup.FieldMaps.DataType(col) = CyviTia.DataType.Text _
                       AndAlso Not reader.GetFieldType(col) Is GetType(String) Then
                        cyviTia.Setup.FieldMaps.DataType(col) = ReaderDataType(reader.GetFieldType(col))
                    End If
                Next
            End If

            For col As Integer = 0 To reader.FieldCount - 1
                FieldType = CyviTia.DataType.Text
                Fmt = ""
                If col < cyviTia.Setup.FieldMaps.DataType.Count Then
                    FieldType = CType(cyviTia.Setup.FieldMaps.DataType(col), CyviTia.DataType)
                    Fmt = CStr(cyviTia.Setup.FieldMaps.FieldStringFormat(col))
                End If
                Value = ""
                Try
                    If reader.IsDBNull(col) Then
                        ' A null takes the format applied to zero (or the not-found date); unformatted it is blank.
                        If Fmt <> "" Then
                            Select Case FieldType
                                Case CyviTia.DataType.DateTime, CyviTia.DataType.DateOnly, CyviTia.DataType.TimeOnly
                                    Value = Constants.DATE_NOT_FOUND.ToString(Fmt)
                                Case CyviTia.DataType.Text, CyviTia.DataType.Binary
                                    Value = ""
                                Case Else
                                    Value = CDbl(0).ToString(Fmt)
                            End Select
                        End If
                    Else
                        Select Case FieldType
                            Case CyviTia.DataType.Currency, CyviTia.DataType.Decimal_
                                Value = reader.GetDecimal(col).ToString(Fmt)
                            Case CyviTia.DataType.Numeric
                                Try
                                    Value = reader.GetInt32(col).ToString(Fmt)
                                Catch ex As Exception
                                    Value = reader.GetInt64(col).ToString(Fmt)
                                End Try
                            Case CyviTia.DataType.Boolean_
                                Value = CStr(reader.GetBoolean(col))
                            Case CyviTia.DataType.Tiny
                                Value = reader.GetByte(col).ToString(Fmt)
                            Case CyviTia.DataType.SmallInt
                                Value = reader.GetInt16(col).ToString(Fmt)
                            Case CyviTia.DataType.Single_
                                Value = reader.GetFloat(col).ToString(Fmt)
                            Case CyviTia.DataType.Double_
                                Value = reader.GetDouble(col).ToString(Fmt)
                            Case CyviTia.DataType.DateOnly, CyviTia.DataType.DateTime
                                Value = reader.GetDateTime(col).ToString(Fmt)
                            Case CyviTia.DataType.TimeOnly
                                If Fmt <> "" Then Value = reader.GetDateTime(col).ToString(Fmt) Else Value = reader.GetDateTime(col).ToString("T")
                            Case CyviTia.DataType.Binary
                                Value = ""
                            Case Else
                                If Fmt <> "" Then Value = Val(reader.GetValue(col).ToString).ToString(Fmt) Else Value = reader.GetValue(col).ToString
                        End Select
                    End If
                Catch ex As Exception
                    If cyviTia.Debug.UseDebugMode = False Then
                        cyviTia.Debug.Exception = ex
                        Throw New InvalidOperationException(ex.Message & " Query: " & CurrentQuery)
                    End If
                    cyviTiaException(ex, "cyviTia.Read: record " & cyviTia.DataHolder.Count.ToString & ", field " & reader.GetName(col) & ":")
                    Return -1
                End Try

                If cyviTia.Setup.FieldMaps.DoReadSkipBlank AndAlso col < cyviTia.Setup.FieldMaps.FieldReadSkipBlank.Count _
                   AndAlso cyviTia.Setup.FieldMaps.FieldReadSkipBlank(col) = True Then
                    Select Case FieldType
                        Case CyviTia.DataType.DateTime, CyviTia.DataType.DateOnly, CyviTia.DataType.TimeOnly
                        Case CyviTia.DataType.Binary
                            SkipRow = True
                        Case Else
                            If Value.Trim = "" Then SkipRow = True
                            If Long.TryParse(Value.Trim, Number) AndAlso Number = 0 Then SkipRow = True
                    End Select
                End If

                Row.Add(Value.Trim)
            Next

            If Not SkipRow Then
                cyviTia.DataHolder.Add(Row)
                cyviTia.DataUpdated.Add(Nothing)
            End If

        Catch ex As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            Result = -1
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' The cyviTia type of a column by the .NET type the reader gives it.
    ''' </summary>
    Private Shared Function ReaderDataType(ByVal t As Type) As CyviTia.DataType
        Select Case Type.GetTypeCode(t)
            Case TypeCode.Int16, TypeCode.UInt16 : Return CyviTia.DataType.SmallInt
            Case TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64 : Return CyviTia.DataType.Numeric
            Case TypeCode.Byte, TypeCode.SByte : Return CyviTia.DataType.Tiny
            Case TypeCode.Single : Return CyviTia.DataType.Single_
            Case TypeCode.Double : Return CyviTia.DataType.Double_
            Case TypeCode.Decimal : Return CyviTia.DataType.Decimal_
            Case TypeCode.Boolean : Return CyviTia.DataType.Boolean_
            Case TypeCode.DateTime : Return CyviTia.DataType.DateTime
            Case Else
                If t Is GetType(Byte()) Then Return CyviTia.DataType.Binary
                Return CyviTia.DataType.Text
        End Select
    End Function

End Class
