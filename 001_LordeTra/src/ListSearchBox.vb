''' <summary>
''' Finds rows in the main form's right list view whose text contains the typed search text,
''' ignoring case, and moves from one match to the next. ShowSearchBox sizes, places and shows the
''' search panel only when it is hidden, and restarts the search from row 0. FindNextMatch selects
''' the next match from SearchIndex, wraps to the first row once, and shows a not-found panel when
''' nothing matches. IsSearching blocks re-entry while DoEvents runs.
''' </summary>
Friend NotInheritable Class ListSearchBox


#Region "Deklarationen"
    Private MainForm As LordeTra.frmMain
    ''' <summary>
    ''' The row the next search starts from; it is set to one past the last match.
    ''' </summary>
    Private SearchIndex As Integer

    ''' <summary>
    ''' True while FindNextMatch runs, so a nested call during DoEvents returns at once.
    ''' </summary>
    Private IsSearching As Boolean = False

#End Region

#Region "Konstruktor"
    Public Sub New(ByVal owner As LordeTra.frmMain)
        Try

            Me.MainForm = owner

        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "Öffentliche Funktionen"
    Friend Sub ShowSearchBox()
        Try
            If Not Me.MainForm._ufm_ReplaceMyText.Visible Then
                Me.MainForm._ufm_ReplaceMyText.Parent = Me.MainForm

                ' Example with tab pages at (0,30), screen point (200,100) and height 400: the
                ' panel lands at X 245, Y 30+100-114+400+10 = 426, so its bottom sits near the
                ' tabs' bottom.
                Me.MainForm._ufm_ReplaceMyText.Width = 284
                Me.MainForm._ufm_ReplaceMyText.Height = 114

                Dim location As New Point

                location = PaintHelper.PointOnScreen(Me.MainForm._tabPages)
                Dim posX As Integer = Me.MainForm._tabPages.Location.X + location.X + 45
                Dim posY As Integer = Me.MainForm._tabPages.Location.Y + location.Y - Me.MainForm._ufm_ReplaceMyText.Height + Me.MainForm._tabPages.Height + 10

                Me.MainForm._ufm_ReplaceMyText.SetBounds(posX, posY, Me.MainForm._ufm_ReplaceMyText.Size.Width, Me.MainForm._ufm_ReplaceMyText.Size.Height)


                Me.MainForm._ufm_ReplaceMyText.BringToFront()

                Me.MainForm._ufm_ReplaceMyText._tbLastWord.Focus()
                Me.MainForm._ufm_ReplaceMyText._tbLastWord.HideSelection = False

                Me.MainForm.CancelButton = Me.MainForm._ufm_ReplaceMyText._btnCancel.InnerButton
                ' AcceptButton is set and then cleared, so Enter clicks no form default button.
                Me.MainForm.AcceptButton = Me.MainForm._ufm_ReplaceMyText._btnLastWordNext.InnerButton

                Me.MainForm.AcceptButton = Nothing

                Me.MainForm._ufm_ReplaceMyText.Visible = True
                Me.MainForm._ufm_ReplaceMyText.Enabled = True
                Me.SearchIndex = 0
                Me.MainForm._ufm_ReplaceMyText._pnlReplaceEventNotFound.Visible = False
            End If

        Catch ex As Exception

        End Try
    End Sub
    Friend Sub FindNextMatch()
        If Me.IsSearching = True Then Exit Sub
        Me.IsSearching = True
        Try
            If Not Me.MainForm._ufm_ReplaceMyText.Visible Then Me.ShowSearchBox()

            Dim zu_ersetzendes_element As String = Me.MainForm._ufm_ReplaceMyText._tbLastWord.Text
            Dim NotContinue As Boolean = False

            While Not NotContinue
                Dim i As Integer = 0

                For i = Me.SearchIndex To Me.MainForm.RightListView.Items.Count - 1
                    ' The Contains test covers the equality test. An empty search text matches
                    ' every row, because Contains of an empty string is true.
                    If Me.MainForm.RightListView.Items(i).Text.ToUpper = zu_ersetzendes_element.ToUpper Or Me.MainForm.RightListView.Items(i).Text.ToUpper.Contains(zu_ersetzendes_element.ToUpper) Then

                        ' Clears the selection at _listState.SelectedIndex before selecting the
                        ' match.
                        Me.MainForm.RightListView.Items(Me.MainForm._listState.SelectedIndex).Selected = False
                        Me.MainForm.RightListView.Items(i).Selected = True
                        ' Lets the new selection repaint; IsSearching keeps this from starting a
                        ' second search.
                        Application.DoEvents()

                        Me.MainForm._ufm_ReplaceMyText._tbLastWord.Focus()
                        Me.SearchIndex = i + 1
                        NotContinue = True
                        Exit For

                    End If

                Next

                If Not NotContinue Then
                    ' A full pass ends with i equal to the row count. The search stops if it began
                    ' at row 0; otherwise it wraps once. Example: with 5 rows, a start at 3 and a
                    ' match only at 1, rows 3–4 fail, it restarts at 0, finds row 1, and
                    ' SearchIndex becomes 2.
                    If i = Me.MainForm.RightListView.Items.Count And Me.SearchIndex = 0 Then Exit While
                    Me.SearchIndex = 0
                End If
            End While


            If NotContinue = False Then
                Me.MainForm._ufm_ReplaceMyText._pnlReplaceEventNotFound.Visible = True
            Else
                Me.MainForm._ufm_ReplaceMyText._pnlReplaceEventNotFound.Visible = False

            End If

        Catch ex As Exception

        Finally
            ' Runs even after an exception, so later searches are not blocked.
            Me.IsSearching = False
        End Try

    End Sub

#End Region

#Region "Other Names"

    Friend Sub ShowFindPanel()
        ShowSearchBox()
    End Sub

    ' The directory toolbar's "Find text" button starts the search over: the next match is
    ' looked for from the first item, and the not-found notice goes.
    Friend Sub Clear()
        Me.SearchIndex = 0
        Me.MainForm._ufm_ReplaceMyText._pnlReplaceEventNotFound.Visible = False
    End Sub

#End Region
End Class
