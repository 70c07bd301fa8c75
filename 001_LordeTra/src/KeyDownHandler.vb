#Region "Global object helper Classes"

''' <summary>
''' Turns Control or Shift key combinations from the main form into browser and file-panel actions.
''' Each action runs under a wait cursor and a BeginUpdate/EndUpdate pair.
''' </summary>
Friend NotInheritable Class KeyDownHandler
    Private ReadOnly mainForm As LordeTra.frmMain
    Sub New(owner As LordeTra.frmMain)
        Try
            mainForm = owner
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Runs at most one shortcut per call and returns right after it. The Finally block then
    ''' records that a shortcut ran.
    ''' </summary>
    Friend Sub HandleKeyDown(toworkwith As Object, e As KeyEventArgs)
        Dim keysubmit = False
        Dim updating = False
        Try
            ' No shortcut is processed while the form reports a connection.
            If mainForm.IsConnected Then Return
            ' Every key that gets past this check is stored. Pressing the same key again,
            ' including auto-repeat while it is held, is ignored until a different key arrives.
            If mainForm.LastKeyEvent IsNot Nothing AndAlso mainForm.LastKeyEvent.KeyCode = e.KeyCode Then Return
            mainForm.LastKeyEvent = e
            Dim sti As SelectionActions = New SelectionActions(mainForm)
            Dim activeoption As ViewMode = ViewMode.newterms
            ' Every branch that passes activeoption requires Shift or Control, so those branches
            ' always pass addtoexcluded.
            If e.Control Or e.Shift Then activeoption = ViewMode.addtoexcluded
            mainForm.Cursor = Cursors.WaitCursor
            ' Delete and D both go to RunAction, with "1" and "0" respectively. A, S, Delete and D
            ' accept Shift or Control, while C, X and V below need Control.
            If e.KeyCode = Keys.Delete And (e.Shift Or e.Control) Then
                mainForm.Browser.BeginUpdate()
                ' Set right after BeginUpdate so the Catch block knows an update may be open and
                ' must be ended.
                updating = True
                sti.RunAction(CStr(1), activeoption)
                mainForm.Browser.EndUpdate()
                keysubmit = True
                mainForm.Cursor = Cursors.Arrow
                Return
            End If

            If e.KeyCode = Keys.A And (e.Shift Or e.Control) Then
                mainForm.Cursor = Cursors.WaitCursor
                mainForm.Browser.BeginUpdate()
                updating = True
                mainForm.ProxyStore.SelectAll()
                mainForm.Browser.EndUpdate()
                keysubmit = True
                mainForm.Cursor = Cursors.Arrow
                Return
            End If

            If e.KeyCode = Keys.D And (e.Shift Or e.Control) Then
                mainForm.Cursor = Cursors.WaitCursor
                mainForm.Browser.BeginUpdate()
                updating = True
                sti.RunAction(CStr(0), activeoption)
                mainForm.Browser.EndUpdate()
                keysubmit = True
                mainForm.Cursor = Cursors.Arrow
                Return
            End If

            If e.KeyCode = Keys.S And (e.Shift Or e.Control) Then
                mainForm.Cursor = Cursors.WaitCursor
                mainForm.Browser.BeginUpdate()
                updating = True
                mainForm.FilePanelState.SaveItems(Nothing, Nothing)
                mainForm.Browser.EndUpdate()
                keysubmit = True
                mainForm.Cursor = Cursors.Arrow
                Return
            End If

            If e.KeyCode = Keys.C And (e.Control) Then
                mainForm.Cursor = Cursors.WaitCursor
                mainForm.Browser.BeginUpdate()
                updating = True
                mainForm.FilePanelState.CopyItems(Nothing, Nothing)
                mainForm.Browser.EndUpdate()
                keysubmit = True
                mainForm.Cursor = Cursors.Arrow
                Return
            End If

            If e.KeyCode = Keys.X And (e.Control) Then
                mainForm.Cursor = Cursors.WaitCursor
                mainForm.Browser.BeginUpdate()
                updating = True
                mainForm.FilePanelState.CutItems(Nothing, Nothing)
                mainForm.Browser.EndUpdate()
                keysubmit = True
                mainForm.Cursor = Cursors.Arrow
                Return
            End If

            If e.KeyCode = Keys.V And (e.Control) Then
                mainForm.Cursor = Cursors.WaitCursor
                mainForm.Browser.BeginUpdate()
                updating = True
                mainForm.FilePanelState.PasteItems(Nothing, Nothing)
                mainForm.Browser.EndUpdate()
                keysubmit = True
                mainForm.Cursor = Cursors.Arrow
                Return
            End If

            ' A key with no shortcut only restores the cursor set above.
            mainForm.Cursor = Cursors.Arrow
        Catch er As Exception
            ' Ends an update that the failing action left open. keysubmit stays False, so the form
            ' flags are not touched.
            If updating Then mainForm.Browser.EndUpdate()
            mainForm.Cursor = Cursors.Arrow
        Finally
            ' Finally also runs on the Return of each shortcut branch, so every completed shortcut
            ' clears IsModified and IsEnabled.
            If keysubmit Then
                mainForm.IsModified = False
                mainForm.IsEnabled = False
            End If
        End Try
    End Sub

End Class
#End Region
