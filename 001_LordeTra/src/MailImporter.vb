Public Class MailImporter
    Public Sub New(ParamArray a() As Object)
    End Sub
End Class
