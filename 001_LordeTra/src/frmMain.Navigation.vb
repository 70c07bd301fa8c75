Imports System.Drawing.Drawing2D

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '***********************************************************************************************

    '***********************************************************************************************


#Region "buttons click event"

    ''' <summary>
    ''' Toggles scanning on and off. Each branch clears one flag before it sets the other, so this
    ''' code never leaves SkipWaitRequested and ShowPromptRequested both at 1. VolatileWrite makes
    ''' each write visible to other threads as soon as it happens. The Alerts tab's stop-alerts
    ''' button pauses and resumes the background alert check through it.
    ''' </summary>
    Friend Sub OnFlashTick(ByVal sender As Object, ByVal e As EventArgs) Handles StopAlertsButton.Click

        Try

            If Not IsScanning Then

                IsScanning = True

                GetSettingsModel.ScanToolTip.SetToolTip(GetSettingsModel.ScanButton, "")

                GetSettingsModel.ScanButton.BackgroundImage = ImageResources.GetBitmapResource130()

                ToolTipHelper.SetToolTip(GetStartButton, "")

                GetStartButton.BackgroundImage = ImageResources.GetBitmapResource130()

                System.Threading.Thread.VolatileWrite(BookmarkStore.SkipWaitRequested, 0)

                System.Threading.Thread.VolatileWrite(BookmarkStore.ShowPromptRequested, 1)

                ' Without this return, the stop branch below would run straight away and undo the
                ' start.
                Return

            End If

            GetSettingsModel.ScanButton.BackgroundImage = ImageResources.GetBitmapResource129()

            IsScanning = False

            GetSettingsModel.ScanToolTip.SetToolTip(GetSettingsModel.ScanButton, "")

            ToolTipHelper.SetToolTip(GetStartButton, "")

            GetStartButton.BackgroundImage = ImageResources.GetBitmapResource129()

            ' The count label is cleared only when scanning stops.
            CountLabel2.Text = String.Empty

            System.Threading.Thread.VolatileWrite(BookmarkStore.ShowPromptRequested, 0)

            System.Threading.Thread.VolatileWrite(BookmarkStore.SkipWaitRequested, 1)

        Catch ex As Exception


        End Try

    End Sub

    Private Sub NavigateToDefaultSite(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim add As String = AppSettings.ResourceText99 + AppSettings.ResourceText115

            ' Holding Ctrl or Shift, or a Ctrl press still latched, opens the site in a new tab.
            ' The latch is cleared so it applies to one navigation only.
            If CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown Then

                CtrlPressed = False

                ActiveView.AddTab(Nothing, Nothing)

            End If

            ActiveView.SetCurrentUrl(add)

            ' A malformed or relative address makes the Uri constructor throw. The catch swallows
            ' it, so nothing loads, but SetCurrentUrl has already run.
            ActiveView.MainWebBrowser.Url = New System.Uri(add)

        Catch ex As Exception


        End Try

    End Sub

    Private Sub NavigateToCompanionSite(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim add As String = CStr(AppSettings.ResourceText99 & AppSettings.ResourceObject16)

            If CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown Then

                CtrlPressed = False

                ActiveView.AddTab(Nothing, Nothing)

            End If

            ActiveView.SetCurrentUrl(add)

            ActiveView.MainWebBrowser.Url = New System.Uri(add)

        Catch ex As Exception


        End Try

    End Sub

    Private Sub NavigateToMirrorSite(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim add As String = CStr(AppSettings.ResourceText99 & AppSettings.ResourceObject18)

            If CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown Then

                CtrlPressed = False

                ActiveView.AddTab(Nothing, Nothing)

            End If

            ActiveView.SetCurrentUrl(add)

            ActiveView.MainWebBrowser.Url = New System.Uri(add)

        Catch ex As Exception


        End Try

    End Sub

    Private Sub NavigateToBackupSite(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim add As String = CStr(AppSettings.ResourceText99 & AppSettings.ResourceObject17)

            If CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown Then

                CtrlPressed = False

                ActiveView.AddTab(Nothing, Nothing)

            End If

            ActiveView.SetCurrentUrl(add)

            ActiveView.MainWebBrowser.Url = New System.Uri(add)

        Catch ex As Exception


        End Try

    End Sub

    Private Sub NavigateToLocalPage(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim add As String = AppSettings.ResourceText96

            If CtrlPressed Or My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown Then

                CtrlPressed = False

                ActiveView.AddTab(Nothing, Nothing)

            End If

            ActiveView.SetCurrentUrl(add)

            ActiveView.MainWebBrowser.Url = New System.Uri(add)

        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Help > Upgrades: shows the update panel over the window; showing it runs its update check.
    ''' </summary>
    Private Sub CheckForUpdates(ByVal sender As Object, ByVal e As EventArgs)

        Try

            grp_Update.Location = New Point((ClientSize.Width - grp_Update.Width) \ 2, (ClientSize.Height - grp_Update.Height) \ 2)
            grp_Update.BringToFront()
            grp_Update.Visible = True


        Catch ex As Exception


        End Try

    End Sub

    Private Sub ApplyToolStripRenderer(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try

            ' This renderer is set on ToolStripManager, which is shared by the whole application.
            ' It applies to every tool strip that uses the manager render mode, not just this
            ' form's.
            ToolStripManager.Renderer = New CustomToolStripRenderer()

        Catch ex As Exception


        End Try

    End Sub

    Friend Sub ToggleOption(ByVal sender As Object, ByVal e As EventArgs)

        Try

            ' Copies the menu item's checked state into the setting and mirrors it onto the
            ' options checkbox.
            AppSettings.UpdateAvailable = IIf(GetCopyMenuItem.Checked, True, False)

            GetOptionsModel.chk_Horizontal.Checked = AppSettings.UpdateAvailable

            Call Me.FindState.SetPanelsCollapsed(False)

        Catch ex As Exception


        End Try

    End Sub

    Private Sub OnDrawTab(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)

        DrawTab(ResultTabs, e.Index, False)
    End Sub

#Region "Hover"

    ''' <summary>
    ''' A negative index draws nothing, which covers both -1 (no tab highlighted) and -2 (cursor
    ''' over no tab). The painting goes through CreateGraphics, so the next full repaint of the
    ''' control overwrites it.
    ''' </summary>
    Private Sub DrawTab(ByVal e As System.Windows.Forms.TabControl, ByVal index As Integer, _
                            ByVal hover As Boolean)

        If index > -1 Then
            Dim r As Rectangle = e.GetTabRect(index)
            Dim br As LinearGradientBrush = Nothing
            ' The fill is inset 2 px on the left and trimmed 1 px on the right. For a tab at X=10
            ' with width 80, it covers X=12 to 89.
            Dim rf As RectangleF = New RectangleF(r.Left + 2, r.Y + 0, r.Width - 3, _
                                                  r.Height - 0)
            If e.SelectedIndex = index Then
                br = New System.Drawing.Drawing2D.LinearGradientBrush(rf, Color.White, _
                                                                      Color.FromArgb(232, 232, 232), _
                                                                      LinearGradientMode.Vertical)
            Else

                br = New System.Drawing.Drawing2D.LinearGradientBrush(rf, Color.White, _
                    Color.FromArgb(170, 170, 170), LinearGradientMode.Vertical)
            End If

            ' The hover colours take priority over the selected and unselected colours.
            If hover = True Then

                br.Dispose()
                br = New System.Drawing.Drawing2D.LinearGradientBrush(rf, Color.FromArgb(255, 255, 255), _
                                                                      Color.LightGray, _
                                                                      LinearGradientMode.Vertical)

            End If

            Try

                Dim g As Graphics = e.CreateGraphics()

                Dim t As TabPage = e.TabPages(index)
                Try

                    g.FillRectangle(br, rf)

                    ' The text's vertical position comes from the tab height alone. A 20 px tab
                    ' puts it at y=5.
                    g.DrawString(t.Text, e.Font, Brushes.Black, r.X + 3, CInt(r.Height / 2 - 5))

                Catch ex As Exception

                Finally

                    br.Dispose()
                    g.Dispose()

                End Try

            Catch ex As Exception

            Finally

                br.Dispose()

            End Try

        End If
    End Sub

    Private Sub OnTabHover(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Try

            Dim r As Rectangle = New Rectangle()
            Dim TempIndex As Integer = GetTabIndexAt(ResultTabs.PointToClient(Cursor.Position), ResultTabs)

            ' Nothing needs repainting while the cursor stays over the same tab, or stays over no
            ' tab.
            If TempIndex = HoveredTabIndex Then
                Return
            End If

            ' Repaints the previously hovered tab without the highlight.
            If HoveredTabIndex > -1 Or TempIndex = -2 Then
                DrawTab(ResultTabs, HoveredTabIndex, False)
            End If

            ' The selected tab never gets the hover highlight.
            If Not ResultTabs.SelectedIndex = TempIndex And TempIndex > -1 Then
                DrawTab(ResultTabs, TempIndex, True)
            End If

            HoveredTabIndex = TempIndex

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns -2 when the point is over no tab, including when the control has no tabs. This keeps
    ''' it distinct from -1, which means no tab is highlighted.
    ''' </summary>
    Private Function GetTabIndexAt(ByVal p As Point, ByVal con As TabControl) As Integer
        Dim tIndex As Integer = 0
        For tIndex = 0 To con.TabCount - 1
            Dim r As Rectangle = con.GetTabRect(tIndex)
            If r.Contains(p) Then
                Return tIndex
            End If
        Next

        Return -2

    End Function

    Private Sub ResetHoveredTab(ByVal sender As Object, ByVal e As EventArgs)

        ' Clears any highlight and returns to the -1 state, so the next hover repaints.
        If HoveredTabIndex > -1 Then

            DrawTab(ResultTabs, HoveredTabIndex, False)

            HoveredTabIndex = -1

        End If

    End Sub

    Private Sub OnTabSelecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs)

        ' Only indexes 0 and 1 hide anything. The switch to the new tab is never cancelled.
        If e.TabPageIndex = 1 Then

            If PageBrowser.IsLoadingPage = True Then

            Else

                HeaderSplitterBottom.Visible = False

            End If

        ElseIf e.TabPageIndex = 0 Then

            CookieSplitter.Visible = False

        End If

    End Sub

#End Region

    Private Sub ApplyPendingStatus(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Browser_Homepage.Click

        Try

            ' In Visual Basic, Nothing compares equal to String.Empty, so a null CurrentUrl also
            ' leaves the text box unchanged.
            If Not Me.CurrentUrl = String.Empty Then

                GetOptionsModel.txt_Homepage.Text = Me.CurrentUrl

            End If

        Catch ex As Exception


        End Try

    End Sub

    Private Sub OnKeyReleased(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Try

            ' Releasing any key clears the Ctrl latch.
            CtrlPressed = False

        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' The Aggregate tab's one-time load (as RefreshLayout's case 3), when that tab shows. The
    ''' start removes the tab, so this runs only where it is shown again.
    ''' </summary>
    Private Sub ShowPendingPanel(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tab_Main_Aggregate.VisibleChanged

        Try

            ' The notice shows only once per load, because IsLoaded is reset to False below. It is
            ' skipped while the form is hidden.
            If Me.IsLoaded And Me.Visible = True Then

                Call Archive.ShowMessageNonBlocking("data loaded ", "Current scrape pool: ", MessageBar.MessageButtons.None, -1, -1)

                Archive.Visible = True

                Archive.BringToFront()

                ' Refreshes the bar so the message paints before BringUp runs.
                Archive.Refresh()

                GetLoadHost.BringUp()

                Me.IsLoaded = False

                Archive.SendToBack()

                GetLoadHost.RefreshContent(Nothing, Nothing)

                Me.ActiveView.OnHostResized(Nothing, Nothing)

            End If

        Catch ex As Exception
            Archive.SendToBack()

        End Try

    End Sub

    Friend Function ReplacePipesWithSpaces(ByVal [get] As String) As String

        Dim str As String = String.Empty

        Try

            ' For example, "a|b" becomes "a b", and the length stays the same. A null input throws
            ' inside the Try, so the function returns String.Empty.
            str = [get].Replace("|"c, " "c)


        Catch ex As Exception


        End Try

        Return str

    End Function

#End Region

End Class
