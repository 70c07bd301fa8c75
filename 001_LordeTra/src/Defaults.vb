Friend Module Defaults

    Friend DefaultIndex As Integer = -1

    ''' <summary>
    ''' CDate parses the string using the current culture's date format.
    ''' </summary>
    Friend DefaultDate As Date = CDate(StringTable.Lookup(-1894291953))
    Friend DefaultText As String = StringTable.Lookup(-1894255806)

End Module
