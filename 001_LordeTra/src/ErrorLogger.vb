''' <summary>
''' Records the program's errors in the trace output and keeps the latest one. The Show names
''' also put the error in front of the user: ShowErrorMessage always, ShowDebugMessage only while a
''' debugger is attached. LogError and Log only record.
''' </summary>
Public NotInheritable Class ErrorLogger

    Public Shared LastError As Exception

    Public Shared Sub LogError(ByVal ex As Exception, ByVal context As String)
        LastError = ex
        Trace.WriteLine(DateTime.Now.ToString("s") & " " & context & " " & ex.ToString())
    End Sub

    Public Shared Sub Log(ByVal ex As Exception, ByVal context As String)
        LogError(ex, context)
    End Sub

    Public Shared Sub ShowErrorMessage(ByVal ex As Exception, ByVal context As String)
        LogError(ex, context)
        MessageBox.Show(ex.Message & If(String.IsNullOrEmpty(context), String.Empty, vbCrLf & context), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Shared Sub ShowDebugMessage(ByVal ex As Exception, ByVal context As String)
        If Debugger.IsAttached Then ShowErrorMessage(ex, context) Else LogError(ex, context)
    End Sub

End Class
