' A search box that hands its text to the main form's AccountState.FindText, from the find button
' or from Enter on key-up. _isUpdating blocks re-entry and is always reset in Finally. The box
' also works with the main form's ctl_CMSDropdownMenu_A list. The Down arrow moves focus into that
' list, and Tab or ReplaceLastWord write a chosen entry's first word, followed by a dot, into the
' box. KeyDown, ProcessTabKey and Leave share the focus flags, so focus can come back after Tab
' accepts an entry. SetMainForm must be called first, since every handler uses the form.
Imports System.Drawing.Drawing2D

Public NotInheritable Class SearchBoxControl

    Dim agg_frmMainWindow As LordeTra.frmMain
    Dim X As Integer
    Dim Y As Integer = 0
    ''' <summary>
    ''' Set by ProcessTabKey after it accepts an entry. The next Leave consumes it to pull focus
    ''' back and then clears it.
    ''' </summary>
    Friend _restoreFocusPending As Boolean = False
    ''' <summary>
    ''' True while focus has gone into the dropdown list through the Down arrow. In that case Leave
    ''' does not mark the list as dismissed.
    ''' </summary>
    Friend KeyEventClicked As Boolean = False
    Friend _listDismissed As Boolean = False
    ''' <summary>
    ''' While True, the next Leave skips its focus handling. Leave always clears it, so it lasts for
    ''' one Leave only.
    ''' </summary>
    Friend _skipEnterHandling As Boolean = False
    Friend _isUpdating As Boolean = False
    Sub New()
        InitializeComponent()
    End Sub
    Public Sub SetMainForm(ByVal agg_Parent As LordeTra.frmMain)
        agg_frmMainWindow = agg_Parent
    End Sub

    Friend Sub OnFindItClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Find_FindIt.Click
        If _isUpdating = True Then Exit Sub
        Try
            ' The Finally block restores the cursor and the flag on every exit, including the Exit
            ' Sub and any exception.
            agg_frmMainWindow.Cursor = Cursors.WaitCursor

            If _isUpdating = False Then
                _isUpdating = True
                agg_frmMainWindow.Browser.Make_Search_Visible(False)
                agg_frmMainWindow.AccountState.FindText(txt_Find_Text.Text)
                _isUpdating = False
            End If
            Exit Sub
        Catch ex As Exception

        Finally
            agg_frmMainWindow.Cursor = Cursors.Arrow
            _isUpdating = False
        End Try
    End Sub
