''' <summary>
''' Provides a panel for naming a topic and saving it either as a new record or over an existing
''' one, in the topic or subtopic list chosen by the main form's result tab. SetMainForm must supply
''' the main form first, because the button handlers use it without a null check. On save the name
''' is validated, written through Session2 and saved, helper entries are added for subtopics, and
''' the lists are saved again and reloaded. Edit mode and the record index in lbl_Key decide whether
''' a record is overwritten or created, and the caption text comes from _topicKey.
''' </summary>
Public NotInheritable Class TopicEditorControl

    Dim frmMain_Link As LordeTra.frmMain
    ''' <summary>
    ''' Caption text drawn by the Paint handler; Mode and HeaderText both read and replace this same
    ''' field.
    ''' </summary>
    Friend _topicKey As String = Chr(1) & "STWSuperSecretTopicMarker"

    ''' <summary>
    ''' When False, saving creates a record with a fresh id; when True, lbl_Key must hold the index
    ''' of the record to overwrite.
    ''' </summary>
    Friend _isEditMode As Boolean = False

    ''' <summary>
    ''' Must be called before any click, since the save and cancel handlers use frmMain_Link
    ''' directly.
    ''' </summary>
    Public Sub SetMainForm(ByVal CurrentForm As LordeTra.frmMain)
        frmMain_Link = CurrentForm

    End Sub

    Private Sub AddATopic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pan_AddTopic.Paint
        Try
            ' Any drawing error is swallowed, so a failed caption leaves the panel unpainted
            ' instead of raising.
            ColorPanel.PaintCaption(e, _topicKey, Me.Width, 12)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Restore errors are swallowed, but the Finally still re-enables both browsers' toolbar panels
    ''' and resets the cursor.
    ''' </summary>
    Private Sub cmd_CancelIt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_CancelIt.Click
        Try
            Me.Visible = False
            frmMain_Link.Browser.Restore()
        Catch

        Finally
            frmMain_Link.ResumeBox.ToolStripPanel1.Enabled = True
            frmMain_Link.RedirectBox.ToolStripPanel1.Enabled = True
            frmMain_Link.Cursor = Cursors.Arrow
        End Try

    End Sub

    Private Sub cmd_SaveIt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaveIt.Click

        Dim feedEntries As FeedEntry = frmMain_Link.Session2.ItemList
        Dim tov As TopicSubscription = frmMain_Link.Session2.TopicList
        Dim tcc As BookmarkBrowser = frmMain_Link.ResumeBox
        Dim boolIsHTML As Boolean = False


        ' Tab 0 keeps the declared defaults. Tab 1 switches all three to the entry and subtopic
        ' lists and the redirect box. Any other index leaves the tab 0 lists in use.
        Select Case frmMain_Link.ResultTabs.SelectedIndex
            Case 0
                feedEntries = frmMain_Link.Session2.ItemList
                tov = frmMain_Link.Session2.TopicList
                tcc = frmMain_Link.ResumeBox
            Case 1
                feedEntries = frmMain_Link.Session2.EntryList
                tov = frmMain_Link.Session2.SubtopicList
                tcc = frmMain_Link.RedirectBox
                boolIsHTML = True
        End Select


        Try

            If txt_Topic.Text = String.Empty Then
                frmMain_Link.Archive.ShowMessageCore("No Topic Name ...", "You must enter a name to save the topic.", MessageBar.MessageButtons.None, -1, -1, True)
                Exit Sub
            End If

            ' A name counts as a duplicate if it matches field 1 case-insensitively, the
            ' record's field 2 is empty and the record is not the one being edited.
            For int_ThisBookMark As Integer = 0 To tov.GetCursor() - 1
                tov.SelectRecord(int_ThisBookMark)

                ' Example: editing record 3 and typing "news" where record 3 already has "News"
                ' passes, because the index matches. Typing it while another record with an empty
                ' field 2 has "NEWS" stops the save.
                If (tov.GetValue(1).ToUpper = txt_Topic.Text.ToUpper And tov.GetValue(2) = String.Empty) AndAlso Not (_isEditMode AndAlso int_ThisBookMark = CInt(Me.lbl_Key.Text)) Then
                    frmMain_Link.Archive.ShowMessageCore("Topic Already EXISTS ...", "This name is already in use for a Topic.  Please save the Topic with a unique name.", MessageBar.MessageButtons.None, -1, -1, True)
                    Exit Sub
                End If
            Next int_ThisBookMark

            ' These are disabled before the saves, and the Finally re-enables them on both the
            ' success and the failure path.
            cmd_SaveIt.Enabled = False
            cmd_CancelIt.Enabled = False
            frmMain_Link.Cursor = Cursors.WaitCursor

            Dim str_TheOldListBaseItem As String = String.Empty

            If Not _isEditMode Then
                tov.Counters.Clear()

                ' The id comes from NextTopicId over the list matching the tab. If the tab is
                ' neither 0 nor 1, no id is set and the helper key stays empty.
                If frmMain_Link.ResultTabs.SelectedIndex = 0 Then
                    tov.SetValue(0, frmMain_Link.Session2.NextTopicId(frmMain_Link.Session2.TopicList))
                    str_TheOldListBaseItem = tov.GetValue(0)
                ElseIf frmMain_Link.ResultTabs.SelectedIndex = 1 Then
                    tov.SetValue(0, frmMain_Link.Session2.NextTopicId(frmMain_Link.Session2.SubtopicList))
                    str_TheOldListBaseItem = tov.GetValue(0)
                End If
            Else
                ' lbl_Key.Text must hold an integer record index. Any other text makes CInt throw,
                ' and the Catch ends the save with a message. The record's key in field 0 is kept
                ' for the helper entries.
                tov.SelectRecord(CInt(Me.lbl_Key.Text))
                str_TheOldListBaseItem = tov.GetValue(0)
            End If

            ' Only field 1 is written here. Field 2 is left as it was, so the duplicate check
            ' above compares only against records whose field 2 is empty.
            tov.SetValue(1, txt_Topic.Text)

            ' The topic is saved before the list is cleared and the helper entries are scanned; the
            ' lists are filled again after the second save below.
            frmMain_Link.Session2.SaveAll()

            tcc.GetTopicListView().Items.Clear()

            Select Case frmMain_Link.ResultTabs.SelectedIndex
                Case 1
                    Dim dbl_FoundLBI As Boolean

                    dbl_FoundLBI = False

                    ' For a subtopic, this scan looks for an entry whose field 9 is the subtopic
                    ' key and whose field 13 is "atpNTR". If none is found, one is added with a
                    ' new NextItemId id and empty fields 2 and 11.
                    For int_OtherLBI As Integer = 0 To feedEntries.GetCursor() - 1
                        feedEntries.SelectRecord(int_OtherLBI)

                        If feedEntries.GetValue(9) = tov.GetValue(0) AndAlso feedEntries.GetValue(13) = "atpNTR" Then
                            dbl_FoundLBI = True
                        End If

                    Next int_OtherLBI

                    If Not dbl_FoundLBI Then
                        frmMain_Link.Session2.EntryList.Counters.Clear()
                        frmMain_Link.Session2.EntryList.SetValue(2, "")
                        frmMain_Link.Session2.EntryList.SetValue(0, frmMain_Link.Session2.NextItemId(frmMain_Link.Session2.EntryList))
                        frmMain_Link.Session2.EntryList.SetValue(9, str_TheOldListBaseItem)
                        frmMain_Link.Session2.EntryList.SetValue(11, "")
                        frmMain_Link.Session2.EntryList.SetValue(13, "atpNTR")
                    End If

                    dbl_FoundLBI = False

                    ' This does the same for an entry with an empty field 13, so a subtopic ends
                    ' up with at least one entry of each kind.
                    For int_SecondLBI As Integer = 0 To feedEntries.GetCursor() - 1
                        feedEntries.SelectRecord(int_SecondLBI)

                        If feedEntries.GetValue(9) = tov.GetValue(0) AndAlso feedEntries.GetValue(13) = "" Then
                            dbl_FoundLBI = True
                        End If

                    Next int_SecondLBI

                    If Not dbl_FoundLBI Then
                        frmMain_Link.Session2.EntryList.Counters.Clear()
                        frmMain_Link.Session2.EntryList.SetValue(2, "")
                        frmMain_Link.Session2.EntryList.SetValue(0, frmMain_Link.Session2.NextItemId(frmMain_Link.Session2.EntryList))
                        frmMain_Link.Session2.EntryList.SetValue(9, str_TheOldListBaseItem)
                        frmMain_Link.Session2.EntryList.SetValue(11, "")
                        frmMain_Link.Session2.EntryList.SetValue(13, "")
                    End If

                    dbl_FoundLBI = False

                    For int_ThirdLBI As Integer = 0 To feedEntries.GetCursor() - 1
                        feedEntries.SelectRecord(int_ThirdLBI)

                        If feedEntries.GetValue(9) = tov.GetValue(0) AndAlso feedEntries.GetValue(13) = "" Then
                            dbl_FoundLBI = True
                        End If

                    Next int_ThirdLBI

                    If Not dbl_FoundLBI Then
                        frmMain_Link.Session2.EntryList.Counters.Clear()
                        frmMain_Link.Session2.EntryList.SetValue(2, "")
                        frmMain_Link.Session2.EntryList.SetValue(0, frmMain_Link.Session2.NextItemId(frmMain_Link.Session2.EntryList))
                        frmMain_Link.Session2.EntryList.SetValue(9, str_TheOldListBaseItem)
                        frmMain_Link.Session2.EntryList.SetValue(11, "")
                        frmMain_Link.Session2.EntryList.SetValue(13, "")
                    End If

            End Select

            ' This second save stores the added helper entries. LoadAllViews then rebuilds the
            ' views cleared above.
            frmMain_Link.Session2.SaveAll()
            frmMain_Link.Session2.LoadAllViews()

            If _isEditMode Then

                ' Reads the edited record's key again by its index. BookmarkState's topic list
                ' item whose text equals that key is then selected, so the saved topic stays
                ' highlighted.
                tov.SelectRecord(CInt(Me.lbl_Key.Text))
                Dim str_SelectedKey As String = tov.GetValue(0)

                For int_LookForLBI As Integer = 0 To frmMain_Link.BookmarkState.GetTopicListView().Items.Count - 1
                    If frmMain_Link.BookmarkState.GetTopicListView().Items(int_LookForLBI).Text = str_SelectedKey Then
                        frmMain_Link.BookmarkState.GetTopicListView().Items(int_LookForLBI).Selected = True
                    End If
                Next

            End If

            ' The panel hides only when the save succeeds. On an exception it stays open and a
            ' message is shown.
            Me.Visible = False
            ' The browser is restored only when the save reaches this point.
            frmMain_Link.Browser.Restore()

        Catch ex As Exception
            frmMain_Link.Archive.ShowMessageCore("Topic Not Saved ...", ex.Message, MessageBar.MessageButtons.None, -1, -1, True)
        Finally

            ' Only the chosen browser's toolbar panel is re-enabled here, unlike the cancel
            ' handler, which enables both.
            tcc.ToolStripPanel1.Enabled = True
            frmMain_Link.Cursor = Cursors.Arrow
            cmd_SaveIt.Enabled = True
            cmd_CancelIt.Enabled = True

        End Try


    End Sub

    Private Sub AddATopic_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        Try

            ' Visibility can change before SetMainForm is called, so without this check nothing is
            ' bound to the main form.
            If frmMain_Link IsNot Nothing Then
                If Me.Visible Then
                    ' While the panel shows, Enter and Escape on the main form press save and
                    ' cancel. Clearing them on hide stops the keys from reaching the hidden
                    ' buttons.
                    frmMain_Link.AcceptButton = cmd_SaveIt.ListCell_Item
                    frmMain_Link.CancelButton = cmd_CancelIt.ListCell_Item
                Else
                    frmMain_Link.AcceptButton = Nothing
                    frmMain_Link.CancelButton = Nothing
                End If
            End If

        Catch

        End Try

    End Sub
