Option Strict On


''' <summary>
''' Table subclass whose constructor adds one column per eField member, using each member's value as
''' the index and its name as the column name, sets the schema state, opens the schema, then flags
''' File_Size and Matches as SmallInt. Any exception stops the remaining steps and is silently
''' discarded.
''' </summary>
Friend NotInheritable Class FileColumnRegistry
	Inherits Table


#Region " Fields "
	Friend Enum eField As Integer
		FileName_PV = 0
		File_Date = 1
		File_Size = 2
		Matches = 3
		Perfect = 4
		Tag = 5
		File_Index = 6
		Dir_Key_NAT = 7
		lvw_Position = 8
	End Enum
#End Region

#Region " Constructor "
	Public Sub New()
		MyBase.New()

		' Create all of the new Fields for this Engine.
		Try
			For Each field As Integer In [Enum].GetValues(GetType(eField))
				Me.Schema.AddColumn(field, [Enum].GetName(GetType(eField), field))
			Next

			Me.FileInfo.State(CType(6, Table.SchemaKind))
			Me.Schema.Open()

			' Set the numeric field types.
			Me.Schema.SetColumnFlags(eField.File_Size, Table.FieldType.SmallInt)
			Me.Schema.SetColumnFlags(eField.Matches, Table.FieldType.SmallInt)
		Catch loEx As Exception
		End Try
	End Sub
#End Region
End Class
