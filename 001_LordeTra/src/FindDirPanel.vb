''' <summary>
''' The folder search of the Find tab (frmMain grp_Dir_Find): the text typed selects the next row of
''' the directory list (frmMain.RightListView) whose path (column 1) contains it.
''' </summary>
Public Class FindDirPanel
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents FindTextBox As TextBox
    Friend WithEvents FindButton As Button

    Public Sub New()
        FindTextBox = New TextBox()
        FindTextBox.Dock = DockStyle.Fill
        FindButton = New Button()
        FindButton.Text = "Find"
        FindButton.Dock = DockStyle.Right
        Controls.Add(FindTextBox)
        Controls.Add(FindButton)
        Height = FindTextBox.Height + 4
    End Sub

    Public Sub SetMainForm(ByVal frm As LordeTra.frmMain)
        _mainForm = frm
    End Sub

    ''' <summary>Selects the next folder after the selected one whose path contains the text; False when none does.</summary>
    Friend Function FindNextFolder() As Boolean
        Dim list As ListView = _mainForm.RightListView
        If list Is Nothing OrElse FindTextBox.Text = String.Empty OrElse list.Items.Count = 0 Then Return False
        Dim start As Integer = 0
        If list.SelectedItems.Count > 0 Then start = list.SelectedItems(0).Index + 1
        For n As Integer = 0 To list.Items.Count - 1
            Dim item As ListViewItem = list.Items((start + n) Mod list.Items.Count)
            If item.SubItems.Count > 1 AndAlso item.SubItems(1).Text.IndexOf(FindTextBox.Text, StringComparison.OrdinalIgnoreCase) >= 0 Then
                item.Selected = True
                item.EnsureVisible()
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub FindButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FindButton.Click
        FindNextFolder()
    End Sub

    Private Sub FindTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles FindTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then FindNextFolder()
    End Sub

End Class
