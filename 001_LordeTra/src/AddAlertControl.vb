''' <summary>
''' A Windows Forms panel that creates or edits one web alert record in the parent form's Session2
''' lists. SetMainForm must be called before the save, cancel, test or visibility handlers run,
''' because all four reach the parent through mfrm_Parent. Callers set the mode fields through the
''' alias properties at the end, and these steer cmd_SaveIt_Click. _appendMode chooses between
''' editing the record named by lbl_Key and appending a new one, _isRefreshing skips the browser
''' preview and reloads alerts afterwards, and _restoreSelection keeps the ResumeBox topic
''' selection. Saving checks the input, writes the fields, sorts and saves the lists, refilters the
''' views and hides the panel; cancelling only hides it and re-enables the parent.
''' </summary>
Public NotInheritable Class AddAlertControl

    Private mfrm_Parent As LordeTra.frmMain
    ''' <summary>
    ''' Caption text drawn on Pan_AddAlert; Caption, Mode and kwrd all read and write this one
    ''' field.
    ''' </summary>
    Friend _pageText As String = String.Empty
    ''' <summary>
    ''' When True, the save remembers the ResumeBox topic selection by index and restores it
    ''' afterwards, then selects the first ResumeBox bookmark.
    ''' </summary>
    Friend _restoreSelection As Boolean = False
    ''' <summary>
    ''' When True, the save skips navigating ActiveView to the address and calls LoadAlerts once the
    ''' panel is hidden.
    ''' </summary>
    Friend _isRefreshing As Boolean = False
    ''' <summary>
    ''' False makes the save append a new record; True makes it overwrite the EntryList record whose
    ''' field 0 equals lbl_Key.Text.
    ''' </summary>
    Friend _appendMode As Boolean = False
    Friend _alertPrefix As String = StringTable.GetString(-1894297332)
    ''' <summary>
    ''' Cap on entries that carry a field 11 marker; the save refuses new active alerts once the
    ''' count reaches this value.
    ''' </summary>
    Friend _minimumMatches As Integer = 120
    ''' <summary>
    ''' Applied to num_Scan only in the constructor, so a later change through MinInterval leaves
    ''' the control's Minimum as it was.
    ''' </summary>
    Friend _minimumScanValue As Integer = 15

    Public Sub New()
        InitializeComponent()
        ' The warning text is built once here, so a later change to _alertPrefix reaches the cap
        ' message in the save but not this label.
        Me.lblWarning.Text = StringTable.GetString(-1894297338) & Me._alertPrefix & StringTable.GetString(-1894297252)
        Me.num_Scan.Value = Me._minimumScanValue
        Me.num_Scan.Minimum = Me._minimumScanValue
        ' The interval control is disabled, so the user cannot change it and the save stores
        ' whatever value it was last given in code.
        Me.num_Scan.Enabled = False
    End Sub

    Public Sub SetMainForm(ByVal frm_Parent As LordeTra.frmMain)
        mfrm_Parent = frm_Parent
    End Sub
    Private Sub Pan_AddAlert_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pan_AddAlert.Paint
        Try
            ' Paint errors are swallowed so that a drawing failure cannot stop the parent form
            ' from repainting.
            ColorPanel.DrawCaption(e, Me._pageText, Me.Width, 12)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmd_CancelIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_CancelIt.Click
        Try
            Me.Visible = False
        Catch ex As Exception
        Finally
            ' The Finally block re-enables the parent and both bookmark lists even if hiding
            ' throws, so the main window is never left locked.
            Me.mfrm_Parent.Browser.EnableMainUi()
            Application.DoEvents()
            Me.mfrm_Parent.ResumeBox.lvw_bookmarks.Enabled = True
            Me.mfrm_Parent.RedirectBox.lvw_bookmarks.Enabled = True
            Me.mfrm_Parent.RedirectBox.lvw_bookmarks.Invalidate()
            Me.mfrm_Parent.Cursor = Cursors.Arrow
        End Try
    End Sub
    Private Sub cmd_SaveIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_SaveIt.Click
        Dim nextPos As Integer
        Dim wa As String
        Dim actWindow As String
        Dim Value As String
        Dim AlertState As Boolean
        Dim alertCount As Integer
        Dim Newswire As Boolean
        Dim newsName As String
        Dim response As String
        Dim startFromBeginning As String
        Dim positionOfCategory As Integer
        Dim ordernumber As Integer
        Try
            ' The cap applies only when chk_Idle is unchecked, because only then does the save
            ' write the field 11 marker that the loop below counts.
            If Not Me.chk_Idle.Checked Then
                alertCount = 0
                AlertState = False
                ' Selects each EntryList record in turn and counts those with a non-empty field
                ' 11. For example, 120 such records against the default cap of 120 blocks the
                ' save.
                For nextPos = 0 To Me.mfrm_Parent.Session2.EntryList.GetCursor - 1
                    Me.mfrm_Parent.Session2.EntryList.SelectRecord(nextPos)
                    If Not Me.mfrm_Parent.Session2.EntryList.GetValue(11) = String.Empty Then
                        alertCount = alertCount + 1
                    End If
                Next
                If alertCount >= Me._minimumMatches Then
                    ' The post's Boolean result is not used; only LastResponse decides whether
                    ' both browsers are pointed at the built address.
                    Newswire = HttpPostClient.SubmitPostRequest(AppSettings.ResourceText99 & AppSettings.ResourceObject04, StringTable.GetString(-1894315931), String.Empty)
                    response = HttpPostClient.LastResponse
                    If response = StringTable.GetString(-1894297178) Then
                        newsName = AppSettings.ResourceText99 & AppSettings.ResourceObject13
                        Me.mfrm_Parent.RetryHost.SetCurrentUrl(newsName)
                        Me.mfrm_Parent.RetryHost.MainWebBrowser.Url = New Uri(newsName)
                        Me.mfrm_Parent.web_WebBrowser_Alert.SetCurrentUrl(newsName)
                        Me.mfrm_Parent.web_WebBrowser_Alert.MainWebBrowser.Url = New Uri(newsName)
                        Application.DoEvents()
                    End If
                    Me.mfrm_Parent.Archive.ShowMessageCore(StringTable.GetString(-1894290264), StringTable.GetString(-1894290289) & Me._alertPrefix & StringTable.GetString(-1894290200), MessageBar.MessageButtons.OK, -1, -1, True)
                    ' Exit Sub inside the Try still runs the Finally block below, which re-enables
                    ' the buttons and the parent; every early exit in this method relies on that.
                    Exit Sub
                End If
            End If
            ' Both buttons stay disabled while the save runs, so a second click or Enter press
            ' cannot start a second save.
            Me.cmd_SaveIt.Enabled = False
            Me.cmd_CancelIt.Enabled = False
            If Me.txt_Description.Text = String.Empty Then
                Me.mfrm_Parent.Archive.ShowMessageCore(StringTable.GetString(-1894290215), "Please enter a 'Description' for this alert.", MessageBar.MessageButtons.OK, -1, -1, True)
                Exit Sub
            End If
            If Me.txt_WebAddress.Text = String.Empty Then
                Me.mfrm_Parent.Archive.ShowMessageCore(StringTable.GetString(-1894290419), "Please enter a valid 'Web Address'.", MessageBar.MessageButtons.OK, -1, -1, True)
                Exit Sub
            End If
            Dim alrt_2 As Boolean = False
            wa = Me.txt_WebAddress.Text
            If wa.ToUpper.StartsWith(ChrW(72) & ChrW(84) & ChrW(84) & ChrW(80) & ChrW(58)) Or wa.ToUpper.StartsWith(ChrW(72) & ChrW(84) & ChrW(84) & ChrW(80) & ChrW(83) & ChrW(58)) Then
                alrt_2 = True
            End If
            If wa.ToUpper.StartsWith("WWW.") Then
                wa = "http://" & wa
                alrt_2 = True
            End If
            If Not alrt_2 Then
                Me.mfrm_Parent.Archive.ShowMessageCore(StringTable.GetString(-1894290044), "Please enter a valid 'Web Address'.", MessageBar.MessageButtons.OK, -1, -1, True)
                Exit Sub
            End If
            ' The save goes no further unless CheckPageForUpdate returns True for the normalised
            ' address.
            If Not Me.mfrm_Parent.BookmarkStore.CheckPageForUpdate(wa) Then
                Me.mfrm_Parent.Archive.ShowMessageCore(StringTable.GetString(-1894306723), "Web Address Not Found", MessageBar.MessageButtons.OK, -1, -1, True)
                Exit Sub
            End If
            Try
                If Not Me._isRefreshing Then
                    Me.mfrm_Parent.BookmarkStore.StopBrowserNavigation()
                    Me.mfrm_Parent.ActiveView.SetCurrentUrl(wa)
                    ' New Uri can throw on a malformed address. The Catch reports any such failure
                    ' as a timeout and exits before any record changes.
                    Me.mfrm_Parent.ActiveView.MainWebBrowser.Url = New Uri(wa)
                    Application.DoEvents()
                    ' The two DoEvents calls pump pending messages so the browser can begin the
                    ' navigation before the lists are changed.
                    Application.DoEvents()
                End If
            Catch ex As Exception
                Me.mfrm_Parent.Archive.ShowMessageCore(StringTable.GetString(-1894289960), "Web Page Request Timed Out", MessageBar.MessageButtons.OK, -1, -1, True)
                Exit Sub
            End Try
            actWindow = String.Empty
            ' The description (field 2) of the selected RedirectBox bookmark is kept so the same
            ' entry can be selected again after the lists are refiltered below.
            If Me.mfrm_Parent.RedirectBox.lvw_bookmarks.SelectedItems.Count > 0 Then
                actWindow = Me.mfrm_Parent.RedirectBox.lvw_bookmarks.SelectedItems(0).Text
                Me.mfrm_Parent.Session2.EntrySnapshot.Cursors.Find(actWindow)
                actWindow = Me.mfrm_Parent.Session2.EntrySnapshot.GetValue(2)
            End If
            ' Reads the topic by the combo's index from RedirectBox's list, so cbx_Topic must list
            ' its items in that same order. With no topic chosen the index is -1 and the lookup
            ' throws before a record is created.
            Dim topicId As String = Me.mfrm_Parent.RedirectBox.lvwTopic.Items(Me.cbx_Topic.SelectedIndex).Text
            If Not Me._appendMode Then
                'Create new record
                Me.mfrm_Parent.Session2.EntryList.Counters.AppendRowFromCurrent()
                ' A new row gets a fresh id in field 0 from NextItemId, and that id later links it
                ' to its EntryView row.
                Me.mfrm_Parent.Session2.EntryList.SetValue(0, Me.mfrm_Parent.Session2.NextItemId(Me.mfrm_Parent.Session2.EntryList))
            Else
                'Find the name of the web alert that is being processed
                For nextPos = 0 To Me.mfrm_Parent.Session2.EntryList.GetCursor - 1
                    Me.mfrm_Parent.Session2.EntryList.SelectRecord(nextPos)
                    ' The loop stops with the matching record selected, so the SetValue calls
                    ' below overwrite that record in place.
                    If Me.mfrm_Parent.Session2.EntryList.GetValue(0) = Me.lbl_Key.Text Then Exit For
                Next
            End If
            ' The index is read before the lists are saved and refiltered, because the refiltering
            ' can change what is selected in ResumeBox.
            Dim selIndex As Integer = -1
            If Me._restoreSelection Then
                If Me.mfrm_Parent.ResumeBox.lvwTopic.SelectedItems.Count > 0 Then
                    selIndex = Me.mfrm_Parent.ResumeBox.lvwTopic.SelectedItems(0).Index
                End If
            End If
            Me.mfrm_Parent.Cursor = Cursors.WaitCursor
            Me.mfrm_Parent.Session2.EntryList.SetValue(2, Me.txt_Description.Text)
            Me.mfrm_Parent.Session2.EntryList.SetValue(1, wa)
            ' Field 3 holds the name of the Alert member of CheckMode, written as text.
            Me.mfrm_Parent.Session2.EntryList.SetValue(3, AppSettings.CheckMode.Alert.ToString)
            Me.mfrm_Parent.Session2.EntryList.SetValue(5, Me.num_Scan.Value.ToString)
            ' Fields 7 and 10 hold the ChrW(178) marker when their box is checked and are empty
            ' otherwise.
            Me.mfrm_Parent.Session2.EntryList.SetValue(7, IIf(Me.chk_PopUp.Checked, ChrW(178), String.Empty))
            Me.mfrm_Parent.Session2.EntryList.SetValue(10, IIf(Me.chk_Newswire.Checked, ChrW(178), String.Empty))
            ' Field 11 is inverted: it gets the marker when chk_Idle is unchecked, and this is the
            ' field the cap loop counts.
            Me.mfrm_Parent.Session2.EntryList.SetValue(11, IIf(Me.chk_Idle.Checked, String.Empty, ChrW(178)))
            ' Field 14 is written only when pop-up is checked, so on an edit with pop-up cleared
            ' the stored value stays as it was.
            If Me.chk_PopUp.Checked Then
                Me.mfrm_Parent.Session2.EntryList.SetValue(14, IIf(Me.chk_AlwaysDisplay.Checked, ChrW(178), String.Empty))
            End If
            Me.mfrm_Parent.Session2.EntryList.SetValue(9, topicId)
            If Not Me._appendMode Then 'Create new website record
                Me.mfrm_Parent.Session2.EntryView.Counters.AppendRowFromCurrent()
                ' The EntryView row copies field 0 from the EntryList record, which ties the two
                ' rows together by id.
                Me.mfrm_Parent.Session2.EntryView.SetValue(0, Me.mfrm_Parent.Session2.EntryList.GetValue(0))
                ' Each new record adds one Initial state to each of RedirectBox's two state lists.
                Me.mfrm_Parent.RedirectBox.ItemStates.Add(AppSettings.ItemState.Initial)
                Me.mfrm_Parent.RedirectBox.ItemHistoryStates.Add(AppSettings.ItemState.Initial)
                Me.mfrm_Parent.Session2.EntryView.Buffers.QueueCurrentRow()
                Me.mfrm_Parent.Session2.EntryView.Buffers.FlushPendingItems()
            End If
            'Now Save the Website Record
            Me.mfrm_Parent.Session2.EntryView.Sorter.Reset()
            ' EntryView and EntryList go through the same four Sorter steps, both keyed on column
            ' 0 with the value 20.
            Me.mfrm_Parent.Session2.EntryView.Sorter.AddColumn(0, 20)
            Me.mfrm_Parent.Session2.EntryView.Sorter.ExportColumns()
            Me.mfrm_Parent.Session2.EntryView.Sorter.ApplyOrKeepOrder()
            'Now Save the Site Record
            Me.mfrm_Parent.Session2.EntryList.Sorter.Reset()
            Me.mfrm_Parent.Session2.EntryList.Sorter.AddColumn(0, 20)
            Me.mfrm_Parent.Session2.EntryList.Sorter.ExportColumns()
            Me.mfrm_Parent.Session2.EntryList.Sorter.ApplyOrKeepOrder()
            ' Only when the first result tab is open does the save refilter the entries by the
            ' selected ResumeBox topic, or by a default topic if none is selected.
            If Me.mfrm_Parent.ResultTabs.SelectedIndex = 0 Then
                startFromBeginning = StringTable.GetString(-1894297362)
                If Me.mfrm_Parent.ResumeBox.lvwTopic.SelectedItems.Count > 0 Then
                    startFromBeginning = Me.mfrm_Parent.ResumeBox.lvwTopic.SelectedItems(0).Text
                End If
                If Me.mfrm_Parent.ResumeBox.lvw_bookmarks.SelectedItems.Count > 0 Then
                    Value = Me.mfrm_Parent.ResumeBox.lvw_bookmarks.SelectedItems(0).Text
                    Me.mfrm_Parent.Session2.ItemList.Cursors.Find(Value)
                    positionOfCategory = Me.mfrm_Parent.Session2.ItemList.GetRecordIndex()
                    Me.mfrm_Parent.Session2.ItemList.SelectRecord(positionOfCategory)
                    ' The ResumeBox bookmark that is found gets "z" in field 8 of ItemList before
                    ' both list files are saved.
                    Me.mfrm_Parent.Session2.ItemList.SetValue(8, "z")
                End If
                Me.mfrm_Parent.Session2.FilterEntriesByTopic(startFromBeginning)
            End If
            ' Item and topic lists are saved before the entry lists, and both saves happen before
            ' the views are refiltered.
            Me.mfrm_Parent.Session2.SaveItemAndTopicLists()
            Me.mfrm_Parent.Session2.SaveEntryLists()
            ordernumber = 0
            If Me.mfrm_Parent.RedirectBox.lvwTopic.SelectedItems.Count > 0 Then
                ' The selected text must parse as an integer. Otherwise CInt throws, and the save
                ' ends with the error shown, the lists rebuilt but nothing reselected.
                ordernumber = CInt(Me.mfrm_Parent.RedirectBox.lvwTopic.SelectedItems(0).Text)
            End If

            ' With no topic selected in RedirectBox the filter receives "0".
            Me.mfrm_Parent.Session2.FilterEntriesByName(CStr(ordernumber))
            If Me.mfrm_Parent.Session2.EntrySnapshot.GetRecordIndex() > -1 Then
                'Find the newly added component
                For nextPos = 0 To Me.mfrm_Parent.RedirectBox.lvw_bookmarks.Items.Count - 1
                    ' Each visible bookmark is looked up in turn until one has the same field 2 as
                    ' the entry remembered earlier, and that one is selected and scrolled into
                    ' view.
                    Me.mfrm_Parent.Session2.EntrySnapshot.Cursors.Find(Me.mfrm_Parent.RedirectBox.lvw_bookmarks.Items(nextPos).Text)
                    If Me.mfrm_Parent.Session2.EntrySnapshot.GetValue(2) = actWindow Then
                        Me.mfrm_Parent.RedirectBox.lvw_bookmarks.Items(nextPos).Selected = True
                        Me.mfrm_Parent.RedirectBox.lvw_bookmarks.Items(nextPos).EnsureVisible()
                        Exit For
                    End If
                Next
            End If
            If Me._restoreSelection Then
                If selIndex > -1 Then
                    ' The saved index is applied to the refiltered topic list, so it selects
                    ' whichever topic now sits at that position.
                    Me.mfrm_Parent.ResumeBox.lvwTopic.Items(selIndex).Selected = True
                End If
                If Me.mfrm_Parent.ResumeBox.lvw_bookmarks.Items.Count > 0 Then
                    Me.mfrm_Parent.ResumeBox.lvw_bookmarks.Items(0).Selected = True
                End If
            End If
            Me.Visible = False
            Me.mfrm_Parent.Browser.EnableMainUi()
            If Me._isRefreshing Then
                ' LoadAlerts runs only after the panel is hidden and the main UI is re-enabled.
                Me.mfrm_Parent.GetSessionState.LoadAlerts()
            End If
            Exit Sub
        Catch ex As Exception
            ' Any exception after the checks, for example from the topic lookup or CInt, is shown
            ' here with its message, and the Finally block still restores the UI.
            Me.mfrm_Parent.Archive.ShowMessageCore(Application.ProductName, ex.Message, MessageBar.MessageButtons.OK, -1, -1, True)
        Finally
            Me.mfrm_Parent.Browser.EnableMainUi()
            Me.mfrm_Parent.ResumeBox.lvw_bookmarks.Enabled = True
            Me.mfrm_Parent.RedirectBox.lvw_bookmarks.Enabled = True
            Me.cmd_SaveIt.Enabled = True
            Me.cmd_CancelIt.Enabled = True
            Me.mfrm_Parent.Cursor = Cursors.Arrow
            Application.DoEvents()
        End Try
    End Sub
    Private Sub frmAddAlert_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Try
            If Me.Visible Then
                ' While the panel is visible, Enter and Escape on the parent form trigger the save
                ' and cancel buttons.
                Me.mfrm_Parent.CancelButton = Me.cmd_CancelIt.cmd_UserControl
                Me.mfrm_Parent.AcceptButton = Me.cmd_SaveIt.cmd_UserControl
                Me.txt_Description.Focus()
                ' The interval is reset to 15 each time the panel appears, so a caller editing an
                ' alert has to set num_Scan after showing the panel for the value to stick.
                Me.num_Scan.Value = 15
            End If
            ' The size is recalculated on every visibility change, whether the panel is shown or
            ' hidden.
            Me.Width = Me.ctl_Sep_Top_Top.Width + 10
            Me.Height = Me.cmd_SaveIt.Top + cmd_SaveIt.Height + 28
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmd_TestURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_TestURL.Click
        Try
            If Not Me.txt_WebAddress.Text = String.Empty Then
                Dim wa As String
                Dim alrt_1 As Boolean = False
                wa = Me.txt_WebAddress.Text
                If wa.ToUpper.StartsWith(ChrW(72) & ChrW(84) & ChrW(84) & ChrW(80) & ChrW(58)) Or wa.ToUpper.StartsWith(ChrW(72) & ChrW(84) & ChrW(84) & ChrW(80) & ChrW(83) & ChrW(58)) Then
                    alrt_1 = True
                End If
                If wa.ToUpper.StartsWith("WWW.") Then
                    wa = "http://" & wa
                    alrt_1 = True
                End If
                If Not alrt_1 Then
                    Me.mfrm_Parent.Archive.ShowMessageCore(StringTable.GetString(-1894290044), "Please enter a valid 'Web Address'.", MessageBar.MessageButtons.OK, -1, -1, True)
                    Exit Sub
                End If
                Me.mfrm_Parent.ActiveView.SetCurrentUrl(wa)
                ' Errors here, such as a malformed Uri, are swallowed, so a failed test leaves the
                ' browser where it was without a message.
                Me.mfrm_Parent.ActiveView.MainWebBrowser.Url = New Uri(wa)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub chk_PopUp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_PopUp.CheckedChanged
        Try
            If Me.chk_PopUp.Checked Then
                Me.chk_AlwaysDisplay.Visible = True
                Me.chk_AlwaysDisplay.Enabled = True
            Else
                ' Hiding the box leaves its check state unchanged; the save ignores that state
                ' because it writes field 14 only when pop-up is checked.
                Me.chk_AlwaysDisplay.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub
