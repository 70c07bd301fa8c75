''' <summary>
''' Defines a delimited table with a single Undo_Index field. The field is named from its enum
''' member and typed SmallInt once the field entries exist, and exceptions during setup are caught
''' and dropped.
''' </summary>
Friend NotInheritable Class UndoTable
    Inherits Table

    Public Sub New()
        Try
            For Each i As Integer In System.Enum.GetValues(GetType(UndoTable.eField))
                Schema.DefineField(i, System.Enum.GetName(GetType(UndoTable.eField), i))
            Next
            FileInfo.SetKind(Table.SchemaKind.Delimited)

            Schema.CreateFieldEntries()

            'NOW, create the map for the field types
            Schema.DefineField(UndoTable.eField.Undo_Index, Table.FieldType.SmallInt)
        Catch ex As Exception
        End Try
    End Sub

    Friend Enum eField As Integer
        Undo_Index = 0
    End Enum

End Class
