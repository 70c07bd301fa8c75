''' <summary>
''' Drives a find bar over the main form's ParseRichTextBox. Show attaches the panel to a frmMain,
''' places it near the box and wires Enter and Escape to its Find and Cancel buttons. Find and Prev
''' scan the box text without regard to case, forward or backward from the current selection,
''' highlight one match at a time and remember it in intLastFoundIndex and intLastFoundIndexLen so
''' the next step can repaint it as visited. Find All paints every match and reports the count.
''' intLastFindIndex and bolMovingPrev carry the position between clicks and are rewound by
''' ResetSearch, by Show and by any edit of the search text; Show must run before any button handler
''' because each one reads frm.
''' </summary>
Public NotInheritable Class FindPanel2
#Region " Declarations "
    ''' <summary>
    ''' Font name handed to ColorPanel.DS_PaintBG on every repaint of the drop-shadow control.
    ''' </summary>
    Private strOrigFontName As String = "Tahoma"
    ''' <summary>
    ''' Position anchor for searching; 0 means the start of the text. After a match it holds the
    ''' highlight start plus 2, and Prev treats 0 as the signal to clear the old highlight.
    ''' </summary>
    Dim intLastFindIndex As Integer = 0
    ''' <summary>
    ''' Start of the match currently highlighted in yellow, or -1 when there is none; Find and Prev
    ''' repaint that range White on AppSettings.ColorAccentDark before highlighting the next one.
    ''' </summary>
    Dim intLastFoundIndex As Integer = -1
    ''' <summary>
    ''' Length of that highlighted range, the search length + 2 (Find All uses + 1), or -1 when
    ''' there is none.
    ''' </summary>
    Dim intLastFoundIndexLen As Integer = -1
    ''' <summary>
    ''' Owning main form, set only by Show; every handler reads it, so a click before Show throws
    ''' and the exception is swallowed by that handler's Catch.
    ''' </summary>
    Dim frm As LordeTra.frmMain
    ''' <summary>
    ''' Set while a search handler runs so a second click is skipped; each handler clears it on
    ''' success and in its Catch.
    ''' </summary>
    Dim bolAlreadyFiring As Boolean = False
    ''' <summary>
    ''' When True, the next Find scans from index 0 instead of after the selection; it is set after
    ''' Find wraps or finds nothing and cleared by the next Find and by every rewind.
    ''' </summary>
    Dim bolMovingPrev As Boolean = False
#End Region
#Region " Sub: OnPaint "
    ''' <summary>
    ''' Paint errors are swallowed so a failure in DS_PaintBG never escapes the paint event.
    ''' </summary>
    Private Sub OnPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ctl__DropShadow1.Paint
        Try
            ColorPanel.DS_PaintBG(e, Me.strOrigFontName, Me.Width, 12)
        Catch ex As Exception
        Finally
        End Try
    End Sub
#End Region

