''' <summary>
''' User control that adds a new group or renames an existing one, keeping the main form's
''' BookmarkList, PageListSource and SessionList tables and its group list view in step.
''' AttachMainForm must be called before the buttons are used, because their handlers reach the main
''' form through _FrmMain. The caller sets EditMode and EditTopic before showing the panel. Saving
''' then either appends rows and Initial item states, or renames the matching rows and moves session
''' entries filed under the old name. While the panel is shown, the main form's Enter and Escape
''' keys go to its buttons.
''' </summary>
Public NotInheritable Class AddGroupPanel
    Friend Caption As String = ""
    ''' <summary>
    ''' True makes saving rename the row named by EditTopic instead of appending a new group.
    ''' </summary>
    Friend EditMode As Boolean = False
    ''' <summary>
    ''' Old group name in edit mode; it is matched against the first column of each table, ignoring
    ''' letter case.
    ''' </summary>
    Friend EditTopic As String = ""
    Public Sub New()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private _FrmMain As LordeTra.frmMain
    Public Sub AttachMainForm(ByVal xForm As LordeTra.frmMain)
        _FrmMain = xForm
    End Sub

    Private Sub UserControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pan_Add_Grp.Paint
        Try
            ColorPanel.DrawCaption(e, (Caption), Me.Width, 12)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmd_CancelIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_CancelIt.Click
        Try
            Me.Visible = False
            _FrmMain.Browser.ReloadBookmarks()
        Catch ex As Exception
        Finally
            ' These run in Finally, so the main form's controls are re-enabled after cancel even
            ' if hiding the panel or reloading bookmarks throws.
            _FrmMain.ResumeBox.ActionButton.Enabled = True
            _FrmMain.RedirectBox.ActionButton.Enabled = True
            _FrmMain.GetQueueModel.Enabled = True
            _FrmMain.GetSettingsModel.Enabled = True
            _FrmMain.GetLoadHost.Enabled = True
        End Try
    End Sub

    Private Sub cmd_SaveIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetSaveButton.Click
        Try
            Dim strOldTopic As String
            Dim lvi_Selected_item As Integer
            Dim strBookMarkUrlNEw As String

            strBookMarkUrlNEw = GetTopicBox.Text

            ' In edit mode the loop searches for the old name, so it stops with BookmarkList positioned
            ' on the row being renamed, which the assignment below overwrites.
            If EditMode = True Then
                strBookMarkUrlNEw = EditTopic
            End If

            ' The new name is checked for clashes only when it differs by more than letter case.
            ' Renaming "News" to "Sports" is checked, but "News" to "news" skips this step, so a
            ' rename that only changes case is not reported as a duplicate of itself.
            If EditMode = True AndAlso GetTopicBox.Text.ToUpper <> EditTopic.ToUpper Then
                For intBookMarks_Counter As Integer = 0 To _FrmMain.Session2.BookmarkList.RowCount() - 1
                    _FrmMain.Session2.BookmarkList.MoveTo(intBookMarks_Counter)
                    If (_FrmMain.Session2.BookmarkList.Field(0).ToUpper) = (GetTopicBox.Text.ToUpper) Then
                        _FrmMain.Archive.ShowMessageCore("", "Can not have same Label Twice ", MessageBar.MessageButtons.Ok, -1, -1, True)
                        Exit Sub
                    End If
                Next
            End If

            ' In add mode this rejects a label that already exists, ignoring case; for example,
            ' "news" is refused when "News" exists.
            For intBookMarks_Counter As Integer = 0 To _FrmMain.Session2.BookmarkList.RowCount() - 1
                _FrmMain.Session2.BookmarkList.MoveTo(intBookMarks_Counter)
                If (_FrmMain.Session2.BookmarkList.Field(0).ToUpper) = (strBookMarkUrlNEw.ToUpper) Then
                    If EditMode = True Then
                        Exit For
                    End If
                    _FrmMain.Archive.ShowMessageCore("", "Can not have same Label Twice ", MessageBar.MessageButtons.Ok, -1, -1, True)
                    Exit Sub
                End If

            Next
            If EditMode = False Then
                _FrmMain.Session2.BookmarkList.Rows.AddNew()
            End If
            ' SetValue writes to the current row, which is the freshly added row in add mode and
            ' the matched row in edit mode.
            _FrmMain.Session2.BookmarkList.SetValue(0, GetTopicBox.Text)

            If EditMode = True Then
                ' PageListSource is positioned on the old name the same way; the old value is read
                ' before overwriting so entries filed under it can be moved to the new name.
                For intBookMarks_Counter As Integer = 0 To _FrmMain.Session2.PageListSource.RowCount() - 1
                    _FrmMain.Session2.PageListSource.MoveTo(intBookMarks_Counter)
                    If (_FrmMain.Session2.PageListSource.Field(0).ToUpper) = (strBookMarkUrlNEw.ToUpper) Then
                        Exit For
                    End If
                Next
            Else
                _FrmMain.Session2.PageListSource.Rows.AddNew()
            End If
            strOldTopic = _FrmMain.Session2.PageListSource.Field(0)
            _FrmMain.Session2.PageListSource.SetValue(0, GetTopicBox.Text)

            If EditMode = False Then
                ' A new group gets one Initial entry appended to each of the two state lists.
                _FrmMain.GetLoadHost.ItemStates.Add(AppSettings.ItemState.Initial)
                _FrmMain.GetLoadHost.ViewStates.Add(AppSettings.ItemState.Initial)
            Else
                For intBookMarks_Counter As Integer = 0 To _FrmMain.Session2.SessionList.RowCount() - 1
                    _FrmMain.Session2.SessionList.MoveTo(intBookMarks_Counter)
                    ' This is an exact, case-sensitive comparison against the name read from
                    ' PageListSource; matching session entries are moved to the new name.
                    If _FrmMain.Session2.SessionList.Field(1) = strOldTopic Then
                        _FrmMain.Session2.SessionList.SetValue(1, GetTopicBox.Text)
                    End If
                Next
            End If

            ' All tables are persisted before the view is reloaded below.
            _FrmMain.Session2.SaveAll()

            ' Captured before the PageListSource view is reloaded, to reselect the same row in edit
            ' mode.
            If EditMode = True Then lvi_Selected_item = _FrmMain.GetLoadHost.GroupListView.SelectedItems(0).Index
            _FrmMain.Session2.PageListSource.View.Reload()
            If EditMode = False Then
                ' After a successful add, every item and view state is reset to Initial, and the
                ' last list item is selected and scrolled into view. The loop indexes ItemStates
                ' and ViewStates by list position, so each needs at least as many entries as the
                ' list has items.
                If _FrmMain.Session2.PageListSource.RowCount() > 0 Then
                    For intBookMarks_Counter As Integer = 0 To _FrmMain.GetLoadHost.GroupListView.Items.Count - 1

                        _FrmMain.GetLoadHost.ItemStates(intBookMarks_Counter) = AppSettings.ItemState.Initial
                        _FrmMain.GetLoadHost.ViewStates(intBookMarks_Counter) = AppSettings.ItemState.Initial
                    Next
                    _FrmMain.GetLoadHost.GroupListView.SelectedItems.Clear()
                    _FrmMain.GetLoadHost.GroupListView.Items(_FrmMain.GetLoadHost.GroupListView.Items.Count - 1).Selected = True
                    _FrmMain.GetLoadHost.GroupListView.Items(_FrmMain.GetLoadHost.GroupListView.Items.Count - 1).EnsureVisible()
                    _FrmMain.GetLoadHost.GroupListView.Invalidate()
                End If
            Else
                ' Reselects the row whose index was captured before the reload.
                _FrmMain.GetLoadHost.GroupListView.Items(lvi_Selected_item).Selected = True
                _FrmMain.GetLoadHost.GroupListView.Items(lvi_Selected_item).EnsureVisible()
            End If

            _FrmMain.GetSettingsModel.SearchBox.Text = String.Empty
            _FrmMain.GetSettingsModel.TopicSearchBox.Text = String.Empty

            Me.Visible = False
            _FrmMain.Browser.ReloadBookmarks()
        Catch ex As Exception
        Finally
            ' Runs after a successful save, a duplicate-name exit or an exception alike, restoring
            ' the cursor and the panel's own buttons.
            _FrmMain.Cursor = System.Windows.Forms.Cursors.Arrow
            GetSaveButton.Enabled = True
            cmd_CancelIt.Enabled = True
        End Try

    End Sub
    Private Sub bmlt_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            ' Visibility can change before AttachMainForm has been called, so the main form is
            ' checked first.
            If _FrmMain Is Nothing = False Then
                ' While the panel is shown, Enter and Escape on the main form press its save and
                ' cancel buttons; hiding the panel clears both.
                If Me.Visible = True Then
                    _FrmMain.AcceptButton = GetSaveButton.InnerButton
                    _FrmMain.CancelButton = cmd_CancelIt.InnerButton
                Else
                    _FrmMain.AcceptButton = Nothing
                    _FrmMain.CancelButton = Nothing
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enter on the main form confirms the panel as the save button does.
    ''' </summary>
    Friend Sub OnConfirm(ByVal sender As Object, ByVal e As System.EventArgs)
        cmd_SaveIt_Click(sender, e)
    End Sub
End Class
