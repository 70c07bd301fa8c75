' STAND-IN for the spell-check extension library that ArticleEditor imports (i00SpellCheck),
' which no package registry serves. Only the member 001 calls exists: EnableSpellCheck, which
' colours red, in every rich text box of the control, the words that the system word list
' (/usr/share/dict/words, one word a line) does not hold. Without a word list nothing is marked.
Imports System.Text.RegularExpressions

Namespace Global.i00SpellCheck

    Public Module SpellCheckFormExtension

        Private Const WordListPath As String = "/usr/share/dict/words"
        Private ReadOnly WordPattern As New Regex("[A-Za-z']+")
        Private _words As HashSet(Of String)

        ''' <summary>Checks the rich text boxes of control now and whenever their text changes.</summary>
        Public Sub EnableSpellCheck(ByVal control As Control)
            For Each child As Control In control.Controls
                Dim box As RichTextBox = TryCast(child, RichTextBox)
                If box IsNot Nothing Then
                    AddHandler box.TextChanged, AddressOf OnTextChanged
                    MarkUnknownWords(box)
                Else
                    EnableSpellCheck(child)
                End If
            Next
        End Sub

        Private Sub OnTextChanged(ByVal sender As Object, ByVal e As EventArgs)
            MarkUnknownWords(DirectCast(sender, RichTextBox))
        End Sub

        Private Sub MarkUnknownWords(ByVal box As RichTextBox)
            If _words Is Nothing Then
                _words = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                If File.Exists(WordListPath) Then _words.UnionWith(File.ReadAllLines(WordListPath))
            End If
            If _words.Count = 0 OrElse box.TextLength = 0 Then Return
            Dim start As Integer = box.SelectionStart, length As Integer = box.SelectionLength
            RemoveHandler box.TextChanged, AddressOf OnTextChanged
            Try
                box.SelectAll()
                box.SelectionColor = box.ForeColor
                For Each word As Match In WordPattern.Matches(box.Text)
                    If Not _words.Contains(word.Value.Trim("'"c)) Then
                        box.Select(word.Index, word.Length)
                        box.SelectionColor = Color.Red
                    End If
                Next
                box.Select(start, length)
            Finally
                AddHandler box.TextChanged, AddressOf OnTextChanged
            End Try
        End Sub

    End Module

End Namespace
