' Runs an article editor panel that lists article links in ScoopDetailList, lets the user edit the
' headline and body of one link, and writes those edits back through the host form's Session2
' parsers. A change of list selection goes through OnItemSelectionChanged into ResolveSelection,
' which records the selection state. A deselect then leads to SaveEdits, and a select leads to
' ShowSelectedItem, which fills the host's settings model and points the host's browser views at
' the link. Typing in either text box sets IsHeadDirty and SelectedLink and flags slot 10 for
' DrawSubItem to shade; leaving a box or deselecting the row writes the edits. CopyUrl turns items
' into RTF and plain text for the clipboard, and PostCmsButton_Click fills the fields of a loaded
' CMS page. AttachHostForm must run first, because nearly every handler reaches HostForm.
Imports i00SpellCheck

Public NotInheritable Class ArticleEditor
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Set only by AttachHostForm. Until then, handlers that dereference it fail inside their own
    ''' Try blocks and return without effect; OnResizeLayout is the one method that checks it for
    ''' Nothing.
    ''' </summary>
    Friend HostForm As LordeTra.frmMain
    ''' <summary>
    ''' Held True only around the mMouseMove call in ScoopDetailList_MouseMove, and reset in a
    ''' Finally block so that an exception cannot leave it stuck.
    ''' </summary>
    Dim IsWorking As Boolean = False 'stop recursion
    ''' <summary>
    ''' True from the start of PostCmsButton_Click until its Finally block or its timeout branch
    ''' runs; other code reads it through CaptureDesign_Enabled.
    ''' </summary>
    Dim isnavigating As Boolean = False
    ''' <summary>
    ''' Receives slot 5 of the item that ShowSelectedItem last showed, which is the same value it
    ''' loads into the browser address.
    ''' </summary>
    Friend CurrentLink As String = String.Empty
    ''' <summary>
    ''' True only while ResolveSelection is running, and cleared in that method's Finally block on
    ''' every exit.
    ''' </summary>
    Friend SelectionBusy As Boolean = False
    Friend SuppressClick As Boolean = False
    ''' <summary>
    ''' Handed to the host browser's mMouseMove together with each new mouse event.
    ''' </summary>
    Friend LastMouseArgs As System.Windows.Forms.MouseEventArgs = Nothing
    Friend IsEditing As Boolean = False
    Dim IngnoreChange As Boolean = False
    Friend IsDirty As Boolean = False
    ''' <summary>
    ''' Start time for the polling loops in ShowSelectedItem (10 seconds) and PostCmsButton_Click
    ''' (40 seconds). Each loop gives up once this time plus its limit has passed.
    ''' </summary>
    Friend LastNavigationTime As DateTime
    ''' <summary>
    ''' Captured from the selected row when the first edit after a save begins, and then used by
    ''' SaveEdits as the link to write. Edits therefore go to the link that was selected when typing
    ''' started. PostCmsButton_Click also overwrites it with the selected row.
    ''' </summary>
    Friend SelectedLink As String = String.Empty
    ''' <summary>
    ''' Covers edits to both the headline and the body. Both TextChanged handlers set it, and
    ''' SaveEdits clears it once the write has run without an exception.
    ''' </summary>
    Friend IsHeadDirty As Boolean = False
    ''' <summary>
    ''' While True, both TextChanged handlers return at once, so text filled in by code does not
    ''' count as a user edit.
    ''' </summary>
    Friend IsLoadingItem As Boolean = False
    ''' <summary>
    ''' Keeps the last selection event, stored before that event is resolved.
    ''' </summary>
    Friend LastSelectionArgs As System.Windows.Forms.ListViewItemSelectionChangedEventArgs
    Friend LastHoveredItem As System.Windows.Forms.ListViewItem = Nothing
    ''' <summary>
    ''' Maps a list index to the item's text for each selected row. ResolveSelection adds an entry
    ''' on select and removes it on deselect, so one index never appears twice.
    ''' </summary>
    Friend SelectedMarks As Collections.Hashtable
    ''' <summary>
    ''' Passed to the host browser's mMouseMove along with BodyTexts.
    ''' </summary>
    Friend HeadTexts As Collections.ArrayList
    ''' <summary>
    ''' Holds one AppSettings.ItemState per list index. ResolveSelection sets Initial or Selected at
    ''' the item's index, but only when the index is inside the list.
    ''' </summary>
    Friend BodyTexts As Collections.ArrayList
    ''' <summary>
    ''' Set around code that selects a row itself, so that ShowSelectedItem returns at once if it is
    ''' re-entered during that selection.
    ''' </summary>
    Friend IsProgrammaticSelect As Boolean = False
    ''' <summary>
    ''' Makes the splitter placement in OnResizeLayout happen once, on the first resize after
    ''' HostForm is attached.
    ''' </summary>
    Dim Resized As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Double buffering and the repeated UpdateStyles call cut flicker when rows are repainted
        ' during owner drawing.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.DoubleBuffered = True
        Me.UpdateStyles()
        Me.BackColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' Must be called before the control is used, because selection, drawing, saving, copying and
    ''' posting all go through the host form.
    ''' </summary>
    Public Sub AttachHostForm(ByVal mainForm As LordeTra.frmMain)
        HostForm = mainForm
    End Sub

    ''' <summary>
    ''' Returns left when a row is deselected and its state slot exists, and middle when a row is
    ''' selected. It returns none for an empty list, a deselect outside BodyTexts, or an exception.
    ''' Along the way it keeps htable and itemTextArray in step with the selection. The caller
    ''' decides between saving and showing from this result.
    ''' </summary>
    Friend Function ResolveSelection(ByRef e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs, _
                                  ByRef htable As Hashtable, _
                                  ByRef itemTextArray As ArrayList, _
                                  ByVal lvScoopDetail As ListView) As AppSettings.SelectionOutcome

        Try
            ' The result starts as none, so the early exit and any exception caught below both
            ' report nothing to the caller.
            ResolveSelection = AppSettings.SelectionOutcome.none
            ' With no items there is nothing to resolve, and neither SelectionBusy nor the browser
            ' is touched.
            If lvScoopDetail.Items.Count = 0 Then
                ResolveSelection = AppSettings.SelectionOutcome.none
                Exit Function
            End If
            Me.SelectionBusy = True
            ' Any load in the host's active view is stopped before the selection state changes.
            HostForm.ActiveView.Browser.Stop()
            ' In the deselect branch, the mark is dropped if one exists, so a deselect without a
            ' mark is harmless.
            If e.Item.Selected = False Then
                If htable.Contains(e.ItemIndex) Then
                    htable.Remove(e.ItemIndex)
                End If
                'to show visited item
                If itemTextArray.Count > e.ItemIndex Then
                    itemTextArray.Item(e.ItemIndex) = AppSettings.ItemState.Initial
                    ' Only this row's rectangle is invalidated, and DoEvents lets the repaint
                    ' happen before the caller goes on to save.
                    lvScoopDetail.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                    Application.DoEvents()
                    ' Left is returned only when the index had a state slot. With BodyTexts
                    ' holding 3 entries, a deselect of index 5 returns none, so
                    ' OnItemSelectionChanged does not call SaveEdits.
                    ResolveSelection = AppSettings.SelectionOutcome.left
                End If
            Else
                If htable.Contains(e.ItemIndex) = False Then ' its a new one add it
                    Try ''to avoid adding duplicate items in collection
                        htable.Add(e.ItemIndex, e.Item.Text)
                    Catch ex As Exception
                        GoTo skip
                    End Try
                End If
                ' Any earlier status text, such as a copy confirmation, is cleared when a new row
                ' is selected.
                HostForm.StatusLabel.Text = String.Empty
                ' The slot is updated only for an index inside the list, so a row without a slot
                ' is still shown but does not change its drawn state.
                If e.ItemIndex >= 0 And e.ItemIndex < itemTextArray.Count Then
                    itemTextArray.Item(e.ItemIndex) = AppSettings.ItemState.Selected
                    lvScoopDetail.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                    Application.DoEvents()
                End If
                Application.DoEvents()
                ' Middle is returned whether or not the state slot existed, so
                ' OnItemSelectionChanged still shows the item.
                ResolveSelection = AppSettings.SelectionOutcome.middle
            End If
            ' When the host reports unsaved changes and the selection has emptied while this
            ' item was being selected, the item is selected again so it stays the one being
            ' edited.
            If HostForm.IsModified = True And e.IsSelected = True Then
                If lvScoopDetail.SelectedItems.Count = 0 Then
                    e.Item.Selected = True
                End If
            End If
skip:
        Catch ex As Exception
        Finally
            ' Runs on every exit, including the jump to skip and any caught exception, so the flag
            ' cannot stay set.
            SelectionBusy = False
        End Try
    End Function

    Private Sub ArticleEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Turns on spell checking from the i00SpellCheck library for this control once it has
        ' loaded.
        SpellCheckFormExtension.EnableSpellCheck(Me)
    End Sub
    Private Sub ArticleEditor_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
    End Sub
    ''' <summary>
    ''' Keeps the list and its first column 30 pixels narrower than the control. For a control 500
    ''' wide, both become 470.
    ''' </summary>
    Friend Sub OnResizeLayout(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If Me.ScoopDetailList.Columns.Count > 0 Then
                Me.ScoopDetailList.Columns(0).Width = Me.Width - 30
                Me.ScoopDetailList.Width = Me.Width - 30
                Me.ScoopDetailList.Update()
            End If
            If HostForm Is Nothing Then
            Else
                ' The splitter is set to 40 once per control, and only after HostForm is attached,
                ' so the user's later moves of the splitter are not undone by resizing.
                If Not Resized Then
                    Me.ThirdEditSplit.SplitterDistance = 40
                    Me.ThirdEditSplit.Update()
                    Me.Update()
                    Resized = True
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ScoopDetailList_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScoopDetailList.MouseEnter
        Try
            ' The host browser's mStop is called before the connection check, so it runs even when
            ' the method then leaves because the host is connected.
            HostForm.Browser.mStop()
            If HostForm.IsConnected = True Then
                Exit Sub
            End If
            HostForm.Browser.mReset()
            HostForm.Browser.mMouseEnter(ScoopDetailList.Handle)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ScoopDetailList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScoopDetailList.MouseLeave
        Try
            If HostForm.IsConnected = True Then
                Exit Sub
            End If
            HostForm.Browser.mReset()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ScoopDetailList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ScoopDetailList.MouseMove
        Try

            ' While the host is connected or IsChecked is set, mouse movement over the list is not
            ' passed on.
            If HostForm.IsConnected = True Then
                Exit Sub
            End If
            If HostForm.IsChecked = True Then
                Exit Sub
            End If


            ' IsWorking makes sure a mouse move that arrives while mMouseMove is still running is
            ' dropped instead of nested.
            If Me.IsWorking = False Then
                Me.IsWorking = True
                Try
                    HostForm.Browser.mMouseMove(e, Me.LastMouseArgs, ScoopDetailList, Me.HeadTexts, _
                                                    LastHoveredItem, BodyTexts)
                Finally
                    Me.IsWorking = False
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Owner-draws only column 0, and no drawing for other columns happens here. The text drawn is
    ''' the parser's slot 7 for the row's link, not the item's own text.
    ''' </summary>
    Private Sub ScoopDetailList_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles ScoopDetailList.DrawSubItem
        Try
            ' The drawing event and BodyTexts are passed to the host browser on every subitem
            ' paint, before any drawing here.
            HostForm.Browser.mMouseMove(e, BodyTexts)
            Dim fillcolor As New Color() 'color for column 0

            fillcolor = Color.Black
            If e.ColumnIndex = 0 Then
                Dim text As String = e.Item.Text
                ' The row's link is looked up before slots 10 and 7 are read, the same order used
                ' wherever this file reads the parsers.
                HostForm.Session2.ViewParser.Links.mGetlinkType(text)
                ' Slot 10 is set by the TextChanged handlers on a row's first edit. A non-empty
                ' value gets the shaded background, so edited rows stand out.
                If HostForm.Session2.ViewParser.ScrappedText(10) <> String.Empty Then
                    Dim Color2 As Color = Color.FromArgb(255, 255, 235)
                    Dim Color1 As Color = Color.FromArgb(255, 255, 195)
                    ' Unselected rows get a vertical gradient from 255,255,235 to 255,255,195;
                    ' selected rows get the green pair 235,255,235 to 195,255,195 in place of it.
                    If e.Item.Selected = True Then
                        Color2 = Color.FromArgb(235, 255, 235)
                        Color1 = Color.FromArgb(195, 255, 195)
                    End If
                    Dim linearBrush As Brush = Nothing

                    linearBrush = New Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), _
                       Color2, Color1, Drawing2D.LinearGradientMode.Vertical)
                    Try
                        e.Graphics.FillRectangle(linearBrush, e.Bounds)
                        linearBrush.Dispose()
                    Catch ex As Exception
                    End Try
                End If
                Using myBrush As New SolidBrush(fillcolor)
                    ' The text is drawn in black over the background, whether or not the
                    ' background was shaded.
                    e.Graphics.DrawString(HostForm.Session2.ViewParser.ScrappedText(7), e.Item.Font, myBrush, e.Bounds)
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Connects list selection to editing: a deselect result saves the pending edits, and a select
    ''' result shows the newly selected item.
    ''' </summary>
    Friend Sub OnItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ScoopDetailList.ItemSelectionChanged
        Try
            ' Kept before resolving, so it holds the last event even when the call returns early
            ' below.
            LastSelectionArgs = e
            Dim res As AppSettings.SelectionOutcome = ResolveSelection(e, _
                                    SelectedMarks, _
                                    BodyTexts, ScoopDetailList)
            ' ResolveSelection has already updated the marks, but while IsPanned is set the save
            ' or show is skipped once and the flag is cleared.
            If HostForm.GetLoadHost.IsPanned Then
                HostForm.GetLoadHost.IsPanned = False
                Exit Sub
            End If

            ' A none result, from an empty list or a deselect outside BodyTexts, does neither.
            If res = AppSettings.SelectionOutcome.left Then
                SaveEdits()
            ElseIf res = AppSettings.SelectionOutcome.middle Then
                ShowSelectedItem()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads the first selected row into the host's settings model, or selects its match in the
    ''' source list, and then points the complete view at the link's address. The handle view is
    ''' also sent to a blank page, with a wait of up to 10 seconds. It returns early when re-entered
    ''' during a programmatic selection or when no row is selected.
    ''' </summary>
    Public Sub ShowSelectedItem()
        Try
            ' This guard is what ends re-entry while the method itself selects a row in the source
            ' list below.
            If IsProgrammaticSelect Then
                Exit Sub
            End If
            Me.PostCmsButton.Enabled = False
            Me.PostCmsButton.BackgroundImage = ImageResources.GetBitmapResource33()
            HostForm.GetSettingsModel.BodyTextBox.Font = HostForm.BoldFont
            HostForm.GetSettingsModel.HeadlineTextBox.Font = HostForm.BaseFont
            ' Switches the queue tabs from index 1 back to 0 before anything is loaded.
            If HostForm.GetQueueModel.Tabs.SelectedIndex = 1 Then
                HostForm.GetQueueModel.Tabs.SelectedIndex = 0
                Application.DoEvents()
            End If
            ' The font and tab changes above still take effect when nothing is selected.
            If ScoopDetailList.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            Dim sel As String = ScoopDetailList.SelectedItems(0).Text

            Me.BodyTextBox.Enabled = True
            Me.HeadlineTextBox.Enabled = True
            ' The search matches by text in the host's source list. When a match is found,
            ' selecting it there stands in for loading the texts here.
            Dim lvitem As ListViewItem = HostForm.GetLoadHost.SourceList.FindItemWithText(sel)
            If Not lvitem Is Nothing Then
                lvitem.EnsureVisible()
                If lvitem.Selected = False Then
                    ' The flag surrounds only the Selected assignment, so any selection handler
                    ' that reaches this method during it returns at once.
                    Me.IsProgrammaticSelect = True
                    lvitem.Selected = True
                    Me.IsProgrammaticSelect = False
                End If
            Else
                ' With no match in the source list, the item's texts come from the data parser:
                ' slot 6 goes to the body box, slot 4 to the headline box and slot 5 to the link
                ' label.
                HostForm.Session2.DataParser.Links.mGetlinkType(sel)
                HostForm.GetSettingsModel.IsHeadDirty = False
                ' The settings model's IsHeadDirty is cleared and its IsLoadingItem is held True
                ' while its boxes are filled, and the load flag is cleared after both branches.
                HostForm.GetSettingsModel.IsLoadingItem = True
                ' When slot 6 equals slot 8, the body and headline get fixed string-table
                ' prefixes; otherwise the raw slot values are shown.
                If HostForm.Session2.DataParser.ScrappedText(6) <> HostForm.Session2.DataParser.ScrappedText(8) Then
                    HostForm.GetSettingsModel.BodyTextBox.Text = HostForm.Session2.DataParser.ScrappedText(6)
                    HostForm.GetSettingsModel.HeadlineTextBox.Text = HostForm.Session2.DataParser.ScrappedText(4)
                    HostForm.GetSettingsModel.LinkLabel.Text = HostForm.Session2.DataParser.ScrappedText(5)
                Else
                    HostForm.GetSettingsModel.BodyTextBox.Text = StringTable.GetString(-1894310296) & HostForm.Session2.DataParser.ScrappedText(6)
                    HostForm.GetSettingsModel.HeadlineTextBox.Text = StringTable.GetString(-1894310301) & HostForm.Session2.DataParser.ScrappedText(4)
                    HostForm.GetSettingsModel.LinkLabel.Text = HostForm.Session2.DataParser.ScrappedText(5)
                End If
                HostForm.GetSettingsModel.IsLoadingItem = False
            End If
            ' The caption, CurrentLink and the browser address are all taken from slot 5 of the
            ' link that the data parser last looked up.
            HostForm.GetQueueModel.CompleteView.LinkCaption.Text = StringTable.GetString(-1894310309) & HostForm.Session2.DataParser.ScrappedText(5)
            CurrentLink = HostForm.Session2.DataParser.ScrappedText(5)
            ' A held Ctrl or Shift key, or the host's CtrlPressed flag, reloads the active view.
            ' The host flag is cleared so that it applies to one selection only.
            If HostForm.CtrlPressed = True Or My.Computer.Keyboard.CtrlKeyDown = True Or My.Computer.Keyboard.ShiftKeyDown = True Then
                HostForm.CtrlPressed = False
                HostForm.ActiveView.Reload(Nothing, Nothing)
            End If
            HostForm.GetQueueModel.CompleteView.SetAddress(HostForm.Session2.DataParser.ScrappedText(5))
            ' New Uri throws on a string that is not an absolute address. The outer Catch then
            ' ends the method, and the handle view is left as it was.
            HostForm.GetQueueModel.CompleteView.Browser.Url = New Uri(HostForm.Session2.DataParser.ScrappedText(5))
            HostForm.GetQueueModel.HandleView.Browser.Stop()
            ' The handle view is emptied and then polled every 100 ms, with DoEvents keeping the
            ' UI responsive, until the blank page reports Complete.
            HostForm.GetQueueModel.HandleView.Browser.Navigate("about:blank")
            LastNavigationTime = Now()
            While Not HostForm.GetQueueModel.HandleView.Browser.ReadyState = WebBrowserReadyState.Complete
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                ' The loop ends after about 10 seconds, which is roughly 100 polls of 100 ms.
                ' Navigation is then stopped and the method returns without the final DoEvents.
                If LastNavigationTime.AddSeconds(10) < Now Then
                    HostForm.GetQueueModel.HandleView.Browser.Stop()
                    Exit Sub
                End If
            End While
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Stores the edited headline and body of the selected link and writes the data.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveEdits()
        Try
            ' Nothing is written unless an edit is pending and a link was captured. The same text
            ' goes into slot 6 (body) and slot 4 (headline) of both the view parser and the data
            ' parser before WriteData runs.
            If IsHeadDirty = True AndAlso Not SelectedLink = String.Empty Then
                HostForm.Session2.ViewParser.Links.mGetlinkType(SelectedLink)
                HostForm.Session2.ViewParser.SetValue(6, BodyTextBox.Text)
                HostForm.Session2.ViewParser.SetValue(4, HeadlineTextBox.Text)
                HostForm.Session2.DataParser.Links.mGetlinkType(SelectedLink)
                HostForm.Session2.DataParser.SetValue(6, BodyTextBox.Text)
                HostForm.Session2.DataParser.SetValue(4, HeadlineTextBox.Text)
                HostForm.Session2.WriteData()
            End If
            ' Clearing the flag here means the next keystroke captures SelectedLink again. If any
            ' step above throws, the flag stays set, so a later save tries the write again.
            IsHeadDirty = False
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub FlushPending()
        Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub HeadCopyItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeadCopyItem.Click
        Try
            ' Cut and copy act only on a non-empty selection, while paste and undo always act on
            ' the box.
            If HeadlineTextBox.SelectedText <> String.Empty Then
                HeadlineTextBox.Copy()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub HeadPasteItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeadPasteItem.Click
        Try
            HeadlineTextBox.Paste()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub HeadCutItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeadCutItem.Click
        If HeadlineTextBox.SelectedText <> String.Empty Then
            HeadlineTextBox.Cut()
        End If
    End Sub

    Private Sub HeadUndoItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeadUndoItem.Click
        Try
            HeadlineTextBox.Undo()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BodyCopyItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BodyCopyItem.Click
        Try
            If BodyTextBox.SelectedText <> String.Empty Then
                BodyTextBox.Copy()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BodyCutItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BodyCutItem.Click
        Try
            If BodyTextBox.SelectedText <> String.Empty Then
                BodyTextBox.Cut()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub BodyPasteItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BodyPasteItem.Click
        Try
            BodyTextBox.Paste()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BodyUndoItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BodyUndoItem.Click
        Try
            BodyTextBox.Undo()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub EditBodyPanel1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub BodyTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BodyTextBox.LostFocus
        ' The body box saves when it loses focus and the headline box saves when it is left.
        ' SaveEdits does nothing when no edit is pending, so calling it twice costs nothing.
        SaveEdits()
    End Sub

    Private Sub BodyTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BodyTextBox.TextChanged
        Try
            If IsLoadingItem = True Then
                Exit Sub
            End If
            ' On the first change after a save, the selected row's link is captured and slot 10 in
            ' both parsers gets the edit marker. The list is then repainted so that DrawSubItem
            ' shades the row.
            If IsHeadDirty = False AndAlso ScoopDetailList.SelectedItems.Count > 0 Then
                SelectedLink = ScoopDetailList.SelectedItems(0).Text
                HostForm.Session2.ViewParser.Links.mGetlinkType(SelectedLink)
                HostForm.Session2.ViewParser.SetValue(10, StringTable.GetString(-1894315948))
                HostForm.Session2.DataParser.Links.mGetlinkType(SelectedLink)
                HostForm.Session2.DataParser.SetValue(10, StringTable.GetString(-1894315948))
                ScoopDetailList.Invalidate()
            End If
            ' Set on every change, including changes made while no row is selected, in which case
            ' SelectedLink keeps its earlier value.
            IsHeadDirty = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub HeadlineTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeadlineTextBox.Leave
        SaveEdits()
    End Sub

    Private Sub HeadlineTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeadlineTextBox.TextChanged
        Try
            If IsLoadingItem = True Then
                Exit Sub
            End If
            ' The headline handler follows the body handler: the link is captured and marked on
            ' the first change only, and every change made while no load is in progress marks an
            ' edit as pending.
            If IsHeadDirty = False Then
                If ScoopDetailList.SelectedItems.Count > 0 Then
                    SelectedLink = ScoopDetailList.SelectedItems(0).Text
                    HostForm.Session2.ViewParser.Links.mGetlinkType(SelectedLink)
                    HostForm.Session2.ViewParser.SetValue(10, StringTable.GetString(-1894315948))
                    HostForm.Session2.DataParser.Links.mGetlinkType(SelectedLink)
                    HostForm.Session2.DataParser.SetValue(10, StringTable.GetString(-1894315948))
                    ScoopDetailList.Invalidate()
                End If
                IsHeadDirty = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies only the first selected row, as a complete RTF document and plain text. A call with
    ''' withLabel True rethrows errors from CopyUrl, so the success text is shown only when the
    ''' clipboard was actually set.
    ''' </summary>
    Private Sub CopySingleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopySingleButton.Click
        Dim strvalue As String
        Dim ex As Exception
        Try
            If ScoopDetailList.SelectedItems.Count > 0 Then
                strvalue = ScoopDetailList.SelectedItems(0).Text
                CopyUrl(strvalue, True, String.Empty, String.Empty)
                HostForm.StatusLabel.Text = "Copied successfully"
            End If
        Catch ex
        End Try
    End Sub

    ''' <summary>
    ''' Appends one link's headline, body and address to HTMLLinkString as RTF and to URLLinkString
    ''' as plain text, using the host's base, bold and italic fonts. Both strings are ByRef, so a
    ''' caller can build up several items across calls. Only a call with withLabel True puts the
    ''' result on the clipboard.
    ''' </summary>
    Private Sub CopyUrl(ByVal selectedUrl As String, _
               ByVal withLabel As Boolean, _
               ByRef HTMLLinkString As String, _
               ByRef URLLinkString As String)

        Dim boldBoldTag As String, baseBoldTag As String, italicBoldTag As String
        Dim rtfClip As Windows.Forms.DataObject
        Dim boldTypeFace As String, baseTypeFace As String, italicTypeFace As String
        Dim boldSize As Int32, baseSize As Int32, italicSize As Int32
        Dim boldUnderlineTag As String, baseUnderlineTag As String, italicUnderlineTag As String, rtfMounting As String
        Dim ex As Exception
        Try
            ' An unrecognised link adds nothing to the strings. With withLabel it either throws,
            ' when nothing has been built yet, or puts what has been built so far on the
            ' clipboard.
            If HostForm.Session2.DataParser.Links.mGetlinkType(selectedUrl) = False Then
                If withLabel Then
                    If HTMLLinkString = String.Empty Then
                        Throw New ArgumentException("Link not recognized.", "selectedUrl")
                    End If
                    rtfClip = New DataObject()
                    rtfClip.SetData(DataFormats.Rtf, HTMLLinkString)
                    rtfClip.SetData(DataFormats.Text, URLLinkString)
                    Windows.Forms.Clipboard.SetDataObject(rtfClip, True)
                End If
                Exit Sub
            End If
            ' Each font contributes its first family name, an underline tag and a bold tag chosen
            ' by its style bits, and its size in points.
            baseTypeFace = HostForm.BaseFont.FontFamily.GetName(0)
            baseUnderlineTag = CStr(IIf((HostForm.BaseFont.Style And FontStyle.Underline) > 0, StringTable.GetString(-1894310004), StringTable.GetString(-1894310010)))
            ' CInt rounds to the nearest even number on ties. A 9.75 point font becomes 10 and is
            ' written below as 20, because RTF font sizes are given in half points.
            baseSize = CInt(HostForm.BaseFont.Size)
            baseBoldTag = CStr(IIf((HostForm.BaseFont.Style And FontStyle.Bold) > 0, StringTable.GetString(-1894309893), StringTable.GetString(-1894309902)))
            boldTypeFace = HostForm.BoldFont.FontFamily.GetName(0)
            boldUnderlineTag = CStr(IIf((HostForm.BoldFont.Style And FontStyle.Underline) > 0, StringTable.GetString(-1894310004), StringTable.GetString(-1894310010)))
            boldSize = CInt(HostForm.BoldFont.Size)
            boldBoldTag = CStr(IIf((HostForm.BoldFont.Style And FontStyle.Bold) > 0, StringTable.GetString(-1894309893), StringTable.GetString(-1894309902)))
            italicTypeFace = HostForm.ItalicFont.FontFamily.GetName(0)
            italicUnderlineTag = CStr(IIf((HostForm.ItalicFont.Style And FontStyle.Underline) > 0, StringTable.GetString(-1894310004), StringTable.GetString(-1894310010)))
            italicSize = CInt(HostForm.ItalicFont.Size)
            italicBoldTag = CStr(IIf((HostForm.ItalicFont.Style And FontStyle.Bold) > 0, StringTable.GetString(-1894309893), StringTable.GetString(-1894309902)))

            ' The clipboard is cleared on every call, including calls where withLabel is False.
            ' During a Copy All it therefore stays empty until the last item is copied. If
            ' mGetlinkType rejects the last link, the links gathered so far are written above
            ' before the method returns.
            Clipboard.Clear()
            rtfClip = New DataObject()
            ' An empty HTMLLinkString marks the first item of a run. Only that item writes the
            ' document header and the table of the three font names, and later items append after
            ' it.
            If HTMLLinkString = String.Empty Then
                HTMLLinkString = HTMLLinkString & StringTable.GetString(-1894309916)
                HTMLLinkString = HTMLLinkString & StringTable.GetString(-1894310097) & baseTypeFace & StringTable.GetString(-1894310109)
                HTMLLinkString = HTMLLinkString & StringTable.GetString(-1894310118) & boldTypeFace & StringTable.GetString(-1894310109)
                HTMLLinkString = HTMLLinkString & StringTable.GetString(-1894310130) & italicTypeFace & StringTable.GetString(-1894310109)
                HTMLLinkString = HTMLLinkString & StringTable.GetString(-1894310142)
            End If
            ' The headline is written in the base font's size and tags, and it passes through
            ' EscapeRtf in the RTF text but goes into the plain text unchanged.
            HTMLLinkString = HTMLLinkString & StringTable.GetString(-1894310022) & (baseSize * 2).ToString() & baseBoldTag & baseUnderlineTag & StringTable.GetString(-1894310039)
            HTMLLinkString = HTMLLinkString & EscapeRtf(HostForm.Session2.DataParser.ScrappedText(4)) & StringTable.GetString(-1894310047)
            URLLinkString = URLLinkString & HostForm.Session2.DataParser.ScrappedText(4) & StringTable.GetString(-1894310058)
            ' The body block and its plain-text line are added only when slot 6 is non-empty, so a
            ' link without a body copies only its headline and address.
            If HostForm.Session2.DataParser.ScrappedText(6) <> String.Empty Then
                HTMLLinkString = HTMLLinkString & StringTable.GetString(-1894310069) & (boldSize * 2).ToString() & boldBoldTag & boldUnderlineTag & StringTable.GetString(-1894310039)
                rtfMounting = EscapeRtf(HostForm.Session2.DataParser.ScrappedText(6))
                ' After escaping, one string-table sequence in the body is replaced by another,
                ' and this is done only in the RTF text.
                rtfMounting = rtfMounting.Replace(StringTable.GetString(-1894310301), StringTable.GetString(-1894311746))
                HTMLLinkString = HTMLLinkString & rtfMounting
                URLLinkString = URLLinkString & HostForm.Session2.DataParser.ScrappedText(6) & StringTable.GetString(-1894310058)
            End If
            HTMLLinkString = HTMLLinkString & StringTable.GetString(-1894311757)
            ' The address from slot 5 is escaped and written twice into the RTF part, around a run
            ' in the italic font's size and tags, and is added once to the plain text.
            HTMLLinkString = HTMLLinkString & StringTable.GetString(-1894311698) & EscapeRtf(HostForm.Session2.DataParser.ScrappedText(5)) & StringTable.GetString(-1894311739) & (italicSize * 2).ToString() & italicBoldTag & italicUnderlineTag & StringTable.GetString(-1894310039) & EscapeRtf(HostForm.Session2.DataParser.ScrappedText(5)) & StringTable.GetString(-1894311890)
            URLLinkString = URLLinkString & HostForm.Session2.DataParser.ScrappedText(5) & StringTable.GetString(-1894310058)
            ' The clipboard gets both the RTF and the plain-text format, and true for the copy
            ' argument keeps the data on the clipboard after the program exits.
            If withLabel Then
                rtfClip.SetData(DataFormats.Rtf, HTMLLinkString)
                rtfClip.SetData(DataFormats.Text, URLLinkString)
                Windows.Forms.Clipboard.SetDataObject(rtfClip, True)
            End If
        Catch ex
            ' With withLabel False, as in every Copy All item but the last, an error is swallowed,
            ' and whatever was appended before it stays in both strings.
            If withLabel Then Throw
        End Try
    End Sub
    ''' <summary>
    ''' Makes text safe to place in RTF by escaping the three characters that have meaning there,
    ''' and turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function EscapeRtf(ByVal text As String) As String
        If text Is Nothing Then Return String.Empty
        ' The backslash is replaced first so that the backslashes added for braces are not
        ' doubled. For example, a{b}\c becomes a\{b\}\\c.
        Return text.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}")
    End Function
    ''' <summary>
    ''' Builds one clipboard document from all rows by passing the same two strings to CopyUrl for
    ''' each row. With 3 rows, the calls use withLabel False, False and then True, so only the last
    ''' call writes the clipboard and shows the status text. An empty list leaves the clipboard as
    ''' it was.
    ''' </summary>
    Private Sub CopyAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyAllButton.Click
        Dim strcopybadly As Boolean
        Dim HTMLLinkString As String, URlLinkString As String
        Dim loopCount As Int32
        Dim strvalue As String
        Dim ex As Exception
        Try
            HTMLLinkString = String.Empty
            URlLinkString = String.Empty
            strcopybadly = False
            For loopCount = 0 To ScoopDetailList.Items.Count - 1
                strvalue = ScoopDetailList.Items(loopCount).Text
                ' Only the final index turns the flag on, so the header is written on the first
                ' call and the clipboard is written on the last.
                If loopCount = ScoopDetailList.Items.Count - 1 Then
                    strcopybadly = True
                End If
                CopyUrl(strvalue, strcopybadly, HTMLLinkString, URlLinkString)
                If strcopybadly Then HostForm.StatusLabel.Text = "Copied successfully"
            Next
        Catch ex
        End Try
    End Sub
    Private Sub StopAlertsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StopAlertsButton.Click
        Try
            HostForm.OnFlashTick(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds the host's browser tab back when the queue tabs have only one page and a post or login
    ''' address is set. It shows the post button only when the host browser reports ready, and
    ''' resets the handle view to a blank page.
    ''' </summary>
    Friend Sub RefreshBrowser()
        Try
            If HostForm.GetQueueModel.Tabs.TabPages.Count = 1 And (HostForm.GetExportService.PostUrlBox.Text <> String.Empty Or HostForm.GetExportService.LoginUrlBox.Text <> String.Empty) Then
                HostForm.GetQueueModel.Tabs.TabPages.Add(HostForm.GetQueueModel.BrowserTab)
            End If
            ' The button is hidden first, so it stays hidden whenever mIsReady returns False.
            PostCmsButton.Visible = False
            If HostForm.Browser.mIsReady() And Not PostCmsButton.Visible Then
                PostCmsButton.Visible = True
            End If
            ' The handle view is set to about:blank and then refreshed completely, which drops any
            ' page the view was showing.
            HostForm.GetQueueModel.HandleView.SetAddress("about:blank")
            HostForm.GetQueueModel.HandleView.Browser.Url = New Uri("about:blank")
            HostForm.GetQueueModel.HandleView.Browser.Update()
            HostForm.GetQueueModel.HandleView.Browser.Refresh(WebBrowserRefreshOption.Completely)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opens the post address in the handle view and waits for it to finish loading, for up to 40
    ''' seconds. It then fills the page's headline, body and link fields by element id, for one of
    ''' two CMS types. Every exit passes through the Finally block, which re-enables the button,
    ''' clears isnavigating and restores the cursor.
    ''' </summary>
    Private Sub PostCmsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PostCmsButton.Click
        Dim mainWindow As HtmlWindow, frameWindow As HtmlWindow
        Dim fieldElement As HtmlElement, buttonElement As HtmlElement
        Dim linkText As String
        Dim frameEx As Exception
        Dim cmsType As String
        Dim ex As Exception
        Try
            PostCmsButton.Enabled = False
            PostCmsButton.BackgroundImage = ImageResources.GetBitmapResource33()
            HostForm.Cursor = Cursors.WaitCursor
            ' While this is set, CaptureDesign_Enabled reports True to the rest of the form.
            isnavigating = True
            HostForm.GetQueueModel.Tabs.SelectedIndex = 1
            ' If the host browser is not ready, a message is shown and the method returns; the
            ' Finally block still undoes the button and cursor changes made above.
            If HostForm.Browser.mIsReady() Then
                HostForm.GetQueueModel.HandleView.Browser.Navigate(HostForm.GetExportService.PostUrlBox.Text)
                Application.DoEvents()
            Else
                HostForm.Archive.ShowMessageCore(StringTable.GetString(-1894311909), StringTable.GetString(-1894311810), MessageBar.MessageButtons.OkOnly, -1, -1, True)
                Exit Sub
            End If
            HostForm.Archive.ShowMessageNonBlocking(StringTable.GetString(-1894311870), StringTable.GetString(-1894311505), MessageBar.MessageButtons.OkOnly, -1, -1)
            Application.DoEvents()
            ' The post page is polled every 40 ms, with DoEvents, until it reports Complete.
            LastNavigationTime = Now
            While HostForm.GetQueueModel.HandleView.Browser.ReadyState <> WebBrowserReadyState.Complete
                Threading.Thread.Sleep(40)
                Application.DoEvents()
                ' After 40 seconds, roughly 1000 polls, a message naming the post address is shown
                ' and the method returns without touching the page.
                If LastNavigationTime.AddSeconds(40) < Now Then
                    HostForm.Archive.SendToBack()
                    HostForm.Archive.ShowMessageCore(StringTable.GetString(-1894311436), StringTable.GetString(-1894311446) & HostForm.GetExportService.PostUrlBox.Text, MessageBar.MessageButtons.OkOnly, -1, -1, True)
                    isnavigating = False
                    PostCmsButton.Enabled = True
                    PostCmsButton.BackgroundImage = ImageResources.GetBitmapResource32()
                    Exit Sub
                End If
            End While
            ' Fields are looked up in the loaded document's window. The CMS type text then picks
            ' which ids to fill; any other type fills nothing.
            mainWindow = HostForm.GetQueueModel.HandleView.Browser.Document.Window
            cmsType = HostForm.GetExportService.CmsTypeBox.Text
            ' For the first type, only frame documents are searched. Each frame has its own Try,
            ' so an exception in one frame is dropped and the loop goes on to the next frame.
            If cmsType = StringTable.GetString(-1894311481) Then
                For Each frameWindow In mainWindow.Frames
                    Try
                        ' In each frame, the button element's member is invoked before the fields
                        ' are filled.
                        buttonElement = frameWindow.Document.GetElementById(StringTable.GetString(-1894311625))
                        If buttonElement IsNot Nothing Then
                            buttonElement.InvokeMember(StringTable.GetString(-1894311672))
                        End If
                        fieldElement = frameWindow.Document.GetElementById(StringTable.GetString(-1894311556))
                        If fieldElement IsNot Nothing Then
                            ' Headline and body are copied with their leading whitespace trimmed,
                            ' and the link field gets slot 5 of the selected row's link.
                            fieldElement.InnerText = HeadlineTextBox.Text.TrimStart()
                        End If
                        fieldElement = frameWindow.Document.GetElementById(StringTable.GetString(-1894311569))
                        If fieldElement IsNot Nothing Then
                            fieldElement.InnerText = BodyTextBox.Text.TrimStart()
                        End If
                        fieldElement = frameWindow.Document.GetElementById(StringTable.GetString(-1894311597))
                        If fieldElement IsNot Nothing Then
                            SelectedLink = ScoopDetailList.SelectedItems(0).Text
                            HostForm.Session2.DataParser.Links.mGetlinkType(SelectedLink)
                            linkText = HostForm.Session2.DataParser.ScrappedText(5)
                            fieldElement.InnerText = linkText
                        End If
                    Catch frameEx
                    End Try
                Next
                Exit Sub
            End If
            ' The second type fills two link ids where the first type fills one. It searches every
            ' frame and then the main document as well.
            If cmsType = StringTable.GetString(-1894311245) Then
                For Each frameWindow In mainWindow.Frames
                    Try
                        buttonElement = frameWindow.Document.GetElementById(StringTable.GetString(-1894311625))
                        If buttonElement IsNot Nothing Then
                            buttonElement.InvokeMember(StringTable.GetString(-1894311672))
                        End If
                        fieldElement = frameWindow.Document.GetElementById(StringTable.GetString(-1894311556))
                        If fieldElement IsNot Nothing Then
                            fieldElement.InnerText = HeadlineTextBox.Text.TrimStart()
                        End If
                        fieldElement = frameWindow.Document.GetElementById(StringTable.GetString(-1894311569))
                        If fieldElement IsNot Nothing Then
                            fieldElement.InnerText = BodyTextBox.Text.TrimStart()
                        End If
                        fieldElement = frameWindow.Document.GetElementById(StringTable.GetString(-1894311261))
                        If fieldElement IsNot Nothing Then
                            SelectedLink = ScoopDetailList.SelectedItems(0).Text
                            HostForm.Session2.DataParser.Links.mGetlinkType(SelectedLink)
                            linkText = HostForm.Session2.DataParser.ScrappedText(5)
                            fieldElement.InnerText = linkText
                        End If
                        fieldElement = frameWindow.Document.GetElementById(StringTable.GetString(-1894311177))
                        If fieldElement IsNot Nothing Then
                            SelectedLink = ScoopDetailList.SelectedItems(0).Text
                            HostForm.Session2.DataParser.Links.mGetlinkType(SelectedLink)
                            linkText = HostForm.Session2.DataParser.ScrappedText(5)
                            fieldElement.InnerText = linkText
                        End If
                    Catch frameEx
                    End Try
                Next
                ' The main document is filled last, outside the per-frame Try, so an exception
                ' here goes to the outer Catch and leaves the remaining main-document fields
                ' empty.
                buttonElement = mainWindow.Document.GetElementById(StringTable.GetString(-1894311625))
                If buttonElement IsNot Nothing Then
                    buttonElement.InvokeMember(StringTable.GetString(-1894311672))
                End If
                fieldElement = mainWindow.Document.GetElementById(StringTable.GetString(-1894311556))
                If fieldElement IsNot Nothing Then
                    fieldElement.InnerText = HeadlineTextBox.Text.TrimStart()
                End If
                fieldElement = mainWindow.Document.GetElementById(StringTable.GetString(-1894311569))
                If fieldElement IsNot Nothing Then
                    fieldElement.InnerText = BodyTextBox.Text.TrimStart()
                End If
                fieldElement = mainWindow.Document.GetElementById(StringTable.GetString(-1894311261))
                If fieldElement IsNot Nothing Then
                    SelectedLink = ScoopDetailList.SelectedItems(0).Text
                    HostForm.Session2.DataParser.Links.mGetlinkType(SelectedLink)
                    linkText = HostForm.Session2.DataParser.ScrappedText(5)
                    fieldElement.InnerText = linkText
                End If
                fieldElement = mainWindow.Document.GetElementById(StringTable.GetString(-1894311177))
                If fieldElement IsNot Nothing Then
                    SelectedLink = ScoopDetailList.SelectedItems(0).Text
                    HostForm.Session2.DataParser.Links.mGetlinkType(SelectedLink)
                    linkText = HostForm.Session2.DataParser.ScrappedText(5)
                    fieldElement.InnerText = linkText
                End If
            End If
        Catch ex
        Finally
            ' The button is re-enabled, isnavigating is cleared, the message area is sent back and
            ' the cursor is restored on every exit, including the early returns.
            PostCmsButton.Enabled = True
            PostCmsButton.BackgroundImage = ImageResources.GetBitmapResource32()
            isnavigating = False
            HostForm.Archive.SendToBack()
            HostForm.Cursor = Cursors.Arrow
        End Try
    End Sub
    Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyButton.Click
        Try
            Dim RTFData As Windows.Forms.DataObject = New Windows.Forms.DataObject
            ' The label text goes on the clipboard as a minimal RTF document and as plain text.
            RTFData.SetData(DataFormats.Rtf, "{\rtf1\ansi " & EscapeRtf(LinkLabel.Text) & "}")
            RTFData.SetData(DataFormats.Text, LinkLabel.Text)
            Windows.Forms.Clipboard.SetDataObject(RTFData, True)
            HostForm.StatusLabel.Text = "Copied Successfully"
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CmsLoginButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmsLoginButton.Click
        Try
            ' With no login address set, a message is shown and the browser tab is not opened.
            If HostForm.GetExportService.LoginUrlBox.Text = String.Empty Then
                HostForm.Archive.ShowMessageCore(StringTable.GetString(-1894311382), "Login Page not defined in project settings", MessageBar.MessageButtons.OkOnly, -1, -1, True)
                Exit Sub
            End If
            HostForm.GetQueueModel.Tabs.SelectedTab = HostForm.GetQueueModel.BrowserTab
            Application.DoEvents()
            ' The host's BookmarkStore is saved before the handle view navigates to the login
            ' address. New Uri throws on an address that is not absolute, and the Catch then drops
            ' the navigation.
            HostForm.BookmarkStore.Save()
            HostForm.GetQueueModel.HandleView.SetAddress(HostForm.GetExportService.LoginUrlBox.Text)
            HostForm.GetQueueModel.HandleView.Browser.Url = New Uri(HostForm.GetExportService.LoginUrlBox.Text)
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CmsNavigateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmsNavigateButton.Click
        Try
            ' With no post address set, a message is shown and the browser tab is left alone.
            If HostForm.GetExportService.PostUrlBox.Text = String.Empty Then
                HostForm.Archive.ShowMessageCore(StringTable.GetString(-1894311382), StringTable.GetString(-1894311347), MessageBar.MessageButtons.OkOnly, -1, -1, True)
                Exit Sub
            End If
            HostForm.BookmarkStore.Save()
            HostForm.GetQueueModel.Tabs.SelectedTab = HostForm.GetQueueModel.BrowserTab
            Application.DoEvents()
            HostForm.GetQueueModel.HandleView.SetAddress(HostForm.GetExportService.PostUrlBox.Text)
            ' This mirrors the login button with the post address, except that BookmarkStore is
            ' saved before the tab is switched.
            HostForm.GetQueueModel.HandleView.Browser.Url = New Uri(HostForm.GetExportService.PostUrlBox.Text)
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        Try
            ' Nothing happens unless a queue is selected. The success message names that queue and
            ' the export file name from the host's save dialog.
            If HostForm.GetLoadHost.QueueList.SelectedItems.Count > 0 Then
                If HostForm.Session2.ExportList() Then
                    HostForm.Archive.ShowMessageCore(StringTable.GetString(-1894311030), StringTable.GetString(-1894310917) & HostForm.GetLoadHost.QueueList.SelectedItems(0).Text & StringTable.GetString(-1894310930) & HostForm.SaveDialogExcelExport.FileName, MessageBar.MessageButtons.OkOnly, -1, -1, True)
                Else
                    HostForm.Archive.ShowMessageCore(StringTable.GetString(-1894311030), StringTable.GetString(-1894310956), MessageBar.MessageButtons.OkOnly, -1, -1, True)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ImportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportButton.Click
        Try
            ' The import is handled entirely by Session2, and any error it raises is dropped here.
            HostForm.Session2.ImportList()

        Catch ex As Exception

        End Try
    End Sub
