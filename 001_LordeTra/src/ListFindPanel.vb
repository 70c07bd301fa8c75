''' <summary>
''' The find box over the directory list (frmMain grp_ListFind, reached as _ufm_ReplaceMyText,
''' FindPanel, ZoomPanel and UcNav). frmMain.CacheState (ListSearchBox) places and shows it and does the
''' search: Next (or Enter) selects the next row of frmMain.RightListView whose text contains the
''' typed text, and the not-found line shows when no row does. Cancel (or Esc) hides the box.
''' </summary>
Public Class ListFindPanel
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents _tbLastWord As TextBox
    Friend WithEvents _btnLastWordNext, _btnCancel As HoverButtonControl
    Friend WithEvents _pnlReplaceEventNotFound As Panel
    ''' <summary>DirectoryPanel's and DirectoryToolbar's names for the text box.</summary>
    Friend WithEvents FindTextBox, PathTextB As TextBox

    Public Sub New()
        _tbLastWord = New TextBox()
        _tbLastWord.SetBounds(10, 10, 260, 22)
        _btnLastWordNext = New HoverButtonControl()
        _btnLastWordNext.SetBounds(10, 40, 125, 30)
        _btnLastWordNext.InnerButton().Text = "Next"
        _btnCancel = New HoverButtonControl()
        _btnCancel.SetBounds(145, 40, 125, 30)
        _btnCancel.InnerButton().Text = "Cancel"
        _pnlReplaceEventNotFound = New Panel()
        _pnlReplaceEventNotFound.SetBounds(10, 76, 260, 24)
        _pnlReplaceEventNotFound.Controls.Add(New Label() With {.Text = "Not found.", .Dock = DockStyle.Fill})
        _pnlReplaceEventNotFound.Visible = False
        Controls.AddRange(New Control() {_tbLastWord, _btnLastWordNext, _btnCancel, _pnlReplaceEventNotFound})
        Size = New Size(284, 114)
        FindTextBox = _tbLastWord
        PathTextB = _tbLastWord
        AddHandler _btnLastWordNext.InnerButton().Click, AddressOf NextClick
        AddHandler _btnCancel.InnerButton().Click, AddressOf CancelClick
    End Sub

    Public Sub SetMainForm(ByVal frm As LordeTra.frmMain)
        _mainForm = frm
    End Sub

    Private Sub NextClick(ByVal sender As Object, ByVal e As EventArgs)
        _mainForm.CacheState.FindNextMatch()
    End Sub

    Private Sub CancelClick(ByVal sender As Object, ByVal e As EventArgs)
        Visible = False
        _mainForm.RightListView.Focus()
    End Sub

    Private Sub _tbLastWord_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _tbLastWord.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            NextClick(sender, e)
        ElseIf e.KeyCode = Keys.Escape Then
            e.SuppressKeyPress = True
            CancelClick(sender, e)
        End If
    End Sub

End Class
