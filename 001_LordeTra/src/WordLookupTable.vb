''' <summary>
''' Defines a delimited table of seven fields keyed by eField. It is set up in the same order as the
''' other tables: names from the enum members, then CreateFieldEntries, then SmallInt types for
''' every field but Word.
''' </summary>
Friend NotInheritable Class WordLookupTable
    Inherits Table

    Public Sub New()
        Try
            For Each i As Integer In System.Enum.GetValues(GetType(WordLookupTable.eField))
                Schema.DefineField(i, System.Enum.GetName(GetType(WordLookupTable.eField), i))
            Next
            FileInfo.SetKind(Table.SchemaKind.Delimited)
            Schema.CreateFieldEntries()

            'NOW, create the map for the field types
            Schema.DefineField(WordLookupTable.eField.Word_Index, Table.FieldType.SmallInt)
            Schema.DefineField(WordLookupTable.eField.DataFile_Index, Table.FieldType.SmallInt)
            Schema.DefineField(WordLookupTable.eField.Unpacked_Offset, Table.FieldType.SmallInt)
            Schema.DefineField(WordLookupTable.eField.Offset, Table.FieldType.SmallInt)
            Schema.DefineField(WordLookupTable.eField.Len, Table.FieldType.SmallInt)
            Schema.DefineField(WordLookupTable.eField.Count, Table.FieldType.SmallInt)
            ' Of the shown tables, only this one disables its ErrorHandler. Exceptions in this
            ' constructor are swallowed.
            ErrorHandler.SetEnabled(False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each value is passed straight to DefineField as the field index, and each member name
    ''' becomes the field name, so renaming a member renames its field.
    ''' </summary>
    Friend Enum eField As Integer
        Word = 0
        Word_Index = 1
        DataFile_Index = 2
        Unpacked_Offset = 3
        Offset = 4
        Len = 5
        Count = 6
    End Enum

End Class
