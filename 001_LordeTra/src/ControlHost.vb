''' <summary>
''' The file-list panel of the Folders, Find and Organize tabs (frmMain File_HDV/Grabber,
''' File_FIND/Tracker, File_ORG/Navigator). It holds the result ListView that frmMain reaches as
''' LeftListView, its context menu, and the per-row state the list controllers read through
''' frmMain.FilePanelState. Mouse, selection and drawing work is done by frmMain.ProxyStore
''' (ResultsListController); the menu commands act on the selected rows.
''' </summary>
Public Class ControlHost
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents ResultListView As ListView
    Friend WithEvents ItemMenu As ContextMenuStrip
    Friend WithEvents ActionMenuItem, OpenMenuItem, EditMenuItem, CopyMenuItem, CutItem, PasteItem, MoveMenuItem, MoveUpItem, MoveDownItem, RenameMenuItem, DeleteMenuItem, SelectAllItem, ExportMenuItem, ImportMenuItem, PrintItem, PropertiesMenuItem, RefreshItem, PreviousMenuItem, NextMenuItem As ToolStripMenuItem
    ' Check items of the same menu.
    Friend WithEvents mnuShowPreview, HoverOption, ToolStripTrackSwitch1, ResultDetailsOption, mnu_ReadMarkEnable, NoHeadingMenuItem As ToolStripMenuItem
    Friend WithEvents OpenSeparator, CopySeparator, DeleteSeparator, PropertiesSeparator As ToolStripSeparator

    ' Other names the code uses for the list and the menu items above.
    Friend WithEvents LeftList, ItemList, FileListView, ResultsListView, lstResults As ListView
    Friend WithEvents OpenItem, EditItem, CopyItem, RenameItem, DeleteItem, ExportItem, ImportItem, PropertiesItem As ToolStripMenuItem

    ' Per-row state of the list (one AppSettings.ItemState per row) and the hover bookkeeping
    ' ResultsListController keeps here.
    Friend ItemStates As New ArrayList
    Friend Items As New ArrayList
    Friend Markers As New ArrayList
    Friend Selections As New ArrayList
    Friend LastSelected As ArrayList
    Friend MouseDownPrev As ListViewItem
    Friend LastMousePosition As MouseEventArgs
    Friend LastRefreshTicks As Long
    Friend CurrentlySelectedItemIndex As Integer = -1
    Friend SortColumn As Integer = -1
    Friend SortDirection As SortOrder = SortOrder.None
    Friend Waiter, IsShowing, IsListing, IsPreviewing, IsSearching, IsDirty, HighlightActive, ExpandOnDrop, bEditMode_Bookmarks, RecordSelectionOnly As Boolean
    Friend ErrorFilterCount, WordCount As Integer
    Friend RootText As String = String.Empty
    Friend TitleEditor As ItemRenamer
    ''' <summary>Column widths: ListColumnWidths for the four-column lists, FindColumnWidths for the six-column Find list.</summary>
    Friend ListColumnWidths(3), FindColumnWidths(5) As String

    Public Sub New()
        ResultListView = New ListView()
        ResultListView.Dock = DockStyle.Fill
        ResultListView.View = View.Details
        ResultListView.FullRowSelect = True
        ResultListView.HideSelection = False
        ResultListView.OwnerDraw = True
        ItemMenu = New ContextMenuStrip()
        ActionMenuItem = New ToolStripMenuItem("Action") : OpenMenuItem = New ToolStripMenuItem("Open with")
        EditMenuItem = New ToolStripMenuItem("Edit") : CopyMenuItem = New ToolStripMenuItem("Copy")
        CutItem = New ToolStripMenuItem("Cut") : PasteItem = New ToolStripMenuItem("Paste")
        MoveMenuItem = New ToolStripMenuItem("Move") : MoveUpItem = New ToolStripMenuItem("Up")
        MoveDownItem = New ToolStripMenuItem("Down") : RenameMenuItem = New ToolStripMenuItem("Rename")
        DeleteMenuItem = New ToolStripMenuItem("Delete") : SelectAllItem = New ToolStripMenuItem("Select all")
        ExportMenuItem = New ToolStripMenuItem("Export") : ImportMenuItem = New ToolStripMenuItem("Import")
        PrintItem = New ToolStripMenuItem("Print") : PropertiesMenuItem = New ToolStripMenuItem("Properties")
        RefreshItem = New ToolStripMenuItem("Refresh") : PreviousMenuItem = New ToolStripMenuItem("Previous")
        NextMenuItem = New ToolStripMenuItem("Next")
        mnuShowPreview = New ToolStripMenuItem("Preview on hover") : HoverOption = New ToolStripMenuItem("Select on hover")
        ToolStripTrackSwitch1 = New ToolStripMenuItem("Track") : ResultDetailsOption = New ToolStripMenuItem("Details")
        mnu_ReadMarkEnable = New ToolStripMenuItem("Mark read") : NoHeadingMenuItem = New ToolStripMenuItem("No heading")
        ResultDetailsOption.Name = "ResultDetailsOption"
        For Each check As ToolStripMenuItem In New ToolStripMenuItem() {mnuShowPreview, HoverOption, ToolStripTrackSwitch1, ResultDetailsOption, mnu_ReadMarkEnable, NoHeadingMenuItem}
            check.CheckOnClick = True
        Next
        OpenSeparator = New ToolStripSeparator() : CopySeparator = New ToolStripSeparator()
        DeleteSeparator = New ToolStripSeparator() : PropertiesSeparator = New ToolStripSeparator()
        ItemMenu.Items.AddRange(New ToolStripItem() {ActionMenuItem, OpenMenuItem, EditMenuItem, OpenSeparator, CopyMenuItem, CutItem, PasteItem, CopySeparator, MoveMenuItem, MoveUpItem, MoveDownItem, RenameMenuItem, DeleteMenuItem, DeleteSeparator, SelectAllItem, ExportMenuItem, ImportMenuItem, PrintItem, RefreshItem, PreviousMenuItem, NextMenuItem, PropertiesSeparator, PropertiesMenuItem, mnuShowPreview, HoverOption, ToolStripTrackSwitch1, ResultDetailsOption, mnu_ReadMarkEnable, NoHeadingMenuItem})
        ResultListView.ContextMenuStrip = ItemMenu
        Controls.Add(ResultListView)
        LeftList = ResultListView : ItemList = ResultListView : FileListView = ResultListView
        ResultsListView = ResultListView : lstResults = ResultListView
        OpenItem = OpenMenuItem : EditItem = EditMenuItem : CopyItem = CopyMenuItem : RenameItem = RenameMenuItem
        DeleteItem = DeleteMenuItem : ExportItem = ExportMenuItem : ImportItem = ImportMenuItem : PropertiesItem = PropertiesMenuItem
    End Sub

    ''' <summary>Hands the panel its form; called from frmMain.New for each of the three panels.</summary>
    Friend Sub AttachMain(ByVal frm As frmMain)
        _mainForm = frm
        TitleEditor = New ItemRenamer(frm)
        For i As Integer = 0 To ListColumnWidths.Length - 1 : ListColumnWidths(i) = "120" : Next
        For i As Integer = 0 To FindColumnWidths.Length - 1 : FindColumnWidths(i) = "120" : Next
    End Sub

    ''' <summary>ResultsListController's name for the row states; the same list as ItemStates.</summary>
    Friend Property ListedItemsContexts() As ArrayList
        Get
            Return ItemStates
        End Get
        Set(ByVal value As ArrayList)
            ItemStates = value
        End Set
    End Property

    ''' <summary>The list's sorter; setting Nothing leaves the rows in the order they were added.</summary>
    Friend Property ActiveSorter() As IComparer
        Get
            Return ResultListView.ListViewItemSorter
        End Get
        Set(ByVal value As IComparer)
            ResultListView.ListViewItemSorter = value
        End Set
    End Property

    Friend Property Comparer() As IComparer
        Get
            Return ActiveSorter
        End Get
        Set(ByVal value As IComparer)
            ActiveSorter = value
        End Set
    End Property

    ''' <summary>Starts every row of the list again in the Initial state and repaints it.</summary>
    Friend Sub RefreshList()
        Dim states As New ArrayList
        For i As Integer = 0 To ResultListView.Items.Count - 1
            states.Add(AppSettings.ItemState.Initial)
        Next
        ItemStates = states
        ResultListView.Invalidate()
    End Sub

    ''' <summary>Unselects every row and puts its state back to Initial.</summary>
    Friend Sub ClearSelection()
        For Each item As ListViewItem In ResultListView.SelectedItems
            If item.Index < ItemStates.Count Then ItemStates(item.Index) = AppSettings.ItemState.Initial
        Next
        ResultListView.SelectedItems.Clear()
        ResultListView.Invalidate()
    End Sub

    ''' <summary>Marks the selected rows as visited before the selection moves on.</summary>
    Friend Sub SaveSelection()
        If LastSelected Is Nothing Then LastSelected = New ArrayList
        For Each item As ListViewItem In ResultListView.SelectedItems
            If item.Index < ItemStates.Count Then ItemStates(item.Index) = AppSettings.ItemState.wasSelected
            If Not LastSelected.Contains(item.Index) Then LastSelected.Add(item.Index)
        Next
    End Sub

    Private Sub StepSelection(ByVal offset As Integer)
        If ResultListView.Items.Count = 0 Then Return
        Dim index As Integer = 0
        If ResultListView.SelectedItems.Count > 0 Then index = ResultListView.SelectedItems(0).Index + offset
        If index < 0 Or index >= ResultListView.Items.Count Then Return
        SaveSelection()
        ResultListView.SelectedItems.Clear()
        ResultListView.Items(index).Selected = True
        ResultListView.Items(index).EnsureVisible()
    End Sub

    Friend Sub ShowPreviousItem(ByVal sender As Object, ByVal e As EventArgs) Handles PreviousMenuItem.Click, MoveUpItem.Click
        StepSelection(-1)
    End Sub

    Friend Sub ShowNextItem(ByVal sender As Object, ByVal e As EventArgs) Handles NextMenuItem.Click, MoveDownItem.Click
        StepSelection(1)
    End Sub

    ''' <summary>Rebuilds the row states and selects the current row again, so its preview loads anew.</summary>
    Friend Sub ReloadItems(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshItem.Click
        Dim index As Integer = -1
        If ResultListView.SelectedItems.Count > 0 Then index = ResultListView.SelectedItems(0).Index
        RefreshList()
        If index > -1 Then
            ResultListView.Items(index).Selected = False
            ResultListView.Items(index).Selected = True
        End If
    End Sub

    ''' <summary>Shows or hides the hover preview, following the directory toolbar's switch.</summary>
    Friend Sub fcShow(ByVal sender As Object, ByVal e As EventArgs)
        mnuShowPreview.Checked = Not mnuShowPreview.Checked
        RefreshList()
    End Sub

    ''' <summary>The first program checked in the Open With options list, or Nothing.</summary>
    Private Function OpenWithProgram() As ListViewItem
        For Each program As ListViewItem In _mainForm.LogWriter.GetListView().Items
            If program.Checked AndAlso program.SubItems.Count > 5 AndAlso program.SubItems(5).Text <> String.Empty Then Return program
        Next
        Return Nothing
    End Function

    ''' <summary>Caption of the Open With item: the program the selected row opens with.</summary>
    Friend Function GetAppName() As String
        Dim program As ListViewItem = OpenWithProgram()
        If program Is Nothing Then Return OpenMenuItem.Text
        Return program.Text
    End Function

    ''' <summary>Opens each selected row's file with the Open With program, or with its own association.</summary>
    Friend Sub OpenWith(ByVal sender As Object, ByVal e As EventArgs) Handles OpenMenuItem.Click
        Try
            Dim program As ListViewItem = OpenWithProgram()
            For Each item As ListViewItem In ResultListView.SelectedItems
                Dim file As String = New SelectionActions(_mainForm).StoredFile(item.SubItems(6).Text)
                If program Is Nothing Then
                    Process.Start(file)
                Else
                    Process.Start(program.SubItems(5).Text, """" & file & """")
                End If
            Next
        Catch ex As Exception
            ErrorLogger.LogError(ex, "ControlHost.OpenWith")
        End Try
    End Sub

    ''' <summary>Writes the preview text of the selected row to a file the user picks.</summary>
    Friend Sub SaveFileDialog2()
        Dim dialog As SaveFileDialog = _mainForm.SaveDialog
        If dialog.ShowDialog(Me) = DialogResult.OK Then
            System.IO.File.WriteAllText(dialog.FileName, _mainForm.ParseRichTextBox.Text)
        End If
    End Sub

    ''' <summary>Puts the selected rows' files on the clipboard; a later paste copies them.</summary>
    Friend Sub CopyItems(ByVal sender As Object, ByVal e As EventArgs) Handles CopyMenuItem.Click
        Dim actions As New MainFormActions(_mainForm)
        actions.CopyFilesToClipboard()
        _mainForm.ResultState = ViewMode.newAdd
        ResultListView.Invalidate()
    End Sub

    ''' <summary>Like CopyItems, but a later paste moves the files.</summary>
    Friend Sub CutItems(ByVal sender As Object, ByVal e As EventArgs) Handles CutItem.Click
        Dim actions As New MainFormActions(_mainForm)
        actions.CopyFilesToClipboard()
        _mainForm.ResultState = ViewMode.[New]
        ResultListView.Invalidate()
    End Sub

    ''' <summary>Copies or moves the files last copied or cut into the folder selected in the directory list.</summary>
    Friend Sub PasteItems(ByVal sender As Object, ByVal e As EventArgs) Handles PasteItem.Click
        Dim folder As String = _mainForm.RightListView.Items(_mainForm._listState.CurrentIndex).SubItems(1).Text
        Dim actions As New SelectionActions(_mainForm)
        actions.TryProcessSelection(folder, _mainForm.ResultState, AppSettings.Heading)
    End Sub

    ''' <summary>Saves the pages of the selected rows (Ctrl+S).</summary>
    Friend Sub SaveItems(ByVal sender As Object, ByVal e As EventArgs) Handles ExportMenuItem.Click
        _mainForm.OptionsState.SaveSelectedPages()
    End Sub

    Private Sub SelectAllItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllItem.Click
        _mainForm.ProxyStore.SelectAllItems()
    End Sub

    ''' <summary>Keys pressed in the directory list that act on this list: Up and Down step the selection.</summary>
    Friend Sub HandleKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ResultListView.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.A Then
            _mainForm.ProxyStore.SelectAllItems()
        ElseIf e.Alt AndAlso e.KeyCode = Keys.Down Then
            ShowNextItem(sender, e)
        ElseIf e.Alt AndAlso e.KeyCode = Keys.Up Then
            ShowPreviousItem(sender, e)
        End If
    End Sub

    Friend Sub HandleKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ResultListView.KeyUp
        If _mainForm IsNot Nothing Then _mainForm.LastKeyEvent = Nothing
    End Sub

    ''' <summary>False until the form has made its list controller (frmMain.New, after AttachMain).</summary>
    Private Function HasController() As Boolean
        Return _mainForm IsNot Nothing AndAlso _mainForm.ProxyStore IsNot Nothing
    End Function

    Private Sub ResultListView_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ResultListView.MouseMove
        If HasController() Then _mainForm.ProxyStore.HandleMouseMove(e)
    End Sub

    Private Sub ResultListView_ItemSelectionChanged(ByVal sender As Object, ByVal e As ListViewItemSelectionChangedEventArgs) Handles ResultListView.ItemSelectionChanged
        If HasController() Then _mainForm.ProxyStore.HandleItemSelectionChanged(e)
    End Sub

    Private Sub ResultListView_DrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs) Handles ResultListView.DrawColumnHeader
        e.DrawDefault = True
    End Sub

    Private Sub ResultListView_DrawSubItem(ByVal sender As Object, ByVal e As DrawListViewSubItemEventArgs) Handles ResultListView.DrawSubItem
        If HasController() Then
            _mainForm.ProxyStore.HandleDrawSubItem(e)
        Else
            e.DrawDefault = True
        End If
    End Sub

    ''' <summary>A click on a column header sorts by that column, the second click reverses the order.</summary>
    Private Sub ResultListView_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles ResultListView.ColumnClick
        If SortColumn = e.Column AndAlso SortDirection = SortOrder.Ascending Then
            SortDirection = SortOrder.Descending
        Else
            SortDirection = SortOrder.Ascending
        End If
        SortColumn = e.Column
        ResultListView.Sorting = SortDirection
        ResultListView.Sort()
        RefreshList()
    End Sub

End Class
