''' <summary>
''' Builds a delimited table schema with four fields named after eField, then types all four as
''' SmallInt. Names are defined before CreateFieldEntries and types after it; the numbers 0 to 3 in
''' the type calls are the eField values.
''' </summary>
Friend NotInheritable Class SearchIndexTable
    Inherits Table

    Public Sub New()
        Try
            For Each i As Integer In System.Enum.GetValues(GetType(SearchIndexTable.eField))
                Schema.DefineField(i, System.Enum.GetName(GetType(SearchIndexTable.eField), i))
            Next
            FileInfo.SetKind(Table.SchemaKind.Delimited)
            Schema.CreateFieldEntries()

            'NOW, create the map for the field types
            Schema.DefineField(1, Table.FieldType.SmallInt)
            Schema.DefineField(2, Table.FieldType.SmallInt)
            Schema.DefineField(0, Table.FieldType.SmallInt)
            Schema.DefineField(3, Table.FieldType.SmallInt)
        Catch ex As Exception
        End Try
    End Sub

    Friend Enum eField As Integer
        Word_Index = 0
        Undo_Index = 1
        Word_Position = 2
        Exact_Match = 3
    End Enum

End Class
