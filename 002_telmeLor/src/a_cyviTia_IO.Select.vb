' Decodes dash-separated numeric strings into text and builds the SELECT statement for the current
' read. MakeSelect reads shared settings under cyviTia.DB (select keyword, distinct flag, max
' records and trailing SQL) and the field list in cyviTia.Setup.FieldMap. It takes its FROM clause
' from BracketJoinStmt and uses IsOracleDB to choose between bracket-quoted TOP/LIMIT syntax and
' bracket-free ROWNUM syntax. The finished statement is returned and also stored in CurrentQuery,
' and any error goes to cyviTiaException and yields an empty string.
Partial Class a_cyviTia_IO : Implements IDisposable

    ''' <summary>
    ''' Each dash-separated number n becomes Chr((n + 100) * 2 / 20), that is Chr((n + 100) / 10),
    ''' so "550-590" gives 65 and 69, which is "AE". The arithmetic relies on VB converting
    ''' ContatoreCharAsc between string and number. Empty or one-character input returns "". Any
    ''' exception is swallowed, and the characters decoded so far are returned.
    ''' </summary>
    Friend Shared Function KeyDecryptIt(ByVal Text As String) As String
        Dim CharAsc As String = ""

        Try
            Dim NewText As String = ""
            Dim ContallIntiCiclo As Integer = 0
            Dim ContallFinalCiclo As Integer = 0
            Dim posi As Integer = 0
            Dim contatore As Integer
            Dim ContatoreCharAsc As String = ""

            CharAsc = ""





            For posi = 1 To Text.Length
                If posi = Text.Length Then Exit For

                contatore = 0

                ' InStr is 1-based, so contatore is the dash's 1-based position and posi - 1 is
                ' the 0-based start of the current number. After posi is set to the dash, Next
                ' moves past it.
                contatore = InStr(posi, Text, "-")
                ContallFinalCiclo = posi
                ContallFinalCiclo = ContallFinalCiclo - 1

                posi = contatore


                ' No dash is left, so the rest of the string is the final number, which is decoded
                ' before the function returns here.
                If posi = 0 Then
                    For charPos As Integer = ContallFinalCiclo To Text.Length
                        If charPos = Text.Length Then Exit For
                        ContatoreCharAsc = ContatoreCharAsc & Text(charPos)
                    Next

                    Dim chara As String = ""
                    ContatoreCharAsc = ContatoreCharAsc + 100
                    ContatoreCharAsc = ContatoreCharAsc * 2
                    ContatoreCharAsc = ContatoreCharAsc / 20
                    chara = Chr(ContatoreCharAsc)
                    NewText = NewText & chara
                    CharAsc = NewText
                    Return CharAsc
                End If

                ' Only the first number starts at index 0, so the Else branch handles it and every
                ' later number comes through here. contatore - 1 turns the dash position into the
                ' 0-based index where copying stops.
                If ContallFinalCiclo > ContallIntiCiclo Then
                    contatore = contatore - 1

                    For charPos As Integer = ContallFinalCiclo To contatore
                        If charPos = contatore Then Exit For
                        ContatoreCharAsc = ContatoreCharAsc & Text(charPos)
                    Next

                    ContatoreCharAsc = ContatoreCharAsc + 100
                    ContatoreCharAsc = ContatoreCharAsc * 2
                    ContatoreCharAsc = ContatoreCharAsc / 20

                    Dim chara As String
                    chara = Chr(ContatoreCharAsc)
                    ' Cleared so the next number's digits are not appended to this one's.
                    ContatoreCharAsc = ""
                    NewText = NewText & chara
                    CharAsc = NewText
                Else
                    ContallIntiCiclo = ContallFinalCiclo
                    contatore = contatore - 1
                    For charPos As Integer = 0 To contatore
                        If charPos = contatore Then Exit For
                        ContatoreCharAsc = ContatoreCharAsc & Text(charPos)
                    Next

                    ContatoreCharAsc = ContatoreCharAsc + 100
                    ContatoreCharAsc = ContatoreCharAsc * 2
                    ContatoreCharAsc = ContatoreCharAsc / 20

                    Dim chara As String
                    chara = Chr(ContatoreCharAsc)
                    ContatoreCharAsc = ""
                    NewText = NewText & chara
                    CharAsc = NewText
                End If
            Next

        Catch ex As Exception
        End Try

        Return CharAsc
    End Function

    Friend Function MakeSelect() As String

        Dim SelectStr As String = "Select "

        MakeSelect = ""
        Dim TabsJoin As String

        Try
            ' A caller-supplied keyword replaces the Distinct/Top logic entirely. It is uppercased
            ' and any "SELECT " is stripped, because "Select " is already written.
            If cyviTia.DB.SQLSelectKeyWord <> "" Then
                Dim keyWord As String = cyviTia.DB.SQLSelectKeyWord.ToUpper
                keyWord = keyWord.Replace("SELECT ", "")
                SelectStr = SelectStr & keyWord & " "
            Else
                If cyviTia.DB.SQLDistinct = True Then SelectStr = SelectStr & "Distinct "
                ' TOP is not used for Oracle, which gets a ROWNUM condition further down instead.
                If cyviTia.DB.ReadOptions.MaxRecords > 0 And Me.IsOracleDB = False Then
                    SelectStr = SelectStr & "Top " & cyviTia.DB.ReadOptions.MaxRecords.ToString("0") & " "
                End If
            End If


            For fieldIndex As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                Try
                    Dim fName As String = cyviTia.Setup.FieldMap.DbFields.Item(fieldIndex)

                    ' "tbl.col" becomes "[tbl].[col]" and "col" becomes "[col]", while a name
                    ' starting with a dot stays unbracketed. An empty name emits an empty string
                    ' literal so later columns keep their positions.
                    If fName <> "" Then
                        If fName.Contains(".") Then
                            Dim dotPos As Integer = fName.IndexOf(".")
                            If dotPos > 0 Then
                                Dim tablePart = "[" & fName.Substring(0, dotPos) & "]."
                                fName = tablePart & "[" & fName.Substring(dotPos + 1, fName.Length - dotPos - 1) & "]"
                            End If
                        Else
                            fName = "[" & fName.Substring(0, fName.Length) & "]"
                        End If
                        SelectStr = SelectStr & fName
                        SelectStr = SelectStr & ""
                    Else
                        SelectStr = SelectStr & " """" "
                    End If
                    SelectStr = SelectStr & ", "

                Catch ex As Exception
                    ' A failure on any single field abandons the whole statement.
                    cyviTiaException(ex, "")
                    Return ""
                End Try
            Next

            ' Drops the ", " left after the last field.
            SelectStr = SelectStr.Substring(0, SelectStr.Length - 2)

            TabsJoin = BracketJoinStmt()

            SelectStr = SelectStr & " From " & TabsJoin

            ' For Oracle, every [ and ] is removed from both the column list and the trailing SQL.
            If Me.IsOracleDB = True Then

                SelectStr = SelectStr.Replace("[", "")
                SelectStr = SelectStr.Replace("]", "")

                Dim sqlFollowing As String = cyviTia.DB.SQLFollowing

                ' With MaxRecords 50, a trailing "where a=1" becomes "where ROWNUM <= 50 AND a=1",
                ' while "order by x" becomes "WHERE  ROWNUM <= 50 order by x". Nothing is added if
                ' ROWNUM is already present.
                If cyviTia.DB.ReadOptions.MaxRecords > 0 Then
                    Dim rownumClause = ""
                    If sqlFollowing.ToUpper.Contains("ROWNUM ") = False Then
                        If sqlFollowing.ToUpper.Contains("WHERE ") = False Then
                            rownumClause = "WHERE " & " ROWNUM <= " & cyviTia.DB.ReadOptions.MaxRecords.ToString("0")
                        Else
                            sqlFollowing = sqlFollowing.Insert(sqlFollowing.ToUpper.IndexOf("WHERE ") + 6, "ROWNUM <= " & cyviTia.DB.ReadOptions.MaxRecords.ToString("0") & " AND ")
                        End If
                    End If
                    sqlFollowing = rownumClause & " " & sqlFollowing
                End If

                sqlFollowing = sqlFollowing.Replace("[", "")
                sqlFollowing = sqlFollowing.Replace("]", "")

                SelectStr = SelectStr & " " & sqlFollowing

                MakeSelect = SelectStr
                CurrentQuery = SelectStr
            End If


            ' The trailing SQL is appended exactly as given, brackets kept.
            If Me.IsOracleDB = False Then
                SelectStr = SelectStr & " " & cyviTia.DB.SQLFollowing
                If cyviTia.DB.ReadOptions.MaxRecords > 0 Then
                    ' Here "Limit 0,N" means skip 0 rows and return N. It is not added when the
                    ' caller's text already has LIMIT, or when TOP was already emitted.
                    If SelectStr.ToUpper.Contains("LIMIT ") = False And cyviTia.DB.SQLSelectKeyWord <> "" Then
                        SelectStr = SelectStr & " Limit 0," & cyviTia.DB.ReadOptions.MaxRecords.ToString("0") & " "
                    End If
                End If
                MakeSelect = SelectStr
                CurrentQuery = SelectStr
            End If

        Catch ex As Exception
            cyviTiaException(ex, "")
            Return ""
        End Try



    End Function


End Class 'end main class
