''' <summary>
''' An owner-drawn list of links whose rows stand for records, read from the main form given to
''' SetMainForm; every handler reaches the main form, so that call must come before the list is
''' painted or used. alLink keeps one state value per row, by item index: the paint handler reads it
''' to pick each row's gradient, and the hover and selection handlers write it and invalidate the
''' row. Selecting a row finds its record in ReportList (tab 0) or ReportCache (tab 1) and sends the
''' active browser view to field 3. Clicking the same row again opens the group record's field 1, or
''' FixedUrl. Hovering marks the row just left as read and fills the status label, and the context
''' menu forwards to LinkStripState and BookmarkState.
''' </summary>
Public NotInheritable Class WebLinksControl
    Private myMainForm As LordeTra.frmMain

    ''' <summary>
    ''' The row that was under the pointer at the last hover step. Rows are compared by bounds, so
    ''' the same row is skipped. When the pointer moves to another row, this one is the row that
    ''' gets marked read and reset.
    ''' </summary>
    Friend HoveredItem As ListViewItem = Nothing
    ''' <summary>
    ''' The pointer position at the last hover step. ProcessHover acts only once the pointer's Y is
    ''' more than 12 pixels away from it.
    ''' </summary>
    Friend LastMouseArgs As System.Windows.Forms.MouseEventArgs = Nothing
    Friend SuppressSelection As Boolean = False
    Friend IsLoading As Boolean = False
    ''' <summary>
    ''' When true, the header leaves out the record text and the "- Group" prefix, and the
    ''' second-click and first-click paths go to FixedUrl instead of a record field.
    ''' </summary>
    Friend UseFixedUrl As Boolean = False
    Friend FixedUrl As String = String.Empty
    Private tmrLink As Boolean = False
    ''' <summary>
    ''' Row states indexed like lvw.Items. The painter and the handlers index it by item index, so
    ''' it needs at least one slot per row; the painter draws nothing while it is empty.
    ''' </summary>
    Friend alLink As ArrayList
    Friend PendingItems As ArrayList
    Friend IsRefreshing As Boolean = False
    ''' <summary>
    ''' True while ProcessItemSelection runs. ProcessHover does nothing meanwhile, and the
    ''' second-click path waits on it while pumping messages.
    ''' </summary>
    Private blnLinkBusy As Boolean = False
    ''' <summary>
    ''' Created on the first real hover step, and sorted before each BinarySearch, because
    ''' BinarySearch needs sorted order to give correct results.
    ''' </summary>
    Private htSel As ArrayList
    ''' <summary>
    ''' Stops ProcessHover from being entered again from MouseMove while it is already running.
    ''' </summary>
    Private blnInHover As Boolean = False
    Friend SkipNextSelection As Boolean = False
    Friend IsSuspended As Boolean = False
    ''' <summary>
    ''' Set by the mouse wheel. The next hover step onto a new row clears it and leaves HoveredItem
    ''' unchanged, so rows that scroll under a still pointer are not treated as hovered.
    ''' </summary>
    Friend MouseDownArmed As Boolean = False
    Friend LastTicks As Long = 0
    ''' <summary>
    ''' Maps item index to the row's record code. Under RecordSelectionOnly the row text is stored
    ''' as a string instead.
    ''' </summary>
    Friend SelectedIndexMap As Hashtable
    ''' <summary>
    ''' Time of the previous selection. It is used to tell quick multi-row selections apart from
    ''' single picks.
    ''' </summary>
    Private datLastClick As Date = Now
    Friend InitialIndex As Integer = -1
    Friend PreviousIndex As Integer = -1
    ''' <summary>
    ''' Holds the integer text (record code) of the last clicked row, not its list index; -1 means
    ''' none. A click whose code matches it counts as a repeat click.
    ''' </summary>
    Friend LastSelectedIndex As Integer = -1
    ''' <summary>
    ''' Tells which of the two targets the next repeat click opens: false opens the record's field 1
    ''' (or FixedUrl), true re-selects the row and so returns to field 3.
    ''' </summary>
    Friend IsSecondClick As Boolean = False
    Private datlastSelectedChanged As Long = -1
    ''' <summary>
    ''' When true, hovering in tab 1 does not mark links as read.
    ''' </summary>
    Friend IsCompact As Boolean = False
    ''' <summary>
    ''' Text appended to the tab-1 header. Every new single selection clears it.
    ''' </summary>
    Friend PendingStatus As String = String.Empty
    ''' <summary>
    ''' While true, tab-1 rows are painted without looking up their record, so no text is drawn.
    ''' </summary>
    Friend IsSyncing As Boolean = False
    ''' <summary>
    ''' When not empty, this text replaces the whole composed header.
    ''' </summary>
    Friend HeaderText As String = String.Empty
    Friend ShowUnreadMarker As Boolean = False
    ''' <summary>
    ''' The active view's URL, taken right after ProcessItemSelection navigates. OnSelectionChanged
    ''' compares it with its browser's current URL to see whether the page changed since.
    ''' </summary>
    Friend LastUrl As String = String.Empty
    ''' <summary>
    ''' Set from right-button down until any button up. While it is set, both selection handlers do
    ''' nothing, so a right click on a row never navigates.
    ''' </summary>
    Private blnRightMouseDown As Boolean = False
    ''' <summary>
    ''' The row under the pointer at the last right-button press, or Nothing over empty space. The
    ''' "new tab" menu item selects it.
    ''' </summary>
    Private rightClickItem As ListViewItem

    Public Sub New()
        InitializeComponent()
        ' Transparent, double-buffered painting done fully in user paint, so the owner-drawn rows
        ' do not flicker over the parent's background.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.DoubleBuffered = True
        Me.UpdateStyles()
        Me.BackColor = Color.Transparent
        ' OwnerDraw makes the list raise DrawColumnHeader and DrawSubItem, which do all the row
        ' and header painting.
        lvw.OwnerDraw = True
        ' alLink is not created here. It has to be assigned, directly or through RowStates, before
        ' rows are painted.
        SelectedIndexMap = New Hashtable
    End Sub

    Public Sub SetMainForm(ByVal frm As LordeTra.frmMain)
        myMainForm = frm
    End Sub


    Friend Sub DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles lvw.DrawColumnHeader
        Try
            ' Only the first column's header is drawn; other headers are left blank.
            If e.ColumnIndex = 0 Then
                ' Tab 0 takes its header data from ItemList and ResumeBox. Tab 1 takes it from
                ' EntryList and RedirectBox, with the cursor moved to the group selected there.
                ' Any other tab index keeps the tab-0 pair.
                Dim objCurWeb As FeedEntry = myMainForm.Session2.ItemList
                Dim objCurWebGrp As BookmarkBrowser = myMainForm.ResumeBox
                Select Case myMainForm.ResultTabs.SelectedIndex
                    Case 0
                        objCurWeb = myMainForm.Session2.ItemList
                        objCurWebGrp = myMainForm.ResumeBox
                    Case 1
                        objCurWeb = myMainForm.Session2.EntryList
                        objCurWebGrp = myMainForm.RedirectBox
                        If objCurWebGrp.lvw.SelectedItems.Count > 0 Then
                            ' Moves the EntryList cursor so that the GetValue calls below read the
                            ' selected group's record.
                            objCurWeb.Cursors.Find(objCurWebGrp.lvw.SelectedItems(0).Text)
                        End If
                End Select

                Dim bPen As SolidBrush = New SolidBrush(e.BackColor)
                e.Graphics.FillRectangle(bPen, e.Bounds.X, 0, e.Bounds.Width - 1, e.Bounds.Height - 1)
                bPen.Dispose()

                Dim myPen As New Pen(Color.LightGray)
                ' A light-grey separator two pixels above the header's bottom edge.
                e.Graphics.DrawLine(myPen, e.Bounds.X + 1, e.Bounds.Height - 2, e.Bounds.X + e.Bounds.Width - 2, e.Bounds.Height - 2)
                myPen.Dispose()


                ' Order of choice: HeaderText if set, else text composed from the selected group
                ' record, else a placeholder when no group is selected.
                If HeaderText <> String.Empty Then
                    e.Graphics.DrawString(HeaderText, e.Font, System.Drawing.Brushes.Black, e.Bounds.X + 8, e.Bounds.Y + 3)
                ElseIf Not objCurWebGrp Is Nothing AndAlso objCurWebGrp.lvw.SelectedItems.Count > 0 Then

                    Dim strValue As String = objCurWeb.GetValue(2)

                    If UseFixedUrl Then
                        strValue = String.Empty
                    End If

                    ' Only when field 15 is empty is the header composed. Example: field 2 "News",
                    ' 5 rows, tab 1, UseFixedUrl false, PendingStatus "busy" gives "News- Group 5
                    ' Link - busy". With UseFixedUrl true in tab 0 it is just "5 Link".
                    If objCurWeb.GetValue(15) = String.Empty Then
                        If UseFixedUrl Then
                            strValue = strValue & lvw.Items.Count.ToString() & " Link"
                        Else
                            strValue = strValue & "- Group " & lvw.Items.Count.ToString() & " Link"
                        End If
                        Select Case myMainForm.ResultTabs.SelectedIndex
                            Case 0
                                If Not UseFixedUrl Then
                                    ' LastRefreshText must parse as a date. The date 1-1-1970 is treated as no
                                    ' check yet, so nothing is appended.
                                    If myMainForm.BookmarkStore.LastRefreshText <> String.Empty AndAlso (CDate(myMainForm.BookmarkStore.LastRefreshText) <> CDate("1-1-1970")) Then
                                        strValue = strValue & " - Last Check : " & CDate(myMainForm.BookmarkStore.LastRefreshText).ToString()
                                    End If
                                End If
                            Case 1
                                If Not UseFixedUrl AndAlso PendingStatus <> String.Empty Then
                                    strValue = strValue & " - " & PendingStatus
                                End If

                        End Select

                        If ShowUnreadMarker Then

                            strValue &= " (Last Switched)"

                        End If
                    Else
                        ' A non-empty field 15 blanks the header text.
                        strValue = "   "
                    End If


                    e.Graphics.DrawString(strValue, e.Font, System.Drawing.Brushes.Black, e.Bounds.X + 8, e.Bounds.Y + 3)
                Else
                    e.Graphics.DrawString("No selected group member", e.Font, System.Drawing.Brushes.Black, e.Bounds.X + 8, e.Bounds.Y + 3)
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Any exception from painting a cell is swallowed here, so one bad row never stops the rest of
    ''' the list from drawing.
    ''' </summary>
    Private Sub Lvw_DrawSubItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles lvw.DrawSubItem
        Try
            Me.DrawSubItemContent(sender, e)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Paints the background of every cell from its alLink state. For column 0 it then draws the
    ''' record's field 2 as the row text. The text is bold while the record is unread: field 4 in
    ''' tab 0, BackupList field 8 in tab 1.
    ''' </summary>
    Private Sub DrawSubItemContent(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs)
        Try
            Dim lvBrush As System.Drawing.Drawing2D.LinearGradientBrush = Nothing
            ' Left inset, in pixels, of the row text.
            Dim llMinus As Integer = 4
            If lvw Is Nothing Then
                Exit Sub
            End If
            If alLink.Count = 0 Then
                Exit Sub
            End If

            Dim strText As String = e.Item.Text
            Dim blnExcelCheck As Boolean = False
            Dim objCurLink As ScoopTable = myMainForm.Session2.ReportList


            Select Case myMainForm.ResultTabs.SelectedIndex
                Case 0  ' All Link
                    objCurLink = myMainForm.Session2.ReportList
                    If Not objCurLink Is Nothing Then
                        ' In tab 0 the row text is looked up in ReportList. The text is drawn only
                        ' if the lookup finds a record, and the found record stays current for the
                        ' reads below.
                        If objCurLink.Cursors.Find(strText) Then blnExcelCheck = True
                    End If

                Case 1  ' Specific Group Link
                    objCurLink = myMainForm.Session2.ReportCache
                    If objCurLink Is Nothing Then
                        Exit Sub
                    End If

                    If Not IsSyncing Then
                        ' In tab 1 the row text is a record number. A row whose text is not
                        ' numeric throws here, and the catch leaves that cell unpainted.
                        objCurLink.SelectRecord(CInt(e.Item.Text))
                        blnExcelCheck = True
                    End If
            End Select

            ' Selected rows get the accent gradient and selNoHover rows get the control-face
            ' gradient. Any other state, including Initial and wasSelected, gets the plain row
            ' gradient.
            If alLink(e.ItemIndex) = AppSettings.ItemState.Selected Then

                lvBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                Try
                    e.Graphics.FillRectangle(lvBrush, e.Bounds)

                Catch ex As Exception

                Finally
                    lvBrush.Dispose()
                    lvBrush = Nothing

                End Try
            ElseIf alLink(e.ItemIndex) = AppSettings.ItemState.selNoHover Then

                If myMainForm.FilePanelState.ResultDetailsOption.Checked Then
                    lvBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                Else
                    lvBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                End If
                Try
                    e.Graphics.FillRectangle(lvBrush, e.Bounds)

                Catch ex As Exception

                Finally
                    lvBrush.Dispose()
                    lvBrush = Nothing

                End Try
            Else

                ' A row whose top edge is at Y 0 or above the list's client area keeps the default
                ' background.
                If e.Item.GetBounds(ItemBoundsPortion.Entire).Y > 0 Then
                    lvBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                    Try
                        e.Graphics.FillRectangle(lvBrush, e.Bounds)

                    Catch ex As Exception

                    Finally
                        lvBrush.Dispose()
                        lvBrush = Nothing
                    End Try
                End If
            End If

            Dim blnCheck As Boolean = True
            ' leftX is the cell shifted right by the inset. Its width is unchanged, so long text
            ' runs past the cell's right edge by up to 4 pixels.
            Dim leftX As System.Drawing.Rectangle = e.Bounds
            leftX.X += llMinus
            If blnCheck AndAlso e.ColumnIndex = 0 Then
                Dim foreColor As Color = Color.Black
                Using textBrush As New SolidBrush(foreColor)

                If e.ColumnIndex = 0 Then
                    If blnExcelCheck Then

                        ' The displayed text is field 2 of the current record, not the row's own
                        ' text.
                        strText = objCurLink.GetValue(2)

                        If myMainForm.ResultTabs.SelectedIndex = 0 Then

                            ' In tab 0, a non-empty field 7 paints a success-coloured gradient
                            ' over the state background, under the text.
                            If objCurLink.GetValue(7) <> String.Empty Then
                                lvBrush = New System.Drawing.Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorSuccessLight, AppSettings.ColorSuccess, System.Drawing.Drawing2D.LinearGradientMode.Vertical)

                                Try
                                    e.Graphics.FillRectangle(lvBrush, e.Bounds)

                                Catch ex As Exception

                                Finally
                                    lvBrush.Dispose()
                                    lvBrush = Nothing
                                End Try
                            End If

                            ' An empty field 4 means the record has not been read, so its text is
                            ' drawn in 8-point bold. ProcessHover sets field 4 to "Y".
                            If objCurLink.GetValue(4) = String.Empty Then
                                Dim drawFont As New Font(e.Item.Font.FontFamily, 8, FontStyle.Bold)

                                Try
                                    e.Graphics.DrawString(strText, drawFont, textBrush, leftX)
                                Catch ex As Exception

                                Finally
                                    drawFont.Dispose()
                                    drawFont = Nothing
                                End Try

                            Else

                                e.Graphics.DrawString(strText, e.Item.Font, textBrush, leftX)
                            End If
                        ElseIf myMainForm.ResultTabs.SelectedIndex = 1 Then
                            ' Read marking in tab 1 applies only when HoursBox is 0. Otherwise the
                            ' text is always drawn in the regular font.
                            If myMainForm.SecureBox.HoursBox.Value = 0 Then
                                myMainForm.Session2.BackupList.SelectRecord(CInt(objCurLink.GetValue(0)))

                                ' When no matching BackupList record is found, the text is not drawn.
                                If myMainForm.Session2.BackupList.GetRecordIndex() = -1 Then
                                    Exit Sub
                                End If

                                ' An empty BackupList field 8 means unread, which draws bold.
                                ' ProcessHover sets it to "Y".
                                If myMainForm.Session2.BackupList.GetValue(8) = String.Empty Then
                                    Dim drawFont As New Font(e.Item.Font.FontFamily, 8, FontStyle.Bold)
                                    Try

                                        e.Graphics.DrawString(strText, drawFont, textBrush, leftX)

                                    Catch ex As Exception

                                    Finally
                                        drawFont.Dispose()
                                        drawFont = Nothing

                                    End Try
                                Else
                                    e.Graphics.DrawString(strText, e.Item.Font, textBrush, leftX)
                                End If
                            Else
                                e.Graphics.DrawString(strText, e.Item.Font, textBrush, leftX)
                            End If

                        End If

                    End If
                End If
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub OnResized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If lvw.Columns.Count > 0 Then

                ' Column 0 fills the control's width less 25 pixels. Setting Nothing on the
                ' Integer Width gives 0, which collapses the second column.
                lvw.Columns(0).Width = Me.Width - 25
                If lvw.Columns.Count > 1 Then
                    lvw.Columns(1).Width = Nothing

                End If
                lvw.Update()
                ' The list is kept 15 pixels narrower than the control.
                lvw.Width = Me.Width - 15

                lvw.Update()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Lvw_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw.MouseMove
        Try
            ' Hover tracking is off while the main form reports IsConnected or IsChecked.
            If myMainForm.IsConnected Then
                Exit Sub
            End If
            If myMainForm.IsChecked Then
                Exit Sub
            End If
            If Not blnInHover Then
                blnInHover = True
                Call ProcessHover(e)
                blnInHover = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Lvw_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw.MouseEnter
        Try
            ' Highlight mode is turned off on every entry, even while connected. After that, the
            ' message filter is moved to this list's handle, with the old one removed first so
            ' that only one is installed.
            myMainForm.Browser.DisableHighlightMode()
            If myMainForm.IsConnected Then
                Exit Sub
            End If
            myMainForm.Browser.RemoveMessageFilter()
            Dim tLV As ListView = CType(sender, ListView)
            myMainForm.Browser.InstallMessageFilter(tLV.Handle)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Lvw_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw.MouseLeave
        Try
            If myMainForm.IsConnected Then
                Exit Sub
            End If

            ' Leaving the list clears the scan hover state and removes the message filter that
            ' MouseEnter installed.
            myMainForm.ScanState.ClearHoverState()

            myMainForm.Browser.RemoveMessageFilter()

        Catch ex As Exception
        End Try
    End Sub

#Region ""
    ''' <summary>
    ''' Runs one hover step. It records the pointer position, and when the pointer reaches another
    ''' row it updates both rows' states. It marks the row just left as read in the record store and
    ''' shows the new row's details in the status label.
    ''' </summary>
    Friend Sub ProcessHover(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim bExcept As Boolean = False
        Try
            ' Hovering is off while the control is suspended, the main form is enabled or paused,
            ' or SkipNextSelection is set.
            If IsSuspended Or myMainForm.IsEnabled Or myMainForm.IsPaused Or SkipNextSelection Then

                Exit Sub

            End If
            If blnLinkBusy Then
                Exit Sub
            End If
            If myMainForm.IsChecked Then Exit Sub

            If alLink Is Nothing Then
                Exit Sub
            End If
            If alLink.Count = 0 Then
                Exit Sub
            End If
            SkipNextSelection = False


            ' The first call only records the position. After that, a step runs only when the
            ' pointer's Y has moved more than 12 pixels from the recorded one. Small moves leave
            ' LastMouseArgs alone, so the distance adds up: from Y 100, moves to 105 and 110 do
            ' nothing, and 113 runs a step and records 113.
            If Not LastMouseArgs Is Nothing Then
                If Math.Abs(LastMouseArgs.Y - e.Y) > 12 Then

                    Dim cLinkItem As ListViewItem = Nothing

                    Try
                        ' While the main form is sorted, no hit test is done; only the position is
                        ' recorded.
                        If Not myMainForm.IsSorted Then
                            cLinkItem = lvw.GetItemAt(e.X, e.Y)
                        End If
                    Catch ex As Exception
                        Exit Sub
                    End Try

                    If Not cLinkItem Is Nothing Then
                        ' Still on the same row: the step ends without recording the new position.
                        If Not HoveredItem Is Nothing AndAlso cLinkItem.Bounds = HoveredItem.Bounds Then
                            Exit Sub
                        End If

                        ' A wheel scroll happened since the last step. The arming is used up and
                        ' HoveredItem is kept, with no state change.
                        If MouseDownArmed Then
                            MouseDownArmed = False

                            bExcept = True
                        ElseIf htSel Is Nothing Then
                            htSel = New ArrayList
                        ElseIf Not HoveredItem Is Nothing Then
                            htSel.Sort()
                            If htSel.BinarySearch(HoveredItem.Text) >= 0 Then
                                If Not cLinkItem.Selected Then
                                    alLink(cLinkItem.Index) = AppSettings.ItemState.wasSelected
                                    lvw.Invalidate(cLinkItem.GetBounds(ItemBoundsPortion.Entire), False)
                                End If
                            Else
                                ' Leaving a row that was not selected marks the previously hovered
                                ' entry as read. In the all-links tab, field 4 gets "Y". In the
                                ' group tab, field 8 of BackupList gets "Y" and the count in field 12 of
                                ' EntrySnapshot drops by one. That count is never taken below zero.
                                If Not cLinkItem.Selected Then
                                    alLink(cLinkItem.Index) = AppSettings.ItemState.wasSelected
                                    lvw.Invalidate(HoveredItem.GetBounds(ItemBoundsPortion.ItemOnly), False)

                                    If myMainForm.ResultTabs.SelectedIndex = 0 Then
                                        If myMainForm.Session2.ReportList.Cursors.Find(HoveredItem.Text) Then
                                            myMainForm.Session2.ReportList.SetValue(4, "Y")
                                        End If
                                    ElseIf myMainForm.ResultTabs.SelectedIndex = 1 AndAlso Not IsCompact AndAlso myMainForm.SecureBox.HoursBox.Value = 0 Then
                                        myMainForm.Session2.ReportCache.SelectRecord(CInt(HoveredItem.Text))
                                        myMainForm.Session2.BackupList.SelectRecord(CInt(myMainForm.Session2.ReportCache.GetValue(0)))
                                        If myMainForm.Session2.BackupList.GetValue(8) = String.Empty Then

                                            If myMainForm.Session2.EntrySnapshot.Cursors.Find(myMainForm.Session2.BackupList.GetValue(0)) AndAlso myMainForm.Session2.EntrySnapshot.GetValue(12) <> String.Empty Then
                                                Dim intHit As Integer = CInt(myMainForm.Session2.EntrySnapshot.GetValue(12))
                                                If intHit > 0 Then

                                                    myMainForm.Session2.EntrySnapshot.SetValue(12, (intHit - 1).ToString())
                                                    If myMainForm.RedirectBox.lvw.SelectedItems.Count > 0 Then
                                                        myMainForm.RedirectBox.lvw.Invalidate(myMainForm.RedirectBox.lvw.SelectedItems(0).GetBounds(ItemBoundsPortion.Entire), False)
                                                    End If
                                                End If
                                            End If
                                            If (myMainForm.Session2.BackupList.GetRecordIndex() > -1) Then
                                                myMainForm.Session2.BackupList.SetValue(8, "Y")

                                            End If
                                        End If
                                    End If
                                    ' This overrides the wasSelected set above, so the new row,
                                    ' unless selected, ends as selNoHover and is painted with the
                                    ' hover gradient.
                                    alLink(cLinkItem.Index) = AppSettings.ItemState.selNoHover
                                    lvw.Invalidate(cLinkItem.GetBounds(ItemBoundsPortion.Entire), False)
                                End If

                                ' The row just left, unless it is selected, goes back to Initial.
                                ' The Index check skips an item that is no longer in the list,
                                ' whose Index is -1.
                                If Not HoveredItem Is Nothing AndAlso Not HoveredItem.Selected And HoveredItem.Index >= 0 Then
                                    alLink(HoveredItem.Index) = AppSettings.ItemState.Initial
                                    lvw.Invalidate(HoveredItem.GetBounds(ItemBoundsPortion.Entire), False)
                                End If

                                Dim _strURL As String = String.Empty
                                Dim _strPoint As String = String.Empty
                                Dim _strStatus As String = String.Empty
                                Dim strLink As String = String.Empty

                                ' The status text comes from the new row's record. In tab 0,
                                ' fields 1, 3 and 5 of ReportList are used. In tab 1, fields 1 and
                                ' 3 of ReportCache are used, and its field 6 is the key whose
                                ' EntryList field 2 supplies the status.
                                Select Case myMainForm.ResultTabs.SelectedIndex
                                    Case 0 'All lINK

                                        If myMainForm.Session2.ReportList.Cursors.Find(cLinkItem.Text) Then

                                            _strURL = myMainForm.Session2.ReportList.GetValue(1)
                                            _strPoint = myMainForm.Session2.ReportList.GetValue(3)
                                            _strStatus = myMainForm.Session2.ReportList.GetValue(5)

                                            strLink = "Disabled"
                                        End If

                                    Case 1 ' Group Cycle

                                        myMainForm.Session2.ReportCache.SelectRecord(CInt(cLinkItem.Text))


                                        _strURL = myMainForm.Session2.ReportCache.GetValue(1)
                                        _strPoint = myMainForm.Session2.ReportCache.GetValue(3)
                                        _strStatus = myMainForm.Session2.ReportCache.GetValue(6)

                                        myMainForm.Session2.EntryList.Cursors.Find(_strStatus)
                                        _strStatus = myMainForm.Session2.EntryList.GetValue(2)
                                        strLink = "Cycle"
                                End Select

                                If _strURL <> String.Empty Then
                                    ' All "h" and "d" letters are removed from the point text, so
                                    ' "3h" shows as "3".
                                    _strPoint = _strPoint.Replace("h", String.Empty)

                                    _strPoint = _strPoint.Replace("d", String.Empty)
                                    ' Field 1 must parse as a date, otherwise the catch ends the
                                    ' step. Example: prefix "Cycle", status "Feed", point "3h"
                                    ' gives "CycleFeed <date> 3". The prefix and status have no
                                    ' separator between them.
                                    myMainForm.StatusLabel.Text = strLink & _strStatus & " " & CDate(_strURL).ToString() & " " & _strPoint

                                End If

                            End If
                        End If

                        ' HoveredItem becomes the new row, except after a wheel scroll.
                        If Not bExcept Then
                            HoveredItem = cLinkItem
                        End If

                    End If


                    LastMouseArgs = e
                    Exit Sub

                End If
            Else


                LastMouseArgs = e


            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Clears the list's selection and sets every row that has a slot in alLink to wasSelected. On
    ''' the next paint those rows get the plain row gradient; rows beyond alLink's count are
    ''' skipped.
    ''' </summary>
    Friend Sub ClearSelection()
        Dim lp As Integer


        Try
            If lvw.Items Is Nothing = False Then
                lvw.SelectedItems.Clear()

            End If
            For lp = 0 To lvw.Items.Count - 1
                If Not alLink Is Nothing AndAlso alLink.Count > 0 AndAlso lp < alLink.Count Then
                    alLink(lp) = AppSettings.ItemState.wasSelected
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Handles clicks on a row that is already selected, which raise no selection-change event. The
    ''' first repeat click opens the record's field 1 (or FixedUrl), and the next one re-selects the
    ''' row so that ProcessItemSelection opens field 3 again.
    ''' </summary>
    Friend Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvw.Click
        Try
            If blnRightMouseDown Then
                Exit Sub
            End If
            If lvw.SelectedItems.Count > 0 Then
                Dim intCode As Integer
                Dim objCurWeb As FeedEntry = myMainForm.Session2.ItemList
                Dim objCurWebGrp As BookmarkBrowser = myMainForm.ResumeBox
                Dim objBrowser As TabbedBrowser = myMainForm.RetryHost
                Dim objCurLink As ScoopTable = myMainForm.Session2.ReportList
                Select Case myMainForm.ResultTabs.SelectedIndex
                    Case 0
                        objCurWeb = myMainForm.Session2.ItemList
                        objCurWebGrp = myMainForm.ResumeBox
                        objBrowser = myMainForm.RetryHost
                        objCurLink = myMainForm.Session2.ReportList
                    Case 1
                        objCurWeb = myMainForm.Session2.EntryList
                        objCurWebGrp = myMainForm.RedirectBox
                        objBrowser = myMainForm.web_WebBrowser_Alert
                        objCurLink = myMainForm.Session2.ReportCache
                End Select
                ' The row text is read as a record code. Text that is not numeric throws, and the
                ' catch ignores the click.
                intCode = CInt(lvw.SelectedItems(0).Text)

                ' The page changed since the row was chosen. Toggling the selection raises
                ' ItemSelectionChanged twice, deselect then select, which loads field 3 again. The
                ' reset code keeps this click from counting as a repeat.
                If objBrowser.GetCurrentUrl() <> LastUrl Then


                    IsSecondClick = False

                    Dim intIndex As Integer = lvw.SelectedItems(0).Index
                    lvw.Items(intIndex).Selected = False
                    lvw.Items(intIndex).Selected = True
                    LastSelectedIndex = -1
                End If
                ' A repeat click is ignored while a bookmark refresh is running.
                If intCode = LastSelectedIndex AndAlso Not myMainForm.BookmarkStore.RefreshRunning Then

                    If Not IsSecondClick Then
                        IsSecondClick = True
                        If objCurWebGrp.lvw.SelectedItems.Count > 0 Then
                            If Not UseFixedUrl Then

                                objCurLink.SelectRecord(intCode)

                                ' The report record's field 6 is the key used to find the group
                                ' record whose field 1 is opened.
                                Dim strPreviousTitle As String = objCurLink.GetValue(6)

                                ' Waits, while still handling window messages, for a running
                                ' ProcessItemSelection to finish before moving the browser.
                                While blnLinkBusy
                                    System.Windows.Forms.Application.DoEvents()
                                End While
                                ' Ctrl or Shift, or a pending CtrlPressed from the context menu,
                                ' first opens a new tab, so the page loads there. CtrlPressed is
                                ' used up.
                                If myMainForm.CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown Then
                                    myMainForm.CtrlPressed = False
                                    myMainForm.ActiveView.AddTab(Nothing, Nothing)
                                End If
                                objCurWeb.Cursors.Find(strPreviousTitle)
                                myMainForm.BookmarkStore.StopBrowserNavigation()
                                myMainForm.ActiveView.SetCurrentUrl(objCurWeb.GetValue(1))


                                myMainForm.ActiveView.MainWebBrowser.Url = New Uri(objCurWeb.GetValue(1))


                                System.Windows.Forms.Application.DoEvents()
                            Else

                                If myMainForm.CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown Then
                                    myMainForm.CtrlPressed = False
                                    myMainForm.ActiveView.AddTab(Nothing, Nothing)
                                End If
                                While blnLinkBusy
                                    System.Windows.Forms.Application.DoEvents()
                                End While
                                myMainForm.BookmarkStore.StopBrowserNavigation()
                                myMainForm.ActiveView.SetCurrentUrl(FixedUrl)


                                myMainForm.ActiveView.MainWebBrowser.Url = New Uri(FixedUrl)

                                System.Windows.Forms.Application.DoEvents()

                            End If
                        End If

                    ElseIf IsSecondClick Then

                        ' The second repeat click de-selects and re-selects the row. With
                        ' IsSecondClick now false, ProcessItemSelection navigates back to field 3.
                        IsSecondClick = False


                        Dim itemView As ListViewItem = lvw.SelectedItems(0)
                        itemView.Selected = False
                        itemView.Selected = True
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If

                ' Records the clicked code, so that the next click on the same row counts as a
                ' repeat.
                LastSelectedIndex = CInt(lvw.SelectedItems(0).Text)
            End If


        Catch ex As Exception

        End Try
    End Sub

    Friend Sub OnItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvw.ItemSelectionChanged

        Try

            ' Selecting a different record cancels the repeat-click cycle.
            If CInt(e.Item.Text) <> LastSelectedIndex Then
                IsSecondClick = False
            End If
            Call ProcessItemSelection(e)
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Keeps SelectedIndexMap and alLink in step with the list's selection. For a single new
    ''' selection it loads the record's field 3 in the active view, or FixedUrl when this is a
    ''' repeat click. The busy flag is held throughout so that hover steps pause.
    ''' </summary>
    Friend Sub ProcessItemSelection(ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        Try
            If blnRightMouseDown Then
                Exit Sub
            End If


            ' In record-only mode, selected rows are just collected by text; nothing is painted or
            ' opened. A row whose text is already in the map is not added twice.
            If myMainForm.FilePanelState.RecordSelectionOnly Then
                If e.Item.Selected AndAlso Not SelectedIndexMap.ContainsValue(e.Item.Text) Then
                    SelectedIndexMap.Add(e.ItemIndex, e.Item.Text)
                End If
                Exit Sub

            End If

            Dim objCurLink As ScoopTable


            blnLinkBusy = True

            ' A deselected row leaves the map and returns to Initial. Rows past the end of alLink
            ' are skipped.
            If Not e.Item.Selected Then
                If SelectedIndexMap.Contains(e.ItemIndex) Then

                    SelectedIndexMap.Remove(e.ItemIndex)
                End If
                If alLink.Count > e.ItemIndex Then

                    alLink(e.ItemIndex) = AppSettings.ItemState.Initial

                    lvw.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)


                End If

            Else
                If Not SelectedIndexMap.Contains(e.ItemIndex) Then
                    Try
                        ' A row whose text is not numeric stops here; the Finally block still
                        ' clears the busy flag and resets the cursor.
                        SelectedIndexMap.Add(e.ItemIndex, CInt(e.Item.Text))
                    Catch ex As Exception
                        Exit Sub
                    End Try
                End If
                Dim bEnter As Boolean = True
                ' Ticks count 100 ns, so this window is about 1.66 s. A selection that comes this
                ' soon after the previous one, while more than one row is selected, counts as part
                ' of a multi-row selection: it is only marked Selected and repainted, without
                ' navigating.
                If Now.Ticks - datLastClick.Ticks < 16640380 Then
                    If lvw.SelectedItems.Count > 1 Then
                        bEnter = False
                    End If
                End If
                datLastClick = Now

                If bEnter Then

                    PendingStatus = String.Empty

                    If e.ItemIndex >= 0 And e.ItemIndex < alLink.Count Then

                        alLink(e.ItemIndex) = AppSettings.ItemState.Selected


                    End If

                    objCurLink = myMainForm.Session2.ReportList

                    Dim blnSearchFound As Boolean = False
                    Select Case myMainForm.ResultTabs.SelectedIndex
                        Case 0

                            objCurLink = myMainForm.Session2.ReportList
                            If objCurLink.Cursors.Find(e.Item.Text) Then
                                blnSearchFound = True
                            End If

                        Case 1

                            objCurLink = myMainForm.Session2.ReportCache

                            ' In tab 1 the record is taken by number, with no found check. In tab
                            ' 0 only a found record leads to navigation.
                            blnSearchFound = True
                            objCurLink.SelectRecord(CInt(e.Item.Text))

                    End Select
                    If blnSearchFound Then

                        If Not IsSecondClick Then

                            ' The active view shows a wait cursor until the Finally block puts the
                            ' arrow back.
                            myMainForm.ActiveView.Cursor = Cursors.WaitCursor

                            If myMainForm.CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown Then
                                myMainForm.CtrlPressed = False
                                myMainForm.ActiveView.AddTab(Nothing, Nothing)
                            End If
                            myMainForm.BookmarkStore.StopBrowserNavigation()

                            myMainForm.ActiveView.AddressLabel.Text = "Switching Previous Page : " & objCurLink.GetValue(3)
                            myMainForm.ActiveView.SetCurrentUrl(objCurLink.GetValue(3))

                            ' Taken right after SetCurrentUrl so that OnSelectionChanged can
                            ' detect a later page change.
                            LastUrl = myMainForm.ActiveView.GetCurrentUrl()

                            ' Field 3 must be an absolute URI. Otherwise the Uri constructor
                            ' throws, and later steps such as the EntryList update are skipped.
                            myMainForm.ActiveView.MainWebBrowser.Url = New Uri(objCurLink.GetValue(3))

                            If Not myMainForm.ActiveView.MainWebBrowser.Document Is Nothing Then
                                myMainForm.ActiveView.MainWebBrowser.Document.Focus()
                            End If

                            If UseFixedUrl = False Then
                                ' In tab 1, the opened link's field 2 is stored in field 16 of the
                                ' group record selected in BookmarkState.
                                If lvw.SelectedItems.Count > 0 And myMainForm.ResultTabs.SelectedIndex = 1 Then
                                    myMainForm.Session2.EntryList.Cursors.Find(myMainForm.BookmarkState.lvw.SelectedItems(0).Text)
                                    myMainForm.Session2.EntryList.SetValue(16, objCurLink.GetValue(2))

                                End If
                            End If

                        Else

                            If myMainForm.CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown Then
                                myMainForm.CtrlPressed = False
                                myMainForm.ActiveView.AddTab(Nothing, Nothing)
                            End If

                            ' In repeat-click mode only a non-empty FixedUrl is opened. Otherwise
                            ' only the new-tab step runs.
                            If UseFixedUrl And Not FixedUrl = String.Empty Then

                                myMainForm.ActiveView.SetCurrentUrl(FixedUrl)

                                myMainForm.ActiveView.MainWebBrowser.Url = New Uri(FixedUrl)

                            End If
                        End If

                    End If


                ElseIf e.ItemIndex >= 0 And e.ItemIndex < alLink.Count Then
                    alLink(e.ItemIndex) = AppSettings.ItemState.Selected
                    lvw.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)

                End If

            End If

            ' The item count label is refreshed after every selection change that reaches this
            ' point.
            myMainForm.Browser.UpdateItemCountLabel()

            blnLinkBusy = False
            ' The busy flag is cleared before this, so the selection change it raises runs
            ' normally. When the main form is modified, a selection that left the list empty is
            ' put back on this row.
            If myMainForm.IsModified And e.IsSelected AndAlso lvw.SelectedItems.Count = 0 Then
                e.Item.Selected = True
            End If


        Catch ex As Exception


        Finally

            ' Runs on every exit, including early returns and exceptions, so the busy flag never
            ' stays set.
            blnLinkBusy = False
            myMainForm.ActiveView.Cursor = Cursors.Arrow

        End Try
    End Sub


    Private Sub Lvw_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw.MouseWheel
        Try
            ' Arms MouseDownArmed so the next hover step ignores the row that scrolled under the
            ' pointer.
            MouseDownArmed = True


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The menu handlers here forward to the matching LinkStripState handler, passing Nothing for
    ''' sender and arguments.
    ''' </summary>
    Private Sub mnu_weblinks_AllHead_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_AllHead.Click
        Try
            myMainForm.LinkStripState.AllButton_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_3d_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_3d.Click
        Try
            myMainForm.LinkStripState.Days3Button_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_22h_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_22h.Click
        Try
            myMainForm.LinkStripState.Hours22Button_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_8h_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_8h.Click
        Try
            myMainForm.LinkStripState.Hours8Button_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_3h_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_3h.Click
        Try
            myMainForm.LinkStripState.Hours3Button_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_1h_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_1h.Click
        Try
            myMainForm.LinkStripState.Hour1Button_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_15m_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_15m.Click
        Try
            myMainForm.LinkStripState.Minutes15Button_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_Clear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_Clear.Click
        Try
            myMainForm.LinkStripState.ClearButton_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_MarkRead_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_MarkRead.Click
        Try
            myMainForm.LinkStripState.MarkReadButton_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_Multiline_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_Multiline.Click
        Try
            ' The check state is flipped first so that MultilineButton_Click sees the new value.
            myMainForm.LinkStripState.MultilineButton.Checked = Not myMainForm.LinkStripState.MultilineButton.Checked
            myMainForm.LinkStripState.MultilineButton_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_refresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_refresh.Click
        Try
            ' Refreshes the bookmarks through BookmarkState, passing Nothing for sender and
            ' arguments.
            myMainForm.BookmarkState.RefreshBookmarkClick(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_weblinks_newtab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_weblinks_newtab.Click
        Try
            If Not rightClickItem Is Nothing Then
                ' Sets up a new-tab open of the right-clicked row. CtrlPressed makes the selection
                ' handler open a tab first. The right-button flag is cleared, since both selection
                ' handlers do nothing while it is set. IsSecondClick is reset so that field 3 is
                ' opened.
                myMainForm.CtrlPressed = True
                blnRightMouseDown = False
                IsSecondClick = False
                lvw.SelectedItems.Clear()
                ' Looked up by index, so the row must still be in the list. If it was removed,
                ' Index is -1 and the catch skips the open.
                lvw.Items(rightClickItem.Index).Selected = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Lvw_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                ' The pointer's screen position is turned into list coordinates so that the row
                ' under it can be found.
                Dim ptClient As Point = lvw.PointToClient(System.Windows.Forms.Cursor.Position)
                If System.Windows.Forms.Cursor.Position = lvw.PointToScreen(ptClient) Then
                    rightClickItem = lvw.GetItemAt(ptClient.X, ptClient.Y)
                End If
                ' The flag is set before the Click and ItemSelectionChanged events of this press,
                ' so a right click changes neither navigation nor row states.
                blnRightMouseDown = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Lvw_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw.MouseUp
        Try
            ' Cleared on any button release, so a left click after a right click is handled
            ' normally.
            blnRightMouseDown = False
        Catch ex As Exception
        End Try
    End Sub

#Region "Other Names"

    ' Other files name this control's state and list their own way; each name below is the
    ' field or control declared here.

    Friend Property BusyText() As String
        Get
            Return PendingStatus
        End Get
        Set(ByVal value As String)
            PendingStatus = value
        End Set
    End Property
    ''' <summary>
    ''' HasSelection and IsUrlMode both read and write UseFixedUrl, so setting either one changes
    ''' both.
    ''' </summary>
    Friend Property HasSelection() As Boolean
        Get
            Return UseFixedUrl
        End Get
        Set(ByVal value As Boolean)
            UseFixedUrl = value
        End Set
    End Property
    Friend Property IsUrlMode() As Boolean
        Get
            Return UseFixedUrl
        End Get
        Set(ByVal value As Boolean)
            UseFixedUrl = value
        End Set
    End Property
    ''' <summary>
    ''' Sets the URL that the fixed-URL paths open.
    ''' </summary>
    Friend Property SelectedUrl() As String
        Get
            Return FixedUrl
        End Get
        Set(ByVal value As String)
            FixedUrl = value
        End Set
    End Property
    ''' <summary>
    ''' GetLinkList, ResultList, ItemsList and InnerTextBox all return the same lvw instance.
    ''' </summary>
    Friend Function GetLinkList() As HitTestFilteredListView
        Return lvw
    End Function


    ' The main form reaches this control as AgentBox and CertificateList; the loaders name its
    ' row states, lookup and list their own way.

    Friend Property RowStates() As ArrayList
        Get
            ' Replacing the state list does not repaint the rows. Its slots must line up with the
            ' rows by index.
            Return alLink
        End Get
        Set(ByVal value As ArrayList)
            alLink = value
        End Set
    End Property
    Friend Property SavedStates() As ArrayList
        Get
            Return PendingItems
        End Get
        Set(ByVal value As ArrayList)
            PendingItems = value
        End Set
    End Property
    Friend Property RowLookup() As Hashtable
        Get
            ' Replacing the map also resets which rows the selection handler treats as already
            ' recorded.
            Return SelectedIndexMap
        End Get
        Set(ByVal value As Hashtable)
            SelectedIndexMap = value
        End Set
    End Property
    Friend Property IsRefreshPending() As Boolean
        Get
            Return IsRefreshing
        End Get
        Set(ByVal value As Boolean)
            IsRefreshing = value
        End Set
    End Property
    Friend Property SelectedRow() As Integer
        Get
            ' This is the record code of the last clicked row, not a list index. Setting it to -1
            ' makes the next click on any row a first click.
            Return LastSelectedIndex
        End Get
        Set(ByVal value As Integer)
            LastSelectedIndex = value
        End Set
    End Property
    Friend ReadOnly Property ResultList() As HitTestFilteredListView
        Get
            Return lvw
        End Get
    End Property

    Friend ReadOnly Property ItemsList() As HitTestFilteredListView
        Get
            Return lvw
        End Get
    End Property


    ' The busy state disables the list as InnerTextBox; the alert loader writes the newest
    ' link date into the tab-1 header text (LastDateText) and marks a text-filtered list
    ' (IsFiltered), in which hovering does not count links as read.

    Friend ReadOnly Property InnerTextBox() As HitTestFilteredListView
        Get
            Return lvw
        End Get
    End Property
    Friend Property LastDateText() As String
        Get
            ' BusyText and LastDateText both map to PendingStatus, so a write through either one
            ' replaces the tab-1 header suffix. A new single selection clears it.
            Return PendingStatus
        End Get
        Set(ByVal value As String)
            PendingStatus = value
        End Set
    End Property
    Friend Property IsFiltered() As Boolean
        Get
            Return IsCompact
        End Get
        Set(ByVal value As Boolean)
            ' Maps to IsCompact: while true, tab-1 hovering does not mark links read or lower the
            ' group's count.
            IsCompact = value
        End Set
    End Property
    ''' <summary>The title over the link list; the main form sets its image and text.</summary>
    Friend ReadOnly Property TitleLabel() As Label
        Get
            ' Created on first access and added to Pan_Link at that point, docked to the top with
            ' a fixed 18-pixel height. Later calls return the same label.
            If _titleLabel Is Nothing Then
                _titleLabel = New Label With {.Dock = DockStyle.Top, .Height = 18, .BackColor = Color.Transparent, .ImageAlign = ContentAlignment.MiddleLeft, .TextAlign = ContentAlignment.MiddleCenter}
                Pan_Link.Controls.Add(_titleLabel)
            End If
            Return _titleLabel
        End Get
    End Property
    Private _titleLabel As Label

#End Region
End Class