#Region "Other Names"

    ' The alert worker and the main form show the alert check on this panel's stop button and
    ' read its article list through these names.

    Friend ReadOnly Property ScanButton() As Button
        Get
            Return StopAlertsButton
        End Get
    End Property

    Friend ReadOnly Property ScanToolTip() As ToolTip
        Get
            Return HintTooltip
        End Get
    End Property

    Friend ReadOnly Property OptionsList() As HitTestFilteredListView
        Get
            Return ScoopDetailList
        End Get
    End Property

    Friend Function GetScanButton() As Button
        ' Returns the same button as ScanButton, so callers can reach it either way.
        Return StopAlertsButton
    End Function

    Friend Function GetToolTip() As ToolTip
        Return HintTooltip
    End Function


    ' The main form shows the body and link panels only when their option paths are set
    ' (FirstOptionPanel, SecondOptionPanel); the options load refreshes the CMS browser tab
    ' (RefreshBrowser); the CMS tabs leave the active view alone while a post is running
    ' (CaptureDesign_Enabled); the group panel empties the two spare text boxes.

    Friend ReadOnly Property FirstOptionPanel() As RoundedPanel
        Get
            Return DropShadowPanel1
        End Get
    End Property
    Friend ReadOnly Property SecondOptionPanel() As RoundedPanel
        Get
            Return DropShadowPanel2
        End Get
    End Property
    Friend ReadOnly Property CaptureDesign_Enabled() As Boolean
        Get
            ' Mirrors isnavigating, so it is True only while a CMS post is running.
            Return isnavigating
        End Get
    End Property
    Friend ReadOnly Property SearchBox() As RichTextBox
        Get
            Return ScratchTextBox
        End Get
    End Property
    Friend ReadOnly Property TopicSearchBox() As RichTextBox
        Get
            Return SecondTextBox
        End Get
    End Property

#End Region
End Class
