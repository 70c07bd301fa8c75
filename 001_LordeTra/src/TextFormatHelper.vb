Option Strict On


''' <summary>
''' String helpers for replacing placeholder characters, quoting, unquoting, removing escaped pairs,
''' space-padding to a width and escaping, plus an instance part tied to an owning Table. Most
''' shared functions catch exceptions, log them through ErrorLogger and return an empty string or
''' False. FitToWidth instead rethrows after logging, and EscapeSpecialSpaces does not catch. An
''' instance is built with its owner. LoadItemsFromOwner copies the current table's header texts
''' into _items, and SaveItemsToOwner writes them back by index, so loading must come first.
''' RemoveEscapedPairs reports inner failures through the owner's error handler.
''' </summary>
Public NotInheritable Class TextFormatHelper


#Region " Fields "
	''' <summary>
	''' Snapshot of header texts; stays Nothing until LoadItemsFromOwner runs.
	''' </summary>
	Private _items As ObjectList
	Private _owner As Table
	''' <summary>
	''' Char and Integer forms of the same two code points are kept side by side;
	''' ReplacePlaceholdersWithSpaces compares against the Char forms.
	''' </summary>
	Friend Shared PlaceholderCharA As Char = ChrW(253)
	Friend Shared PlaceholderCodeA As Integer = 253
	Friend Shared PlaceholderCodeB As Integer = 254
	Friend Shared PlaceholderCharB As Char = ChrW(254)
#End Region

#Region " Constructor "
	Friend Sub New(ByVal owner As Table)
		_owner = owner
	End Sub
#End Region

