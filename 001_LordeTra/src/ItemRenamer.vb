''' <summary>
''' Renames rows of the main form's left list view through an inline editor, and records each rename
''' in the session's data lists. UpdateSelectionState opens the editor when rows are selected, and
''' ShowRenameEditor places and fills it and builds NumberFormat from the selection count. On
''' commit, DispatchRename picks RenameItemsDirect or RenameItems from the form's PreviousView. Both
''' gather the target rows by scope, give each a name that does not clash, using a numeric suffix
''' formatted with NumberFormat, and write one RecentList record per row. They then update the
''' matching FileList rows, raise PendingCount once, and close the editor the same way
''' HideRenameEditor does.
''' </summary>
Friend NotInheritable Class ItemRenamer

#Region "Referenzen"
    ''' <summary>
    ''' Set by the constructor; every method reads and changes this form's controls and session
    ''' objects through it.
    ''' </summary>
    Friend MainForm As LordeTra.frmMain = Nothing
#End Region

#Region "Deklarationen"

    ''' <summary>
    ''' A snapshot of the left list's selected row indices, taken at construction; later selection
    ''' changes do not update it.
    ''' </summary>
    Private SelectedIndices As Collections.ArrayList
    ''' <summary>
    ''' Format for numeric name suffixes. ShowRenameEditor appends to it without resetting it, so
    ''' each call makes it longer.
    ''' </summary>
    Friend NumberFormat As String = String.Empty

#End Region

