''' <summary>
''' Status text shown when a job has finished.
''' </summary>
Public Module ReadyText
    Public gstrReady As String = "Ready"
End Module
