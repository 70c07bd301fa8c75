' Keeps a horizontal-tab option and a home page address in step with the main form passed to
' SetMainForm. That call must come before any handler runs, because every handler reaches through
' frmMain and any exception it raises is dropped by an empty Catch.
Imports System.Drawing.Drawing2D

Public NotInheritable Class BrowserOptionsPanel

    Friend _caption As String = "User Interface"

#Region "Local variables"

    Private frmMain As LordeTra.frmMain

#End Region

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Pan_Scoop_Options_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pan_Scoop_Options.Paint
        Try
            ColorPanel.DrawCaption(e, _caption, Me.Width, 12)
        Catch : End Try
    End Sub

#Region "Loading"

    Public Sub SetMainForm(ByVal e As LordeTra.frmMain)
        frmMain = e
    End Sub

    Private Sub LoadMyOptions(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Horizontal.CheckedChanged
        Try
            'Boolean
            AppSettings.UpdateAvailable = IIf(chk_Horizontal.Checked = True, True, False)
            ' The menu item is checked from the stored setting just written, so the check box and
            ' the menu always show the same state.
            frmMain.GetCopyMenuItem().Checked = AppSettings.UpdateAvailable
            frmMain.FindState.SetPanelsCollapsed(False)
        Catch : End Try
    End Sub

    ''' <summary>
    ''' A blank current URL leaves the box untouched; a non-empty one is copied in, which raises
    ''' TextChanged and so runs EnableSaveButtons.
    ''' </summary>
    Private Sub UseCurrentUrl(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If frmMain.CurrentUrl <> String.Empty Then
                txt_Homepage.Text = frmMain.CurrentUrl
            End If
        Catch : End Try
    End Sub

#End Region

#Region "Enable / Disables"

    ''' <summary>
    ''' Any text change, typed or set in code, enables both home page buttons.
    ''' </summary>
    Private Sub EnableSaveButtons(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Homepage.TextChanged
        Try
            frmMain.CookieStore().HomepageButton().Enabled = True
            frmMain.ProxyList().HomepageButton().Enabled = True
        Catch : End Try
    End Sub

#End Region

#Region "Other Names"

    Friend Function GetHomepageBox() As TextBox
        Return txt_Homepage
    End Function


    ' The options file and the side-by-side toggles reach the horizontal-tabs check box, the
    ' stick-tabs check box and the home page box under these names.

    Friend ReadOnly Property mnu_Side_by_By_View() As CheckBox
        Get
            Return chk_Horizontal
        End Get
    End Property
    ''' <summary>
    ''' This property and mnu_Side_by_By_View return the same check box.
    ''' </summary>
    Friend ReadOnly Property OptionCheckBox() As CheckBox
        Get
            Return chk_Horizontal
        End Get
    End Property
    Friend ReadOnly Property UrlTextBox() As TextBox
        Get
            Return txt_Homepage
        End Get
    End Property

#End Region
End Class
