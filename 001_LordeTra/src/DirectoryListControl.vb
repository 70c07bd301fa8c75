' Shows an owner-drawn list view that holds a copy of another list's items and paints each row
' with a gradient chosen from its selection state, mouse hover and keyboard use. LoadListing
' copies the caller's state lists, column registries and items, then RestoreSelection picks the
' starting row. Mouse moves go through TrackHover, which rewrites the per-row entries in
' _selectionStates and invalidates the affected rows. DrawListItem then reads those entries,
' together with _focusedIndex and _keyboardNavigation, to pick each row's brush.
' ShowSelectionWarning either shows a red hint over a row drawn in the disabled colour or returns
' True, and a double-click closes the parent form only when it returns True.
Imports System.Drawing.Drawing2D

Partial Friend NotInheritable Class DirectoryListControl

#Region "Variables"
    ''' <summary>
    ''' Row index that gets the special focused palette in DrawListItem and the drag hint text in
    ''' ShowSelectionWarning; the shown code only reads it.
    ''' </summary>
    Friend _focusedIndex As Integer
    Friend _lastKeyArgs As KeyEventArgs
    Private _mainForm As LordeTra.frmMain
    Private _dialogForm As DialogForm
    Private _hoverItem As ListViewItem = Nothing
    ''' <summary>
    ''' -1 means no remembered row, so RestoreSelection searches the items for a positive count
    ''' instead.
    ''' </summary>
    Friend _selectedItemIndex As Integer = -1
    ''' <summary>
    ''' Row to scroll back to in RestoreSelection; it is used only when it is between 0 and the item
    ''' count minus one.
    ''' </summary>
    Friend _topItemIndex As Integer = -1
    ''' <summary>
    ''' Unselected rows the mouse has passed over, kept so TrackHover can reset their paint state
    ''' when the pointer moves on; it is created lazily and trimmed to stay short.
    ''' </summary>
    Private _hoveredItems As List(Of ListViewItem)
    ''' <summary>
    ''' Last mouse position seen by TrackHover, used to ignore moves of at most one pixel
    ''' vertically.
    ''' </summary>
    Private _lastMouseArgs As MouseEventArgs = Nothing
    Friend _suppressHover As Boolean
    ''' <summary>
    ''' When True, TrackHover resets rows it leaves to Initial instead of wasSelected;
    ''' MoveListView_Click clears it after restoring the toolbar button image.
    ''' </summary>
    Private _buttonHighlighted As Boolean
    ''' <summary>
    ''' One ItemState per list row, aligned by index with MoveListView.Items, so it must hold at
    ''' least as many entries as there are items before any row is drawn or hovered.
    ''' </summary>
    Private _selectionStates As ArrayList
    Private _wasSelectedStates As ArrayList
    Private _directoryColumns As DirectoryColumnRegistry
    Private _pathColumns As PathColumnRegistry
    Friend _keyboardNavigation As Boolean
