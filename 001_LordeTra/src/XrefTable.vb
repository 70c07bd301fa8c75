''' <summary>
''' Builds a delimited table schema whose four fields are named after eField, then creates their
''' entries; unlike the search index table, it assigns no field types.
''' </summary>
Friend NotInheritable Class XrefTable
    Inherits Table

    Public Sub New()
        Try
            For Each i As Integer In System.Enum.GetValues(GetType(XrefTable.eField))
                Schema.DefineField(i, System.Enum.GetName(GetType(XrefTable.eField), i))
            Next
            FileInfo.SetKind(Table.SchemaKind.Delimited)

            Schema.CreateFieldEntries()
        Catch ex As Exception
        End Try
    End Sub

    Friend Enum eField As Integer
        ObjNum = 0
        RecNum = 1
        RecNumObjEnd = 2
        XrefNum = 3
    End Enum

End Class
