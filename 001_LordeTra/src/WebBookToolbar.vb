''' <summary>
''' Toolbar user control that turns its button clicks into actions on the main form handed over
''' through SetMainForm. GetBookmarkButton and GetTopicsButton move an editor panel onto whichever
''' result tab ResultTabs shows, clear its fields and bring it up. The topic and alert editors fill
''' their lists by walking a session table's cursor and then restoring its position. GetUpdateButton
''' asks for confirmation, locks three panels while ResumeBox.addurls runs and unlocks them in a
''' Finally block. Every event handler catches and discards exceptions, so a failure leaves the form
''' wherever that handler stopped.
''' </summary>
Public NotInheritable Class WebBookToolbar

    Friend _mainForm As LordeTra.frmMain
    ''' <summary>
    ''' Turns on double buffering, and UpdateStyles applies that style change at once; a transparent
    ''' back colour and the custom renderer give the strip its look.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
            Me.DoubleBuffered = True
            Me.UpdateStyles()
            Me.BackColor = Color.Transparent
            Me.GetBookToolStrip.Renderer = New CustomToolStripRenderer
        Catch ex As Exception

        End Try
    End Sub
#Region "Menu - dialog boxes"

    ''' <summary>
    ''' Must run before any click, since every handler dereferences _mainForm; if it has not run,
    ''' the NullReferenceException is swallowed and the click does nothing.
    ''' </summary>
    Public Sub SetMainForm(ByVal frm As LordeTra.frmMain)
        _mainForm = frm
    End Sub

    Private Sub Groupbox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            Dim gr As Graphics = e.Graphics
            PaintHelper.DrawStringH(gr, CType(Me, UserControl))
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Flips the hover item's check state first, so OnHoverMenuClick sees the new value.
    ''' </summary>
    Private Sub GroupBox_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            _mainForm.ThreadCounter.HoverMenuItem.Checked = Not _mainForm.ThreadCounter.HoverMenuItem.Checked
            _mainForm.ThreadCounter.OnHoverMenuClick(Me, e)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs on GetBookmarkButton clicks. It prepares the topic editor (AboutBox) for tab 0 or the
    ''' alert editor (GetPageHost) for tab 1, and does nothing on any other tab.
    ''' </summary>
    Friend Sub OnTopicsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetBookmarkButton.Click
        ' Sizes are read before the editor is moved to a new parent and are reapplied once it is
        ' laid out, so it keeps its dimensions.
        Dim sHeight As Integer, sWidth As Integer
        Try
            Dim st As Integer, tt As Integer
            If _mainForm.ResultTabs.SelectedIndex = 0 Then
                sWidth = _mainForm.AboutBox.Width
                sHeight = _mainForm.AboutBox.Height

                _mainForm.AboutBox.Parent = _mainForm.ProxyTab
                _mainForm.AboutBox.Location = _mainForm.RetryHost.Location
                _mainForm.AboutBox.BringToFront()

                _mainForm.AboutBox.aletNe_Txt_Book_URL.Text = String.Empty
                _mainForm.AboutBox.aletNe_Txt_Book_title.Text = String.Empty
                _mainForm.AboutBox.Cmb_WebTopics.Items.Clear()

                ' The loop moves the topic cursor for each topic, so the table position is saved
                ' here and restored with AbsoluteRecord after the loop.
                st = _mainForm.Session2.topicsTb.GetRecordIndex()
                ' Adds one entry per ResumeBox item, in the same order, so an index into ResumeBox
                ' also indexes Cmb_WebTopics. Each Find moves the cursor to the record matching
                ' the item text, and GetValue(1) reads column 1 of that record.
                For tt = 0 To _mainForm.ResumeBox.ToolStripComboBox1.Items.Count - 1

                    _mainForm.Session2.topicsTb.Cursors.Find(_mainForm.ResumeBox.ToolStripComboBox1.Items(tt).Text)
                    _mainForm.AboutBox.Cmb_WebTopics.Items.Add(_mainForm.Session2.topicsTb.GetValue(1))
                Next
                ' Preselects the topic selected in ResumeBox, or the first entry, if any, when none
                ' is selected.
                If _mainForm.ResumeBox.ToolStripComboBox1.SelectedItems.Count > 0 Then
                    ' Relies on the one-to-one order built above. For example, if ResumeBox item 3
                    ' is selected, entry 3 becomes selected here.
                    _mainForm.AboutBox.Cmb_WebTopics.SelectedIndex = _mainForm.ResumeBox.ToolStripComboBox1.SelectedItems(0).Index
                ElseIf _mainForm.AboutBox.Cmb_WebTopics.Items.Count > 0 Then
                    _mainForm.AboutBox.Cmb_WebTopics.SelectedIndex = 0
                End If
                ' Puts the cursor back on the record saved in st, because the loop left it on the
                ' last topic it found.
                _mainForm.Session2.topicsTb.AbsoluteRecord(st)
                ' Tags the shared editor as being in BOOK mode; the Alerts branch sets ALERT
                ' instead.
                _mainForm.AboutBox.kwrd = "BOOK"

                _mainForm.AboutBox.Width = sWidth
                _mainForm.AboutBox.Height = sHeight
                _mainForm.AboutBox.Visible = True
                _mainForm.ResumeBox.savebook = False
                _mainForm.Browser.UpdateTheme()
                Exit Sub
            End If

            ' Same sequence as the Web branch, but it reads alertsTb and RedirectBox. Nothing is
            ' preselected here when RedirectBox has no selection.
            If _mainForm.ResultTabs.SelectedIndex = 1 Then
                sWidth = _mainForm.GetPageHost.Width
                sHeight = _mainForm.GetPageHost.Height

                _mainForm.GetPageHost.Parent = _mainForm.CookiesTab
                _mainForm.GetPageHost.Location = _mainForm.AgentSplitterTop.Location
                _mainForm.GetPageHost.BringToFront()

                _mainForm.GetPageHost.aletNe_Alert_title.Text = String.Empty
                _mainForm.GetPageHost.aletNe_Alert_URL.Text = String.Empty
                _mainForm.GetPageHost.RB_Alert.Checked = False
                _mainForm.GetPageHost.RB_History.Checked = False
                _mainForm.GetPageHost.paling_Balik.Checked = False
                _mainForm.GetPageHost.Cmb_WebTopics.Items.Clear()

                st = _mainForm.Session2.alertsTb.GetRecordIndex()
                For tt = 0 To _mainForm.RedirectBox.ToolStripComboBox1.Items.Count - 1

                    _mainForm.Session2.alertsTb.Cursors.Find(_mainForm.RedirectBox.ToolStripComboBox1.Items(tt).Text)
                    _mainForm.GetPageHost.Cmb_WebTopics.Items.Add(_mainForm.Session2.alertsTb.GetValue(1))
                Next
                If _mainForm.RedirectBox.ToolStripComboBox1.SelectedItems.Count > 0 Then
                    _mainForm.GetPageHost.Cmb_WebTopics.SelectedIndex = _mainForm.RedirectBox.ToolStripComboBox1.SelectedItems(0).Index
                End If
                _mainForm.Session2.alertsTb.AbsoluteRecord(st)
                _mainForm.GetPageHost.kwrd = "ALERT"

                _mainForm.GetPageHost.Width = sWidth
                _mainForm.GetPageHost.Height = sHeight
                _mainForm.GetPageHost.Visible = True
                ' A freshly opened alert editor starts with save, save-search and delete all
                ' disabled.
                _mainForm.GetPageHost.SaveEnabled = False
                _mainForm.GetPageHost.SaveSearchEnabled = False
                _mainForm.GetPageHost.DeleteEnabled = False
                _mainForm.Browser.UpdateTheme()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on GetUpdateButton clicks. The toolbar is disabled, and DoEvents lets that state paint
    ''' before the modal question appears.
    ''' </summary>
    Private Sub mnu_WebBookmark_Favourit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetUpdateButton.Click
        Try
            _mainForm.Archive.Focus()
            Me.Enabled = False
            Application.DoEvents()
            ' Only a Yes answer continues. The question names AppSettings.ConfigFileName on a line
            ' of its own between two message texts.
            If _mainForm.Archive.ShowMessageCore(LordeTra.modMessages.MSG02, LordeTra.modMessages.MSG03 & vbCrLf & AppSettings.ConfigFileName & vbCrLf & LordeTra.modMessages.MSG04, MessageBar.MessageButtons.YesNo, -1, -1, True) = MsgBoxResult.Yes Then
                _mainForm.ResumeBox.Enabled = False
                _mainForm.AgentBox.Enabled = False
                _mainForm.RetryHost.Enabled = False

                _mainForm.Browser.UpdateTheme()
                _mainForm.ResumeBox.addurls()
                Me.Enabled = True
                ' The OK notice appears only after addurls has returned.
                _mainForm.Archive.ShowMessageCore(LordeTra.modMessages.MSG170, LordeTra.modMessages.MSG05, MessageBar.MessageButtons.OK, -1, -1, True)

            End If
            ' Leaving the Try here still runs the Finally block, so the theme is reset and the
            ' panels are unlocked whether the user answered Yes or No, or an error occurred.
            Exit Sub
        Catch ex As Exception

        Finally
            _mainForm.Browser.ResetTheme()
            _mainForm.ResumeBox.Enabled = True
            _mainForm.AgentBox.Enabled = True
            _mainForm.RetryHost.Enabled = True

            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs on GetTopicsButton clicks. It moves CookieEditor onto the current tab; on any tab other
    ''' than 0 or 1 it stays on its previous parent and location.
    ''' </summary>
    Friend Sub OnBookmarkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetTopicsButton.Click
        Try
            If _mainForm.ResultTabs.SelectedIndex = 0 Then
                _mainForm.CookieEditor.Parent = _mainForm.ProxyTab
                _mainForm.CookieEditor.Location = _mainForm.HeaderSplitter2.Location
            ElseIf _mainForm.ResultTabs.SelectedIndex = 1 Then
                _mainForm.CookieEditor.Parent = _mainForm.CookiesTab
                _mainForm.CookieEditor.Location = _mainForm.AgentSplitterTop.Location
            End If
            _mainForm.CookieEditor.HeaderText = String.Empty
            _mainForm.BookmarkState.Reset()
            _mainForm.CookieEditor.BringToFront()
            _mainForm.CookieEditor.aletNe_Txt_Book_URL.Text = String.Empty
            _mainForm.CookieEditor.Visible = True
            _mainForm.CookieEditor.savebook = False
            _mainForm.CookieEditor.aletNe_Txt_Book_URL.Focus()
            _mainForm.CookieEditor.aletNe_Txt_Book_URL.Enabled = True
            ' While the editor is open, Escape triggers its close button and Enter triggers
            ' GetPageHost's close button.
            _mainForm.CancelButton = _mainForm.CookieEditor.cmd_Close.btn_Item
            _mainForm.AcceptButton = _mainForm.GetPageHost.cmd_close_.btn_Item
            _mainForm.Browser.UpdateTheme()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs on GetAlertButton clicks. It takes the session-state panel out of its current container
    ''' and centres it over the main form on CookiesTab.
    ''' </summary>
    Private Sub Ts_WebUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetAlertButton.Click
        Try
            ' The size is captured first and then reapplied through SetBounds and again after the
            ' panel is shown, so the move does not change it.
            Dim a As Integer = _mainForm.GetSessionState.Height
            Dim exctPoint As Point
            Dim b As Integer = _mainForm.GetSessionState.Width
            _mainForm.Browser.UpdateTheme()

            _mainForm.GetSessionState.RemiveFromPnael()

            _mainForm.GetSessionState.Parent = _mainForm.CookiesTab
            exctPoint = PaintHelper.GetRelativeLocation(Me)

            ' The X position is the midpoint between the toolbar's relative X and the form width,
            ' minus half the panel width. For example, X=100 and Width=900 give 500; with a panel
            ' 300 wide, frmx is 350. For Y the panel height is divided by 1.8 instead of 2, which
            ' places the panel slightly higher.
            Dim frmx As Integer = (exctPoint.X + _mainForm.Width) / 2 - (_mainForm.GetSessionState.Width / 2)
            Dim fmy As Integer = (exctPoint.Y + _mainForm.Height) / 2 - (_mainForm.GetSessionState.Height / 1.8)
            ' A negative result, which happens when the panel is larger than the space available,
            ' is replaced by 2 pixels so the panel stays inside the tab.
            If frmx < 0 Then frmx = 2
            If fmy < 0 Then fmy = 2
            _mainForm.GetSessionState.SetBounds(frmx, fmy, b, a)

            _mainForm.GetSessionState.Visible = True
            _mainForm.GetSessionState.BringToFront()
            _mainForm.GetSessionState.Height = a
            _mainForm.GetSessionState.Width = b
            _mainForm.GetSessionState.Invalidate()
        Catch ex As Exception

        End Try

    End Sub

#End Region
    ''' <summary>
    ''' Toggles the side-by-side menu item, copies its new state to GetCopyMenuItem, and then lays
    ''' the view out again to match.
    ''' </summary>
    Private Sub SideBySide(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetSideBySideButton.Click
        Try
            _mainForm.GetOptionsModel.mnu_Side_by_By_View.Checked = Not _mainForm.GetOptionsModel.mnu_Side_by_By_View.Checked
            _mainForm.GetCopyMenuItem.Checked = _mainForm.GetOptionsModel.mnu_Side_by_By_View.Checked
            _mainForm.FindState.UpdateLayout(False)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' On every resize the side-by-side button is kept 40 pixels to the left of the right edge with
    ''' its Y unchanged; for example, a width of 600 puts it at X 560.
    ''' </summary>
    Private Sub Web_TabstripLocd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            Dim Location As New Point(Me.Width - 40, GetSideBySideButton.Location.Y)

            GetSideBySideButton.Location = Location
        Catch ex As Exception

        End Try

    End Sub

#Region "Other Names"

    ' The bookmark browser and the main form press this toolbar's buttons through these names:
    ' a new bookmark opens the bookmark editor, a new topic the topic editor, and the check runs
    ' the update button. The start hides the Update button on the Alerts tab (TitlePanel) and the
    ' alert button on the Web tab (CaptionPanel); the rest of the strip stays.

    Friend ReadOnly Property TitlePanel() As ToolStripButton
        Get
            Return GetUpdateButton
        End Get
    End Property

    Friend ReadOnly Property CaptionPanel() As ToolStripButton
        Get
            Return GetAlertButton
        End Get
    End Property

    ''' <summary>
    ''' Opens the same editor GetBookmarkButton opens.
    ''' </summary>
    Friend Sub NewBookmark(ByVal sender As Object, ByVal e As System.EventArgs)
        OnTopicsClick(sender, e)
    End Sub

    ''' <summary>
    ''' Opens the same editor GetTopicsButton opens.
    ''' </summary>
    Friend Sub NewTopic(ByVal sender As Object, ByVal e As System.EventArgs)
        OnBookmarkClick(sender, e)
    End Sub

    ''' <summary>
    ''' Runs the same confirmation and addurls sequence as GetUpdateButton.
    ''' </summary>
    Friend Sub RunCheck(ByVal sender As Object, ByVal e As System.EventArgs)
        mnu_WebBookmark_Favourit_Click(sender, e)
    End Sub

#End Region
End Class