#Region "KeyEvents"

    ''' <summary>
    ''' Tab accepts the selected suggestion only when the dropdown is open and lists real entries
    ''' rather than the "Press &lt;Enter&gt;" hint. _restoreFocusPending is set before the base Tab
    ''' handling moves focus on, so the Leave handler brings it back.
    ''' </summary>
    Protected Overrides Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        If agg_frmMainWindow.ctl_CMSDropdownMenu_A.Visible = True And agg_frmMainWindow.ctl_CMSDropdownMenu_A.lst_DropdownList.Items.Count > 0 Then
            If agg_frmMainWindow.ctl_CMSDropdownMenu_A.lst_DropdownList.Items(0).Text.StartsWith("Press <Enter>") = False AndAlso agg_frmMainWindow.ctl_CMSDropdownMenu_A.lst_DropdownList.SelectedItems.Count > 0 Then
                Dim STR_String As String = agg_frmMainWindow.ctl_CMSDropdownMenu_A.lst_DropdownList.SelectedItems(0).Text
                Dim STR_After As String
                Dim Arr_Str() As String = STR_String.Split(" ")
                ' The kept prefix is the first Y characters. With Y at 0, text "ab" and the entry
                ' "bar baz" give "bar.".
                STR_After = txt_Find_Text.Text.Substring(0, Y) + Arr_Str(0) + "."
                txt_Find_Text.Text = STR_After
                agg_frmMainWindow.ctl_CMSDropdownMenu_A.Visible = False
                _restoreFocusPending = True
                ' The base call still moves focus on. Return Nothing converts to False for a
                ' Boolean, so every path returns False.
                MyBase.ProcessTabKey(forward)
                Return False
            Else
                MyBase.ProcessTabKey(forward)
                Return Nothing
            End If
        Else
            MyBase.ProcessTabKey(forward)
            Return Nothing
        End If
    End Function

    Private Sub txt_Find_Text_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Find_Text.Enter
        Try
            KeyEventClicked = False
            _listDismissed = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_Find_Text_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Find_Text.KeyDown
        Try
            ' KeyEventClicked is set before the focus move, so the Leave raised by that move does
            ' not set _listDismissed.
            If e.KeyCode = Keys.Down Then
                _listDismissed = False
                KeyEventClicked = True
                agg_frmMainWindow.ctl_CMSDropdownMenu_A.lst_DropdownList.Focus()
                Return
            End If
            ' Enter does nothing on key-down; the search runs from the KeyUp handler.
            If e.KeyCode = Keys.Enter Then

                Return
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_Find_Text_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Find_Text.KeyUp
        If _isUpdating = True Then Exit Sub
        Try
            If e.KeyCode = Keys.Enter Then
                _isUpdating = True
                agg_frmMainWindow.AccountState.FindText(txt_Find_Text.Text)
                _isUpdating = False
                Exit Sub
            End If
        Catch ex As Exception

        Finally
            _isUpdating = False
        End Try
    End Sub

    Private Sub txt_Find_Text_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Find_Text.Leave
        Try

            If _skipEnterHandling = False Then
                ' This is the Leave caused by Tab inside ProcessTabKey. It takes focus back and
                ' puts the caret after the accepted word.
                If _restoreFocusPending = True Then
                    txt_Find_Text.Focus()
                    txt_Find_Text.SelectionStart = txt_Find_Text.Text.Length
                    _restoreFocusPending = False
                Else
                    ' Focus left by some other route than the Down arrow, so the list counts as
                    ' dismissed.
                    If KeyEventClicked = False Then
                        _listDismissed = True
                    End If
                End If
            End If
            _skipEnterHandling = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_Find_Text_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Find_Text.TextChanged

    End Sub

#End Region

    Friend Sub ReplaceLastWord(ByVal str_New_String As String)
        Try
            Dim i As Integer
            Dim Arr_Words As String()
            If txt_Find_Text.Text.Length = 0 Then
                txt_Find_Text.Text = str_New_String
                Exit Sub
            End If
            ' The last dot or space before the word becomes a dot. For example, "foo ba" with "bar
            ' baz" gives "foo.bar.", and "ab" with no separator gives "x." for "x y".
            For i = txt_Find_Text.Text.Length - 1 To 0 Step -1
                ' The scan stops at the first dot or space from the right, or at index 0. If index
                ' 0 is itself a dot, the prefix is just ".", so ".ab" with "bar baz" gives
                ' ".bar.".
                If txt_Find_Text.Text.Substring(i, 1) = "." Or txt_Find_Text.Text.Substring(i, 1) = " " Or i = 0 Then
                    Arr_Words = str_New_String.Split(" ")
                    Dim sKept As String = ""
                    If txt_Find_Text.Text.Substring(i, 1) = "." Or txt_Find_Text.Text.Substring(i, 1) = " " Then sKept = txt_Find_Text.Text.Substring(0, i) + "."
                    txt_Find_Text.Text = (sKept + Arr_Words(0)).Trim + "."
                    Exit For
                End If
            Next
            agg_frmMainWindow.ctl_CMSDropdownMenu_A.Visible = False
            ' A start beyond the text length places the caret at the end of the text.
            txt_Find_Text.SelectionStart = txt_Find_Text.Text.Length + 1
            txt_Find_Text.Focus()
        Catch ex As Exception

        End Try
    End Sub

End Class
