''' <summary>
''' Lists alert records from the main form's anchor table in an owner-drawn list, and lets the user
''' add, modify or delete them. LoadAlerts sorts the anchor table and adds each record whose fields
''' 8 and 13 are both empty to a fresh AlarmFeedRecord bound to the list. For each such record it
''' pushes one Initial state into the parallel row and pending state lists, then restores the saved
''' selection and scroll position. Selection events go through ApplySelectionState, which keeps the
''' selection hashtable and row states in step and calls named methods by late binding; painting and
''' hover tracking hand those row states to the main form's Browser. Add and Modify move the main
''' form's page host onto this panel as an editor, while Delete flags the record, waits for a
''' background refresh and reloads; SetMainForm has to come first, since nearly every handler reads
''' _mainForm.
''' </summary>
Public NotInheritable Class AlertsPanel
    ''' <summary>
    ''' Owner form that supplies the session tables, page host, browser and stores; it is assigned
    ''' only through SetMainForm.
    ''' </summary>
    Private _mainForm As LordeTra.frmMain
    ''' <summary>
    ''' Record bound to AlertsList; LoadAlerts replaces it on each load, and both close handlers
    ''' detach, release and clear it.
    ''' </summary>
    Private _alarmRecord As AlarmFeedRecord
    ''' <summary>
    ''' Re-entrancy guard, so a second TrackHover cannot start while one is still running.
    ''' </summary>
    Private _isHandlingMouseMove As Boolean = False
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '  Public Vars
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend _isUpdatingSelection As Boolean = False
    ''' <summary>
    ''' Previous mouse arguments, handed to Browser.TrackHover together with the current ones.
    ''' </summary>
    Friend _lastMouseArgs As System.Windows.Forms.MouseEventArgs = Nothing
    ''' <summary>
    ''' Top visible row saved by Add, Modify and Delete; LoadAlerts matches it by text, because the
    ''' rebuilt list holds new item objects.
    ''' </summary>
    Friend _savedTopItem As System.Windows.Forms.ListViewItem = Nothing
    ''' <summary>
    ''' Row to reselect after a reload; -1, or any index past the new row count, makes LoadAlerts
    ''' select row 0 instead.
    ''' </summary>
    Friend _savedSelectedIndex As Integer = -1
    Friend _lastSelectionArgs As System.Windows.Forms.ListViewItemSelectionChangedEventArgs
    ''' <summary>
    ''' Row under the pointer, as passed to TrackHover.
    ''' </summary>
    Friend _hoveredItem As System.Windows.Forms.ListViewItem = Nothing
    ''' <summary>
    ''' Maps the index of each selected row to that row's text; ApplySelectionState adds keys on
    ''' select and removes them on deselect.
    ''' </summary>
    Friend _selectionState As System.Collections.Hashtable
    ''' <summary>
    ''' LoadAlerts adds one Initial entry per listed record, so this list grows in step with
    ''' _rowStates.
    ''' </summary>
    Friend _pendingStates As ArrayList
    ''' <summary>
    ''' Per-row paint state (Initial or Selected), indexed like the list rows and read by PaintRow
    ''' and TrackHover.
    ''' </summary>
    Friend _rowStates As ArrayList
    ''' <summary>
    ''' Double buffering and owner draw are set together, so each cell is painted by lvw_DrawSubItem
    ''' without flicker.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.DoubleBuffered = True
        AlertsList.OwnerDraw = True
        Me.UpdateStyles()


    End Sub
    ''' <summary>
    ''' Must run before LoadAlerts or any handler; until then _mainForm is Nothing, and those
    ''' handlers fail into their empty Catch blocks.
    ''' </summary>
    Public Sub SetMainForm(ByVal f As LordeTra.frmMain)
        Try
            _mainForm = f
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Keeps f and infoList in line with one ListView selection event. On deselect it drops the
    ''' index, marks the row Initial, repaints that row and calls de_activateAnchor. On select it
    ''' adds index to text, clears the status label, marks the row Selected, repaints and calls
    ''' activateAnchor. Example: after moving the selection from row 0 to row 2, f goes from {0:
    ''' text0} to {2: text2}, and infoList goes from [Selected, Initial, Initial] to [Initial,
    ''' Initial, Selected].
    ''' </summary>
    Friend Sub ApplySelectionState(ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs, ByVal f As Hashtable, _
        ByVal infoList As System.Collections.ArrayList, _
        ByVal lv As System.Windows.Forms.ListView, _
        ByVal activateAnchor As String, ByVal de_activateAnchor As String)
        Try
            ' With no rows there is nothing to update; the Finally still runs and clears the flag.
            If lv.Items.Count = 0 Then Exit Sub
            _isUpdatingSelection = True
            If e.Item.Selected = False Then
                If f.Contains(e.ItemIndex) Then
                    f.Remove(e.ItemIndex)
                End If
                ' When the state list is shorter than the index, both the state change and the
                ' deactivate call are skipped.
                If infoList.Count > e.ItemIndex Then
                    infoList(e.ItemIndex) = AppSettings.ItemState.Initial
                    lv.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                    ' DoEvents lets the invalidated row repaint before the callback runs.
                    System.Windows.Forms.Application.DoEvents()
                    ' CallByName finds the method by its name at run time, so the string has to
                    ' name a method of this instance that late binding can reach; otherwise the
                    ' outer Catch ends the update.
                    CallByName(Me, de_activateAnchor, CallType.Method)
                End If
            Else

                If Not f.Contains(e.ItemIndex) Then
                    Try
                        ' A failed Add ends the whole update, skipping the state change and the
                        ' callback.
                        f.Add(e.ItemIndex, e.Item.Text)
                    Catch ex As Exception
                        Exit Sub
                    End Try

                End If
                _mainForm.StatusLabel.Text = String.Empty
                ' Guards against indexes that are negative or past the end of the state list; the
                ' activate callback below runs either way.
                If e.ItemIndex >= 0 And e.ItemIndex < infoList.Count Then
                    infoList(e.ItemIndex) = AppSettings.ItemState.Selected
                    lv.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                    System.Windows.Forms.Application.DoEvents()

                End If
                System.Windows.Forms.Application.DoEvents()

                Dim itemClicked As Integer = -1
                CallByName(Me, activateAnchor, CallType.Method)

            End If
            ' While the main form is modified, a selection event that leaves nothing selected
            ' reselects its own item, so one row stays selected; setting Selected can raise
            ' ItemSelectionChanged again.
            If _mainForm.IsModified = True And e.IsSelected = True Then
                If lv.SelectedItems.Count = 0 Then
                    e.Item.Selected = True
                End If
            End If
        Catch ex As Exception

        Finally
            _isUpdatingSelection = False
        End Try
    End Sub


    ''' <summary>
    ''' A double-click opens the same editor as the Modify button, but only while a row is selected.
    ''' </summary>
    Private Sub lvw_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlertsList.DoubleClick
        Try
            If AlertsList.SelectedItems.Count > 0 Then
                cmd_Modify_Click(Nothing, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub lvw_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles AlertsList.DrawColumnHeader
        ' Headers keep the default drawing; only the cells are drawn by hand.
        e.DrawDefault = True

    End Sub

    ''' <summary>
    ''' Browser.PaintRow draws the row background from _rowStates, and the cell text is then drawn
    ''' in black inside the cell bounds, on top of it. A new brush is made and disposed for each
    ''' cell.
    ''' </summary>
    Private Sub lvw_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles AlertsList.DrawSubItem
        Try

            _mainForm.Browser.PaintRow(e, _rowStates)

            Dim myBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
            e.Graphics.DrawString(e.Item.SubItems.Item(e.ColumnIndex).Text, _
                                              e.Item.Font, myBrush, e.Bounds)
            myBrush.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hover tracking is skipped while the main form reports IsConnected or IsChecked.
    ''' </summary>
    Private Sub lvw_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AlertsList.MouseMove
        Try
            If _mainForm.IsConnected Then Exit Sub
            If _mainForm.IsChecked Then Exit Sub
            If _isHandlingMouseMove = False Then
                _isHandlingMouseMove = True
                _mainForm.Browser.TrackHover(e, _lastMouseArgs, AlertsList, _pendingStates, _hoveredItem, _rowStates)
                _isHandlingMouseMove = False

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Keeps the latest event arguments and passes this panel's own collections to
    ''' ApplySelectionState, with the activate and deactivate method names taken from StringTable.
    ''' </summary>
    Friend Sub OnItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles AlertsList.ItemSelectionChanged
        Try
            _lastSelectionArgs = e
            Me.ApplySelectionState(e, _selectionState, _rowStates, AlertsList, StringTable.GetString(-1894293381), StringTable.GetString(-1894293394))

        Catch ex As Exception

        End Try

    End Sub
    Public Sub Dismiss()
        Try

        Catch ex As Exception

        End Try

    End Sub
    Public Sub Cancel()
        Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the list from the anchor table. Each matching record is adjusted field by field
    ''' before the list is filled, and the columns are then sized and captioned.
    ''' </summary>
    Friend Sub LoadAlerts()
        ' The tooltip setup sits outside the Try, so an exception here reaches the caller instead
        ' of being swallowed.
        cmd_Add.ToolTip.SetToolTip(cmd_Add.Button, StringTable.GetString(-1894293409))
        cmd_Delete.ToolTip.SetToolTip(cmd_Delete.Button, StringTable.GetString(-1894293429))
        cmd_Modify.ToolTip.SetToolTip(cmd_Modify.Button, StringTable.GetString(-1894293074))
        cmdClose.ToolTip.SetToolTip(cmdClose.Button, StringTable.GetString(-1894293107))

        Try
            Dim i As Integer
            ' The state collections are created on the first load and emptied on each reload.
            If _rowStates Is Nothing Then _rowStates = New ArrayList
            If _pendingStates Is Nothing Then _pendingStates = New ArrayList
            If _selectionState Is Nothing Then _selectionState = New Hashtable
            _rowStates.Clear()
            _pendingStates.Clear()
            _selectionState.Clear()

            ' The old record is detached from the list before it is released, so the list is never
            ' left bound to a released record.
            If Not _alarmRecord Is Nothing Then _alarmRecord.Buffers.Bind(Nothing) : _alarmRecord.Release()
            _alarmRecord = New AlarmFeedRecord
            _alarmRecord.Buffers.Bind(AlertsList)



            ' One sort key on column 2 is applied before the loop, so records are visited in that
            ' order.
            _mainForm.Session2.AnchorTable.Sorter.Reset()
            _mainForm.Session2.AnchorTable.Sorter.AddKey(2, 1024)

            _mainForm.Session2.AnchorTable.Sorter.ApplyOrKeepOrder()

            ' Visits indexes 0 to GetCursor() - 1, making each record current with SelectRecord
            ' before reading it.
            For i = 0 To _mainForm.Session2.AnchorTable.GetCursor() - 1
                _mainForm.Session2.AnchorTable.SelectRecord(i)

                ' Only records with both fields 8 and 13 empty become rows. Delete writes a
                ' StringTable value into field 8, and that is how a deleted alert drops out here.
                If _mainForm.Session2.AnchorTable.GetValue(8) = String.Empty And _mainForm.Session2.AnchorTable.GetValue(13) = String.Empty Then

                    ' Counters is cleared and loaded from the current anchor record, so the edits
                    ' below touch only this row's values.
                    _alarmRecord.Counters.Clear()
                    _alarmRecord.Counters.Add(_mainForm.Session2.AnchorTable)
                    ' A non-empty field 4 or field 3 is replaced by one fixed StringTable value,
                    ' so the column only marks that a value is present. Modify tests those columns
                    ' only for being non-empty.
                    If _alarmRecord.GetValue(4) <> String.Empty Then
                        _alarmRecord.SetValue(4, StringTable.GetString(-1894315948))

                    End If
                    If _alarmRecord.GetValue(3) <> String.Empty Then
                        _alarmRecord.SetValue(3, StringTable.GetString(-1894315948))

                    End If
                    ' Field 7 is inverted: a stored value becomes empty, and an empty one becomes
                    ' the marker string.
                    If _alarmRecord.GetValue(7) <> String.Empty Then
                        _alarmRecord.SetValue(7, String.Empty)
                    Else
                        _alarmRecord.SetValue(7, StringTable.GetString(-1894315948))
                    End If
                    ' Column 2 holds a site key; when SiteTable finds it, the key is swapped for
                    ' that site's field 1. This is the value Delete and Modify compare against
                    ' SiteTable field 1, and when the seek fails the raw key stays.
                    If _mainForm.Session2.SiteTable.Cursors.Seek(_alarmRecord.GetValue(2)) Then
                        _alarmRecord.SetValue(2, _mainForm.Session2.SiteTable.GetValue(1))


                    End If

                    ' Both state lists get one entry per accepted record.
                    _rowStates.Add(AppSettings.ItemState.Initial)
                    _pendingStates.Add(AppSettings.ItemState.Initial)
                End If
            Next
            ' After the loop the anchor table is left sorted on column 0, in reverse.
            _mainForm.Session2.AnchorTable.Sorter.Reset()
            _mainForm.Session2.AnchorTable.Sorter.AddKey(0, 20)

            _mainForm.Session2.AnchorTable.Sorter.Reverse()
            _mainForm.Session2.AnchorTable.Sorter.ApplyOrKeepOrder()

            ' Width 0 hides column 0, but Delete and Modify still read its text as the alert name.
            _alarmRecord.Buffers.Columns.SetWidth(0, 0)
            _alarmRecord.Buffers.Columns.SetWidth(1, 400)
            _alarmRecord.Buffers.Columns.SetCaption(1, StringTable.GetString(-1894292998))
            _alarmRecord.Buffers.Columns.SetWidth(2, 100)
            _alarmRecord.Buffers.Columns.SetCaption(2, StringTable.GetString(-1894296901))
            _alarmRecord.Buffers.Columns.SetWidth(3, 80)
            _alarmRecord.Buffers.Columns.SetCaption(3, StringTable.GetString(-1894293010))
            _alarmRecord.Buffers.Columns.SetWidth(4, 60)
            _alarmRecord.Buffers.Columns.SetCaption(4, StringTable.GetString(-1894293025))
            _alarmRecord.Buffers.Columns.SetWidth(5, 60)
            _alarmRecord.Buffers.Columns.SetCaption(5, StringTable.GetString(-1894293037))
            _alarmRecord.Buffers.Columns.SetWidth(6, 80)
            _alarmRecord.Buffers.Columns.SetCaption(7, StringTable.GetString(-1894296778))
            _alarmRecord.Buffers.Columns.SetWidth(7, 80)
            _alarmRecord.Buffers.Columns.SetCaption(6, StringTable.GetString(-1894293053))
            _alarmRecord.Buffers.Columns.SetWidth(8, 400)

            ' Fill writes the bound record's rows into AlertsList.
            _alarmRecord.Buffers.Fill()

            If AlertsList.Items.Count > 0 Then
                ' Example: with 5 rows and a saved index of 4, deleting that row leaves 4 rows.
                ' Then 4 < 4 fails, so row 0 is selected instead.
                If _savedSelectedIndex > -1 And _savedSelectedIndex < AlertsList.Items.Count Then
                    Dim itemScrollto As ListViewItem = Nothing
                    For ii As Integer = 0 To AlertsList.Items.Count - 1

                        ' The first row whose text equals the saved top row's text becomes the
                        ' scroll target.
                        If AlertsList.Items(ii).Text = _savedTopItem.Text Then
                            itemScrollto = AlertsList.Items(ii)
                            Exit For
                        End If
                    Next
                    If Not itemScrollto Is Nothing Then
                        AlertsList.TopItem = itemScrollto
                    End If

                    ' Selecting here raises ItemSelectionChanged, so ApplySelectionState sets the
                    ' row state and runs the activate callback.
                    AlertsList.Items(_savedSelectedIndex).Selected = True
                    AlertsList.Items(_savedSelectedIndex).EnsureVisible()

                Else
                    AlertsList.Items(0).Selected = True

                End If

            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Empties and hides the panel; the Finally detaches and releases the record even when an
    ''' earlier step throws.
    ''' </summary>
    Private Sub mnu_Alerts_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            AlertsList.Items.Clear()
            _mainForm.Browser.ClearHighlight()
            Me.Visible = False
        Catch ex As Exception

        Finally
            If Not _alarmRecord Is Nothing Then _alarmRecord.Buffers.Bind(Nothing) : _alarmRecord.Release()
            _alarmRecord = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Delete flow for the selected row: confirm, mark matching anchor records in field 8, wait for
    ''' the bookmark refresh to finish, then reload.
    ''' </summary>
    Private Sub cmd_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Delete.Click
        Try
            If AlertsList.SelectedItems.Count > 0 Then

                Dim substituted_Url As String
                Dim website = AlertsList.SelectedItems(0).SubItems(2).Text
                Dim i As Integer

                ' The loop stops on the SiteTable record whose field 1 equals the row's column 2,
                ' or ends on the last record when none match.
                For i = 0 To _mainForm.Session2.SiteTable.GetCursor() - 1
                    _mainForm.Session2.SiteTable.SelectRecord(i)
                    If _mainForm.Session2.SiteTable.GetValue(1) = website Then
                        Exit For
                    End If
                Next

                substituted_Url = AlertsList.SelectedItems(0).SubItems(1).Text
                ' The message combines column 1 of the row with a StringTable suffix; only an Ok
                ' result goes on to mark records.
                If _mainForm.Archive.ShowMessageCore(StringTable.GetString(-1894293200), substituted_Url & StringTable.GetString(-1894290708), MessageBar.MessageButtons.Button_OK_Cancel, -1, -1, True) = Microsoft.VisualBasic.MsgBoxResult.Ok Then
                    ' Selection and scroll position are saved before the list is rebuilt, so
                    ' LoadAlerts can restore them.
                    _savedSelectedIndex = AlertsList.SelectedItems(0).Index
                    _savedTopItem = AlertsList.TopItem
                    _mainForm.Cursor = Cursors.WaitCursor
                    _mainForm.ImageRecordStore.StatusText = StringTable.GetString(-1894293227)

                    ' The status overlay is hosted on and centred over the active result tab, and
                    ' refreshed so it shows at once.
                    _mainForm.ImageRecordStore.HostTab = _mainForm.ResultTabs.SelectedTab
                    _mainForm.ImageRecordStore.CenterOn(_mainForm.ResultTabs.SelectedTab)
                    _mainForm.ImageRecordStore.Refresh()

                    ' DoEvents gives the overlay and wait cursor a chance to paint before the
                    ' scan.
                    System.Windows.Forms.Application.DoEvents()

                    Dim anchor_To_remove = AlertsList.SelectedItems(0).SubItems(0).Text
                    ' Every anchor record whose field 0 equals the row's name is marked, so two
                    ' records sharing a name are both flagged.
                    For i = 0 To _mainForm.Session2.AnchorTable.GetCursor() - 1
                        _mainForm.Session2.AnchorTable.SelectRecord(i)
                        If _mainForm.Session2.AnchorTable.GetValue(0) = anchor_To_remove Then
                            _mainForm.Session2.AnchorTable.SetValue(8, StringTable.GetString(-1894315948))
                        End If
                    Next

                    ' IsUiBusy is set first, then VolatileRead forces a fresh read of IsRefreshing
                    ' on every pass, so the loop ends once another thread sets it to 0. DoEvents
                    ' keeps the window painting meanwhile.
                    System.Threading.Thread.VolatileWrite(_mainForm.BookmarkStore.IsUiBusy, 1)
                    While System.Threading.Thread.VolatileRead(_mainForm.BookmarkStore.IsRefreshing) <> 0
                        System.Windows.Forms.Application.DoEvents()

                    End While

                End If

                ' The reload and rebuild run whether the prompt was confirmed or cancelled.
                _mainForm.Session2.ReloadAlerts()
                _mainForm.Cursor = Cursors.Arrow
                LoadAlerts()

            End If

        Catch ex As Exception
        Finally
            ' This Finally runs on every path, including when no row is selected, so IsUiBusy
            ' always ends at 0.
            _mainForm.ImageRecordStore.SendToBack()
            System.Threading.Thread.VolatileWrite(_mainForm.BookmarkStore.IsUiBusy, 0)

            _mainForm.Cursor = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Opens the main form's page host as an editor over this panel, filled from the selected row.
    ''' Columns 1, 8, 0 and 6 give the URL, description, name and interval; columns 3, 4 and 5 give
    ''' the notify, sound and repeat checks; anchor field 11 gives the active check.
    ''' </summary>
    Private Sub cmd_Modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Modify.Click
        Try

            Dim website As String
            Dim selectedSite As Integer
            Dim pageHeight As Integer
            Dim alertName As String
            Dim recordIndex As Integer
            Dim pageWidth As Integer
            Dim j As Integer
            Try

                If AlertsList.SelectedItems.Count > 0 Then
                    ' Selection and scroll position are saved before the editor opens, so a later
                    ' LoadAlerts can put them back.
                    _savedSelectedIndex = AlertsList.SelectedItems(0).Index
                    _savedTopItem = AlertsList.TopItem
                    alertName = AlertsList.SelectedItems(0).Text
                    ' The host's size is read before it is moved onto this panel and written back
                    ' afterwards, so its size stays as it was.
                    pageWidth = _mainForm.GetPageHost.Width
                    pageHeight = _mainForm.GetPageHost.Height
                    _mainForm.Session2.AnchorTable.Cursors.Seek(alertName)
                    _mainForm.GetPageHost.Parent = Me
                    _mainForm.GetPageHost.Location = _mainForm.AgentSplitterTop.Location
                    _mainForm.GetPageHost.BringToFront()
                    _mainForm.GetPageHost.UrlBox.Text = AlertsList.SelectedItems(0).SubItems(1).Text
                    _mainForm.GetPageHost.DescriptionBox.Text = AlertsList.SelectedItems(0).SubItems(8).Text
                    ' The active check is on when field 11 of the sought anchor record is empty;
                    ' any stored value turns it off.
                    _mainForm.GetPageHost.ActiveCheck.Checked = CBool(IIf(_mainForm.Session2.AnchorTable.GetValue(11) <> String.Empty, False, True))
                    _mainForm.GetPageHost.NotifyCheck.Checked = CBool(IIf(AlertsList.SelectedItems(0).SubItems(3).Text <> String.Empty, True, False))
                    _mainForm.GetPageHost.NameBox.Text = AlertsList.SelectedItems(0).SubItems(0).Text
                    ' CInt throws on non-numeric interval text; the inner Catch then stops the
                    ' setup, leaving the editor partly filled and not shown.
                    _mainForm.GetPageHost.IntervalUpDown.Value = CInt(AlertsList.SelectedItems(0).SubItems(6).Text)
                    ' Sound starts off and repeat disabled. A non-empty column 4 turns sound on,
                    ' and a non-empty column 5 then also turns repeat on.
                    _mainForm.GetPageHost.SoundCheck.Checked = False
                    _mainForm.GetPageHost.RepeatCheck.Enabled = False
                    If AlertsList.SelectedItems(0).SubItems(4).Text <> String.Empty Then
                        _mainForm.GetPageHost.SoundCheck.Checked = True
                        _mainForm.GetPageHost.SoundCheck.Enabled = True
                        _mainForm.GetPageHost.RepeatCheck.Checked = False
                        If AlertsList.SelectedItems(0).SubItems(5).Text <> String.Empty Then
                            _mainForm.GetPageHost.RepeatCheck.Checked = True
                        End If
                    End If
                    _mainForm.GetPageHost.IsEditing = True
                    _mainForm.GetPageHost.SiteCombo.Items.Clear()
                    ' The SiteTable position is saved here and restored after the loop, because
                    ' each Seek in the loop moves it.
                    recordIndex = _mainForm.Session2.SiteTable.GetRecordIndex()
                    website = AlertsList.SelectedItems(0).SubItems(2).Text
                    selectedSite = -1
                    ' The combo is filled in RedirectBox order, so combo index j matches
                    ' RedirectBox row j. With no matching site it stays at -1, and with several
                    ' matches the last one wins.
                    For j = 0 To _mainForm.RedirectBox.ItemsList.Items.Count - 1
                        _mainForm.Session2.SiteTable.Cursors.Seek(_mainForm.RedirectBox.ItemsList.Items(j).Text)
                        _mainForm.GetPageHost.SiteCombo.Items.Add(_mainForm.Session2.SiteTable.GetValue(1))
                        If _mainForm.Session2.SiteTable.GetValue(1) = website Then
                            selectedSite = j
                        End If
                    Next
                    _mainForm.GetPageHost.SiteCombo.SelectedIndex = selectedSite
                    _mainForm.Session2.SiteTable.SelectRecord(recordIndex)
                    _mainForm.GetPageHost.Caption = "Modify"
                    _mainForm.GetPageHost.Width = pageWidth
                    _mainForm.GetPageHost.Height = pageHeight
                    _mainForm.Browser.HideOverlays()
                    _mainForm.GetPageHost.IsShown = True
                    _mainForm.GetPageHost.Visible = True
                    _mainForm.GetPageHost.IsClosing = False

                End If
                ' Leaving early still runs the outer Finally, which re-enables both content
                ' panels.
                Exit Sub

            Catch ex As Exception

            End Try

        Finally
            ' Both content panels are re-enabled on every exit path, including failures.
            _mainForm.ResumeBox.ContentPanel.Enabled = True
            _mainForm.RedirectBox.ContentPanel.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Opens the same page host with blank fields, IsEditing off and the create caption. The site
    ''' is preselected by the numeric id in RedirectBox's selected row, and no selected alert is
    ''' needed.
    ''' </summary>
    Private Sub cmd_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Add.Click
        Try

            Dim selectedSiteId As Integer
            Dim selectedSite As Integer
            Dim pageHeight As Integer
            Dim alertName As String
            Dim recordIndex As Integer
            Dim pageWidth As Integer
            Dim j As Integer
            Try

                ' A selected row only supplies defaults; creating also works without one.
                If True Then
                    If AlertsList.SelectedItems.Count > 0 Then alertName = AlertsList.SelectedItems(0).Text
                    pageWidth = _mainForm.GetPageHost.Width
                    pageHeight = _mainForm.GetPageHost.Height
                    If AlertsList.SelectedItems.Count > 0 Then _mainForm.Session2.AnchorTable.Cursors.Seek(alertName)
                    _mainForm.GetPageHost.Parent = Me
                    _mainForm.GetPageHost.Location = _mainForm.AgentSplitterTop.Location
                    _mainForm.GetPageHost.BringToFront()
                    _mainForm.GetPageHost.UrlBox.Text = String.Empty
                    _mainForm.GetPageHost.DescriptionBox.Text = String.Empty
                    _mainForm.GetPageHost.ActiveCheck.Checked = False
                    ' AndAlso stops before SelectedItems(0) is read when nothing is selected.
                    _mainForm.GetPageHost.NotifyCheck.Checked = CBool(AlertsList.SelectedItems.Count > 0 AndAlso AlertsList.SelectedItems(0).SubItems(3).Text <> String.Empty)
                    _mainForm.GetPageHost.SoundCheck.Checked = False
                    _mainForm.GetPageHost.RepeatCheck.Enabled = False
                    _mainForm.GetPageHost.IsEditing = False
                    _mainForm.GetPageHost.SiteCombo.Items.Clear()
                    recordIndex = _mainForm.Session2.SiteTable.GetRecordIndex()
                    ' Id 0 is used when RedirectBox has no selection. Non-numeric text makes CInt
                    ' throw, and the inner Catch then stops the setup.
                    selectedSiteId = 0
                    If _mainForm.RedirectBox.ItemsList.SelectedItems.Count > 0 Then
                        selectedSiteId = CInt(_mainForm.RedirectBox.ItemsList.SelectedItems(0).Text)
                    End If
                    selectedSite = -1
                    For j = 0 To _mainForm.RedirectBox.ItemsList.Items.Count - 1
                        _mainForm.Session2.SiteTable.Cursors.Seek(_mainForm.RedirectBox.ItemsList.Items(j).Text)
                        _mainForm.GetPageHost.SiteCombo.Items.Add(_mainForm.Session2.SiteTable.GetValue(1))
                        ' Field 0 is compared as a number, so text "12" (12.0) matches id 12.
                        If CDbl(_mainForm.Session2.SiteTable.GetValue(0)) = selectedSiteId Then
                            selectedSite = j
                        End If
                    Next
                    _mainForm.GetPageHost.SiteCombo.SelectedIndex = selectedSite
                    _mainForm.Session2.SiteTable.SelectRecord(recordIndex)
                    _mainForm.GetPageHost.Caption = "Create alert"
                    _mainForm.GetPageHost.Width = pageWidth
                    _mainForm.GetPageHost.Height = pageHeight
                    ' With no selection the saved index is -1, so the next LoadAlerts selects row
                    ' 0.
                    If AlertsList.SelectedItems.Count > 0 Then _savedSelectedIndex = AlertsList.SelectedItems(0).Index Else _savedSelectedIndex = -1
                    _savedTopItem = AlertsList.TopItem
                    _mainForm.Browser.HideOverlays()
                    _mainForm.GetPageHost.IsShown = True
                    _mainForm.GetPageHost.Visible = True
                    _mainForm.GetPageHost.IsClosing = False

                End If
                Exit Sub

            Catch ex As Exception

            End Try

        Finally
            _mainForm.ResumeBox.ContentPanel.Enabled = True
            _mainForm.RedirectBox.ContentPanel.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' The menu items pass Nothing as sender and arguments to the button handlers, which read
    ''' neither.
    ''' </summary>
    Private Sub cmdAdd_mnu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddMenuItem.Click
        Try

            cmd_Add_Click(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cmd_Modify_mnu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModifyMenuItem.Click
        Try

            cmd_Modify_Click(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cmdRemove_mnu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteMenuItem.Click
        Try

            cmd_Delete_Click(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Repeats the cmdClose steps inside a single Try, so the record is released only when the
    ''' steps before it succeed.
    ''' </summary>
    Private Sub cmdClose_mnu_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose1.Click
        Try

            AlertsList.Items.Clear()
            _mainForm.Browser.ClearHighlight()
            Me.Visible = False
            If Not _alarmRecord Is Nothing Then _alarmRecord.Buffers.Bind(Nothing) : _alarmRecord.Release()
            _alarmRecord = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SecondaryShadow_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SecondaryShadow.Paint

    End Sub



#Region "Other Names"

    ''' <summary>
    ''' The toolbar's alert button takes the panel off its current host before placing it on the
    ''' alerts tab; the list is filled for the new showing, since closing empties it.
    ''' </summary>
    Friend Sub RemiveFromPnael()
        ' With no parent, the removal is skipped and only the reload runs.
        If Not Me.Parent Is Nothing Then Me.Parent.Controls.Remove(Me)
        LoadAlerts()
    End Sub

#End Region
End Class
