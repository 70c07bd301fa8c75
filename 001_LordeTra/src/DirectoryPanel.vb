' Hosts a list view of rows with their own context menu, and hands most of the real work to the
' owning frmMain and its helpers (ScanState, Browser, FilePanelState, ViewRefresher). SetMainForm
' has to run before anything else, because nearly every handler reads _mainForm, and each
' handler's empty Catch turns a missing form into a silent no-op. During a file drag over the
' list, UpdateDragHover marks the row under the pointer: it saves the row's entry from _itemStates
' in _dragEffect and its index in _highlightIndex, then writes a drag state into both _itemStates
' and column 2. RestoreMarkedRow puts the saved state back when the pointer moves on, leaves or
' drops. DirTimer scrolls the list while the pointer is near its top or bottom edge, and
' _selectingFlag keeps the selection handler from re-entering itself. Many alias properties expose
' the same few fields and menu items under the names other code uses.
Partial Friend NotInheritable Class DirectoryPanel

    ''' <summary>
    ''' Assigned in SetMainForm; until then every handler that reads it throws inside its Try and
    ''' does nothing.
    ''' </summary>
    Friend _mainForm As LordeTra.frmMain
    ''' <summary>
    ''' Row under the pointer during a drag, from GetItemAt, so it is Nothing over empty space; a
    ''' selection change clears it, and HideHoverPreview stops early when it is Nothing.
    ''' </summary>
    Friend _hoverListItem As ListViewItem
    ''' <summary>
    ''' Sent as wParam by ScrollList on each DirTimer tick; UpdateDragHover sets 0 in the top scroll
    ''' zone and 1 in the bottom one.
    ''' </summary>
    Friend _scrollDirection As Integer                   '-> 0=up, 1=down
    ''' <summary>
    ''' UpdateDragHover compares the hovered row with this index so it does not mark the same row
    ''' twice, and DragExpandHover reads the row's column 1 from it; drop, leave and DragExpandHover
    ''' reset it to -1.
    ''' </summary>
    Friend _dragIndex As Integer = -1              '-> item index for hover selection
    ''' <summary>
    ''' ItemSelectionChanged skips loading a newly selected row whose index equals this value; other
    ''' code writes it through PreviousIndex.
    ''' </summary>
    Friend _lastSelectedIndex As Integer = -1              '-> currently selected item when selection changed event runs
    ''' <summary>
    ''' Row index used by double-click, the context menu, clicks and paste; at -1 their Items(-1)
    ''' lookups throw and the handler's Catch ends them.
    ''' </summary>
    Friend _selectedIndex As Integer = -1              '-> currently selected item index for context menu
    Friend _dropTargetItem As ListViewItem = Nothing
    Friend _pendingTicks As Long = 0
    Friend _hoverStartIndex As Integer = -1
    Friend _hoverEndIndex As Integer = -1
    Friend _selectedItems As List(Of ListViewItem)
    Friend _lastMouseArgs As MouseEventArgs = Nothing
    ''' <summary>
    ''' Row that currently shows a drag state in place of its own; -1 means none. RestoreMarkedRow
    ''' resets it to -1, so at most one row is marked at a time.
    ''' </summary>
    Friend _highlightIndex As Integer = -1
    ''' <summary>
    ''' State the marked row had before it was marked, saved from _itemStates so RestoreMarkedRow
    ''' can write it back.
    ''' </summary>
    Friend _dragEffect As AppSettings.ItemState
    ''' <summary>
    ''' Application.DoEvents and the reselect in ItemSelectionChanged can raise that event again
    ''' while it is running; this flag makes those nested calls return at once, and both the normal
    ''' path and the Catch clear it.
    ''' </summary>
    Friend _selectingFlag As Boolean = False           '-> changing selection
    ''' <summary>
    ''' While set, double-click does nothing and selecting a different row snaps the selection back
    ''' to _selectedIndex; Escape and DragExpandHover clear it.
    ''' </summary>
    Friend _suppressSelect As Boolean = False
    ''' <summary>
    ''' Set once a file drag has hovered a row, so MouseLeave resets colours and hides the drag hint
    ''' only after such a drag.
    ''' </summary>
    Friend _dragActive As Boolean = False
    ''' <summary>
    ''' Consumed by the next list click, which then shows the alternate hover-button image instead
    ''' of toggling; DragExpandHover clears it.
    ''' </summary>
    Friend _pendingCheck As Boolean = False
    ''' <summary>
    ''' Records that a hover button shows the alternate image set on DragEnter or click; DragLeave
    ''' and the next click use it to switch the image back.
    ''' </summary>
    Friend _checkDirty As Boolean = False
    ''' <summary>
    ''' Keeps ScanState.TrackMouse from being entered again while a previous call is still running.
    ''' </summary>
    Friend _mouseBusy As Boolean = False
    ''' <summary>
    ''' Copy or move state of the last marked row; DragExpandHover opens the row in newAdd mode when
    ''' it is dragCopy.
    ''' </summary>
    Friend _lastEffect As AppSettings.ItemState
    ''' <summary>
    ''' One ItemState per row, indexed like DirListView.Items; the drag and click code keeps it in
    ''' step with the code number in each row's column 2.
    ''' </summary>
    Friend _itemStates As ArrayList
    Friend _itemBackups As ArrayList
    ''' <summary>
    ''' Created by SetMainForm; it rebuilds the list with FillItemsForView and reselects rows by
    ''' their column 3 text.
    ''' </summary>
    Friend _helper As ViewRefresher
    ''' <summary>
    ''' Replaced with a new dispatcher on each SaveItem click.
    ''' </summary>
    Friend _findHelper As ActivationDispatcher
    ''' <summary>
    ''' LinkIndex column 1 of each row, indexed like the list rows and filled with _itemStates.
    ''' </summary>
    Friend _itemIndents As ArrayList
    ''' <summary>
    ''' Row to select and top row to show after the list is rebuilt; -1 means none.
    ''' </summary>
    Friend _savedSelection As Integer = -1
    Friend _savedTopIndex As Integer = -1
    Friend OnScreenEffects As Boolean = False
    Friend HighlightActive As Boolean = False
    Friend IsEditing As Boolean = False

