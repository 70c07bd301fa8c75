Public Class a_cyviTiaUtil
    Private SaveDBFields As a_cyviTiaSet
    Private ParentMem As CyviTia
    ''' <summary>
    ''' Field and line end markers in the data. eIntField and eintLine hold the character codes of
    ''' these two markers, 253 and 254.
    ''' </summary>
    Friend Shared eoField As Char = CChar("ý")
    Friend Shared eIntField As Integer = 253
    Friend Shared eintLine As Integer = 254
    Friend Shared eoLine As Char = CChar("þ")
#Region "Public Methods"
    ''' <summary>
    ''' Returns a copy of IStr with every field or line marker turned into a space, so the length is
    ''' kept; "A" &amp; eoField &amp; "B" gives "A B". IStr must not be Nothing, because the
    ''' StringBuilder is sized before the Try and that throws to the caller.
    ''' </summary>
    Public Shared Function StripTab(ByVal IStr As String) As String
        '------------------------------------------------------------------------
        ' Function Name:    StripTab
        ' Created On:       02/06/2004 
        ' 
        ' Purpose:          Removes special characters used in Data as well as end of Field and Line
        '
        ' Parameters:       IStr - Input String
        '                           
        ' Returns:          String 
        ' Errors:           Call Exception
        '-------------------------------------------------------------------------
        Dim sb As New System.Text.StringBuilder(IStr.Length)
        Dim i, l As Integer
        Dim OStr As String = ""
        Try
            l = IStr.Length - 1
            For i = 0 To l
                If IStr.Substring(i, 1) = eoField Or IStr.Substring(i, 1) = eoLine Then
                    sb.Append(" ")
                Else
                    sb.Append(IStr.Substring(i, 1))
                End If
            Next
            OStr = sb.ToString
            IStr = Nothing 'Mark for Garbage collection
        Catch ex As Exception
            cyviTiaException(ex)
        End Try
        StripTab = OStr
    End Function

    ''' <summary>
    ''' O'Brien becomes 'O''Brien' and a tab becomes ".". On any error the box is shown and an empty
    ''' string is returned.
    ''' </summary>
    Friend Shared Function SingleQuoted(ByVal InString As String) As String
        '------------------------------------------------------------------------
        ' Function Name:    SingleQuoted
        ' Created On:        02/25/04 
        ' 
        ' Purpose:          Wraps a single quote around the string and returns the result- 
        '                   replaces illegal characters with "."
        '
        ' Parameters:       String - Input String
        '                           
        ' Returns:          String 
        ' Errors:           Call Exception
        '
        ' Called by:        object sqlFldValues
        '-------------------------------------------------------------------------
        Dim i As Integer
        Dim ch, st As String
        Dim sinValue As String = ""
        Try
            For i = 1 To Len(InString)
                ch = Mid(InString, i, 1)
                ' Asc uses the system ANSI code page. Any character outside printable ASCII 32 to
                ' 126 becomes ".", except code 222, which is kept.
                If (Asc(ch) < 32 Or Asc(ch) > 126) And Asc(ch) <> 222 Then
                    Mid(InString, i, 1) = "."
                End If
            Next

            '   Check for single quotes and double them
            '   Is there a single quote in Str?
            If InString.Contains("'") Then
                '   Yes, replace each single quote with two single quotes
                st = InString 'Copy the inString to ST
                InString = "" 'Initialize InString

                For i = 0 To st.Length - 1
                    If st.Substring(i, 1) <> "'" Then
                        InString &= st.Substring(i, 1)
                    Else
                        InString &= "''"
                    End If
                Next
            End If

            sinValue = "'" + InString + "'"
        Catch e As Exception
            cyviTiaException(e)
        End Try
        Return sinValue
    End Function
    ''' <summary>
    ''' Removes one leading quote, either ' or ", and then one trailing quote of either kind. The
    ''' two need not match, so 'abc" gives abc. A trailing quote with no leading quote is left in
    ''' place. On error the box is shown and "" is returned.
    ''' </summary>
    Public Shared Function RemoveSingleQuotes(ByVal StringToModify As String) As String
        '------------------------------------------------------------------------
        ' Function Name:    RemoveSingleQuotes
        ' Created On:       04/06/2004 
        ' 
        ' Purpose:          Returns string with leading and trailing singleQuotes removed
        '
        ' Parameters:       StringToModify 
        '                           
        ' Returns:          String with single quotes replaced
        ' Errors:           """" 
        '
        ' Calls Funcs:      modUtils.cyviTiaException(e)
        '
        '-------------------------------------------------------------------------
        Dim strRet As String = ""
        Try
            If StringToModify.Length > 0 Then
                If StringToModify.Substring(0, 1) = "'" Or StringToModify.Substring(0, 1) = """" Then
                    StringToModify = StringToModify.Substring(1, StringToModify.Length - 1)
                    If StringToModify.Length > 0 AndAlso (StringToModify.Substring(StringToModify.Length - 1, 1) = "'" Or StringToModify.Substring(StringToModify.Length - 1, 1) = """") Then
                        StringToModify = StringToModify.Substring(0, StringToModify.Length - 1)
                    End If
                End If
            End If
            strRet = StringToModify
        Catch e As Exception
            cyviTiaException(e)
        End Try
        Return strRet
    End Function
    ''' <summary>
    ''' Same stripping as RemoveSingleQuotes, but on the caller's variable. Returns True only when
    ''' both ends were stripped. With a leading quote and no trailing one, the leading quote is
    ''' still gone and False is returned. False is also returned after an error box.
    ''' </summary>
    Friend Shared Function InternalRemoveSingleQuotes(ByRef StringToModify As String) As Boolean
        '------------------------------------------------------------------------
        ' Function Name:    InternalRemoveSingleQuotes
        ' Created On:       04/06/2004 
        ' 
        ' Purpose:          Removes leading and trailing single quotes
        '
        ' Parameters:       StringToModify - passed by reference
        '                           
        ' Returns:          Boolean - true if a leading and trailing quote were removed
        ' Errors:           Call Exception
        '
        '   Called by:      cyviTiaListener.ListenerFlds
        '-------------------------------------------------------------------------
        Try
            If StringToModify.Length > 0 Then
                If StringToModify.Substring(0, 1) = "'" Or StringToModify.Substring(0, 1) = """" Then
                    StringToModify = StringToModify.Substring(1, StringToModify.Length - 1)
                    If StringToModify.Substring(StringToModify.Length - 1, 1) = "'" Or StringToModify.Substring(StringToModify.Length - 1, 1) = """" Then
                        StringToModify = StringToModify.Substring(0, StringToModify.Length - 1)
                        Return True
                    End If
                End If
            End If
        Catch e As Exception
            cyviTiaException(e)
        End Try
    End Function
    ''' <summary>
    ''' Deletes every pair of adjacent double quotes, so a""b becomes ab and a""""b also becomes ab.
    ''' Needs the parent CyviTia given to the constructor.
    ''' </summary>
    Friend Function RemoveDoubleQuotes(ByRef StringToModify As String) As Boolean
        '------------------------------------------------------------------------
        ' Function Name:    RemoveDoubleQuotes
        ' Created On:       05/03/2004 
        ' 
        ' Purpose:          Removes the two escaped double quotes that are in the middle of the strings
        '
        ' Parameters:       StringToModify - passed by reference
        '                           
        ' Returns:          Boolean - true if exiting
        ' Errors:           Call Exception
        '
        '   Called by:      cyviTiaListener.ListenerFlds
        '-------------------------------------------------------------------------
        Try
            Dim i As Integer = 0
            If StringToModify.Length > 0 Then
                For i = 0 To StringToModify.Length - 2
                    Try
                        If StringToModify.Substring(i, 2) = """""" Then
                            StringToModify = StringToModify.Substring(0, i) & StringToModify.Substring(i + 2, StringToModify.Length - i - 2)
                            ' The string has just shrunk by two, so step back one and recheck the
                            ' same position. The loop bound was fixed on entry, hence the exit
                            ' test below.
                            i -= 1
                        End If
                        If i >= StringToModify.Length - 2 Then Exit For
                    Catch ex As Exception
                        ' Outside debug mode the exception is stored on ParentMem.Debug with no
                        ' box, and in debug mode the box is shown. Both return False, and any
                        ' pairs already removed stay removed in the caller's string.
                        If ParentMem.Debug.UseDebugMode = False Then
                            ParentMem.Debug.Exception = ex
                            Return False
                        Else
                            cyviTiaException(ex)
                            Return False
                        End If
                    End Try
                Next
            End If
            Return True
        Catch e As Exception
            cyviTiaException(e)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Trailing whitespace is trimmed first, then the result is padded with spaces or cut to
    ''' exactly SizeToAchieve characters. "ab  " to 5 gives "ab   ", and "abcdef" to 3 gives "abc".
    ''' InString must not be Nothing, since the trim runs before the Try.
    ''' </summary>
    Public Shared Function PadString(ByVal InString As String, ByVal SizeToAchieve As Integer) As String
        '------------------------------------------------------------------------
        ' Function Name:    PadString
        ' Created On: 3/5/2004 
        '
        ' Purpose:          Add trailing spaces to a string to get to the desired number of characters
        '                              
        ' Parameters:       Input String, Desired Total number of characters
        '                           
        ' Returns:          Padded String 
        ' Errors:           "False"
        '
        '------------------------------------------------------------------------
        Dim retString As String = InString.TrimEnd()
        Try
            Dim newStrBldr As System.Text.StringBuilder
            ' Sizes above 99 raise here, are caught below and show the box.
            If SizeToAchieve > 99 Then
                Throw New System.InvalidOperationException("cyviTia.Util.Padstring - Param SizeToAchieve must be less than 99")
            End If
            If retString.Length < SizeToAchieve Then
                ' 99 is only the starting capacity. The size check keeps the padded length within
                ' it.
                newStrBldr = New System.Text.StringBuilder(retString, 99)


                newStrBldr.Append(" "c, (SizeToAchieve - retString.Length))
                retString = newStrBldr.ToString
                newStrBldr = Nothing 'mark for Garbage collect
            ElseIf retString.Length > SizeToAchieve Then
                retString = retString.Substring(0, SizeToAchieve)
            Else
                retString = retString
            End If
        Catch ex As Exception
            cyviTiaException(ex)
            Return False
        End Try
        Return retString
    End Function

    ''' <summary>
    ''' Names without an underscore are returned unchanged, digits included. Otherwise every
    ''' underscore is doubled and every digit gets an underscore in front, so FLD_1A becomes
    ''' FLD___1A. There is no Try, so a Nothing name throws to the caller.
    ''' </summary>
    Public Shared Function TranslateDBFieldToCyviTiaFormat(ByVal SchemaFieldName As String) As String
        Dim strTranslated As String = ""
        Dim i As Integer
        If SchemaFieldName.Contains("_") Then
            SchemaFieldName = SchemaFieldName.Replace("_", "__")


            For i = 0 To SchemaFieldName.Length - 1
                If SchemaFieldName.Substring(i, 1) >= "0" And SchemaFieldName.Substring(i, 1) <= "9" Then
                    strTranslated &= "_"
                End If
                strTranslated &= SchemaFieldName.Substring(i, 1)
            Next
        Else
            strTranslated = SchemaFieldName
        End If
        Return strTranslated
    End Function

    ''' <summary>
    ''' Snapshots the current DbFields as strings in a new set, replacing any earlier snapshot.
    ''' </summary>
    Friend Sub DatabaseFieldsSave()
        Dim i As Integer
        Try
            SaveDBFields = New a_cyviTiaSet
            For i = 0 To ParentMem.Setup.FieldMap.DbFields.Count - 1
                SaveDBFields.Add(ParentMem.Setup.FieldMap.DbFields(i).ToString)
            Next
        Catch ex As Exception
            cyviTiaException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the snapshot back by position over the current DbFields, so Save must have run first.
    ''' Errors show the box, and entries written before the error stay written.
    ''' </summary>
    Friend Sub DatabaseFieldsRestore()
        Dim i As Integer
        Try
            For i = 0 To ParentMem.Setup.FieldMap.DbFields.Count - 1
                ParentMem.Setup.FieldMap.DbFields(i) = SaveDBFields(i).ToString
            Next
        Catch ex As Exception
            cyviTiaException(ex)
        End Try
    End Sub
#End Region

#Region "Construction"
    ''' <summary>
    ''' The parent supplies Setup.FieldMap and Debug to the instance methods. The shared helpers do
    ''' not use it.
    ''' </summary>
    Friend Sub New(ByVal Parent As CyviTia)
        ParentMem = Parent
    End Sub
#End Region


End Class
