' Drives the main form's left results list: bulk selection, hover highlighting while the mouse
' moves, the reaction to selection changes, and owner drawing of each cell. Every method reads and
' writes state through the stored frmMain reference. A per-row state array,
' FilePanelState.ListedItemsContexts, links them: the selection and hover handlers set a state for
' a row index and invalidate that row, and HandleDrawSubItem later picks the row's background from
' that state. The flags IsListing, IsClicking and FilePanelState.IsShowing are raised around long
' or re-entrant work so that the other handlers return early meanwhile. Most methods swallow their
' exceptions, so a failure leaves the list partly updated rather than crashing the form.
Imports System.Drawing.Drawing2D
Imports System.Threading

Friend NotInheritable Class ResultsListController

    'Store a Reference to the form
    Private _mainForm As frmMain
    ''' <summary>
    ''' Holds boxed Integer row indexes of the left list. SelectAllItems fills it with every row it
    ''' selects, HandleMouseMove binary-searches it for the previously hovered row, and SaveHistory
    ''' replaces it with an empty list.
    ''' </summary>
    Private collItems As ArrayList
    ''' <summary>
    ''' True only while HandleItemSelectionChanged runs, so HandleMouseMove skips hover work that
    ''' would repaint rows mid-update.
    ''' </summary>
    Private IsClicking As Boolean = False
    ''' <summary>
    ''' Re-entrancy guard for SelectAllItems: a second call while the first is still pumping
    ''' messages through DoEvents returns at once.
    ''' </summary>
    Private IsListing As Boolean = False
    ''' <summary>
    ''' Time of the last selection change. It is compared with Now in ticks so that a burst of
    ''' changes with several rows selected does not reload item details each time.
    ''' </summary>
    Private mlastRefreshed As DateTime = Now
    Friend _suspended As Boolean = False

    Public Sub New(ByVal manipulateTheForm As frmMain)

        Try
            Me._mainForm = manipulateTheForm
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Selects every row of the left list while showing progress on both the form's bar and the
    ''' startup form. It does nothing when the form is checked, when a listing is already running,
    ''' or when the list is empty.
    ''' </summary>
    Friend Sub SelectAllItems()

        Dim oIndex As Integer

        Try

            If Me._mainForm.IsChecked Then
                Exit Sub
            End If

            If IsListing Then Exit Sub

            If Me._mainForm.LeftListView.Items.Count = 0 Then Exit Sub

            IsListing = True
            ' While FilePanelState.IsListing is true, HandleItemSelectionChanged only records each
            ' newly selected row in PendingItems, so the loop below does not load details once per
            ' row.
            Me._mainForm.FilePanelState.IsListing = True

            Me._mainForm.Browser.DisableMainUi()
            Me._mainForm.Browser.EnableHighlightMode()
            Me._mainForm.ScanWorker.SetShowingItem(False)

            Me._mainForm.StatusLabel.Text = String.Format(AppSettings.ResourceText60, Me._mainForm.LeftListView.Items.Count)
            Me._mainForm.ProgressBar1.Value = 0
            Me._mainForm.ProgressBar1.Maximum = Me._mainForm.LeftListView.Items.Count
            Me._mainForm.ProgressBar1.Visible = True
            ' The maximum is one above the row count, so the guarded increment inside the loop can
            ' reach the row count without going out of range.
            Me._mainForm.StartupFormValue.mySTSTProgressBar.Maximum = Me._mainForm.LeftListView.Items.Count + 1
            Me._mainForm.StartupFormValue.mySTSTProgressBar.Value = 0
            Me._mainForm.StartupFormValue.thisShouldBe = String.Empty

            Me._mainForm.StartupFormValue.startProgress()

            collItems = New ArrayList

            ' The current item record is cleared only when its field 1 equals subitem 1 of the row
            ' picked in the right list; otherwise it is kept.
            If Me._mainForm.Session2.CurrentItems.GetCount() > 0 Then
                If Me._mainForm.Session2.CurrentItems.GetField(1) = Me._mainForm.RightListView.Items(Me._mainForm._listState.SelectedLinkIndex).SubItems(1).Text Then
                    Me._mainForm.Session2.CurrentItems.Owner.Clear(False)
                End If
            End If

            Me._mainForm.CountLabel2.Text = String.Format(AppSettings.ResourceText57, Me._mainForm.LeftListView.Items.Count.ToString())
            ' Lets the count label repaint before the long loop starts.
            Application.DoEvents()

            Me._mainForm.FilePanelState.RefreshList()

            ' Emptied before selecting so that PendingItems ends up holding exactly the rows
            ' selected by the loop below.
            Me._mainForm.PendingItems.Clear()

            ' Each row is selected, marked Selected in the state array used by the drawing
            ' handler, and recorded in collItems. If the startup form reports a load timeout the
            ' loop stops early, and the later rows stay unselected and out of collItems.
            For oIndex = 0 To Me._mainForm.LeftListView.Items.Count - 1
                Me._mainForm.LeftListView.Items(oIndex).Selected = True
                Me._mainForm.FilePanelState.ListedItemsContexts(oIndex) = AppSettings.ItemState.Selected
                collItems.Add(oIndex)
                Me._mainForm.ProgressBar1.Value += 1
                ' numOfTimes still holds the count from the previous pass, because it is updated
                ' only after the label. With 40 rows, the third pass shows 2 done out of 40 and
                ' then sets numOfTimes to 3.
                If Me._mainForm.StartupFormValue.numOfTimes > 0 Then
                    Me._mainForm.StartupFormValue.myLBL.Text = String.Format(AppSettings.ResourceText35, Me._mainForm.StartupFormValue.numOfTimes.ToString(My.Resources.n_Code), Me._mainForm.LeftListView.Items.Count.ToString(My.Resources.n_Code))
                Else
                    Me._mainForm.StartupFormValue.myLBL.Text = String.Format(AppSettings.ResourceText35, 0, Me._mainForm.LeftListView.Items.Count.ToString(My.Resources.n_Code))
                End If
                Me._mainForm.StartupFormValue.numOfTimes = oIndex + 1
                If Me._mainForm.StartupFormValue.mySTSTProgressBar.Value < Me._mainForm.StartupFormValue.mySTSTProgressBar.Maximum Then Me._mainForm.StartupFormValue.mySTSTProgressBar.Value += 1
                Me._mainForm.StartupFormValue.doProgress()
                If Me._mainForm.StartupFormValue.loadTimeout Then Exit For
            Next

            ' Uses the selected count rather than the row count, so after an early timeout exit it
            ' shows how many rows were actually selected.
            Me._mainForm.CountLabel2.Text = String.Format(AppSettings.ResourceText57, Me._mainForm.LeftListView.SelectedItems.Count)
            Me._mainForm.FilePanelState.IsListing = False
            Me._mainForm.StartupFormValue.Visible = False

            Me._mainForm.LeftListView.Invalidate()

            Me._mainForm.Browser.EnableMainUi()

            ' FilePanelState.IsListing is already false here, so any selection event raised by
            ' this line goes through the full path of HandleItemSelectionChanged instead of only
            ' being recorded.
            Me._mainForm.LeftListView.Items(0).Selected = True
            IsListing = False

            Me._mainForm.StatusLabel.Text = String.Format(AppSettings.ResourceText57, Me._mainForm.LeftListView.Items.Count.ToString())

        Catch ex As Exception

            ' Both listing flags are cleared, the progress form is hidden and the main UI is
            ' enabled again, wherever the exception was thrown.
            IsListing = False
            Me._mainForm.FilePanelState.IsListing = False
            Me._mainForm.StartupFormValue.Visible = False
            Me._mainForm.Browser.EnableMainUi()
        End Try
    End Sub

    ''' <summary>
    ''' Tracks the mouse over the left list and updates hover states and preview selection. It
    ''' returns at once while the panel is showing, previewing or paused, while a click is being
    ''' handled, or while the form is checked.
    ''' </summary>
    Friend Sub HandleMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

        Try

            If Me._mainForm.FilePanelState.IsShowing Or Me._mainForm.IsEnabled Or Me._mainForm.IsPaused Or Me._mainForm.FilePanelState.IsPreviewing Then Return

            If IsClicking Then Return
            If Me._mainForm.IsChecked Then Return

            Me._mainForm.FilePanelState.IsPreviewing = False

            ' On the first move LastMousePosition is Nothing, so only the position is stored at
            ' the end. An identical position also only stores it again.
            If Not Me._mainForm.FilePanelState.LastMousePosition Is Nothing Then
                If Me._mainForm.FilePanelState.LastMousePosition.X = e.X And Me._mainForm.FilePanelState.LastMousePosition.Y = e.Y Then

                Else

                    ' A jump of more than one pixel on either axis only records the new position.
                    ' Hover work runs on a move of at most one pixel: from (10,10), a move to
                    ' (13,10) just records the position, while (11,10) goes on to the hit test.
                    If Math.Abs(Me._mainForm.FilePanelState.LastMousePosition.X - e.X) > 1 Or Math.Abs(Me._mainForm.FilePanelState.LastMousePosition.Y - e.Y) > 1 Then

                        Me._mainForm.FilePanelState.LastMousePosition = e

                        Exit Sub
                    End If

                    Dim itmTmp As ListViewItem = Nothing
                    Try
                        ' When the form reports a sorted state no hit test is made, itmTmp stays
                        ' Nothing and the hover work below is skipped.
                        If Not Me._mainForm.IsSorted Then
                            itmTmp = Me._mainForm.LeftListView.GetItemAt(e.X, e.Y)
                        End If
                    Catch tex As Exception
                        ' If the hit test throws, the current link index is reset and the selected
                        ' right-list row is deselected and selected again, which raises that
                        ' list's selection events afresh.
                        Me._mainForm._listState.CurrentLinkIndex = -1
                        Me._mainForm.RightListView.Items(Me._mainForm._listState.SelectedLinkIndex).Selected = False
                        Me._mainForm.RightListView.Items(Me._mainForm._listState.SelectedLinkIndex).Selected = True
                        Exit Sub
                    End Try

                    If Not itmTmp Is Nothing Then

                        ' Hovering the same row as the last handled move exits here, before the
                        ' position is stored at the end of the method.
                        If Not Me._mainForm.FilePanelState.MouseDownPrev Is Nothing AndAlso itmTmp.Bounds = Me._mainForm.FilePanelState.MouseDownPrev.Bounds Then
                            Exit Sub
                        End If

                        If Me._mainForm.FilePanelState.mnuShowPreview.Checked = True And Me._mainForm.FilePanelState.Waiter = False Then

                            ' The preview trackbar value is scaled by 10,000 ticks, which is one
                            ' millisecond. With a value of 300, a row is handled only once 300 ms
                            ' have passed since the last preview refresh.
                            If Now.Ticks < Me._mainForm.FilePanelState.LastRefreshTicks + 10000 * Me._mainForm.DownloadQueueValue.trkPreviewWait.Value Then
                                Exit Sub
                            Else

                                ' LastSelected is a running list of row indexes hovered in preview
                                ' mode. Each listed row not yet marked wasSelected is marked and
                                ' repainted, so rows passed over keep a trail highlight.
                                If Me._mainForm.FilePanelState.LastSelected IsNot Nothing Then

                                    If itmTmp.Selected = False Then
                                        Me._mainForm.FilePanelState.LastSelected.Add(CInt(itmTmp.Index))
                                    End If

                                    For cnt As Integer = 0 To Me._mainForm.FilePanelState.LastSelected.Count - 1

                                        Dim lSelIndx As Integer = CInt(Me._mainForm.FilePanelState.LastSelected(cnt))
                                        If Me._mainForm.FilePanelState.ListedItemsContexts.Count > 0 And lSelIndx > -1 And lSelIndx < Me._mainForm.FilePanelState.ListedItemsContexts.Count Then

                                            If Not Me._mainForm.FilePanelState.ListedItemsContexts(lSelIndx) = AppSettings.ItemState.wasSelected Then
                                                Me._mainForm.FilePanelState.ListedItemsContexts(lSelIndx) = AppSettings.ItemState.wasSelected
                                                Dim lsti As ListViewItem = Nothing
                                                ' An index past the end of the list falls back to
                                                ' the first row's bounds, so some row is still
                                                ' repainted.
                                                If lSelIndx < Me._mainForm.LeftListView.Items.Count Then
                                                    lsti = Me._mainForm.LeftListView.Items(lSelIndx)
                                                ElseIf Me._mainForm.LeftListView.Items.Count > 0 Then
                                                    lsti = Me._mainForm.LeftListView.Items(0)
                                                End If
                                                Me._mainForm.LeftListView.Invalidate(lsti.GetBounds(ItemBoundsPortion.Entire), False)

                                            End If
                                        End If

                                    Next

                                    ' Caps the trail: once it holds more than ten indexes the
                                    ' three oldest are dropped, so eleven entries become eight.
                                    If Me._mainForm.FilePanelState.LastSelected.Count > 10 Then
                                        Me._mainForm.FilePanelState.LastSelected.RemoveRange(0, 3)
                                    End If

                                Else

                                    Me._mainForm.FilePanelState.LastSelected = New ArrayList()

                                    If itmTmp.Selected = False Then
                                        Me._mainForm.FilePanelState.LastSelected.Add(CInt(itmTmp.Index))
                                    End If

                                End If

                            End If

                        End If

                        ' Without preview, or while Waiter is set, hovering only changes highlight
                        ' states. Otherwise the preview list is refreshed and the hovered row is
                        ' selected.
                        If Me._mainForm.FilePanelState.mnuShowPreview.Checked = False Or Me._mainForm.FilePanelState.Waiter = True Then

                            ' collItems can be Nothing before the first SelectAllItems or
                            ' SaveHistory call. It is created here, and the highlight logic starts
                            ' on the next move.
                            If Me.collItems Is Nothing Then
                                Me.collItems = New ArrayList
                            Else

                                If Not Me._mainForm.FilePanelState.MouseDownPrev Is Nothing Then
                                    ' BinarySearch needs a sorted list, so the list is sorted
                                    ' before every lookup; it holds boxed Integer row indexes, and
                                    ' the key is the previous row's Integer index to match.
                                    Me.collItems.Sort()

                                    ' When the previously hovered row was one of the rows selected
                                    ' by SelectAllItems, an unselected hovered row is only marked
                                    ' wasSelected.
                                    If Me.collItems.BinarySearch(Me._mainForm.FilePanelState.MouseDownPrev.Index) >= 0 Then

                                        If Not itmTmp.Selected = True Then
                                            Me._mainForm.FilePanelState.ListedItemsContexts(itmTmp.Index) = AppSettings.ItemState.wasSelected
                                            Me._mainForm.LeftListView.Invalidate(itmTmp.GetBounds(ItemBoundsPortion.Entire), False)
                                        End If

                                    Else

                                        ' Otherwise an unselected hovered row ends in selNoHover
                                        ' after passing through wasSelected, and the previous
                                        ' row's area is repainted.
                                        If Not itmTmp.Selected = True Then
                                            Me._mainForm.FilePanelState.ListedItemsContexts(itmTmp.Index) = AppSettings.ItemState.wasSelected
                                            Me._mainForm.LeftListView.Invalidate(Me._mainForm.FilePanelState.MouseDownPrev.GetBounds(ItemBoundsPortion.Entire), False)

                                            Me._mainForm.FilePanelState.ListedItemsContexts(itmTmp.Index) = AppSettings.ItemState.selNoHover
                                            Me._mainForm.LeftListView.Invalidate(itmTmp.GetBounds(ItemBoundsPortion.Entire), False)
                                        End If

                                        Dim i2 As Integer = 0
                                        ' An unselected previous row goes back to the Initial
                                        ' state, so only the current row keeps the hover look.
                                        If Me._mainForm.FilePanelState.MouseDownPrev IsNot Nothing AndAlso Not Me._mainForm.FilePanelState.MouseDownPrev.Selected Then
                                            i2 = 1
                                        Else
                                            i2 = 0
                                        End If
                                        If (i2 And Me._mainForm.FilePanelState.MouseDownPrev.Index >= 0) Then
                                            Me._mainForm.FilePanelState.ListedItemsContexts(Me._mainForm.FilePanelState.MouseDownPrev.Index) = AppSettings.ItemState.Initial
                                            Me._mainForm.LeftListView.Invalidate(Me._mainForm.FilePanelState.MouseDownPrev.GetBounds(ItemBoundsPortion.Entire), False)
                                        End If

                                    End If
                                End If

                            End If

                        Else

                            ' IsShowing is raised around RefreshList, so nested mouse-move events
                            ' pumped meanwhile return at the guard at the top of this method.
                            Me._mainForm.FilePanelState.IsShowing = True
                            Me._mainForm.FilePanelState.RefreshList()
                            Me._mainForm.FilePanelState.IsShowing = False

                            ' This path is reached only after the preview wait check above has
                            ' passed. The hovered row is then selected, and the refresh time is
                            ' stored for the next wait check.
                            If Me._mainForm.FilePanelState.Waiter = False Then
                                Application.DoEvents()
                                itmTmp.Selected = True
                            End If

                            Me._mainForm.FilePanelState.LastRefreshTicks = Now.Ticks

                        End If

                        ' Remembers the row just handled. The next move compares against it, and
                        ' the highlight logic resets its state.
                        Me._mainForm.FilePanelState.MouseDownPrev = itmTmp

                    End If
                End If
            End If

            Me._mainForm.FilePanelState.LastMousePosition = e

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Resets the hover bookkeeping: collItems is emptied, so no row counts as bulk-selected any
    ''' more, and Waiter is cleared. In preview mode it also puts the same image and text on the
    ''' start buttons of the image, page and link scanners.
    ''' </summary>
    Friend Sub SaveHistory()

        Try

            collItems = New ArrayList
            Me._mainForm.FilePanelState.Waiter = False

            If Me._mainForm.FilePanelState.mnuShowPreview.Checked = True Then

                MainWindowHelper.ApplyButtonImage(Me._mainForm.ImageScannerValue.StartButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                MainWindowHelper.ApplyButtonImage(Me._mainForm.PageScannerValue.StartButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                MainWindowHelper.ApplyButtonImage(Me._mainForm.LinkScannerValue.StartButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)

            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reacts to a row of the left list being selected or deselected. It records the row in
    ''' PendingItems and updates its highlight state, and when not throttled it loads the record
    ''' named by the row's subitem 6 and publishes it as the current item.
    ''' </summary>
    Friend Sub HandleItemSelectionChanged(ByVal e As ListViewItemSelectionChangedEventArgs)

        Try

            ' During SelectAllItems only the row index and its subitem 6 text are recorded, and
            ' only when that text is not already a stored value.
            If Me._mainForm.FilePanelState.IsListing Then

                If e.Item.Selected AndAlso Me._mainForm.PendingItems.ContainsValue(e.Item.SubItems(6).Text) = False Then
                    Me._mainForm.PendingItems.Add(e.ItemIndex, e.Item.SubItems(6).Text)
                End If

                Exit Sub

            End If

            Me._mainForm.TextGroupState.txtH1.Text = String.Empty
            Me._mainForm.TextGroupState.txtH2.Text = String.Empty
            Me._mainForm.TextGroupState.txtWordCount.Text = String.Empty
            Me._mainForm.TextGroupState.txtKeyword.Text = String.Empty

            ' Blocks HandleMouseMove until this handler finishes, including while the DoEvents
            ' calls below pump messages. The Catch at the end also clears it.
            Me.IsClicking = True

            Me._mainForm.ResultsGrid.Sort()
            Application.DoEvents()

            ' Deselection: the row leaves PendingItems and goes back to the Initial state, and
            ' search controls stay disabled unless rows are still selected when the method ends.
            If e.Item.Selected = False Then

                If Me._mainForm.PendingItems.Contains(e.ItemIndex) Then
                    Me._mainForm.PendingItems.Remove(e.ItemIndex)
                End If

                Me._mainForm.Browser.SetSearchControlsEnabled(False)

                If Me._mainForm.FilePanelState.ListedItemsContexts.Count > e.ItemIndex Then
                    Me._mainForm.FilePanelState.ListedItemsContexts(e.ItemIndex) = AppSettings.ItemState.Initial
                    Me._mainForm.LeftListView.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)

                    Application.DoEvents()

                    Dim doGetDetails As Boolean = False
                    ' Details are reloaded after a deselection only when the form is modified or
                    ' enabled and between 1 and 49 rows remain selected.
                    If Me._mainForm.IsModified = True Or Me._mainForm.IsEnabled = True Then
                        If Me._mainForm.LeftListView.SelectedItems.Count > 0 And Me._mainForm.LeftListView.SelectedItems.Count < 50 Then
                            doGetDetails = True
                        End If
                    End If


                    ' The throttle: when fewer than 16640380 ticks have passed since the previous
                    ' change and more than one row is selected, details are not reloaded.
                    ' mlastRefreshed is updated either way, so a steady burst keeps suppressing
                    ' reloads.
                    If Now.Ticks - Me.mlastRefreshed.Ticks < 16640380 AndAlso Me._mainForm.LeftListView.SelectedItems.Count > 1 Then
                        doGetDetails = False
                    End If

                    Me.mlastRefreshed = Now

                    If doGetDetails Then

                        ' The address, host text, CurrentlySelectedItemIndex and the record loaded
                        ' all follow the last row still selected.
                        Dim sItem As String = Me._mainForm.Session2.GetAddress(Me._mainForm.LeftListView.SelectedItems(Me._mainForm.LeftListView.SelectedItems.Count - 1).SubItems(6).Text)

                        Dim prevIn As Integer = -1

                        ' The record ID is parsed with CInt from subitem 6, so a row whose subitem
                        ' 6 is not numeric throws and ends in the Catch below.
                        Me._mainForm.Session2.ItemDetails.LoadRecord(CInt(Me._mainForm.LeftListView.SelectedItems(Me._mainForm.LeftListView.SelectedItems.Count - 1).SubItems(6).Text))

                        Me._mainForm.ScanWorker.CurrentItemText = sItem & ":" & Me._mainForm.Session2.GetHost(Me._mainForm.LeftListView.SelectedItems(Me._mainForm.LeftListView.SelectedItems.Count - 1).SubItems(6).Text)
                        Me._mainForm.FilePanelState.CurrentlySelectedItemIndex = Me._mainForm.LeftListView.SelectedItems(Me._mainForm.LeftListView.SelectedItems.Count - 1).Index

                    End If
                End If

            Else
                ' Selection: PendingItems is keyed by row index and stores the record ID as an
                ' Integer. A non-numeric subitem 6 fails the CInt, which resets the link index,
                ' reselects the right-list row and leaves the handler early.
                If Not Me._mainForm.PendingItems.Contains(e.ItemIndex) Then

                    Try
                        Me._mainForm.PendingItems.Add(e.ItemIndex, CInt(e.Item.SubItems(6).Text))

                    Catch ex As Exception
                        Me._mainForm._listState.CurrentLinkIndex = -1
                        Me._mainForm.RightListView.Items(Me._mainForm._listState.SelectedLinkIndex).Selected = True
                        Me.IsClicking = False
                        Exit Sub
                    End Try

                End If

                ' Unlike the deselection path, a newly selected row always loads details unless
                ' the throttle applies or the form is checked.
                Dim doGetDetails As Boolean = True

                If Now.Ticks - Me.mlastRefreshed.Ticks < 16640380 AndAlso Me._mainForm.LeftListView.SelectedItems.Count > 1 Then
                    doGetDetails = False
                End If

                Me.mlastRefreshed = Now

                If doGetDetails Then

                    If Me._mainForm.IsChecked = False Then

                        If e.ItemIndex >= 0 And e.ItemIndex < Me._mainForm.FilePanelState.ListedItemsContexts.Count Then
                            Me._mainForm.FilePanelState.ListedItemsContexts(e.ItemIndex) = AppSettings.ItemState.Selected
                            Me._mainForm.LeftListView.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)

                            Application.DoEvents()
                        End If

                        Me._mainForm.Session2.ItemDetails.LoadRecord(CInt(e.Item.SubItems(6).Text))

                        ' SelectedRow and NextStep are written and read with Thread.VolatileWrite
                        ' and VolatileRead, so another thread reading these fields sees the new
                        ' values. SelectedRow is reset to -1 first, and NextStep then receives the
                        ' new record ID.
                        Thread.VolatileWrite(Me._mainForm.SelectedRow, -1)

                        Dim prevIn As Integer = -1

                        ' SetShowingItem(True) is called only when NextStep already held an ID,
                        ' that is, when an earlier item was handed over and not reset to -1.
                        If Thread.VolatileRead(Me._mainForm.NextStep) <> -1 Then
                            Me._mainForm.ScanWorker.SetShowingItem(True)
                        End If

                        Thread.VolatileWrite(Me._mainForm.NextStep, CInt(e.Item.SubItems(6).Text))

                        Me._mainForm.FilePanelState.CurrentlySelectedItemIndex = e.ItemIndex

                        ' Host text comes from field 6 of the record just loaded, so LoadRecord
                        ' must run before this line.
                        Dim sItem As String = Me._mainForm.Session2.GetAddress(CStr(CInt(e.Item.SubItems(6).Text))) _
                                                & ":" & Me._mainForm.Session2.GetHost(Me._mainForm.Session2.ItemDetails.GetField(6))

                        Me._mainForm.ScanWorker.CurrentItemText = sItem

                    End If
                Else

                    ' A throttled selection still gets its Selected highlight, so drawing stays in
                    ' step even though no details are loaded.
                    If e.ItemIndex >= 0 And e.ItemIndex < Me._mainForm.FilePanelState.ListedItemsContexts.Count Then
                        Me._mainForm.FilePanelState.ListedItemsContexts(e.ItemIndex) = AppSettings.ItemState.Selected
                        Me._mainForm.LeftListView.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)

                        Application.DoEvents()
                    End If
                End If
            End If

            Me._mainForm.Browser.UpdateItemCountLabel()

            Me.IsClicking = False

            ' In modified mode, a selection event that finds no rows selected reselects its own
            ' row, so the list is never left empty after a select.
            If Me._mainForm.IsModified And e.IsSelected = True Then
                If Me._mainForm.LeftListView.SelectedItems.Count = 0 Then

                    e.Item.Selected = True

                End If
            End If

            If Me._mainForm.LeftListView.SelectedItems.Count > 0 Then

                Me._mainForm.Browser.SetSearchControlsEnabled(True)

            End If


        Catch
            Me.IsClicking = False
        End Try

    End Sub

    ''' <summary>
    ''' Owner-draws one cell of the left list. It first paints a row background chosen from the
    ''' row's state in ListedItemsContexts, then a status background and colored text when the row
    ''' matches the current item, and otherwise the default text for columns 0 to 4. Each brush is
    ''' disposed in a Finally, so a failed fill does not leak it.
    ''' </summary>
    Friend Sub HandleDrawSubItem(ByVal e As DrawListViewSubItemEventArgs)

        Dim LinearGradientBrushB As LinearGradientBrush

        Try


            LinearGradientBrushB = Nothing

            Dim intOffSetX As Integer = 4


            If Me._mainForm.FilePanelState.ListedItemsContexts Is Nothing Then
                Return
            End If

            ' The state array can be shorter than the list. Rows beyond it get no state
            ' background, but their text is still drawn below.
            If Me._mainForm.FilePanelState.ListedItemsContexts.Count > e.ItemIndex And e.ItemIndex < Me._mainForm.LeftListView.Items.Count Then

                If Me._mainForm.FilePanelState.ListedItemsContexts(e.ItemIndex) = AppSettings.ItemState.Selected Then

                    LinearGradientBrushB = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, LinearGradientMode.Vertical)
                    Try
                        e.Graphics.FillRectangle(LinearGradientBrushB, e.Bounds)
                    Catch sex As Exception
                    Finally
                        LinearGradientBrushB.Dispose()
                        LinearGradientBrushB = Nothing
                    End Try

                ElseIf Me._mainForm.FilePanelState.ListedItemsContexts(e.ItemIndex) = AppSettings.ItemState.selNoHover Then

                    If Me._mainForm.FilePanelState.mnuShowPreview.Checked = True Then
                        LinearGradientBrushB = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, LinearGradientMode.Vertical)
                    Else
                        LinearGradientBrushB = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, LinearGradientMode.Vertical)
                    End If

                    Try
                        e.Graphics.FillRectangle(LinearGradientBrushB, e.Bounds)
                    Catch sex As Exception
                    Finally
                        LinearGradientBrushB.Dispose()
                        LinearGradientBrushB = Nothing
                    End Try

                ElseIf e.Item.GetBounds(ItemBoundsPortion.Entire).Y > 0 Then

                    LinearGradientBrushB = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, LinearGradientMode.Vertical)
                    Try
                        e.Graphics.FillRectangle(LinearGradientBrushB, e.Bounds)
                    Catch sex As Exception
                    Finally
                        LinearGradientBrushB.Dispose()
                        LinearGradientBrushB = Nothing
                    End Try

                End If

            End If


            Dim DrawRect As Boolean = True
            Dim textRect As Rectangle = e.Bounds
            textRect.X += intOffSetX

            ' Each call rewinds CurrentItems to record 0 and searches it for this row's subitem 6
            ' text, so the lookup runs once per cell drawn.
            If Me._mainForm.Session2.CurrentItems.GetCount() > 0 Then

                Me._mainForm.Session2.CurrentItems.LoadRecord(0)
                Me._mainForm.Session2.CurrentItems.Finder.Reset()

                If Me._mainForm.Session2.CurrentItems.Finder.FindFirst(e.Item.SubItems(6).Text) Then

                    Dim isMatch As Boolean = True
                    ' In the by-date view a match also needs the first ten characters of field 5
                    ' to equal subitem 7. A record found under the same ID but with a different
                    ' date is drawn as an ordinary row.
                    If Me._mainForm.PreviousView = AppSettings.ViewMode.ByDate AndAlso Me._mainForm.Session2.CurrentItems.GetField(5).Substring(0, 10) <> e.Item.SubItems(7).Text Then
                        isMatch = False
                    End If

                    If isMatch Then
                        DrawRect = False


                        ' A matched row gets a background by result state: the control-face
                        ' gradient for Visited, and for Broken or TimedOut a caution gradient that
                        ' uses other colors when the row is selected. Other states keep the
                        ' background painted above.
                        If Me._mainForm.ResultState = ViewMode.Visited Then
                            LinearGradientBrushB = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, LinearGradientMode.Vertical)
                            Try
                                e.Graphics.FillRectangle(LinearGradientBrushB, e.Bounds)
                            Catch sex As Exception
                            Finally
                                LinearGradientBrushB.Dispose()
                                LinearGradientBrushB = Nothing
                            End Try

                        ElseIf Me._mainForm.ResultState = ViewMode.Broken Or Me._mainForm.ResultState = ViewMode.TimedOut Then

                            If Not e.Item.Selected Then
                                LinearGradientBrushB = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorPaleYellow, AppSettings.ColorCautionBack, LinearGradientMode.Vertical)
                            Else
                                LinearGradientBrushB = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorNoticeBack, AppSettings.ColorWarningBack, LinearGradientMode.Vertical)
                            End If
                            Try
                                e.Graphics.FillRectangle(LinearGradientBrushB, e.Bounds)
                            Catch sex As Exception
                            Finally
                                LinearGradientBrushB.Dispose()
                                LinearGradientBrushB = Nothing
                            End Try
                        End If

                        ' For a matched row only column 1 is drawn here. Every other column sets
                        ' DrawRect back to True and is drawn by the normal path below, over the
                        ' status background.
                        If e.ColumnIndex = 1 Then

                            Dim dt As Date
                            Dim IsDateTime As Boolean = Date.TryParse(e.SubItem.Text, dt)

                            Dim txtColor As Color = Color.Black

                            Try

                                Me._mainForm.Session2.ItemDetails.LoadRecord(CInt(e.Item.SubItems(6).Text))

                                ' Each comparison is evaluated as (a = b) = False, so the text
                                ' turns red when field 0 differs from field 1 or field 2 differs
                                ' from field 3. A failed load or parse keeps it black.
                                If Me._mainForm.Session2.ItemDetails.GetField(0) = Me._mainForm.Session2.ItemDetails.GetField(1) = False Or _
                                        Me._mainForm.Session2.ItemDetails.GetField(2) = Me._mainForm.Session2.ItemDetails.GetField(3) = False Then

                                    txtColor = Color.Red

                                End If


                            Catch ex As Exception

                            End Try
                            ' Text that parses as a date is shown as yyyy-MM-dd, and anything else
                            ' is drawn as it stands.
                            If IsDateTime = False Then

                                Using textBrush As New SolidBrush(txtColor)
                                    e.Graphics.DrawString(e.SubItem.Text, e.Item.Font, textBrush, CType(textRect, RectangleF))
                                End Using

                            Else

                                Using textBrush As New SolidBrush(txtColor)
                                    e.Graphics.DrawString(CDate(e.SubItem.Text).ToString("yyyy-MM-dd"), e.Item.Font, textBrush, CType(textRect, RectangleF))
                                End Using

                            End If
                        Else

                            DrawRect = True

                        End If
                    End If
                End If

            End If


            If DrawRect = True Then

                If e.ColumnIndex = 0 Then

                    Dim txtColor As Color = Color.Black

                    Try

                        Me._mainForm.Session2.ItemDetails.LoadRecord(CInt(e.Item.SubItems(6).Text))

                        If Me._mainForm.Session2.ItemDetails.GetField(0) = Me._mainForm.Session2.ItemDetails.GetField(1) = False Or _
                                Me._mainForm.Session2.ItemDetails.GetField(2) = Me._mainForm.Session2.ItemDetails.GetField(3) = False Then

                            txtColor = Color.Red

                        End If

                    Catch ex As Exception

                    End Try

                    Dim cont As String = e.Item.Text

                    ' On result tab 5, column 0 is followed by a colon and the names of the error
                    ' details that match the record's field 8, in the order given by each detail's
                    ' numeric field 3.
                    If Me._mainForm.ResultTabs.SelectedIndex = 5 Then

                        Dim uri As String = e.Item.SubItems(6).Text

                        Me._mainForm.Session2.ItemDetails.LoadRecord(CInt(uri))

                        Dim uriType As String = Me._mainForm.Session2.ItemDetails.GetField(8)

                        Dim hCol As New Hashtable

                        cont = cont & ": "

                        If Me._mainForm.FilePanelState.ErrorFilterCount > 0 Then

                            ' VB array bounds are inclusive, so this holds ErrorFilterCount + 1
                            ' slots. The parsed field 3 is used as the slot index, and a detail
                            ' whose field 0 or field 3 is empty is skipped.
                            Dim getsItem() As String = New String(Me._mainForm.FilePanelState.ErrorFilterCount) {}
                            Me._mainForm.Session2.ErrorDetails.Finder.Reset()
                            While Me._mainForm.Session2.ErrorDetails.Finder.FindNext(uriType)
                                If Not (Me._mainForm.Session2.ErrorDetails.GetField(0) = String.Empty) And (Not (Me._mainForm.Session2.ErrorDetails.GetField(3) = String.Empty)) Then
                                    getsItem(CInt(Me._mainForm.Session2.ErrorDetails.GetField(3))) = Me._mainForm.Session2.ErrorDetails.GetField(0)
                                End If
                            End While

                            For cnt As Integer = 0 To getsItem.Length - 1
                                ' Unfilled slots are Nothing, which VB string comparison treats as
                                ' equal to String.Empty, so they are skipped. Each name is
                                ' capitalized only at its first letter: BROKEN becomes Broken.
                                If getsItem(cnt) <> String.Empty Then
                                    Dim tWrd As String = getsItem(cnt).ToString.Substring(0, 1).ToUpper & getsItem(cnt).ToString.Substring(1, getsItem(cnt).ToString.Length - 1).ToLower
                                    cont = cont & tWrd & ", "
                                End If
                            Next

                        End If

                        ' Drops the last two characters, which is the trailing comma and space.
                        ' With no names found it drops the colon and space instead, so the cell
                        ' shows the bare item text.
                        cont = cont.Substring(0, cont.Length - 2)

                    End If

                    Using textBrush As New SolidBrush(txtColor)
                        e.Graphics.DrawString(cont, e.Item.Font, textBrush, CType(textRect, RectangleF))
                    End Using

                ElseIf e.ColumnIndex = 1 Then

                    Dim dt As Date
                    Dim IsDateTime As Boolean = Date.TryParse(e.SubItem.Text, dt)

                    If IsDateTime = False Then

                        Using textBrush As New SolidBrush(e.Item.ForeColor)
                            e.Graphics.DrawString(e.SubItem.Text, e.Item.Font, textBrush, CType(textRect, RectangleF))
                        End Using

                    Else

                        Using textBrush As New SolidBrush(e.Item.ForeColor)
                            e.Graphics.DrawString(CDate(e.SubItem.Text).ToString("yyyy-MM-dd"), e.Item.Font, textBrush, CType(textRect, RectangleF))
                        End Using

                    End If
                ElseIf e.ColumnIndex = 2 Then

                    If Not e.SubItem.Text = String.Empty Then

                        ' Sizes below 1,000,000 are divided by 1000 and given the k suffix; larger
                        ' ones are divided by 1,000,000 with one decimal and the m suffix, so
                        ' 2,500,000 becomes 2.5 followed by that suffix. An empty cell draws
                        ' nothing.
                        Dim iSize As Integer = CInt(e.SubItem.Text)
                        Dim SizeString As String = String.Empty

                        If iSize < 1000000 Then
                            SizeString = (iSize / 1000).ToString(My.Resources.n_Code) & My.Resources.k_Code
                        Else
                            SizeString = (iSize / 1000000).ToString("0.0") & My.Resources.m_Code
                        End If

                        Dim tLength As Integer = SizeString.Length

                        ' The loop runs 9 - length times and adds two spaces each time, so a
                        ' 5-character size gets 8 leading spaces and shorter sizes are pushed
                        ' further right.
                        If tLength < 8 Then
                            For cnt As Integer = 0 To 8 - tLength
                                SizeString = "  " & SizeString
                            Next
                        End If

                        e.Graphics.DrawString(SizeString, e.Item.Font, Brushes.Black, CType(textRect, RectangleF))

                    End If

                ElseIf e.ColumnIndex = 3 And Me._mainForm.ResultTabs.SelectedIndex = 5 Then

                    ' Columns 3 and 4 are drawn only on result tab 5. Column 4 shows Yes whenever
                    ' its text differs from AppSettings.Tooltip, and other columns get no text
                    ' from this method.
                    e.Graphics.DrawString(e.SubItem.Text, e.Item.Font, Brushes.Black, CType(textRect, RectangleF))

                ElseIf e.ColumnIndex = 4 And Not e.SubItem.Text = AppSettings.Tooltip And Me._mainForm.ResultTabs.SelectedIndex = 5 Then

                    e.Graphics.DrawString("Yes", e.Item.Font, Brushes.Black, CType(textRect, RectangleF))

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

#Region "Other Names"

    ''' <summary>
    ''' Set by the result loader when a listed file has an extension from FavoriteList.
    ''' </summary>
    Friend HasPictures As Boolean = False

    ''' <summary>
    ''' Alias for SelectAllItems, with the same guards and progress display.
    ''' </summary>
    Friend Sub SelectAll()
        SelectAllItems()
    End Sub

    ''' <summary>
    ''' Also runs the full SelectAllItems pass.
    ''' </summary>
    Friend Sub CaptureSelection()
        SelectAllItems()
    End Sub

    ''' <summary>
    ''' Only raises the _suspended flag; no method here clears it.
    ''' </summary>
    Friend Sub Suspend()
        _suspended = True
    End Sub

    ' The directory toolbar's preview switch clears the collected hover rows (and, in preview
    ' mode, the start-button images) before the preview is toggled.
    Friend Sub fns_ShowHideDirTree()
        SaveHistory()
    End Sub

#End Region
End Class
