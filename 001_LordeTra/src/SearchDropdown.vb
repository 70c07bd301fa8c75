''' <summary>
''' The word list that drops down under the browser's find box (frmMain ctl_CMSDropdownMenu_A,
''' reached by the word search as SearchPopup). Down in the box moves into the list; choosing a
''' word (double-click or Enter) puts it into the box through SearchBoxControl.ReplaceLastWord.
''' The dismissed flag is the box's own: the box sets it when it loses focus to anything but the
''' list, and the word search skips one run and clears it.
''' </summary>
Public Class SearchDropdown
    Inherits UserControl

    Friend WithEvents lst_DropdownList As ListView
    Private _box As SearchBoxControl

    Public Sub New()
        lst_DropdownList = New ListView()
        lst_DropdownList.Dock = DockStyle.Fill
        lst_DropdownList.View = View.List
        lst_DropdownList.MultiSelect = False
        lst_DropdownList.HideSelection = False
        Controls.Add(lst_DropdownList)
        Size = New Size(240, 120)
        Visible = False
    End Sub

    ''' <summary>The find box this list completes.</summary>
    Friend Sub AttachTo(ByVal box As SearchBoxControl)
        _box = box
    End Sub

    Friend Property IsDismissed() As Boolean
        Get
            Return _box IsNot Nothing AndAlso _box._listDismissed
        End Get
        Set(ByVal value As Boolean)
            If _box IsNot Nothing Then _box._listDismissed = value
        End Set
    End Property

    Private Sub lst_DropdownList_ItemActivate(ByVal sender As Object, ByVal e As EventArgs) Handles lst_DropdownList.ItemActivate
        If _box IsNot Nothing AndAlso lst_DropdownList.SelectedItems.Count > 0 Then
            _box.ReplaceLastWord(lst_DropdownList.SelectedItems(0).Text)
        End If
    End Sub

End Class
