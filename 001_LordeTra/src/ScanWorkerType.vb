Public Class ScanWorkerType
    Public Sub New(ParamArray a() As Object)
    End Sub
End Class
