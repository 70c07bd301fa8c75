''' <summary>
''' Defines a delimited table whose seven fields come from eField. The constructor first names each
''' field after its enum member, then builds the field entries, then gives every field except Word
''' the SmallInt type. Any exception thrown during this setup is caught inside the constructor and
''' is not rethrown.
''' </summary>
Friend NotInheritable Class SearchResultTable
    Inherits Table

    Public Sub New()
        Try
            ' Enum.GetValues returns the members in ascending value order, so fields 0 through 6
            ' are named in that order; for example, value 4 becomes a field named "PerfectMatch".
            For Each i As Integer In System.Enum.GetValues(GetType(SearchResultTable.eField))
                Schema.DefineField(i, System.Enum.GetName(GetType(SearchResultTable.eField), i))
            Next
            FileInfo.SetKind(Table.SchemaKind.Delimited)
            Schema.CreateFieldEntries()

            'NOW, create the map for the field types
            Schema.DefineField(SearchResultTable.eField.Undo_Index, Table.FieldType.SmallInt)
            Schema.DefineField(SearchResultTable.eField.Word_Position, Table.FieldType.SmallInt)
            Schema.DefineField(SearchResultTable.eField.Search_Order, Table.FieldType.SmallInt)
            Schema.DefineField(SearchResultTable.eField.PerfectMatch, Table.FieldType.SmallInt)
            Schema.DefineField(SearchResultTable.eField.PerfectMatchPosition, Table.FieldType.SmallInt)
            Schema.DefineField(SearchResultTable.eField.Search_Match_Count, Table.FieldType.SmallInt)
        Catch ex As Exception
        End Try
    End Sub

    Friend Enum eField As Integer
        Word = 0
        Undo_Index = 1
        Word_Position = 2
        Search_Order = 3
        PerfectMatch = 4
        PerfectMatchPosition = 5
        Search_Match_Count = 6
    End Enum

End Class
