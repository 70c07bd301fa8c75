''' <summary>
''' A user control that collects a title, web address and topic for one bookmark, checks them, opens
''' the address in the host form's active browser view and writes the bookmark into the host
''' session's item list. Every handler reaches the browser, lists and session through MyParent, so
''' AttachToHost must run before the control is shown or clicked. Save validates in a fixed order,
''' then either appends a new row or finds the row keyed by lbl_Key, fills its columns, saves the
''' lists, re-filters them and reselects the saved entry. Cancel and Save both finish by refreshing
''' the toolbar and re-enabling the sub-bookmark lists on ResumeBox and RedirectBox.
''' </summary>
Public NotInheritable Class BookmarkEditor
    Inherits System.Windows.Forms.UserControl
#Region "initialize"
    Dim MyParent As LordeTra.frmMain
    ''' <summary>
    ''' Caption text that the panel's paint handler draws. A new value shows only when the panel is
    ''' next painted.
    ''' </summary>
    Friend _keyText As String = String.Empty
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stores the host form. Cancel's Finally block dereferences it outside any Try, so a click
    ''' before this call raises an exception.
    ''' </summary>
    Public Sub AttachToHost(ByVal x As LordeTra.frmMain)
        MyParent = x
    End Sub

#Region "public sub"
    Private Sub pan_AddBookmark_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pan_AddBookmark.Paint
        Try
            ' The caption is redrawn at the control's current width on every paint of the panel.
            ' Any drawing exception is discarded, so a failed paint does not propagate.
            ColorPanel.Decorate_AgainstForm_NoBorder(e, _keyText, Me.Width, 12)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmd_CancelIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_CancelIt.Click
        Try
            ' The Finally steps run even if hiding throws, so the lists that were disabled while
            ' editing are always re-enabled.
            Me.Visible = False
        Catch ex As Exception
        Finally
            Call MyParent.Browser.SetToolBarButtonImages()
            MyParent.ResumeBox.m_lv_SubBooked.Enabled = True
            MyParent.RedirectBox.m_lv_SubBooked.Enabled = True
        End Try
    End Sub

    Private Sub cmd_SaveIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_SaveIt.Click
        Try
            ' Both buttons are disabled and the wait cursor is set first. Each Exit Sub below
            ' still runs the outer Finally, which turns the buttons back on and restores the arrow
            ' cursor.
            cmd_SaveIt.Enabled = False
            cmd_CancelIt.Enabled = False
            MyParent.Cursor = Cursors.WaitCursor

            If txt_Description.Text = String.Empty Then
                MyParent.Archive.ShowMessageCore(StringTable.GetString(-1894290215), StringTable.GetString(-1894290371), MessageBar.MessageButtons.None, -1, -1, True)
                Exit Sub
            End If

            If txt_WebAddress.Text = String.Empty Then
                MyParent.Archive.ShowMessageCore(StringTable.GetString(-1894290419), StringTable.GetString(-1894290322), MessageBar.MessageButtons.None, -1, -1, True)
                Exit Sub
            End If


            Dim b_HasHTTP As Boolean = False
            Dim m_Address As String = txt_WebAddress.Text

            If m_Address.ToUpper().StartsWith("HTTP://") OrElse m_Address.ToUpper().StartsWith("HTTPS://") Then
                b_HasHTTP = True
            End If

            If m_Address.ToUpper().StartsWith("WWW.") Then
                m_Address = ("http://" & m_Address)
                b_HasHTTP = True
            End If

            If Not b_HasHTTP Then
                MyParent.Archive.ShowMessageCore(StringTable.GetString(-1894290044), StringTable.GetString(-1894290322), MessageBar.MessageButtons.None, -1, -1, True)
                Exit Sub
            End If

            ' If loading fails, for example because New Uri rejects a malformed address, the
            ' message is shown and the save stops before any row is touched. The two DoEvents
            ' calls let queued window messages run before the save continues.
            Try
                Call MyParent.BookmarkStore.Gwf_StartTimer()
                Call MyParent.ActiveView.AssignUrl(m_Address)
                MyParent.ActiveView.BrowserB.Url = New System.Uri(m_Address)

                Application.DoEvents()
                Application.DoEvents()
            Catch exp As Exception
                MyParent.Archive.ShowMessageCore(StringTable.GetString(-1894289960), StringTable.GetString(-1894289984), MessageBar.MessageButtons.None, -1, -1, True)
                Exit Sub
            End Try

            Dim Str_I_Address_IsRd As Boolean = True
            ' A failed address check does not stop the save. It only clears the flag, which is
            ' written as "No" into column 15 further down.
            If Not MyParent.BookmarkStore.Manage_URL_E(m_Address) Then
                MyParent.Archive.ShowMessageCore(StringTable.GetString(-1894306723), StringTable.GetString(-1894306750), MessageBar.MessageButtons.None, -1, -1, True)
                Str_I_Address_IsRd = False
            End If


            Dim strSubTopic As String = String.Empty
            Dim k1 As Integer

            ' When a sub-bookmark is selected, Find moves the ItemList cursor to it and column 2
            ' of that row is read.
            If MyParent.ResumeBox.m_lv_SubBooked.SelectedItems.Count > 0 Then
                strSubTopic = MyParent.ResumeBox.m_lv_SubBooked.SelectedItems(0).Text
                MyParent.Session2.ItemList.Cursors.Find(strSubTopic)
                strSubTopic = MyParent.Session2.ItemList.GetValue(2)
            End If


            ' cbx_Topic's selected index is used to read ResumeBox.lv_MainTopic, so both must list
            ' topics in the same order. With nothing selected the index is -1, the lookup throws,
            ' and the outer Catch ends the save with an error message, before a row is added.
            Dim topicId As String = MyParent.ResumeBox.lv_MainTopic.Items(cbx_Topic.SelectedIndex).Text

            ' The flag picks between a new row and an edit. A new main-topic row gets column 0
            ' from NextItemId. An edit reuses the existing row matched below.
            If Not MyParent.ResumeBox.bln_WithOut_SubTopic Then
                'FIRST COLUMN
                MyParent.Session2.ItemList.Counters.AppendRowFromCurrent()
                Dim highestId As Integer = 0
                For iX As Integer = 0 To MyParent.Session2.ItemList.GetCursor() - 1
                    MyParent.Session2.ItemList.SelectRecord(iX)
                    If MyParent.Session2.ItemList.GetValue(0) <> String.Empty Then
                        If CInt(MyParent.Session2.ItemList.GetValue(0)) > highestId Then
                            highestId = CInt(MyParent.Session2.ItemList.GetValue(0))

                        End If
                    End If
                Next iX
                ' The new row's key in column 0 comes from NextItemId, computed over ItemList.
                MyParent.Session2.ItemList.SetValue(0, MyParent.Session2.NextItemId(MyParent.Session2.ItemList))
            Else
                ' Edit branch. It walks records 0 to GetCursor()-1 and stops at the one whose
                ' column 0 equals lbl_Key. If none matches, the writes below go to whichever
                ' record the last SelectRecord call left current.
                For zx As Integer = 0 To MyParent.Session2.ItemList.GetCursor() - 1
                    MyParent.Session2.ItemList.SelectRecord(zx)
                    If MyParent.Session2.ItemList.GetValue(0) = lbl_Key.Text Then
                        Exit For
                    End If
                Next zx
            End If

            ' 0 keyPrimary
            MyParent.Session2.ItemList.SetValue(2, txt_Description.Text)
            ' Column layout written here: 1 holds the address with any added scheme, 2 the
            ' description, 3 the Manual check mode, 9 the topic id, and 15 either "No" or empty.
            MyParent.Session2.ItemList.SetValue(1, m_Address)
            MyParent.Session2.ItemList.SetValue(3, AppSettings.CheckMode.Manual.ToString)
            MyParent.Session2.ItemList.SetValue(9, topicId)
            If Not Str_I_Address_IsRd Then
                MyParent.Session2.ItemList.SetValue(15, "No")
            Else
                MyParent.Session2.ItemList.SetValue(15, String.Empty)
            End If

            If Not MyParent.ResumeBox.bln_WithOut_SubTopic Then
                MyParent.Session2.ItemView.Counters.AppendRowFromCurrent()
                ' Column 0 is read after it was set above, so the ItemView row shares the
                ' item key. Each appended row adds one Initial entry to both
                ' ItemStates and ItemHistoryStates.
                MyParent.Session2.ItemView.SetValue(0, MyParent.Session2.ItemList.GetValue(0))
                MyParent.ResumeBox.ItemStates.Add(AppSettings.ItemState.Initial)
                MyParent.ResumeBox.ItemHistoryStates.Add(AppSettings.ItemState.Initial)
            End If
            ' The item list on ResumeBox is bound to ItemView and is redrawn from it.
            MyParent.Session2.ItemView.Buffers.ReloadRows()
            ' Runs only while the second result tab is showing. strTopic starts as the first
            ' RedirectBox topic, so an empty topic list throws here, the outer Catch reports it,
            ' and the lists are not saved.
            If MyParent.ResultTabs.SelectedIndex = 1 Then
                Dim strTopic As String = MyParent.RedirectBox.lv_MainTopic.Items(0).Text
                If MyParent.RedirectBox.lv_MainTopic.SelectedItems.Count > 0 Then
                    strTopic = MyParent.RedirectBox.lv_MainTopic.SelectedItems(0).Text
                End If
                If MyParent.RedirectBox.m_lv_SubBooked.SelectedItems.Count > 0 Then
                    Dim strSub As String = MyParent.RedirectBox.m_lv_SubBooked.SelectedItems.Item(0).Text
                    ' The selected redirect entry is located, its index is read back and
                    ' reselected, column 8 gets a string-table text, and the entries are then
                    ' filtered by the topic.
                    MyParent.Session2.EntryList.Cursors.Find(strSub)
                    Dim iRowSub As Integer = MyParent.Session2.EntryList.GetRecordIndex()
                    MyParent.Session2.EntryList.SelectRecord(iRowSub)
                    MyParent.Session2.EntryList.SetValue(8, StringTable.GetString(-1894315948))
                    MyParent.Session2.FilterEntriesByName(strTopic)

                End If
            End If
            ' Saving comes after every in-memory edit, so an exception anywhere above leaves the
            ' stored lists unchanged.
            MyParent.Session2.SaveItemAndTopicLists()
            MyParent.Session2.SaveEntryLists()
            ' Entries are re-filtered by the selected ResumeBox topic text, or by "0" when no
            ' topic is selected.
            If MyParent.ResumeBox.lv_MainTopic.SelectedItems.Count > 0 Then
                Call MyParent.Session2.FilterEntriesByTopic(MyParent.ResumeBox.lv_MainTopic.SelectedItems(0).Text)
            Else
                Call MyParent.Session2.FilterEntriesByTopic(CStr(0))
            End If

            ' Each ResumeBox sub-bookmark is found in ItemList and its column 2 is compared with
            ' the description. The first match in list order is selected and scrolled into view,
            ' so with duplicate descriptions the earliest one wins.
            If MyParent.Session2.ItemList.GetRecordIndex() > -1 Then
                For k1 = 0 To MyParent.ResumeBox.m_lv_SubBooked.Items.Count - 1
                    MyParent.Session2.ItemList.Cursors.Find(MyParent.ResumeBox.m_lv_SubBooked.Items(k1).Text)
                    If MyParent.Session2.ItemList.GetValue(2) = txt_Description.Text Then
                        If k1 < MyParent.ResumeBox.m_lv_SubBooked.Items.Count Then
                            MyParent.ResumeBox.m_lv_SubBooked.Items(k1).Selected = True
                            MyParent.ResumeBox.m_lv_SubBooked.Items(k1).EnsureVisible()
                            Exit For
                        End If
                    End If
                Next k1
            End If

            ' On success the editor hides and the first result tab is shown. The Finally block
            ' repeats the toolbar refresh and list re-enabling.
            Me.Visible = False
            Call MyParent.Browser.SetToolBarButtonImages()
            MyParent.ResultTabs.SelectedIndex = 0


        Catch exp As Exception
            ' Any exception not caught above, such as the topic lookup with index -1, is shown
            ' with the product name as title and the exception text as message.
            MyParent.Archive.ShowMessageCore(Application.ProductName, exp.Message, MessageBar.MessageButtons.None, -1, -1, True)
        Finally
            Call MyParent.Browser.SetToolBarButtonImages()
            MyParent.ResumeBox.m_lv_SubBooked.Enabled = True
            MyParent.RedirectBox.m_lv_SubBooked.Enabled = True
            cmd_CancelIt.Enabled = True
            cmd_SaveIt.Enabled = True
            MyParent.Cursor = Cursors.Arrow
        End Try
    End Sub

    Private Sub cmd_SaveAndRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub BookmarkEditor_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            If Me.Visible Then
                ' While the editor is shown, Esc and Enter on the host form go to Cancel and Save,
                ' and typing starts in the description box.
                MyParent.CancelButton = Me.cmd_CancelIt.InnerButton
                MyParent.AcceptButton = Me.cmd_SaveIt.InnerButton
                Me.txt_Description.Focus()
            End If

            ' Runs on both show and hide, so the caption panel is repainted each time visibility
            ' changes.
            Me.Invalidate()
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same scheme rules as Save, but writes no rows. An empty address is ignored
    ''' silently, navigation happens only if the address check passes, and every exception is
    ''' swallowed.
    ''' </summary>
    Private Sub cmd_TestURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_TestURL.Click
        Try
            If txt_WebAddress.Text <> String.Empty Then
                Dim m_Address As String
                Dim b_HasHTTP As Boolean = False

                m_Address = txt_WebAddress.Text

                If m_Address.ToUpper().StartsWith("HTTP://") OrElse m_Address.ToUpper().StartsWith("HTTPS://") Then
                    b_HasHTTP = True
                End If

                If m_Address.ToUpper().StartsWith("WWW.") Then
                    m_Address = ("http://" & m_Address)
                    b_HasHTTP = True
                End If

                If Not b_HasHTTP Then
                    MyParent.Archive.ShowMessageCore(StringTable.GetString(-1894290044), StringTable.GetString(-1894290322), MessageBar.MessageButtons.None, -1, -1, True)
                    Exit Sub
                End If


                If Not MyParent.BookmarkStore.Manage_URL_E(m_Address) Then
                    MyParent.Archive.ShowMessageCore(StringTable.GetString(-1894306723), StringTable.GetString(-1894306750), MessageBar.MessageButtons.None, -1, -1, True)
                Else
                    Call MyParent.ActiveView.AssignUrl(m_Address)
                    MyParent.ActiveView.BrowserB.Url = New System.Uri(m_Address)
                End If
            End If
        Catch exp As Exception
        End Try
    End Sub
