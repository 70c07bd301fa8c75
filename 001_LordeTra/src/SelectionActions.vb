Public Class SelectionActions
    Public Sub New(ParamArray a() As Object)
    End Sub
End Class
