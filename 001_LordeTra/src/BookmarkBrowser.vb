''' <summary>
''' Hosts two owner-drawn list views, a topic list (lvwTopic) and an entry list (lvw_bookmarks), and
''' drives the form set by SetMainForm from their hover, selection and context-menu events. Each
''' handler branches on ResultTabs: tab 0 uses BookmarkEntries and BookmarkTopics, and tab 1 uses
''' HistoryEntries and HistoryTopics. The per-row state lists ItemStates and TopicItemStates choose
''' each row's painted background, and the mouse-move, selection and clear-state methods are what
''' write them. Selecting a topic shows that topic's entries, and selecting an entry fetches or
''' navigates to its URL and records indices that RestoreListSelection and RestoreSelectedItem
''' reapply later. The _waitBeforeSync flag is held while a selection is processed so that events
''' pumped by the many DoEvents calls give up rather than start a second load, and nearly every
''' handler swallows its exceptions.
''' </summary>
Public NotInheritable Class BookmarkBrowser

    ''' <summary>
    ''' Win32 call from user32; ResizeListColumns passes 0 for wBar, which is the SB_HORZ value,
    ''' with bShow False, so it hides the entry list's horizontal scroll bar before widening its
    ''' first column.
    ''' </summary>
    Private Declare Function ShowScrollBar Lib "user32" (ByVal hwnd As IntPtr, _
    ByVal wBar As Integer, ByVal bShow As Boolean) As Integer

    ''' <summary>
    ''' Assigned by SetMainForm and read by the handlers without a null check, so an event that
    ''' arrives before SetMainForm throws inside the handler and its Catch ends it silently.
    ''' </summary>
    Private ff As LordeTra.frmMain
    Private _firstTime As Boolean = False
    ''' <summary>
    ''' Row the pointer last rested on in the entry list, set at the end of ProcessListMouseMove.
    ''' Its bounds detect a move that stays on the same row, and its state goes back to Initial when
    ''' the hover moves on.
    ''' </summary>
    Friend HoverItem As ListViewItem = Nothing
    Friend PendingItem As ListViewItem = Nothing
    ''' <summary>
    ''' Previous pointer position. ProcessListMouseMove compares each move with it and stores the
    ''' new event, and ProcessTopicMouseTracking hands it to the browser as well.
    ''' </summary>
    Friend LastMouseArgs As MouseEventArgs = Nothing
    Friend IsSelectingAll As Boolean = False
    Friend IsBulkUpdating As Boolean = False
    Private _webBook_txtSearch_KeyUp As Boolean = False
    ''' <summary>
    ''' Paint state of each entry row, indexed by row index and compared with the
    ''' AppSettings.ItemState values Selected, selNoHover, wasSelected and Initial. The draw handler
    ''' exits when the list is empty, and a row index past its end makes that cell's paint stop in
    ''' the Catch.
    ''' </summary>
    Friend ItemStates As ArrayList
    Friend IsPaintSuspended As Boolean = False
    ''' <summary>
    ''' While True, the entry list's draw handler paints nothing at all, neither background nor
    ''' text.
    ''' </summary>
    Friend IsCustomPaintDisabled As Boolean = False
    ''' <summary>
    ''' Set for the whole of ProcessBookmarkSelection and ProcessTopicSelection and cleared in their
    ''' Finally blocks. While it is set, ProcessListMouseMove and ProcessTopicSelection return at
    ''' once, so events pumped by DoEvents during a load cannot start another one.
    ''' </summary>
    Private _waitBeforeSync As Boolean = False
    ''' <summary>
    ''' Created empty on the first hover, then sorted and binary-searched for the hovered row's text
    ''' on later moves in ProcessListMouseMove.
    ''' </summary>
    Private wstart As ArrayList
    Private wstop As ArrayList
    ''' <summary>
    ''' Re-entrancy guards for the two MouseMove handlers; a move that arrives while the previous
    ''' one is still being processed, for example through DoEvents, is dropped.
    ''' </summary>
    Private _tmer_book_mouseMove As Boolean = False
    Private _tmer_topic_mouseMove As Boolean = False
    Friend IsSelectionPending As Boolean = False
    ''' <summary>
    ''' While True, ProcessListMouseMove returns at once. It is set around ClearSelectionStates in
    ''' hover-select mode and is also exposed as SuppressEvents.
    ''' </summary>
    Friend IsTopicSelecting As Boolean = False
    ''' <summary>
    ''' Makes ProcessListMouseMove take the highlight path even when mnu_Bookmark_Delete is checked,
    ''' and skips the hover delay and the automatic selection.
    ''' </summary>
    Friend IsDirectSelect As Boolean = False
    ''' <summary>
    ''' Ticks of the last hover-driven selection. A new one is held off until DelayUpDown.Value
    ''' milliseconds have passed, at 10,000 ticks per millisecond.
    ''' </summary>
    Friend LastSelectTicks As Long = 0
    ''' <summary>
    ''' Maps a selected entry row's index to its text. An entry is added on select and removed on
    ''' deselect, and the table is created in the constructor.
    ''' </summary>
    Friend SelectedIndexTexts As Hashtable
    ''' <summary>
    ''' Time of the last entry or topic selection event. A select that comes less than 16,640,380
    ''' ticks (about 1.66 s) later, while several rows are selected, only repaints its row instead
    ''' of loading.
    ''' </summary>
    Private _update_dategrid As DateTime = Now
    Friend AnchorIndex As Integer = -1
    Friend PreviousIndex As Integer = -1
    Friend HoverIndex As Integer = -1
    Friend LastIndex As Integer = -1
    Friend IsEditingBookmark As Boolean = False
    Friend LoadFailed As Boolean = False
    Friend IsBusy As Boolean = False
    Friend IsRefreshingAll As Boolean = False
    ''' <summary>
    ''' Entry-list top row and selected row, saved on each selection. RestoreListSelection reapplies
    ''' them when they are still in range and then clears SelectedItemIndex.
    ''' </summary>
    Friend TopItemIndex As Integer = -1
    Friend SelectedItemIndex As Integer = -1
    ''' <summary>
    ''' Topic-list scroll position and pending topic selection for RestoreListSelection, where -1
    ''' means none; PendingSelectIndex is cleared after use.
    ''' </summary>
    Friend SavedTopIndex As Integer = -1
    Friend PendingSelectIndex As Integer = -1
    ''' <summary>
    ''' First selected entry row after the last selection change; RestoreSelectedItem toggles this
    ''' row to reload its page.
    ''' </summary>
    Friend LastSelectedIndex As Integer = -1
    Friend LastTopicIndex As Integer = -1
    ''' <summary>
    ''' Set by a right-button MouseDown while a row is selected, so that the following Click does
    ''' not reload; RestoreSelectedItem clears it.
    ''' </summary>
    Friend IsRightClick As Boolean = False
    ''' <summary>
    ''' URL of the last tab-0 entry sent to RetryHost, assigned only when it differs from the stored
    ''' one.
    ''' </summary>
    Private _lastLoadedUrl As String = String.Empty
    ''' <summary>
    ''' Handed, together with the topic state lists, to the browser's TrackHover on each topic-list
    ''' move.
    ''' </summary>
    Friend DragAnchorItem As ListViewItem = Nothing
    ''' <summary>
    ''' Maps a topic row index to the topic text. During a search only selections are added;
    ''' otherwise entries follow select and deselect.
    ''' </summary>
    Friend TopicSelectionMap As Hashtable
    Friend TopicSelectionStates As ArrayList
    ''' <summary>
    ''' Paint state of each topic row, indexed like ItemStates and read by lvwTopic_DrawSubItem.
    ''' </summary>
    Friend TopicItemStates As ArrayList
    ''' <summary>
    ''' Indices of rows recently hovered in hover-select mode. Each later move marks all of them
    ''' wasSelected, and once the list holds more than 10 the oldest 3 are dropped.
    ''' </summary>
    Friend RecentHoverIndexes As ArrayList
    ''' <summary>
    ''' URL last navigated to from this panel. RestoreSelectedItem reloads the selected row when the
    ''' active view shows a different URL.
    ''' </summary>
    Friend CurrentPageUrl As String = String.Empty

    ''' <summary>
    ''' Both lists are owner-drawn, so every visible cell is painted by the DrawSubItem handlers
    ''' below. Only SelectedIndexTexts is created here; ItemStates, TopicItemStates and
    ''' TopicSelectionMap must be assigned before the lists are drawn or selected, or those handlers
    ''' end in their Catch.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or _
          System.Windows.Forms.ControlStyles.UserPaint Or _
          System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer, True)
        Me.DoubleBuffered = True
        Me.UpdateStyles()
        Me.BackColor = Color.Transparent
        Me.lvw_bookmarks.OwnerDraw = True
        Me.lvwTopic.OwnerDraw = True
        Me.SelectedIndexTexts = New Hashtable
    End Sub

    ''' <summary>
    ''' Must run before any list event is handled, because the handlers read the stored form without
    ''' checking it.
    ''' </summary>
    Public Sub SetMainForm(ByVal mainForm As LordeTra.frmMain)
        ff = mainForm
    End Sub

    ''' <summary>
    ''' Restores the topic and bookmark selection and scroll position
    ''' </summary>
    Friend Sub RestoreListSelection()
        Try
            ' A pending topic index is applied only when it lies inside the current list. For
            ' example, PendingSelectIndex 5 with 4 topics is ignored and the fallback below
            ' selects row 0 instead.
            If Me.PendingSelectIndex > -1 And Me.lvwTopic.Items.Count > Me.PendingSelectIndex Then
                Me.ResizeListColumns(Nothing, Nothing)
                Me.lvwTopic.Items(Me.PendingSelectIndex).Selected = True
                Me.lvwTopic.Items(Me.PendingSelectIndex).EnsureVisible()
            End If
            ' Falls back to the first topic, so a non-empty topic list ends up with a selection.
            ' Selecting it fires ProcessTopicSelection as a click would.
            If Me.lvwTopic.SelectedItems.Count = 0 And Me.lvwTopic.Items.Count > 0 Then
                Me.lvwTopic.Items(0).Selected = True
            End If
            ' SavedTopIndex is applied only when it is still inside the current topic list.
            If Me.SavedTopIndex > -1 And Me.SavedTopIndex < Me.lvwTopic.Items.Count Then
                Me.lvwTopic.TopItem = Me.lvwTopic.Items(Me.SavedTopIndex)
            End If
            Me.lvwTopic.Invalidate()
            ' Pumps pending messages, including the repaint just requested, before the entry
            ' indices are checked against the entry list's current item count.
            System.Windows.Forms.Application.DoEvents()
            ' Selecting the saved entry row fires ProcessBookmarkSelection, which loads that row
            ' and records SelectedItemIndex again; the reset below clears it.
            If Me.SelectedItemIndex > -1 And Me.SelectedItemIndex < Me.lvw_bookmarks.Items.Count Then
                Me.lvw_bookmarks.Items(Me.SelectedItemIndex).Selected = True
            End If
            If Me.TopItemIndex > -1 And Me.TopItemIndex < Me.lvw_bookmarks.Items.Count Then
                Me.lvw_bookmarks.TopItem = Me.lvw_bookmarks.Items(Me.TopItemIndex)
            End If
            If Me.SelectedItemIndex > -1 And Me.SelectedItemIndex < Me.lvw_bookmarks.Items.Count Then
                Me.lvw_bookmarks.Items(Me.SelectedItemIndex).EnsureVisible()
            End If
            Me.lvw_bookmarks.Invalidate()
            ' Clearing both pending indices makes a repeated call leave the selections alone;
            ' TopItemIndex and SavedTopIndex are kept.
            Me.SelectedItemIndex = -1
            Me.PendingSelectIndex = -1
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Every entry cell is painted by lvw_bookmarks_DrawItem; the wrapper keeps any paint error
    ''' from leaving the event.
    ''' </summary>
    Private Sub lvw_bookmarks_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles lvw_bookmarks.DrawSubItem
        Try
            Me.lvw_bookmarks_DrawItem(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Paints one entry cell: first a vertical gradient chosen by the row's ItemStates entry, then,
    ''' for column 0 only, the entry title with a right-aligned status suffix. Any exception, such
    ''' as a row past the end of ItemStates or an unreadable date, stops the cell after whatever was
    ''' already drawn.
    ''' </summary>
    Private Sub lvw_bookmarks_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs)
        Try
            Dim lgbr As System.Drawing.Drawing2D.LinearGradientBrush = Nothing
            ' Left indent in pixels for the cell text; bounds.X is moved right by this amount.
            Dim orr As Integer = 4
            If Me.lvw_bookmarks Is Nothing Then
                Exit Sub
            End If
            ' Nothing is painted, not even the background, while the state list is empty or custom
            ' paint is off.
            If Me.ItemStates.Count = 0 Then
                Exit Sub
            ElseIf Me.IsCustomPaintDisabled Then
                Exit Sub
            End If
            ' Selected rows get the accent gradient and selNoHover rows the control-face gradient.
            ' The brush spans the whole row while only the cell rectangle is filled, so the
            ' gradient lines up across columns.
            If Me.ItemStates.Item(e.ItemIndex) = AppSettings.ItemState.Selected Then
                lgbr = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                Try
                    e.Graphics.FillRectangle(lgbr, e.Bounds)
                Catch ex As Exception
                Finally
                    lgbr.Dispose()
                    lgbr = Nothing
                End Try
            ElseIf Me.ItemStates.Item(e.ItemIndex) = AppSettings.ItemState.selNoHover Then
                If ff.FilePanelState.HoverOption.Checked = True Then
                    lgbr = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                Else
                    lgbr = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                End If
                Try
                    e.Graphics.FillRectangle(lgbr, e.Bounds)
                Catch ex As Exception
                Finally
                    lgbr.Dispose()
                    lgbr = Nothing
                End Try
            ElseIf (e.Item.GetBounds(ItemBoundsPortion.Entire).Y > 0) Then

                lgbr = New System.Drawing.Drawing2D.LinearGradientBrush( _
                        e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                Try : e.Graphics.FillRectangle(lgbr, e.Bounds)
                Catch ex As Exception
                Finally
                    lgbr.Dispose() : lgbr = Nothing
                End Try
            End If

            Dim drawRect As Boolean = True
            Dim bounds As Rectangle = e.Bounds
            bounds.X = bounds.X + orr

            If drawRect = True Then
                ' Only column 0 gets text; other columns keep just their background.
                If e.ColumnIndex = 0 Then
                    Dim textBrush As Color = Color.Black
                    If e.ColumnIndex = 0 Then
                        ' When BookmarkView finds the row text, the drawn text becomes field 2 and
                        ' the suffix is built from field 6; when it does not, the raw row text is
                        ' drawn with no suffix.
                        Dim site As String = e.Item.Text
                        Dim schedu As String = String.Empty
                        Dim xtraSpace As Integer = 55
                        If ff.ResultTabs.SelectedIndex = 0 Then
                            If ff.Session2.BookmarkView.Cursors.Find(site) Then
                                site = ff.Session2.BookmarkView.GetValue(2)
                                If Not ff.Session2.BookmarkView.GetValue(6) = String.Empty Then
                                    ' Field 6 is parsed as a date. A value CDate cannot read
                                    ' throws and stops the text for this row, and a date in the
                                    ' future adds no suffix.
                                    Dim ini As DateTime = CDate(ff.Session2.BookmarkView.GetValue(6))
                                    If ini < Now Then
                                        ' The age uses the largest unit whose count exceeds 1,
                                        ' with one decimal. For example, 36 hours gives " ( 1.5
                                        ' days ago )", and 90 minutes gives TotalDays 0.06 but
                                        ' TotalHours 1.5, so " ( 1.5 hours ago )". One minute or
                                        ' less uses a string-table text.
                                        If (Now - ini).TotalDays > 1 Then
                                            schedu = schedu & " ( " & (Now - ini).TotalDays.ToString("0.0") & " days ago )"
                                        ElseIf (Now - ini).TotalHours > 1 Then
                                            schedu = schedu & " ( " & (Now - ini).TotalHours.ToString("0.0") & " hours ago )"
                                        ElseIf (Now - ini).TotalMinutes > 1 Then
                                            schedu = schedu & " ( " & (Now - ini).TotalMinutes.ToString("0.0") & " minutes ago )"
                                        Else
                                            schedu = schedu & StringTable.GetString(-1894291155)
                                        End If
                                    End If
                                Else
                                    ' An empty field 6 shows the manual-refresh note instead of an
                                    ' age.
                                    schedu = schedu & " ( manual refresh mode ) "
                                End If
                            End If
                            ' The suffix is right-aligned: its width, measured in a bold font of
                            ' the row's size, plus 15 pixels is subtracted from column 0's width.
                            ' With a 400-pixel column and a 120-pixel suffix, the suffix starts at
                            ' x = 265 on the row's top edge.
                            xtraSpace = 15

                            Dim fontItem2 As New Font(StringTable.GetString(-1894314774), e.Item.Font.Size, FontStyle.Bold)
                            Dim siteSized As SizeF = e.Graphics.MeasureString(schedu, fontItem2)
                            fontItem2.Dispose()
                            xtraSpace = CInt(xtraSpace + siteSized.Width)

                            Dim textSolid As New SolidBrush(textBrush)
                            e.Graphics.DrawString(site, e.Item.Font, textSolid, bounds)

                            e.Graphics.DrawString(schedu, e.Item.Font, textSolid, _
                                New Point(Me.lvw_bookmarks.Columns(0).Width - xtraSpace, _
                                                        e.Item.Bounds.Y))
                            textSolid.Dispose()
                        ElseIf ff.ResultTabs.SelectedIndex = 1 Then
                            ' History rows show " ( loading... )" when field 11 of HistoryView is
                            ' empty; otherwise field 12 is appended as it stands. The suffix is
                            ' then placed the same way as on tab 0.
                            If ff.Session2.HistoryView.Cursors.Find(site) Then
                                site = ff.Session2.HistoryView.GetValue(2)
                                If ff.Session2.HistoryView.GetValue(11) = String.Empty Then
                                    schedu = schedu & " ( loading... )"
                                Else
                                    Dim lastVisit As String = ff.Session2.HistoryView.GetValue(12)
                                    If lastVisit <> String.Empty Then
                                        schedu = schedu & lastVisit
                                    End If
                                End If
                            End If

                            xtraSpace = 15

                            Dim fontItem2 As New Font(StringTable.GetString(-1894314774), e.Item.Font.Size, FontStyle.Bold)
                            Dim siteSized As SizeF = e.Graphics.MeasureString(schedu, fontItem2)
                            fontItem2.Dispose()
                            xtraSpace = CInt(xtraSpace + siteSized.Width)

                            Dim textSolid As New SolidBrush(textBrush)
                            e.Graphics.DrawString(site, e.Item.Font, textSolid, bounds)

                            e.Graphics.DrawString(schedu, e.Item.Font, textSolid, _
                                New Point(Me.lvw_bookmarks.Columns(0).Width - xtraSpace, _
                                                        e.Item.Bounds.Y))
                            textSolid.Dispose()
                        End If
                    Else
                        e.Graphics.DrawString("   ", e.Item.Font, Brushes.Black, bounds)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Paints one topic cell much like the entry list. Here every row that is neither Selected nor
    ''' selNoHover gets the row gradient whatever its position. The text is the topic's field 1 from
    ''' BookmarkTopics on tab 0 or HistoryTopics on tab 1, or three spaces when the row text is not
    ''' found. Other tab indices draw the background only.
    ''' </summary>
    Private Sub lvwTopic_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles lvwTopic.DrawSubItem
        Try
            Dim lgbr As System.Drawing.Drawing2D.LinearGradientBrush = Nothing
            Dim drawRect As Boolean
            Dim bounds As Rectangle
            Dim orr As Integer = 4
            If Me.lvw_bookmarks Is Nothing Then
                Exit Sub
            End If
            ' An empty topic state list suppresses all painting of the topic list.
            If Me.TopicItemStates.Count = 0 Then
                Exit Sub
            End If

            If Me.TopicItemStates.Item(e.ItemIndex) = AppSettings.ItemState.Selected Then
                lgbr = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(System.Windows.Forms.ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                Try
                    e.Graphics.FillRectangle(lgbr, e.Bounds)
                Catch ex As Exception
                Finally
                    lgbr.Dispose()
                    lgbr = Nothing
                End Try
            ElseIf Me.TopicItemStates.Item(e.ItemIndex) = AppSettings.ItemState.selNoHover Then
                If ff.FilePanelState.HoverOption.Checked = True Then
                    lgbr = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                Else
                    lgbr = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                End If
                Try
                    e.Graphics.FillRectangle(lgbr, e.Bounds)
                Catch ex As Exception
                Finally
                    lgbr.Dispose()
                    lgbr = Nothing
                End Try
            Else
                lgbr = New System.Drawing.Drawing2D.LinearGradientBrush( _
                        e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                Try : e.Graphics.FillRectangle(lgbr, e.Bounds)
                Catch ex As Exception
                Finally
                    lgbr.Dispose() : lgbr = Nothing
                End Try

            End If

            drawRect = True
            bounds = e.Bounds
            bounds.X = bounds.X + orr

            If drawRect = True Then
                If e.ColumnIndex = 0 Then
                    Dim textBrush As Color = Color.Black
                    If e.ColumnIndex = 0 Then
                        Dim topics As TopicSubscription
                        Dim site As String = e.Item.Text
                        ' Preset to the bookmark topics; the Select below replaces it for each
                        ' handled tab.
                        topics = ff.Session2.BookmarkTopics
                        Select Case ff.ResultTabs.SelectedIndex
                            Case 0
                                topics = ff.Session2.BookmarkTopics
                                If topics.Cursors.Find(site) Then
                                    site = topics.GetValue(1)
                                    Dim dategrid As SolidBrush = New SolidBrush(textBrush)
                                    e.Graphics.DrawString(site, e.Item.Font, dategrid, bounds)
                                    dategrid.Dispose()
                                Else
                                    Dim dategrid As SolidBrush = New SolidBrush(textBrush)
                                    e.Graphics.DrawString("   ", e.Item.Font, dategrid, bounds)
                                    dategrid.Dispose()
                                End If
                            Case 1
                                topics = ff.Session2.HistoryTopics
                                If topics.Cursors.Find(site) Then
                                    site = topics.GetValue(1)
                                    Dim dategrid As SolidBrush = New SolidBrush(textBrush)
                                    e.Graphics.DrawString(site, e.Item.Font, dategrid, bounds)
                                    dategrid.Dispose()
                                Else
                                    Dim dategrid As SolidBrush = New SolidBrush(textBrush)
                                    e.Graphics.DrawString("   ", e.Item.Font, dategrid, bounds)
                                    dategrid.Dispose()
                                End If
                        End Select
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on panel resize, on entry-list resize and from RestoreListSelection. Column 0 of each
    ''' list is set 10 pixels narrower than the panel, so a 300-pixel panel gives 290-pixel columns.
    ''' A second entry column is collapsed to width 0, leaving only column 0 visible.
    ''' </summary>
    Friend Sub ResizeListColumns(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If (Me.lvw_bookmarks.Columns.Count > 0) Then
                ' The horizontal bar is hidden again on every resize, before the first column is
                ' set to nearly the full width.
                ShowScrollBar(Me.lvw_bookmarks.Handle, 0, False)
                Dim scrollbarW As Integer = 10
                Me.lvw_bookmarks.Columns(0).Width = Me.Width - scrollbarW
                If (Me.lvw_bookmarks.Columns.Count > 1) Then
                    Me.lvw_bookmarks.Columns(1).Width = 0
                End If
                ' The full repaint moves the status suffixes, which are placed from column 0's
                ' width, to the new right edge.
                Me.lvw_bookmarks.Refresh()
                Me.lvw_bookmarks.Update()
            End If
            If (Me.lvwTopic.Columns.Count > 0) Then
                Me.lvwTopic.Columns(0).Width = Me.Width - 10
                Me.lvwTopic.Update()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Hover processing is skipped while the form reports IsConnected or IsChecked; otherwise the
    ''' guard flag lets only one ProcessListMouseMove run at a time.
    ''' </summary>
    Private Sub lvwBookMList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw_bookmarks.MouseMove
        Try
            If ff.IsConnected Then
                Exit Sub
            End If
            If ff.IsChecked Then
                Exit Sub
            End If
            If Me._tmer_book_mouseMove = False Then
                Me._tmer_book_mouseMove = True
                Me.ProcessListMouseMove(e)
                Me._tmer_book_mouseMove = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same guard pattern for the topic list, handing the move to ProcessTopicMouseTracking.
    ''' </summary>
    Private Sub lvwTopic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwTopic.MouseMove
        Try
            If ff.IsConnected Then
                Exit Sub
            End If
            If ff.IsChecked Then
                Exit Sub
            End If
            If Me._tmer_topic_mouseMove = False Then
                Me._tmer_topic_mouseMove = True
                Me.ProcessTopicMouseTracking(e)
                Me._tmer_topic_mouseMove = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ClearHighlight runs before the IsConnected check, so it happens in every case; hiding the
    ''' tooltip and AttachList with the list's handle are skipped while connected.
    ''' </summary>
    Private Sub lvw_bookmarks_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw_bookmarks.MouseEnter
        Try
            ff.Browser.ClearHighlight()
            If ff.IsConnected Then
                Exit Sub
            End If
            ff.Browser.HideToolTip()
            Dim listView As ListView = CType(sender, ListView)
            ff.Browser.AttachList(listView.Handle)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same as the entry-list version, but it attaches lvwTopic's handle directly rather than the
    ''' sender's.
    ''' </summary>
    Private Sub lvwTopic_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTopic.MouseEnter
        Try
            ff.Browser.ClearHighlight()
            If ff.IsConnected Then
                Exit Sub
            End If
            ff.Browser.HideToolTip()
            Dim listView As ListView = CType(sender, ListView)
            ff.Browser.AttachList(Me.lvwTopic.Handle)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Leaving the list hides the browser tooltip unless the form is connected.
    ''' </summary>
    Private Sub lvw_bookmarks_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw_bookmarks.MouseLeave
        Try
            If ff.IsConnected Then
                Exit Sub
            End If
            ff.Browser.HideToolTip()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lvwTopic_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTopic.MouseLeave
        Try
            If ff.IsConnected Then
                Exit Sub
            End If
            ff.Browser.HideToolTip()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tracks the pointer over the entry list and repaints hover states. When mnu_Bookmark_Delete
    ''' is checked it instead selects the hovered row after a delay (hover-select mode). It returns
    ''' early during topic selection, a pending selection or a load, while the form's IsEnabled,
    ''' IsPaused or IsChecked is set, or when the state list is empty.
    ''' </summary>
    Friend Sub ProcessListMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim itemDrag As ListViewItem
        Dim u As Integer
        Dim v As Integer
        Dim timerX As ListViewItem
        Try
            If Me.IsTopicSelecting Or ff.IsEnabled Or ff.IsPaused Or Me.IsSelectionPending Then
                Exit Sub
            End If
            If Me._waitBeforeSync Then
                Exit Sub
            End If
            If ff.IsChecked Then
                Exit Sub
            End If
            If Me.ItemStates.Count = 0 Then
                Exit Sub
            End If
            Me.IsSelectionPending = False
            ' Only moves of at most 1 pixel on both axes are processed: a move from (10,10) to
            ' (11,10) goes on, while one to (12,10) just records the position and returns. The
            ' first move, with no stored position, and a move to the same point also only record
            ' it.
            If Not Me.LastMouseArgs Is Nothing AndAlso Not (Me.LastMouseArgs.X = e.X And Me.LastMouseArgs.Y = e.Y) Then
                If Math.Abs(Me.LastMouseArgs.X - e.X) > 1 Or Math.Abs(Me.LastMouseArgs.Y - e.Y) > 1 Then
                    Me.LastMouseArgs = e
                    Exit Sub
                End If

                itemDrag = Nothing
                Try
                    ' While the form's IsSorted is set no row is hit-tested, so itemDrag stays
                    ' Nothing and only the position is recorded.
                    If Not ff.IsSorted Then
                        itemDrag = Me.lvw_bookmarks.GetItemAt(e.X, e.Y)
                    End If
                Catch ex As Exception
                    Exit Sub
                End Try

                If Not itemDrag Is Nothing Then
                    ' Staying on the same row returns before LastMouseArgs is updated, so the next
                    ' move is still compared with the older position.
                    If Not Me.HoverItem Is Nothing AndAlso itemDrag.Bounds = Me.HoverItem.Bounds Then
                        Exit Sub
                    End If
                    ' In hover-select mode a new hover selection waits until DelayUpDown.Value
                    ' milliseconds after the last one; a value of 500 is 5,000,000 ticks, half a
                    ' second.
                    If Me.mnu_Bookmark_Delete.Checked And Not Me.IsDirectSelect Then
                        If Now.Ticks < Me.LastSelectTicks + 10000 * ff.DownloadQueueValue.DelayUpDown.Value Then
                            Exit Sub
                        End If
                        ' A hovered row that is not selected is queued. Then every queued row not
                        ' yet wasSelected is set to wasSelected and its rectangle repainted.
                        If Not Me.RecentHoverIndexes Is Nothing Then
                            If Not itemDrag.Selected Then
                                Me.RecentHoverIndexes.Add(itemDrag.Index)
                            End If
                            For u = 0 To Me.RecentHoverIndexes.Count - 1
                                v = CInt(Me.RecentHoverIndexes(u))
                                If Me.ItemStates.Count > 0 And v > -1 And v < Me.ItemStates.Count Then
                                    If Me.ItemStates(v) <> AppSettings.ItemState.wasSelected Then
                                        Me.ItemStates(v) = AppSettings.ItemState.wasSelected
                                        timerX = Nothing
                                        ' A queued index at or past the current row count falls
                                        ' back to row 0's bounds for the repaint; with no rows at
                                        ' all the repaint call throws and the Catch ends the move.
                                        If v < Me.lvw_bookmarks.Items.Count Then
                                            timerX = Me.lvw_bookmarks.Items(v)
                                        ElseIf Me.lvw_bookmarks.Items.Count > 0 Then
                                            timerX = Me.lvw_bookmarks.Items(0)
                                        End If
                                        Me.lvw_bookmarks.Invalidate(timerX.GetBounds(ItemBoundsPortion.Entire), False)
                                    End If
                                End If
                            Next
                            ' Keeps the queue short: at 11 entries the oldest 3 are removed,
                            ' leaving 8.
                            If Me.RecentHoverIndexes.Count > 10 Then Me.RecentHoverIndexes.RemoveRange(0, 3)
                        Else
                            ' First use creates the queue, seeded with the hovered row when it is
                            ' not selected.
                            Me.RecentHoverIndexes = New ArrayList
                            If Not itemDrag.Selected Then
                                Me.RecentHoverIndexes.Add(itemDrag.Index)
                            End If
                        End If
                    End If

                    ' Highlight path, taken when hover-select is off or IsDirectSelect is set. The
                    ' newly hovered unselected row becomes selNoHover and the previous hover row,
                    ' unless selected, returns to Initial. When the previous row's text is found
                    ' in wstart, the new row is marked wasSelected instead.
                    If Not Me.mnu_Bookmark_Delete.Checked Or Me.IsDirectSelect Then
                        If Me.wstart Is Nothing Then
                            Me.wstart = New ArrayList
                        ElseIf Not Me.HoverItem Is Nothing Then
                            ' BinarySearch needs a sorted list, so wstart is sorted on every move
                            ' before the lookup.
                            Me.wstart.Sort()
                            If Me.wstart.BinarySearch(Me.HoverItem.Text) >= 0 Then
                                If Not itemDrag.Selected Then
                                    Me.ItemStates(itemDrag.Index) = AppSettings.ItemState.wasSelected
                                    Me.lvw_bookmarks.Invalidate(itemDrag.GetBounds(ItemBoundsPortion.Entire), False)
                                End If
                            Else
                                ' The new row is set to wasSelected while the old row's rectangle
                                ' is invalidated, then set to selNoHover. Invalidate only queues a
                                ' repaint, so both rows paint later with their final states.
                                If Not itemDrag.Selected Then
                                    Me.ItemStates(itemDrag.Index) = AppSettings.ItemState.wasSelected
                                    Me.lvw_bookmarks.Invalidate(Me.HoverItem.GetBounds(ItemBoundsPortion.Entire), False)
                                    Me.ItemStates(itemDrag.Index) = AppSettings.ItemState.selNoHover
                                    Me.lvw_bookmarks.Invalidate(itemDrag.GetBounds(ItemBoundsPortion.Entire), False)
                                End If
                                If Not (Me.HoverItem Is Nothing OrElse Me.HoverItem.Selected) And Me.HoverItem.Index >= 0 Then
                                    Me.ItemStates(Me.HoverItem.Index) = AppSettings.ItemState.Initial
                                    Me.lvw_bookmarks.Invalidate(Me.HoverItem.GetBounds(ItemBoundsPortion.Entire), False)
                                End If
                            End If
                        End If
                    Else
                        ' Hover-select: IsTopicSelecting keeps nested moves out while
                        ' ClearSelectionStates deselects everything. The hovered row is then
                        ' selected, which runs ProcessBookmarkSelection to load it, and the time
                        ' is stored for the delay check.
                        Me.IsTopicSelecting = True
                        Me.ClearSelectionStates()
                        Me.IsTopicSelecting = False
                        If Not Me.IsDirectSelect Then
                            Application.DoEvents()
                            itemDrag.Selected = True
                        End If
                        Me.LastSelectTicks = Now.Ticks
                    End If
                    Me.HoverItem = itemDrag
                End If
            End If

            ' Every path that reaches here stores this move as the new comparison point.
            Me.LastMouseArgs = e

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Topic hover is handled by the browser's TrackHover. It receives the topic list, both topic
    ''' state lists, the drag anchor and LastMouseArgs, which only the entry-list path updates.
    ''' </summary>
    Friend Sub ProcessTopicMouseTracking(ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If ff.IsConnected Then
                Exit Sub
            End If
            If ff.IsChecked Then
                Exit Sub
            End If
            ff.Browser.TrackHover(e, Me.LastMouseArgs, Me.lvwTopic, Me.TopicSelectionStates, Me.DragAnchorItem, Me.TopicItemStates)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deselects every entry row and marks each row that has a state entry wasSelected. The loop
    ''' runs after the clear because each deselection passes through ProcessBookmarkSelection, which
    ''' sets the row to Initial; the loop then overwrites that state.
    ''' </summary>
    Friend Sub ClearSelectionStates()
        Dim r As Integer
        Try
            If Me.lvw_bookmarks.Items IsNot Nothing Then
                Me.lvw_bookmarks.SelectedItems.Clear()
            End If
            For r = 0 To Me.lvw_bookmarks.Items.Count - 1
                If Not Me.ItemStates Is Nothing AndAlso Me.ItemStates.Count > 0 AndAlso r < Me.ItemStates.Count Then
                    Me.ItemStates(r) = AppSettings.ItemState.wasSelected
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

#Region "ITEM_SELECTION_CHANGED_EVENT"
    ''' <summary>
    ''' Both selection events go through wrappers so that exceptions stay inside.
    ''' </summary>
    Friend Sub HandleBookmarkSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvw_bookmarks.ItemSelectionChanged
        Try
            Me.ProcessBookmarkSelection(e)
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub HandleTopicSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvwTopic.ItemSelectionChanged
        Try
            Me.ProcessTopicSelection(e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' item selection for Bookmarks
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub ProcessBookmarkSelection(ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        ' A deselection resets the row's state and its index entry. A selection records indices,
        ' then either loads the row or, when throttled, only repaints it. On tab 0 loading fetches
        ' the entry's page and navigates RetryHost; on tab 1 it loads the history entry and
        ' navigates HistoryHost.
        Try
            If Me.lvw_bookmarks.Items.Count = 0 Then
                Exit Sub
            End If

            Me._waitBeforeSync = True
            If Not e.Item.Selected Then
                If Me.SelectedIndexTexts.Contains(e.ItemIndex) Then
                    Me.SelectedIndexTexts.Remove(e.ItemIndex)
                End If
                ' A deselected row returns to Initial and is repainted at once; DoEvents lets that
                ' paint run before the next event.
                If Me.ItemStates.Count > e.ItemIndex Then
                    Me.ItemStates.Item(e.ItemIndex) = AppSettings.ItemState.Initial

                    Me.lvw_bookmarks.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                    Application.DoEvents()

                    Dim tomove As Boolean = False
                    If (ff.IsModified Or ff.IsEnabled) And _
                        Me.lvw_bookmarks.SelectedItems.Count > 0 And _
                        Me.lvw_bookmarks.SelectedItems.Count < 50 Then
                        tomove = True
                    End If
                    If (Now.Ticks - Me._update_dategrid.Ticks) < 16640380 Then
                        If Me.lvw_bookmarks.SelectedItems.Count > 1 Then
                            tomove = False
                        End If
                    End If
                    ' The stamp from a deselect does not stop a plain click: the select that
                    ' follows sees only one selected row, so it still loads.
                    Me._update_dategrid = Now
                End If
            Else
                ff.StatusLabel.Text = String.Empty

                ' The table is keyed by row index. If the Add fails, the handler ends without
                ' loading, while the Finally still clears the wait flag.
                If Me.SelectedIndexTexts.Contains(e.ItemIndex) = False Then
                    Try
                        Me.SelectedIndexTexts.Add(e.ItemIndex, e.Item.Text)
                    Catch ex As Exception
                        Exit Sub
                    End Try
                End If
                ' Saved for RestoreListSelection. A list with no TopItem throws here, and nothing
                ' is loaded.
                Me.TopItemIndex = Me.lvw_bookmarks.TopItem.Index
                Me.SelectedItemIndex = Me.lvw_bookmarks.SelectedItems(0).Index

                Dim tomove As Boolean = True
                ' Extended selections are throttled. If a second row is selected 0.4 s (4,000,000
                ' ticks) after the last event, with 2 rows selected, tomove is False and only the
                ' row repaints.
                If (Now.Ticks - Me._update_dategrid.Ticks) < 16640380 Then
                    If Me.lvw_bookmarks.SelectedItems.Count > 1 Then
                        tomove = False
                    End If
                End If
                Me._update_dategrid = Now

                If tomove Then
                    ' Ctrl held, or CtrlPressed set by the New Tab menu, opens a new tab in the
                    ' active view before the page loads; the flag is cleared so it acts once.
                    If ff.CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Then
                        ff.CtrlPressed = False
                        ff.ActiveView.OpenNewTab(Nothing, Nothing)
                    End If

                    If e.ItemIndex >= 0 And e.ItemIndex < Me.ItemStates.Count Then
                        Me.ItemStates.Item(e.ItemIndex) = AppSettings.ItemState.Selected
                        Me.lvw_bookmarks.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)

                        Application.DoEvents()
                    End If
                    GC.Collect()
                    GC.WaitForPendingFinalizers()

                    Select Case ff.ResultTabs.SelectedIndex
                        ' Tab 0 resets the link state and counters. Unless RefreshAllBookmarks is
                        ' running, which does its own fetch, the entry is then found by the row
                        ' text.
                        Case 0
                            ff.LinkState.HasSelection = False
                            ff.LinkState.SelectedUrl = String.Empty
                            If ff.Session2.ActiveTable IsNot Nothing Then
                                ff.Session2.ActiveTable.Counters.Reset(False)
                            End If
                            Me.LoadFailed = False
                            ff.CurrentTitle = String.Empty
                            ff.StatusLabel.Text = Me.lvw_bookmarks.Items.Count.ToString & " Web Sites..."
                            If Not Me.IsRefreshingAll Then
                                ff.Session2.BookmarkEntries.Cursors.Find(e.Item.SubItems(0).Text)
                                Dim t As Integer = ff.Session2.BookmarkEntries.GetRecordIndex()
                                ' Only an entry with an empty field 15 is fetched here. The fetch
                                ' is a blocking GET on the UI thread, limited by the 10,000 ms
                                ' Timeout and sent with BookmarkStore's user agent. Any exception
                                ' from GetResponse, including an HTTP error status, sets
                                ' LoadFailed and skips the parse.
                                If ff.Session2.BookmarkEntries.GetValue(15) = String.Empty Then

                                    Dim webRequest2 As System.Net.HttpWebRequest = _
                                        DirectCast(System.Net.WebRequest.Create(ff.Session2.BookmarkEntries.GetValue(1)), System.Net.HttpWebRequest)
                                    webRequest2.KeepAlive = False
                                    webRequest2.Timeout = 10000
                                    webRequest2.ContentType = "text/html; charset=utf-8"
                                    webRequest2.UserAgent = ff.BookmarkStore.GetUserAgent()
                                    Dim response2 As System.Net.HttpWebResponse = Nothing
                                    Try
                                        response2 = DirectCast(webRequest2.GetResponse(), System.Net.HttpWebResponse)
                                    Catch ex As Exception
                                        Me.LoadFailed = True
                                    End Try
                                    If Me.LoadFailed = False Then
                                        Dim reader2 As New System.IO.StreamReader(response2.GetResponseStream)

                                        Dim stro As String = reader2.ReadToEnd
                                        reader2.Close()
                                        response2.Close()
                                        ' Closing the reader gives the connection back to the pool.
                                        reader2.Dispose()

                                        ' Selects record t, the index read right after the Find
                                        ' above, again before ParseHtml runs.
                                        ff.Session2.BookmarkEntries.SelectRecord(t)

                                        ff.BookmarkStore.ParseHtml(stro, False)
                                    End If
                                    webRequest2 = Nothing
                                    response2 = Nothing

                                End If
                                ff.AgentBox.ResultList.Invalidate()
                                ff.BookmarkStore.UpdateView()
                                ff.SecureBox.SkipNavigate = False
                                ' Navigation happens whether or not the page was fetched or
                                ' parsed. An entry URL that Uri cannot parse throws on the WebView
                                ' line after CurrentPageUrl is set, so _lastLoadedUrl and
                                ' LastSelectedIndex are not updated.
                                ff.RetryHost.Navigate(ff.Session2.BookmarkEntries.GetValue(1))
                                Me.CurrentPageUrl = ff.Session2.BookmarkEntries.GetValue(1)
                                ff.RetryHost.WebView.Url = New Uri(ff.Session2.BookmarkEntries.GetValue(1))
                                If Me._lastLoadedUrl <> ff.Session2.BookmarkEntries.GetValue(1) Then
                                    Me._lastLoadedUrl = ff.Session2.BookmarkEntries.GetValue(1)
                                End If
                                Application.DoEvents()
                                ff.AgentBox.SelectedRow = -1
                            End If
                            ff.AgentBox.ResultList.Refresh()
                            Application.DoEvents()

                        ' Tab 1 loads the history entry found by the row text into BookmarkStore,
                        ' after a volatile write of field 0 into its CurrentId. A non-numeric
                        ' field 0 makes CInt throw, and the load stops there.
                        Case 1
                            ff.LinkState.HasSelection = False
                            ff.LinkState.SelectedUrl = String.Empty
                            ff.BookmarkStore.IsLoaded = False
                            ff.StatusLabel.Text = Me.lvw_bookmarks.Items.Count.ToString & " Web Sites Today..."
                            ff.Session2.HistoryEntries.Cursors.Find(e.Item.SubItems(0).Text)
                            Dim siteUrl As String = ff.Session2.HistoryEntries.GetValue(1)
                            If ff.Session2.HistoryEntries.GetValue(13) = StringTable.GetString(-1894289836) Then
                                ff.GetHistoryStore.StateLabel.Text = StringTable.GetString(-1894291100)
                            Else
                                ff.GetHistoryStore.StateLabel.Text = StringTable.GetString(-1894291111)
                            End If
                            System.Threading.Thread.VolatileWrite(ff.BookmarkStore.CurrentId, CInt(ff.Session2.HistoryEntries.GetValue(0)))
                            ff.BookmarkStore.LoadEntry(ff.Session2.HistoryEntries.GetValue(0), False)
                            ff.BookmarkStore.UpdateView()
                            ' Only entries with an empty field 13 navigate. A set SkipNavigate
                            ' cancels one navigation and is cleared, so the next selection
                            ' navigates again.
                            If ff.Session2.HistoryEntries.GetValue(13) = String.Empty Then
                                If Not ff.SecureBox.SkipNavigate Then
                                    ff.HistoryHost.Navigate(siteUrl)
                                    ff.HistoryHost.WebView.Url = New Uri(siteUrl)
                                    Me.CurrentPageUrl = siteUrl
                                Else
                                    ff.SecureBox.SkipNavigate = False
                                End If
                                Application.DoEvents()
                            End If
                    End Select
                    Application.DoEvents()
                ElseIf e.ItemIndex >= 0 And e.ItemIndex < Me.ItemStates.Count Then
                    Me.ItemStates.Item(e.ItemIndex) = AppSettings.ItemState.Selected
                    Me.lvw_bookmarks.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                    Application.DoEvents()
                End If
            End If

            ' Recorded on every path that reaches here, including a deselection, so
            ' RestoreSelectedItem reloads the first row that is still selected.
            If Me.lvw_bookmarks.SelectedItems.Count > 0 Then
                Me.LastSelectedIndex = Me.lvw_bookmarks.SelectedItems(0).Index
            End If

        Catch ex As Exception

        Finally
            Me._waitBeforeSync = False
        End Try
    End Sub

    ''' <summary>
    ''' item selection for topics
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub ProcessTopicSelection(ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        ' The event is ignored while a load holds _waitBeforeSync, and during a search only the
        ' topic text is recorded. Otherwise it mirrors ProcessBookmarkSelection: a deselect resets
        ' the row, and a select blanks the result list and page host. Unless throttled, a select
        ' then shows the topic's entries in the entry list.
        Try
            If Me._waitBeforeSync Then
                Exit Sub
            End If
            If Me.lvwTopic.Items.Count = 0 Then
                Exit Sub
            End If
            If ff.FilePanelState.IsSearching Then
                If e.Item.Selected Then
                    ' The search check is by text, so a topic already recorded under another index
                    ' is not added twice. A new text at an index already present makes Add throw
                    ' and ends the handler.
                    If Not Me.TopicSelectionMap.ContainsValue(e.Item.Text) Then
                        Me.TopicSelectionMap.Add(e.ItemIndex, e.Item.Text)
                    End If
                End If
                Exit Sub
            End If

            Me._waitBeforeSync = True

            If Not e.Item.Selected Then

                If Me.TopicSelectionMap.Contains(e.ItemIndex) Then
                    Me.TopicSelectionMap.Remove(e.ItemIndex)
                End If

                If Me.TopicItemStates.Count > e.ItemIndex Then
                    Me.TopicItemStates.Item(e.ItemIndex) = AppSettings.ItemState.Initial
                    Me.lvwTopic.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                    Application.DoEvents()
                End If
            Else
                If Not Me.TopicSelectionMap.Contains(e.ItemIndex) Then
                    Try
                        Me.TopicSelectionMap.Add(e.ItemIndex, e.Item.Text)
                    Catch ex As Exception
                        Exit Sub
                    End Try

                End If
                Dim raiseazza As Boolean = True

                ' Same 1.66 s throttle as the entry list, counted from the same _update_dategrid
                ' stamp, so an entry event just before also counts.
                If (Now.Ticks - Me._update_dategrid.Ticks) < 16640380 Then
                    If Me.lvwTopic.SelectedItems.Count > 1 Then
                        raiseazza = False
                    End If
                End If
                Me._update_dategrid = Now

                ' The result list is cleared and the host navigated before the throttle is
                ' applied, so even a throttled selection blanks the page.
                Select Case ff.ResultTabs.SelectedIndex
                    Case 0
                        ff.AgentBox.ResultList.Items.Clear()
                        ff.RetryHost.Navigate(StringTable.GetString(-1894310332))
                        ff.RetryHost.WebView.Url = New Uri(StringTable.GetString(-1894310332))

                    Case 1
                        ff.CertificateList.ResultList.Items.Clear()
                        ff.HistoryHost.Navigate(StringTable.GetString(-1894310332))
                        ff.HistoryHost.WebView.Url = New Uri(StringTable.GetString(-1894310332))

                End Select
                If raiseazza Then
                    ff.StatusLabel.Text = String.Empty

                    If e.ItemIndex >= 0 And e.ItemIndex < Me.TopicItemStates.Count Then
                        Me.TopicItemStates.Item(e.ItemIndex) = AppSettings.ItemState.Selected
                        Me.lvwTopic.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                        Application.DoEvents()
                    End If

                    Dim itemSit As String = e.Item.Text
                    Select Case ff.ResultTabs.SelectedIndex
                        Case 0
                            ' ShowBookmarkTopic or ShowHistoryTopic receives the row text; the
                            ' status count is read from the entry list after that call returns.
                            ff.Session2.ShowBookmarkTopic(itemSit)
                            ff.StatusLabel.Text = Me.lvw_bookmarks.Items.Count.ToString & " Web Sites..."

                        Case 1
                            ff.Session2.ShowHistoryTopic(itemSit)
                            ff.StatusLabel.Text = Me.lvw_bookmarks.Items.Count.ToString & " Web Sites Today..."

                    End Select
                    Application.DoEvents()
                    Me.LastTopicIndex = e.ItemIndex
                ElseIf e.ItemIndex >= 0 And e.ItemIndex < Me.TopicItemStates.Count Then
                    Me.TopicItemStates.Item(e.ItemIndex) = AppSettings.ItemState.Selected
                    Me.lvwTopic.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                    Application.DoEvents()
                End If
            End If
            ' Runs on every path past the early exits, on either tab.
            ff.CertificateList.ResultList.Refresh()
        Catch ex As Exception

        Finally
            Me._waitBeforeSync = False
        End Try

    End Sub

#End Region

#Region "MENU_CONTEXT_CLICKED"

#Region "TOPIC_MENU"
    ''' <summary>
    ''' Opens the topic editor for the selected topic of the panel that owns the current tab:
    ''' ResumeBox on tab 0 and RedirectBox on tab 1, whichever panel raised the menu. The AllTopics
    ''' entry is refused with a message.
    ''' </summary>
    Private Sub mnu_ModifyTopic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_ModifyTopic.Click
        Try
            Dim topics As TopicSubscription = ff.Session2.BookmarkTopics
            Dim browser As BookmarkBrowser = ff.ResumeBox
            Select Case ff.ResultTabs.SelectedIndex
                Case 0
                    topics = ff.Session2.BookmarkTopics
                    browser = ff.ResumeBox
                Case 1
                    topics = ff.Session2.HistoryTopics
                    browser = ff.RedirectBox
            End Select
            ' Tests the record of the selected topic list item.
            topics.Cursors.Find(browser.lvwTopic.SelectedItems(0).Text)
            ' The special entry is detected by its field 0 matching the name of the AllTopics enum
            ' value.
            If topics.GetValue(0) = AppSettings.TopicFilter.AllTopics.ToString() Then
                ff.Archive.ShowMessageCore(StringTable.GetString(-1894290485), StringTable.GetString(-1894290643), MessageBar.MessageButtons.OkOnly, -1, -1, True)
                Exit Sub
            End If
            ff.AboutBox.TopicCombo.Items.Clear()
            ff.GetPageHost.TopicCombo.Items.Clear()
            ' Both editors' combos are filled with field 1 of each topic row in list order, so a
            ' combo index equals a list index. The record index is saved before the loop and
            ' selected again after it, so the reads below use the selected topic rather than the
            ' last one looked up.
            Dim topicRecord As Integer = topics.GetRecordIndex()
            For i As Integer = 0 To browser.lvwTopic.Items.Count - 1
                topics.Cursors.Find(browser.lvwTopic.Items(i).Text)
                ff.AboutBox.TopicCombo.Items.Add(topics.GetValue(1))
                ff.GetPageHost.TopicCombo.Items.Add(topics.GetValue(1))
            Next
            topics.SelectRecord(topicRecord)
            ff.AboutBox.TopicCombo.SelectedIndex = browser.lvwTopic.SelectedItems(0).Index
            ff.GetPageHost.TopicCombo.SelectedIndex = browser.lvwTopic.SelectedItems(0).Index
            ' The editor is moved onto the shown tab and placed at that tab's splitter location.
            If ff.ResultTabs.SelectedIndex = 0 Then
                ff.CookieEditor.Parent = ff.ProxyTab
                ff.CookieEditor.Location = ff.HeaderSplitter2.Location
            ElseIf ff.ResultTabs.SelectedIndex = 1 Then
                ff.CookieEditor.Parent = ff.CookiesTab
                ff.CookieEditor.Location = ff.AgentSplitterTop.Location
            End If
            Me.ResizeEditorPanel()
            ff.CookieEditor.Mode = "Modify Topic"
            ff.CookieEditor.BringToFront()
            ff.CookieEditor.NameBox.Text = topics.GetValue(1)
            ' IdBox receives the topic's record index, not a field value.
            ff.CookieEditor.IdBox.Text = topics.GetRecordIndex().ToString()
            ff.BookmarkState.ResizeEditorPanel()
            ff.Browser.SuspendDrawing()
            ff.CookieEditor.Visible = True
            ff.CookieEditor.IsEditing = True
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fixed editor size of 355 by 120 pixels.
    ''' </summary>
    Friend Sub ResizeEditorPanel()
        Try
            ff.CookieEditor.Width = 355
            ff.CookieEditor.Height = 120
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected topic after confirmation by marking the topic and all of its entries,
    ''' then reloads the topics. Nothing changes for AllTopics or while an ordinary entry remains.
    ''' The Finally resets the cover, the drawing and the cursor on every exit, refusals included.
    ''' </summary>
    Private Sub mnu_Delete_Topic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_deleteTopic.Click
        Try
            Dim entries As FeedEntry = ff.Session2.BookmarkEntries
            Dim topics As TopicSubscription = ff.Session2.BookmarkTopics
            Select Case ff.ResultTabs.SelectedIndex
                Case 0
                    entries = ff.Session2.BookmarkEntries
                    topics = ff.Session2.BookmarkTopics
                Case 1
                    entries = ff.Session2.HistoryEntries
                    topics = ff.Session2.HistoryTopics
            End Select
            Dim site As String = Me.lvwTopic.SelectedItems(0).Text
            If site = AppSettings.TopicFilter.AllTopics.ToString() Then
                ff.Archive.ShowMessageCore(StringTable.GetString(-1894313298), StringTable.GetString(-1894290896), MessageBar.MessageButtons.OkOnly, -1, -1, True)
                Exit Sub
            End If
            Dim hasBookmarks As Boolean = False
            ' Deletion is refused while any unmarked entry (field 8 empty) matches on field 9 and
            ' is a titled ordinary entry (field 13 empty, field 2 set), not one of the topic's
            ' marker or blank helper entries.
            For i As Integer = 0 To entries.GetCursor() - 1
                entries.SelectRecord(i)
                If entries.GetValue(8) = String.Empty Then
                    If entries.GetValue(9) = site And entries.GetValue(13) = String.Empty And entries.GetValue(2) <> String.Empty Then
                        hasBookmarks = True
                        Exit For
                    End If
                End If
            Next
            If hasBookmarks Then
                ' The message reads field 2 right after the loop stopped at the blocking entry.
                ff.Archive.ShowMessageCore(StringTable.GetString(-1894290824), StringTable.GetString(-1894290846) & entries.GetValue(2) & StringTable.GetString(-1894293728), MessageBar.MessageButtons.OkOnly, -1, -1, True)
                Exit Sub
            End If
            topics.Cursors.Find(site)
            Dim topicRecord As Integer = topics.GetRecordIndex()
            Dim topicTitle As String = topics.GetValue(1)
            ' Only an Ok answer deletes; Cancel leaves all records unchanged.
            If ff.Archive.ShowMessageCore(StringTable.GetString(-1894290876), topicTitle & StringTable.GetString(-1894290517), MessageBar.MessageButtons.OkCancel, -1, -1, True) = MsgBoxResult.Ok Then
                Application.DoEvents()
                ff.Cursor = Cursors.WaitCursor
                ' A captioned cover is laid over the current tab and drawing is suspended while
                ' the records are rewritten.
                ff.ImageRecordStore.Caption = StringTable.GetString(-1894290445)
                ff.ImageRecordStore.HostTab = ff.ResultTabs.SelectedTab
                ff.ImageRecordStore.CoverControl(ff.ResultTabs.SelectedTab)
                ff.ImageRecordStore.Refresh()
                ff.Browser.SuspendDrawing()
                ' The topic record found above is selected again before its field 2 is set. Every
                ' entry whose field 9 equals the topic text then gets field 8 set, the field the
                ' earlier check uses to pass over entries.
                topics.SelectRecord(topicRecord)
                topics.SetValue(2, StringTable.GetString(-1894315948))
                For j As Integer = 0 To entries.GetCursor() - 1
                    entries.SelectRecord(j)
                    If entries.GetValue(9) = site Then
                        entries.SetValue(8, StringTable.GetString(-1894315948))
                    End If
                Next
                ' Both tabs refresh through the same RefreshTopics call after ReloadTopics.
                ff.Session2.ReloadTopics(False, StringTable.GetString(-1894316815))
                Select Case ff.ResultTabs.SelectedIndex
                    Case 0
                        ff.Session2.RefreshTopics()
                    Case 1
                        ff.Session2.RefreshTopics()
                End Select
            End If

        Catch ex As Exception

        Finally
            ff.ImageRecordStore.SendToBack()
            ff.Browser.ResumeDrawing()
            ff.Cursor = Cursors.Arrow
        End Try

    End Sub

    Private Sub mnu_CreateTopic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_CreateTopic.Click
        Try
            Select Case ff.ResultTabs.SelectedIndex
                Case 0
                    ff.RetryCount.NewTopic(Nothing, Nothing)
                Case 1
                    ff.TimeoutValue.NewTopic(Nothing, Nothing)
            End Select
        Catch ex As Exception

        End Try
    End Sub
#End Region


#Region "BOOKMARKS_MENU"

    ''' <summary>
    ''' Adjusts the entry menu texts for the current tab. On tab 1 it reads the first selected row,
    ''' so opening the menu with nothing selected throws after the Delete text and Activate
    ''' visibility are set but before the rest.
    ''' </summary>
    Private Sub mnu_Web_Bookmarks_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnu_Web_Bookmarks.Opening
        Try
            If ff.ResultTabs.SelectedIndex = 0 Then
                Me.mnu_Bookmark_Delete.Text = "&Delete Bookmark"
                Me.mnu_Bookmarks_Activate.Visible = False
                Me.mnu_Bookmarks_Downgrade.Text = "Transfer to Another Topic"
                Me.mnu_Bookmarks_Modify.Text = "&Modify Bookmark"
            Else
                Me.mnu_Bookmark_Delete.Text = "Delete from History"
                Me.mnu_Bookmarks_Activate.Visible = True

                Dim site As String = Me.lvw_bookmarks.SelectedItems(0).Text
                ff.Session2.HistoryEntries.Cursors.Find(site)
                ' A non-empty field 11 offers Resume and an empty one Suspend;
                ' mnu_Bookmarks_Activate_Click toggles that same field.
                If Not ff.Session2.HistoryEntries.GetValue(11) = String.Empty Then
                    Me.mnu_Bookmarks_Activate.Text = "Resume"
                Else
                    Me.mnu_Bookmarks_Activate.Text = "Suspend"
                End If
                Me.mnu_Bookmarks_Downgrade.Text = "Temporarily Remove from Bookmarks"
                Me.mnu_Bookmarks_Modify.Text = "Modify Bookmark"
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected entry after confirmation. The entry must belong to the selected topic:
    ''' when its field 9 differs from the topic's field 0, a message names the owning topic's field
    ''' 1 and nothing changes.
    ''' </summary>
    Private Sub mnu_Bookmark_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Bookmark_Delete.Click
        Try
            Dim entries As FeedEntry = ff.Session2.BookmarkEntries
            Dim topics As TopicSubscription = ff.Session2.BookmarkTopics
            Select Case ff.ResultTabs.SelectedIndex
                Case 0
                    entries = ff.Session2.BookmarkEntries
                    topics = ff.Session2.BookmarkTopics
                Case 1
                    entries = ff.Session2.HistoryEntries
                    topics = ff.Session2.HistoryTopics
            End Select
            Dim topicName As String = Me.lvwTopic.SelectedItems(0).Text
            Dim site As String = Me.lvw_bookmarks.SelectedItems(0).Text
            topics.Cursors.Find(topicName)
            entries.Cursors.Find(site)
            Dim title As String = entries.GetValue(2)
            If entries.GetValue(9) <> topics.GetValue(0) Then
                topics.Cursors.Find(entries.GetValue(9))
                Dim ownerTopic As String = topics.GetValue(1)
                ff.Archive.ShowMessageCore(StringTable.GetString(-1894291124), title & StringTable.GetString(-1894290765) & ownerTopic & StringTable.GetString(-1894293728), MessageBar.MessageButtons.OkOnly, -1, -1, True)
                Exit Sub
            End If
            Dim recordIndex As Integer = entries.GetRecordIndex()
            If ff.Archive.ShowMessageCore(StringTable.GetString(-1894290804), title & StringTable.GetString(-1894290708), MessageBar.MessageButtons.OkCancel, -1, -1, True) = MsgBoxResult.Ok Then
                ff.Cursor = Cursors.WaitCursor
                ff.ImageRecordStore.Caption = StringTable.GetString(-1894290744)
                ff.ImageRecordStore.HostTab = ff.ResultTabs.SelectedTab
                ff.ImageRecordStore.CoverControl(ff.ResultTabs.SelectedTab)
                ff.ImageRecordStore.Refresh()
                ff.Browser.SuspendDrawing()
                Application.DoEvents()
                ff.AgentBox.ResultList.Items.Clear()
                ' Every record whose field 0 equals the row text gets field 8 set, so all records
                ' sharing the key are marked. The store is then saved and reloaded, and the same
                ' topic is shown again to refill the list.
                For i As Integer = 0 To entries.GetCursor() - 1
                    entries.SelectRecord(i)
                    If entries.GetValue(0) = site Then
                        entries.SetValue(8, StringTable.GetString(-1894315948))
                    End If
                Next
                ff.Session2.SaveBookmarks()
                ff.Session2.LoadBookmarks()
                Select Case ff.ResultTabs.SelectedIndex
                    Case 0
                        ff.Session2.ShowBookmarkTopic(topicName)
                    Case 1
                        ff.Session2.ShowHistoryTopic(topicName)
                End Select
            End If
        Catch ex As Exception

        Finally
            ' Runs on every exit, including the ownership refusal, Cancel and an empty selection.
            ff.ImageRecordStore.SendToBack()
            ff.Cursor = Cursors.Arrow
            ff.Browser.ResumeDrawing()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the entry editor for the selected row: AboutBox with BookmarkEntries on tab 0, or
    ''' GetPageHost with HistoryEntries and its schedule fields on tab 1. The editor's size is read
    ''' first and written back once it is filled. The Finally also runs on Exit Sub, so both lists
    ''' are enabled again after the editor opens or setup fails.
    ''' </summary>
    Private Sub mnu_Bookmarks_Modify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Bookmarks_Modify.Click
        Try
            If ff.ResultTabs.SelectedIndex = 0 Then
                Dim editorWidth As Integer = ff.AboutBox.Width
                Dim editorHeight As Integer = ff.AboutBox.Height
                ff.ResumeBox.lvw_bookmarks.Enabled = False
                Dim site As String = Me.lvw_bookmarks.SelectedItems(0).Text
                ff.Session2.BookmarkEntries.Cursors.Find(site)
                ff.AboutBox.Parent = ff.ProxyTab
                ff.AboutBox.Location = ff.HeaderSplitter2.Location
                ff.AboutBox.BringToFront()
                ff.AboutBox.TitleBox.Text = ff.Session2.BookmarkEntries.GetValue(2)
                ff.AboutBox.UrlBox.Text = ff.Session2.BookmarkEntries.GetValue(1)
                ff.AboutBox.IdBox.Text = ff.Session2.BookmarkEntries.GetValue(0)
                Me.IsEditingBookmark = True
                ff.AboutBox.TopicCombo.Items.Clear()
                Dim topicId As String = ff.Session2.BookmarkEntries.GetValue(9)
                Dim selectedTopic As Integer = -1
                Dim topicRecord As Integer = ff.Session2.BookmarkTopics.GetRecordIndex()
                ' The topic combo lists field 1 of each topic row in order. selectedTopic is the
                ' row whose field 0 matches the entry's field 9, or -1, which leaves the combo
                ' without a selection; the topic record index is restored afterwards.
                For i As Integer = 0 To ff.ResumeBox.lvwTopic.Items.Count - 1
                    ff.Session2.BookmarkTopics.Cursors.Find(ff.ResumeBox.lvwTopic.Items(i).Text)
                    ff.AboutBox.TopicCombo.Items.Add(ff.Session2.BookmarkTopics.GetValue(1))
                    If ff.Session2.BookmarkTopics.GetValue(0) = topicId Then
                        selectedTopic = i
                    End If
                Next
                ff.AboutBox.TopicCombo.SelectedIndex = selectedTopic
                ff.Session2.BookmarkTopics.SelectRecord(topicRecord)
                ff.AboutBox.Mode = "&Modify Bookmark"
                ff.AboutBox.Width = editorWidth
                ff.AboutBox.Height = editorHeight
                ff.Browser.SuspendDrawing()
                ff.AboutBox.Visible = True
                Exit Sub
            End If
            If ff.ResultTabs.SelectedIndex = 1 Then
                ff.RedirectBox.lvw_bookmarks.Enabled = False
                Dim site As String = Me.lvw_bookmarks.SelectedItems(0).Text
                Dim editorWidth As Integer = ff.GetPageHost.Width
                Dim editorHeight As Integer = ff.GetPageHost.Height
                ff.Session2.HistoryEntries.Cursors.Find(site)
                ff.GetPageHost.Parent = ff.CookiesTab
                ff.GetPageHost.Location = ff.AgentSplitterTop.Location
                ff.GetPageHost.BringToFront()
                ff.GetPageHost.TitleBox.Text = ff.Session2.HistoryEntries.GetValue(2)
                ff.GetPageHost.UrlBox.Text = ff.Session2.HistoryEntries.GetValue(1)
                ' An empty field 11 checks ActiveCheck, and a non-empty field 10 checks
                ' NotifyCheck.
                ff.GetPageHost.ActiveCheck.Checked = CBool(IIf(Not ff.Session2.HistoryEntries.GetValue(11) = String.Empty, False, True))
                ff.GetPageHost.NotifyCheck.Checked = CBool(IIf(Not ff.Session2.HistoryEntries.GetValue(10) = String.Empty, True, False))
                ff.GetPageHost.IdBox.Text = ff.Session2.HistoryEntries.GetValue(0)
                ' An interval under 15 shows MinInterval with the box disabled: "10" gives
                ' MinInterval and "30" gives 30. A non-numeric field 5 makes CInt throw, which
                ' leaves the editor hidden.
                If CInt(ff.Session2.HistoryEntries.GetValue(5)) < 15 Then
                    ff.GetPageHost.IntervalUpDown.Value = ff.GetPageHost.MinInterval
                    ff.GetPageHost.IntervalUpDown.Enabled = False
                Else
                    ff.GetPageHost.IntervalUpDown.Value = CInt(ff.Session2.HistoryEntries.GetValue(5))
                End If
                ff.GetPageHost.ScheduleCheck.Checked = False
                ff.GetPageHost.RepeatCheck.Enabled = False
                ' Schedule starts unchecked and Repeat disabled. A non-empty field 7 checks and
                ' enables Schedule, and Repeat is then checked when field 14 is non-empty.
                If ff.Session2.HistoryEntries.GetValue(7) <> String.Empty Then
                    ff.GetPageHost.ScheduleCheck.Checked = True
                    ff.GetPageHost.ScheduleCheck.Enabled = True
                    ff.GetPageHost.RepeatCheck.Checked = False
                    If ff.Session2.HistoryEntries.GetValue(14) <> String.Empty Then
                        ff.GetPageHost.RepeatCheck.Checked = True
                    End If
                End If
                ff.GetPageHost.IsEditing = True
                ff.GetPageHost.TopicCombo.Items.Clear()
                Dim topicRecord As Integer = ff.Session2.HistoryTopics.GetRecordIndex()
                Dim topicId As String = ff.Session2.HistoryEntries.GetValue(9)
                Dim selectedTopic As Integer = -1
                For k As Integer = 0 To ff.RedirectBox.lvwTopic.Items.Count - 1
                    ff.Session2.HistoryTopics.Cursors.Find(ff.RedirectBox.lvwTopic.Items(k).Text)
                    ff.GetPageHost.TopicCombo.Items.Add(ff.Session2.HistoryTopics.GetValue(1))
                    If ff.Session2.HistoryTopics.GetValue(0) = topicId Then
                        selectedTopic = k
                    End If
                Next
                ff.GetPageHost.TopicCombo.SelectedIndex = selectedTopic
                ff.Session2.HistoryTopics.SelectRecord(topicRecord)
                ff.GetPageHost.Mode = "Modify Bookmark"
                ff.GetPageHost.Width = editorWidth
                ff.GetPageHost.Height = editorHeight
                ff.Browser.SuspendDrawing()
                ff.GetPageHost.Visible = True
                ff.GetPageHost.IsDirty = False
                ff.GetPageHost.IsTransfer = False
            End If
        Catch ex As Exception

        Finally
            ff.ResumeBox.lvw_bookmarks.Enabled = True
            ff.RedirectBox.lvw_bookmarks.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the cross-list editor. On tab 1 the history entry goes into AboutBox with the bookmark
    ''' topics; on tab 0 the bookmark entry goes into GetPageHost with the history topics. Each
    ''' branch writes a new id from NewEntryId into the entry's field 0 at once, before the editor
    ''' is confirmed, and shows it.
    ''' </summary>
    Private Sub mnu_Bookmarks_Downgrade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Bookmarks_Downgrade.Click
        Try
            If ff.ResultTabs.SelectedIndex = 1 Then
                ff.RedirectBox.lvw_bookmarks.Enabled = False
                Dim site As String = Me.lvw_bookmarks.SelectedItems(0).Text
                Dim editorWidth As Integer = ff.AboutBox.Width
                Dim editorHeight As Integer = ff.AboutBox.Height
                ff.Session2.HistoryEntries.Cursors.Find(site)
                ff.AboutBox.Parent = ff.CookiesTab
                ff.AboutBox.Location = ff.AgentSplitterTop.Location
                ff.AboutBox.BringToFront()
                ff.AboutBox.TitleBox.Text = ff.Session2.HistoryEntries.GetValue(2)
                ff.AboutBox.UrlBox.Text = ff.Session2.HistoryEntries.GetValue(1)
                ff.Session2.HistoryEntries.SetValue(0, ff.Session2.NewEntryId(ff.Session2.HistoryEntries))
                ff.AboutBox.IdBox.Text = ff.Session2.HistoryEntries.GetValue(0)
                ' Cleared here, whereas Modify sets the same flag True.
                Me.IsEditingBookmark = False
                ff.AboutBox.TopicCombo.Items.Clear()
                Dim topicRecord As Integer = ff.Session2.BookmarkTopics.GetRecordIndex()
                For i As Integer = 0 To ff.ResumeBox.lvwTopic.Items.Count - 1
                    ff.Session2.BookmarkTopics.Cursors.Find(ff.ResumeBox.lvwTopic.Items(i).Text)
                    ff.AboutBox.TopicCombo.Items.Add(ff.Session2.BookmarkTopics.GetValue(1))
                Next
                ' The combo preselects the topic at the index selected in ResumeBox's topic list.
                ff.AboutBox.TopicCombo.SelectedIndex = ff.ResumeBox.lvwTopic.SelectedItems(0).Index
                ff.Session2.BookmarkTopics.SelectRecord(topicRecord)
                ff.AboutBox.Mode = "Temporarily Remove from Bookmarks"
                ff.AboutBox.Width = editorWidth
                ff.AboutBox.Height = editorHeight
                ff.AboutBox.Visible = True
                Exit Sub
            End If
            If ff.ResultTabs.SelectedIndex = 0 Then
                ff.ResumeBox.lvw_bookmarks.Enabled = False
                Dim site As String = Me.lvw_bookmarks.SelectedItems(0).Text
                Dim editorWidth As Integer = ff.GetPageHost.Width
                Dim editorHeight As Integer = ff.GetPageHost.Height
                ff.Session2.BookmarkEntries.Cursors.Find(site)
                ff.GetPageHost.Parent = ff.ProxyTab
                ff.GetPageHost.Location = ff.HeaderSplitter2.Location
                ff.GetPageHost.BringToFront()
                ff.GetPageHost.TitleBox.Text = ff.Session2.BookmarkEntries.GetValue(2)
                ff.GetPageHost.UrlBox.Text = ff.Session2.BookmarkEntries.GetValue(1)
                ff.Session2.BookmarkEntries.SetValue(0, ff.Session2.NewEntryId(ff.Session2.BookmarkEntries))
                ff.GetPageHost.IdBox.Text = ff.Session2.BookmarkEntries.GetValue(0)
                ff.GetPageHost.ActiveCheck.Checked = False
                ff.GetPageHost.IsEditing = False
                ' The page editor's previous topic index is kept when still valid, otherwise 0: 3
                ' with 5 topics stays 3, and 7 or -1 becomes 0. An empty combo makes index 0
                ' throw.
                Dim previousTopic As Integer = ff.GetPageHost.TopicCombo.SelectedIndex
                ff.GetPageHost.TopicCombo.Items.Clear()
                Dim topicRecord As Integer = ff.Session2.HistoryTopics.GetRecordIndex()
                For k As Integer = 0 To ff.RedirectBox.lvwTopic.Items.Count - 1
                    ff.Session2.HistoryTopics.Cursors.Find(ff.RedirectBox.lvwTopic.Items(k).Text)
                    ff.GetPageHost.TopicCombo.Items.Add(ff.Session2.HistoryTopics.GetValue(1))
                Next
                If previousTopic < ff.GetPageHost.TopicCombo.Items.Count And previousTopic > -1 Then
                    ff.GetPageHost.TopicCombo.SelectedIndex = previousTopic
                Else
                    ff.GetPageHost.TopicCombo.SelectedIndex = 0
                End If
                ff.Session2.HistoryTopics.SelectRecord(topicRecord)
                ff.GetPageHost.Mode = "Transfer to Another Topic"
                ff.GetPageHost.Width = editorWidth
                ff.GetPageHost.Height = editorHeight
                ff.GetPageHost.Visible = True
                ff.GetPageHost.IsDirty = False
                ff.GetPageHost.IsTransfer = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Toggles field 11 between empty and a string-table value on both HistoryEntries and
    ''' HistoryView, each located by the row text. RedirectBox's entry list is then repainted, so
    ''' the row suffix reflects the new value.
    ''' </summary>
    Private Sub mnu_Bookmarks_Activate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Bookmarks_Activate.Click
        Try
            Dim site As String = Me.lvw_bookmarks.SelectedItems(0).Text
            ff.Session2.HistoryEntries.Cursors.Find(site)
            If ff.Session2.HistoryEntries.GetValue(11) = String.Empty Then
                ff.Session2.HistoryEntries.SetValue(11, StringTable.GetString(-1894315948))
            Else
                ff.Session2.HistoryEntries.SetValue(11, String.Empty)
            End If
            ff.Session2.HistoryView.Cursors.Find(site)
            If ff.Session2.HistoryView.GetValue(11) = String.Empty Then
                ff.Session2.HistoryView.SetValue(11, StringTable.GetString(-1894315948))
            Else
                ff.Session2.HistoryView.SetValue(11, String.Empty)
            End If
            ff.RedirectBox.lvw_bookmarks.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Delegates to the new-entry handler that owns the current tab; other tab indices do nothing.
    ''' </summary>
    Private Sub mnu_Bookmarks_Create_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Bookmarks_Create.Click
        Try
            If ff.ResultTabs.SelectedIndex = 0 Then
                ff.RetryCount.NewBookmark(Nothing, Nothing)
            ElseIf ff.ResultTabs.SelectedIndex = 1 Then
                ff.TimeoutValue.NewBookmark(Nothing, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reloads the selected row by deselecting and reselecting it, which runs
    ''' ProcessBookmarkSelection twice. On tab 1, field 6 of HistoryEntries is set first, without a
    ''' Find of its own.
    ''' </summary>
    Friend Sub RefreshBookmarkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Bookmark_Refresh.Click
        Try
            If Me.lvw_bookmarks.SelectedItems.Count > 0 Then
                If ff.ResultTabs.SelectedIndex = 1 Then
                    ff.Session2.HistoryEntries.SetValue(6, StringTable.GetString(-1894292333))
                End If
                Dim item As ListViewItem = Me.lvw_bookmarks.SelectedItems(0)
                item.Selected = False
                item.Selected = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the selected row in a new tab: CtrlPressed makes the reselect below open a tab before
    ''' loading, and ProcessBookmarkSelection clears it.
    ''' </summary>
    Private Sub mnu_Bookmark_NewTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Bookmark_NewTab.Click
        Try
            If Me.lvw_bookmarks.SelectedItems.Count > 0 Then
                ff.CtrlPressed = True
                Dim idx As Integer = Me.lvw_bookmarks.SelectedItems(0).Index
                Me.lvw_bookmarks.SelectedItems(0).Selected = False
                Me.lvw_bookmarks.Items(idx).Selected = True
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Fetches and parses the page of every entry row in order on the UI thread, selecting and
    ''' scrolling to each row. IsRefreshingAll makes ProcessBookmarkSelection skip its own tab-0
    ''' load for these selections. Each request may wait up to the 10,000 ms Timeout, so 20
    ''' unreachable sites can hold the loop for about 200 s. A failed request skips that row.
    ''' </summary>
    Friend Sub RefreshAllBookmarks()
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim failed As Boolean = False
            Me.IsRefreshingAll = True
            Me.lvw_bookmarks.SelectedItems.Clear()
            For m As Integer = 0 To Me.lvw_bookmarks.Items.Count - 1
                ' Set before each selection change; ProcessBookmarkSelection clears it in its
                ' Finally, so it is set again before the reselect.
                Me._waitBeforeSync = True
                Me.lvw_bookmarks.Items(m).Selected = False
                failed = False
                Application.DoEvents()
                Me._waitBeforeSync = True
                Me.lvw_bookmarks.Items(m).Selected = True
                ' Always uses BookmarkEntries, whichever tab is shown.
                ff.Session2.BookmarkEntries.Cursors.Find(Me.lvw_bookmarks.Items(m).Text)
                Me.lvw_bookmarks.Items(m).EnsureVisible()
                Dim webRequest2 As System.Net.HttpWebRequest = _
                    DirectCast(System.Net.WebRequest.Create(ff.Session2.BookmarkEntries.GetValue(1)), System.Net.HttpWebRequest)
                webRequest2.KeepAlive = False
                webRequest2.Timeout = 10000
                webRequest2.ContentType = "text/html; charset=utf-8"
                webRequest2.UserAgent = ff.BookmarkStore.GetUserAgent()
                Dim response2 As System.Net.HttpWebResponse = Nothing
                Try
                    response2 = DirectCast(webRequest2.GetResponse(), System.Net.HttpWebResponse)
                Catch ex As Exception
                    failed = True
                End Try
                If Not failed Then
                    Dim reader2 As New System.IO.StreamReader(response2.GetResponseStream)
                    Dim stro As String = reader2.ReadToEnd
                    reader2.Close()
                    response2.Close()
                    reader2.Dispose()
                    ff.BookmarkStore.ParseHtml(stro, False)
                    ff.AgentBox.SelectedRow = -1
                    Me.lvw_bookmarks.Invalidate(True)
                End If
                response2 = Nothing
                webRequest2 = Nothing
            Next
        Catch ex As Exception

        Finally
            ' Runs on every exit, so later selections load normally again.
            Me.IsRefreshingAll = False
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' A right click while a row is selected flags the following Click, so opening the context menu
    ''' does not reload the page.
    ''' </summary>
    Private Sub lvw_bookmarks_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw_bookmarks.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Right And Me.lvw_bookmarks.SelectedItems.Count > 0 Then
                Me.IsRightClick = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A click reloads the last selected row when the active view's URL no longer matches
    ''' CurrentPageUrl, by toggling its selection. With LastSelectedIndex still -1, the item lookup
    ''' throws and nothing happens.
    ''' </summary>
    Friend Sub RestoreSelectedItem(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw_bookmarks.Click
        Try
            If Me.IsRightClick Then
                Me.IsRightClick = False
                Exit Sub
            End If
            If ff.ActiveView.GetUrl() <> Me.CurrentPageUrl Then
                Me.lvw_bookmarks.Items(Me.LastSelectedIndex).Selected = False
                Me.lvw_bookmarks.Items(Me.LastSelectedIndex).Selected = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub lvw_bookmarks_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw_bookmarks.Resize
        Try
            ' Any resize of the entry list re-fits both lists' columns to the panel width.
            Me.ResizeListColumns(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

#Region "Other Names"

    ' Other files reach the two lists of this panel under their own names: the entry names
    ' below mean lvw_bookmarks, whose rows carry the entry keys, and GetTopicListView means
    ' lvwTopic.

    Friend ReadOnly Property lvw() As HitTestFilteredListView
        Get
            Return lvw_bookmarks
        End Get
    End Property

    Friend ReadOnly Property FileList() As HitTestFilteredListView
        Get
            Return lvw_bookmarks
        End Get
    End Property

    Friend Function GetTopicList() As HitTestFilteredListView
        ' Returns the entry list, not the topic list, the same control as lvw and FileList.
        Return lvw_bookmarks
    End Function

    Friend Function GetTopicListView() As HitTestFilteredListView
        Return lvwTopic
    End Function

    Friend Sub Reset()
        ' Deselects everything and marks each row wasSelected through ClearSelectionStates.
        ClearSelectionStates()
    End Sub


    ''' <summary>
    ''' A second per-row state list of the bookmark list, filled with ItemStates by the loaders.
    ''' </summary>
    Friend ItemHistoryStates As ArrayList

    ' The main form reaches this panel as ResumeBox and RedirectBox; the loaders and the layout
    ' code name some of its state their own way.

    Friend Property IsUpdating() As Boolean
        Get
            Return IsBulkUpdating
        End Get
        Set(ByVal value As Boolean)
            IsBulkUpdating = value
        End Set
    End Property
    Friend Property bln_WithOut_SubTopic() As Boolean
        Get
            ' Shares IsEditingBookmark with savebook; Modify sets it True and the cross-list
            ' editor sets it False.
            Return IsEditingBookmark
        End Get
        Set(ByVal value As Boolean)
            IsEditingBookmark = value
        End Set
    End Property
    Friend ReadOnly Property m_lv_SubBooked() As HitTestFilteredListView
        Get
            Return lvw_bookmarks
        End Get
    End Property

    Friend ReadOnly Property BookmarkList() As HitTestFilteredListView
        Get
            Return lvw_bookmarks
        End Get
    End Property

    Friend ReadOnly Property lv_MainTopic() As HitTestFilteredListView
        Get
            Return lvwTopic
        End Get
    End Property

    Friend ReadOnly Property ItemsList() As HitTestFilteredListView
        Get
            Return lvwTopic
        End Get
    End Property

    Friend Function GetGroupList() As HitTestFilteredListView
        Return lvwTopic
    End Function


    ' The editors re-enable the bookmark list under these names when they close; the busy
    ' state disables the two list panels and holds back hover selection on the alerts tab.

    Friend ReadOnly Property ActionButton() As HitTestFilteredListView
        Get
            Return lvw_bookmarks
        End Get
    End Property
    Friend ReadOnly Property ContentPanel() As HitTestFilteredListView
        Get
            Return lvw_bookmarks
        End Get
    End Property
    Friend ReadOnly Property ToolStripPanel1() As HitTestFilteredListView
        Get
            Return lvwTopic
        End Get
    End Property
    ''' <summary>The topic list; the editors fill their topic combo from its rows.</summary>
    Friend ReadOnly Property ToolStripComboBox1() As HitTestFilteredListView
        Get
            Return lvwTopic
        End Get
    End Property
    Friend ReadOnly Property IncreaseButton() As RoundedPanel
        Get
            ' Pan_Bookm_1 also hosts CaptionLabel once that label is first read.
            Return Pan_Bookm_1
        End Get
    End Property
    Friend ReadOnly Property DecreaseButton() As RoundedPanel
        Get
            Return pan_bookm_2
        End Get
    End Property
    Friend Property SuppressEvents() As Boolean
        Get
            ' Setting it True makes ProcessListMouseMove return at once.
            Return IsTopicSelecting
        End Get
        Set(ByVal value As Boolean)
            IsTopicSelecting = value
        End Set
    End Property
    ''' <summary>False when the bookmark editor opens for a new bookmark.</summary>
    Friend Property savebook() As Boolean
        Get
            Return IsEditingBookmark
        End Get
        Set(ByVal value As Boolean)
            IsEditingBookmark = value
        End Set
    End Property
    ''' <summary>Set by the page loader when a fetched page gave no links.</summary>
    Friend Property IsEmpty() As Boolean
        Get
            ' Same flag that ProcessBookmarkSelection clears before each tab-0 load and sets when
            ' the fetch throws.
            Return LoadFailed
        End Get
        Set(ByVal value As Boolean)
            LoadFailed = value
        End Set
    End Property
    Friend Sub addurls()
        ' Runs RefreshAllBookmarks.
        RefreshAllBookmarks()
    End Sub

    ''' <summary>
    ''' The caption over the topic list; the main form sets its text for the web and alerts tabs.
    ''' </summary>
    Friend ReadOnly Property CaptionLabel() As Label
        Get
            ' Created on first read, docked at the top of Pan_Bookm_1 with a height of 18 pixels;
            ' later reads return the same label.
            If _captionLabel Is Nothing Then
                _captionLabel = New Label With {.Dock = DockStyle.Top, .Height = 18, .BackColor = Color.Transparent}
                Pan_Bookm_1.Controls.Add(_captionLabel)
            End If
            Return _captionLabel
        End Get
    End Property
    Private _captionLabel As Label

#End Region
End Class
