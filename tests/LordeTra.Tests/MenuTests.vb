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
