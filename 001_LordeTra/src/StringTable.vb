''' <summary>
''' Stand-in for the program's table of hidden strings, whose decoder and data are not part of
''' this source. It decodes nothing: every id comes back as its own decimal text, so
''' GetString(-1894306900) returns "-1894306900". GetString, GetText, Lookup and bwt are the
''' names the callers use for the one table.
''' </summary>
Public NotInheritable Class StringTable

    Public Shared Function GetString(ByVal id As Integer) As String
        Return id.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Function GetText(ByVal id As Integer) As String
        Return GetString(id)
    End Function

    Public Shared Function Lookup(ByVal id As Integer) As String
        Return GetString(id)
    End Function

    Public Shared Function bwt(ByVal id As Integer) As String
        Return GetString(id)
    End Function

End Class