#End Region

    Public Sub New()
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Double buffering plus painting everything in WM_PAINT keeps the per-row gradient
            ' fills from flickering when rows are invalidated on each mouse move.
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)

            ' Owner drawing routes every row through MoveListView_DrawItem and every header
            ' through MoveListView_DrawColumnHeader.
            MoveListView.OwnerDraw = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Must run before the list view gets mouse or selection events, because those handlers read
    ''' _mainForm and _dialogForm.
    ''' </summary>
    Public Sub Bind(ByVal par_frmMain As LordeTra.frmMain, ByVal par_frmProject As DialogForm)
        Try
            _mainForm = par_frmMain
            _dialogForm = par_frmProject

        Catch ex As Exception
        End Try
    End Sub

    Private Sub MoveListView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles MoveListView.DoubleClick
        Try
            ' ShowSelectionWarning returns True only when a row is selected and no warning was
            ' shown, so a double-click on a disabled-coloured row leaves the form open.
            If ShowSelectionWarning() Then
                Me.ParentForm.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MoveListView_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveListView.MouseEnter
        Try
            ' While the main form reports a connection, hover handling and the message filter are
            ' left untouched.
            If _mainForm.IsConnected Then Return

            ' Any filter already installed is removed before one is installed for this list view's
            ' handle.
            _mainForm.Browser.RemoveMessageFilter()
            Dim lvw As ListView = sender
            _mainForm.Browser.InstallMessageFilter(lvw.Handle)

        Catch ex As Exception
        End Try
    End Sub
    Private Sub MoveListView_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles MoveListView.MouseLeave
        Try
            If _mainForm.IsConnected Then Return

            _mainForm.Browser.RemoveMessageFilter()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh copy of everything the dialog shows. The two state lists are copied entry by
    ''' entry, so later hover and selection changes here do not alter the caller's lists. The
    ''' registries are rebuilt row by row from the source registries, and the items are cloned from
    ''' par_lvw_Copy. The source list must have at least one selected item, because its index
    ''' becomes the selection here.
    ''' </summary>
    Friend Sub LoadListing(ByVal par_ProjectPages As DirectoryColumnRegistry, ByVal par_ProjectSites As PathColumnRegistry, ByVal par_lvw_Copy As ListView, ByVal par_alzmSelektionStates As ArrayList, ByVal par_alzmWasSelected As ArrayList)
        Try

            _selectionStates = New ArrayList
            _wasSelectedStates = New ArrayList

            For i As Integer = 0 To par_alzmSelektionStates.Count - 1
                _selectionStates.Add(par_alzmSelektionStates(i))
            Next

            For i As Integer = 0 To par_alzmWasSelected.Count - 1
                _wasSelectedStates.Add(par_alzmWasSelected(i))
            Next

            _directoryColumns = New DirectoryColumnRegistry
            ' The new page registry is reset and bound to MoveListView before any rows are copied
            ' into it.
            _directoryColumns.Counters.ResetRows(True)
            _directoryColumns.Buffers.Bind(MoveListView)
            _directoryColumns.Buffers.ReloadRows()

            ' GetCursor serves as the record count: each source record is made current with
            ' SelectRecord, then a new row is appended and the matching columns are copied from
            ' it.
            For i As Integer = 0 To par_ProjectPages.GetCursor - 1
                par_ProjectPages.SelectRecord(i)

                _directoryColumns.Counters.AppendRowFromCurrent()
                _directoryColumns.Counters.CopyMatchingColumns(par_ProjectPages)
            Next


            _pathColumns = New PathColumnRegistry
            For i As Integer = 0 To par_ProjectSites.GetCursor - 1
                par_ProjectSites.SelectRecord(i)

                _pathColumns.Counters.AppendRowFromCurrent()
                _pathColumns.Counters.CopyMatchingColumns(par_ProjectSites)
            Next


            MoveListView.Items.Clear()

            ' MoveListView einfügen
            Dim temporaryItem As ListViewItem
            For i As Integer = 0 To par_lvw_Copy.Items.Count - 1
                ' Clones keep text, sub-items, colours and image keys, while the source list's own
                ' items stay where they are.
                temporaryItem = DirectCast(par_lvw_Copy.Items.Item(i).Clone(), ListViewItem)
                MoveListView.Items.Add(temporaryItem)
            Next

            ' Selecting the row raises ItemSelectionChanged, which marks it Selected in
            ' _selectionStates and records its index on the main form.
            MoveListView.Items.Item(par_lvw_Copy.SelectedItems.Item(0).Index).Selected = True


            ' ImageList reinigen und wieder füllen
            DirImageList.Images.Clear()

            Dim tmp_Bitmap As Bitmap = ImageResources.GetBitmapResource54

            ' Images are added with the keys "0", "1" and "2"; each cloned item's ImageKey must
            ' match one of them, because DrawListItem looks images up by key.
            DirImageList.ImageSize = New Size(16, 13)

            DirImageList.Images.Add(0, tmp_Bitmap)
            tmp_Bitmap = ImageResources.GetBitmapResource76
            DirImageList.Images.Add(1, tmp_Bitmap)
            tmp_Bitmap = ImageResources.GetBitmapResource75
            DirImageList.Images.Add(2, tmp_Bitmap)

            MoveListView.SmallImageList = DirImageList

            ' Runs last so its scrolling and state changes act on the fully loaded items and image
            ' list.
            RestoreSelection()

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Marks one row as the current choice. With a remembered index it scrolls to _topItemIndex and
    ''' reselects that row. Otherwise it picks the first row whose second column is above zero; for
    ''' columns 0, 3, 2 that is the third row. The chosen row gets the value 5 in its third column,
    ''' the selNoHover state, a repaint, a scroll into view and becomes _hoverItem.
    ''' </summary>
    Friend Sub RestoreSelection()
        Try

            If _selectedItemIndex > -1 Then
                ' The range check keeps a stale index from a longer list from throwing when the
                ' list now has fewer items.
                If _topItemIndex > -1 And _topItemIndex < MoveListView.Items.Count Then
                    ' Scrollbar zurücksetzen
                    MoveListView.TopItem = MoveListView.Items(_topItemIndex)

                    MoveListView.TopItem = MoveListView.Items(_topItemIndex)

                End If

                ' A remembered index at or past the item count is skipped, so nothing is selected
                ' on that path.
                If _selectedItemIndex < MoveListView.Items.Count Then
                    MoveListView.Items(_selectedItemIndex).Selected = True
                    MoveListView.Items.Item(_selectedItemIndex).SubItems(2).Text = 5
                    _selectionStates(MoveListView.Items(_selectedItemIndex).Index) = AppSettings.ItemState.selNoHover
                    MoveListView.Invalidate(MoveListView.Items(_selectedItemIndex).GetBounds(ItemBoundsPortion.Entire), False)
                    MoveListView.Items(_selectedItemIndex).EnsureVisible()

                    _hoverItem = MoveListView.Items(_selectedItemIndex)
                End If

            Else
                For i As Integer = 0 To MoveListView.Items.Count - 1
                    ' The two tests together accept only strictly positive values: zero fails the
                    ' first and negatives fail the second.
                    If CInt(MoveListView.Items.Item(i).SubItems(1).Text) <> 0 Then
                        If CInt(MoveListView.Items.Item(i).SubItems(1).Text) >= 0 Then
                            MoveListView.Items(i).Selected = True
                            MoveListView.Items.Item(i).SubItems(2).Text = 5
                            _selectionStates(MoveListView.Items(i).Index) = AppSettings.ItemState.selNoHover
                            MoveListView.Invalidate(MoveListView.Items(i).GetBounds(ItemBoundsPortion.Entire), False)
                            MoveListView.Items(i).EnsureVisible()
                            _hoverItem = MoveListView.Items(i)
                            ' Only the first qualifying row is used, so at most one row is marked
                            ' on this path.
                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the row background with a vertical gradient and then draws the icon and text itself. A
    ''' selected row uses the focused, disabled or normal palette, with keyboard navigation
    ''' switching to the notice colours. An unselected row is coloured by its _selectionStates
    ''' entry: Selected, wasSelected, selNoHover or wasNoSelHover each have their own gradient, and
    ''' Initial uses the plain row gradient.
    ''' </summary>
    Private Sub DrawListItem(ByVal DrawListViewItemEventArgs As DrawListViewItemEventArgs)
        Try
            Dim backBrush As LinearGradientBrush

            Try
                'this selects the image and the Text       

                If DrawListViewItemEventArgs.Item.Selected = True Then
                    Try
                        ' The focused row is checked first, so it keeps its own palette even when
                        ' it is also drawn in the disabled colour.
                        If DrawListViewItemEventArgs.ItemIndex = _focusedIndex Then
                            If _keyboardNavigation = False Then
                                backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorFooterBack, AppSettings.ColorErrorBack, LinearGradientMode.Vertical)
                            Else
                                backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorNoticeBack, AppSettings.ColorWarningBack, LinearGradientMode.Vertical)
                            End If
                        ElseIf DrawListViewItemEventArgs.Item.ForeColor = AppSettings.DisabledTextColor Then
                            backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorFooterBack, AppSettings.ColorErrorBack, LinearGradientMode.Vertical)
                        ElseIf _keyboardNavigation = False Then
                            backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, LinearGradientMode.Vertical)
                        Else
                            backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorNoticeBack, AppSettings.ColorWarningBack, LinearGradientMode.Vertical)
                        End If

                        DrawListViewItemEventArgs.Graphics.FillRectangle(backBrush, DrawListViewItemEventArgs.Bounds)
                    Catch ex As Exception
                    Finally
                        ' Each brush is disposed in its branch's Finally, so drawing does not leak
                        ' GDI+ brushes.
                        backBrush.Dispose()
                        backBrush = Nothing
                    End Try

                Else
                    ' Values not named in the branches below leave the background unpainted, while
                    ' the icon and text are still drawn.
                    If _selectionStates(DrawListViewItemEventArgs.ItemIndex) <> AppSettings.ItemState.Initial Then
                        If _selectionStates(DrawListViewItemEventArgs.ItemIndex) = AppSettings.ItemState.Selected Then
                            ' item is selected
                            Try
                                If _keyboardNavigation = False Then
                                    backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, LinearGradientMode.Vertical)
                                Else
                                    backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorNoticeBack, AppSettings.ColorNoticeBack, LinearGradientMode.Vertical)
                                End If

                                DrawListViewItemEventArgs.Graphics.FillRectangle(backBrush, DrawListViewItemEventArgs.Bounds)
                            Catch ex As Exception
                            Finally
                                backBrush.Dispose()
                                backBrush = Nothing
                            End Try

                        ElseIf _selectionStates(DrawListViewItemEventArgs.ItemIndex) = AppSettings.ItemState.wasSelected Then
                            ' item is no longer selected but was selected before
                            Try
                                backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorPanelLight, AppSettings.ColorControlBack, LinearGradientMode.Vertical)
                                DrawListViewItemEventArgs.Graphics.FillRectangle(backBrush, DrawListViewItemEventArgs.Bounds)

                            Catch ex As Exception
                            Finally
                                backBrush.Dispose()
                                backBrush = Nothing
                            End Try

                            ' item is selected and still is the actual in list
                        ElseIf _selectionStates(DrawListViewItemEventArgs.ItemIndex) = AppSettings.ItemState.selNoHover Then
                            Try
                                backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorFooterBack, AppSettings.ColorErrorBack, LinearGradientMode.Vertical)
                                DrawListViewItemEventArgs.Graphics.FillRectangle(backBrush, DrawListViewItemEventArgs.Bounds)
                            Catch ex As Exception
                            Finally
                                backBrush.Dispose()
                                backBrush = Nothing
                            End Try

                        ElseIf _selectionStates(DrawListViewItemEventArgs.ItemIndex) = AppSettings.ItemState.wasNoSelHover Then
                            Try
                                backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorInactive, AppSettings.ColorSeparator, LinearGradientMode.Vertical)
                                DrawListViewItemEventArgs.Graphics.FillRectangle(backBrush, DrawListViewItemEventArgs.Bounds)
                            Catch ex As Exception
                            Finally
                                backBrush.Dispose()
                                backBrush = Nothing
                            End Try

                        End If

                    Else
                        ' item is not selected
                        Try
                            backBrush = New LinearGradientBrush(DrawListViewItemEventArgs.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, LinearGradientMode.Vertical)
                            DrawListViewItemEventArgs.Graphics.FillRectangle(backBrush, DrawListViewItemEventArgs.Bounds)
                        Catch ex As Exception
                        Finally
                            backBrush.Dispose()
                            backBrush = Nothing
                        End Try

                    End If

                End If

                ' Each indent level shifts the row by 16 pixels; with X = 4 and IndentCount = 2
                ' the icon is drawn at 36 and the text at 56, leaving 20 pixels for the icon.
                Dim sinistro As Single = (DrawListViewItemEventArgs.Item.Bounds.Location.X + DrawListViewItemEventArgs.Item.IndentCount * 16)
                Dim x As New Point(CInt(sinistro), DrawListViewItemEventArgs.Item.Bounds.Location.Y)
                Using textBrush As New System.Drawing.SolidBrush(DrawListViewItemEventArgs.Item.ForeColor)
                    DrawListViewItemEventArgs.Graphics.DrawString(DrawListViewItemEventArgs.Item.Text, DrawListViewItemEventArgs.Item.Font, textBrush, sinistro + 20.0F, DrawListViewItemEventArgs.Item.Bounds.Location.Y)
                End Using
                ' The icon is fetched by the item's ImageKey from its ImageList, so it depends on
                ' the keys added in LoadListing.
                DrawListViewItemEventArgs.Graphics.DrawImage(DrawListViewItemEventArgs.Item.ImageList.Images.Item(DrawListViewItemEventArgs.Item.ImageKey), x)
            Catch ex As Exception
            End Try
        Finally
        End Try
    End Sub

    Private Sub MoveListView_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles MoveListView.DrawItem
        Try
            DrawListItem(e)
        Catch ex As Exception
        End Try
    End Sub

