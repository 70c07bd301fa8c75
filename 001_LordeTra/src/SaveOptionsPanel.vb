''' <summary>
''' Shows a floating save-options panel over the main form, placed just below the list row being
''' saved, and holds the caller until Save or Cancel is clicked. AttachToForm must run first,
''' because every other method works through the stored main form. ShowAndWait keeps the form's
''' accept and cancel buttons and calls PositionAndShow to place the panel, fill its labels and work
''' out a suggested folder. It then pumps messages until a click handler sets the shared result
''' field. The path label shows either the suggested folder or the stored previous folder, as the
''' previous-folder box selects, and the browse button can replace it.
''' </summary>
Friend NotInheritable Class SaveOptionsPanel

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    '--------------------------------------------------------------------------------
    Private _mainForm As LordeTra.frmMain

    ''' <summary>
    ''' Backs SaveFolder and is the folder cls_backup restores when the previous-folder box is
    ''' checked.
    ''' </summary>
    Friend _customFolder As String = String.Empty
    Friend _selectedFolder As String = String.Empty
    ''' <summary>
    ''' Recomputed on each PositionAndShow from the current view. When no lookup matches, it keeps
    ''' the value from the last showing.
    ''' </summary>
    Friend _suggestedFolder As String = String.Empty

    Friend Sub AttachToForm(ByVal m_Form As LordeTra.frmMain)
        _mainForm = m_Form
        ' Parenting to the main form lets the panel float over the lists inside it.
        Me.Parent = _mainForm
    End Sub
    '-------------------------------------------------------------------------------------
    Private Sub Ctl_DropShadow1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles DropShadow.Paint
        'showshadow
        Try
            Call ColorPanel.DrawCaption(e, AppSettings.ResourceText38, Me.Width, 14)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' With bASAS True the panel is anchored to the first selected row of the left list. Otherwise
    ''' it is anchored to the right-list row at _listState.PreviousIndex. If the list has no such
    ''' row, the index access throws and the Catch leaves the panel unplaced and unshown.
    ''' </summary>
    Friend Sub PositionAndShow(ByVal bASAS As Boolean)
        Try
            ' N0 adds group separators, so 1234 selected files shows as 1,234 in an English
            ' culture.
            _mainForm.SaveOptionsPanel1.NumFilesLabel.Text = String.Format(AppSettings.ResourceObject01, _mainForm.LeftListView.SelectedItems.Count.ToString("N0"))
            _mainForm.SaveOptionsPanel1.PreviousFolderCheck.Text = CStr(AppSettings.ResourceObject02)
            Dim Pnt As Point

            If bASAS = True Then

                'It's original selecteditems
                Pnt = PaintHelper.PointOnScreen(_mainForm.FilePanelState)

                ' The panel is set 54 pixels right of the row and one row-height down. An item at
                ' (10, 40), a screen point of (100, 200) and a row height of 17 give a panel at
                ' (164, 257), with its size unchanged.
                Dim SmallX As Integer = _mainForm.LeftListView.SelectedItems(0).Position.X + Pnt.X + 54
                Dim SmallY As Integer = _mainForm.LeftListView.SelectedItems(0).Position.Y + Pnt.Y + _mainForm.LeftListView.SelectedItems(0).SubItems(0).Bounds.Height

                _mainForm.SaveOptionsPanel1.SetBounds(SmallX, SmallY, _mainForm.SaveOptionsPanel1.Size.Width, _mainForm.SaveOptionsPanel1.Size.Height)
            Else

                Pnt = PaintHelper.PointOnScreen(_mainForm._listState)
                Dim SmallX As Integer = _mainForm.RightListView.Items(_mainForm._listState.PreviousIndex).Position.X + Pnt.X + 54
                Dim SmallY As Integer = _mainForm.RightListView.Items(_mainForm._listState.PreviousIndex).Position.Y + Pnt.Y + _mainForm.RightListView.Items(_mainForm._listState.PreviousIndex).SubItems(0).Bounds.Height
                _mainForm.SaveOptionsPanel1.SetBounds(SmallX, SmallY, _mainForm.SaveOptionsPanel1.Size.Width, _mainForm.SaveOptionsPanel1.Size.Height)
            End If

            _mainForm.SaveOptionsPanel1.BringToFront()
            _mainForm.SaveOptionsPanel1.Visible = True

            _mainForm.IsChecked = True

            ' Views other than Stack, Grab and Gallery leave _suggestedFolder as it was.
            Select Case _mainForm.PreviousView
                Case AppSettings.ViewMode.Stack
                    Dim strLinkName As String = _mainForm.RightListView.Items(_mainForm._listState.PreviousIndex).SubItems(1).Text
                    If _mainForm.Session2.FolderList.Cursors.Find(strLinkName) Then
                        ' Reads the folder from the entry Find has just positioned on. If the link
                        ' name is not found, the folder is left unchanged.
                        _suggestedFolder = _mainForm.Session2.FolderList.GetValue(1)
                    End If

                Case AppSettings.ViewMode.Grab, AppSettings.ViewMode.Gallery
                    _suggestedFolder = _mainForm.Session2.LookupFolderName(_mainForm.LeftListView.SelectedItems(0).SubItems(6).Text)
            End Select

            Me.PathLabel.Text = _suggestedFolder
            ' Runs after the suggestion is known so the previous-folder box decides which folder
            ' the label finally shows.
            cls_backup()
            ' Escape now reaches the panel's cancel button, and with no accept button Enter no
            ' longer fires the form's default. ShowAndWait restores both afterwards.
            _mainForm.CancelButton = CType(_mainForm.SaveOptionsPanel1.CancelButton.InnerButton, System.Windows.Forms.IButtonControl)
            _mainForm.AcceptButton = Nothing

            _mainForm.SaveOptionsPanel1.Focus()
            _mainForm.SaveOptionsPanel1.Invalidate()
            _mainForm.Browser.DisableMainUi()

        Catch ex As Exception
        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------

    Friend Enum PanelResult
        Cancel = 2
        OK = 1
        ''' <summary>
        ''' Save is an alias with the same value as OK, so either name compares equal.
        ''' </summary>
        Save = OK
        [Nothing] = 0
    End Enum

    Private DrR As PanelResult
    ''' <summary>
    ''' Blocks like a modal dialog while keeping the form's message loop running, and returns
    ''' once a Save or Cancel click has set DrR, or when the panel or form is disposed without a
    ''' choice. In that case, or on any exception, it returns the default,
    ''' PanelResult.Nothing (0).
    ''' </summary>
    Friend Function ShowAndWait(ByVal bln As Boolean) As PanelResult
        Try
            Me.Visible = True
            Me.Show()

            ' Captured before PositionAndShow replaces them, so these are the form's own buttons
            ' to put back.
            Dim dlgAccept As Control = CType(_mainForm.AcceptButton, Control)
            Dim dlgCancel As Control = CType(_mainForm.CancelButton, Control)

            PositionAndShow(bln)

            DrR = PanelResult.[Nothing]
            Do
                If DrR <> PanelResult.[Nothing] Then
                    Me.Visible = False
                    _mainForm.AcceptButton = CType(dlgAccept, System.Windows.Forms.IButtonControl)
                    _mainForm.CancelButton = CType(dlgCancel, System.Windows.Forms.IButtonControl)
                    Return DrR
                Else
                    ' DoEvents lets the Save and Cancel click handlers run and set DrR. The 40 ms
                    ' sleep keeps the loop from spinning at full CPU between checks.
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(40)
                End If

            Loop Until Me.IsDisposed OrElse _mainForm.IsDisposed
        Catch ex As Exception
        End Try

    End Function
    Private Sub cmd_CancelIt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Try
            DrR = SaveOptionsPanel.PanelResult.Cancel
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub OnSaveClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Try
            DrR = SaveOptionsPanel.PanelResult.OK
        Catch ex As Exception
        End Try
    End Sub
    '-------------------------------------------------------------------------------------
    Private Sub cmd_Path_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles PathButton.Click
        Try

            ' The result is not used beyond leaving early. A confirmed choice has already been
            ' written to PathLabel.
            If BrowseForFolder() = False Then
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns False only when the picker is cancelled. It starts as True, so any other dialog
    ''' result, or an exception, still returns True.
    ''' </summary>
    Friend Function BrowseForFolder() As Boolean

        BrowseForFolder = True
        Try

            _mainForm.Cursor = Cursors.WaitCursor
            _mainForm.FolderPicker.Description = StringTable.GetString(-1894307952)

            _mainForm.FolderPicker.ShowNewFolderButton = True
            ' Opens the picker at the folder currently shown, so confirming without browsing keeps
            ' it.
            _mainForm.FolderPicker.SelectedPath = _mainForm.SaveOptionsPanel1.PathLabel.Text

            Dim DLR As DialogResult = _mainForm.FolderPicker.ShowDialog
            _mainForm.Cursor = Cursors.Arrow

            If DLR = Windows.Forms.DialogResult.Cancel Then
                Return False
            ElseIf DLR = Windows.Forms.DialogResult.OK Then
                ' Only the label changes. _customFolder and _suggestedFolder stay as they were.
                Me.PathLabel.Text = _mainForm.FolderPicker.SelectedPath
            End If

        Catch ex As Exception
        End Try
    End Function
    '---------------------------------------------------------------------------------------
    Private Sub chk_PreviousFolder_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PreviousFolderCheck.CheckedChanged
        Try
            Call cls_backup()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' When the box is checked, it shows the stored previous folder, or the user's Documents folder
    ''' if none is stored. When it is unchecked, it shows the suggestion. For example, an empty
    ''' _customFolder with the box checked displays the Documents path.
    ''' </summary>
    Private Sub cls_backup()
        Try
            If Me.PreviousFolderCheck.Checked Then
                _selectedFolder = _customFolder  'restore previous Folder
                If _selectedFolder = String.Empty Then
                    Me.PathLabel.Text = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                Else
                    Me.PathLabel.Text = _selectedFolder
                End If
            Else
                Me.PathLabel.Text = _suggestedFolder
            End If
        Catch ex As Exception
        End Try
    End Sub
    '--------------------------------------------------------------
    Private Sub SaveOptionsPanel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    End Sub
    '--------------------------------------------------------------
    ' The page saver reads the options and, for a batch, stores the folder it used as the
    ' previous folder that the "previous folder" box restores.
    Friend Function GetNoDupsCheckBox() As CheckBox
        ' Returns the live control, so callers read and change its actual Checked state.
        Return SkipDuplicatesCheck
    End Function

    Friend Function GetAllCheckBox() As CheckBox
        ' Returns UseSuffixCheck.
        Return UseSuffixCheck
    End Function


    ' The save overlay prints the chosen folder and the caption of each checked option box.
    Friend ReadOnly Property DisplayText() As String
        Get
            Dim chosen As New List(Of String)
            ' An empty path is left out rather than adding a blank entry. For a path C:\Out with
            ' two boxes checked, the result is C:\Out followed by the two captions, separated by
            ' comma and space.
            If PathLabel.Text <> String.Empty Then chosen.Add(PathLabel.Text)
            ' The caption order is fixed by this array, not by the layout on screen.
            For Each box As CheckBox In New CheckBox() {PreviousFolderCheck, AlwaysAskCheck, SkipDuplicatesCheck, UseSuffixCheck}
                If box.Checked Then chosen.Add(box.Text)
            Next
            Return String.Join(", ", chosen.ToArray())
        End Get
    End Property

    ''' <summary>
    ''' Setting this does not refresh PathLabel. The new folder appears only when cls_backup next
    ''' runs, either on the next showing or when the box is toggled.
    ''' </summary>
    Friend Property SaveFolder() As String
        Get
            Return _customFolder
        End Get
        Set(ByVal value As String)
            _customFolder = value
        End Set
    End Property
End Class
