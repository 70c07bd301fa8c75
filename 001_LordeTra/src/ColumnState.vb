Public NotInheritable Class ColumnState


#Region " Fields "
	Private _owner As Table
	Protected _isActive As Boolean = False
	Protected _label As String = String.Empty
	Protected _sortKind As Table.SelectionKey = CType(-1, Table.SelectionKey)
	Friend _isLocked As Boolean = False
	Protected _displayIndex As Integer = 0
	Protected _isHidden As Boolean
#End Region

#Region " Constructor "
	Friend Sub New(ByVal owner As Table)
		_owner = owner
		SetLabel(String.Empty)
		_isLocked = False
	End Sub
#End Region

#Region " "

	''' <summary>Gets the display index.</summary>
	Public Function GetDisplayIndex() As Integer
		Try
			Return _displayIndex

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)

		End Try
		Return 0
	End Function

	''' <summary>Sets the display index.</summary>
	Public Sub SetDisplayIndex(ByVal value As Integer)
		Try

			_displayIndex = value

		Catch loEx As Exception

			ErrorLogger.LogError(loEx, String.Empty)

		End Try
	End Sub

	''' <summary>Marks the owner's source busy while a write runs (DatabaseSource.IsReadable).</summary>
	Public Sub SetBusy(ByVal value As Boolean)
		_owner.FileInfo._isBusy = value
	End Sub

	''' <summary>Gets whether this item is active.</summary>
	Public Function GetIsActive() As Boolean
		Try
			Return _isActive

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)

		End Try
		Return False
	End Function

	''' <summary>Sets whether this item is active.</summary>
	Public Sub SetIsActive(ByVal value As Boolean)
		Try

			_isActive = value

		Catch loEx As Exception

			ErrorLogger.LogError(loEx, String.Empty)

		End Try
	End Sub

	''' <summary>Returns the label.</summary>
	''' <value>String</value>
	Public Function GetLabel() As String
		Try

			Return _label

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)


		End Try
		Return String.Empty
	End Function

	''' <summary>Sets the label.</summary>
	Public Sub SetLabel(ByVal value As String)
		Try

			_label = value

		Catch loEx As Exception

			ErrorLogger.LogError(loEx, String.Empty)

		End Try
	End Sub

	''' <summary>Gets whether this item is hidden.</summary>
	Public Function GetIsHidden() As Boolean
		Try
			Return _isHidden

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)

		End Try
		Return False
	End Function

	''' <summary>Sets whether this item is hidden.</summary>
	Public Sub SetIsHidden(ByVal value As Boolean)
		Try

			_isHidden = value

		Catch loEx As Exception

			ErrorLogger.LogError(loEx, String.Empty)

		End Try
	End Sub

	''' <summary>Gets the index of the field used to sort.</summary>
	''' <value>Integer</value>
	Public Function GetSortKind() As Integer
		Try
			Return CInt(_sortKind)

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)

		End Try
		Return 0
	End Function

	''' <summary>Sets the index of the field used to sort.</summary>
	Public Sub SetSortKind(ByVal value As Integer)
		Try

			If value > _owner.Schema.CurrentTable.Headers.Count - 1 Then
				Throw New InvalidOperationException(StringTable.GetString(-1894267452) +
					value.ToString + Defaults.DefaultText)
			Else
				_sortKind = CType(value, Table.SelectionKey)
			End If

		Catch loEx As Exception

			ErrorLogger.LogError(loEx, String.Empty)

		End Try
	End Sub

#End Region
End Class