#Region "Other Names"

    ' The bookmark browser and the toolbar fill this editor through these names; each is a
    ' control of the designer file or a field declared above.

    Friend ReadOnly Property NameBox() As TextBox
        Get
            Return txt_Topic
        End Get
    End Property

    ''' <summary>
    ''' Returns the same name box as NameBox.
    ''' </summary>
    Friend ReadOnly Property aletNe_Txt_Book_URL() As TextBox
        Get
            Return txt_Topic
        End Get
    End Property

    Friend ReadOnly Property IdBox() As Label
        Get
            Return lbl_Key
        End Get
    End Property

    ''' <summary>
    ''' Exposes the cancel button, so closing the editor goes through the cancel handler.
    ''' </summary>
    Friend ReadOnly Property cmd_Close() As HoverButtonControl
        Get
            Return cmd_CancelIt
        End Get
    End Property

    ''' <summary>
    ''' Shares _isEditMode with savebook, so setting either one changes how the next save behaves.
    ''' </summary>
    Friend Property IsEditing() As Boolean
        Get
            Return _isEditMode
        End Get
        Set(ByVal value As Boolean)
            _isEditMode = value
        End Set
    End Property
    ''' <summary>
    ''' Mode and HeaderText are the same field, so setting either one replaces the painted caption.
    ''' </summary>
    Friend Property Mode() As String
        Get
            Return _topicKey
        End Get
        Set(ByVal value As String)
            _topicKey = value
        End Set
    End Property
    Friend Property HeaderText() As String
        Get
            Return _topicKey
        End Get
        Set(ByVal value As String)
            _topicKey = value
        End Set
    End Property

    ''' <summary>False when the topic editor opens for a new topic.</summary>
    Friend Property savebook() As Boolean
        Get
            Return _isEditMode
        End Get
        Set(ByVal value As Boolean)
            _isEditMode = value
        End Set
    End Property

#End Region
End Class
