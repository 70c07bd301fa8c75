' Shows a user-drawn list of mail rows, highlights rows as the mouse hovers, tracks the selection
' and loads the chosen message into the main form's browser view. Each row's highlight is kept by
' row position in _selectionStates. The mouse-move, click and selection-changed handlers write
' that state and invalidate the row, and DrawSubItem reads it to paint the gradient. Records are
' found by seeking the Session2 tables with a row's text, which moves a shared table cursor that
' drawing, selecting and opening all depend on. Tick timestamps throttle hover selection, wheel
' scrolling and selection-driven refreshes.
Option Explicit On

Partial Public Class EmailListPanel

   ''' <summary>
   ''' Assigned by SetMainForm. Almost every handler dereferences it, so SetMainForm has to run
   ''' before the list raises events; until then each handler throws and its empty Catch swallows
   ''' the exception.
   ''' </summary>
   Private frmMain As LordeTra.frmMain

   ''' <summary>
   ''' Row under the pointer at the last processed move. HandleMouseMove compares its bounds with
   ''' the newly hit row to skip repeat work, and resets this row's state when the pointer leaves
   ''' it.
   ''' </summary>
   Friend _hoverItem As ListViewItem = Nothing
   ''' <summary>
   ''' Position of the last processed mouse move. It is only updated at the end of HandleMouseMove,
   ''' so the 10-pixel threshold there is measured from the last move that was acted on.
   ''' </summary>
   Friend _lastMouseArgs As System.Windows.Forms.MouseEventArgs = Nothing
   Friend _isLoading As Boolean = False
   Friend _isRefreshing As Boolean = False
   Private bDoNotSelect As Boolean = False

   ''' <summary>
   ''' _selectionStates holds one AppSettings.ItemState per row index and is what DrawSubItem paints
   ''' from; _pendingIndices collects indexes of rows hovered without being selected, so later moves
   ''' can repaint them as wasSelected.
   ''' </summary>
   Friend _selectionStates, _pendingIndices As ArrayList
   ''' <summary>
   ''' While true, DrawSubItem returns before painting anything.
   ''' </summary>
   Friend _isSuppressed As Boolean = False
   ''' <summary>
   ''' True while HandleItemSelectionChanged runs, so mouse moves dispatched by its DoEvents calls
   ''' are ignored by HandleMouseMove.
   ''' </summary>
   Private bInSelect As Boolean = False
   ''' <summary>
   ''' Row texts that HandleMouseMove sorts and binary-searches; a new empty list is assigned
   ''' whenever the list loses focus.
   ''' </summary>
   Private _markedTexts As ArrayList
   ''' <summary>
   ''' Reentrancy guard for HandleMouseMove, which can pump messages through DoEvents and receive
   ''' another MouseMove before it returns.
   ''' </summary>
   Private _inMouseMove As Boolean = False
   Friend _isScrolling As Boolean = False
   Friend _isUpdatingSelection As Boolean = False
   ''' <summary>
   ''' While true, hovering no longer selects rows automatically; it is set by the mouse wheel and
   ''' toggled by clicks when the quick-navigation option is on.
   ''' </summary>
   Friend _isMultiSelect As Boolean = False
   ''' <summary>
   ''' Time in ticks of the last hover-triggered selection, compared against the hover-delay slider
   ''' in HandleMouseMove.
   ''' </summary>
   Friend _lastSelectTicks As Long = 0
   ''' <summary>
   ''' Keyed by row index; in bookmark edit mode the value is the row text, otherwise the text
   ''' converted to Integer.
   ''' </summary>
   Friend _selectedIndexMap As Hashtable
   ''' <summary>
   ''' Time of the previous selection change, used to tell a burst of changes (such as a range
   ''' selection) from a single one.
   ''' </summary>
   Private dtKeeper As Date = Now()
   Friend _pendingIndex As Integer = -1
   Friend _hoverIndex As Integer = -1
   ''' <summary>
   ''' Number parsed from the text of a row clicked once; a second click on a row with the same
   ''' number opens its message body, and -1 means nothing is pending.
   ''' </summary>
   Friend _openedIndex As Integer = -1
   ''' <summary>
   ''' Set after a click has opened a message body, so the next selection change does not navigate
   ''' the browser away from it.
   ''' </summary>
   Friend _skipNextOpen As Boolean = False
   ''' <summary>
   ''' Set after a selection starts a URL navigation; read and cleared through FreshStartLoaded.
   ''' </summary>
   Friend _isAwaitingLoad As Boolean = False
   ''' <summary>
   ''' Tick time of the last wheel event, or -1 before any; HandleMouseMove ignores moves shortly
   ''' after it.
   ''' </summary>
   Private moLastMouseWheelEvent As Long = -1

   Public Sub New()
      MyBase.New()

      ' This call is required by the Component Designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call
      Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
      ' These styles make the control paint in one buffered pass, so the owner-drawn gradients do
      ' not flicker during the frequent single-row invalidations.
      Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
      Me.SetStyle(ControlStyles.UserPaint, True)
      Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
      Me.DoubleBuffered = True
      UpdateStyles()

      Me.BackColor = Color.Transparent

      ' Owner drawing routes all row and header painting to lvw_DrawSubItem and
      ' lvw_DrawColumnHeader.
      Me.lvw.OwnerDraw = True
      _selectedIndexMap = New Hashtable
   End Sub

   Public Sub SetMainForm(ByVal e As LordeTra.frmMain)
      ' Must be called before the list is used; see frmMain.
      frmMain = e
   End Sub

   Friend Sub OnResultsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvw.Click
      Try
         ' With quick navigation on, clicks switch between hover-select mode and multi-select
         ' mode, and the same image and text are applied to the menu item of all three scanners so
         ' they stay in step.
         If EmailHoverItem.Checked Then
            ' Multi-select with at most one row selected falls back to hover mode; otherwise this
            ' click enters multi-select.
            If _isMultiSelect And lvw.SelectedItems.Count <= 1 Then
               _isMultiSelect = False
               MainWindowHelper.ApplyButtonImage(frmMain.ImageScannerValue().mnu_eMail_QuickNavi_Enabled(), ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
               MainWindowHelper.ApplyButtonImage(frmMain.PageScannerValue().mnu_eMail_QuickNavi_Enabled(), ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
               MainWindowHelper.ApplyButtonImage(frmMain.LinkScannerValue().mnu_eMail_QuickNavi_Enabled(), ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            ElseIf EmailHoverItem.Checked Then
               ' we have to enable our option in exchange for selecting multiple mails
               _isMultiSelect = True
               MainWindowHelper.ApplyButtonImage(frmMain.ImageScannerValue().mnu_eMail_QuickNavi_Enabled(), ImageResources.GetBitmapResource103(), AppSettings.ResourceText08)
               MainWindowHelper.ApplyButtonImage(frmMain.PageScannerValue().mnu_eMail_QuickNavi_Enabled(), ImageResources.GetBitmapResource103(), AppSettings.ResourceText08)
               MainWindowHelper.ApplyButtonImage(frmMain.LinkScannerValue().mnu_eMail_QuickNavi_Enabled(), ImageResources.GetBitmapResource103(), AppSettings.ResourceText08)
            End If
         End If

         If lvw.SelectedItems.Count > 0 Then
            ' Row text must be numeric; other text throws, the exception is swallowed and neither
            ' _openedIndex nor _skipNextOpen changes.
            Dim i As Integer = CInt(Me.lvw.SelectedItems(0).Text)
            ' Two clicks open a message: clicking row "17" stores 17, and clicking it again while
            ' 17 is stored takes this branch.
            If i = _openedIndex Then
               ' ok then we have to open the email
               Dim eMailLink As String = frmMain.ThreadCounter().SelectedListView().SelectedItems(0).SubItems(4).Text
               ' Positions DetailTable on that link so Field(6) below reads the matching record's
               ' body.
               frmMain.Session2.DetailTable.Index.Seek(eMailLink)
               frmMain.WebCache.Clear()
               frmMain.ActiveView.ShowsPlaceholder = True
               frmMain.ActiveView.BrowserControl().DocumentText = frmMain.Session2.DetailTable.Field(6)
               ' Resetting to -1 means a further open needs two clicks again; _skipNextOpen stops
               ' the following selection change from navigating away from the body just shown.
               _openedIndex = -1
               _skipNextOpen = True
            Else
               ' Deselecting and reselecting raises ItemSelectionChanged while _skipNextOpen is
               ' still set, so the row is repainted as selected without the selection handler
               ' starting a navigation.
               If _skipNextOpen Then
                  Dim lvwItem As ListViewItem = lvw.SelectedItems(0)
                  lvwItem.Selected = False
                  lvwItem.Selected = True
                  _skipNextOpen = False
               End If
               _openedIndex = CInt(lvw.SelectedItems(0).Text)
            End If
         End If
      Catch ex As Exception
      End Try
   End Sub

   Private Sub lvw_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles lvw.DrawSubItem
      Try
         Dim myBrush As System.Drawing.Drawing2D.LinearGradientBrush = Nothing
         Dim fShortenPixels As Integer = 4

         ' Painting is skipped while suppressed, while the browser is navigating, and before any
         ' row states exist.
         If _isSuppressed Then Exit Sub

         If frmMain.WebCache.IsNavigating Then Exit Sub
         If lvw Is Nothing Then Exit Sub
         If _selectionStates.Count = 0 Then Exit Sub

         Dim bIsUnread As Boolean = False
         ' Moves the ReadBaseTable cursor to this row's record; Field(2) and Field(5) below are
         ' read from it, and when the seek fails the title text is not drawn.
         If frmMain.Session2.ReadBaseTable.Index.Seek(e.Item.Text) Then bIsUnread = True

         ' Selected rows get the accent gradient, selNoHover rows the control-face gradient, and
         ' every other state the row gradient only when the row's top is below Y = 0.
         If _selectionStates(e.ItemIndex) = AppSettings.ItemState.Selected Then
            myBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            Try
               e.Graphics.FillRectangle(myBrush, e.Bounds)
            Catch exc As Exception
            Finally
               ' Finally disposes the brush even when FillRectangle throws, so no GDI brush is
               ' leaked per painted cell.
               myBrush.Dispose()
               myBrush = Nothing
            End Try
         ElseIf _selectionStates(e.ItemIndex) = AppSettings.ItemState.selNoHover Then
            If frmMain.FilePanelState.mnu_ReadMarkEnable().Checked Then
               myBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            Else
               myBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            End If
            Try
               e.Graphics.FillRectangle(myBrush, e.Bounds)
            Catch exc As Exception
            Finally
               myBrush.Dispose()
               myBrush = Nothing
            End Try
         ElseIf e.Item.GetBounds(ItemBoundsPortion.Entire).Y > 0 Then
            myBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            Try
               e.Graphics.FillRectangle(myBrush, e.Bounds)
            Catch exc As Exception
            Finally
               myBrush.Dispose()
               myBrush = Nothing
            End Try
         End If
         Dim bottomRow As Boolean = True
         Dim rec As Rectangle = e.Bounds
         ' Title text is inset 4 pixels from the cell's left edge.
         rec.X += fShortenPixels
         If bottomRow AndAlso e.ColumnIndex = 0 Then
            Dim fTitleColor As Color = Color.Black

            ' -----------------------
            ' Title
            ' -----------------------

            If e.ColumnIndex = 0 Then
               If bIsUnread Then ' apply bold if REAL unread
                  Dim title As String = frmMain.Session2.ReadBaseTable.Field(2)

                  ' An empty Field(5) draws the title in 8-point bold, otherwise in the item font;
                  ' HandleMouseMove clears Field(5) of a row the pointer moves away from, so that
                  ' row's title turns bold on its next paint.
                  If frmMain.Session2.ReadBaseTable.Field(5) = String.Empty Then

                     Dim FontTitle As New Font(e.Item.Font.FontFamily, 8.0!, FontStyle.Bold)
                     Try
                        Dim TitleBrush As New System.Drawing.SolidBrush(fTitleColor)

                        ' The title brush is disposed right after drawing and the font in Finally.
                        e.Graphics.DrawString(title, FontTitle, TitleBrush, rec)
                        TitleBrush.Dispose()
                     Catch exc As Exception
                     Finally
                        FontTitle.Dispose()
                        FontTitle = Nothing
                     End Try
                  Else

                     Dim TitleBrush As New System.Drawing.SolidBrush(fTitleColor)

                     e.Graphics.DrawString(title, e.Item.Font, TitleBrush, rec)
                     TitleBrush.Dispose()
                  End If
               Else
                  Dim TitleBrush As New System.Drawing.SolidBrush(fTitleColor)

                  e.Graphics.DrawString("", e.Item.Font, TitleBrush, rec)
                  TitleBrush.Dispose()
               End If
            End If
         End If
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Losing focus drops the marked texts and leaves multi-select, restoring the hover-mode image
   ''' and text on the three menu items when quick navigation is on.
   ''' </summary>
   Private Sub lvw_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw.LostFocus
      Try
         _markedTexts = New ArrayList
         _isMultiSelect = False
         If EmailHoverItem.Checked Then
            MainWindowHelper.ApplyButtonImage(frmMain.ImageScannerValue().mnu_eMail_QuickNavi_Enabled(), ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            MainWindowHelper.ApplyButtonImage(frmMain.PageScannerValue().mnu_eMail_QuickNavi_Enabled(), ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            MainWindowHelper.ApplyButtonImage(frmMain.LinkScannerValue().mnu_eMail_QuickNavi_Enabled(), ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
         End If
      Catch ex As Exception
      End Try
   End Sub

   Private Sub lvw_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw.MouseMove
      Try
         ' No hover tracking while the main form is connected or checked.
         If frmMain.IsConnected Then Exit Sub
         If frmMain.IsChecked Then Exit Sub

         ' Later moves that arrive while a move is being handled are dropped rather than queued.
         If Not _inMouseMove Then
            _inMouseMove = True

            HandleMouseMove(e)

            _inMouseMove = False
         End If
      Catch ex As Exception
      End Try
   End Sub

   Private Sub lvw_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw.MouseEnter
      Try
         ' Panels are hidden on every entry, even when connected; the old message filter is
         ' removed before installing one for this list's handle, so only one is active.
         frmMain.Browser.HideTwoPanels()
         If frmMain.IsConnected Then Exit Sub

         frmMain.Browser.RemoveMessageFilter()
         Dim lvwSender As ListView = CType(sender, ListView)
         frmMain.Browser.InstallMessageFilter(lvwSender.Handle)
      Catch ex As Exception
      End Try
   End Sub

   Private Sub lvw_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw.MouseLeave
      Try
         If frmMain.IsConnected Then Exit Sub

         ' Leaving the list resets the scan stopwatch and removes the filter installed on entry.
         frmMain.ScanState.ResetStopWatchCounter()
         frmMain.Browser.RemoveMessageFilter()
      Catch ex As Exception
      End Try
   End Sub

   Friend Sub OnItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvw.ItemSelectionChanged
      Try
         ' All work is in HandleItemSelectionChanged, so other code can run the same logic
         ' directly with its own event args.
         HandleItemSelectionChanged(e)
      Catch ex As Exception
      End Try
   End Sub

   Friend Sub HandleItemSelectionChanged(ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
      Try
         ' In bookmark edit mode, selected rows are only recorded by text; no highlight,
         ' navigation or count update happens, and bInSelect is left untouched.
         If frmMain.FilePanelState.bEditMode_Bookmarks Then
            If e.Item.Selected Then
               If Not _selectedIndexMap.ContainsValue(e.Item.Text) Then
                  _selectedIndexMap.Add(e.ItemIndex, e.Item.Text)
               End If
            End If
            Exit Sub
         End If
         ' Cleared again at the end, in the Catch, and on the failed-Add exit below, so a thrown
         ' exception cannot leave hover tracking blocked.
         bInSelect = True
         If Not e.Item.Selected Then
            ' Remove item from list of selected items
            If _selectedIndexMap.Contains(e.ItemIndex) Then _selectedIndexMap.Remove(e.ItemIndex)

            ' reset the state, so that the item is drawn without highlight
            If _selectionStates.Count > e.ItemIndex Then
               ' The row returns to Initial and is repainted at once through DoEvents; bInSelect
               ' keeps HandleMouseMove out while messages are pumped.
               _selectionStates(e.ItemIndex) = AppSettings.ItemState.Initial
               lvw.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)

               Application.DoEvents()

               Dim fRefresh As Boolean = False
               ' A deselect reseeks DetailTable only when the form is modified or enabled and
               ' between 1 and 49 rows remain selected.
               If (frmMain.IsModified Or frmMain.IsEnabled) And (lvw.SelectedItems.Count > 0) And (lvw.SelectedItems.Count < 50) Then fRefresh = True

               ' Ticks are 100 ns, so 16640380 is about 1.66 s: a change that quickly after the
               ' previous one, with several rows selected, skips the refresh so a range selection
               ' does not seek for every row.
               If (Now.Ticks - dtKeeper.Ticks) < 16640380 Then
                  If lvw.SelectedItems.Count > 1 Then fRefresh = False
               End If
               dtKeeper = Now

               If fRefresh Then
                  frmMain.Session2.DetailTable.Index.Seek(e.Item.Text)
               End If
            End If
         Else
            If _selectedIndexMap.Contains(e.ItemIndex) Then
               ' ok
            Else
               Try
                  ' Non-numeric row text throws here; the handler clears bInSelect and returns
                  ' without painting or navigating.
                  _selectedIndexMap.Add(e.ItemIndex, CInt(e.Item.Text))
               Catch ex As Exception : bInSelect = False : Exit Sub : End Try
            End If

            ' Unlike a deselect, a select refreshes by default and is only held back by the burst
            ' check below.
            Dim fRefresh As Boolean = True
            If (Now.Ticks - dtKeeper.Ticks) < 16640380 Then
               If lvw.SelectedItems.Count > 1 Then fRefresh = False
            End If
            dtKeeper = Now

            If fRefresh Then
               ' -----------------------------------------------------------
               ' ***** set  S E L E C T E D *****
               ' -----------------------------------------------------------

               If e.ItemIndex >= 0 And e.ItemIndex < _selectionStates.Count Then
                  _selectionStates(e.ItemIndex) = AppSettings.ItemState.Selected
                  lvw.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)

                  Application.DoEvents()
               End If

               ' -----------------------------------------------------------
               ' ***** O P E N   U R L   I N   D E T A I L - P A N E L *****
               ' -----------------------------------------------------------
               If frmMain.Session2.ReadBaseTable.Index.Seek(e.Item.Text) Then
                  frmMain.ActiveView.Cursor = Cursors.WaitCursor

                  frmMain.BookmarkStore.ResetStopWatchCounter()

                  If Not _skipNextOpen Then
                     frmMain.BookmarkStore.ResetStopWatchCounter()

                     ' Ctrl or Shift, held now or remembered in CtrlPressed, clears CtrlPressed
                     ' and calls SetNavigatedFlag before the address is loaded.
                     If frmMain.CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown Then
                        frmMain.CtrlPressed = False
                        frmMain.ActiveView.SetNavigatedFlag(Nothing, Nothing)
                     End If

                     frmMain.ActiveView.GotoURL_SelectionChange(frmMain.Session2.ReadBaseTable.Field(4))
                     ' When the fetched page is not detected as the offline placeholder, only the
                     ' message bar is shown; otherwise the browser Url is set directly to
                     ' Field(4).
                     If frmMain.BookmarkStore.DetectOfflinePlaceholderPage(frmMain.ActiveView.FetchURL()) = False Then
                        frmMain.Archive().ShowMessageCore("OK", "FYI", MessageBar.MessageButtons.OK, -1, -1, True)
                     Else
                        frmMain.ActiveView.BrowserControl().Url = New Uri(frmMain.Session2.ReadBaseTable.Field(4))
                        Application.DoEvents()
                     End If

                     _isAwaitingLoad = True
                  Else
                     ' The skip set by a message-body open is used up by exactly one selection
                     ' change.
                     _skipNextOpen = False
                  End If

                  frmMain.ActiveView.BrowserControl().Document.Focus()
               End If
            ElseIf e.ItemIndex >= 0 And e.ItemIndex < _selectionStates.Count Then
               _selectionStates(e.ItemIndex) = AppSettings.ItemState.Selected
               lvw.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)

               Application.DoEvents()
            End If
         End If

         ' Runs for every non-bookmark selection change that did not throw earlier.
         frmMain.Browser.UpdateItemCountLabel()

         bInSelect = False

         ' ---------------------------------------------------------------------------------------------
         ' In case the selection disappeared, select the item again
         ' ---------------------------------------------------------------------------------------------
         If frmMain.IsModified And e.IsSelected Then
            ' While the form is modified, if this selection change left nothing selected, the row
            ' is selected again, which raises ItemSelectionChanged once more.
            If lvw.SelectedItems.Count = 0 Then
               e.Item.Selected = True
            End If
         End If

      Catch ex As Exception
         bInSelect = False
      End Try
   End Sub

   Friend Sub ClearSelection()
      Try
         ' Clearing the list selection raises a deselect event for each selected row before the
         ' states are rewritten.
         If lvw.Items IsNot Nothing Then lvw.SelectedItems.Clear()

         ' The loop runs over frmMain.LeftListView's row count, and indexes beyond
         ' _selectionStates are skipped, so all existing states end as wasSelected.
         For i As Integer = 0 To frmMain.LeftListView.Items.Count - 1
            If Not _selectionStates Is Nothing Then
               If _selectionStates.Count > 0 Then
                  If i < _selectionStates.Count Then _selectionStates(i) = AppSettings.ItemState.wasSelected
               End If
            End If
         Next
      Catch ex As Exception
      End Try
   End Sub

   Friend Sub HandleMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
      Dim bKeepHoverItem As Boolean = False
      Try
         ' Moves are ignored while a selection update, scroll, pause, check or selection handler
         ' is active, or before any row states exist.
         If _isUpdatingSelection Or frmMain.IsEnabled Or frmMain.IsPaused Or _isScrolling Then Exit Sub
         If bInSelect Then Exit Sub
         If frmMain.IsChecked Then Exit Sub
         If _selectionStates Is Nothing Then Exit Sub
         If _selectionStates.Count = 0 Then Exit Sub

         ' 1000000 ticks is 0.1 s. Within that time after a wheel event, moves are ignored; with
         ' no wheel event yet, the first move stores its own time, so moves in the next 0.1 s are
         ' also ignored.
         If moLastMouseWheelEvent > -1 Then
            If (Now.Ticks - moLastMouseWheelEvent) < 1000000 Then Exit Sub
         Else
            moLastMouseWheelEvent = Now.Ticks
         End If
         _isScrolling = False

         ' The first move only records the position. Later moves need at least 10 pixels of
         ' vertical travel from the last processed one, for example from Y = 100: 108 is ignored
         ' and 112 is handled.
         If _lastMouseArgs IsNot Nothing AndAlso Not (_lastMouseArgs.X = e.X And _lastMouseArgs.Y = e.Y) Then
            If Math.Abs(_lastMouseArgs.Y - e.Y) < 10 Then Exit Sub

            Dim lvwItem As ListViewItem = Nothing
            Try
               ' While the list is sorted, no row is hit-tested, lvwItem stays Nothing and only
               ' the position is recorded.
               If Not frmMain.IsSorted Then
                  lvwItem = lvw.GetItemAt(e.X, e.Y)
               End If
            Catch ex As Exception
               Exit Sub
            End Try

            If lvwItem IsNot Nothing Then
               If _hoverItem IsNot Nothing AndAlso lvwItem.Bounds = _hoverItem.Bounds Then Exit Sub

               If EmailHoverItem.Checked And Not _isMultiSelect Then
                  ' The slider value times 10000 ticks is milliseconds: a value of 300 makes
                  ' hovering wait 0.3 s after the last hover selection.
                  If Now.Ticks < _lastSelectTicks + 10000 * frmMain.DownloadQueueValue().trkHoverDelay().Value Then Exit Sub

                  ' Each unselected hovered row is queued, every queued row not yet wasSelected is
                  ' set to wasSelected and repainted, and when more than 10 are queued the oldest
                  ' three are dropped, for example 11 to 8.
                  If _pendingIndices IsNot Nothing Then
                     If Not lvwItem.Selected Then _pendingIndices.Add(lvwItem.Index)

                     For i As Integer = 0 To _pendingIndices.Count - 1
                        Dim idx As Integer = CInt(_pendingIndices(i))
                        If _selectionStates.Count > 0 And idx > -1 And idx < _selectionStates.Count AndAlso _selectionStates(idx) <> AppSettings.ItemState.wasSelected Then
                           _selectionStates(idx) = AppSettings.ItemState.wasSelected
                           Dim lvwInvalid As ListViewItem = Nothing
                           If idx < lvw.Items.Count Then
                              lvwInvalid = lvw.Items(idx)
                           ElseIf lvw.Items.Count > 0 Then
                              lvwInvalid = lvw.Items(0)
                           End If
                           lvw.Invalidate(lvwInvalid.GetBounds(ItemBoundsPortion.Entire), False)
                        End If
                     Next

                     If _pendingIndices.Count > 10 Then _pendingIndices.RemoveRange(0, 3)
                  Else
                     _pendingIndices = New ArrayList
                     If Not lvwItem.Selected Then _pendingIndices.Add(lvwItem.Index)
                  End If
               End If

               ' Without hover mode, or in multi-select, hovering only repaints rows; a pending
               ' multi-select is left and the previous hover row is kept.
               If Not EmailHoverItem.Checked Or _isMultiSelect Then
                  If _isMultiSelect Then
                     _isMultiSelect = False
                     bKeepHoverItem = True
                  ElseIf _markedTexts Is Nothing Then
                     _markedTexts = New ArrayList
                  ElseIf _hoverItem IsNot Nothing Then
                     _markedTexts.Sort()
                     ' Each hover branch repaints the new row; when the previous row's text is not
                     ' marked, the new row ends as selNoHover, the previous record's Field(5) is
                     ' cleared, and the previous row returns to Initial unless it is selected.
                     If _markedTexts.BinarySearch(_hoverItem.Text) >= 0 Then
                        If Not lvwItem.Selected Then
                           _selectionStates(lvwItem.Index) = AppSettings.ItemState.wasSelected
                           lvw.Invalidate(lvwItem.GetBounds(ItemBoundsPortion.Entire), False)
                        End If
                     Else
                        If Not lvwItem.Selected Then
                           _selectionStates(lvwItem.Index) = AppSettings.ItemState.wasSelected
                           lvw.Invalidate(_hoverItem.GetBounds(ItemBoundsPortion.Entire), False)
                           If frmMain.Session2.ReadBaseTable.Index.Seek(_hoverItem.Text) Then
                              frmMain.Session2.ReadBaseTable.Field(5, "")
                           End If
                           _selectionStates(lvwItem.Index) = AppSettings.ItemState.selNoHover
                           lvw.Invalidate(lvwItem.GetBounds(ItemBoundsPortion.Entire), False)
                        End If

                        If _hoverItem IsNot Nothing AndAlso Not _hoverItem.Selected And _hoverItem.Index >= 0 Then
                           _selectionStates(_hoverItem.Index) = AppSettings.ItemState.Initial
                           lvw.Invalidate(_hoverItem.GetBounds(ItemBoundsPortion.Entire), False)
                        End If
                     End If
                  End If
               Else
                  ' In hover mode, moving onto a row replaces the selection with that row;
                  ' _isUpdatingSelection keeps moves out while the deselect events run.
                  _isUpdatingSelection = True
                  ClearSelection()
                  _isUpdatingSelection = False
                  If Not _isMultiSelect Then
                     Application.DoEvents()
                     ' Selecting raises ItemSelectionChanged, which loads the row's address into
                     ' the browser.
                     lvwItem.Selected = True
                  End If
                  ' Starts the hover-delay window checked above.
                  _lastSelectTicks = Now.Ticks
               End If

               If Not bKeepHoverItem Then _hoverItem = lvwItem
            End If
         End If

         ' Only moves that got past the early exits update the stored position.
         _lastMouseArgs = e
      Catch ex As Exception
      End Try
   End Sub

   Friend Sub OnResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
      Try
         If lvw.Columns.Count > 0 Then
            ' Column 0 fills the panel less 10 pixels and columns 1 and 2 are hidden by zero
            ' width; this needs at least three columns, otherwise the exception is swallowed and
            ' the list is not resized.
            lvw.Columns(0).Width = Me.Width - 10
            lvw.Columns(1).Width = 0
            lvw.Columns(2).Width = 0
            lvw.Width = Me.Width - 10
            lvw.Update()
         End If
      Catch ex As Exception
      End Try
   End Sub

   Private Sub lvw_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw.DoubleClick
      Try
         ' ReadBaseTable is first positioned on the clicked row, since the draw and selection
         ' handlers both move it.
         If frmMain.Session2.ReadBaseTable.Index.Seek(lvw.SelectedItems(0).Text) AndAlso frmMain.Session2.DetailTable.Index.Seek(frmMain.Session2.ReadBaseTable.Field(0)) Then
            frmMain.WebCache.Clear()
            frmMain.ActiveView.BrowserControl().DocumentText = frmMain.Session2.DetailTable.Field(6)
            Application.DoEvents()
         End If
      Catch ex As Exception
      End Try
   End Sub

   Private Sub lvw_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles lvw.DrawColumnHeader
      Try
         ' Only column 0 is drawn, and only when DetailTable has records; the caption uses
         ' Field(2) and Field(5) of whichever record the last seek left DetailTable on.
         If e.ColumnIndex = 0 And frmMain.Session2.DetailTable.RecordCount() > 0 Then
            Dim title As String = frmMain.Session2.DetailTable.Field(2)
            Dim etitle As String = frmMain.Session2.DetailTable.Field(5)

            ' --- Erase Background ---
            Dim brush As New System.Drawing.SolidBrush(e.BackColor)
            ' The background is erased, then a light gray line is drawn two pixels above the
            ' header's bottom edge.
            e.Graphics.FillRectangle(brush, e.Bounds.X, 0, e.Bounds.Width - 1, e.Bounds.Height - 1)
            brush.Dispose()

            Dim pn As New System.Drawing.Pen(Color.LightGray)
            e.Graphics.DrawLine(pn, e.Bounds.X + 1, e.Bounds.Height - 2, e.Bounds.X + e.Bounds.Width - 2, e.Bounds.Height - 2)
            pn.Dispose()

            ' --- Display Caption Text ---
            Dim uScreen As New Font(e.Font, FontStyle.Underline)
            e.Graphics.DrawString("Quick-Links one click away for: " & title & Chr(32) & etitle, uScreen, System.Drawing.Brushes.Black, e.Bounds.X + 8, e.Bounds.Y + 3)
            uScreen.Dispose()
         End If
      Catch ex As Exception
      End Try
   End Sub

   Private Sub lvw_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw.MouseWheel
      Try
         ' Scrolling enters multi-select so hovering stops auto-selecting, and the timestamp makes
         ' HandleMouseMove ignore moves for the next 0.1 s.
         _isMultiSelect = True
         moLastMouseWheelEvent = Now.Ticks
      Catch ex As Exception
      End Try
   End Sub

#Region "Other Names"

   ' The message list and the options code reach this panel's list, resize step and open state
   ' under these names. When another message is shown, its first page load (FreshStartLoaded)
   ' is consumed, the opened row and the pending skip are reset and the list is emptied.

   Friend ReadOnly Property LVW_Mails() As ListView
      Get
         ' LVW_Mails and AttachmentList both return the same list.
         Return lvw
      End Get
   End Property
   Friend ReadOnly Property AttachmentList() As ListView
      Get
         Return lvw
      End Get
   End Property
   Friend Property FreshStartLoaded() As Boolean
      Get
         ' True after a selection starts a navigation until a caller sets it back.
         Return _isAwaitingLoad
      End Get
      Set(ByVal value As Boolean)
         _isAwaitingLoad = value
      End Set
   End Property
   Friend Property AttachmentIndex() As Integer
      Get
         ' Setting -1 disarms the second-click open in OnResultsClick.
         Return _openedIndex
      End Get
      Set(ByVal value As Integer)
         _openedIndex = value
      End Set
   End Property
   Friend Property AttachmentsLoaded() As Boolean
      Get
         ' Setting True makes the next selection change skip navigation, and OnResultsClick
         ' re-toggles the selected row.
         Return _skipNextOpen
      End Get
      Set(ByVal value As Boolean)
         _skipNextOpen = value
      End Set
   End Property

#End Region
End Class
