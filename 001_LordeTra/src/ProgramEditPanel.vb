' Provides an edit panel for adding or changing the program tied to a file extension. It fills its
' fields from the current record of mainForm.Session2.Associations, or clears them for a new
' entry. It offers candidate programs from mainForm.ViewState.FindPrograms in a combo box and lets
' the user browse for an executable. Saving validates the extension, writes columns 1, 2, 3 and 5
' of the matching or new record, re-sorts, saves settings and re-syncs the log list view's check
' boxes. The programList field is shared by the combo filler, the browse dialog and the combo and
' extension handlers, which all read the name from column 2 and the path from column 3.
Imports System.IO
Imports Microsoft.Win32
Imports mshtml

Public NotInheritable Class ProgramEditPanel
    Private mainForm As LordeTra.frmMain
    ''' <summary>
    ''' Passed to ColorPanel.DrawShadow on every paint of the drop shadow control.
    ''' </summary>
    Private log_ClassName As String = StringTable.GetString(-1894305427)
    ''' <summary>
    ''' Set by ResetForNewEntry (True) and LoadEntryFields (False), and read by ValidateEntry to
    ''' decide whether an existing extension needs a Yes/No confirmation.
    ''' </summary>
    Private isNewEntry As Boolean = False
    ''' <summary>
    ''' While False, showing or hiding the panel leaves the main form's buttons and browser view
    ''' untouched.
    ''' </summary>
    Friend IsVisibilityEnabled As Boolean = False
    ''' <summary>
    ''' Candidate programs for the current extension, one record per program with the display name
    ''' in column 2 and the executable path in column 3; BrowseForProgram appends to it.
    ''' </summary>
    Private programList As FileAssociation = New FileAssociation
    ''' <summary>
    ''' True only while LoadEntryFields writes the program name, path and active box, so handlers
    ''' fired by those writes can tell a load from a user edit.
    ''' </summary>
    Friend IsLoadingFields As Boolean = False
    ' Variables to hold the main form's buttons before our control takes them over
    Private prevAcceptButton As Windows.Forms.Control
    Private prevCancelButton As Windows.Forms.Control

#Region "Form Events"
#Region "Form Load / Paint / Dispose"
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub AttachMainForm(ByVal l_Form_Reference As LordeTra.frmMain)
        Me.mainForm = l_Form_Reference
    End Sub

    Friend Sub SetActive(ByVal value As Boolean)
        chk_Active.Checked = value
    End Sub
    ''' <summary>
    ''' Paint errors are swallowed so a failed shadow draw never breaks painting of the panel.
    ''' </summary>
    Private Sub Ctl_DropShadow1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Ctl_DropShadow1.Paint
        Try
            ColorPanel.DrawShadow(e, Me.log_ClassName, Me.Width, 12)
        Catch ex As System.Exception

        End Try
    End Sub
    Private Sub ProgramEditPanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.IsVisibilityEnabled Then
            ' The main form's Accept and Cancel buttons are saved before being replaced, so hiding
            ' the panel can put them back; Enter then saves and Escape cancels while the panel is
            ' up.
            If Me.Visible Then
                Me.prevAcceptButton = mainForm.AcceptButton
                Me.prevCancelButton = mainForm.CancelButton
                mainForm.Browser.HideView()
                Me.txt_Extension.Focus()
                mainForm.AcceptButton = Me.cmd_SaveIt.GetButton()
                mainForm.CancelButton = Me.cmd_CancelIt.GetButton()
            Else
                mainForm.Browser.ShowView()
                mainForm.AcceptButton = Me.prevAcceptButton
                mainForm.CancelButton = Me.prevCancelButton
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' New Sub Selected to Add Extension
    ''' </summary>
    Friend Sub ResetForNewEntry()
        Try
            ' Enables and clears the extension box so a new key can be typed; chk_Active is left
            ' as it was, and ValidateEntry later checks it for any extension not yet stored.
            Me.isNewEntry = True
            txt_Extension.Enabled = True
            txt_Extension.Text = String.Empty
            txt_path.Text = String.Empty
            cbx_ProgramName.Items.Clear()
            cbx_ProgramName.Text = String.Empty
            Me.Visible = True
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Edit Extension Sub
    ''' </summary>
    Friend Sub LoadEntryFields()
        Try
            Me.isNewEntry = False
            ' The extension is the record key, so it is shown read-only while editing; the save
            ' then finds and overwrites this same record.
            txt_Extension.Enabled = False
            txt_Extension.Text = Me.mainForm.Session2.Associations.GetValue(1)

            ' The combo is filled for this extension before its text is set, so the stored program
            ' name can match one of the listed items.
            Me.PopulateProgramCombo()
            Me.IsLoadingFields = True
            cbx_ProgramName.Text = Me.mainForm.Session2.Associations.GetValue(2)
            txt_path.Text = Me.mainForm.Session2.Associations.GetValue(3)
            ' The box is checked only when column 5 equals the same table string that
            ' cmd_SaveIt_Click writes for an active entry.
            chk_Active.Checked = IIf(Me.mainForm.Session2.Associations.GetValue(5) = StringTable.GetString(-1894315948), True, False)
            Me.IsLoadingFields = False
            Me.Visible = True
        Catch ex As System.Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reads the Program Registered for an Extension
    ''' </summary>
    Friend Sub LoadProgramInfo(ByVal l_Extension As String, ByVal l_OpenWith As FileAssociation)

        Dim reg_RegistryKey As RegistryKey = Nothing

        Dim run_WhichWay As String
        ' Up to three subkey suffixes are tried in a fixed order under HKEY_CLASSES_ROOT; the
        ' first key that opens is used and the rest are skipped.
        Try
            run_WhichWay = l_Extension & StringTable.GetString(-1894305261)
            reg_RegistryKey = Registry.ClassesRoot.OpenSubKey(run_WhichWay)
            If reg_RegistryKey Is Nothing Then
                run_WhichWay = l_Extension & StringTable.GetString(-1894305163)
                reg_RegistryKey = Registry.ClassesRoot.OpenSubKey(run_WhichWay)
            End If
            If reg_RegistryKey Is Nothing Then
                run_WhichWay = l_Extension & StringTable.GetString(-1894305185)
                reg_RegistryKey = Registry.ClassesRoot.OpenSubKey(run_WhichWay)
            End If
            If Not reg_RegistryKey Is Nothing Then
                Dim Value As String = String.Empty
                ' Only a String or ExpandString default value is read; any other kind leaves Value
                ' empty and the method returns early, with the Finally still closing the key.
                If reg_RegistryKey.GetValueKind(String.Empty) = RegistryValueKind.[String] Or reg_RegistryKey.GetValueKind(String.Empty) = RegistryValueKind.ExpandString Then
                    Value = CStr(reg_RegistryKey.GetValue(String.Empty))
                End If
                If Value <> String.Empty Then
                    Dim app_Value As String = Value
                    Value = String.Empty
                    ' When the value starts with the first delimiter, the characters after it up
                    ' to the next occurrence of that delimiter are kept; otherwise everything up
                    ' to the first occurrence of a second delimiter is kept. If the closing
                    ' delimiter never appears, the whole remainder is kept.
                    If app_Value.StartsWith(StringTable.GetString(-1894308724)) Then
                        For iLoop As Integer = 1 To app_Value.Length - 1
                            If app_Value.Substring(iLoop, 1) = StringTable.GetString(-1894308724) Then
                                Exit For
                            Else
                                Value = Value & app_Value.Substring(iLoop, 1)
                            End If
                        Next
                    Else
                        For iLoop As Integer = 0 To app_Value.Length - 1
                            If app_Value.Substring(iLoop, 1) = StringTable.GetString(-1894310039) Then
                                Exit For
                            Else
                                Value = Value & app_Value.Substring(iLoop, 1)
                            End If
                        Next
                    End If
                Else
                    Return
                End If
                Dim fileDescription As String
                ' The file's version description names the program, with the bare file name as
                ' fallback. A missing file makes GetVersionInfo throw, and the empty Catch then
                ' leaves l_OpenWith without a new record.
                Dim versionInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(Value)
                fileDescription = versionInfo.FileDescription
                If fileDescription = String.Empty Then
                    fileDescription = System.IO.Path.GetFileName(Value)
                End If
                ' The new record receives the path in column 3 and the name in column 2, the same
                ' columns the combo and browse code read.
                l_OpenWith.Counters.AddNew()
                l_OpenWith.SetValue(3, Value)
                l_OpenWith.SetValue(2, fileDescription)
            End If
        Catch ex As System.Exception

        Finally
            If reg_RegistryKey IsNot Nothing Then
                reg_RegistryKey.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Populates the Program Combobox with the Applications for the Extension
    ''' </summary>
    Private Sub PopulateProgramCombo()

        Try
            programList = New FileAssociation
            ' The list for the typed extension is tried first; only if FindPrograms returns
            ' Nothing is a second lookup made with a fixed table key.
            programList = Me.mainForm.ViewState.FindPrograms(txt_Extension.Text, programList)

            If programList Is Nothing Then
                programList = Me.mainForm.ViewState.FindPrograms(StringTable.GetString(-1894305215), programList)
            End If
            cbx_ProgramName.Items.Clear()
            ' If both lookups return Nothing, GetCursor throws here and the combo stays empty.
            For iLoop As Integer = 0 To programList.GetCursor() - 1
                programList.SelectRecord(iLoop)
                cbx_ProgramName.Items.Add(programList.GetValue(2))
            Next
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' cmd_Path_Click
    ''' </summary>
    Private Sub cmd_Path_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Path.Click

        Try
            BrowseForProgram()
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Bring Up New Dialog
    ''' </summary>
    Private Function BrowseForProgram() As Boolean
        Dim run_DialogResult As DialogResult
        Dim fileDescription As String

        Try
            ' The open dialog is owned by the main form and reused, so its start folder and filter
            ' are set again before each display.
            mainForm.OpenDialog().InitialDirectory = My.Computer.FileSystem.SpecialDirectories.ProgramFiles
            mainForm.OpenDialog().Filter = StringTable.GetString(-1894304837)
            run_DialogResult = mainForm.OpenDialog().ShowDialog()
            ' Both Cancel and OK return True, as does the final Return, so callers cannot tell the
            ' outcomes apart from the result.
            If run_DialogResult = Windows.Forms.DialogResult.Cancel Then
                Return True
            ElseIf run_DialogResult = Windows.Forms.DialogResult.OK Then
                txt_path.Text = mainForm.OpenDialog().FileName
                Dim versionInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(txt_path.Text)
                fileDescription = versionInfo.FileDescription
                If fileDescription = String.Empty Then
                    fileDescription = System.IO.Path.GetFileName(txt_path.Text)
                End If
                Dim run_ProgNameFound As Boolean = False
                ' The chosen path is compared with each stored path ignoring case. Without Exit
                ' For the last matching record sets the combo text.
                For iLoop As Integer = 0 To programList.GetCursor() - 1
                    programList.SelectRecord(iLoop)
                    If programList.GetValue(3).ToUpper() = txt_path.Text.ToUpper Then
                        run_ProgNameFound = True
                        cbx_ProgramName.Text = programList.GetValue(2)
                    End If
                Next
                ' An executable not yet known is appended to programList and to the combo, so
                ' choosing it again from the combo later maps back to this path.
                If Not run_ProgNameFound Then
                    programList.Counters.AddNew()
                    programList.SetValue(2, fileDescription)
                    programList.SetValue(3, txt_path.Text)
                    cbx_ProgramName.Items.Add(fileDescription)
                    cbx_ProgramName.Text = fileDescription
                End If
            End If
        Catch ex As System.Exception

        End Try
        Return True
    End Function
    ''' <summary>
    ''' Sub Runs when User Clicks the cmd_SaveIt Button
    ''' </summary>
    Private Sub cmd_SaveIt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_SaveIt.Click

        Dim run_Result As Integer
        Dim run_index As Integer
        Dim iCtr As Integer
        Try
            If ValidateEntry() Then
                run_Result = -1
                ' Exit For leaves the matching record selected, so the SetValue calls below
                ' overwrite it; with no match they follow AddNew instead.
                For run_index = 0 To mainForm.Session2.Associations.GetCursor() - 1
                    mainForm.Session2.Associations.SelectRecord(run_index)
                    If mainForm.Session2.Associations.GetValue(1) = txt_Extension.Text.ToUpper Then
                        run_Result = run_index
                        Exit For
                    End If
                Next
                If run_Result = -1 Then
                    mainForm.Session2.Associations.Counters.AddNew()
                End If
                ' Column 5 holds a fixed table string when active and an empty string otherwise;
                ' LoadEntryFields and the list view loop below both test it this way.
                mainForm.Session2.Associations.SetValue(5, IIf(Me.chk_Active.Checked, StringTable.GetString(-1894315948), String.Empty))
                mainForm.Session2.Associations.SetValue(1, txt_Extension.Text)
                mainForm.Session2.Associations.SetValue(2, cbx_ProgramName.Text)
                mainForm.Session2.Associations.SetValue(3, txt_path.Text)
                ' Re-sorts the associations on column 1 after every save so a new record does not
                ' stay at the end. A sort that fails (hidden key format) leaves them unsorted and
                ' the save goes on.
                Try
                    mainForm.Session2.Associations.Sorter.SetKey()
                    mainForm.Session2.Associations.Sorter.SetKey(1, 10)
                    mainForm.Session2.Associations.Sorter.Sort()
                    mainForm.Session2.Associations.Sorter.Apply()
                Catch ex As System.Exception
                End Try
                'Save User Settings
                mainForm.Session2.SaveSettings(False, StringTable.GetString(-1894316815))
                mainForm.Session2.Associations.Buffers.Flush()
                ' Each list view item is checked exactly when its sixth subitem (index 5) is
                ' non-empty, so the view mirrors the active flags after the save.
                For iCtr = 0 To mainForm.LogWriter().GetListView().Items.Count - 1
                    If mainForm.LogWriter().GetListView().Items(iCtr).SubItems(5).Text <> String.Empty Then
                        mainForm.LogWriter().GetListView().Items(iCtr).Checked = True
                    Else
                        mainForm.LogWriter().GetListView().Items(iCtr).Checked = False
                    End If
                Next
                ' Hiding the panel fires VisibleChanged, which restores the main form's buttons
                ' and browser view.
                Me.Visible = False
            End If
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True if All Is Well Otherwise it's False
    ''' </summary>
    Private Function ValidateEntry() As Boolean
        Dim run_ExtensionFound As Boolean
        Try
            run_ExtensionFound = False
            ' The extension is compared upper-cased with column 1 of each stored record to detect
            ' an existing entry.
            For iLoop As Integer = 0 To mainForm.Session2.Associations.GetCursor() - 1
                mainForm.Session2.Associations.SelectRecord(iLoop)
                If mainForm.Session2.Associations.GetValue(1) = txt_Extension.Text.ToUpper Then
                    run_ExtensionFound = True
                    Exit For
                End If
            Next
            ' Adding an extension that already exists asks Yes/No; Yes lets the save overwrite the
            ' stored record and No cancels the save.
            If Me.isNewEntry And run_ExtensionFound Then
                Dim run_Res As MsgBoxResult = mainForm.Archive().ShowMessageCore(txt_Extension.Text & StringTable.GetString(-1894304866), txt_Extension.Text & StringTable.GetString(-1894304884), MessageBar.MessageButtons.YesNo, -1, -1, True)
                If run_Res = MsgBoxResult.No Then Return False
            End If
            ' Any extension not yet stored is saved as active whatever the check box showed.
            If Not run_ExtensionFound Then
                chk_Active.Checked = True
            End If
            ' An empty extension is refused: the box turns red and a balloon tip shows for 2000
            ' ms. This check runs after the duplicate search, so an empty box is still matched
            ' against stored keys first.
            If txt_Extension.Text = String.Empty Then
                txt_Extension.BackColor = Drawing.Color.Red
                ToolTip1.AutoPopDelay = 5000
                ToolTip1.InitialDelay = 250
                ToolTip1.ReshowDelay = 50

                ToolTip1.ShowAlways = True
                ToolTip1.Active = True
                ToolTip1.IsBalloon = True
                ToolTip1.Show(StringTable.GetString(-1894304789), txt_Extension, 2000)
                Return False
            End If
        Catch ex As System.Exception

        End Try
        ' An exception inside the Try is swallowed and the function still returns True.
        Return True

    End Function

