' Handles the main form's close, key and refresh events, and reconfigures the window whenever its
' result tabs change. A tab change goes through RefreshLayout, which first saves list selections
' when the queue view is being left. It then blanks the embedded browsers, sets up the panels and
' splitters for the new tab, and reloads the active browser's URL. Tabs that show the file list
' call a Rebuild*List method. It sorts Session2.FileList for that view, remaps log entries to the
' new row positions and renumbers field 6, recording the order in ListKind. PreviousView and
' CurrentView carry tab indexes between calls.
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' When CloseRequested is 1, the user must confirm the close with a Yes/No message that names
    ''' the config file. No cancels the close and returns before any cleanup, while Yes sets
    ''' CloseConfirmed. On either path that continues, the progress overlay is shown and the project
    ''' state is reset. Exceptions are swallowed, so the close goes ahead even if the overlay or the
    ''' reset throws.
    ''' </summary>
    Private Sub HandleFormClosing(ByVal e As Object, ByVal m As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            ' VolatileRead reads the current value of the flag rather than a cached one, which
            ' matters if another thread sets it.
            If Thread.VolatileRead(Me.CloseRequested) = 1 Then
                If Me.Archive.ShowMessageCore(StringTable.GetText(-1894371466), StringTable.GetText(-1894371499) + AppSettings.ConfigFileName + StringTable.GetText(-1894371515), MessageBar.MessageButtons.YesNo, -1, -1, True) = MsgBoxResult.No Then
                    ' Setting Cancel keeps the form open. Exit Sub also skips the overlay and
                    ' ResetProjectState, so a refused close leaves the project untouched.
                    m.Cancel = True
                    Exit Sub
                Else
                    Thread.VolatileWrite(Me.CloseConfirmed, 1)
                End If

            End If

            ' The overlay is parented to the form, placed at (100, 200) and brought to the front
            ' before ResetProjectState runs, so it sits above the other controls during the reset.
            Me.Cursor = Cursors.WaitCursor
            Me.GetProgressReporter._overlayText = StringTable.GetText(-1894373161)
            Me.GetProgressReporter.Parent = Me
            Me.GetProgressReporter.Location = New System.Drawing.Point(100, 200)
            Me.GetProgressReporter.BringToFront()
            Me.GetProgressReporter.Visible = True
            Me.Session2.ResetProjectState()

            Me.Cursor = Cursors.Arrow

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' CtrlPressed is only ever set to True here. A key event without Control leaves the flag at
    ''' whatever value it already held.
    ''' </summary>
    Private Sub HandleKeyDown(ByVal e As Object, ByVal m As System.Windows.Forms.KeyEventArgs)
        Try

            If m.Control Then
                Me.CtrlPressed = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub HandleIdleEvent(ByVal e As Object, ByVal m As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Clears InfoLabel and hides two browser panels, then branches on IsPaused. When paused, only
    ''' the tab selection is set back to PreviousView. Otherwise NextStep is set to -1 and StepFlag
    ''' to 1, and the layout is rebuilt. The Finally block restores both cursors even if a step
    ''' throws.
    ''' </summary>
    Private Sub HandleRefreshClick(ByVal e As Object, ByVal m As System.EventArgs)

        Try
            Me.Cursor = Cursors.WaitCursor
            Me.ResultTabs.Cursor = Cursors.WaitCursor
            Me.InfoLabel.Text = String.Empty
            Me.Browser.HideTwoPanels()

            If Me.IsPaused = True Then
                Me.ResultTabs.SelectedIndex = Me.PreviousView
            Else
                ' Both flags are written with VolatileWrite, so the new values are published
                ' straight away to any thread that reads them.
                Thread.VolatileWrite(Me.NextStep, -1)
                Thread.VolatileWrite(Me.StepFlag, 1)
                Me.RefreshLayout()
            End If

        Catch ex As Exception

        Finally
            Me.ResultTabs.Cursor = Cursors.Arrow
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub

    ''' <summary>
    ''' Picks the file-list order from PreviousView. Results sorts on column 1 with ResourceLimit02
    ''' and sets ListKind to Tree. Settings sorts on column 8 with ResourceLimit02 and sets
    ''' Secondary. Every other view sorts on column 7 with ResourceLimit03 and sets Standard. Unlike
    ''' the other Rebuild methods, it ignores the current ListKind, does not call
    ''' RemapLogEntriesToFileRows and does not sort LogEntries.
    ''' </summary>
    Friend Sub RebuildMainList()
        Try
            Select Case Me.PreviousView
                Case AppSettings.ViewMode.Results
                    ' Each sort runs the same sequence: parameterless SortBy, SortBy with a column
                    ' and limit, Prepare, then Apply. The renumbering below relies on Apply having
                    ' already reordered the rows.
                    Session2.FileList.Sorter.SortBy()
                    Session2.FileList.Sorter.SortBy(1, AppSettings.ResourceLimit02)
                    Session2.FileList.Sorter.Prepare()

                    Session2.FileList.Sorter.Apply()

                    Dim rowIndex As Integer
                    ' Renumbers field 6 with each row's new position, so after sorting the first
                    ' row holds "0", the next "1", and so on. MoveTo picks the row that the
                    ' two-argument Field call writes to. An empty list runs no iterations.
                    For rowIndex = 0 To Session2.FileList.Count() - 1
                        Session2.FileList.MoveTo(rowIndex)
                        Session2.FileList.Field(6, rowIndex.ToString)

                    Next
                    Me.ListKind = AppSettings.ListMode.Tree

                Case AppSettings.ViewMode.Settings

                    Session2.FileList.Sorter.SortBy()
                    Session2.FileList.Sorter.SortBy(8, AppSettings.ResourceLimit02)
                    Session2.FileList.Sorter.Prepare()

                    Session2.FileList.Sorter.Apply()

                    Dim rowIndex As Integer
                    For rowIndex = 0 To Session2.FileList.Count() - 1
                        Session2.FileList.MoveTo(rowIndex)
                        Session2.FileList.Field(6, rowIndex.ToString)

                    Next
                    Me.ListKind = AppSettings.ListMode.Secondary
                Case Else

                    Session2.FileList.Sorter.SortBy()
                    Session2.FileList.Sorter.SortBy(7, AppSettings.ResourceLimit03)
                    Session2.FileList.Sorter.Prepare()

                    Session2.FileList.Sorter.Apply()

                    Dim rowIndex As Integer
                    For rowIndex = 0 To Session2.FileList.Count() - 1
                        Session2.FileList.MoveTo(rowIndex)
                        Session2.FileList.Field(6, rowIndex.ToString)

                    Next
                    Me.ListKind = AppSettings.ListMode.Standard

            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Re-sorts FileList into tree order only when it is in some other order, so repeated calls
    ''' skip the file sort. LogEntries is still sorted by field 6 on every call.
    ''' </summary>
    Friend Sub RebuildTreeList()
        Try
            If Me.ListKind <> AppSettings.ListMode.Tree Then

                Session2.FileList.Sorter.SortBy()
                Session2.FileList.Sorter.SortBy(1, AppSettings.ResourceLimit02)
                Session2.FileList.Sorter.Prepare()

                Session2.FileList.Sorter.Apply()

                ' Must run after Apply and before the renumbering loop. The remap matches on the
                ' old positions still held in FileList field 6, and the loop then overwrites them.
                ' Swapping the two steps would match entries against the new numbers and point
                ' them at the wrong rows.
                RemapLogEntriesToFileRows()

                Dim rowIndex As Integer
                For rowIndex = 0 To Session2.FileList.Count() - 1
                    Session2.FileList.MoveTo(rowIndex)
                    Session2.FileList.Field(6, rowIndex.ToString)
                Next

                Me.ListKind = AppSettings.ListMode.Tree

            End If

            ' Sorting log entries by field 6, which now holds file-row positions, groups them to
            ' follow the current file-row order.
            Session2.LogEntries.Sorter.SortBy()
            Session2.LogEntries.Sorter.SortBy(6, AppSettings.ResourceLimit02)
            Session2.LogEntries.Sorter.Prepare()
            Session2.LogEntries.Sorter.Apply()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same steps as RebuildTreeList, but it sorts FileList on column 8 and records ListKind as
    ''' Secondary.
    ''' </summary>
    Friend Sub RebuildSecondList()
        Try
            If Me.ListKind <> AppSettings.ListMode.Secondary Then

                Session2.FileList.Sorter.SortBy()
                Session2.FileList.Sorter.SortBy(8, AppSettings.ResourceLimit02)
                Session2.FileList.Sorter.Prepare()

                Session2.FileList.Sorter.Apply()

                ' Runs between Apply and renumbering for the same reason as in the tree rebuild:
                ' log entries must be matched against the old field 6 values.
                RemapLogEntriesToFileRows()

                Dim rowIndex As Integer
                For rowIndex = 0 To Session2.FileList.Count() - 1
                    Session2.FileList.MoveTo(rowIndex)
                    Session2.FileList.Field(6, rowIndex.ToString)
                Next

                Me.ListKind = AppSettings.ListMode.Secondary

            End If
            Session2.LogEntries.Sorter.SortBy()
            Session2.LogEntries.Sorter.SortBy(6, AppSettings.ResourceLimit02)
            Session2.LogEntries.Sorter.Prepare()
            Session2.LogEntries.Sorter.Apply()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rewrites each log entry's field 6 from its file row's old position to the row's new one,
    ''' after FileList is sorted and before its field 6 is renumbered: log entries still hold the
    ''' old positions here. For example, a log entry holding "2" whose file row now sorts to
    ''' position 0 is rewritten to "0". The first matching row wins, and an entry with no match
    ''' keeps its old value.
    ''' </summary>
    Private Sub RemapLogEntriesToFileRows()
        Dim logIndex As Integer
        For logIndex = 0 To Session2.LogEntries.Count() - 1
            ' Each Field call acts on the row chosen by the latest MoveTo on the same list, so
            ' both lists are repositioned before comparing.
            Session2.LogEntries.MoveTo(logIndex)
            Dim fileIndex As Integer
            ' The whole file list is scanned for each log entry, so the cost grows with entries
            ' times rows.
            For fileIndex = 0 To Session2.FileList.Count() - 1
                Session2.FileList.MoveTo(fileIndex)
                ' FileList field 6 keeps its old numbers throughout this loop. An entry rewritten
                ' to "0" therefore never collides with a later entry that originally held "0",
                ' because each entry is compared only once.
                If Session2.LogEntries.Field(6) = Session2.FileList.Field(6) Then
                    Session2.LogEntries.Field(6, fileIndex.ToString)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Puts FileList into standard order and renumbers field 6. As with the tree and secondary
    ''' orders, log entries are remapped first so they keep pointing at the same file rows.
    ''' </summary>
    Friend Sub RebuildDefaultList()
        Try
            ' Like the other rebuilds, this skips the file sort when the list is already in
            ' standard order.
            If Me.ListKind <> AppSettings.ListMode.Standard Then

                Session2.FileList.Sorter.SortBy()
                Session2.FileList.Sorter.SortBy(7, AppSettings.ResourceLimit03)
                Session2.FileList.Sorter.Prepare()

                Session2.FileList.Sorter.Apply()

                RemapLogEntriesToFileRows()

                Dim rowIndex As Integer
                For rowIndex = 0 To Session2.FileList.Count() - 1
                    Session2.FileList.MoveTo(rowIndex)
                    Session2.FileList.Field(6, rowIndex.ToString)
                Next

                Me.ListKind = AppSettings.ListMode.Standard

            End If

            ' LogEntries is re-sorted on every call, even when FileList was not re-sorted.
            Session2.LogEntries.Sorter.SortBy()
            Session2.LogEntries.Sorter.SortBy(6, AppSettings.ResourceLimit02)
            Session2.LogEntries.Sorter.Prepare()
            Session2.LogEntries.Sorter.Apply()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' CurrentView still holds the tab being left until it is overwritten further down. The method
    ''' saves that tab's state, applies fixed splitter distances and blanks every browser. It then
    ''' sets up the newly selected tab and reloads the active browser. PreviousView is updated only
    ''' when the whole method succeeds.
    ''' </summary>
    Friend Sub RefreshLayout()

        Try
            Me.StatusLabel.Text = String.Empty

            ' Only when leaving the queue view, the log lists are saved and each list's first
            ' selected index is remembered.
            If Me.CurrentView = AppSettings.ViewMode.Queue Then
                Session2.SaveLogLists()

                ' Each list's selection is saved in its own Try, so a failure on one list does not
                ' skip the next. The third Try covers both ThirdList and OptionsList, so a failure
                ' reading ThirdList also skips SettingsIndex.
                Try
                    If Me.GetLoadHost.FirstList.SelectedItems.Count > 0 Then
                        Me.GetLoadHost.FirstIndex = Me.GetLoadHost.FirstList.SelectedItems.Item(0).Index
                    End If
                Catch ex As Exception

                End Try

                Try
                    If Me.GetLoadHost.SecondList.SelectedItems.Count > 0 Then
                        Me.GetLoadHost.SecondIndex = Me.GetLoadHost.SecondList.SelectedItems.Item(0).Index
                    End If
                Catch ex As Exception

                End Try

                Try
                    If Me.GetLoadHost.ThirdList.SelectedItems.Count > 0 Then
                        Me.GetLoadHost.ThirdIndex = Me.GetLoadHost.ThirdList.SelectedItems.Item(0).Index

                    End If

                    If Me.GetSettingsModel.OptionsList.SelectedItems.Count > 0 Then
                        Me.GetLoadHost.SettingsIndex = Me.GetSettingsModel.OptionsList.SelectedItems.Item(0).Index
                    End If

                Catch ex As Exception

                End Try
            End If

            ' Updated only after the save above, which needs the old value to tell whether the
            ' queue view was being left.
            Me.CurrentView = Me.ResultTabs.SelectedIndex
            ' Both splitters are reset to fixed pixel distances on every tab change. The
            ' comparison avoids reassigning a distance that is already set.
            If Me.ProgressSplitter.SplitterDistance <> 356 Then
                Me.ProgressSplitter.SplitterDistance = 356
            End If

            If Me.StatusSplit.SplitterDistance <> 143 Then
                Me.StatusSplit.SplitterDistance = 143
            End If

            Me.TabTitleLabel.Text = Me.ResultTabs.SelectedTab.Text

            ' All four embedded browsers are blanked. The active one is reloaded at the end of the
            ' method if it has a URL to show.
            Me.RetryHost.MainWebBrowser.Url = New Uri("about:blank")
            Me.HeaderHost.MainWebBrowser.Url = New Uri("about:blank")
            Me.ProxyHost.MainWebBrowser.Url = New Uri("about:blank")
            Me.GetQueueModel.QueueBrowser.MainWebBrowser.Url = New Uri("about:blank")

            Select Case Me.ResultTabs.SelectedIndex

                ' Moves the options splitter one pixel and back, with Update in between, to force
                ' a relayout while keeping its position; for example 200 becomes 201, is painted,
                ' then returns to 200. The same nudge is used for the other tabs.
                Case 2
                    Me.ProxyAuth.OnLayoutChanged(Nothing, Nothing)
                    Dim savedDistance As Integer
                    Dim nextDistance As Integer
                    savedDistance = Me.OptionsSplitter.SplitterDistance
                    nextDistance = savedDistance + 1
                    Me.OptionsSplitter.SplitterDistance = nextDistance
                    Me.OptionsSplitter.Update()
                    Me.OptionsSplitter.SplitterDistance = savedDistance

                    Me.ProxyHost.OnHostResized(Nothing, Nothing)
                    Me.ActiveView = Me.ProxyHost
                    Me.BrowserStripState = Me.ProxyAuth
                    Me.AboutForm.Visible = False
                    Me.GetHistoryStore.Visible = False

                Case 0
                    ' The hide, nudge, resize and show sequence runs only while IsLoadingPage is
                    ' False. Setting it to True afterwards means later visits to this tab skip the
                    ' sequence.
                    If Me.RetryHost.IsLoadingPage = False Then
                        Me.CookieSplitter.Hide()
                        Me.RetryHost.Hide()
                        Dim savedDistance As Integer
                        Dim nextDistance As Integer
                        savedDistance = Me.RetrySplitter.SplitterDistance
                        nextDistance = savedDistance + 1
                        Me.RetrySplitter.SplitterDistance = nextDistance
                        Me.RetrySplitter.Update()
                        Me.RetrySplitter.SplitterDistance = savedDistance
                        Me.RetryHost.OnHostResized(Nothing, Nothing)
                        Me.RetryHost.Show()
                        Me.RetryHost.IsLoadingPage = True
                        Me.ProxyList.OnLayoutChanged(Nothing, Nothing)
                    End If

                    Me.ActiveView = Me.RetryHost
                    Me.RetryHost.AddressLabel.Text = String.Empty
                    Me.BrowserStripState = Me.ProxyList
                    Me.LinkStripState = Me.CookieJar
                    Me.BookmarkState = Me.ResumeBox
                    Me.LinkState = Me.AgentBox
                    Me.AboutForm.Visible = False
                    Me.GetHistoryStore.lbl_filter.Text = String.Empty
                    Me.BookmarkStore.IsTreeMode = False
                    Me.GetHistoryStore.Visible = True

                    Me.CurrentTitle = ""

                    ' A PendingSelectIndex of -1 means there is no selection to restore.
                    If Me.ResumeBox.PendingSelectIndex > -1 Then
                        Me.ResumeBox.RestoreListSelection()
                    End If

                    If AppSettings.UpdateAvailable Then
                        ' Leaves the lower pane one pixel tall; a splitter 400 high gets a
                        ' distance of 399.
                        Me.GetLeftSplitter.SplitterDistance = Me.GetLeftSplitter.Height - 1
                        Me.GetLeftSplitter.Refresh()
                    End If

                    Me.ResumeBox.BookmarkList.Invalidate()
                    Me.AgentBox.OnResized(Nothing, Nothing)
                    Me.ResumeBox.ResizeListColumns(Nothing, Nothing)
                    Me.CookieSplitter.Show()

                Case 1
                    ' Mirrors the first tab for HeaderHost and HeaderSplitterTop. One difference
                    ' is that RedirectBox.RestoreListSelection is called without checking a
                    ' pending index.
                    If Me.HeaderHost.IsLoadingPage = False Then
                        Me.HeaderSplitterBottom.Hide()
                        Me.HeaderHost.Hide()
                        Dim savedDistance As Integer
                        Dim nextDistance As Integer
                        savedDistance = Me.HeaderSplitterTop.SplitterDistance
                        nextDistance = savedDistance + 1
                        Me.HeaderSplitterTop.SplitterDistance = nextDistance
                        Me.HeaderSplitterTop.Update()
                        Me.HeaderSplitterTop.SplitterDistance = savedDistance
                        Me.HeaderHost.OnHostResized(Nothing, Nothing)
                        Me.HeaderHost.Show()
                        Me.HeaderHost.IsLoadingPage = True
                        Me.CookieStore.OnLayoutChanged(Nothing, Nothing)
                    End If

                    Me.ActiveView = Me.HeaderHost
                    Me.HeaderHost.AddressLabel.Text = String.Empty
                    Me.BrowserStripState = Me.CookieStore
                    Me.LinkStripState = Me.SecureBox
                    Me.BookmarkState = Me.RedirectBox
                    Me.LinkState = Me.CertificateList
                    Me.AboutForm.Visible = False
                    Me.CurrentTitle = ""
                    Me.RedirectBox.RestoreListSelection()

                    If AppSettings.UpdateAvailable Then
                        Me.GetRightSplitter.SplitterDistance = Me.GetRightSplitter.Height - 1
                        Me.GetRightSplitter.Refresh()
                    End If

                    Me.RedirectBox.BookmarkList.Invalidate()
                    Me.CertificateList.OnResized(Nothing, Nothing)
                    Me.RedirectBox.ResizeListColumns(Nothing, Nothing)
                    Me.GetHistoryStore.lbl_filter.Text = String.Empty
                    Me.BookmarkStore.IsTreeMode = False
                    Me.GetHistoryStore.Visible = True
                    Me.HeaderSplitterBottom.Show()

                ' Nudges the main splitter and makes the queue browser active. ActiveView is
                ' assigned before OnHostResized is called on it.
                Case 3
                    Dim savedDistance As Integer
                    Dim nextDistance As Integer
                    savedDistance = Me.GetMainSplitter.SplitterDistance

                    nextDistance = savedDistance + 1
                    Me.GetMainSplitter.SplitterDistance = nextDistance
                    Me.GetMainSplitter.Update()
                    Me.GetMainSplitter.SplitterDistance = savedDistance

                    Me.ActiveView = Me.GetQueueModel.QueueBrowser
                    Me.ActiveView.OnHostResized(Nothing, Nothing)
                    Me.GetQueueModel.QueueBrowser.AddressLabel.Text = String.Empty
                    Me.BrowserStripState = Me.GetQueueModel.QueueStrip
                    Me.GetLoadHost.HighlightActive = False
                    Me.AboutForm.Visible = False
                    Me.GetLoadHost.Invalidate()
                    Me.GetHistoryStore.Visible = False
                    ' Data loads only while IsLoaded is True and the settings tab is visible. The
                    ' flag is cleared right after LoadData, so later visits skip loading until
                    ' something sets it again.
                    If Me.IsLoaded = True And Me.GetSettingsTab.Visible = True Then
                        Me.Archive.ShowMessageNonBlocking(StringTable.GetText(-1894261095), StringTable.GetText(-1894261120), MessageBar.MessageButtons.None, -1, -1)
                        Me.Archive.Visible = True
                        Me.Archive.BringToFront()
                        ' The message bar is brought to the front and refreshed before LoadData,
                        ' so it is painted before the load runs.
                        Me.Archive.Refresh()
                        Me.GetLoadHost.LoadData()
                        Me.IsLoaded = False
                        Me.Archive.SendToBack()
                        Me.GetLoadHost.OnRefresh(Nothing, Nothing)
                        Me.ActiveView.OnHostResized(Nothing, Nothing)

                    End If
                    Me.GetSettingsModel.FirstOptionPanel.Visible = True
                    Me.GetSettingsModel.SecondOptionPanel.Visible = True

                    ' An option panel is hidden whenever its matching export path box is empty.
                    If Me.GetExportService.FirstPathBox.Text = String.Empty Then
                        Me.GetSettingsModel.FirstOptionPanel.Visible = False
                    End If

                    If Me.GetExportService.SecondPathBox.Text = String.Empty Then
                        Me.GetSettingsModel.SecondOptionPanel.Visible = False
                    End If

                Case 4
                    Me.AboutForm.Visible = False

                    Me.GetHistoryStore.Visible = False
                    ' The three sample controls get the form's base, bold and italic fonts, and
                    ' Update repaints the form straight away.
                    Me.GetExportService.NormalSample.Font = Me.BaseFont
                    Me.GetExportService.BoldSample.Font = Me.BoldFont
                    Me.GetExportService.ItalicSample.Font = Me.ItalicFont
                    Me.Update()

                Case 8
                    Me.Browser.UpdateSizeLabels()
                    Me.PageRecordStore.Attach(Me)

                    Me.AboutForm.Visible = True
                    Me.GetHistoryStore.Visible = False

                ' Places the overlay over ScanOptionsValue, puts the file list in standard order,
                ' then applies the scan-options view, toolbar and panel layout.
                Case 7
                    Me.ResultTabs.Refresh()
                    Me.ImageRecordStore._overlayText = StringTable.GetText(-1894373320)
                    Me.ImageRecordStore._hostTab = Me.ScanOptionsTab
                    Me.ImageRecordStore.AttachToControl(Me.ScanOptionsValue)
                    Me.ImageRecordStore.Refresh()
                    Me.RebuildDefaultList()

                    Me.InitializeThirdSession()
                    Me.ApplyViewState(AppSettings.ViewMode.ScanOptions)
                    Me.ApplyToolbarState(AppSettings.ViewMode.ScanOptions)

                    Me.ApplyPanelLayout(Me.CurrentView)

                    ' DoEvents lets pending messages run before the list selection is restored.
                    System.Windows.Forms.Application.DoEvents()

                    ' Restores the saved selection by deselecting and then reselecting the item.
                    ' ProcessingFlag is cleared first, and _lastSelectedIndex is reset to -1
                    ' before reselection. There is no range check here: a saved index of 5 with 3
                    ' items makes Item(5) throw, and the Catch falls back to index 0.
                    If Me._listState._selectedIndex > -1 And Me.RightListView.Items.Count > 0 Then
                        Thread.VolatileWrite(Me.ProcessingFlag, 0)

                        Try

                            Me.RightListView.Items.Item(Me._listState._selectedIndex).Selected = False

                        Catch ex As Exception
                            Me._listState._selectedIndex = 0
                            Me.RightListView.Items.Item(Me._listState._selectedIndex).Selected = False
                        End Try

                        Me._listState._lastSelectedIndex = -1
                        Me.RightListView.Items.Item(Me._listState._selectedIndex).Selected = True

                    ElseIf Me.RightListView.Items.Count > 0 Then

                        ' With no saved index but a non-empty list, the first item is selected.
                        Me.RightListView.Items.Item(0).Selected = True

                    End If

                    Me.Session2.LogEntries.View.SetRedraw(False)

                    Me.ImageRecordStore.SendToBack()
                    Me.Update()
                    Me.AboutForm.Visible = True
                    Me.GetHistoryStore.Visible = False
                ' Places the overlay over ResultsPanel, puts the file list in tree order and
                ' applies the results view, toolbar and layout.
                Case 6
                    Me.ImageRecordStore._overlayText = StringTable.GetText(-1894373320)
                    Me.ImageRecordStore._hostTab = Me.ResultsTab
                    Me.ImageRecordStore.AttachToControl(Me.ResultsPanel)
                    Me.ImageRecordStore.Refresh()

                    Me.ResultTabs.Refresh()
                    Me.RebuildTreeList()

                    Me.InitializeFirstSession()

                    Me.AboutForm.Visible = True
                    Me.GetHistoryStore.Visible = False
                    Me.ApplyViewState(AppSettings.ViewMode.Results)
                    Me.ApplyToolbarState(AppSettings.ViewMode.Results)

                    Me.ApplyPanelLayout(Me.CurrentView)

                    System.Windows.Forms.Application.DoEvents()

                    If Me._listState._selectedIndex > -1 And Me.RightListView.Items.Count > 0 Then
                        Thread.VolatileWrite(Me.ProcessingFlag, 0)
                        ' Unlike the scan-options tab, the saved index is range-checked first. A
                        ' saved index of 4 with 4 items takes the Else branch, which selects item
                        ' 0 but leaves _selectedIndex unchanged.
                        If Me._listState._selectedIndex < Me.RightListView.Items.Count Then

                            Try
                                Me.RightListView.Items.Item(Me._listState._selectedIndex).Selected = False
                                System.Windows.Forms.Application.DoEvents()
                            Catch ex As Exception
                                Me._listState._selectedIndex = 0
                                Me.RightListView.Items.Item(Me._listState._selectedIndex).Selected = False
                            End Try

                            Me._listState._lastSelectedIndex = -1
                            Me.RightListView.Items.Item(Me._listState._selectedIndex).Selected = True
                        Else
                            Me._listState._lastSelectedIndex = -1
                            Me.RightListView.Items.Item(0).Selected = True
                        End If

                    ElseIf Me.RightListView.Items.Count > 0 Then

                        Me.RightListView.Items.Item(0).Selected = True

                    End If

                    Me.RightListView.Refresh()

                    Me.LeftListView.Refresh()

                    Me.ImageRecordStore.SendToBack()

                    Me.Update()

                ' Sets the list splitter to its width minus 450, but only when the result exceeds
                ' 100. A width of 600 gives 150, while a width of 500 gives 50, which is skipped.
                Case 5
                    Me.AboutForm.Visible = True
                    Dim listWidth As Integer

                    listWidth = Me.ListSplitter.Width - 450
                    If listWidth > 100 Then

                        Me.ListSplitter.SplitterDistance = listWidth
                        Me.ListSplitter.Update()

                    End If
                    Me.ImageRecordStore._overlayText = StringTable.GetText(-1894373337)
                    Me.ImageRecordStore._hostTab = Me.SettingsTab
                    Me.ImageRecordStore.AttachToControl(Me._listState.DirListView)
                    Me.RebuildSecondList()
                    ' Makes Enter on the form press the find button's inner button.
                    Me.AcceptButton = Me.PreviewForm.cmd_Find_FindIt.InnerButton

                    Me.InitializeSecondSession()

                    Me.ApplyViewState(AppSettings.ViewMode.Settings)
                    Me.ApplyPanelLayout(Me.CurrentView)

                    ' A new MainFormController is created and reset on every visit to this tab.
                    Dim controller As New MainFormController(Me)
                    controller.Reset()

                    Dim detailHeight As Integer

                    detailHeight = Me.MainForm.DetailSplitter.Height
                    ' Gives the detail pane 120 pixels; a height of 300 sets a distance of 180.
                    ' Heights of 120 or less leave the splitter unchanged.
                    If detailHeight > 120 Then
                        Me.MainForm.DetailSplitter.SplitterDistance = detailHeight - 120
                    End If

                    Me.AboutForm.Visible = True
                    Me.GetHistoryStore.Visible = False
                    Me.MainForm.DetailSplitter.Refresh()
                    Me.ImageRecordStore.SendToBack()

                    ' Open and Delete are disabled when nothing is selected in the left list. They
                    ' are not re-enabled here when an item is selected.
                    If Me.LeftListView.SelectedItems.Count = 0 Then
                        Me.ContextButtons.OpenItem.Enabled = False
                        Me.ContextButtons.DeleteItem.Enabled = False
                    End If

                Case Else
                    PaintHelper.Surface.Update()

            End Select

            ' And and AndAlso bind alike, left to right, so every operand is joined by AndAlso and
            ' the comparisons run only after both null checks pass. The active browser was blanked
            ' above, so it is reloaded only when it holds a non-empty URL different from the one
            ' now shown.
            If Me.ActiveView.GetCurrentUrl IsNot Nothing AndAlso Me.ActiveView.MainWebBrowser.Url IsNot Nothing AndAlso Not (Me.ActiveView.GetCurrentUrl = String.Empty) AndAlso Not (Me.ActiveView.MainWebBrowser.Url.ToString = Me.ActiveView.GetCurrentUrl) Then
                Me.ActiveView.MainWebBrowser.Url = New Uri(Me.ActiveView.GetCurrentUrl)
            End If

            ' Recorded only on success. After an exception the Catch sends the message bar to the
            ' back and PreviousView keeps the earlier tab, which RebuildMainList and
            ' HandleRefreshClick then read.
            Me.PreviousView = Me.ResultTabs.SelectedIndex

        Catch ex As Exception
            Me.Archive.SendToBack()
        Finally

        End Try

    End Sub
End Class
