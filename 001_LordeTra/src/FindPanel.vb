''' <summary>
''' List of find results that switches the preview to the tab named by the selected item and hands
''' focus to that tab's web view. Tab, double-click and leaving the list all navigate. The Tab and
''' double-click paths set one-shot flags that the next Leave consumes, so focus leaving the list
''' after those actions does not navigate a second time.
''' </summary>
Public NotInheritable Class FindPanel
    Friend SuppressEnter As Boolean = False
    Private bml_IsStepByMoues As Boolean = False
    Friend FromList As Boolean = False
    Private _FrmMain As LordeTra.frmMain
    Public Sub AttachMainForm(ByVal xForm As LordeTra.frmMain)
        _FrmMain = xForm
    End Sub
    Protected Overrides Function ProcessTabKey(ByVal BoolBlank As Boolean) As Boolean
        Try
            ' Tells the Leave handler, raised when focus moves to the web view below, to skip its
            ' own navigation.
            SuppressEnter = True
            _FrmMain.PreviewForm.GoToMarkedTab(GetFindListView.SelectedItems(0).Text)
            _FrmMain.PreviewForm.IsTabbing = True
            ' DoEvents lets the tab switch be processed before focus moves to the active web view.
            System.Windows.Forms.Application.DoEvents()
            _FrmMain.ActiveControl = _FrmMain.PreviewForm.ActiveWeb
            _FrmMain.PreviewForm.IsFocusing = True
            _FrmMain.PreviewForm.ActiveWeb.Focus()
        Catch ex As Exception
        End Try
    End Function
    Private Sub lvw_find_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetFindListView.DoubleClick
        Try
            bml_IsStepByMoues = True
            _FrmMain.PreviewForm.GoToMarkedTab(GetFindListView.SelectedItems(0).Text)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub lvw_find_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetFindListView.Enter
        Try

        Catch ex As Exception
        End Try
    End Sub

    Private Sub lvw_find_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GetFindListView.KeyDown
    End Sub

    Private Sub lvw_find_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetFindListView.Leave

        Try
            ' Each flag is cleared as it is consumed, so only one Leave is skipped per Tab or
            ' double-click.
            If SuppressEnter = True Then
                SuppressEnter = False
                Exit Sub
            End If
            If bml_IsStepByMoues = True Then
                bml_IsStepByMoues = False
                Exit Sub
            End If
            FromList = True


            _FrmMain.PreviewForm.GoToMarkedTab(GetFindListView.SelectedItems(0).Text)
            System.Windows.Forms.Application.DoEvents()
            _FrmMain.ActiveControl = _FrmMain.PreviewForm.ActiveWeb

            _FrmMain.PreviewForm.ActiveWeb.Focus()
        Catch ex As Exception
        End Try
    End Sub

End Class