#Region "DropShadow, Hide, CBX Change, Text Change"
    ''' <summary>
    ''' cmd_CancelIt_Click
    ''' </summary>
    Private Sub cmd_CancelIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_CancelIt.Click
        Try
            Me.Visible = False
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Extension Box Left
    ''' </summary>
    Private Sub txt_Extension_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Extension.Leave
        Dim run_Index As Integer
        Try
            ' The list is rebuilt only when an extension was typed; leaving an empty box keeps the
            ' previous programList.
            If txt_Extension.Text <> String.Empty Then
                Me.PopulateProgramCombo()
            End If
            If programList Is Nothing = False Then
                ' The loop stops at the first record whose column 5 is set. Example: column 5
                ' values "", "x", "" stop at index 1, and that record's path and name fill the
                ' fields. With none set the last record stays selected, the test below fails and
                ' the fields stay unchanged.
                For run_Index = 0 To programList.GetCursor() - 1
                    programList.SelectRecord(run_Index)
                    If programList.GetValue(5) <> String.Empty Then
                        Exit For
                    End If
                Next
                If programList.GetValue(5) <> String.Empty Then
                    Me.txt_path.Text = programList.GetValue(3)
                    cbx_ProgramName.Text = programList.GetValue(2)
                End If
            End If
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' cbx_ProgramName Changed
    ''' </summary>
    Private Sub cbx_ProgramName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_ProgramName.SelectedIndexChanged
        Dim run_ProgName As String
        Dim iLoop As Integer
        Try
            run_ProgName = cbx_ProgramName.Text
            ' The first record whose name matches the combo text, ignoring case, supplies the
            ' path; Return stops at that match.
            For iLoop = 0 To programList.GetCursor() - 1
                programList.SelectRecord(iLoop)
                If programList.GetValue(2).ToUpper = run_ProgName.ToUpper Then
                    txt_path.Text = programList.GetValue(3)
                    Return
                End If
            Next
        Catch ex As System.Exception

        End Try
    End Sub
#End Region
#End Region

End Class