#Region " "
	''' <summary>
	''' Replaces the placeholder characters of a String with Spaces.
	''' </summary>
	''' <param name="value">String to clean.</param>
	''' <returns>Cleaned String as String.</returns>
	Public Shared Function ReplacePlaceholdersWithSpaces(ByVal value As String) As String
		' The output keeps the input's length, one character per character. A Nothing value throws
		' here, outside the Try.
		Dim sb As New System.Text.StringBuilder(value.Length)
		Dim orValue As String = String.Empty


		Try
			For i As Integer = 0 To value.Length - 1
				' Example: "a" & ChrW(253) & "b" becomes "a b".
				If value.Substring(i, 1) = TextFormatHelper.PlaceholderCharA _
					Or value.Substring(i, 1) = TextFormatHelper.PlaceholderCharB _
					Then

					sb.Append(Chr(32))

				Else
					sb.Append(value.Substring(i, 1))

				End If
			Next

			orValue = sb.ToString()
			' This clears only the local ByVal copy; the caller's string is unaffected.
			value = Nothing

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)

		End Try

		' Return the resultant string.
		Return orValue
	End Function
	Friend Shared Function QuoteAndEscape(ByVal value As String) As String
		Dim theValue As String = String.Empty
		Dim currentChar As String
		Dim original As String

		Try

			' Characters are visited 1-based with Len and Mid. Len(Nothing) is 0, so a Nothing
			' value skips this loop and then fails at Contains below; the catch logs it and the
			' function returns an empty string.
			For i As Integer = 1 To Len(value)

				currentChar = Mid(value, i, 1)

				If (Asc(currentChar) < 32 _
					Or Asc(currentChar) > 126) _
					And Not Asc(currentChar) = 222 _
					Then

					' A Mid assignment of length 1 overwrites at most one character and never
					' changes the string's length, whatever the replacement string is.
					Mid(value, i, 1) = StringTable.GetString(-1894293728)
				End If
			Next i

			' Second pass: each one-character substring equal to the wrapping delimiter is
			' replaced by the escape string, and all other characters are copied unchanged.
			If value.Contains(StringTable.GetString(-1894271468)) Then

				original = value
				value = String.Empty

				For i As Integer = 0 To original.Length - 1
					If original.Substring(i, 1) <> StringTable.GetString(-1894271468) Then

						value += original.Substring(i, 1)
					Else
						value += StringTable.GetString(-1894289256)
					End If
				Next
			End If


			' The result is always wrapped in the delimiter on both ends, even when value is
			' empty.
			theValue = StringTable.GetString(-1894271468) & value & StringTable.GetString(-1894271468)

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)

		End Try

		Return theValue
	End Function
	''' <summary>
	''' Removes Delimiters from a String.
	''' </summary>
	''' <param name="valueToTrim">The value to trim the delimiter from.</param>
	''' <returns>String stripped of delimiters as String.</returns>
	Public Shared Function StripQuotes(ByVal valueToTrim As String) As String
		Dim theValue As String = String.Empty

		Try
			' An empty input is returned unchanged. The trailing delimiter is removed only after a
			' leading one has been, and the two may be different delimiters. A lone delimiter
			' leaves an empty string, so the trailing Substring(-1, 1) throws, and the catch makes
			' the function return an empty string.
			If valueToTrim.Length > 0 Then
				If (valueToTrim.Substring(0, 1) = StringTable.GetString(-1894271468) _
					Or valueToTrim.Substring(0, 1) = StringTable.GetString(-1894308724)) Then

					valueToTrim = valueToTrim.Substring(1, valueToTrim.Length - 1)

					If (valueToTrim.Substring(valueToTrim.Length - 1, 1) = StringTable.GetString(-1894271468) _
						Or valueToTrim.Substring(valueToTrim.Length - 1, 1) = StringTable.GetString(-1894308724)) Then

						valueToTrim = valueToTrim.Substring(0, valueToTrim.Length - 1)
					End If
				End If
			End If

			theValue = valueToTrim

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)

		End Try

		' Return the string without any delimiters.
		Return theValue

	End Function
	''' <summary>
	''' Removes Delimiters from a String in place.
	''' </summary>
	''' <param name="valueToTrim">The value to trim the delimiter from.</param>
	''' <returns>True if both delimiters were removed.</returns>
	Friend Shared Function TryUnquote(ByRef valueToTrim As String) As Boolean
		Dim theValue As Boolean

		Try
			If valueToTrim.Length > 0 Then
				If (valueToTrim.Substring(0, 1) = StringTable.GetString(-1894271468) _
					Or valueToTrim.Substring(0, 1) = StringTable.GetString(-1894308724)) Then

					' The caller's variable is changed even if no trailing delimiter follows, and
					' in that case the function still returns False. For a lone delimiter the
					' variable is left empty and the function returns False.
					valueToTrim = valueToTrim.Substring(1, valueToTrim.Length - 1)

					If (valueToTrim.Substring(valueToTrim.Length - 1, 1) = StringTable.GetString(-1894271468) _
						Or valueToTrim.Substring(valueToTrim.Length - 1, 1) = StringTable.GetString(-1894308724)) Then

						valueToTrim = valueToTrim.Substring(0, valueToTrim.Length - 1)
						theValue = True
					End If
				End If
			End If

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)

		End Try

		Return theValue

	End Function
	''' <summary>
	''' Removes every escaped pair from a String in place.
	''' </summary>
	''' <param name="value">The value to clean.</param>
	''' <returns>True if the value was processed.</returns>
	Friend Function RemoveEscapedPairs(ByRef value As String) As Boolean
		Dim theValue As Boolean
		Dim i As Integer

		Try
			i = 0

			If value.Length > 0 Then
				For i = 0 To value.Length - 2
					Try
						' On a match, the pair is spliced out and i steps back one, so the next
						' iteration rechecks the same position, where the following characters now
						' sit. Example with pair XY: "aXYXYb" becomes "ab".
						If value.Substring(i, 2) = StringTable.GetString(-1894267500) Then
							value = value.Substring(0, i) + value.Substring(i + 2, value.Length - i - 2)
							i -= 1
						End If

						' The For limit was fixed from the original length, so this exit stops the
						' loop once the shortened string has no full pair left at i.
						If i >= value.Length - 2 Then
							Exit For
						End If

					Catch innerEx As Exception
						' When the owner is not reporting errors, the exception is stored for
						' later retrieval rather than logged; either way the function returns
						' False.
						If Not _owner.ErrorHandler.ReportErrors Then
							_owner.ErrorHandler.SetLastException(innerEx)
							Return False
						End If

						ErrorLogger.LogError(innerEx, String.Empty)
						Return False
					End Try
				Next
			End If

			' Reached for an empty string too, which returns True unchanged. A Nothing value fails
			' at Length and returns False through the outer catch.
			theValue = True

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)
			theValue = False

		End Try

		Return theValue
	End Function
	Public Shared Function FitToWidth(ByVal valueToTrim As String, trimNum As Integer) As String
		' TrimEnd(Nothing) removes trailing whitespace before measuring. This runs outside the
		' Try, so a Nothing input throws without being logged.
		Dim theValue As String = valueToTrim.TrimEnd(Nothing)

		Try
			' Widths above 99 are rejected, which keeps the result within the builder capacity of
			' 99 below.
			If trimNum > 99 Then Throw New InvalidOperationException(StringTable.GetString(-1894267505))

			' Pads with spaces or truncates, so the result is exactly trimNum long. Example: "ab
			' " with width 5 trims to "ab", then gets three spaces to make "ab   ". A negative
			' width makes Substring throw, and the exception is logged and rethrown.
			If theValue.Length < trimNum Then
				Dim sb As New System.Text.StringBuilder(theValue, 99)

				sb.Append(" "c, trimNum - theValue.Length)
				theValue = sb.ToString()
				sb = Nothing

			ElseIf theValue.Length > trimNum Then
				theValue = theValue.Substring(0, trimNum)
			Else
				theValue = theValue

			End If

			Return theValue

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)
			Throw

		End Try
	End Function
	Public Shared Function EscapeSpecialSpaces(ByVal value As String) As String
		Dim result As String = String.Empty

		' Strings without the marker come back unchanged. Otherwise every existing marker is first
		' swapped for another string, and the marker is then inserted before each character in the
		' inclusive range. There is no Try, so a Nothing value throws.
		If value.Contains(StringTable.GetString(-1894272102)) Then

			value = value.Replace(StringTable.GetString(-1894272102), StringTable.GetString(-1894272118))

			' Loop through the string and mark each character in the range.
			For i As Integer = 0 To value.Length - 1

				If value.Substring(i, 1) >= StringTable.GetString(-1894297362) _
					And value.Substring(i, 1) <= StringTable.GetString(-1894272110) Then

					result += StringTable.GetString(-1894272102)
				End If

				' Add the current character back to the result variable.
				result += value.Substring(i, 1)
			Next
		Else
			result = value
		End If


		Return result

	End Function
#End Region

#Region " Methods "
	Friend Sub LoadItemsFromOwner()

		Try

			' Each call replaces the list, so earlier snapshots are discarded.
			_items = New ObjectList()

			For i As Integer = 0 To _owner.Schema.CurrentTable.Headers.Count - 1
				_items.Add(_owner.Schema.CurrentTable.Headers(i).ToString)
			Next

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)
		End Try
	End Sub

	Friend Sub SaveItemsToOwner()
		Try
			' Write each stored item back to its corresponding item of the owner.
			For i As Integer = 0 To _owner.Schema.CurrentTable.Headers.Count - 1
				_owner.Schema.CurrentTable.Headers(i) = _items(i).ToString
			Next

		Catch loEx As Exception
			ErrorLogger.LogError(loEx, String.Empty)
		End Try
	End Sub
#End Region
End Class
