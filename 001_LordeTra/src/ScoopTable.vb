Public NotInheritable Class ScoopTable
    Inherits Table

    Public Sub New()

        'You've got to set the fields BEFORE the filename

        For Each i As Integer In System.Enum.GetValues(GetType(ScoopTable.eField))
            Schema.DefineField(i, System.Enum.GetName(GetType(ScoopTable.eField), i))
        Next
        ' Here first-row headings are enabled before CreateFieldEntries, whereas ArticleTable
        ' enables them after it.
        FileInfo.SetKind(Table.SchemaKind.Delimited)

        'Column Headlines as a field ~ make sure column headlines match before we validate
        FileInfo.SetFirstRowValues(True)

        Schema.CreateFieldEntries()

        'NOW, create the map for the field types
        Schema.DefineField(ScoopTable.eField.Sequence, Table.FieldType.Numeric)

    End Sub

    Friend Enum eField As Integer
        Sequence = 0
        wDate = 1
        Title = 2
        URL = 3
        WasRead = 4
        AlertKey = 5
        BookKey = 6
        Scooped = 7
    End Enum

End Class