#Region "Other Names"

    ' The alert list, the bookmark browser and the toolbars fill this editor through these names;
    ' each is a control of the designer file or a field declared above. cmb and cma are the
    ' 120-alert cap, which stays in force.

    Friend ReadOnly Property TopicCombo() As ComboBox
        Get
            ' TopicCombo, SiteCombo and Cmb_WebTopics all return the same combo, cbx_Topic.
            Return cbx_Topic
        End Get
    End Property

    Friend ReadOnly Property SiteCombo() As ComboBox
        Get
            Return cbx_Topic
        End Get
    End Property

    Friend ReadOnly Property Cmb_WebTopics() As ComboBox
        Get
            Return cbx_Topic
        End Get
    End Property

    Friend ReadOnly Property UrlBox() As TextBox
        Get
            ' UrlBox and aletNe_Alert_URL both return txt_WebAddress.
            Return txt_WebAddress
        End Get
    End Property

    Friend ReadOnly Property NameBox() As TextBox
        Get
            ' NameBox, TitleBox, DescriptionBox and aletNe_Alert_title all return txt_Description,
            ' whose text is saved as field 2.
            Return txt_Description
        End Get
    End Property

    Friend ReadOnly Property TitleBox() As TextBox
        Get
            Return txt_Description
        End Get
    End Property

    Friend ReadOnly Property DescriptionBox() As TextBox
        Get
            Return txt_Description
        End Get
    End Property

    Friend ReadOnly Property IdBox() As Label
        Get
            ' The label's text is the key that the save in append mode matches against field 0.
            Return lbl_Key
        End Get
    End Property

    Friend ReadOnly Property IntervalUpDown() As NumericUpDown
        Get
            ' The returned control is disabled, so callers set its value in code, after the panel
            ' is shown because showing it resets the value to 15.
            Return num_Scan
        End Get
    End Property

    Friend ReadOnly Property ActiveCheck() As CheckBox
        Get
            ' Checked means the alert is stored without the field 11 marker and is not counted
            ' against the cap.
            Return chk_Idle
        End Get
    End Property

    Friend ReadOnly Property NotifyCheck() As CheckBox
        Get
            Return chk_Newswire
        End Get
    End Property

    Friend ReadOnly Property SoundCheck() As CheckBox
        Get
            Return chk_PopUp
        End Get
    End Property

    Friend ReadOnly Property RepeatCheck() As CheckBox
        Get
            Return chk_AlwaysDisplay
        End Get
    End Property

    Friend Property IsEditing() As Boolean
        Get
            ' IsEditing and SaveEnabled are both backed by _appendMode.
            Return _appendMode
        End Get
        Set(ByVal value As Boolean)
            _appendMode = value
        End Set
    End Property
    Friend Property IsTransfer() As Boolean
        Get
            ' IsTransfer, IsClosing and SaveSearchEnabled all read and write _restoreSelection.
            Return _restoreSelection
        End Get
        Set(ByVal value As Boolean)
            _restoreSelection = value
        End Set
    End Property
    Friend Property Caption() As String
        Get
            ' Setting the caption does not invalidate the panel; the new text appears at the next
            ' paint of Pan_AddAlert.
            Return _pageText
        End Get
        Set(ByVal value As String)
            _pageText = value
        End Set
    End Property
    Friend Property Mode() As String
        Get
            Return _pageText
        End Get
        Set(ByVal value As String)
            _pageText = value
        End Set
    End Property
    Friend Property cmb() As Integer
        Get
            ' cmb and cma both back the same cap field; a new value takes effect at the next save.
            Return _minimumMatches
        End Get
        Set(ByVal value As Integer)
            _minimumMatches = value
        End Set
    End Property
    Friend Property cma() As Integer
        Get
            Return _minimumMatches
        End Get
        Set(ByVal value As Integer)
            _minimumMatches = value
        End Set
    End Property
    Friend Property MinInterval() As Integer
        Get
            ' Changing this after construction does not alter num_Scan.Minimum, which the
            ' constructor has already set.
            Return _minimumScanValue
        End Get
        Set(ByVal value As Integer)
            _minimumScanValue = value
        End Set
    End Property
    Friend ReadOnly Property aletNe_Alert_title() As TextBox
        Get
            Return txt_Description
        End Get
    End Property

    Friend ReadOnly Property aletNe_Alert_URL() As TextBox
        Get
            Return txt_WebAddress
        End Get
    End Property

    Friend ReadOnly Property cmd_close_() As HoverButtonControl
        Get
            ' Despite its name, this returns the save button, not a close button.
            Return cmd_SaveIt
        End Get
    End Property


    ' The alert list and the toolbar open this editor with its mode flags and check boxes
    ' under their own names: opened from the alert list (IsShown, and IsDirty cleared by the
    ' bookmark menus), not a transfer (IsClosing), and a new alert clears all three modes.

    Friend Property IsShown() As Boolean
        Get
            ' IsShown, IsDirty and DeleteEnabled all read and write _isRefreshing.
            Return _isRefreshing
        End Get
        Set(ByVal value As Boolean)
            _isRefreshing = value
        End Set
    End Property
    Friend Property IsDirty() As Boolean
        Get
            Return _isRefreshing
        End Get
        Set(ByVal value As Boolean)
            _isRefreshing = value
        End Set
    End Property
    Friend Property IsClosing() As Boolean
        Get
            Return _restoreSelection
        End Get
        Set(ByVal value As Boolean)
            _restoreSelection = value
        End Set
    End Property
    Friend Property SaveEnabled() As Boolean
        Get
            Return _appendMode
        End Get
        Set(ByVal value As Boolean)
            _appendMode = value
        End Set
    End Property
    Friend Property SaveSearchEnabled() As Boolean
        Get
            Return _restoreSelection
        End Get
        Set(ByVal value As Boolean)
            _restoreSelection = value
        End Set
    End Property
    Friend Property DeleteEnabled() As Boolean
        Get
            Return _isRefreshing
        End Get
        Set(ByVal value As Boolean)
            _isRefreshing = value
        End Set
    End Property
    Friend Property kwrd() As String
        Get
            Return _pageText
        End Get
        Set(ByVal value As String)
            _pageText = value
        End Set
    End Property
    ''' <summary>Pop-up (field 7): the bookmark menus show a stored schedule with it.</summary>
    Friend ReadOnly Property ScheduleCheck() As CheckBox
        Get
            ' ScheduleCheck, RB_Alert and SoundCheck return the same pop-up box.
            Return chk_PopUp
        End Get
    End Property
    Friend ReadOnly Property RB_Alert() As CheckBox
        Get
            Return chk_PopUp
        End Get
    End Property
    Friend ReadOnly Property RB_History() As CheckBox
        Get
            ' RB_History and NotifyCheck both return chk_Newswire, which writes field 10.
            Return chk_Newswire
        End Get
    End Property
    Friend ReadOnly Property paling_Balik() As CheckBox
        Get
            ' paling_Balik and RepeatCheck both return chk_AlwaysDisplay, which is saved only
            ' while pop-up is checked.
            Return chk_AlwaysDisplay
        End Get
    End Property

#End Region
End Class
