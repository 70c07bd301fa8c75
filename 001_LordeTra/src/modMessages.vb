''' <summary>
''' Titles and texts of the bookmark export messages. The program's own texts are not part of
''' this source, so they stay empty.
''' </summary>
Public Module modMessages
    Public MSG02 As String = String.Empty
    Public MSG03 As String = String.Empty
    Public MSG04 As String = String.Empty
    Public MSG05 As String = String.Empty
    Public MSG170 As String = String.Empty
End Module
