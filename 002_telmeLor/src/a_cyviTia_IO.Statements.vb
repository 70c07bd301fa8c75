Partial Friend Class a_cyviTia_IO : Implements IDisposable

    ' insert statement
    Friend Function MakeInsert() As String
        Dim result As String = ""
        Try
            Dim s As String
            Dim v As String
            Dim first As Boolean
            s = "Insert into " & cyviTia.DB.TableName & " ("
            v = "Values ("
            first = False
            Dim _w As Boolean

            For i As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                _w = True
                If cyviTia.Setup.FieldMap.DbFields(i) <> "" Then
                    If cyviTia.DB.WriteOptions.FieldBeginsWith <> "" Then
                        If Not cyviTia.Setup.FieldMap.DbFields(i).ToString.ToUpper.StartsWith(cyviTia.DB.WriteOptions.FieldBeginsWith.ToUpper, StringComparison.Ordinal) Then
                            _w = False
                        End If
                    End If
                    If _w Then
                        If first Then
                            s &= ", "
                            v &= ", "
                        End If
                        first = True
                        s &= "[" & cyviTia.Setup.FieldMap.DbFields(i) & "]"
                        Dim nc As CyviTia.Schema_Allow_Nulls
                        Try
                            nc = CType(cyviTia.Setup.FieldMaps.FieldNoNulls(i), CyviTia.Schema_Allow_Nulls)
                            Select Case cyviTia.Setup.FieldMaps.DataType(i)
                                Case CyviTia.DataType.DateOnly, CyviTia.DataType.DateTime
                                    If cyviTia.DataRow(i) = "" Then
                                        If cyviTia.DB._DefaultDate <> "" Then
                                            v &= SingleQuoted(cyviTia.DB._DefaultDate)
                                        Else
                                            If nc = CyviTia.Schema_Allow_Nulls.NoNullsAllowed Then
                                                v &= SingleQuoted(CStr(Constants.DATE_NOT_FOUND))
                                            Else
                                                v &= "NULL"
                                            End If
                                        End If
                                    Else
                                        If Not DateTime.TryParse(CStr(cyviTia.DataRow(i)), Nothing) Then
                                            If cyviTia.DB._DefaultDate <> "" Then
                                                v &= SingleQuoted(cyviTia.DB._DefaultDate)
                                            Else
                                                v &= "NULL"
                                            End If
                                        Else
                                            Dim sd As String = Format(CDate(cyviTia.DataRow(i).ToString), "MM/dd/yyyy hh:mm:ss tt")
                                            v &= SingleQuoted(sd)
                                        End If
                                    End If
                                Case CyviTia.DataType.TimeOnly
                                    If cyviTia.DataRow(i) = "" Then
                                        If nc = CyviTia.Schema_Allow_Nulls.NoNullsAllowed Then
                                            v &= SingleQuoted(CStr(Constants.DATE_NOT_FOUND))
                                        Else
                                            v &= "NULL"
                                        End If
                                    Else
                                        If Not DateTime.TryParse(CStr(cyviTia.DataRow(i)), Nothing) Then
                                            If cyviTia.DB._DefaultDate <> "" Then
                                                v &= SingleQuoted(cyviTia.DB._DefaultDate)
                                            Else
                                                v &= SingleQuoted(CStr(Constants.DATE_NOT_FOUND))
                                            End If
                                        Else
                                            v &= SingleQuoted(CStr(Constants.DATE_NOT_FOUND & cyviTia.DataRow(i)))
                                        End If
                                    End If
                                Case CyviTia.DataType.Currency, CyviTia.DataType.Numeric
                                    Dim nn As String = ""
                                    If cyviTia.DataRow(i) = "" Then
                                        nn = "0"
                                    Else
                                        Dim md As Double = 0
                                        If (Not Double.TryParse(CStr(cyviTia.DataRow(i)), md)) Or cyviTia.DataRow(i) = "" Then
                                            If cyviTia.Setup.FieldMaps.DataDefaultValue(i) <> "" Then
                                                nn = CStr(cyviTia.Setup.FieldMaps.DataDefaultValue(i))
                                            Else
                                                nn = "0"
                                            End If
                                        Else
                                            nn = md.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture)
                                        End If
                                    End If
                                    v &= nn
                                Case CyviTia.DataType.Text
                                    If cyviTia.DataRow(i) = "" Then
                                        If cyviTia.Setup.FieldMaps.DataDefaultValue(i) <> "" Then
                                            v &= cyviTia.Setup.FieldMaps.DataDefaultValue(i)
                                        Else
                                            If nc <> CyviTia.Schema_Allow_Nulls.NoNullsAllowed Then v &= "NULL" Else v &= "''"
                                        End If
                                    Else
                                        v &= SingleQuoted(CStr(cyviTia.DataRow(i)))
                                    End If
                                Case CyviTia.DataType.Boolean_
                                    If cyviTia.DataRow(i) = "" Then
                                        v &= "0"
                                    Else
                                        If cyviTia.DataRow(i).ToString.ToUpper = "TRUE" Then v &= "1" Else v &= "0"
                                    End If
                                Case Else
                                    If cyviTia.DataRow(i) = "" Then
                                        If nc <> CyviTia.Schema_Allow_Nulls.NoNullsAllowed Then v &= "NULL" Else v &= "''"
                                    Else
                                        v &= SingleQuoted(CStr(cyviTia.DataRow(i)))
                                    End If
                            End Select
                        Catch ex As Exception
                            If Not cyviTia.Debug.UseDebugMode Then
                                cyviTia.Debug.Exception = ex
                                Throw New InvalidOperationException(ex.Message)
                            End If
                            cyviTiaException(ex, "")
                            Return CStr(-1)
                        End Try

                    End If
                End If
            Next
            s &= ")"
            v &= ")"
            result = s & " " & v
        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            result = CStr(-1)
        End Try
        Return result
    End Function

    ' update statement
    Friend Function MakeUpdate() As String
        Dim result As String = ""
        Try
            Dim s As String
            Dim w As String
            Dim v As String
            Dim ndx As Integer
            Dim first As Boolean
            s = "Update " & cyviTia.DB.TableName & " set "
            first = False
            cyviTia.Update.UpdateKeys.Sort()
            ' col by read order
            Dim vals As New a_cyviTiaSet()
            For i As Integer = 0 To cyviTia.Update.UpdateKeys.Count - 1
                vals.Add("")
            Next
            v = ""
            Dim kndx As Integer
            Dim _w As Boolean
            For i As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                _w = True
                If cyviTia.Setup.FieldMap.DbFields.Item(i) <> "" Then
                    If cyviTia.DB.WriteOptions.FieldBeginsWith <> "" Then
                        If Not cyviTia.Setup.FieldMap.DbFields.Item(i).ToString.ToUpper.StartsWith(cyviTia.DB.WriteOptions.FieldBeginsWith.ToUpper, StringComparison.Ordinal) Then
                            _w = False
                        End If
                    End If

                    If _w Then
                        kndx = cyviTia.Update.UpdateKeys.BinarySearch(i.ToString)
                        If first Then
                            s &= ", "
                        End If
                        first = True
                        s &= "[" & cyviTia.Setup.FieldMap.DbFields.Item(i) & "]" & " = "
                        Dim nc As CyviTia.Schema_Allow_Nulls
                        Try
                            nc = CType(cyviTia.Setup.FieldMaps.FieldNoNulls(i), CyviTia.Schema_Allow_Nulls)
                            Select Case cyviTia.Setup.FieldMaps.DataType(i)
                                Case CyviTia.DataType.DateOnly, CyviTia.DataType.DateTime
                                    If cyviTia.DataRow(i) = "" Then
                                        If cyviTia.DB._DefaultDate <> "" Then
                                            v = SingleQuoted(cyviTia.DB._DefaultDate)
                                        Else
                                            If nc = CyviTia.Schema_Allow_Nulls.NoNullsAllowed Then
                                                v = SingleQuoted(CStr(Constants.DATE_NOT_FOUND))
                                            Else
                                                v = "NULL"
                                            End If
                                        End If
                                    Else
                                        Dim d As DateTime
                                        If Not DateTime.TryParse(CStr(cyviTia.DataRow(i)), d) Then
                                            If cyviTia.DB._DefaultDate <> "" Then
                                                v = SingleQuoted(cyviTia.DB._DefaultDate)
                                            Else
                                                v = SingleQuoted(CStr(Constants.DATE_NOT_FOUND))

                                            End If
                                        Else
                                            Dim sd As String = Format(CDate(cyviTia.DataRow(i).ToString), "MM/dd/yyyy hh:mm:ss tt")
                                            v = SingleQuoted(sd)
                                        End If
                                    End If
                                Case CyviTia.DataType.TimeOnly
                                    If cyviTia.DataRow(i) = "" Then
                                        If nc = CyviTia.Schema_Allow_Nulls.NoNullsAllowed Then
                                            v = SingleQuoted(CStr(Constants.DATE_NOT_FOUND))
                                        Else
                                            v = "NULL"
                                        End If
                                    Else
                                        If Not DateTime.TryParse(CStr(cyviTia.DataRow(i)), Nothing) Then
                                            If cyviTia.DB._DefaultDate <> "" Then
                                                v = SingleQuoted(cyviTia.DB._DefaultDate)
                                            Else
                                                v = SingleQuoted(CStr(Constants.DATE_NOT_FOUND))

                                            End If
                                        Else
                                            v = SingleQuoted(CStr(Constants.DATE_NOT_FOUND & cyviTia.DataRow(i)))
                                        End If
                                    End If
                                Case CyviTia.DataType.Currency, CyviTia.DataType.Numeric
                                    Dim nn As String = ""
                                    If cyviTia.DataRow(i) = "" Then
                                        nn = "0"
                                    Else
                                        Dim d As Double = 0
                                        If (Not Double.TryParse(CStr(cyviTia.DataRow(i)), d)) Or cyviTia.DataRow(i) = "" Then
                                            If cyviTia.Setup.FieldMaps.DataDefaultValue(i) <> "" Then
                                                nn = CStr(cyviTia.Setup.FieldMaps.DataDefaultValue(i))
                                            Else
                                                nn = "0"
                                            End If
                                        Else
                                            nn = d.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture)
                                        End If
                                    End If
                                    v = nn
                                Case CyviTia.DataType.Text
                                    If cyviTia.DataRow(i) = "" Then
                                        If cyviTia.Setup.FieldMaps.DataDefaultValue(i) <> "" Then
                                            v = CStr(cyviTia.Setup.FieldMaps.DataDefaultValue(i))
                                        Else
                                            If nc <> CyviTia.Schema_Allow_Nulls.NoNullsAllowed Then v = "NULL" Else v = "''"
                                        End If
                                    Else
                                        v = SingleQuoted(CStr(cyviTia.DataRow(i)))
                                    End If
                                Case CyviTia.DataType.Boolean_
                                    If cyviTia.DataRow(i) = "" Then
                                        v = "0"
                                    Else
                                        If cyviTia.DataRow(i).ToString.ToUpper = "TRUE" Then v = "1" Else v = "0"
                                    End If
                                Case Else
                                    If cyviTia.DataRow(i) = "" Then
                                        If nc <> CyviTia.Schema_Allow_Nulls.NoNullsAllowed Then v = "NULL" Else v = "''"
                                    Else
                                        v = SingleQuoted(CStr(cyviTia.DataRow(i)))
                                    End If
                            End Select
                            s &= v
                            If kndx >= 0 Then vals.Item(kndx) = v
                        Catch ex As Exception
                            If Not cyviTia.Debug.UseDebugMode Then
                                cyviTia.Debug.Exception = ex
                                Throw New InvalidOperationException(ex.Message)
                            End If
                            cyviTiaException(ex, "")
                            Return CStr(-1)
                        End Try
                    End If
                End If
            Next
            w = " Where "
            first = False
            For i As Integer = 0 To cyviTia.Update.UpdateKeys.Count - 1
                If first Then w &= " AND "
                ndx = CInt(Val(cyviTia.Update.UpdateKeys.Item(i)))
                w &= "[" & cyviTia.Setup.FieldMap.DbFields(ndx) & "]" & " = " & vals.Item(i)
                first = True
            Next
            result = s & w
        Catch ex As Exception
            If Not cyviTia.Debug.UseDebugMode Then
                cyviTia.Debug.Exception = ex
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
            result = CStr(-1)
        End Try
        Return result
    End Function

    ' create table statement
    Friend Function CreateTable() As String
        Dim result As String = ""
        Try
            Dim s As String
            Dim first As Boolean
            Dim _wx As Boolean
            Dim dt As Object
            LookupPerformed = False
            s = "Create Table " & cyviTia.DB.TableName & " ( "
            first = False
            For i As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                Try
                    _wx = True
                    If cyviTia.DB.WriteOptions.FieldBeginsWith <> "" Then
                        If Not cyviTia.Setup.FieldMap.DbFields(i).ToString.ToUpper.StartsWith(cyviTia.DB.WriteOptions.FieldBeginsWith.ToUpper, StringComparison.Ordinal) Then
                            _wx = False
                        End If
                    End If

                    If _wx And cyviTia.Setup.FieldMap.DbFields(i) <> "" Then
                        If first Then s &= ", "
                        first = True
                        s &= cyviTia.Setup.FieldMap.DbFields(i)
                        dt = cyviTia.Setup.FieldMaps.DataType(i)
                        If dt = CyviTia.DataType.Text Then
                            s &= " Char(255)"
                        ElseIf dt = CyviTia.DataType.DateTime Then
                            s &= " DATETIME"
                        ElseIf dt = CyviTia.DataType.DateOnly Then
                            s &= " DATETIME"
                        ElseIf dt = CyviTia.DataType.TimeOnly Then
                            s &= " DATETIME"
                        ElseIf dt = CyviTia.DataType.Currency Then
                            s &= " CURRENCY"
                        ElseIf dt = CyviTia.DataType.Numeric Then
                            s &= " LONG"
                        Else
                            s &= " Char(255)"
                        End If
                    End If
                Catch ex As Exception
                    cyviTiaException(ex, "")
                    Return ""
                End Try
            Next
            s &= ")"
            result = s
        Catch ex As Exception
            cyviTiaException(ex, "")
            result = ""
        End Try
        Return result
    End Function
End Class