#Region " Sub: ResetSearch "
    ''' <summary>
    ''' Rewinds the search to the start of the text; the remembered highlight in intLastFoundIndex
    ''' is kept, so the next Find still repaints it as visited.
    ''' </summary>
    Friend Sub ResetSearch()
        Try
            intLastFindIndex = 0
            bolMovingPrev = False
        Catch ex As Exception
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Attaches the panel to frmThis and makes it the visible, focused search box, always rewinding
    ''' the search position.
    ''' </summary>
    Friend Overloads Sub Show(ByVal frmThis As LordeTra.frmMain)
        Try
            intLastFindIndex = 0
            frm = frmThis

            ' As a child of the main form, the panel's bounds below are measured in the form's
            ' client coordinates.
            Me.Parent = frm
            Dim tmpPoint As Point = PaintHelper.GetAbsolutePosition(frm.ParseRichTextBox)
            ' SetBounds takes x, y, width, height, so this value is the horizontal position: the
            ' box's X location plus its absolute X, shifted 45 pixels right.
            Dim newTop As Integer = frm.ParseRichTextBox.Location.X + tmpPoint.X + 45
            ' Vertical position is the box's Y location plus its absolute Y plus its height, less
            ' 10; for example 50 + 80 + 300 - 10 gives 420.
            Dim newLeft As Integer = (frm.ParseRichTextBox.Location.Y + tmpPoint.Y + frm.ParseRichTextBox.Height) - 10
            Me.SetBounds(newTop, newLeft, 325, 121)

            Me.BringToFront()
            ' With these set, pressing Escape on the form clicks Cancel and pressing Enter clicks
            ' Find.
            frm.CancelButton = cmd_Find_Cancel.Button
            frm.AcceptButton = cmd_Find_Find.Button
            Me.Visible = True
            Me.Enabled = True
            lbl_NoMatches.Visible = False
            txt_Find.Focus()
            ' Keeps the search box's selection visible after focus moves to the rich text box.
            txt_Find.HideSelection = False
            frm.Refresh()
            ' The buttons follow the search text carried over from the last use: all disabled when
            ' it is empty, all enabled with the Find image otherwise.
            If txt_Find.Text = String.Empty Then
                cmd_Find_All.Enabled = False
                cmd_Find_Find.Enabled = False
                cmd_Find_Prev.Enabled = False
            Else
                cmd_Find_All.Enabled = True
                cmd_Find_Find.Enabled = True
                cmd_Find_Find.Image = ImageResources.GetBitmapResource38()
                cmd_Find_Prev.Enabled = True
            End If
            bolMovingPrev = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Finds the next match after the current selection, ignoring case, and wraps to the start once
    ''' the end is passed.
    ''' </summary>
    Private Sub cmd_Find_Find_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Find_Find.Click
        Try
            ' A click while another search is marked as running is skipped, though the cursor is
            ' still reset below.
            If Not bolAlreadyFiring Then
                bolAlreadyFiring = True
                frm.Cursor = Cursors.WaitCursor

                lbl_NoMatches.Visible = False

                Dim blueColor As Drawing.Color = New Drawing.Color
                Dim defColor As Drawing.Color = New Drawing.Color
                ' With an empty box, only the message is shown and the search position is left as
                ' it was.
                If frm.ParseRichTextBox.Text.Length = 0 Then
                    lbl_NoMatches.Text = "No Matches Found"
                    lbl_NoMatches.Visible = True
                Else
                    ' The wrap test is true once the anchor passes length - find length - 2. With
                    ' 100 characters and "abc" the limit is 95, so an anchor of 96 wraps, the old
                    ' highlight is repainted as visited and the next scan starts from 0.
                    If intLastFindIndex > frm.ParseRichTextBox.Text.Length - 1 - txt_Find.Text.Length - 1 Then
                        intLastFindIndex = 0
                        If intLastFoundIndex > -1 Then
                            frm.ParseRichTextBox.SelectionStart = intLastFoundIndex
                            frm.ParseRichTextBox.SelectionLength = intLastFoundIndexLen
                            frm.ParseRichTextBox.SelectionColor = Drawing.Color.White
                            frm.ParseRichTextBox.SelectionBackColor = AppSettings.ColorAccentDark
                        End If
                        intLastFoundIndex = -1
                        intLastFoundIndexLen = -1
                        bolMovingPrev = True
                    End If
                    Dim bolMatch As Boolean = False
                    Dim strSearchText As String = frm.ParseRichTextBox.Text
                    Dim strFind As String = txt_Find.Text

                    ' A highlight starts one character before its match, so SelectionStart + 2
                    ' lands one past the previous match: a match at 10 is selected from 9, and the
                    ' next scan begins at 11.
                    Dim intStart As Integer = frm.ParseRichTextBox.SelectionStart + 2
                    If bolMovingPrev Then
                        intStart = 0
                    End If
                    bolMovingPrev = False
                    ' At the very start no character precedes a highlight, so the scan starts at
                    ' 0, or at 1 if something is selected there.
                    If frm.ParseRichTextBox.SelectionStart = 0 Then
                        intStart = 0
                        If frm.ParseRichTextBox.SelectionLength > 0 Then
                            intStart += 1
                        End If
                    End If
                    ' The upper bound keeps Substring inside the text; when the search text is
                    ' longer than the box text the loop does not run and the no-match branch
                    ' follows.
                    For intCount As Integer = intStart To strSearchText.Length - strFind.Length
                        ' Both sides are upper-cased, so the comparison ignores case.
                        If (strSearchText.Substring(intCount, strFind.Length).ToUpper = strFind.ToUpper) Then
                            ' The previous yellow match is recolored White on ColorAccentDark to
                            ' mark it as visited before the new match is highlighted.
                            If intLastFoundIndex > -1 Then
                                frm.ParseRichTextBox.SelectionStart = intLastFoundIndex
                                frm.ParseRichTextBox.SelectionLength = intLastFoundIndexLen
                                frm.ParseRichTextBox.SelectionColor = Drawing.Color.White
                                frm.ParseRichTextBox.SelectionBackColor = AppSettings.ColorAccentDark
                            End If

                            ' The highlight takes one character on each side of the match, search
                            ' length + 2 long, with its start clamped at 0 when the match is at
                            ' the first character.
                            Dim tmpStart As Integer = 0
                            If intCount > 0 Then
                                tmpStart = intCount - 1
                            End If

                            frm.ParseRichTextBox.SelectionStart = tmpStart
                            frm.ParseRichTextBox.SelectionLength = strFind.Length + 2
                            frm.ParseRichTextBox.SelectionBackColor = Drawing.Color.Yellow
                            frm.ParseRichTextBox.SelectionColor = Drawing.Color.Black
                            frm.ParseRichTextBox.ScrollToCaret()

                            ' GetLineFromCharIndex counts lines from 0, and the line combo shows
                            ' that value for the highlight start.
                            frm.TextGroupState.cmb_Lines.Text = CStr(frm.ParseRichTextBox.GetLineFromCharIndex(tmpStart))

                            intLastFoundIndexLen = strFind.Length + 2
                            intLastFoundIndex = tmpStart
                            ' The stored anchor is the highlight start + 2, the same offset used
                            ' for intStart above.
                            intLastFindIndex = tmpStart + 2
                            cmd_Find_Find.Image = ImageResources.GetBitmapResource38()
                            cmd_Find_Prev.Enabled = True
                            bolMatch = True
                            Exit For
                        End If
                    Next
                    ' When nothing matched from the start point, bolMovingPrev makes the next Find
                    ' begin at index 0.
                    If Not bolMatch Then
                        lbl_NoMatches.Text = "No Matches Found"
                        lbl_NoMatches.Visible = True
                        intLastFindIndex = 0
                        bolMovingPrev = True
                    End If
                End If
                bolAlreadyFiring = False
            End If
            frm.Cursor = Cursors.Arrow
        Catch ex As Exception
            bolAlreadyFiring = False
            frm.Cursor = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Only calls frm.Browser.FocustheEditor; the panel's visibility is not changed here, and
    ''' errors are swallowed.
    ''' </summary>
    Private Sub cmd_Find_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Find_Cancel.Click
        Try
            frm.Browser.FocustheEditor()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Searches backward from just before the current selection toward the start of the text, using
    ''' the same highlight rules as Find.
    ''' </summary>
    Private Sub cmd_Find_Prev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Find_Prev.Click
        Try
            If Not bolAlreadyFiring Then
                bolAlreadyFiring = True
                frm.Cursor = Cursors.WaitCursor

                lbl_NoMatches.Visible = False

                Dim thisColor As Drawing.Color = New Drawing.Color
                bolMovingPrev = False
                Dim defColor As Drawing.Color = New Drawing.Color
                If frm.ParseRichTextBox.Text.Length = 0 Then
                    lbl_NoMatches.Text = "No Matches Found"
                    lbl_NoMatches.Visible = True
                Else
                    ' An anchor of 0 means no forward position is held, so the remembered
                    ' highlight is returned to the box's own background and WindowText and then
                    ' forgotten, leaving nothing to mark as visited.
                    If intLastFindIndex = 0 Then
                        intLastFindIndex = 0
                        If intLastFoundIndex <> -1 Then
                            frm.ParseRichTextBox.SelectionStart = intLastFoundIndex
                            frm.ParseRichTextBox.SelectionLength = intLastFoundIndexLen
                            frm.ParseRichTextBox.SelectionBackColor = frm.ParseRichTextBox.BackColor
                            frm.ParseRichTextBox.SelectionColor = SystemColors.WindowText
                            intLastFoundIndex = -1
                            intLastFoundIndexLen = -1
                        End If
                    End If
                    Dim bolMatch As Boolean = False
                    Dim strSearchText As String = frm.ParseRichTextBox.Text
                    Dim strFind As String = txt_Find.Text
                    ' Substring(0, 1) throws on empty search text, and the Catch then resets the
                    ' flag and cursor; TextChanged disables Prev on every edit, so Prev becomes
                    ' clickable again only after Find highlights a match or after Show.
                    Dim strFirstChar As String = txt_Find.Text.Substring(0, 1)
                    ' With the selection at 0 or 1 there is nowhere earlier to look, so the result
                    ' is "No Matches Found".
                    If frm.ParseRichTextBox.SelectionStart > 1 Then
                        ' The scan starts two characters before the selection, clamped so
                        ' Substring stays inside the text; a highlight selected from 9 starts the
                        ' scan at 7, skipping the match at 10 that it surrounds.
                        For intCount As Integer = Math.Min(frm.ParseRichTextBox.SelectionStart - 2, strSearchText.Length - strFind.Length) To 0 Step -1
                            If (strSearchText.Substring(intCount, strFind.Length).ToUpper = strFind.ToUpper) Then
                                If intLastFoundIndex > -1 Then
                                    frm.ParseRichTextBox.SelectionStart = intLastFoundIndex
                                    frm.ParseRichTextBox.SelectionLength = intLastFoundIndexLen
                                    frm.ParseRichTextBox.SelectionColor = Drawing.Color.White
                                    frm.ParseRichTextBox.SelectionBackColor = AppSettings.ColorAccentDark
                                End If
                                Dim tmpStart As Integer = 0
                                If intCount > 0 Then
                                    tmpStart = intCount - 1
                                End If
                                frm.ParseRichTextBox.SelectionStart = tmpStart
                                frm.ParseRichTextBox.SelectionLength = strFind.Length + 2
                                frm.ParseRichTextBox.SelectionBackColor = Drawing.Color.Yellow
                                frm.ParseRichTextBox.SelectionColor = Drawing.Color.Black
                                frm.ParseRichTextBox.ScrollToCaret()
                                frm.TextGroupState.cmb_Lines.Text = CStr(frm.ParseRichTextBox.GetLineFromCharIndex(tmpStart))

                                intLastFoundIndexLen = strFind.Length + 2
                                intLastFoundIndex = tmpStart
                                intLastFindIndex = tmpStart + 2
                                cmd_Find_Find.Image = ImageResources.GetBitmapResource38()
                                cmd_Find_Prev.Enabled = True
                                bolMatch = True
                                Exit For
                            End If
                        Next
                    End If
                    ' A failed Prev does not set bolMovingPrev, so the next Find still scans from
                    ' after the selection.
                    If Not bolMatch Then
                        lbl_NoMatches.Text = "No Matches Found"
                        lbl_NoMatches.Visible = True
                        intLastFindIndex = 0
                    End If
                End If
                bolAlreadyFiring = False
            End If
            frm.Cursor = Cursors.Arrow
        Catch ex As Exception
            bolAlreadyFiring = False
            frm.Cursor = Cursors.Arrow
        End Try
    End Sub


    ''' <summary>
    ''' Any edit rewinds the search; Find and Find All follow whether the text is empty, and Prev
    ''' stays off until Find highlights a match.
    ''' </summary>
    Private Sub txt_Find_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Find.TextChanged
        Try
            intLastFindIndex = 0
            bolMovingPrev = False
            cmd_Find_All.Enabled = (txt_Find.Text <> String.Empty)
            cmd_Find_Find.Enabled = (txt_Find.Text <> String.Empty)
            cmd_Find_Prev.Enabled = False
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Highlights every match, ignoring case, in ForestGreen with white text and reports how many
    ''' were found.
    ''' </summary>
    Private Sub cmd_Find_All_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Find_All.Click
        Try
            If Not bolAlreadyFiring Then
                bolAlreadyFiring = True
                frm.Cursor = Cursors.WaitCursor

                lbl_NoMatches.Visible = False
                Dim blueColor As Drawing.Color = New Drawing.Color
                Dim defColor As Drawing.Color = New Drawing.Color
                ' With an empty box the message is shown and the code continues; the loop below
                ' then runs no iterations and the no-match branches repeat the message.
                If frm.ParseRichTextBox.Text.Length = 0 Then
                    lbl_NoMatches.Text = "No Matches Found"
                    lbl_NoMatches.Visible = True
                End If

                Dim bolMatch As Boolean = False
                Dim strSearchText As String = frm.ParseRichTextBox.Text
                Dim strFind As String = txt_Find.Text
                Dim strFirstChar As String = txt_Find.Text.Substring(0, 1)
                ' Scanning always starts at 0; the For bounds are read once, so changing
                ' intLastFindIndex inside the loop does not move the scan.
                intLastFindIndex = 0
                Dim tmpStart As Integer = 0
                Dim intStartOn As Integer = 0
                For intCount As Integer = intLastFindIndex To strSearchText.Length - strFind.Length
                    If (strSearchText.Substring(intCount, strFind.Length).ToUpper = strFind.ToUpper) Then
                        ' On the first match (bolMatch still False), the highlight begins at the
                        ' match itself. After that it begins one character before the match, with
                        ' length search length + 1.
                        If Not bolMatch Then
                            tmpStart = intCount
                        Else
                            tmpStart = intCount - 1
                        End If
                        frm.ParseRichTextBox.SelectionStart = tmpStart
                        frm.ParseRichTextBox.SelectionLength = strFind.Length + 1
                        frm.ParseRichTextBox.SelectionBackColor = Drawing.Color.ForestGreen
                        frm.ParseRichTextBox.SelectionColor = Drawing.Color.White
                        ' On the first match (bolMatch still False), the box scrolls to it and
                        ' it becomes the remembered highlight.
                        If Not bolMatch Then
                            ' A first match at 12 stores 11 as both the anchor and the remembered
                            ' highlight start; a first match at 0 stores -1, which Find and Prev
                            ' treat as no highlight.
                            intLastFindIndex = intCount - 1
                            frm.ParseRichTextBox.ScrollToCaret()
                            frm.TextGroupState.cmb_Lines.Text = CStr(frm.ParseRichTextBox.GetLineFromCharIndex(intLastFindIndex))

                            intLastFoundIndexLen = strFind.Length + 1
                            intLastFoundIndex = intLastFindIndex
                        End If
                        ' This is rewritten on every match but reads intLastFindIndex, which only
                        ' the first match sets, so it ends as that first match's line plus 1.
                        frm.TextGroupState.cmb_Lines.Text = CStr(frm.ParseRichTextBox.GetLineFromCharIndex(intLastFindIndex) + 1)

                        bolMatch = True
                        ' The scan advances one character at a time, so overlapping matches each
                        ' count: "aa" in "aaaa" gives 3.
                        intStartOn += 1
                    End If
                Next
                If Not bolMatch Then
                    lbl_NoMatches.Text = "No Matches Found"
                    lbl_NoMatches.Visible = True
                    intLastFindIndex = 0
                End If
                ' Based on the match count, this branch shows the same message as the one above
                ' when nothing matched.
                If intStartOn = 0 Then
                    lbl_NoMatches.Text = "No Matches Found"
                    lbl_NoMatches.Visible = True
                    frm.ParseRichTextBox.SelectionStart = 0
                Else
                    lbl_NoMatches.Text = intStartOn.ToString & " Matches found"
                    ' The caret is left at the last match's highlight start.
                    frm.ParseRichTextBox.SelectionStart = tmpStart
                    lbl_NoMatches.Visible = True
                End If
            End If
            bolAlreadyFiring = False
            frm.Cursor = Cursors.Arrow
        Catch ex As Exception
            bolAlreadyFiring = False
            frm.Cursor = Cursors.Arrow
        End Try
    End Sub

    ' The preview's Find menu opens the panel, and a new file selection rewinds the search.
    Friend Sub ShowFind(ByVal frmThis As LordeTra.frmMain)
        Show(frmThis)
    End Sub

    ''' <summary>
    ''' Only rewinds the search; nothing is reordered here.
    ''' </summary>
    Friend Sub Sort()
        ResetSearch()
    End Sub
End Class
