Option Strict On


''' <summary>
''' Table subclass whose constructor adds one column per eField member, using each member's value as
''' the index and its name as the column name, then sets the schema state and opens the schema; any
''' exception is silently discarded.
''' </summary>
Friend NotInheritable Class PathColumnRegistry
	Inherits Table


#Region " Fields "
	Friend Enum eField As Integer
		Path_PV = 0
		Dir_Key = 1
		Path_PV_Full = 2
		Tree_Index = 3
	End Enum
#End Region

#Region " Constructor "
	Public Sub New()
		MyBase.New()

		Try
			For Each field As Integer In [Enum].GetValues(GetType(eField))
				Me.Schema.AddColumn(field, [Enum].GetName(GetType(eField), field))
			Next

			Me.FileInfo.State(CType(6, Table.SchemaKind))
			Me.Schema.Open()

		Catch loEx As Exception


		End Try
	End Sub
#End Region

End Class
