Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports LordeTra

''' <summary>
''' The main window's menu items as the program builds them (frmMain's default instance), clicked
''' as a user clicks them, and the handlers they reach.
''' </summary>
<Collection("MainWindow")>
Public Class MenuTests

    ''' <summary>Help > About shows the program's About message in a message box.</summary>
    <Fact>
    Public Sub AboutShowsItsMessage()
        Using program As New TestProgram()
            Dim shown As String = Nothing
            AnswerModalWindow(Sub() program.Form.mnu_Help_About.PerformClick(),
                              Sub(box) shown = CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
            Assert.Equal(Localizer.GetString(-1894371540), shown)
        End Using
    End Sub

    ''' <summary>
    ''' Browser > Homepage puts the address of the page the Web tab shows (here the one Help > help
    ''' opened) into the home page box of the Options tab.
    ''' </summary>
    <Fact>
    Public Sub HomepageTakesTheShownPagesAddress()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            form.ResultTabs.SelectedTab = form.WebTab
            Application.DoEvents()
            form.mnu_help_help.PerformClick()
            Assert.Equal(AppSettings.ResourceText99 & AppSettings.ResourceText115, form.RetryHost.GetCurrentUrl())
            form.GetOptionsModel.txt_Homepage.Text = String.Empty
            form.mnu_Browser_Homepage.PerformClick()
            Assert.Equal(AppSettings.ResourceText99 & AppSettings.ResourceText115, form.GetOptionsModel.txt_Homepage.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Help > Activate shows the activation panel over the window; its Activate asks the maker's
    ''' address, where nothing answers, so it refuses.
    ''' </summary>
    <Fact>
    Public Sub ActivateShowsThePanelWhichRefuses()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            form.mnu_Activate.PerformClick()
            Assert.Same(form, form.grp_Activate.Parent)
            Assert.True(form.grp_Activate.Visible)
            form.grp_Activate.ActivateButton.PerformClick()
            Assert.Equal("The activation was not confirmed.", form.grp_Activate.StatusLabel.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Help > Upgrades shows the update panel, whose check asks the maker's update address; nothing
    ''' answers there, so it shows its last-update line and no update or premium page.
    ''' </summary>
    <Fact>
    Public Sub UpgradesRunsTheUpdateCheckWhichFindsNoServer()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            form.mnu_Help_Upgrades.PerformClick()
            Assert.True(form.grp_Update.Visible)
            Assert.StartsWith("slideCloud Premium Services last updated on", form.grp_Update.lbl_Connecting.Text)
            Assert.False(form.grp_Update.web_Update.Visible)
            Assert.Equal(String.Empty, HttpPostClient.LastResponse)
        End Using
    End Sub

    ''' <summary>
    ''' Actions > ScanInit asks before it clears a catalogue that holds files, and No keeps them
    ''' and starts no scan; Actions > ScanSync shows its message instead of scanning once closing
    ''' was confirmed. (A scan itself walks the disks; these are the items' refusals.)
    ''' </summary>
    <Fact>
    Public Sub ScanItemsAskOrRefuseBeforeScanning()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            form.Session2.FileTable.Counters.AddNew()
            Dim caption As String = AnswerMessageBar(form, Sub() form.mnu_Act_ScanInit.PerformClick(), form.Archive.cmd1)
            Assert.Equal(StringTable.Lookup(-1894260506), caption)
            Assert.Equal(1, form.Session2.FileTable.GetCursor())
            Assert.Equal(0, CInt(form.ImportMode))

            form.CloseConfirmed = 1
            caption = AnswerMessageBar(form, Sub() form.mnu_Act_ScanSync.PerformClick(), form.Archive.cmd1)
            Assert.Equal(StringTable.Lookup(-1894260322), caption)
            Assert.Equal(0, CInt(form.ImportMode))
        End Using
    End Sub

    ''' <summary>
    ''' Options tab, open-with: New starts an association in the program editor and its save shows
    ''' it in the list; double-clicking a row loads that association into the editor, and the
    ''' edit replaces the row; a new one for a listed extension asks before it replaces it.
    ''' </summary>
    <Fact>
    Public Sub OpenWithAssociationsAreAddedAndEditedThroughTheList()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            form.ResultTabs.SelectedTab = form.OptScoopTab
            Application.DoEvents()
            Dim editor As ProgramEditPanel = form.ExtensionFilter
            Dim list As ListView = form.LogWriter.GetListView()
            Assert.False(editor.Visible)
            For Each entry As String() In New String()() {New String() {"TXT", "Editor", "/usr/bin/editor"}, New String() {"LOG", "Viewer", "/usr/bin/viewer"}}
                form.LogWriter.NewButton.PerformClick()
                Assert.True(editor.Visible)
                Assert.True(editor.txt_Extension.Enabled)
                editor.txt_Extension.Text = entry(0)
                editor.cbx_ProgramName.Text = entry(1)
                editor.txt_path.Text = entry(2)
                editor.cmd_SaveIt.GetButton().PerformClick()
                Assert.False(editor.Visible)
            Next
            Assert.Equal("Viewer|/usr/bin/viewer", Row(list, "LOG"))

            list.Items.Cast(Of ListViewItem)().First(Function(item) item.SubItems(1).Text = "TXT").Selected = True
            GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(list, New Object() {EventArgs.Empty})
            Assert.Equal("TXT", editor.txt_Extension.Text)
            Assert.Equal("Editor", editor.cbx_ProgramName.Text)
            Assert.False(editor.txt_Extension.Enabled)
            editor.cbx_ProgramName.Text = "Other"
            editor.txt_path.Text = "/usr/bin/other"
            editor.cmd_SaveIt.GetButton().PerformClick()
            Assert.Equal("Other|/usr/bin/other", Row(list, "TXT"))
            Assert.Equal("Viewer|/usr/bin/viewer", Row(list, "LOG"))

            ' A new association for an extension the list holds asks first; No keeps the row.
            form.LogWriter.NewButton.PerformClick()
            editor.txt_Extension.Text = "TXT"
            editor.cbx_ProgramName.Text = "Third"
            Assert.NotNull(AnswerMessageBar(form, Sub() editor.cmd_SaveIt.GetButton().PerformClick(), form.Archive.cmd1))
            Assert.Equal("Other|/usr/bin/other", Row(list, "TXT"))
        End Using
    End Sub

    ''' <summary>Program and path of the open-with list's only row for the extension.</summary>
    Private Shared Function Row(ByVal list As ListView, ByVal extension As String) As String
        Dim item As ListViewItem = list.Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(1).Text = extension)
        Return item.SubItems(2).Text & "|" & item.SubItems(3).Text
    End Function

    ''' <summary>
    ''' Runs action while a timer waits for the form's message bar to ask, clicks answer and
    ''' returns the caption the bar showed.
    ''' </summary>
    Private Shared Function AnswerMessageBar(ByVal form As frmMain, ByVal action As Action, ByVal answer As HoverButtonControl) As String
        Dim caption As String = Nothing
        Using timer As New Timer()
            timer.Interval = 100
            AddHandler timer.Tick, Sub()
                                       If caption Is Nothing AndAlso form.Archive.Visible AndAlso answer.Visible Then
                                           caption = form.Archive.lbl_msg.Text
                                           answer.InnerButton().PerformClick()
                                       End If
                                   End Sub
            timer.Start()
            action()
        End Using
        Return caption
    End Function

    ''' <summary>
    ''' Runs action while a timer waits for the first modal window it opens, hands that window to
    ''' look and closes it.
    ''' </summary>
    Private Shared Sub AnswerModalWindow(ByVal action As Action, ByVal look As Action(Of Form))
        Dim seen As Form = Nothing
        Using timer As New Timer()
            timer.Interval = 100
            AddHandler timer.Tick, Sub()
                                       For Each open As Form In Application.OpenForms
                                           If open.Modal AndAlso seen Is Nothing Then
                                               seen = open
                                               look(open)
                                               open.Close()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Assert.NotNull(seen)
    End Sub

End Class
