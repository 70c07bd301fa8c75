Public NotInheritable Class FieldTemplate
   ''' <summary>
   ''' The Table whose rows receive every entry this class writes. Its Schema supplies the flags
   ''' checked before each operation. The "At" writers move its current record selection and then
   ''' put it back.
   ''' </summary>
   Private ownerTable As Table

   ''' <summary>
   ''' Sets which end of a template field the value is anchored to. Render fills Left fields from
   ''' their left end and Right fields from their right end.
   ''' </summary>
   Private Enum Alignment
      Right = 1
      Left = 2
   End Enum

   ''' <summary>
   ''' Ends, Widths, Alignments and Texts are parallel lists filled by BuildTemplate, with one entry
   ''' per field at the same index. Render reads them together, so they must stay the same length.
   ''' Ends holds a column position, Widths the field width and Texts the field name.
   ''' </summary>
   Friend Ends As ObjectList
   Friend Widths As ObjectList
   Friend Alignments As ObjectList
   Friend Texts As ObjectList
   ''' <summary>
   ''' BuildTemplate sets this to the layout length minus one, and Render cuts its output to that
   ''' many characters.
   ''' </summary>
   Private templateLength As Integer = 0
   ''' <summary>
   ''' TryWriteHeader sets this once and nothing clears it. Once set, it blocks a second header and
   ''' any further BuildTemplate, and TryWriteFooter requires it.
   ''' </summary>
   Private headerWritten As Boolean = False
   ''' <summary>
   ''' The record index saved by TryMark, where -1 means no mark. TryWriteSaved and
   ''' TryWriteSavedText use it and then reset it to -1, so each mark serves one saved write.
   ''' </summary>
   Friend SavedIndex As Integer
   ''' <summary>
   ''' Selects which label LabelFor puts in front of each written entry; the constructor starts it
   ''' at html4.
   ''' </summary>
   Friend Kind As Table.OutputLanguage
   ''' <summary>
   ''' HeaderValue and FooterValue are the whole cell text of the header and footer rows. The
   ''' Kind…Value strings are the labels that LabelFor returns, and Separator ends every entry
   ''' written by the Write methods.
   ''' </summary>
   Friend HeaderValue = StringTable.GetString(-1894279548)
   Friend KindZeroValue = StringTable.GetString(-1894275306)
   Friend KindOneValue = StringTable.GetString(-1894276934)
   Friend KindTwoValue = StringTable.GetString(-1894277071)
   Friend KindThreeValue = StringTable.GetString(-1894276682)
   Friend KindSixValue = StringTable.GetString(-1894276815)
   Friend KindNineValue = StringTable.GetString(-1894276438)
   Friend KindFourValue = StringTable.GetString(-1894276577)
   Friend KindFiveValue = StringTable.GetString(-1894276204)
   Friend KindSevenValue = StringTable.GetString(-1894276338)
   Friend KindEightValue = StringTable.GetString(-1894269715)
   Friend KindTenValue = StringTable.GetString(-1894269848)
   Private KindElevenValue = StringTable.GetString(-1894269633)
   Friend Separator = StringTable.GetString(-1894269263)
   Friend FooterValue = StringTable.GetString(-1894269288)
   ''' <summary>
   ''' Only Texts is created here, and it starts empty, so Render fails with its empty-template
   ''' error until BuildTemplate succeeds. Ends, Widths and Alignments stay Nothing until then.
   ''' </summary>
   Friend Sub New(ByVal owner As Table)
      Try

         ownerTable = owner
         Texts = New ObjectList
         Kind = Table.OutputLanguage.html4
         SavedIndex = -1
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
      End Try
   End Sub

   ''' <summary>
   ''' Kind2 reads and sets Kind through an overloaded function and sub pair.
   ''' </summary>
   Public Function Kind2() As Table.OutputLanguage
      Return Kind
   End Function

   Public Sub Kind2(ByVal value As Table.OutputLanguage)
      Try
         Kind = value

      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
      End Try
   End Sub

   ''' <summary>
   ''' Every public Try method follows one pattern: a schema flag must pass or False comes back with
   ''' no write, and any exception is logged and also reported as False. Here the text goes onto a
   ''' new row through WriteText, which checks a flag of its own as well.
   ''' </summary>
   Public Function TryAppend(ByVal text As String) As Boolean
      Try
         TryAppend = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894269037), False) = False Then
            TryAppend = False
            Exit Function
         End If
         WriteText(text)
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         TryAppend = False
      End Try
   End Function

   ''' <summary>
   ''' Appends the rendered session of source as a new row through WriteField.
   ''' </summary>
   Public Function TryAppendSource(ByVal source As Table) As Boolean
      Try
         TryAppendSource = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894269037), False) = False Then
            TryAppendSource = False
            Exit Function
         End If
         WriteField(source)
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         TryAppendSource = False
      End Try
   End Function

   ''' <summary>
   ''' Writes the rendered session of source into the record saved by TryMark instead of a new row.
   ''' Without a mark it throws, which is logged and returns False, leaving SavedIndex untouched.
   ''' </summary>
   Public Function TryWriteSaved(ByVal source As Table) As Boolean
      Try
         TryWriteSaved = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894268943), False) = False Then
            TryWriteSaved = False
            Exit Function
         End If
         If SavedIndex = -1 Then
            Throw New System.InvalidOperationException(StringTable.GetString(-1894268977))
         End If
         WriteFieldAt(source, SavedIndex)
         ' Cleared after WriteFieldAt returns, whatever it reported, so the same mark is never
         ' filled twice.
         SavedIndex = -1


      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         TryWriteSaved = False
      End Try
   End Function

   ''' <summary>
   ''' Like TryWriteSaved but with an explicit record index and no mark. The flag here is read from
   ''' the schema of source rather than of the owner table.
   ''' </summary>
   Public Function TryWriteAt(ByVal source As Table, ByVal recordIndex As Integer) As Boolean
      Try
         TryWriteAt = True
         If source.Schema.ValidateFlag(StringTable.GetString(-1894268943), False) = False Then
            TryWriteAt = False
            Exit Function
         End If
         WriteFieldAt(source, recordIndex)
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         TryWriteAt = False
      End Try
   End Function

   ''' <summary>
   ''' The text counterpart of TryWriteSaved. When no mark exists, it shows a message to the user
   ''' instead of throwing, and still returns False.
   ''' </summary>
   Public Function TryWriteSavedText(ByVal text As String) As Boolean
      Try
         TryWriteSavedText = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894269086), False) = False Then
            TryWriteSavedText = False
            Exit Function
         End If
         If SavedIndex = -1 Then
            MessageDialog.ShowMessage(StringTable.GetString(-1894270790))
            TryWriteSavedText = False
            Exit Function
         End If
         WriteTextAt(text, SavedIndex)
         SavedIndex = -1

      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         TryWriteSavedText = False
      End Try
   End Function

   ''' <summary>
   ''' Writes text straight into the given record; SavedIndex is neither read nor changed.
   ''' </summary>
   Public Function TryWriteTextAt(ByVal text As String, ByVal recordIndex As Integer) As Boolean
      Try
         TryWriteTextAt = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894269086), False) = False Then
            TryWriteTextAt = False
            Exit Function
         End If
         WriteTextAt(text, recordIndex)
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         TryWriteTextAt = False
      End Try
   End Function

   ''' <summary>
   ''' Appends a row now and remembers its index, so a later saved write can fill that row after
   ''' other rows have been appended. A second TryMark before the saved write replaces the first
   ''' index.
   ''' </summary>
   Public Function TryMark() As Boolean
      Try
         TryMark = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894270775), False) = False Then
            TryMark = False
            Exit Function
         End If
         ownerTable.Counters.AppendRowFromCurrent()
         ' Taken after AppendRowFromCurrent(), so the saved index is the record as it stands after that call.
         SavedIndex = ownerTable.GetRecordIndex()
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         TryMark = False
      End Try
   End Function

   ''' <summary>
   ''' Writes the header row, which can succeed at most once per instance. The checks run in order:
   ''' flag, header count, then whether a header was already written.
   ''' </summary>
   Public Function TryWriteHeader() As Boolean
      Try
         TryWriteHeader = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894270932), False) = False Then
            TryWriteHeader = False
            Exit Function
         End If
         ' A header is only allowed when CurrentTable.Headers holds exactly one entry.
         If ownerTable.Schema.CurrentTable.Headers.Count <> 1 Then
            Throw New System.InvalidOperationException(StringTable.GetString(-1894270953))
         End If
         If headerWritten = True Then
            Throw New System.InvalidOperationException(StringTable.GetString(-1894270901))
         End If
         ' The header takes a fresh row whose column 0 holds HeaderValue alone, with no label or
         ' Separator.
         ownerTable.Counters.AppendRowFromCurrent()
         ownerTable.SetValue(0, CStr(HeaderValue))
         headerWritten = True
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         TryWriteHeader = False
      End Try
   End Function

   ''' <summary>
   ''' Requires an earlier header but checks no flag and does not clear headerWritten, so each call
   ''' appends another footer row.
   ''' </summary>
   Public Function TryWriteFooter() As Boolean
      Try
         TryWriteFooter = True
         If headerWritten = False Then
            Throw New System.InvalidOperationException(StringTable.GetString(-1894270570))
         End If
         ownerTable.Counters.AppendRowFromCurrent()
         ownerTable.SetValue(0, CStr(FooterValue))
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         TryWriteFooter = False
      End Try
   End Function


   ''' <summary>
   ''' Builds the entry as the label for Kind, then the escaped rendering of source's session, then
   ''' Separator, and stores it in column 0 of a newly appended row. If Kind has no label, the entry
   ''' simply gets an empty label rather than failing.
   ''' </summary>
   Friend Function WriteField(ByVal source As Table) As Boolean
      Try
         WriteField = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894270508), False) = False Then
            WriteField = False
            Exit Function
         End If
         ownerTable.Counters.AppendRowFromCurrent()
         ownerTable.SetValue(0, CStr(LabelFor(Kind) + EscapeMarkup(source.Session.Render()) & Separator))
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         WriteField = False
      End Try
   End Function


   Friend Function WriteFieldAt(ByVal source As Table, ByVal recordIndex As Integer) As Boolean
      Try
         WriteFieldAt = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894270669), False) = False Then
            WriteFieldAt = False
            Exit Function
         End If

         ' Remembers the current selection so that writing at recordIndex does not move the
         ' caller's position. If SetValue throws, the restoring SelectRecord is skipped and
         ' recordIndex stays selected.
         Dim previousIndex = ownerTable.RecordIndex
         ownerTable.SelectRecord(recordIndex)
         ownerTable.SetValue(0, CStr(LabelFor(Kind) + EscapeMarkup(source.Session.Render()) & Separator))
         ownerTable.SelectRecord(previousIndex)

      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         WriteFieldAt = False
      End Try
   End Function


   ''' <summary>
   ''' Uses the same entry format as WriteField, with the caller's text in place of the session
   ''' rendering.
   ''' </summary>
   Friend Function WriteText(ByVal text As String) As Boolean
      Try
         WriteText = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894270713), False) = False Then
            WriteText = False
            Exit Function
         End If
         ownerTable.Counters.AppendRowFromCurrent()
         ownerTable.SetValue(0, CStr(LabelFor(Kind) + EscapeMarkup(text) & Separator))

      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         WriteText = False
      End Try
   End Function

   Friend Function WriteTextAt(ByVal text As String, ByVal recordIndex As Integer) As Boolean
      Try
         WriteTextAt = True
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894270618), False) = False Then
            WriteTextAt = False
            Exit Function
         End If
         ' Reads the current index through GetRecordIndex so it can be restored after writing at
         ' recordIndex.
         Dim previousIndex = ownerTable.GetRecordIndex()
         ownerTable.SelectRecord(recordIndex)
         ownerTable.SetValue(0, CStr(LabelFor(Kind) + EscapeMarkup(text) & Separator))
         ownerTable.SelectRecord(previousIndex)

      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         WriteTextAt = False
      End Try
   End Function

   ''' <summary>
   ''' Any value without a case throws, and the catch turns that into an empty string, so callers
   ''' always get a string back.
   ''' </summary>
   Friend Function LabelFor(ByVal value As Table.OutputLanguage) As String
      Try
         Select Case value
            Case Table.OutputLanguage.php
               Return KindFourValue
            Case Table.OutputLanguage.asp
               Return KindFiveValue
            Case Table.OutputLanguage.html4
               Return KindThreeValue
            Case Table.OutputLanguage.vb
               Return KindSevenValue
            Case Table.OutputLanguage.aspvb
               Return KindEightValue
            Case Table.OutputLanguage.cs
               Return KindSixValue
            Case Table.OutputLanguage.sql
               Return KindTenValue
            Case Table.OutputLanguage.vbscript
               Return KindElevenValue
            Case Table.OutputLanguage.javascript
               Return KindNineValue
            Case Table.OutputLanguage.xhtml
               Return KindOneValue
            Case Table.OutputLanguage.wikimedia
               Return KindTwoValue
            Case Table.OutputLanguage.yml
               Return KindZeroValue
            Case Else
               Throw New System.InvalidOperationException(StringTable.GetString(-1894270274))
         End Select

      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
         Return ""
      End Try
   End Function


   ''' <summary>
   ''' Parses a layout into field columns, checks the field names against the current table's
   ''' aliases, and returns the layout with its marker characters removed. The opening marker starts
   ''' a left field, which the middle marker closes. A middle marker with no left field open starts
   ''' a right field, which the closing marker ends.
   ''' </summary>
   Public Function BuildTemplate(ByVal layout As String, ByVal fieldNames As String) As String
      Dim result = ""
      ' The current template is saved first so the catch can restore it; a failed build leaves the
      ' previous template in force and returns an empty string.
      Dim previousAlignments = Alignments
      Dim previousWidths = Widths
      Dim previousEnds = Ends
      Dim previousTexts = Texts
      Dim previousLength = templateLength
      Try
         ' When the flag fails, the empty result is returned without touching the template.
         If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894270326), False) = False Then Return result
         If headerWritten Then Throw New System.InvalidOperationException(StringTable.GetString(-1894270235))
         If layout.Length = 0 Then Throw New System.InvalidOperationException(StringTable.GetString(-1894270392))
         templateLength = layout.Length - 1
         Dim rightStart = -1
         Dim leftStart = -1
         Dim openMarker = -1
         Dim leftMarkerPos = -1
         Dim rightMarkerPos = -1
         ' Position counts only non-marker characters, so it is the column a character will occupy
         ' once the markers are stripped. The marker branches leave it unchanged.
         Dim position = 0
         Dim markerCount = 0
         Alignments = New ObjectList
         Widths = New ObjectList
         Ends = New ObjectList

         For index As Integer = 0 To layout.Length - 1
            If (layout.Substring(index, 1) = StringTable.GetString(-1894293640) Or layout.Substring(index, 1) = StringTable.GetString(-1894310142)) Or layout.Substring(index, 1) = StringTable.GetString(-1894269997) Then
               markerCount += 1
            End If
            ' Opening marker: records its output column and its layout index. It is an error while
            ' a right field is open; the message carries the 1-based character position.
            If layout.Substring(index, 1) = StringTable.GetString(-1894293640) Then
               leftStart = position
               leftMarkerPos = index
               If rightStart >= 0 Then
                  Throw New System.InvalidOperationException(StringTable.GetString(-1894270005) & CStr((index + 1)))
               End If
            ElseIf layout.Substring(index, 1) = StringTable.GetString(-1894269997) Then
               If leftStart >= 0 Then
                  ' Example: two plain characters, the opening marker at index 2, four plain
                  ' characters, then the middle marker at index 7. That gives leftStart 2 and
                  ' leftMarkerPos 2, so Ends gets 1 and Widths gets 5. Render then pads through
                  ' column 1 and writes width - 1 = 4 characters, the columns the four plain
                  ' characters occupy after stripping.
                  Alignments.Add(Alignment.Left)
                  Ends.Add(leftStart - 1)
                  Widths.Add(index - leftMarkerPos)
                  leftStart = -1
                  openMarker = -1
                  leftMarkerPos = -1
                  position += 0
                  If openMarker >= 0 Or rightStart >= 0 Then
                     Throw New System.InvalidOperationException(StringTable.GetString(-1894270113) & layout)
                  End If
               Else
                  ' Starts a right field. rightStart is its output column and rightMarkerPos is
                  ' the layout index just past the marker.
                  rightStart = position

                  rightMarkerPos = index + 1
               End If
            ElseIf layout.Substring(index, 1) = StringTable.GetString(-1894310142) Then
               ' Closing marker: a left field must not be open, and a right field must be.
               If leftStart >= 0 Then
                  Throw New System.InvalidOperationException(StringTable.GetString(-1894271870))
               End If
               If rightStart < 0 Then
                  Throw New System.InvalidOperationException(StringTable.GetString(-1894271948))
               End If
               Alignments.Add(Alignment.Right)

               ' Example: the middle marker at index 2 and this marker at index 7 give
               ' rightMarkerPos 3. Widths therefore gets 3 and Ends gets 2. Render writes width +
               ' 1 = 4 characters of padding plus value from column 2.
               Widths.Add(index - rightMarkerPos - 1)
               Ends.Add(rightStart)
               openMarker = -1
               leftStart = -1
               rightStart = -1
               rightMarkerPos = -1
               leftMarkerPos = -1
               position += 0
            Else
               position += 1
            End If
         Next
         ' Splits fieldNames on the delimiter string and trims each piece. At the last character,
         ' index is bumped by one so the final piece keeps that character. For example, "ab", a
         ' delimiter and then "cd" adds "ab" at index 2 and Substring(3, 2) at index 4.
         Dim fieldStart = 0
         Texts = New ObjectList
         For index As Integer = 0 To fieldNames.Length - 1
            If index = fieldNames.Length - 1 Or fieldNames.Substring(index, 1) = StringTable.GetString(-1894293736) Then
               If index = fieldNames.Length - 1 Then
                  index += 1
               End If
               Texts.Add(fieldNames.Substring(fieldStart, index - fieldStart).Trim)
               fieldStart = index + 1
            End If
         Next
         ' Exactly one name is needed per parsed field, and names are paired with fields by order.
         If Texts.Count <> Ends.Count Then
            Throw New System.InvalidOperationException(StringTable.GetString(-1894271892) & CStr(Ends.Count) & StringTable.GetString(-1894271596) & CStr(Texts.Count) & StringTable.GetString(-1894309158))
         End If
         For index As Integer = 0 To Texts.Count - 1
            Dim fieldName = CStr(Texts(index))
            ' Names are matched upper-cased and fitted to 20 characters. BinarySearch only finds
            ' them if Aliases is sorted in that same form.
            Dim found = ownerTable.Schema.CurrentTable.Aliases.BinarySearch(TextFormatHelper.FitToWidth(fieldName.ToUpper, 20))
            If found < 0 Then
               Throw New System.InvalidOperationException(StringTable.GetString(-1894271524) & fieldName & StringTable.GetString(-1894271701))
            End If
         Next
         ' Reached only after every check has passed; stripping the markers makes the returned
         ' text line up with the columns stored in Ends.
         result = layout
         result = result.Replace(StringTable.GetString(-1894293640), "")
         result = result.Replace(StringTable.GetString(-1894310142), "")
         result = result.Replace(StringTable.GetString(-1894269997), "")


      Catch ex As Exception
         Alignments = previousAlignments
         Widths = previousWidths
         Ends = previousEnds
         Texts = previousTexts
         templateLength = previousLength
         ErrorLogger.LogError(ex, "")
      End Try
      Return result
   End Function

   ''' <summary>
   ''' Fills the stored template with the current values of the named fields, in field order. Before
   ''' any successful BuildTemplate, Texts is empty and the result is an empty string.
   ''' </summary>
   Public Function Render() As String
      Dim result = ""
      If ownerTable.Schema.ValidateFlag(StringTable.GetString(-1894270326), False) = False Then Return result
      Try
         If Texts.Count = 0 Then
            Throw New System.InvalidOperationException(StringTable.GetString(-1894271635))
         End If
         result = ""
         For index As Integer = 0 To Texts.Count - 1
            ' All fields go onto one growing string from left to right. Padding up to a field's
            ' column happens only while the string is still shorter than that column. As a result,
            ' an earlier field that ran long pushes later ones right instead of being overwritten.
            Dim value = ownerTable.ResolveName(CStr(Texts(index)))
            If Alignments(index) = Alignment.Left Then
               Dim width = CInt(Widths(index))
               Dim endPos = CInt(Ends(index))
               ' Appends the pad string once for each column from the current length through
               ' endPos; with an empty result and endPos 1, that is two appends.
               For column = result.Length To endPos
                  result &= StringTable.GetString(-1894310039)
               Next
               ' A left field keeps the first width - 1 characters and is then padded on the right
               ' to width - 1.
               If value.Length > width - 1 Then
                  value = value.Substring(0, width - 1)
               End If
               For column = value.Length To width - 2
                  value &= StringTable.GetString(-1894310039)
               Next
               result &= value
            ElseIf Alignments(index) = Alignment.Right Then
               Dim start = CInt(Ends(index))
               Dim width = CInt(Widths(index))
               For column = result.Length To start - 1
                  result &= StringTable.GetString(-1894310039)
               Next
               ' A right field keeps the last width characters, then gets width - value.Length + 1
               ' characters of the padding string in front. Substring throws if the padding string
               ' is shorter than that, and the catch returns the result built so far.
               If value.Length > width Then
                  value = value.Substring(value.Length - width, CInt(width))
               End If
               Dim padding = StringTable.GetString(-1894271344)
               If width - value.Length + 1 > 0 Then
                  padding = padding.Substring(0, width - value.Length + 1)
               Else
                  padding = ""
               End If
               result = result & padding & value
            End If
         Next
         ' templateLength counts marker characters too, so this cut only trims output that ran
         ' past that bound.
         If result.Length > templateLength Then
            result = result.Substring(0, templateLength)
         End If
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
      End Try
      Return result
   End Function


   ''' <summary>
   ''' Applies five replacements in a fixed order, each working on the result of the ones before.
   ''' Each step's condition tests the original text, not the partly escaped result. text is passed
   ''' ByRef but is not changed here.
   ''' </summary>
   Public Function EscapeMarkup(ByRef text As String) As String
      Dim result = ""
      Try
         result = text
         If text.Contains(StringTable.GetString(-1894271265)) Then
            result = result.Replace(StringTable.GetString(-1894271265), StringTable.GetString(-1894271273))
         End If
         If text.Contains(StringTable.GetString(-1894271285)) Then
            result = result.Replace(StringTable.GetString(-1894271285), StringTable.GetString(-1894271293))
         End If
         If text.Contains(StringTable.GetString(-1894271436)) Then
            result = result.Replace(StringTable.GetString(-1894271436), StringTable.GetString(-1894271444))
         End If
         If text.Contains(StringTable.GetString(-1894289256)) Then
            result = result.Replace(StringTable.GetString(-1894308724), StringTable.GetString(-1894271455))
         End If
         If text.Contains(StringTable.GetString(-1894271468)) Then
            result = result.Replace(StringTable.GetString(-1894271468), StringTable.GetString(-1894271476))
         End If
      Catch ex As Exception
         ErrorLogger.LogError(ex, "")
      End Try
      Return result
   End Function

End Class
