''' <summary>
''' The name frmMain uses for the hidden-string table: GetString is StringTable.GetString.
''' </summary>
Public NotInheritable Class Localizer

    Public Shared Function GetString(ByVal id As Integer) As String
        Return StringTable.GetString(id)
    End Function

End Class
