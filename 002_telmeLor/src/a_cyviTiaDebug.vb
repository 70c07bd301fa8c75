' Holds the debug switch and the last stored exception that the Lookup and Update classes consult
' when a call fails. It also turns dash-separated numeric text into characters. When UseDebugMode
' is False, those classes store the caught exception through Exception and then rethrow only its
' message. DecryptIt is self-contained and reads no state from the rest of the class.
Option Explicit On

Public Class a_cyviTiaDebug

    Protected a_Exception As System.Exception
    ''' <summary>
    ''' True by default, so failures are reported through cyviTiaException and methods return a
    ''' failure value instead of throwing.
    ''' </summary>
    Friend UseDebugMode As Boolean = True

    Public Property DebugMode() As Boolean
        Get
            Try
                DebugMode = UseDebugMode
            Catch excep As System.Exception
                cyviTiaException(excep, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                UseDebugMode = value
            Catch excep As System.Exception
                cyviTiaException(excep, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Lookup and Update set this just before rethrowing a wrapped exception, so the original
    ''' exception, with its type and stack trace, stays readable here. Each later failure overwrites
    ''' it, and nothing in this class clears it.
    ''' </summary>
    Public Property Exception() As System.Exception
        Get
            Try
                Exception = a_Exception
            Catch excep As System.Exception
                cyviTiaException(excep, "")
            End Try
        End Get
        Set(ByVal value As System.Exception)
            Try
                a_Exception = value
            Catch excep As System.Exception
                cyviTiaException(excep, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Splits Text at each "-" and maps every numeric token t to Chr((t + 100) * 2 / 20), which is
    ''' Chr((t + 100) / 10). For example, "550-560" gives 65 and 66, so the result is "AB". The
    ''' result is a String typed as Object, and an empty Text returns "". A Nothing Text throws from
    ''' Text.Length, because there is no Try here.
    ''' </summary>
    Public Function DecryptIt(ByVal Text As String) As Object
        Dim s As String = ""
        Dim n, A As Integer
        Dim i As Integer
        Dim k As Integer
        Dim m As Integer
        Dim tPos As Integer
        Dim SPos As Integer
        Dim mS As String
        Dim nS As String

        n = 0
        A = 0
        nS = ""
        SPos = 0
        DecryptIt = ""

        ' Inside the body SPos is moved to the position of the next dash, so the For's own step
        ' lands on the first character after that dash.
        For SPos = 1 To Text.Length
            If (SPos = Text.Length) Then
                Exit For
            End If
            tPos = 0
            tPos = InStr(SPos, Text, "-")
            ' InStr is 1-based and Chars is 0-based, so A = SPos - 1 is the 0-based index where
            ' the current token starts.
            A = SPos
            A = A - 1
            SPos = tPos
            ' With no dash left, the rest of the text from A onward is the last token, and the
            ' loop ends once it is converted.
            If (SPos = 0) Then
                For i = A To Text.Length
                    If (i = Text.Length) Then
                        Exit For
                    Else
                        nS = nS & Text.Chars(i)
                    End If
                Next i
                mS = ""
                ' Option Strict is off, so the numeric text is converted to a number for this
                ' arithmetic and the result is stored back as text. A result that is not whole is
                ' rounded when converted to the Integer that Chr takes.
                nS = nS + 100
                nS = nS * 2
                nS = nS / 20
                mS = Chr(nS)
                s = s & mS
                DecryptIt = s
                Exit For
            Else
                ' n stays 0 after the first token, so only the first token (A = 0) goes to the
                ' Else branch, which reads from index 0. Every later token has A > 0 and is read
                ' from A up to the character before the dash.
                If (A > n) Then
                    tPos -= 1
                    For k = A To tPos
                        If (k = tPos) Then
                            Exit For
                        Else
                            nS = nS + Text.Chars(k)
                        End If
                    Next k

                    nS = nS + 100
                    nS = nS * 2
                    nS = nS / 20

                    mS = Chr(nS)
                    ' nS is cleared so the next token starts empty. The final-token branch above
                    ' skips this because it exits right away.
                    nS = ""
                    s = s & mS
                    DecryptIt = s
                Else
                    n = A
                    tPos -= 1
                    For m = 0 To tPos
                        If (m = tPos) Then
                            Exit For
                        Else
                            nS = nS + Text.Chars(m)
                        End If
                    Next m

                    nS = nS + 100
                    nS = nS * 2
                    nS = nS / 20

                    mS = Chr(nS)
                    nS = ""
                    s = s & mS
                    DecryptIt = s
                End If
            End If

        Next SPos

    End Function


End Class