#End Region
#Region "Other Names"

    ' The bookmark browser and the toolbar fill this editor through these names; each is a
    ' control of the designer file or the caption text declared above.

    Friend ReadOnly Property TopicCombo() As ComboBox
        Get
            Return cbx_Topic
        End Get
    End Property

    ''' <summary>
    ''' Same combo box as TopicCombo. Both names return one control, so changes through either are
    ''' seen by the other.
    ''' </summary>
    Friend ReadOnly Property Cmb_WebTopics() As ComboBox
        Get
            Return cbx_Topic
        End Get
    End Property

    Friend ReadOnly Property UrlBox() As TextBox
        Get
            Return txt_WebAddress
        End Get
    End Property

    ''' <summary>
    ''' Same text box as UrlBox.
    ''' </summary>
    Friend ReadOnly Property aletNe_Txt_Book_URL() As TextBox
        Get
            Return txt_WebAddress
        End Get
    End Property

    Friend ReadOnly Property TitleBox() As TextBox
        Get
            Return txt_Description
        End Get
    End Property

    ''' <summary>
    ''' Same text box as TitleBox.
    ''' </summary>
    Friend ReadOnly Property aletNe_Txt_Book_title() As TextBox
        Get
            Return txt_Description
        End Get
    End Property

    Friend ReadOnly Property IdBox() As Label
        Get
            Return lbl_Key
        End Get
    End Property

    ''' <summary>
    ''' Mode and kwrd both read and write _keyText, so setting either one changes the value the
    ''' other returns and the caption drawn on the next paint.
    ''' </summary>
    Friend Property Mode() As String
        Get
            Return _keyText
        End Get
        Set(ByVal value As String)
            _keyText = value
        End Set
    End Property
    Friend Property kwrd() As String
        Get
            Return _keyText
        End Get
        Set(ByVal value As String)
            _keyText = value
        End Set
    End Property

#End Region
End Class
