''' <summary>
''' Handles a selection in LeftListView: with none it shows a balloon near the current RightListView
''' item, with one it saves that page through PageSaver, and with several it opens the save options
''' panel. Cancel returns focus to the list; Save applies the panel's folder and saves through
''' OptionsState.
''' </summary>
Friend NotInheritable Class NavigationController
    Private mfrmMain As LordeTra.frmMain

    Sub New(ByVal poCaller As LordeTra.frmMain)
        Try
            mfrmMain = poCaller
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only the several-selected branch assigns lResult, so the other branches and any caught
    ''' exception return the enum's default value.
    ''' </summary>
    Friend Function HandleItemSelection() As SaveOptionsPanel.PanelResult
        'nothing selected - show a hint, one selected - save it, several - ask for the save options
        Dim lpntLocation As System.Drawing.Point
        Dim lPageSaver As PageSaver
        Dim lPanel As SaveOptionsPanel
        Dim lResult As SaveOptionsPanel.PanelResult

        Try
            If mfrmMain.LeftListView.SelectedItems.Count = 0 Then
                mfrmMain.ToolTipHelper().Active = True
                mfrmMain.ToolTipHelper().IsBalloon = True
                ' The balloon sits 10 pixels right of and 20 below the current item; an item at
                ' (100, 40) puts it at (110, 60).
                lpntLocation = New System.Drawing.Point(mfrmMain.RightListView.Items(mfrmMain._listState.CurrentIndex).Position.X + 10, mfrmMain.RightListView.Items(mfrmMain._listState.CurrentIndex).Position.Y + 20)
                mfrmMain.ToolTipHelper().Show(String.Empty, CType(mfrmMain._listState, IWin32Window), lpntLocation)

                ' Text is shown only when the previous view was Preview or PreviewFull; otherwise
                ' only the empty-text call above runs.
                If mfrmMain.PreviousView = AppSettings.ViewMode.Preview Then
                    mfrmMain.ToolTipHelper().Show(AppSettings.ResourceText92, CType(mfrmMain._listState, IWin32Window), lpntLocation)
                ElseIf mfrmMain.PreviousView = AppSettings.ViewMode.PreviewFull Then
                    mfrmMain.ToolTipHelper().Show(AppSettings.ResourceText92, CType(mfrmMain._listState, IWin32Window), lpntLocation)
                End If

            ElseIf mfrmMain.LeftListView.SelectedItems.Count = 1 Then
                lPageSaver = New PageSaver(mfrmMain)
                lPageSaver.SaveSelectedPages()

            Else
                lPanel = mfrmMain.GetSaveOptionsPanel()
                lResult = lPanel.ShowAndWait(True)
                If lResult = SaveOptionsPanel.PanelResult.Cancel Then
                    RestoreListView()
                ElseIf lResult = SaveOptionsPanel.PanelResult.Save Then
                    ApplyEditedText()
                End If
            End If

        Catch ex As Exception
        End Try
        Return lResult
    End Function

    Friend Sub ApplyEditedText()
        Try
            Dim lPanel As SaveOptionsPanel
            Dim lContinue As Boolean = True
            lPanel = mfrmMain.GetSaveOptionsPanel()

            ' AndAlso means BrowseForFolder is called only when AlwaysAskCheck is ticked; a False
            ' result shows a message and skips the save.
            If lPanel.AlwaysAskCheck().Checked AndAlso Not lPanel.BrowseForFolder() Then
                mfrmMain.Archive().ShowMessageCore(StringTable.Lookup(-1894255957), AppSettings.ResourceText34, MessageBar.MessageButtons.OKOnly, -1, -1, True)
                lContinue = False
            End If

            If lContinue Then
                ' The path label text goes into both the panel and OptionsState before
                ' SaveSelectedPages is called.
                lPanel._customFolder = lPanel.PathLabel().Text
                mfrmMain.OptionsState._targetFolder = lPanel._customFolder
                mfrmMain.OptionsState.SaveSelectedPages()
            End If

        Catch ex As Exception
        End Try
    End Sub

    Friend Sub RestoreListView()
        Try
            mfrmMain.Browser.SuspendDrawing()
            mfrmMain.GetSaveOptionsPanel().Visible = False
            ' IsChecked is True only for the Focus call and is reset before Select.
            mfrmMain.IsChecked = True
            mfrmMain.LeftListView.Focus()
            mfrmMain.IsChecked = False
            mfrmMain.LeftListView.Select()
            mfrmMain.LeftListView.Invalidate()
            mfrmMain.LeftListView.Refresh()
            mfrmMain.Browser.ResumeDrawing()
        Catch ex As Exception
        End Try
    End Sub

End Class