#Region "Link / Select Methods"
    ''' <summary>
    ''' Moves the hover highlight as the pointer crosses rows. The first call only stores the mouse
    ''' position. Later calls ignore vertical moves of at most one pixel, such as Y 100 to 101. Once
    ''' the pointer reaches a different row, the row it left and the earlier hovered rows are given
    ''' their after-hover state and repainted, and the new row gets its hover state. _suppressHover
    ''' stops all of this without updating the stored position.
    ''' </summary>
    Friend Sub TrackHover(ByVal e As MouseEventArgs)

        Dim fahritem As ListViewItem

        Try
            If _mainForm.IsConnected Then Return

            If _lastMouseArgs IsNot Nothing Then
                If Math.Abs(_lastMouseArgs.Y - e.Y) <= 1 Then
                    _lastMouseArgs = e
                    Exit Sub
                Else
                    If _suppressHover Then
                        Return
                    End If

                    fahritem = MoveListView.GetItemAt(e.X, e.Y)

                    ' Both rows are needed to compare indexes; when either is missing, only
                    ' _hoverItem is updated below, so the next move starts from the current row.
                    If fahritem IsNot Nothing And _hoverItem IsNot Nothing Then
                        MyAccessors.GetForms.DragHintForm.Hide()
                        If fahritem.Index <> _hoverItem.Index Then
                            If _hoverItem IsNot Nothing Then
                                If _buttonHighlighted = False Then
                                    If _hoverItem.Index > -1 Then
                                        ' Index -1 means the item is no longer in the list, so its
                                        ' entry is not touched.
                                        _selectionStates(_hoverItem.Index) = AppSettings.ItemState.wasSelected
                                    End If
                                End If

                                MoveListView.Invalidate(_hoverItem.GetBounds(ItemBoundsPortion.Entire), False)

                                If _hoveredItems IsNot Nothing Then
                                    Dim lvwItemErased As ListViewItem
                                    For Each lvwItemErased In _hoveredItems
                                        ' Selected rows are skipped because their state is set by
                                        ' ItemSelectionChanged.
                                        If lvwItemErased.Selected = False Then
                                            If _buttonHighlighted = False Then
                                                If lvwItemErased.Index > -1 Then
                                                    _selectionStates(lvwItemErased.Index) = AppSettings.ItemState.wasSelected
                                                End If

                                            Else
                                                ' With the toolbar button highlighted, trail rows go
                                                ' back to Initial, except the row marked selNoHover
                                                ' by RestoreSelection, which keeps its state.
                                                If lvwItemErased.Index > -1 AndAlso _selectionStates(lvwItemErased.Index) <> AppSettings.ItemState.selNoHover Then
                                                    _selectionStates(lvwItemErased.Index) = AppSettings.ItemState.Initial
                                                End If

                                            End If
                                            MoveListView.Invalidate(lvwItemErased.GetBounds(ItemBoundsPortion.Entire), False)
                                        End If
                                    Next

                                    ' Keeps the trail short: at 6 entries the oldest 3 are
                                    ' dropped, leaving 3 before the new row is added.
                                    If _hoveredItems.Count > 5 Then
                                        _hoveredItems.RemoveRange(0, 3)
                                    End If

                                Else
                                    _hoveredItems = New List(Of ListViewItem)
                                End If

                                ' wenn item noch nicht selektiert ist in die Liste aufnehmen
                                If fahritem.Selected = False Then
                                    _hoveredItems.Add(fahritem)
                                End If

                                If fahritem.Selected Then
                                    _selectionStates(fahritem.Index) = AppSettings.ItemState.Selected

                                Else
                                    ' The selNoHover row keeps its mark while hovered, so the
                                    ' starting choice stays visible.
                                    If _selectionStates(fahritem.Index) <> AppSettings.ItemState.selNoHover Then
                                        _selectionStates(fahritem.Index) = AppSettings.ItemState.wasNoSelHover
                                    End If

                                End If

                                MoveListView.Invalidate(fahritem.GetBounds(ItemBoundsPortion.Entire), False)

                            End If
                        End If

                    End If

                    ' Updated even when the pointer is over empty space, which leaves _hoverItem
                    ' as Nothing until the next row is entered.
                    _hoverItem = fahritem

                End If
            End If
            _lastMouseArgs = e

        Catch ex As Exception
        End Try
    End Sub


    Private Sub MoveListView_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MoveListView.MouseMove
        Try
            If _mainForm.IsConnected Then Return

            TrackHover(e)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub MoveListView_DrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs) Handles MoveListView.DrawColumnHeader
        Try
            ' Only the rows are owner drawn; headers use the standard look.
            e.DrawDefault = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MoveListView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveListView.Click
        Try
            If _buttonHighlighted = True Then
                ' Puts back the toolbar button's normal image and text once a click lands in the
                ' list, which also changes how TrackHover resets rows from then on.
                MainWindowHelper.ApplyButtonImage(_mainForm.ts_Dir_HDV.ts_Dir_MouseHover, ImageResources.GetBitmapResource102, AppSettings.ResourceText03)
                _buttonHighlighted = False
            End If

        Catch ex As Exception
        End Try
    End Sub


    Private Sub MoveListView_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles MoveListView.ItemSelectionChanged
        Try
            ' Pending window messages are processed before the state update, so queued paints and
            ' input run first.
            Application.DoEvents()
            MyAccessors.GetForms.DragHintForm.Hide()

            If e.IsSelected = False Then
                ' The selection event decides the row's paint state, replacing whatever hover
                ' state TrackHover gave it.
                _selectionStates(e.ItemIndex) = AppSettings.ItemState.Initial
            Else
                _selectionStates(e.ItemIndex) = AppSettings.ItemState.Selected
                ' The main form gets the selected row index and the current top row index.
                _mainForm.PageCount = e.ItemIndex
                _mainForm.ItemCount = MoveListView.TopItem.Index
            End If

            MoveListView.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when a row is selected and it is not drawn in the disabled colour, or it
    ''' is the focused row during keyboard navigation; then any hint is hidden. For a
    ''' disabled-coloured row it shows a red hint 20 pixels right and 30 pixels below the row and
    ''' returns False. With nothing selected it also returns False.
    ''' </summary>
    Friend Function ShowSelectionWarning() As Boolean

        Dim tooltipLocation As New System.Drawing.Point
        Dim itemPosition As Point

        Try
            If MoveListView.SelectedItems.Count > 0 Then

                If MoveListView.SelectedItems.Item(0).ForeColor = AppSettings.DisabledTextColor And Not (_keyboardNavigation And MoveListView.SelectedItems.Item(0).Index = _focusedIndex) Then
                    itemPosition = New Point(0, 0)

                    itemPosition.X = MoveListView.SelectedItems.Item(0).Position.X
                    itemPosition.Y = MoveListView.SelectedItems.Item(0).Position.Y

                    ' The row position is in list coordinates, so it is converted to screen
                    ' coordinates because the hint is a separate top-level form.
                    tooltipLocation = MoveListView.PointToScreen(itemPosition)
                    tooltipLocation.X = tooltipLocation.X + 20
                    tooltipLocation.Y = tooltipLocation.Y + 30

                    ' The focused row gets the drag hint text and any other disabled row gets the
                    ' general message.
                    If MoveListView.SelectedItems.Item(0).Index = _focusedIndex Then
                        MyAccessors.GetForms.DragHintForm.lblTT.Text = AppSettings.DragHintText
                    Else
                        MyAccessors.GetForms.DragHintForm.lblTT.Text = AppSettings.ResourceText27

                    End If
                    MyAccessors.GetForms.DragHintForm.TopMost = True
                    MyAccessors.GetForms.DragHintForm.lblTT.Width = 180

                    MyAccessors.GetForms.DragHintForm.Width = 180
                    MyAccessors.GetForms.DragHintForm.Location = tooltipLocation
                    MyAccessors.GetForms.DragHintForm.lblTT.ForeColor = System.Drawing.Color.White
                    MyAccessors.GetForms.DragHintForm.lblTT.BackColor = System.Drawing.Color.Red
                    MyAccessors.GetForms.DragHintForm.Show()

                    ' Focus is returned to the list after the hint is shown, so keyboard input
                    ' keeps reaching it.
                    MoveListView.Focus()
                Else
                    ShowSelectionWarning = True
                    MyAccessors.GetForms.DragHintForm.Hide()

                End If
            End If

        Catch ex As Exception
        End Try

    End Function

    Private Sub Move_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MoveListView.KeyUp
        Try

            ' Any key release switches drawing back to the mouse palette and removes the hint.
            _keyboardNavigation = False
            MyAccessors.GetForms.DragHintForm.Hide()

            _dialogForm.OkButton.Text = "GoDown"

            _lastKeyArgs = e

            ' Repaints the whole dialog, so every owner-drawn row is redrawn with the palette that
            ' matches the cleared keyboard flag.
            ParentForm.Refresh()
        Catch ex As Exception
        End Try
    End Sub

#End Region
End Class