#Region "Other Names"

    ' The commands MainWindowHelper.SetToolbarState turns off for a disabled row are the folder
    ' commands of this panel's menu; in the Dates view the menu itself is hidden for such a row.
    Friend ReadOnly Property AddButton() As ToolStripMenuItem
        Get
            ' The button-named properties return context menu items whose own names differ:
            ' AddButton is NewDirItem, whose click opens the multi-search.
            Return NewDirItem
        End Get
    End Property
    Friend ReadOnly Property RemoveButton() As ToolStripMenuItem
        Get
            ' DeleteItem deletes the selected link unless the search box is showing.
            Return DeleteItem
        End Get
    End Property
    Friend ReadOnly Property MoveUpButton() As ToolStripMenuItem
        Get
            ' CutItem puts the selection on the clipboard and sets ResultState to New for the
            ' later paste.
            Return CutItem
        End Get
    End Property
    Friend ReadOnly Property MoveDownButton() As ToolStripMenuItem
        Get
            ' PasteItem is enabled when the menu opens only if the link clipboard holds something.
            Return PasteItem
        End Get
    End Property
    Friend ReadOnly Property ClearButton() As ToolStripMenuItem
        Get
            ' RenameItem shows the search box and focuses it.
            Return RenameItem
        End Get
    End Property
    Friend ReadOnly Property StartButton() As ToolStripMenuItem
        Get
            ' SaveItem runs a new ActivationDispatcher.
            Return SaveItem
        End Get
    End Property
    Friend ReadOnly Property DetailPanel() As ContextMenuStrip
        Get
            ' The menu whose Opening handler decides which items are shown and enabled.
            Return DirContextMenu
        End Get
    End Property

    ' The files that reach this panel through frmMain name its state and menu items their own way;
    ' each name below is the field or control declared above or in the designer file.

    Friend Property CurrentIndex() As Integer
        Get
            ' This property and the six after it all read and write _selectedIndex, so a write
            ' through any one changes what the others return.
            Return _selectedIndex
        End Get
        Set(ByVal value As Integer)
            _selectedIndex = value
        End Set
    End Property
    Friend Property SelectedIndex() As Integer
        Get
            Return _selectedIndex
        End Get
        Set(ByVal value As Integer)
            _selectedIndex = value
        End Set
    End Property
    Friend Property mainSelectedIndex() As Integer
        Get
            Return _selectedIndex
        End Get
        Set(ByVal value As Integer)
            _selectedIndex = value
        End Set
    End Property
    Friend Property SelectedRowIndex() As Integer
        Get
            Return _selectedIndex
        End Get
        Set(ByVal value As Integer)
            _selectedIndex = value
        End Set
    End Property
    Friend Property SelectedLinkIndex() As Integer
        Get
            Return _selectedIndex
        End Get
        Set(ByVal value As Integer)
            _selectedIndex = value
        End Set
    End Property
    Friend Property Selection() As Integer
        Get
            Return _selectedIndex
        End Get
        Set(ByVal value As Integer)
            _selectedIndex = value
        End Set
    End Property
    Friend Property FocusIndex() As Integer
        Get
            Return _selectedIndex
        End Get
        Set(ByVal value As Integer)
            _selectedIndex = value
        End Set
    End Property
    Friend Property PreviousIndex() As Integer
        Get
            ' Exposes _lastSelectedIndex, which ItemSelectionChanged compares with each newly
            ' selected row.
            Return _lastSelectedIndex
        End Get
        Set(ByVal value As Integer)
            _lastSelectedIndex = value
        End Set
    End Property
    Friend Property HoverIndex() As Integer
        Get
            ' This property and the four after it share _dragIndex; setting one to a row index
            ' makes UpdateDragHover treat that row as already marked and skip it.
            Return _dragIndex
        End Get
        Set(ByVal value As Integer)
            _dragIndex = value
        End Set
    End Property
    Friend Property LastHoverIndex() As Integer
        Get
            Return _dragIndex
        End Get
        Set(ByVal value As Integer)
            _dragIndex = value
        End Set
    End Property
    Friend Property itemHover() As Integer
        Get
            Return _dragIndex
        End Get
        Set(ByVal value As Integer)
            _dragIndex = value
        End Set
    End Property
    Friend Property CurrentLinkIndex() As Integer
        Get
            Return _dragIndex
        End Get
        Set(ByVal value As Integer)
            _dragIndex = value
        End Set
    End Property
    Friend Property SelectedCellIndex() As Integer
        Get
            Return _dragIndex
        End Get
        Set(ByVal value As Integer)
            _dragIndex = value
        End Set
    End Property
    Friend Property ItemStates() As ArrayList
        Get
            ' ItemStates and RowStates hand out the same list; a replacement has to be indexed
            ' like DirListView's rows, because the drag and click code indexes it by row index.
            Return _itemStates
        End Get
        Set(ByVal value As ArrayList)
            _itemStates = value
        End Set
    End Property
    Friend Property RowStates() As ArrayList
        Get
            Return _itemStates
        End Get
        Set(ByVal value As ArrayList)
            _itemStates = value
        End Set
    End Property
    Friend Property ItemIndents() As ArrayList
        Get
            Return _itemIndents
        End Get
        Set(ByVal value As ArrayList)
            _itemIndents = value
        End Set
    End Property
    Friend Property SavedSelection() As Integer
        Get
            Return _savedSelection
        End Get
        Set(ByVal value As Integer)
            _savedSelection = value
        End Set
    End Property
    Friend Property SavedTopIndex() As Integer
        Get
            Return _savedTopIndex
        End Get
        Set(ByVal value As Integer)
            _savedTopIndex = value
        End Set
    End Property
    Friend Property PreviouslySelectedItems() As List(Of ListViewItem)
        Get
            Return _selectedItems
        End Get
        Set(ByVal value As List(Of ListViewItem))
            _selectedItems = value
        End Set
    End Property
    Friend Property CurrentItem() As ListViewItem
        Get
            Return _hoverListItem
        End Get
        Set(ByVal value As ListViewItem)
            _hoverListItem = value
        End Set
    End Property
    Friend Property PreviousTickCount() As Long
        Get
            Return _pendingTicks
        End Get
        Set(ByVal value As Long)
            _pendingTicks = value
        End Set
    End Property
    Friend Property PreviousMouseMoveArgs() As MouseEventArgs
        Get
            Return _lastMouseArgs
        End Get
        Set(ByVal value As MouseEventArgs)
            _lastMouseArgs = value
        End Set
    End Property
    Friend Property IsBusy() As Boolean
        Get
            ' Setting IsBusy from outside makes ItemSelectionChanged ignore selection events until
            ' it is cleared again.
            Return _selectingFlag
        End Get
        Set(ByVal value As Boolean)
            _selectingFlag = value
        End Set
    End Property
    Friend Property IsDragging() As Boolean
        Get
            Return _dragActive
        End Get
        Set(ByVal value As Boolean)
            _dragActive = value
        End Set
    End Property
    Friend Property IsDirty() As Boolean
        Get
            Return _checkDirty
        End Get
        Set(ByVal value As Boolean)
            _checkDirty = value
        End Set
    End Property
    Friend Property Refresher() As ViewRefresher
        Get
            ' Refresher and ListBuilder share _helper, so replacing it changes which refresher
            ' double-click and OnSaveClick rebuild the list with.
            Return _helper
        End Get
        Set(ByVal value As ViewRefresher)
            _helper = value
        End Set
    End Property
    Friend Property ListBuilder() As ViewRefresher
        Get
            Return _helper
        End Get
        Set(ByVal value As ViewRefresher)
            _helper = value
        End Set
    End Property
    Friend Property Dispatcher() As ActivationDispatcher
        Get
            ' A SaveItem click overwrites whatever was assigned here.
            Return _findHelper
        End Get
        Set(ByVal value As ActivationDispatcher)
            _findHelper = value
        End Set
    End Property
    Friend ReadOnly Property AutoSelectOption() As ToolStripMenuItem
        Get
            ' AutoSelectOption, DescriptionShow and ToolStripTrackSwitch all return HoverItem, the
            ' checkable item that DragEnter and list clicks read.
            Return HoverItem
        End Get
    End Property

    Friend ReadOnly Property DescriptionShow() As ToolStripMenuItem
        Get
            Return HoverItem
        End Get
    End Property

    Friend ReadOnly Property ToolStripTrackSwitch() As ToolStripMenuItem
        Get
            Return HoverItem
        End Get
    End Property

    Friend ReadOnly Property MarkScript() As ToolStripMenuItem
        Get
            ' MarkScript, ShowAllOption and OnlineCheckBox all return ExpandTreeItem, whose click
            ' runs OnSaveClick.
            Return ExpandTreeItem
        End Get
    End Property

    Friend ReadOnly Property ShowAllOption() As ToolStripMenuItem
        Get
            Return ExpandTreeItem
        End Get
    End Property

    Friend ReadOnly Property OnlineCheckBox() As ToolStripMenuItem
        Get
            Return ExpandTreeItem
        End Get
    End Property

    ' The main form hides the "open" item (it opens the row like a double-click) in the views
    ' that have nothing to open.
    Friend ReadOnly Property OpenFolderItem() As ToolStripMenuItem
        Get
            ' The Opening handler shows this item only for rows whose column 1 is -3 or -2.
            Return ExpandSingleItem
        End Get
    End Property

    Friend ReadOnly Property ItemsListView() As ListView
        Get
            ' ItemsListView and RightList are both the panel's own DirListView.
            Return DirListView
        End Get
    End Property

    Friend ReadOnly Property RightList() As ListView
        Get
            Return DirListView
        End Get
    End Property

    ''' <summary>
    ''' True while the Alt key is held; hover then leaves the selection alone.
    ''' </summary>
    Friend ReadOnly Property AltKeyDown() As Boolean
        Get
            ' A bit test, so it is also true with other modifiers held: with Ctrl+Alt,
            ' ModifierKeys includes the Alt bit and the result is True.
            Return (Control.ModifierKeys And Keys.Alt) = Keys.Alt
        End Get
    End Property

    Friend Sub SetOwnerForm(ByVal frmMain As LordeTra.frmMain)
        SetMainForm(frmMain)
    End Sub

    Friend Sub showMarked(ByVal sender As Object, ByVal e As EventArgs)
        ' showMarked and fsCollapseLinksTree do the same as clicking ExpandTreeItem.
        OnSaveClick(sender, e)
    End Sub

    Friend Sub fsCollapseLinksTree(ByVal sender As Object, ByVal e As EventArgs)
        OnSaveClick(sender, e)
    End Sub

    Friend Sub showDescription(ByVal sender As Object, ByVal e As EventArgs)
        ' Same as clicking HoverItem.
        OnHoverClick(sender, e)
    End Sub

#End Region

    Public Sub New()
        Try
            Me.InitializeComponent()
            ' WinForms accepts a Transparent BackColor only once SupportsTransparentBackColor is
            ' set, so this style must come before the BackColor assignment below.
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            ' Double-buffered user painting lets the Paint handler draw the background through
            ' PaintHelper without flicker.
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            Me.DoubleBuffered = True
            Me.UpdateStyles()

            Me.BackColor = Color.Transparent
            ' Owner drawing makes the list raise DrawItem and DrawColumnHeader; rows are drawn by
            ' ScanState.DrawListItem and the header by this class.
            Me.DirListView.OwnerDraw = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Declared with an Integer window handle, so ScrollList converts the list's handle with
    ''' ToInt32.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32" Alias _
        "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg _
        As Integer, ByVal wParam As Integer, ByRef lParam As Object) As Integer

    Public Sub SetMainForm(ByVal frmMain As LordeTra.frmMain)
        Try
            _mainForm = frmMain
            ' The refresher is bound to the form given here, so calling this again with another
            ' form also replaces the refresher.
            _helper = New ViewRefresher(_mainForm)

        Catch ex As Exception

        End Try
    End Sub

