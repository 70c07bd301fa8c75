' Drives the main form's UI for each view mode and routes its events to the Browser,
' FilePanelState and ProxyStore helpers. It shows, hides, enables and relabels context-menu and
' toolbar items for the Links, Details and Pages modes, and sizes splitters once per tab based on
' the primary screen width. Continuous scrolling runs on shared flags: start handlers set
' IsTopmost (down) or IsMinimized (up), and the matching loop steps the LeftListView selection
' while its flag stays true. The loops pump messages with Application.DoEvents, which lets other
' handlers clear the flag. Tab switching stores the index in RetryCount2 and re-selects the
' current RightListView item so its selection events fire again. Every handler swallows exceptions
' in an empty Catch, so a failure can leave the UI partly updated.
Imports System.Threading

Partial Public Class frmMain
    Inherits Form

#Region "Win32"
#End Region

#Region "Manage Interface"
    ''' <summary>
    ''' Resets the item context menu to one shared baseline, then applies the changes for view mode
    ''' e. Links and Pages use the same Next text resource, while Details uses a different one.
    ''' </summary>
    Friend Sub ApplyViewState(ByVal e As AppSettings.ViewMode)
        Try
            ' In Links mode the search controls are enabled only while the left list has a
            ' selection. Other modes leave them as they are.
            If e = AppSettings.ViewMode.Links Then
                If LeftListView.SelectedItems.Count = 0 Then
                    Browser.SetSearchControlsEnabled(False)
                Else
                    Browser.SetSearchControlsEnabled(True)
                End If
            End If
            ' This baseline runs for every mode before the mode-specific block, so each branch
            ' below overrides only part of it.
            FilePanelState.ActionMenuItem().Visible = True
            FilePanelState.ActionMenuItem().Text = StringTable.GetString(-1894373357)
            FilePanelState.OpenMenuItem().Visible = False
            FilePanelState.OpenMenuItem().Enabled = False
            FilePanelState.OpenSeparator().Visible = False
            FilePanelState.EditMenuItem().Visible = False
            FilePanelState.EditMenuItem().Enabled = False
            FilePanelState.CopyMenuItem().Visible = True
            FilePanelState.CopySeparator().Visible = True
            FilePanelState.MoveMenuItem().Visible = False
            FilePanelState.MoveMenuItem().Enabled = False
            FilePanelState.RenameMenuItem().Visible = False
            FilePanelState.RenameMenuItem().Enabled = False
            FilePanelState.DeleteMenuItem().Visible = False
            FilePanelState.DeleteMenuItem().Enabled = False
            FilePanelState.DeleteSeparator().Visible = False
            FilePanelState.PropertiesMenuItem().Visible = False
            FilePanelState.PropertiesSeparator().Visible = False
            FilePanelState.ExportMenuItem().Visible = True
            FilePanelState.ImportMenuItem().Enabled = False
            FilePanelState.ImportMenuItem().Visible = False
            _listState.OpenFolderItem().Enabled = False
            _listState.OpenFolderItem().Visible = False
            ' Links repeats the baseline's hidden and disabled items, then also hides Export. It
            ' shows the up/down buttons on both ContextButtons and MainForm and resets
            ' ContextButtons.ActiveIndex to 0.
            If e = AppSettings.ViewMode.Links Then
                FilePanelState.PreviousMenuItem().Text = StringTable.GetString(-1894294138)
                FilePanelState.NextMenuItem().Text = StringTable.GetString(-1894373253)
                FilePanelState.OpenMenuItem().Visible = False
                FilePanelState.OpenMenuItem().Enabled = False
                FilePanelState.EditMenuItem().Visible = False
                FilePanelState.EditMenuItem().Enabled = False
                FilePanelState.MoveMenuItem().Visible = False
                FilePanelState.MoveMenuItem().Enabled = False
                FilePanelState.RenameMenuItem().Visible = False
                FilePanelState.RenameMenuItem().Enabled = False
                FilePanelState.DeleteMenuItem().Visible = False
                FilePanelState.DeleteMenuItem().Enabled = False
                FilePanelState.PropertiesMenuItem().Visible = False
                FilePanelState.PropertiesSeparator().Visible = False
                FilePanelState.ExportMenuItem().Visible = False
                ContextButtons.UpButton().Visible = True
                ContextButtons.DownButton().Visible = True
                MainForm().ScrollUpButton().Visible = True
                MainForm().ScrollDownButton().Visible = True
                ContextButtons.ActiveIndex = 0
            ElseIf e = AppSettings.ViewMode.Details Then
                FilePanelState.PreviousMenuItem().Text = StringTable.GetString(-1894294138)
                FilePanelState.NextMenuItem().Text = StringTable.GetString(-1894294211)
                ContextButtons.UpButton().Visible = False
                ContextButtons.DownButton().Visible = False
                DetailForm().ScrollUpButton().Visible = False
                DetailForm().ScrollDownButton().Visible = False
            ElseIf e = AppSettings.ViewMode.Pages Then
                PageScannerValue().OptionsPanel().Visible = False
                FilePanelState.PreviousMenuItem().Text = StringTable.GetString(-1894294138)
                FilePanelState.NextMenuItem().Text = StringTable.GetString(-1894373253)
                ContextButtons.UpButton().Visible = False
                ContextButtons.DownButton().Visible = False
                StartupForm().ScrollUpButton().Visible = False
                StartupForm().ScrollDownButton().Visible = False
            End If
            ' Refreshes so the item menu repaints with the visibility and text set above.
            FilePanelState.ItemMenu().Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows and enables the expand and find items by default, with EnableItem always hidden, then
    ''' lets Pages hide them. RenameItem and NewDirItem are not part of this baseline, so once the
    ''' Pages branch hides them, later calls here for other modes leave them hidden.
    ''' </summary>
    Private Sub ApplyToolbarState(ByVal e As AppSettings.ViewMode)
        Try
            _listState.ExpandSeparator().Visible = True
            _listState.ExpandSeparator().Enabled = True
            _listState.EnableItem().Visible = False
            _listState.EnableItem().Enabled = False
            _listState.ExpandSingleItem().Visible = True
            _listState.ExpandSingleItem().Enabled = True
            _listState.ExpandTreeItem().Visible = True
            _listState.ExpandTreeItem().Enabled = True
            _listState.FindItem().Visible = True
            _listState.FindItem().Enabled = True
            Select Case e
                Case AppSettings.ViewMode.Pages
                    _listState.ExpandSeparator().Visible = False
                    _listState.ExpandSeparator().Enabled = False
                    _listState.EnableItem().Visible = False
                    _listState.EnableItem().Enabled = False
                    _listState.ExpandSingleItem().Visible = False
                    _listState.ExpandSingleItem().Enabled = False
                    _listState.ExpandTreeItem().Visible = False
                    _listState.ExpandTreeItem().Enabled = False
                    _listState.RenameItem().Visible = False
                    _listState.RenameItem().Enabled = False
                    _listState.NewDirItem().Visible = False
                    _listState.NewDirItem().Enabled = False
                    _listState.ExpandSingleItem().Visible = False
                    _listState.ExpandSingleItem().Enabled = False
                    _listState.FindItem().Visible = False
                    _listState.FindItem().Enabled = False
                ' Details keeps the baseline settings unchanged.
                Case AppSettings.ViewMode.Details
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' e is a tab index; OnResizeLayout passes ResultTabs().SelectedIndex. Index 5 sets only
    ''' StatusSplitter, while 6 and 7 each pick a pair of splitters. Every index also resizes the
    ''' header and footer and resets the column widths.
    ''' </summary>
    Friend Sub ApplyPanelLayout(ByVal e As Integer)
        Try
            ' Exit the sub if that operation has already been performed? 
            If AppSettings.ItemSelections(e) Then Exit Sub
            ' The index is marked done before any resizing, so an exception below still blocks
            ' later attempts for it. An index outside ItemSelections' range throws, and the empty
            ' Catch swallows it.
            AppSettings.ItemSelections(e) = True
            ' Distances depend on the primary screen's width, not on the monitor that shows the
            ' form.
            Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
            Dim firstSplitter As SplitContainer = Nothing
            Dim secondSplitter As SplitContainer = Nothing
            If e = 6 Then
                firstSplitter = PreviewSplitter()
                secondSplitter = OutputSplitter()
            ElseIf e = 7 Then
                firstSplitter = LogSplitter2()
                secondSplitter = QueueSplitter()
            ElseIf e = 5 Then
                If screenWidth > 1850 Then
                    StatusSplitter().SplitterDistance = 710
                ElseIf screenWidth > 1590 Then
                    StatusSplitter().SplitterDistance = 660
                ElseIf screenWidth > 1200 Then
                    StatusSplitter().SplitterDistance = 640
                Else
                    StatusSplitter().SplitterDistance = 620
                End If
            End If
            ' The second splitter is always 480; only the first one varies. For example, a width
            ' of 1920 gives 320, 1600 gives 251, 1280 gives 242, and 1024 falls to the final
            ' branch with 251.
            If Not firstSplitter Is Nothing Then
                ' Depends on screen resolution
                If screenWidth > 1850 Then
                    firstSplitter.SplitterDistance = 320
                    secondSplitter.SplitterDistance = 480
                ElseIf screenWidth > 1590 Then
                    firstSplitter.SplitterDistance = 251
                    secondSplitter.SplitterDistance = 480
                ElseIf screenWidth > 1200 Then
                    firstSplitter.SplitterDistance = 242
                    secondSplitter.SplitterDistance = 480
                Else
                    firstSplitter.SplitterDistance = 251
                    secondSplitter.SplitterDistance = 480
                End If

            End If
            ' Header and footer follow the form width minus 98 pixels; a 1400-wide form gives
            ' 1302.
            MainForm().HeaderPanel().Width = Me.Width - 98
            MainForm().FooterPanel().Width = Me.Width - 98

            FindState.SetDefaultColumnWidths()
            ' Runs after FindState's default widths, so this fixed 230 wins for the first results
            ' column.
            Grabber().ResultsListView().Columns(0).Width = 230
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Control Events"

    ''' <summary>
    ''' Clears the path box, then asks a Yes/No question whose text includes the config file name.
    ''' Its caption is AboutMenuItem3's text with a resource substring removed plus a suffix. Only
    ''' Yes calls Browser.CleanTempFilesAndExit, under a wait cursor; any other answer does nothing
    ''' further.
    ''' </summary>
    Private Sub ConfirmReset(ByVal sender As Object, ByVal e As EventArgs)
        Try

            PathTextBox().Text = String.Empty

            Dim result As MsgBoxResult = Archive().ShowMessageCore(StringTable.GetString(-1894373284) + AppSettings.ConfigFileName, AboutMenuItem3().Text.Replace(StringTable.GetString(-1894271265), String.Empty) + StringTable.GetString(-1894373301), MessageBar.MessageButtons.YesNo, -1, -1, True)
            If result = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                Browser.CleanTempFilesAndExit()
                Me.Cursor = Cursors.Arrow
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the data file in AppDataFolder, which is the same path OnFormLoad checks. When the
    ''' file existed, it locks the FindState layout and shows an OK-only notice. When it is missing,
    ''' only the path box and cursor are reset.
    ''' </summary>
    Friend Sub DeleteDataFile(ByVal sender As Object, ByVal e As EventArgs)
        Try
            PathTextBox().Text = String.Empty
            Dim dataPath As String = AppSettings.AppDataFolder + StringTable.GetString(-1894262411)
            If MyAccessors.GetComputer().FileSystem.FileExists(dataPath) Then
                MyAccessors.GetComputer().FileSystem.DeleteFile(dataPath)
                FindState.IsLayoutLocked = True
                Archive().ShowMessageCore(StringTable.GetString(-1894377831), StringTable.GetString(-1894372902) + AppSettings.ConfigFileName + StringTable.GetString(-1894372917), MessageBar.MessageButtons.OKOnly, -1, -1, True)
            End If
            Me.Cursor = Cursors.Arrow
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The once-per-tab layout runs only while the cursor is the arrow, and only on the change into
    ''' Maximized, which IsVisible tracks. Leaving Maximized clears IsVisible so the next maximize
    ''' tries again, though ApplyPanelLayout returns early for indexes already done.
    ''' </summary>
    Friend Sub OnResizeLayout(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Try
            If Me.Cursor = Cursors.Arrow Then
                If Not IsVisible And Me.WindowState = FormWindowState.Maximized Then
                    ApplyPanelLayout(ResultTabs().SelectedIndex)
                    IsVisible = True
                ElseIf Me.WindowState <> FormWindowState.Maximized Then
                    IsVisible = False
                End If
            End If
            ' Keeps 450 pixels to the right of the list splitter; a width of 1200 gives a distance
            ' of 750. Widths of 550 or less give 100 or less and are skipped.
            Dim newWidth As Integer = ListSplitter().Width - 450
            If newWidth > 100 Then
                ListSplitter().SplitterDistance = newWidth
                ListSplitter().Update()
            End If
            If ExportFilterValue().Visible Then
                ' Pins ExportFilterValue 20 pixels from the right of PaintHelper.WorkArea and 80
                ' pixels plus the status bar height from the bottom. For example, a 1920x1040 work
                ' area with a 300x200 panel and a 22-pixel status bar gives left 1600 and top 738.
                Dim leftPos As Integer = PaintHelper.WorkArea.Width - ExportFilterValue().Width - 20
                Dim topPos As Integer = PaintHelper.WorkArea.Height - ExportFilterValue().Height - 80 - StatusBar().Height
                ExportFilterValue().SetBounds(leftPos, topPos, ExportFilterValue().Size.Width, ExportFilterValue().Size.Height)
                ExportFilterValue().Invalidate()
            End If
            ' While UpdateAvailable is set, each splitter is pushed to one pixel less than its
            ' container's height on every resize.
            If AppSettings.UpdateAvailable Then
                GetLeftSplitter().SplitterDistance = GetLeftSplitter().Height - 1
                GetLeftSplitter().Refresh()
                GetRightSplitter().SplitterDistance = GetRightSplitter().Height - 1
                GetRightSplitter().Refresh()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loops while IsTopmost stays true and moves the selection one row down on each pass. When
    ''' IsEnabled is false it saves the selection before moving. At the last row, or with no
    ''' selection, nothing moves and the loop just keeps waiting until the flag is cleared.
    ''' </summary>
    Private Sub ScrollDownLoop(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Do While IsTopmost
                If LeftListView.SelectedItems.Count > 0 Then
                    Dim index As Integer = LeftListView.SelectedItems.Item(0).Index
                    If index < LeftListView.Items.Count - 1 Then
                        If Not IsEnabled Then FilePanelState.SaveSelection()
                        LeftListView.Items(index + 1).Selected = True
                        LeftListView.Items(index + 1).EnsureVisible()
                        Application.DoEvents()
                        Now.AddSeconds(0.0000115740740740741)
                        ' The deadline is now plus a tiny fixed offset plus 0.3 seconds. The loop
                        ' below spins on DoEvents until then, so the UI stays responsive and other
                        ' handlers can clear IsTopmost.
                        Dim waitUntil As Date = Now.AddSeconds(0.0000115740740740741).AddSeconds(0.3)
                        Do While Now <= waitUntil
                            Application.DoEvents()
                        Loop
                    End If
                End If
                ' Runs on every pass, even when nothing moved, so an idle loop still paces itself.
                MainWindowHelper.WaitSeconds(0.2)
            Loop
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Setting IsTopmost lets ScrollDownLoop keep stepping once it runs; StartScrollDown does the
    ''' same.
    ''' </summary>
    Private Sub BeginScrollDown(ByVal sender As Object, ByVal e As EventArgs)
        Try
            IsTopmost = True
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clearing IsTopmost ends ScrollDownLoop at its next check of the flag; CancelScrollDown does
    ''' the same.
    ''' </summary>
    Private Sub EndScrollDown(ByVal sender As Object, ByVal e As EventArgs)
        Try
            IsTopmost = False
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' IsMinimized is the flag for upward scrolling, set here and in StartScrollUp.
    ''' </summary>
    Private Sub BeginScrollUp(ByVal sender As Object, ByVal e As EventArgs)
        Try
            IsMinimized = True
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clearing IsMinimized ends ScrollUpLoop at its next check; StopScrollUp does the same.
    ''' </summary>
    Private Sub EndScrollUp(ByVal sender As Object, ByVal e As EventArgs)
        Try
            IsMinimized = False
        Catch ex As Exception
        End Try

    End Sub

    Private Sub CancelScrollDown(ByVal sender As Object, ByVal e As EventArgs)
        Try
            IsTopmost = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub StartScrollDown(ByVal sender As Object, ByVal e As EventArgs)
        Try
            IsTopmost = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub StartScrollUp(ByVal sender As Object, ByVal e As EventArgs)
        Try
            IsMinimized = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub StopScrollUp(ByVal sender As Object, ByVal e As EventArgs)
        Try
            IsMinimized = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ScrollDownLoop in the upward direction and stops moving at index 0. It clears the
    ''' path box once before looping.
    ''' </summary>
    Private Sub ScrollUpLoop(ByVal sender As Object, ByVal e As EventArgs)
        Try
            PathTextBox().Text = String.Empty
            Do While IsMinimized
                If LeftListView.SelectedItems.Count > 0 Then
                    Dim index As Integer = LeftListView.SelectedItems.Item(0).Index
                    If index > 0 Then
                        If Not IsEnabled Then FilePanelState.SaveSelection()
                        LeftListView.Items(index - 1).Selected = True
                        LeftListView.Items(index - 1).EnsureVisible()


                        Application.DoEvents()


                        Application.DoEvents()
                        Now.AddSeconds(0.0000115740740740741)
                        Dim waitUntil As Date = Now.AddSeconds(0.0000115740740740741).AddSeconds(0.3)
                        Do While Now <= waitUntil
                            Application.DoEvents()
                        Loop
                    End If
                End If
                MainWindowHelper.WaitSeconds(0.2)
            Loop
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Buttons "

    ''' <summary>
    ''' Places the path box text on the clipboard as a one-entry FileDrop list, so paste targets see
    ''' it as a file. Empty text still produces one entry. Passing True to SetDataObject keeps the
    ''' data on the clipboard after the application exits.
    ''' </summary>
    Private Sub CopyPathToClipboard(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Clipboard.Clear()
            Dim dataObj As New DataObject()
            Dim paths(0) As String
            paths(0) = PathTextBox().Text
            dataObj.SetData(DataFormats.FileDrop, True, paths)
            Clipboard.SetDataObject(dataObj, True)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Custom Controls"

    ''' <summary>
    ''' Forwards list key presses to Browser together with the search box, which Browser uses for
    ''' type-to-search.
    ''' </summary>
    Private Sub ForwardKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            Browser.HandleListKeyDown(e, SearchBox())
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ForwardKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Try
            ' Enter is marked handled before forwarding, so the control does not process it
            ' itself.
            If e.KeyChar = ChrW(13) Then e.Handled = True
            Browser.ShowListKeyPressHint(e, SearchBox())
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Escape closes the search: it hides the box and leaves highlight mode. DoEvents lets the hide
    ''' take effect before the main UI is re-enabled, and focus returns to the right list. Clearing
    ''' _listState._suppressSelect lets selection handling resume; SuppressKeyPress ends up false
    ''' again.
    ''' </summary>
    Private Sub HandleEscapeKey(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.Escape Then
                e.SuppressKeyPress = True
                SearchBox().Visible = False
                Browser.DisableHighlightMode()
                Application.DoEvents()
                Browser.EnableMainUi()
                RightListView.Focus()
                e.SuppressKeyPress = False
                _listState._suppressSelect = False
            End If


        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region " Context Menus "
    ''' <summary>
    ''' Hands the search box to Browser so it can restore the typed text.
    ''' </summary>
    Private Sub RefreshItemList(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Browser.RestoreTypedText(SearchBox())
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' ShowPrevious and MovePrevious both call the same FilePanelState method, as do ShowNext and
    ''' MoveNext.
    ''' </summary>
    Private Sub ShowPrevious(ByVal sender As Object, ByVal e As EventArgs)
        Try
            FilePanelState.ShowPreviousItem(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ShowNext(ByVal sender As Object, ByVal e As EventArgs)
        Try
            FilePanelState.ShowNextItem(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Both ...WithWait handlers reload the whole item list under a wait cursor. If ReloadItems
    ''' throws, the wait cursor stays, and OnResizeLayout then skips its layout step because it
    ''' checks for the arrow.
    ''' </summary>
    Private Sub ShowPreviousWithWait(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.Cursor = Cursors.WaitCursor
            FilePanelState.ReloadItems(Nothing, Nothing)
            Me.Cursor = Cursors.Arrow
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MovePrevious(ByVal sender As Object, ByVal e As EventArgs)
        Try
            FilePanelState.ShowPreviousItem(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MoveNext(ByVal sender As Object, ByVal e As EventArgs)
        Try
            FilePanelState.ShowNextItem(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ShowNextWithWait(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.Cursor = Cursors.WaitCursor
            FilePanelState.ReloadItems(Nothing, Nothing)
            Me.Cursor = Cursors.Arrow
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The three SelectXTab handlers and the OnXTabClick handlers map to SetActiveTab with 0, 1 and
    ''' 2.
    ''' </summary>
    Private Sub SelectFirstTab(ByVal sender As Object, ByVal e As EventArgs)
        Try
            SetActiveTab(0)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SelectSecondTab(ByVal sender As Object, ByVal e As EventArgs)
        Try
            SetActiveTab(1)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SelectThirdTab(ByVal sender As Object, ByVal e As EventArgs)
        Try
            SetActiveTab(2)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Stores the tab index in RetryCount2 and writes -1 to ClickCount with VolatileWrite, so other
    ''' threads see the reset at once. It then deselects and reselects the first selected right-list
    ''' item so its selection events run again for the new tab. _lastSelectedIndex is set to -1
    ''' between those two changes.
    ''' </summary>
    Private Sub SetActiveTab(ByVal e As Integer)
        Try
            RetryCount2 = e
            Thread.VolatileWrite(ClickCount, -1)
            ' And evaluates both counts, and then selection only matters when at least one item is
            ' selected.
            If RightListView.Items.Count > 0 And RightListView.SelectedItems.Count > 0 Then
                Dim selectedIndex As Integer
                selectedIndex = RightListView.SelectedItems.Item(0).Index
                RightListView.Items.Item(RightListView.SelectedItems.Item(0).Index).Selected = False
                _listState._lastSelectedIndex = -1
                RightListView.Items.Item(selectedIndex).Selected = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub OnFirstTabClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            SetActiveTab(0)
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub OnSecondTabClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            SetActiveTab(1)
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub OnThirdTabClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            SetActiveTab(2)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Keeps the main UI disabled under a wait cursor while ProxyStore selects all items, then
    ''' turns it back on.
    ''' </summary>
    Private Sub OnRefreshAllClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.Cursor = Cursors.WaitCursor

            Browser.DisableMainUi()
            ProxyStore.SelectAllItems()
            Browser.EnableMainUi()
            Me.Cursor = Cursors.Arrow
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " Key Board Shortcuts "
    ''' <summary>
    ''' Records the key event and sets CtrlPressed on any key with Ctrl held. Escape with a visible
    ''' search box hides the box and returns early, which skips the modifier update, the export
    ''' options and the input panel. Otherwise an active ExportOptionsValue receives the key, and
    ''' Enter confirms a visible InputPanel.
    ''' </summary>
    Private Sub OnFormKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

        Try
            LastKeyEvent = e
            If e.Control Then
                CtrlPressed = True
                Application.DoEvents()
            End If
            If SearchBox().Visible And e.KeyCode = Keys.Escape Then
                SearchBox().Visible = False
                Exit Sub
            Else
                Browser.UpdateModifierKeys(e, False)
            End If
            If ExportOptionsValue().IsActive Then
                ExportOptionsValue().HandleKey(e)
            End If
            If InputPanel().Visible And e.KeyCode = Keys.Enter Then
                InputPanel().OnConfirm(Nothing, Nothing)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Any key release clears CtrlPressed, not only the release of Ctrl.
    ''' </summary>
    Private Sub OnFormKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        Try
            CtrlPressed = False
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Runs on Shown. If the data file is absent, for example after DeleteDataFile, the form is
    ''' maximized and the resize layout runs directly. The export service is then enabled only when
    ''' Browser.MatchesKnownValue returns true.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            Dim dataPath As String = AppSettings.AppDataFolder + StringTable.GetString(-1894262411)
            If Not MyAccessors.GetComputer().FileSystem.FileExists(dataPath) Then
                WindowState = FormWindowState.Maximized
                OnResizeLayout(Nothing, Nothing)
            End If

            If Browser.MatchesKnownValue() Then
                GetExportService().SetEnabled(True)
            Else
                GetExportService().SetEnabled(False)
            End If
            Me.Refresh()
        Catch ex As Exception

        End Try

    End Sub

End Class
