Public NotInheritable Class ArticleTable
    Inherits Table

    Public Sub New()

        ' Unlike the Try-wrapped tables, this constructor lets exceptions reach the caller.
        For Each i As Integer In System.Enum.GetValues(GetType(ArticleTable.eField))
            Schema.DefineField(i, System.Enum.GetName(GetType(ArticleTable.eField), i))
        Next
        FileInfo.SetKind(Table.SchemaKind.Delimited)
        Schema.CreateFieldEntries()

        'Column Headlines as a field ~ make sure column headlines match before we validate
        FileInfo.SetFirstRowValues(True)

        'NOW, create the map for the field types
        Schema.DefineField(ArticleTable.eField.Key, Table.FieldType.Numeric)
        Schema.DefineField(ArticleTable.eField.Sequence, Table.FieldType.Numeric)
        Schema.DefineField(ArticleTable.eField.UpdateIndex, Table.FieldType.Numeric)

    End Sub

    Friend Enum eField As Integer
        Key = 0
        Headline = 1
        URL = 2
        DateChecked = 3
        FoundInScan = 4
        UpdateIndex = 5
        Sequence = 6
        AutomatedScan = 7
        WasRead = 8
        Scooped = 9
    End Enum

End Class