#Region "Konstruktor"

    ''' <summary>
    ''' Any exception is swallowed, which leaves the object with whatever fields were already set.
    ''' </summary>
    Public Sub New(ByVal camp As LordeTra.frmMain)

        Try
            Me.MainForm = camp
            Me.SelectedIndices = New Collections.ArrayList

            For i As Integer = 0 To Me.MainForm.LeftListView.SelectedItems.Count - 1
                Me.SelectedIndices.Add(Me.MainForm.LeftListView.SelectedItems(i).Index)
            Next

        Catch ex As Exception

        End Try

    End Sub


#End Region

#Region "Public Functions"

    ''' <summary>
    ''' With a selection, browser updates resume and any scan is cancelled before the editor opens.
    ''' With no selection, browser updates are suspended.
    ''' </summary>
    Friend Sub UpdateSelectionState()

        Try

            If Me.MainForm.LeftListView.SelectedItems.Count > 0 Then

                Me.MainForm.Browser.ResumeUpdates()
                Me.MainForm.ScanWorker.CancelScan()

                Me.ShowRenameEditor()

            Else
                ' This check always holds here, because the count is not above zero and cannot be
                ' negative.
                If Me.MainForm.LeftListView.SelectedItems.Count = 0 Then
                    Me.MainForm.Browser.SuspendUpdates()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ShowRenameEditor()
        Try
            ' Only the length of the formatted count is used: if it comes out as two characters,
            ' two format pieces are appended to NumberFormat.
            Dim amount As String = Me.MainForm.LeftListView.SelectedItems.Count.ToString(StringTable.GetString(-1894267187))

            For i As Integer = 0 To amount.Length - 1
                Me.NumberFormat += StringTable.GetString(-1894297362)
            Next

            ' Ties the editor to this renamer and moves it onto the main form so it can sit over
            ' the list.
            Me.MainForm.Session.Renamer = Me
            Me.MainForm.Session.Parent = Me.MainForm

            Dim location As Point = PaintHelper.PointOnScreen(Me.MainForm.FilePanelState)
            ' X is the first selected row's X plus the panel's screen X plus 54. Example: row X 10
            ' and screen X 100 give 164.
            Dim SX As Integer = Me.MainForm.LeftListView.SelectedItems(0).Position.X + location.X + 54
            ' The editor opens just below the first selected row. Example: row Y 40, screen Y 200
            ' and a subitem height of 17 give 257.
            Dim SY As Integer = Me.MainForm.LeftListView.SelectedItems(0).Position.Y + location.Y + Me.MainForm.LeftListView.SelectedItems(0).SubItems(0).Bounds.Height

            Me.MainForm.Session.SetBounds(SX, SY, Me.MainForm.Session.Size.Width, Me.MainForm.Session.Size.Height)

            Me.MainForm.ImageRecordStore.Parent = Me.MainForm

            Me.MainForm.Session.BringToFront()

            Me.MainForm.Browser.EditText = Me.MainForm.LeftListView.SelectedItems(0).Text

            ' This selects the old text; the selection is repeated below, after the text has been
            ' replaced with the name without its extension.
            Me.MainForm.Session._gtbReplaceThis.Select(0, Me.MainForm.Session._gtbReplaceThis.Text.Length)
            Me.MainForm.Session._gtbReplaceThis.Focus()
            Me.MainForm.Session._gtbReplaceThis.HideSelection = False

            Me.MainForm.Session._gtbReplaceThis.Text = StripExtension(Me.MainForm.LeftListView.SelectedItems(0).Text)
            Me.MainForm.Browser.EditText = Me.MainForm.LeftListView.SelectedItems(0).Text

            ' Escape clicks the editor's cancel button. AcceptButton is cleared so that Enter
            ' clicks no form default button.
            Me.MainForm.CancelButton = Me.MainForm.Session._btnCancel.InnerButton

            Me.MainForm.AcceptButton = Nothing

            Me.MainForm.Session.Visible = True
            ' The select-all and focus are repeated after the editor is made visible, so they
            ' cover the new text.
            Me.MainForm.Session._gtbReplaceThis.Select(0, Me.MainForm.Session._gtbReplaceThis.Text.Length)
            Me.MainForm.Session._gtbReplaceThis.Focus()
            Me.MainForm.Session._gtbReplaceThis.HideSelection = False

            ' Marks the form as renaming, then lets the browser start its edit state.
            Me.MainForm.IsChecked = True
            Me.MainForm.CurrentPage = ViewMode.Renaming
            Me.MainForm.Browser.StartEditing()

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Returns a StringTable prefix plus the text after the last dot. "a.b.jpg" gives the prefix
    ''' plus "jpg". With no dot, Split returns the whole name, so the whole name follows the prefix.
    ''' Null input is caught and gives String.Empty.
    ''' </summary>
    Private Shared Function GetExtension(ByVal fullstring As String) As String
        Dim resultstring As String = String.Empty

        Try
            Dim splittstring() As String = fullstring.Split("."c)

            If splittstring.Length > 0 Then
                resultstring = StringTable.GetString(-1894293728) + splittstring(splittstring.Length - 1)
            End If

        Catch ex As Exception

        End Try

        Return resultstring
    End Function

    ''' <summary>
    ''' Joins every dot-separated part except the last, dropping the dots: "my.photo.jpg" gives
    ''' "myphoto". A name with no dot gives an empty result.
    ''' </summary>
    Private Shared Function StripExtension(ByVal fullstring As String) As String
        Dim resultstring As String = String.Empty

        Try
            Dim splittstring() As String = fullstring.Split("."c)

            For i As Integer = 0 To splittstring.Length - 2
                resultstring = resultstring + splittstring(i)
            Next

        Catch ex As Exception

        End Try

        Return resultstring
    End Function

    ''' <summary>
    ''' Browser updates are suspended while the editor goes back under ImagesTab and is hidden, then
    ''' resumed at the end.
    ''' </summary>
    Friend Sub HideRenameEditor()
        Try
            Me.MainForm.Browser.SuspendUpdates()

            Me.MainForm.Session.Parent = Me.MainForm.ImagesTab
            Me.MainForm.Session.Visible = False
            Me.MainForm.UrlBox.Visible = False
            Me.MainForm.SearchLabel.Visible = False

            ' IsChecked is true only while the list takes focus, and is cleared before Select.
            Me.MainForm.IsChecked = True
            Me.MainForm.LeftListView.Focus()
            Me.MainForm.IsChecked = False
            Me.MainForm.LeftListView.Select()

            Me.MainForm.LeftListView.Invalidate()
            Me.MainForm.LeftListView.Refresh()

            Me.MainForm.Browser.ResumeUpdates()

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' For any other PreviousView nothing is renamed and the editor stays open.
    ''' </summary>
    Friend Sub DispatchRename(ByVal Content_To_Replace_With As String, ByVal ReplaceInCells As AppSettings.RenameScope)
        Try
            If Me.MainForm.PreviousView = AppSettings.ViewMode.ReplaceInSelectedCell Then
                Me.RenameItemsDirect(Content_To_Replace_With, ReplaceInCells)

            ElseIf Me.MainForm.PreviousView = AppSettings.ViewMode.ReplaceInOneRow Then
                Me.RenameItems(Content_To_Replace_With, ReplaceInCells)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the wait cursor, always cancels the scan, and turns off the LogList buffer for the
    ''' run.
    ''' </summary>
    Friend Sub RenameItems(ByVal Content_To_Replace_With As String, ByVal ReplaceInCells As AppSettings.RenameScope)
        Try
            Me.MainForm.Cursor = Cursors.WaitCursor
            Me.MainForm.ScanWorker.CancelScan()

            Me.MainForm.Session2.LogList.Buffer.SetActive(False)

            Dim amount_events_done As Integer = 0

            Dim amount_as As Integer
            Dim items_to_replace As New List(Of System.Windows.Forms.ListViewItem)

            If ReplaceInCells = AppSettings.RenameScope.OnlySelected Then 'Nur selektierte Zellen

                For i As Integer = 0 To Me.MainForm.LeftListView.SelectedItems.Count - 1

                    ' Looks up each selected row by index in Items, which yields the same
                    ' ListViewItem objects.
                    items_to_replace.Add(Me.MainForm.LeftListView.Items(Me.MainForm.LeftListView.SelectedItems(i).Index))

                Next

            ElseIf ReplaceInCells = AppSettings.RenameScope.AllItems Then ' In allen Zellen
                For i As Integer = 0 To Me.MainForm.LeftListView.Items.Count - 1
                    items_to_replace.Add(Me.MainForm.LeftListView.Items(i))
                Next


            ElseIf ReplaceInCells = AppSettings.RenameScope.OnlyLink Then

                ' In allen Zellen mit Link
                For i As Integer = 0 To Me.MainForm.LeftListView.Items.Count - 1

                    Dim cleared_string As String = StripExtension(Me.MainForm.LeftListView.Items(i).Text)
                    ' A row qualifies only if its name without extension has at most 10 characters
                    ' and at least 4 of them fall between two StringTable bounds. Example: 8
                    ' characters with 5 in range qualifies; any 11-character name does not.
                    If cleared_string.Length <= 10 Then
                        Dim p As Integer = 0
                        For c As Integer = 0 To cleared_string.Length - 1
                            If cleared_string.Substring(c, 1) >= StringTable.GetString(-1894297362) And cleared_string.Substring(c, 1) <= StringTable.GetString(-1894272110) Then
                                p = p + 1
                            End If

                        Next

                        If p >= 4 Then
                            items_to_replace.Add(Me.MainForm.LeftListView.Items(i))
                        End If

                    End If

                Next

            End If

            ' The next suffix to try on a clash starts at the number of target rows, so it stays
            ' above the plain suffixes 1 to count-1.
            amount_as = items_to_replace.Count

            For x As Integer = 0 To items_to_replace.Count - 1

                Dim original_string As String = items_to_replace.Item(x).Text
                Dim existing_ending As String = GetExtension(original_string)

                Dim s_antwort As String = Content_To_Replace_With
                ' The first row takes the typed text as it is; row x gets a separator and x
                ' formatted with NumberFormat. Example: "Trip" for three rows gives Trip,
                ' Trip+sep+1, Trip+sep+2.
                If x > 0 Then
                    s_antwort += StringTable.GetString(-1894272102) + x.ToString(Me.NumberFormat)
                End If


                Dim done_ As Boolean = False

                ' Tries names until no other entry clashes. Example: three rows where row 1's name
                ' is taken: it tries suffix 3, then 4, and so on.
                While Not done_

                    For i As Integer = 0 To Me.MainForm.FilePanelState.ItemList.Items.Count - 1

                        ' Checks for a clash, ignoring case, against every name in
                        ' FilePanelState.ItemList. A hit at the item's own list index is not counted.
                        If Me.MainForm.FilePanelState.ItemList.Items(i).Text.ToUpper = s_antwort.ToUpper + existing_ending.ToUpper Then

                            If Not items_to_replace.Item(x).Index = i Then
                                done_ = True
                                Exit For
                            End If

                        End If

                    Next

                    If Not done_ Then

                        Exit While

                    Else

                        ' Each retry uses the base text with the next higher count suffix,
                        ' dropping the row's own suffix.
                        s_antwort = Content_To_Replace_With + StringTable.GetString(-1894272102) + amount_as.ToString(Me.NumberFormat)
                        amount_as = amount_as + 1
                        done_ = False
                    End If

                End While

                ' Opens a new RecentList record for this row and writes 1 to OpacityLevel with a
                ' volatile write, so other threads see it.
                Me.MainForm.Session2.RecentList.Buffer.AddNew()
                Threading.Thread.VolatileWrite(Me.MainForm.OpacityLevel, 1)

                ' RenameItemsDirect writes a different value into field 0.
                Me.MainForm.Session2.RecentList.Field(0, CStr(11))

                ' Only the first record gets fields 9 and 3 from column 1 of the right list's
                ' selected row. Field 3 is overwritten below when the right list has a selection.
                If x = 0 Then

                    Me.MainForm.Session2.RecentList.Field(9, Me.MainForm.RightListView.Items(Me.MainForm._listState.SelectedIndex).SubItems(1).Text)
                    Me.MainForm.Session2.RecentList.Field(3, Me.MainForm.RightListView.Items(Me.MainForm._listState.SelectedIndex).SubItems(1).Text)

                End If

                ' All further work, including renaming the row, runs only when the right list has
                ' a selection. Without one the records stay sparse and the rows keep their names,
                ' yet PendingCount still rises and the editor closes.
                If Me.MainForm.RightListView.SelectedItems.Count > 0 Then
                    Me.MainForm.Session2.RecentList.Field(3, Me.MainForm.RightListView.SelectedItems(0).SubItems(1).Text)
                    Me.MainForm.Session2.RecentList.Field(15, items_to_replace.Item(x).SubItems(1).Text)
                    ' Field 2 is the row's run position (0, 1, 2…). Field 1 is the same for every
                    ' row of a run, because PendingCount rises only after the loop.
                    Me.MainForm.Session2.RecentList.Field(2, amount_events_done.ToString)
                    Me.MainForm.Session2.RecentList.Field(1, Me.MainForm.Session2.PendingCount.ToString)
                    Me.MainForm.Session2.RecentList.Field(7, s_antwort + existing_ending)

                    ' Column 6 must hold an integer FileList position. Otherwise CInt throws and
                    ' the outer Catch ends the run, skipping the remaining items, the PendingCount
                    ' increase and hiding the editor, and shows the error.
                    Me.MainForm.Session2.FileList.SetPosition(CInt(items_to_replace.Item(x).SubItems(6).Text))

                    ' Copies fields 8 and 2 of the FileList row at the position given in column 6.
                    Me.MainForm.Session2.RecentList.Field(8, Me.MainForm.Session2.FileList.Field(8))
                    Me.MainForm.Session2.RecentList.Field(6, Me.MainForm.Session2.FileList.Field(2))


                    ' Saved after the move, so it holds this row's position. Restoring it below
                    ' leaves FileList on that row, and field 4 is read from it.
                    Dim position_in_queue As Integer = Me.MainForm.Session2.FileList.GetPosition()

                    Me.MainForm.Session2.FileList.SetPosition(CInt(items_to_replace.Item(x).SubItems(6).Text))
                    Me.MainForm.Session2.RecentList.Field(14, Me.MainForm.Session2.FileList.Field(2))

                    Me.MainForm.Session2.FileList.SetPosition(position_in_queue)

                    Me.MainForm.Session2.RecentList.Field(4, Me.MainForm.Session2.FileList.Field(1))

                    ' Searches FolderList from its start for the row's field 0. On a hit, it marks
                    ' the folder row and copies its field 1 into fields 13 and 9.
                    Me.MainForm.Session2.FolderList.Finder.MoveFirst()
                    If Me.MainForm.Session2.FolderList.Finder.Find(Me.MainForm.Session2.FileList.Field(0)) Then
                        Me.MainForm.Session2.FolderList.Field(4, StringTable.GetString(-1894315122))

                        Me.MainForm.Session2.RecentList.Field(13, Me.MainForm.Session2.FolderList.Field(1))
                        Me.MainForm.Session2.RecentList.Field(9, Me.MainForm.Session2.FolderList.Field(1))

                    End If

                    amount_events_done += 1

                    items_to_replace.Item(x).Text = s_antwort + existing_ending

                    ' Column 8 must also hold an integer; otherwise CInt throws and the Catch ends
                    ' the run, as it does for column 6.
                    Dim qgid As Integer = CInt(items_to_replace.Item(x).SubItems(8).Text)

                    Dim name As String = Me.MainForm.RightListView.Items(Me.MainForm._listState.SelectedIndex).SubItems(1).Text
                    Dim rendezvoushash As String = items_to_replace.Item(x).SubItems(6).Text

                    Me.MainForm.Session2.FileList.Finder.MoveFirst()

                    ' Column 6 serves here as a text key: every FileList row named after the right
                    ' list's selection whose field 6 matches it gets the new name in field 3.
                    While Me.MainForm.Session2.FileList.Finder.FindNext(name)

                        If Me.MainForm.Session2.FileList.Field(6) = rendezvoushash Then

                            Me.MainForm.Session2.FileList.Field(3, s_antwort + existing_ending)
                        End If
                    End While
                End If

            Next

            ' Raised once per run, not per row.
            Me.MainForm.Session2.PendingCount += 1

            Me.MainForm.Browser.SuspendUpdates()

            Me.MainForm.Session.Parent = Me.MainForm.ImagesTab
            Me.MainForm.Session.Visible = False
            Me.MainForm.UrlBox.Visible = False
            Me.MainForm.SearchLabel.Visible = False

            Me.MainForm.IsChecked = True
            Me.MainForm.LeftListView.Focus()
            Me.MainForm.IsChecked = False
            Me.MainForm.LeftListView.Select()

            Me.MainForm.LeftListView.Invalidate()
            Me.MainForm.LeftListView.Refresh()

            Me.MainForm.Browser.ResumeUpdates()

            Me.MainForm.Cursor = Cursors.Arrow

        Catch ex As Exception
            ' On failure the editor stays visible and the LogList buffer stays off; only the
            ' cursor is reset and the message shown.
            Me.MainForm.Cursor = Cursors.Arrow
            Me.MainForm.Archive.ShowMessageCore(Application.ProductName, ex.Message, MessageBar.MessageButtons.OK, -1, -1, True)
        End Try


    End Sub

    ''' <summary>
    ''' Same flow as RenameItems, but it fills every record whether or not the right list has a
    ''' selection, and records the old and new names.
    ''' </summary>
    Friend Sub RenameItemsDirect(ByVal Content_To_Replace_With As String, ByVal ReplaceInCells As AppSettings.RenameScope)
        Try
            Me.MainForm.Cursor = Cursors.WaitCursor

            ' Waits, still pumping UI messages, until HueValue reads 0. Then it cancels the scan
            ' only if ScaleRed is 1.
            While Threading.Thread.VolatileRead(Me.MainForm.HueValue) <> 0
                Application.DoEvents()
            End While

            If Threading.Thread.VolatileRead(Me.MainForm.ScaleRed) = 1 Then
                Me.MainForm.ScanWorker.CancelScan()

            End If

            Me.MainForm.Session2.LogList.Buffer.SetActive(False)

            Dim done As Boolean
            Dim amount_events_done As Integer = 0

            Dim amount_as As Integer
            Dim items_to_replace As New List(Of System.Windows.Forms.ListViewItem)

            If ReplaceInCells = AppSettings.RenameScope.OnlySelected Then 'Nur selektierte Zellen

                ' done is set just before it is tested, so the selected rows are always collected.
                done = True

                If done Then

                    For i As Integer = 0 To Me.MainForm.LeftListView.SelectedItems.Count - 1

                        items_to_replace.Add(Me.MainForm.LeftListView.Items(Me.MainForm.LeftListView.SelectedItems(i).Index))

                    Next

                End If

            ElseIf ReplaceInCells = AppSettings.RenameScope.AllItems Then ' In allen Zellen

                For i As Integer = 0 To Me.MainForm.LeftListView.Items.Count - 1
                    items_to_replace.Add(Me.MainForm.LeftListView.Items(i))
                Next

            ElseIf ReplaceInCells = AppSettings.RenameScope.OnlyLink Then

                ' In allen Zellen mit Link

                For i As Integer = 0 To Me.MainForm.LeftListView.Items.Count - 1

                    Dim cleared_string As String = StripExtension(Me.MainForm.LeftListView.Items(i).Text)

                    If cleared_string.Length <= 10 Then
                        Dim p As Integer = 0
                        For c As Integer = 0 To cleared_string.Length - 1
                            If cleared_string.Substring(c, 1) >= StringTable.GetString(-1894297362) And cleared_string.Substring(c, 1) <= StringTable.GetString(-1894272110) Then
                                p = p + 1
                            End If

                        Next

                        If p >= 4 Then
                            items_to_replace.Add(Me.MainForm.LeftListView.Items(i))
                        End If
                    End If

                Next

            End If

            amount_as = items_to_replace.Count

            For x As Integer = 0 To items_to_replace.Count - 1

                Dim original_string As String = items_to_replace.Item(x).Text
                Dim existing_ending As String = GetExtension(original_string)

                Dim s_antwort As String = Content_To_Replace_With

                If x > 0 Then
                    s_antwort += StringTable.GetString(-1894272102) + x.ToString(Me.NumberFormat)
                End If

                Dim done_ As Boolean = False

                While Not done_

                    For i As Integer = 0 To Me.MainForm.FilePanelState.ItemList.Items.Count - 1

                        If Me.MainForm.FilePanelState.ItemList.Items(i).Text.ToUpper = s_antwort.ToUpper + existing_ending.ToUpper Then

                            If Not items_to_replace.Item(x).Index = i Then
                                done_ = True
                                Exit For
                            End If

                        End If

                    Next

                    If Not done_ Then

                        Exit While

                    Else

                        s_antwort = Content_To_Replace_With + StringTable.GetString(-1894272102) + amount_as.ToString(Me.NumberFormat)
                        amount_as = amount_as + 1
                        done_ = False
                    End If

                End While

                Me.MainForm.Session2.RecentList.Buffer.AddNew()
                Threading.Thread.VolatileWrite(Me.MainForm.OpacityLevel, 1)

                ' RenameItems writes a different value into field 0.
                Me.MainForm.Session2.RecentList.Field(0, CStr(3))

                If x = 0 Then


                    ' Takes the FolderList current row's field 0, or field 1 when field 0 is
                    ' empty, and marks that folder row.
                    Dim ca_Event_Person As String = Me.MainForm.Session2.FolderList.Field(0)

                    If ca_Event_Person = String.Empty Then
                        ca_Event_Person = Me.MainForm.Session2.FolderList.Field(1)

                    End If

                    Me.MainForm.Session2.FolderList.Field(4, StringTable.GetString(-1894315122))

                    Me.MainForm.Session2.RecentList.Field(9, ca_Event_Person)
                    Me.MainForm.Session2.RecentList.Field(3, Me.MainForm.RightListView.Items(Me.MainForm._listState.SelectedIndex).SubItems(1).Text)

                End If

                Me.MainForm.Session2.RecentList.Field(15, items_to_replace.Item(x).SubItems(1).Text)

                Me.MainForm.Session2.RecentList.Field(2, amount_events_done.ToString)
                Me.MainForm.Session2.RecentList.Field(1, Me.MainForm.Session2.PendingCount.ToString)
                Me.MainForm.Session2.RecentList.Field(6, original_string) ' Content_Before
                Me.MainForm.Session2.RecentList.Field(7, s_antwort + existing_ending) ' Content_After

                ' Saved before the move, so restoring it later returns FileList to its earlier
                ' row. Fields 8, 14 and 4 come from the row in column 6.
                Dim position_in_queue As Integer = Me.MainForm.Session2.FileList.GetPosition()
                Me.MainForm.Session2.FileList.SetPosition(CInt(items_to_replace.Item(x).SubItems(6).Text))

                Me.MainForm.Session2.RecentList.Field(8, Me.MainForm.Session2.FileList.Field(8))
                Me.MainForm.Session2.RecentList.Field(14, Me.MainForm.Session2.FileList.Field(2))
                Me.MainForm.Session2.FolderList.Finder.MoveFirst()

                ' On a hit, FolderList stays on the found row, which the next record's lookup
                ' starts over from.
                If Me.MainForm.Session2.FolderList.Finder.Find(Me.MainForm.Session2.FileList.Field(0)) Then

                    Me.MainForm.Session2.RecentList.Field(13, Me.MainForm.Session2.FolderList.Field(1))
                    Me.MainForm.Session2.FolderList.Field(4, StringTable.GetString(-1894315122))

                End If

                Me.MainForm.Session2.RecentList.Field(4, Me.MainForm.Session2.FileList.Field(1))
                Me.MainForm.Session2.FileList.SetPosition(position_in_queue)

                amount_events_done += 1

                items_to_replace.Item(x).Text = s_antwort + existing_ending

                ' Column 8 must hold an integer, or CInt throws and the Catch ends the run.
                Dim qgid As Integer = CInt(items_to_replace.Item(x).SubItems(8).Text)

                Dim name As String = Me.MainForm.RightListView.Items(Me.MainForm._listState.SelectedIndex).SubItems(1).Text
                Dim rendezvoushash As String = items_to_replace.Item(x).SubItems(6).Text


                Me.MainForm.Session2.FileList.Finder.MoveFirst()
                ' Gives the new name in field 3 to every FileList row named after the right list's
                ' selection whose field 6 matches this row's column 6 text.
                While Me.MainForm.Session2.FileList.Finder.FindNext(name)
                    If Me.MainForm.Session2.FileList.Field(6) = rendezvoushash Then

                        Me.MainForm.Session2.FileList.Field(3, s_antwort + existing_ending)
                    End If
                End While

            Next

            Me.MainForm.Session2.PendingCount += 1

            Me.MainForm.Browser.SuspendUpdates()

            Me.MainForm.Session.Parent = Me.MainForm.ImagesTab
            Me.MainForm.Session.Visible = False
            Me.MainForm.UrlBox.Visible = False
            Me.MainForm.SearchLabel.Visible = False

            Me.MainForm.IsChecked = True
            Me.MainForm.LeftListView.Focus()
            Me.MainForm.IsChecked = False
            Me.MainForm.LeftListView.Select()

            Me.MainForm.LeftListView.Invalidate()
            Me.MainForm.LeftListView.Refresh()

            Me.MainForm.Browser.ResumeUpdates()

            Me.MainForm.Cursor = Cursors.Arrow

        Catch ex As Exception
            Me.MainForm.Cursor = Cursors.Arrow
            Me.MainForm.Archive.ShowMessageCore(Application.ProductName, ex.Message, MessageBar.MessageButtons.OK, -1, -1, True)
        End Try

    End Sub

#End Region

    ' The tree-title editor's keys (MainWindowHelper.HandleTreeKeyDown): Escape closes the
    ' editor, Enter renames the selected items to the typed text. The renamer matches no names,
    ' so the match mode the caller passes changes nothing here.
    Friend Sub CancelEdit()
        HideRenameEditor()
    End Sub

    Friend Sub CommitEdit(ByVal text As String, ByVal mode As AppSettings.MatchMode)
        ' Always renames the selected rows; which rename method runs still depends on
        ' PreviousView.
        DispatchRename(text, AppSettings.RenameScope.OnlySelected)
    End Sub
End Class
