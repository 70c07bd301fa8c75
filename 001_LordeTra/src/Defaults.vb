''' <summary>
''' Fallback values: index -1, plus a date and a text read from the string table.
''' </summary>
Friend Module Defaults

    Friend DefaultIndex As Integer = -1

    Friend ReadOnly Property DefaultDate As Date
        Get
            Return CDate(StringTable.Lookup(-1894291953))
        End Get
    End Property
    Friend DefaultText As String = StringTable.Lookup(-1894255806)

End Module
