''' <summary>
''' Suspends the form's proxy store, shows the save options panel and waits for the user's choice. A
''' NavigationController then restores the list view on Cancel or applies the edited text on Save.
''' The choice is returned, or the enum's default value if an exception is caught.
''' </summary>
Friend NotInheritable Class ActivationDispatcher
    Private mfrmMain As LordeTra.frmMain

    Sub New(ByVal poCaller As LordeTra.frmMain)
        Try
            mfrmMain = poCaller
        Catch ex As Exception
        End Try
    End Sub

    Friend Function HandleActivation() As SaveOptionsPanel.PanelResult
        'show the save options and carry out what the user chose
        Try
            mfrmMain.ProxyStore.Suspend()
            Dim lNavigation As NavigationController
            Dim lPanel As SaveOptionsPanel = mfrmMain.GetSaveOptionsPanel()
            Dim lResult As SaveOptionsPanel.PanelResult = lPanel.ShowAndWait(True)
            lNavigation = New NavigationController(mfrmMain)

            If lResult = SaveOptionsPanel.PanelResult.Cancel Then
                lNavigation.RestoreListView()
            ElseIf lResult = SaveOptionsPanel.PanelResult.Save Then
                lNavigation.ApplyEditedText()
            End If
            Return lResult

        Catch ex As Exception

        End Try
    End Function

End Class
