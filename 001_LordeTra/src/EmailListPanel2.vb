Public NotInheritable Class EmailListPanel2
    Private m_rpt As LordeTra.frmMain
    Friend _hoveredItem As System.Windows.Forms.ListViewItem = Nothing
    Friend _lastMouseEvent As System.Windows.Forms.MouseEventArgs = Nothing
    Friend _isLoading As Boolean = False
    Friend _isRefreshing As Boolean = False
    Friend _itemStates As System.Collections.ArrayList
    Friend _pendingSelections As System.Collections.ArrayList
    Friend _suppressEvents As Boolean = False
    Private bool_Block_Get_Selected As Boolean = False
    Private arr_Clicked_Items As System.Collections.ArrayList
    Private bool_InMouseMove As Boolean = False
    Friend _hoverPending As Boolean = False
    Friend _isSelectingRange As Boolean = False
    Friend _isHoverSelecting As Boolean = False
    Friend _lastHoverTicks As Long = 0
    Friend _selectedIndexTexts As System.Collections.Hashtable
    Private selection_change_perf_timer As System.DateTime = Now
    Friend _pendingIndex As Integer = -1
    Friend _lastIndex As Integer = -1
    Friend _isDirty As Boolean = False
    Friend _currentItemText As String

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()

        ' Turn on double buffering
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        DoubleBuffered = True
        UpdateStyles()
        Me.BackColor = Color.Transparent
        Me.EmailListView.OwnerDraw = True
        _selectedIndexTexts = New System.Collections.Hashtable
    End Sub

    Public Sub BindMainForm(ByVal m_rpt As LordeTra.frmMain)
        Me.m_rpt = m_rpt
        Me.m_rpt.ProxyHost.DocumentBrowser.DocumentText = " (No URL)"
    End Sub

    Friend Sub OnHoverMenuChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailListView.Click
        Try

            If HoverMenuItem.Checked = True Then
                If _isHoverSelecting = True And EmailListView.SelectedItems.Count <= 1 Then
                    _isHoverSelecting = False
                    MainWindowHelper.ApplyButtonImage(m_rpt.DepthLimit.SelectButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                    MainWindowHelper.ApplyButtonImage(m_rpt.DepthLimit.SelectButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                    MainWindowHelper.ApplyButtonImage(m_rpt.DepthLimit.SelectButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                Else
                    If HoverMenuItem.Checked = True Then
                        _isHoverSelecting = True
                        MainWindowHelper.ApplyButtonImage(m_rpt.DepthLimit.SelectButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText08)
                        MainWindowHelper.ApplyButtonImage(m_rpt.DepthLimit.SelectButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText08)
                        MainWindowHelper.ApplyButtonImage(m_rpt.DepthLimit.SelectButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText08)
                    End If
                End If
            End If
        Catch

        End Try
    End Sub

    Private Sub EmailListView_DrawSubItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles EmailListView.DrawSubItem
        Dim lg As Drawing2D.LinearGradientBrush = Nothing
        Dim b_isSubject As Boolean
        Dim r As Rectangle
        Try
            Dim columnOffset As Integer = 4
            If _suppressEvents = True Then Exit Sub
            If m_rpt.WebCache.IsLoadingNow = True Then Exit Sub

            If _itemStates Is Nothing Then Exit Sub
            If _itemStates.Count = 0 Then Exit Sub

            If EmailListView Is Nothing Then Exit Sub

            If _itemStates(e.ItemIndex) = AppSettings.ItemState.Selected Then
                lg = New Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, Drawing2D.LinearGradientMode.Vertical)
                Try
                    e.Graphics.FillRectangle(lg, e.Bounds)
                Catch ex As Exception

                Finally
                    lg.Dispose()
                    lg = Nothing
                End Try
            ElseIf _itemStates(e.ItemIndex) = AppSettings.ItemState.SelectedNoHover Then
                If m_rpt.FilePanelState.NoHeadingMenuItem.Checked = True Then
                    lg = New Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, Drawing2D.LinearGradientMode.Vertical)
                Else
                    lg = New Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, Drawing2D.LinearGradientMode.Vertical)
                End If
                Try
                    e.Graphics.FillRectangle(lg, e.Bounds)
                Catch ex As Exception

                Finally
                    lg.Dispose()
                    lg = Nothing
                End Try
            Else
                If e.Item.GetBounds(ItemBoundsPortion.Entire).Y > 0 Then
                    lg = New Drawing2D.LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, Drawing2D.LinearGradientMode.Vertical)
                    Try
                        e.Graphics.FillRectangle(lg, e.Bounds)
                    Catch ex As Exception

                    Finally
                        lg.Dispose()
                        lg = Nothing
                    End Try
                End If
            End If

            b_isSubject = True

            r = e.Bounds
            r.X = r.X + columnOffset
            If b_isSubject = True Then
                If e.ColumnIndex = 0 Then
                    Dim subjectStr As String
                    subjectStr = e.Item.SubItems(4).Text
                    If m_rpt.Session2.EmailCore.Index.Locate(subjectStr) = True Then
                        subjectStr = m_rpt.Session2.EmailCore.GetColumn(4) + ": "
                        subjectStr = subjectStr + m_rpt.Session2.EmailCore.GetColumn(2) + " "
                        subjectStr = subjectStr + m_rpt.Session2.EmailCore.GetColumn(5)
                        If m_rpt.Session2.EmailCore.GetColumn(8) = String.Empty Then
                            Dim font_bold_new As Font = New Font(e.Item.Font.FontFamily, 8, FontStyle.Bold)
                            Try
                                e.Graphics.DrawString(subjectStr, font_bold_new, Brushes.Black, r)
                            Catch theE As Exception

                            Finally
                                font_bold_new.Dispose()
                                font_bold_new = Nothing
                            End Try

                        Else
                            e.Graphics.DrawString(subjectStr, e.Item.Font, Brushes.Black, r)
                        End If
                    Else
                        e.Graphics.DrawString(" (No URL)", e.Item.Font, Brushes.Black, r)
                    End If

                End If
            End If

        Catch theE As Exception

        End Try
    End Sub

    Private Sub EmailListView_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailListView.LostFocus
        Try

            arr_Clicked_Items = New ArrayList
            _isHoverSelecting = False
            If HoverMenuItem.Checked = True Then
                MainWindowHelper.ApplyButtonImage(m_rpt.ImageScannerValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                MainWindowHelper.ApplyButtonImage(m_rpt.PageScannerValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                MainWindowHelper.ApplyButtonImage(m_rpt.LinkScannerValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EmailListView_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmailListView.MouseEnter
        Try
            m_rpt.Browser.HideTwoPanels()
            If m_rpt.IsConnected Then Exit Sub
            m_rpt.Browser.RemoveMessageFilter()
            Dim ls As System.Windows.Forms.ListView = CType(sender, ListView)
            m_rpt.Browser.InstallMessageFilter(ls.Handle)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub EmailListView_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmailListView.MouseLeave
        Try

            If m_rpt.IsConnected Then Exit Sub
            m_rpt.ScanState.FadeNow()
            m_rpt.Browser.RemoveMessageFilter()

        Catch ex As Exception
        End Try
    End Sub

    Friend Sub ProcessHover(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim lit As System.Windows.Forms.ListViewItem
        Try
            If _isSelectingRange Or m_rpt.IsEnabled Or m_rpt.IsPaused Or _hoverPending Then Exit Sub
            If bool_Block_Get_Selected Then Exit Sub
            If m_rpt.IsChecked Then Exit Sub

            If _itemStates.Count = 0 Then Exit Sub
            _hoverPending = False
            If Not _lastMouseEvent Is Nothing Then
                If (_lastMouseEvent.X = e.X And _lastMouseEvent.Y = e.Y) Then

                Else
                    Dim ss_X As Integer
                    Dim ss_Y As Integer
                    ss_X = Math.Abs(_lastMouseEvent.X - e.X)
                    ss_Y = Math.Abs(_lastMouseEvent.Y - e.Y)
                    If ss_X > 1 Or ss_Y > 1 Then
                        _lastMouseEvent = e
                        Exit Sub
                    End If
                    lit = Nothing
                    Try
                        If m_rpt.IsSorted = False Then lit = EmailListView.GetItemAt(e.X, e.Y)
                    Catch theE As Exception
                        Exit Sub
                    End Try
                    If Not lit Is Nothing Then
                        If Not Me._hoveredItem Is Nothing Then
                            If lit.Bounds = Me._hoveredItem.Bounds Then
                                'Same item as before, nothing to do.
                                Exit Sub
                            End If
                        End If
                        If HoverMenuItem.Checked And Not Me._isHoverSelecting Then
                            If Now.Ticks < Me._lastHoverTicks + (10000 * m_rpt.DownloadQueueValue.RedirectWaitTime.Value) Then Exit Sub
                            If Not Me._pendingSelections Is Nothing Then
                                If lit.Selected = False Then
                                    Me._pendingSelections.Add(lit.Index)
                                End If
                                For inta = 0 To Me._pendingSelections.Count - 1
                                    Dim this_index As Integer = Me._pendingSelections(inta)
                                    If Me._itemStates.Count > 0 And this_index > -1 And this_index < Me._itemStates.Count Then
                                        If _itemStates(this_index) <> AppSettings.ItemState.WasSelected Then
                                            _itemStates(this_index) = AppSettings.ItemState.WasSelected
                                            Dim invalidated_lit As System.Windows.Forms.ListViewItem = Nothing
                                            If this_index < Me.EmailListView.Items.Count Then
                                                invalidated_lit = Me.EmailListView.Items(this_index)
                                            ElseIf Me.EmailListView.Items.Count > 0 Then
                                                invalidated_lit = Me.EmailListView.Items(0)
                                            End If
                                            Me.EmailListView.Invalidate(invalidated_lit.GetBounds(ItemBoundsPortion.Entire), False)
                                        End If
                                    End If

                                Next
                                If Me._pendingSelections.Count > 10 Then
                                    Me._pendingSelections.RemoveRange(0, 3)
                                End If
                            Else
                                Me._pendingSelections = New System.Collections.ArrayList
                                If lit.Selected = False Then
                                    Me._pendingSelections.Add(lit.Index)
                                End If
                            End If
                        End If

                        If HoverMenuItem.Checked = False Or Me._isHoverSelecting = True Then
                            If arr_Clicked_Items Is Nothing Then
                                arr_Clicked_Items = New ArrayList
                            Else
                                If Not Me._hoveredItem Is Nothing Then
                                    arr_Clicked_Items.Sort()
                                    If arr_Clicked_Items.BinarySearch(Me._hoveredItem.Text) >= 0 Then
                                        If lit.Selected = False Then
                                            _itemStates(lit.Index) = AppSettings.ItemState.WasSelected
                                            EmailListView.Invalidate(lit.GetBounds(ItemBoundsPortion.Entire), False)
                                        End If
                                    Else
                                        If lit.Selected = False Then
                                            _itemStates(lit.Index) = AppSettings.ItemState.WasSelected
                                            EmailListView.Invalidate(Me._hoveredItem.GetBounds(ItemBoundsPortion.Entire), False)
                                            _itemStates(lit.Index) = AppSettings.ItemState.SelectedNoHover
                                            EmailListView.Invalidate(lit.GetBounds(ItemBoundsPortion.Entire), False)

                                        End If
                                        If Me._hoveredItem Is Nothing = False AndAlso Me._hoveredItem.Selected = False And Me._hoveredItem.Index >= 0 Then
                                            Me._itemStates(Me._hoveredItem.Index) = AppSettings.ItemState.Initial
                                            EmailListView.Invalidate(Me._hoveredItem.GetBounds(ItemBoundsPortion.Entire), False)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            Me._isSelectingRange = True
                            Me.ClearSelectionMarks()
                            Me._isSelectingRange = False
                            If Not Me._isHoverSelecting Then
                                Application.DoEvents()
                                lit.Selected = True
                            End If
                            Me._lastHoverTicks = Now.Ticks
                        End If

                        Me._hoveredItem = lit
                    End If
                End If
            End If
            Me._lastMouseEvent = e
        Catch

        End Try
    End Sub
    Private Sub EmailListView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles EmailListView.MouseMove
        Try
            If m_rpt.IsConnected Then Exit Sub
            If m_rpt.IsChecked Then Exit Sub
            If Not bool_InMouseMove Then
                bool_InMouseMove = True
                ProcessHover(e)
                bool_InMouseMove = False
            End If
        Catch
        End Try
    End Sub

    Friend Sub HandleItemSelection(ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        Dim bool_ChangeNow As Boolean
        Try
            If EmailListView.Items.Count = 0 Then Exit Sub
            If _suppressEvents = True Then Exit Sub
            If m_rpt.WebCache.IsLoadingNow = True Then Exit Sub
            bool_Block_Get_Selected = True
            If e.Item.Selected = False Then
                If Me._selectedIndexTexts.Contains(e.ItemIndex) Then
                    Me._selectedIndexTexts.Remove(e.ItemIndex)
                End If

                If _itemStates.Count > e.ItemIndex Then
                    _itemStates(e.ItemIndex) = AppSettings.ItemState.Initial
                    Me.EmailListView.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                    Application.DoEvents()
                    bool_ChangeNow = False
                    If (m_rpt.IsModified Or m_rpt.IsEnabled) And Me.EmailListView.SelectedItems.Count > 0 And Me.EmailListView.SelectedItems.Count < 50 Then
                        bool_ChangeNow = True
                    End If
                    If Now.Ticks - Me.selection_change_perf_timer.Ticks < 16640380 AndAlso Me.EmailListView.SelectedItems.Count > 1 Then
                        bool_ChangeNow = False
                    End If
                    Me.selection_change_perf_timer = Now
                    If bool_ChangeNow Then
                        m_rpt.Session2.EmailCore.Index.Locate(e.Item.Text)
                    End If
                End If
            Else
                If Me._selectedIndexTexts.Contains(e.ItemIndex) = False Then
                    Try
                        Me._selectedIndexTexts.Add(e.ItemIndex, e.Item.Text)
                    Catch ex As Exception
                        Exit Sub
                    End Try
                End If
                bool_ChangeNow = True
                If Now.Ticks - Me.selection_change_perf_timer.Ticks < 16640380 AndAlso Me.EmailListView.SelectedItems.Count > 1 Then
                    bool_ChangeNow = False
                End If
                Me.selection_change_perf_timer = Now
                If bool_ChangeNow Then
                    If e.ItemIndex >= 0 And e.ItemIndex < _itemStates.Count Then
                        _itemStates(e.ItemIndex) = AppSettings.ItemState.Selected
                        Me.EmailListView.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                        Application.DoEvents()
                    End If
                    If m_rpt.HeaderList.FreshStartLoaded Then
                        m_rpt.HeaderList.FreshStartLoaded = False
                        m_rpt.ProxyHost.DocumentBrowser.Document.DomDocument.body.innerHTML = m_rpt.Session2.EmailCore.GetColumn(6)
                        m_rpt.ProxyHost.DocumentBrowser.DocumentText = " (No URL)"
                        Application.DoEvents()
                    End If
                    m_rpt.Session2.EmailCore.Index.Locate(e.Item.SubItems(4).Text)

                    m_rpt.ProxyHost.RecordsSetup = True
                    m_rpt.BookmarkStore.LoadEmail()
                    m_rpt.WebCache.UpdateDisplay()
                    m_rpt.ProxyHost.DocumentBrowser.Invalidate()
                    m_rpt.ProxyHost.DocumentBrowser.Document.DomDocument.body.innerHTML = m_rpt.Session2.EmailCore.GetColumn(6)
                    Me._currentItemText = m_rpt.Session2.EmailCore.GetColumn(6)
                    m_rpt.Session2.EmailCore.SetColumn(8, "")

                    m_rpt.HeaderList.AttachmentIndex = -1
                    m_rpt.HeaderList.AttachmentsLoaded = False
                    m_rpt.HeaderList.AttachmentList.Items.Clear()
                    Application.DoEvents()
                    m_rpt.WebCache.CheckImages(m_rpt.Session2.EmailCore.GetColumn(6), m_rpt.Session2.EmailCore.GetColumn(2))
                    m_rpt.StatusLabel.Text = "Showing message " & Me.EmailListView.SelectedItems(0).Index.ToString & " of " & Me.EmailListView.Items.Count.ToString
                Else
                    If e.ItemIndex >= 0 And e.ItemIndex < _itemStates.Count Then
                        _itemStates(e.ItemIndex) = AppSettings.ItemState.Selected
                        Me.EmailListView.Invalidate(e.Item.GetBounds(ItemBoundsPortion.Entire), False)
                        Application.DoEvents()
                    End If
                End If
            End If
            m_rpt.Browser.UpdateItemCountLabel()
            Me.bool_Block_Get_Selected = False

            If m_rpt.IsModified = True And e.IsSelected = True Then
                If Me.EmailListView.SelectedItems.Count = 0 Then
                    e.Item.Selected = True
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub OnItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles EmailListView.ItemSelectionChanged
        Try

            HandleItemSelection(e)

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub ClearSelectionMarks()
        Try
            If Not Me.EmailListView.Items Is Nothing Then
                Me.EmailListView.SelectedItems.Clear()
            End If

            For inta = 0 To Me.EmailListView.Items.Count - 1
                If Not _itemStates Is Nothing Then
                    If _itemStates.Count > 0 Then
                        If inta < _itemStates.Count Then
                            _itemStates(inta) = AppSettings.ItemState.WasSelected
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub


    Friend Sub OnHoverMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoverMenuItem.Click
        Try
            _isHoverSelecting = False
            If HoverMenuItem.Checked = True Then
                MainWindowHelper.ApplyButtonImage(m_rpt.DepthLimit.SelectButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            Else
                MainWindowHelper.ApplyButtonImage(m_rpt.DepthLimit.SelectButton, ImageResources.GetBitmapResource104(), AppSettings.ResourceText04)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub UnreadMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnreadMenuItem.Click
        Try
            m_rpt.Session2.ReadTracker.CurrentItem.SetRead(False)
            If UnreadMenuItem.Checked Then
                UnreadMenuItem.Checked = False
            Else
                UnreadMenuItem.Checked = True
            End If
            m_rpt.Session2.RefreshImages(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MarkAsReadMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MarkAsReadMenuItem.Click
        Try
            If m_rpt.Archive.ShowMessageCore("All open emails will be removed from the database.", "Are you sure?", MessageBar.MessageButtons.YesNo, -1, -1, True) = MsgBoxResult.Yes Then
                For inti As Integer = 0 To m_rpt.Session2.EmailCore.GetTotal - 1
                    m_rpt.Session2.EmailCore.MoveTo(inti)
                    m_rpt.Session2.EmailCore.SetColumn(8, "")
                Next
            End If
            m_rpt.Session2.ReadTracker.CurrentItem.SetRead(False)
            m_rpt.Session2.RefreshImages(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EmailContextMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles EmailContextMenu.Opening
    End Sub

#Region "Other Names"

    ' The mail table, the options file and the list loader reach this panel's list, menu items
    ' and state under these names. ItemHistoryStates is a second per-row state list the loader fills
    ' beside ItemStates.

    Friend Function SelectedListView() As ListView
        Return EmailListView
    End Function
    Friend Property SuppressEvents() As Boolean
        Get
            Return _suppressEvents
        End Get
        Set(ByVal value As Boolean)
            _suppressEvents = value
        End Set
    End Property
    Friend Property ItemStates() As System.Collections.ArrayList
        Get
            Return _itemStates
        End Get
        Set(ByVal value As System.Collections.ArrayList)
            _itemStates = value
        End Set
    End Property
    Friend ItemHistoryStates As System.Collections.ArrayList
    Friend Property SelectedIndexTexts() As System.Collections.Hashtable
        Get
            Return _selectedIndexTexts
        End Get
        Set(ByVal value As System.Collections.Hashtable)
            _selectedIndexTexts = value
        End Set
    End Property
    ''' <summary>The saved selected row, restored by the list loader.</summary>
    Friend Property PendingIndex() As Integer
        Get
            Return _pendingIndex
        End Get
        Set(ByVal value As Integer)
            _pendingIndex = value
        End Set
    End Property
    ''' <summary>The saved top row, restored by the list loader.</summary>
    Friend Property LastIndex() As Integer
        Get
            Return _lastIndex
        End Get
        Set(ByVal value As Integer)
            _lastIndex = value
        End Set
    End Property

#End Region
End Class