#Region "Tab List"

    Private Sub t_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles DirListView.DoubleClick
        Try
            ' A double-click while selection is suppressed opens nothing.
            If _suppressSelect Then Exit Sub

            _mainForm.ScanState.OpenItem(_selectedIndex)

            Dim u1 As String
            Dim u2 As String

            ' The column 3 texts of the top row and the selected row are read before the rebuild,
            ' because the rebuild replaces the items and their indexes may change.
            u1 = CType(Me.DirListView.TopItem.SubItems(3), ListViewItem.ListViewSubItem).Text
            u2 = CType(Me.DirListView.Items(_selectedIndex).SubItems(3), ListViewItem.ListViewSubItem).Text

            _helper.FillItemsForView(True, CStr(-1))
            ' Finds the rows by the texts saved above, so the view shows the same top row and
            ' selection as before.
            _helper.SelectItemsByText(u1, u2)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DirListView.KeyDown
        Try
            If _mainForm.IsConnected Then Exit Sub

            ' KeyUp clears this again, so it holds a key event only while a key is down.
            _mainForm.LastKeyEvent = e
            _mainForm.Browser.UpdateModifierKeys(e, True)

            ' Ctrl or Shift with any key turns on highlight mode, before the shortcuts below are
            ' checked.
            If e.Control Or e.Shift Then _mainForm.Browser.EnableHighlightMode()

            ' Each Ctrl shortcut shows the wait cursor around its action and exits, so
            ' FilePanelState and KeysActionSelectedItem never see Ctrl+C, X, V or A.
            If e.KeyCode = Keys.C And e.Control Then 'copy
                _mainForm.Cursor = Cursors.WaitCursor
                CopyItem_Click(Nothing, Nothing)
                _mainForm.Cursor = Cursors.Arrow
                Exit Sub

            ElseIf e.KeyCode = Keys.X And e.Control Then 'cut 
                _mainForm.Cursor = Cursors.WaitCursor
                CutItem_Click(Nothing, Nothing)
                _mainForm.Cursor = Cursors.Arrow
                Exit Sub

            ElseIf e.KeyCode = Keys.V And e.Control Then 'paste
                _mainForm.Cursor = Cursors.WaitCursor
                PasteItem_Click(Nothing, Nothing)
                _mainForm.Cursor = Cursors.Arrow
                Exit Sub

            ElseIf e.KeyCode = Keys.A And e.Control Then
                _mainForm.Cursor = Cursors.WaitCursor
                SelectAllItem_Click(Nothing, Nothing)
                _mainForm.Cursor = Cursors.Arrow
                Exit Sub
            End If

            ' All other keys go first to FilePanelState and then to this panel's own key actions.
            _mainForm.FilePanelState.HandleKeyDown(Me, e)

            KeysActionSelectedItem(e)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles DirListView.MouseEnter
        Try
            ' Runs before the IsConnected check, so the two panels are hidden even while
            ' connected.
            _mainForm.Browser.HideTwoPanels()

            If _mainForm.IsConnected Then Exit Sub

            ' Any installed filter is removed before a new one is installed for this list's
            ' handle.
            _mainForm.Browser.RemoveMessageFilter()

            Dim lvw As ListView = CType(sender, ListView)
            _mainForm.Browser.InstallMessageFilter(lvw.Handle)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles DirListView.MouseLeave
        Try
            If _mainForm.IsConnected Then Exit Sub

            _mainForm.ScanState.ClearHover()
            _mainForm.Browser.RemoveMessageFilter()

            ' Colours and the drag hint are reset here only if a drag has hovered a row.
            If _dragActive Then
                ResetItemColors(DirListView)
                MyAccessors.GetForms().DragHintForm.Hide()
                _dragActive = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DirTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles DirTimer.Tick
        Try
            ' Scrolls one step per tick; UpdateDragHover switches the timer on in the edge zones
            ' and off elsewhere.
            ScrollList(DirListView, _scrollDirection)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_DragDrop(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DragEventArgs) Handles DirListView.DragDrop
        Try
            If _mainForm.IsConnected Then Exit Sub

            Me.Cursor = Cursors.WaitCursor

            _mainForm.StatusBox.Text = String.Empty

            ' HideHoverPreview may call DragExpandHover, which reads _dragIndex, so _dragIndex is
            ' reset only after this call.
            HideHoverPreview()
            Me.DirTimer.Enabled = False
            _dragIndex = -1
            ' Undoes the IsChecked that DragEnter set.
            _mainForm.IsChecked = False

            Me.Cursor = Cursors.Arrow
        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles DirListView.DragLeave
        Try
            If _mainForm.IsConnected Then Exit Sub

            ' Puts the hover button images back if DragEnter had switched them.
            If _checkDirty Then
                MainWindowHelper.ApplyButtonImage(_mainForm.TreeOptionsValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                MainWindowHelper.ApplyButtonImage(_mainForm.ScanOptionsValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                _checkDirty = False
            End If

            ' The marked row gets its saved state back before the colours of all rows are reset.
            RestoreMarkedRow()

            ResetItemColors(DirListView)
            MyAccessors.GetForms().DragHintForm.Hide()
            Me.DirTimer.Enabled = False
            _dragIndex = -1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_DragEnter(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.DragEventArgs) Handles DirListView.DragEnter
        Try
            If _mainForm.IsConnected Then Exit Sub

            _mainForm.IsChecked = True

            ' With HoverItem checked, entering a drag switches both hover buttons to the alternate
            ' image and records that in _checkDirty.
            If Me.HoverItem.Checked Then
                _checkDirty = True
                MainWindowHelper.ApplyButtonImage(_mainForm.TreeOptionsValue.HoverButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText07)
                MainWindowHelper.ApplyButtonImage(_mainForm.ScanOptionsValue.HoverButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText07)
            End If

            ' Only data carrying a FileGroupDescriptor is accepted; anything else gets None.
            If e.Data.GetDataPresent("FileGroupDescriptor") Then
                _mainForm.StatusBox.Text = String.Empty

                ' Copy when KeyState has bit 8 and the source allows Copy, or whenever bit 4 is
                ' set; otherwise Move. For example KeyState 9 with Copy allowed gives Copy, and
                ' KeyState 1 gives Move.
                If ((e.KeyState And 8) = 8 And (e.AllowedEffect And DragDropEffects.Copy) = _
                  DragDropEffects.Copy) Or ((e.KeyState And 4) = 4) Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.Move
                End If

            Else
                e.Effect = DragDropEffects.None
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ScrollList(ByRef c As Control, ByRef direction As Integer)
        Try
            Dim i As Integer = c.Handle.ToInt32
            ' Sends message number 277 to the list with the scroll direction as wParam.
            Dim x As Integer = 277
            Dim y As Integer = direction '-> 0=up, 1=down
            Dim z As Object = vbNull
            SendMessage(i, x, y, z)
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub ResetItemColors(ByVal thisLvw As ListView)
        Try
            For I As Integer = 0 To thisLvw.Items.Count - 1
                ' Uses DirListView's background colour for whichever list is passed in.
                thisLvw.Items(I).BackColor = DirListView.BackColor
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RestoreMarkedRow()
        ' With no marked row this does nothing, so callers can call it whenever a drag ends or
        ' moves.
        If _highlightIndex > -1 Then
            ' Column 2 gets the numeric value of the saved state, matching the code the drag
            ' marking replaced.
            Me.DirListView.Items(_highlightIndex).SubItems(2).Text = CInt(_dragEffect)
            _itemStates(DirListView.Items(_highlightIndex).Index) = _dragEffect
            ' Repaints just that row's bounds without erasing.
            Me.DirListView.Invalidate( _
             Me.DirListView.Items(_highlightIndex).GetBounds(ItemBoundsPortion.Entire), False)
            _highlightIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Ends a drag hover. The marked row first gets its saved state back. Disabled rows and the
    ''' root row then only get their colours reset. In either hover-click mode the row is
    ''' expanded when ExpandOnDrop is set.
    ''' </summary>
    Friend Sub HideHoverPreview()
        Try
            If _mainForm.IsConnected Then Exit Sub

            MyAccessors.GetForms().DragHintForm.Hide()

            RestoreMarkedRow()

            ' With no hovered row, there is nothing more to do after the marked row is restored.
            If _hoverListItem Is Nothing Then Exit Sub

            ' For a disabled row or the root row, only the colours are reset and nothing is
            ' expanded.
            If _hoverListItem.ForeColor = AppSettings.DisabledTextColor Or _
            _hoverListItem.SubItems(1).Text = _mainForm.FilePanelState.RootText Then
                ResetItemColors(Me.DirListView)
                Exit Sub
            ElseIf _mainForm.KeyboardMode = LordeTra.frmMain.ScanModeInfo.hoverclick Or _mainForm.KeyboardMode = LordeTra.frmMain.ScanModeInfo.hoverclickplus Then
                ' Lets queued messages, such as the repaint of the restored row, run before the
                ' expand starts.
                Application.DoEvents()
                ' In any other keyboard mode this method resets no colours.
                If _mainForm.FilePanelState.ExpandOnDrop Then DragExpandHover()
                ResetItemColors(Me.DirListView)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub DragExpandHover()
        Try
            Dim sIdxNext As Integer = -1
            For I As Integer = 0 To _mainForm.LeftListView.Items.Count - 1
                If _mainForm.LeftListView.Items(I).Selected Then
                    If sIdxNext = -1 Then
                        sIdxNext = I
                    End If
                End If
            Next
            ' The hovered row's column 1 is read through _dragIndex, which therefore must still
            ' hold that row here.
            Dim thisURL As String = Me.DirListView.Items(_dragIndex).SubItems(1).Text
            Dim oj As New SelectionActions(_mainForm)
            Dim eWp As ViewMode = ViewMode.[New]
            ' A copy drag opens the row in newAdd mode, and a move in New, the same pairing Copy
            ' and Cut leave in ResultState.
            If _lastEffect = AppSettings.ItemState.dragCopy Then eWp = ViewMode.newAdd
            oj.RunAction(thisURL, eWp)

            ' Toolbar commands are enabled only when the left list has rows; the text passed is
            ' column 1 of the row at the main form's list-state selected index.
            If _mainForm.LeftListView.Items.Count > 0 Then
                _mainForm.Browser.SetToolbarState(True, DirListView.Items(_mainForm._listState._selectedIndex).SubItems(1).Text)
            Else
                _mainForm.Browser.SetToolbarState(False, DirListView.Items(_mainForm._listState._selectedIndex).SubItems(1).Text)
            End If
            _dragIndex = -1
            _pendingCheck = False
            _suppressSelect = False
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub UpdateDragHover(ByVal e As DragEventArgs)
        Try
            If _mainForm.IsConnected Then Exit Sub

            Dim l As Point = New Point(0, 0)
            l.X = e.X
            l.Y = e.Y
            Dim pt As Point = l
            ' Screen coordinates from the drag event are converted through the main form's list
            ' state, which the edge zones below are measured against.
            l = _mainForm._listState.PointToClient(l)
            _hoverListItem = Me.DirListView.GetItemAt(l.X, l.Y)
            ' The drag hint follows the pointer, 10 pixels left of it and 10 below.
            pt.X += -10
            pt.Y += 10
            MyAccessors.GetForms().DragHintForm.Show()
            MyAccessors.GetForms().DragHintForm.Location = pt

            ' Each edge zone is half a font height deep, using integer division. With Font.Height
            ' 16 and a client height of 300, y up to 8 scrolls up and y from 292 scrolls down.
            If l.Y <= _mainForm._listState.Font.Height \ 2 Then
                _scrollDirection = 0
                Me.DirTimer.Enabled = True
            ElseIf l.Y >= _mainForm._listState.ClientSize.Height - _mainForm._listState.Font.Height \ 2 Then
                _scrollDirection = 1
                Me.DirTimer.Enabled = True
            Else
                Me.DirTimer.Enabled = False
            End If

            ' Non-file drags get None here, after the timer and the hint have already been
            ' updated.
            If Not e.Data.GetDataPresent("FileGroupDescriptor") Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If

            If Not _hoverListItem Is Nothing Then
                If Not IsNothing(_hoverListItem) Then
                    If ((e.KeyState And 8) = 8 And (e.AllowedEffect And DragDropEffects.Copy) = _
                    DragDropEffects.Copy) Or ((e.KeyState And 4) = 4) Then
                        e.Effect = DragDropEffects.Copy
                    Else
                        e.Effect = DragDropEffects.Move
                    End If
                End If

                ' From here on, MouseLeave knows a drag has touched the list.
                _dragActive = True

                ' When the pointer moves to another row, that earlier row gets its own state back
                ' first.
                If _highlightIndex <> _hoverListItem.Index Then RestoreMarkedRow()

                ' On the same row, nothing is saved again; otherwise _dragEffect would take the
                ' drag state in place of the row's real one.
                If _dragIndex = _hoverListItem.Index Then Exit Sub
                DirListView.EndUpdate()
                _dragIndex = _hoverListItem.Index
                _lastEffect = e.Effect

                _highlightIndex = _hoverListItem.Index
                ' Saves the row's current state so RestoreMarkedRow can put it back.
                _dragEffect = _itemStates(_hoverListItem.Index)

                ' A disabled row is marked with code 9 and dragIllegal, whatever the effect.
                If _hoverListItem.ForeColor = AppSettings.DisabledTextColor Then
                    _hoverListItem.SubItems(2).Text = CStr(9)
                    _itemStates(_hoverListItem.Index) = AppSettings.ItemState.dragIllegal

                    Me.DirListView.Invalidate( _
                        Me.DirListView.Items(_hoverListItem.Index).GetBounds(ItemBoundsPortion.Entire), False)
                Else
                    ' Copy marks code 8 and dragCopy; move marks code 7 and dragMove.
                    If e.Effect = DragDropEffects.Copy Then
                        _lastEffect = AppSettings.ItemState.dragCopy
                        _hoverListItem.SubItems(2).Text = CStr(8)
                        _itemStates(_hoverListItem.Index) = AppSettings.ItemState.dragCopy
                    Else
                        _lastEffect = AppSettings.ItemState.dragMove
                        _hoverListItem.SubItems(2).Text = CStr(7)
                        _itemStates(_hoverListItem.Index) = AppSettings.ItemState.dragMove
                    End If

                    Me.DirListView.Invalidate( _
                        Me.DirListView.Items(_hoverListItem.Index).GetBounds(ItemBoundsPortion.Entire), False)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles DirListView.DragOver
        Try
            If _mainForm.IsConnected Then Exit Sub
            _mainForm.StatusBox.Text = String.Empty
            UpdateDragHover(e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_ItemSelectionChanged(ByVal sender As Object, ByVal e As ListViewItemSelectionChangedEventArgs) Handles DirListView.ItemSelectionChanged
        Try
            ' Selection events are ignored while connected or while the main form is updating.
            If _mainForm.IsConnected Or _mainForm.IsUpdating Then Exit Sub
            If _selectingFlag Then Exit Sub

            _selectingFlag = True
            _hoverListItem = Nothing
            ' Pumping messages here can raise this event again, and the flag makes that nested
            ' call return.
            Application.DoEvents()
            ' Deselecting a row other than the current one sets ProcessingFlag with a volatile
            ' write, so other threads see it at once, and switches off the selection state.
            If Not e.IsSelected Then
                If e.ItemIndex <> _selectedIndex Then
                    System.Threading.Thread.VolatileWrite(_mainForm.ProcessingFlag, 1)
                    _mainForm.ScanWorker.SetSelectionState(False)
                End If
            ElseIf _suppressSelect And _selectedIndex > -1 Then
                Me.DirListView.Items(_selectedIndex).Selected = True
            Else
                ' Loads a row only if it differs from the previous one; the scan worker's
                ' selection state is set only when the list is not sorted.
                If _lastSelectedIndex <> e.ItemIndex And _suppressSelect = False Then
                    System.Threading.Thread.VolatileWrite(_mainForm.ProcessingFlag, 1)
                    If _mainForm.IsSorted = False Then _mainForm.ScanWorker.SetSelectionState(True)
                    _mainForm.ScanState.LoadItem(e.ItemIndex)
                End If
            End If
            _selectingFlag = False
        Catch ex As Exception
            _selectingFlag = False
        End Try
    End Sub

    Private Sub listItems_DrawItem(ByVal sender As Object, ByVal e As DrawListViewItemEventArgs) Handles DirListView.DrawItem
        Try
            ' Rows are drawn entirely by ScanState, which reads the state code each row carries.
            _mainForm.ScanState.DrawListItem(e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DirListView.MouseMove
        Try
            If _mainForm.IsConnected Then Exit Sub
            ' Mouse moves that arrive while TrackMouse is still running are dropped.
            If Not _mouseBusy Then
                _mouseBusy = True
                _mainForm.ScanState.TrackMouse(e)
                _mouseBusy = False
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub DirListView_DrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs) Handles DirListView.DrawColumnHeader
        Try
            ' Only column 0 is drawn, since the Resize handler gives the other columns zero width.
            If e.ColumnIndex = 0 Then
                Using foreBrush As New SolidBrush(e.ForeColor)
                    e.Graphics.DrawString(e.Header.Text, e.Font, foreBrush, e.Bounds.X + 8, e.Bounds.Y + 3)
                End Using
                Using backBrush As New SolidBrush(e.BackColor)
                    ' The fill covers the caption drawn just above, so the visible caption is the
                    ' black one drawn last, over the grey line.
                    e.Graphics.FillRectangle(backBrush, e.Bounds.X, 0, e.Bounds.Width - 1, e.Bounds.Height - 1)
                End Using

                Using linePen As New Pen(Color.LightGray)
                    e.Graphics.DrawLine(linePen, e.Bounds.X + 1, e.Bounds.Height - 2, _
                     e.Bounds.X + e.Bounds.Width - 2, e.Bounds.Height - 2)
                End Using

                e.Graphics.DrawString(e.Header.Text, e.Font, Brushes.Black, e.Bounds.X + 8, _
                                      e.Bounds.Y + 3)

            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DirListView.KeyUp
        Try
            ' Ends the key event that KeyDown stored.
            _mainForm.LastKeyEvent = Nothing
            _mainForm.Browser.UpdateModifierKeys(e, False)
            _mainForm.FilePanelState.HandleKeyUp(Me, e)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Key Processing"

    Private Sub KeysActionSelectedItem(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = Keys.Escape Then
                ' Escape closes the current page, lifts selection suppression and hides the search
                ' box and tooltips.
                _mainForm.CurrentPage = ViewMode.close_
                _suppressSelect = False
                _mainForm.SearchBox.Visible = False
                _mainForm.ToolTipHelper.Active = False
                Exit Sub
            ElseIf e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
                Exit Sub
            End If

            If e.KeyCode = Keys.F2 Then
                _mainForm.ScanState.RenameSelected()
                Exit Sub
            End If

            If e.KeyCode = Keys.Insert And e.Control Then
                ' Ctrl+Insert does the same as clicking ExpandTreeItem.
                OnSaveClick(Nothing, e)
                Exit Sub
            End If

            If e.KeyCode = Keys.E And e.Control Then
                ' Ctrl+E opens the row like a double-click.
                Me.t_DoubleClick(Nothing, e)
                Exit Sub
            End If

            If e.KeyCode = Keys.L And e.Control Then
                ' Ctrl+L runs the EnableItem action.
                OnNewDirClick(Nothing, e)
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Context Menu - Multiple Tabs"

    Friend Sub OnSaveClick(ByVal sender As Object, ByVal e As EventArgs) Handles ExpandTreeItem.Click
        Try
            _mainForm.Cursor = Cursors.WaitCursor

            Dim u1 As String
            Dim u2 As String
            ' As in double-click, the top row and selected row are remembered by their column 3
            ' text before the list is rebuilt.
            u1 = Me.DirListView.TopItem.SubItems(3).Text
            u2 = Me.DirListView.Items(_selectedIndex).SubItems(3).Text


            _mainForm.Browser.UpdateCheckedMenuIcon()
            ' The row states are normalized before the rebuild, and FillItemsForView is called
            ' with False here rather than the True the double-click uses.
            _helper.NormalizeItemStates()

            _helper.FillItemsForView(False, CStr(-1))
            _helper.SelectItemsByText(u1, u2)

            _mainForm.Cursor = Cursors.Arrow

        Catch ex As Exception

        End Try
    End Sub

    Private Sub RenameItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RenameItem.Click
        Try
            _mainForm.Cursor = Cursors.WaitCursor
            ' Shows the search box and gives it focus, so typing goes straight into it.
            _mainForm.ScanState.ShowSearchBox(False)
            _mainForm.SearchBox.Focus()

            _mainForm.Cursor = Cursors.Arrow

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub OnHoverClick(ByVal sender As Object, ByVal e As EventArgs) Handles HoverItem.Click
        Try
            ' Any pending alternate image is dropped, as the image is set again below.
            _checkDirty = False

            ' In the AX_ view the tree-options button and this panel's own HoverItem are used; in
            ' other views the scan-options button and the PreviewProgress HoverItem are used.
            If _mainForm.PreviousView = AppSettings.ViewMode.AX_ Then
                ' Checked gives the selected row code 2 and Selected; unchecked gives code 5 and
                ' selNoHover. Either change happens only when RightListView has a selection.
                If _mainForm._listState.HoverItem.Checked Then
                    MainWindowHelper.ApplyButtonImage(_mainForm.TreeOptionsValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                    If _mainForm.RightListView.SelectedItems.Count > 0 Then
                        _mainForm.RightListView.Items(_selectedIndex).SubItems(2).Text = CStr(2)
                        _itemStates(_mainForm.RightListView.Items(_selectedIndex).Index) = AppSettings.ItemState.Selected
                    End If
                Else

                    If _mainForm.RightListView.SelectedItems.Count > 0 Then
                        _mainForm.RightListView.Items(_selectedIndex).SubItems(2).Text = CStr(5)
                        _itemStates(_mainForm.RightListView.Items(_selectedIndex).Index) = AppSettings.ItemState.selNoHover
                    End If

                    MainWindowHelper.ApplyButtonImage(_mainForm.TreeOptionsValue.HoverButton, ImageResources.GetBitmapResource104(), AppSettings.ResourceText04)
                End If

                Exit Sub
            End If

            If _mainForm.PreviewProgress.HoverItem.Checked Then
                MainWindowHelper.ApplyButtonImage(_mainForm.ScanOptionsValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                If _mainForm.RightListView.SelectedItems.Count > 0 Then
                    _mainForm.RightListView.Items(_selectedIndex).SubItems(2).Text = CStr(2)
                    _itemStates(_mainForm.RightListView.Items(_selectedIndex).Index) = AppSettings.ItemState.Selected
                End If
            Else

                If _mainForm.RightListView.SelectedItems.Count > 0 Then
                    _mainForm.RightListView.Items(_selectedIndex).SubItems(2).Text = CStr(5)
                    _itemStates(_mainForm.RightListView.Items(_selectedIndex).Index) = AppSettings.ItemState.selNoHover
                End If

                MainWindowHelper.ApplyButtonImage(_mainForm.ScanOptionsValue.HoverButton, ImageResources.GetBitmapResource104(), AppSettings.ResourceText04)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DirListView.Click
        Try
            ' A click while hovering changes nothing; otherwise one of three cases applies, tried
            ' in order.
            If Not _mainForm.IsHovering Then
                ' A click with a pending check just shows the alternate image and marks it dirty.
                If _pendingCheck Then
                    _pendingCheck = False
                    _checkDirty = True
                    If _mainForm.PreviousView = AppSettings.ViewMode.AX_ Then
                        MainWindowHelper.ApplyButtonImage(_mainForm.TreeOptionsValue.HoverButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText07)
                    Else
                        MainWindowHelper.ApplyButtonImage(_mainForm.ScanOptionsValue.HoverButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText07)
                    End If
                ElseIf _checkDirty Then
                    If _mainForm.PreviousView = AppSettings.ViewMode.AX_ Then
                        MainWindowHelper.ApplyButtonImage(_mainForm.TreeOptionsValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                    Else
                        MainWindowHelper.ApplyButtonImage(_mainForm.ScanOptionsValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                    End If
                    _checkDirty = False
                    HoverItem.Checked = True
                ElseIf HoverItem.Checked Then
                    If _mainForm.PreviousView = AppSettings.ViewMode.AX_ Then
                        MainWindowHelper.ApplyButtonImage(_mainForm.TreeOptionsValue.HoverButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText07)
                    Else
                        MainWindowHelper.ApplyButtonImage(_mainForm.ScanOptionsValue.HoverButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText07)
                    End If
                    _checkDirty = True
                    ' TryParse also stores the parsed value in the main form's RowCount, or 0 if
                    ' parsing fails. Column 1 "-2" gives code 4 and disabled, "12" gives code 5
                    ' and selNoHover, and "abc" leaves the row as it is.
                    If Integer.TryParse(DirListView.Items(_selectedIndex).SubItems(1).Text, _mainForm.RowCount) Then
                        If CInt(DirListView.Items(_selectedIndex).SubItems(1).Text) <= -1 Then
                            DirListView.Items(_selectedIndex).SubItems(2).Text = CStr(4)
                            _itemStates(_selectedIndex) = AppSettings.ItemState.disabled
                        Else
                            DirListView.Items(_selectedIndex).SubItems(2).Text = CStr(5)
                            _itemStates(_selectedIndex) = AppSettings.ItemState.selNoHover
                        End If
                    End If
                    ' Repaints only the clicked row so its new code is drawn.
                    DirListView.Invalidate(DirListView.Items(_selectedIndex).GetBounds(ItemBoundsPortion.Entire), False)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ExpandSingleItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExpandSingleItem.Click
        Try
            ' Opens the row exactly as a double-click does.
            Me.t_DoubleClick(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub t_ShowContextMenu(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DirContextMenu.Opening
        Try
            ' Hidden by default; shown with its own caption only when column 1 parses to -3 or -2.
            ExpandSingleItem.Visible = False

            ' As in t_Click, the parse also overwrites the main form's RowCount.
            If Integer.TryParse(DirListView.Items(_selectedIndex).SubItems(1).Text, _mainForm.RowCount) Then
                If CDbl(DirListView.Items(_selectedIndex).SubItems(1).Text) = -3 Then
                    ExpandSingleItem.Text = AppSettings.ResourceText94
                    ExpandSingleItem.Visible = True
                ElseIf CDbl(DirListView.Items(_selectedIndex).SubItems(1).Text) = -2 Then
                    ExpandSingleItem.Text = AppSettings.ResourceText95
                    ExpandSingleItem.Visible = True
                End If
            End If

            'paste

            Try
                ' A failure reading the clipboard leaves PasteItem's Enabled as it was, while the
                ' rest of the menu is already set.
                If _mainForm.Session2.LinkClipboard.GetCount = 0 Then
                    PasteItem.Enabled = False
                Else
                    PasteItem.Enabled = True
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Top Menu"

    Private Sub PasteItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PasteItem.Click
        Try
            If _mainForm.Session2.LinkClipboard.GetCount > 0 Then
                _mainForm.Cursor = Cursors.WaitCursor

                Dim a1 As New SelectionActions(_mainForm)
                ' Pastes onto column 1 of the selected row with the ResultState that Copy (newAdd)
                ' or Cut (New) left. The clipboard store is flushed only when the paste succeeds,
                ' so a failed paste keeps its contents.
                If a1.TryProcessSelection(_mainForm.RightListView.Items(_selectedIndex).SubItems(1).Text, _mainForm.ResultState, AppSettings.Heading) Then
                    _mainForm.Session2.LinkClipboard.Store.Flush(False)
                End If
            End If

            _mainForm.Cursor = Cursors.Arrow
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SelectAllItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllItem.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The main UI is disabled while the selection is captured and enabled again
            ' afterwards.
            _mainForm.Browser.DisableMainUi()
            _mainForm.ProxyStore.CaptureSelection()
            _mainForm.Browser.EnableMainUi()

            Me.Cursor = Cursors.Arrow

        Catch ex As Exception

        End Try
    End Sub

    Private Sub CopyItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyItem.Click
        Try
            _mainForm.Cursor = Cursors.WaitCursor
            _mainForm.Browser.DisableMainUi()
            ' The selection is captured before the files are copied, because the copy works from
            ' what was captured.
            _mainForm.ProxyStore.CaptureSelection()

            Dim a1 As New MainFormActions(_mainForm)
            a1.CopyFilesToClipboard()
            a1.RunBatchUpdate()
            _mainForm.Browser.EnableMainUi()

            ' newAdd marks the clipboard contents as a copy for the next paste.
            _mainForm.ResultState = ViewMode.newAdd

            _mainForm.LeftListView.Invalidate()

            _mainForm.Cursor = Cursors.Arrow

        Catch ex As Exception

        End Try
    End Sub

    Private Sub CutItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CutItem.Click
        Try

            _mainForm.Cursor = Cursors.WaitCursor

            Dim a1 As New MainFormActions(_mainForm)

            _mainForm.Browser.DisableMainUi()
            _mainForm.ProxyStore.CaptureSelection()
            a1.CopyFilesToClipboard()
            a1.RunBatchUpdate()

            ' Cut goes through the same steps as Copy; only this ResultState value of New differs.
            _mainForm.ResultState = ViewMode.[New]
            _mainForm.Browser.EnableMainUi()

            _mainForm.LeftListView.Invalidate()

            _mainForm.Cursor = Cursors.Arrow
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Bottom Enable"

    Friend Sub OnNewDirClick(ByVal sender As Object, ByVal e As EventArgs) Handles EnableItem.Click
        Try
            _mainForm.Cursor = Cursors.WaitCursor

            ' Does nothing while the search box is visible; the same holds for NewDirItem and
            ' DeleteItem below.
            If _mainForm.SearchBox.Visible = False Then _mainForm.ScanState.ShowFrequencyList()

            _mainForm.Cursor = Cursors.Arrow

        Catch ex As Exception

        End Try
    End Sub

    Private Sub NewDirItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewDirItem.Click
        Try
            _mainForm.Cursor = Cursors.WaitCursor
            If _mainForm.SearchBox.Visible = False Then _mainForm.ScanState.ShowMultiSearch()
            _mainForm.Cursor = Cursors.Arrow
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DeleteItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteItem.Click
        Try
            _mainForm.Cursor = Cursors.WaitCursor
            If _mainForm.SearchBox.Visible = False Then _mainForm.ScanState.DeleteSelectedLink()
            _mainForm.Cursor = Cursors.Arrow
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Class Extras"

    Private Sub ResizeLvw_Dir_Column(ByVal sender As Object, ByVal e As EventArgs) Handles DirListView.Resize
        Try
            'turn off column header 
            If Me.DirListView.Columns.Count > 0 Then
                ' Columns 1 to 4 are hidden by zero width; with fewer than five columns this
                ' throws before column 0 is widened.
                For I As Integer = 1 To 4
                    Me.DirListView.Columns(I).Width = 0
                Next
                ' Column 0 fills the client width, less 3 pixels.
                Me.DirListView.Columns(0).Width = Me.DirListView.ClientSize.Width - 3
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SaveItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveItem.Click
        Try
            ' A new dispatcher is made on each click rather than reused.
            _findHelper = New ActivationDispatcher(_mainForm)
            _findHelper.HandleActivation()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub g_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
        ' The same panel hiding as the list's own MouseEnter, for the part of the panel outside
        ' the list.
        _mainForm.Browser.HideTwoPanels()
    End Sub

    Private Sub uc_SchDir_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Try
            ' Draws the background that the transparent back colour and user painting set up in
            ' the constructor.
            PaintHelper.DrawBackground(e.Graphics, Me)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub FindItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindItem.Click
        Try
            ' The find panel is shown only if hidden, and its text box gets focus either way.
            If _mainForm.FindPanel.Visible = False Then _mainForm.CacheState.ShowFindPanel()
            _mainForm.FindPanel.FindTextBox.Focus()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SaveFolderItem_Click(ByVal s As System.Object, ByVal e As System.EventArgs) Handles SaveFolderItem.Click
        Try
            ' Outside the AX_ view a message bar is shown and no files are changed; in AX_ the
            ' file changes are run.
            If _mainForm.PreviousView <> AppSettings.ViewMode.AX_ Then
                _mainForm.Archive.ShowMessageCore("save hover item  (&Text) as...", "AsText", MessageBar.MessageButtons.Normal, -1, -1, True)
                Exit Sub
            End If

            Dim a As New FileOperationRunner(_mainForm)
            a.ExecuteFileChanges()

        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
