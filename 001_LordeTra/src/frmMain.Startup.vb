' Brings up the main window and takes it down again. ResetMainLayout is the start sequence: it
' points the shared view fields at the first set of panels, initializes the browser, then repoints
' them at the third set. It then selects the saved tab, loads bookmarks and starts their worker,
' and hides or removes unused pages. Finally it shows the form, finishes the visible setup, drops
' the splash and restores the second session. The Initialize*Session methods overwrite the same
' shared fields, so the last one called decides which panels the rest of the form uses. Closing
' the form ends the whole process.
Imports LordeTra.Localizer
Imports System.Threading
Imports System.Text
Imports System.Media
Imports mshtml
Imports System.Drawing.Design
Imports System.Windows.Forms.VisualStyles
Imports System.Globalization.CultureInfo
Imports System.Security.Permissions
Imports System.Windows.Forms.Design

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses in any part of this partial class can attach to
    ''' these controls' events.
    ''' </summary>
    Friend WithEvents AddAlertField As AddAlertControl
    Friend WithEvents PopupNotifyTimer As System.Windows.Forms.Timer
    Friend WithEvents LordeTraOptionsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DocuGrabOptionsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShutdownGroup As LoadingOverlay
    Friend WithEvents WebFilterField As WebFilterPanel
    Friend WithEvents ResetOptionsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ScoopFontsOptionsField As ScoopFontsOptionsPanel
    Friend WithEvents AggregateTab As System.Windows.Forms.TabPage
    Friend WithEvents HeadlinesSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents BodySplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents EditBodyField As ArticleEditor
    Friend WithEvents EditCmsField As CmsEditorControl
    Friend WithEvents ToolSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BookmarkRestoreDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents BookmarkSaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents BookExportMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BookImportMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BookDeleteMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusAlertsLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents RefreshAlertsTimer As System.Windows.Forms.Timer
    Friend WithEvents EditHeadlinesField As EditHeadlinesPanel
    Friend WithEvents ManageAlertsControl As AlertsPanel
    Friend WithEvents AddGroupField As AddGroupPanel
    Friend WithEvents StopAlertsButton As System.Windows.Forms.Button
    Friend WithEvents SubscribeMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuickstartMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TellFriendsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PostFacebookMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoToAlrarelMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BookNewMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CommercialTimer As System.Windows.Forms.Timer
    Friend WithEvents WaitOverlayPanel As RoundedPanel
    Friend WithEvents BookVerticalManualSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents ScoopGeneralOptionsField As BrowserOptionsPanel
    Friend WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SideBySideMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BookVerticalAlertSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents BookSplitterAlert As System.Windows.Forms.SplitContainer
    Friend WithEvents SecondPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowserMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BrowserHomepageMenu As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' The signature matches EventHandler, so any control's event can be pointed here. Close raises
    ''' FormClosed, which reaches OnFormClosed and ends the process. Any exception from closing is
    ''' caught and dropped.
    ''' </summary>
    Friend Sub OnCloseRequested(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Close()

        Catch ex As Exception

        End Try
    End Sub
    Friend Sub ShowAboutMessage() Handles mnu_Help_About.Click
        ' The message text comes from the Localizer by its numeric key.
        MsgBox(Localizer.GetString(-1894371540))
    End Sub
    Friend Sub ResetMainLayout()
        Try
            ' The first session's panels must be current while Browser.Initialize runs.
            ' InitializeThirdSession then overwrites every field the first one set, so the third
            ' session's panels are what remain afterwards.
            InitializeFirstSession()
            Browser.Initialize()
            InitializeThirdSession()
            ' The saved view is clamped before it is used as a tab index. For example, a stored 9
            ' becomes GeneralLoggerTab, while values below 8 pass through unchanged.
            If CurrentView >= 8 Then
                CurrentView = AppSettings.ViewMode.GeneralLoggerTab
            End If
            ' The index is applied to the full page list, before any pages are removed below.
            ResultTabs.SelectedIndex = CurrentView
            BookmarkStore.LoadBookmarks()
            ' The background alert check starts once the bookmarks and alerts are loaded.
            BookmarkStore.StartWorkerThread()
            ' Indices 0, 1 and 4 refer to the original page order. Removing pages first would
            ' shift them.
            ResultTabs.TabPages(0).Text = Localizer.GetString(-1894371545)
            ResultTabs.TabPages(1).Text = Localizer.GetString(-1894371561)
            ResultTabs.TabPages(4).Text = Localizer.GetString(-1894371584)
            ResultTabs.TabPages.Remove(IntroTab)
            UrlBox2.Visible = False
            DomainFilter.Visible = False
            ScoopFontsOptionsField.Visible = False
            ResultTabs.TabPages.Remove(AggregateTab)
            LordeTraOptionsMenu.Visible = False
            DocuGrabOptionsMenu.Visible = False
            ResultTabs.TabPages.Remove(ImagesTab)
            ResultTabs.TabPages.Remove(OptionsTab2)
            ResultTabs.TabPages.Remove(MainTab)
            ResultTabs.TabPages.Remove(ReportsTab)
            ResultTabs.TabPages.Remove(ImagesTab2)
            ResultTabs.TabPages.Remove(SettingsTab)
            ResultTabs.TabPages.Remove(ResultsTab)
            ResultTabs.TabPages.Remove(PagesTab)
            ResultTabs.TabPages.Remove(LogTab)
            DocuGrabOptionsMenu.Visible = False
            Session2.LeftPaths = New PathColumnRegistry()
            Session2.RightPaths = New PathColumnRegistry()
            ' IsSorted is held True while the splitters are sized and reset to False in the second
            ' block.
            IsSorted = True
            CookieStore.Splitter.SplitterDistance = 550
            ProxyList.Splitter.SplitterDistance = 500
        Catch ex As Exception
        End Try
        ' Everything from here on runs even if the first block threw partway, because that block's
        ' exception is caught. The tabs stay hidden until setup is done.
        ResultTabs.Visible = False

        Me.Show()

        Try

            IsSorted = False
            TimeoutValue.TitlePanel.Visible = False
            RetryCount.CaptionPanel.Visible = False
            ' Each homepage button is enabled only when the homepage box holds text.
            CookieStore.HomepageButton.Enabled = IIf(ScoopGeneralOptionsField.GetHomepageBox.Text = String.Empty, False, True)
            ProxyList.HomepageButton.Enabled = IIf(ScoopGeneralOptionsField.GetHomepageBox.Text = String.Empty, False, True)
            ListKind = AppSettings.ListMode.Standard
            RefreshLayout()
            Browser.SetLoading(False)
            ApplyWindowTitle()
            ' Show followed by Hide creates the loading form's default instance and its window
            ' without leaving it on screen.
            My.Forms.frmLoading.Visible = False
            My.Forms.frmLoading.Show()
            My.Forms.frmLoading.Hide()
            FindState.SetVisible(True)
            Me.Focus()
            ' Setting TopMost and then clearing it raises the window above others once, without
            ' keeping it always on top.
            TopMost = True
            Me.BringToFront()
            TopMost = False

            ' A volatile write makes the new value visible to other threads, such as the bookmark
            ' worker already started above.
            Thread.VolatileWrite(ExportMode, 1)
            My.Forms.frmSplash.Hide()
            ' Assigning Nothing to a My.Forms default instance disposes it. A later access would
            ' build a new splash form.
            My.Forms.frmSplash = Nothing
            ResultTabs.Visible = True
            Me.Cursor = Cursors.Arrow
            ' A non-short-circuit And, so both conditions are always evaluated. The home page
            ' loads only when the crawler is hidden and nothing is being saved.
            If (Crawler.Visible = False And IsSaving = False) Then
                Browser.NavigateHome()
            End If
            If ResultTabs.SelectedIndex = 1 Then
                ' HoverDelay holds a pending item index, with -1 meaning none. It is reset after
                ' scrolling, so this happens at most once per pending value.
                If HoverDelay > -1 Then
                    CertificateList.ItemsList.Items(HoverDelay).EnsureVisible()
                    HoverDelay = -1
                End If
            End If
            ' Restoring the second session is the last step, after the window and tabs are
            ' visible.
            Session2.Restore()
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub ApplyWindowTitle()
        Try
            ' The window caption is set to the configuration file name.
            Me.Text = AppSettings.ConfigFileName
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub ClearPendingState()
        Try

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub InitializeFirstSession()

        Try
            ' Each field assigned here is shared form state that later code reads. _listState and
            ' RightListView are set only by the first and third sessions.
            _listState = Queue
            RightListView = Queue.RightList
            ContextButtons = LinkCollectionValue
            FilePanelState = Grabber
            LeftListView = Grabber.LeftList
            PreviousView = AppSettings.ViewMode.LoggerTab
            ParseRichTextBox = DetailForm.RichText
            TextGroupState = DetailForm
            ' The chosen panel gets a fresh, empty item list every time a session is applied.
            FilePanelState.Items = New ArrayList
        Catch ex As Exception
        End Try

    End Sub

    Friend Sub InitializeSecondSession()
        Try
            ' Unlike the other two sessions, this leaves _listState and RightListView as they
            ' were, so they keep whichever session set them last.
            ContextButtons = SearchButtons
            FilePanelState = Tracker
            LeftListView = Tracker.LeftList
            PreviousView = AppSettings.ViewMode.SearchLoggerTab
            ParseRichTextBox = MainForm.RichText
            TextGroupState = MainForm
            FilePanelState.Items = New ArrayList
        Catch ex As Exception
        End Try
    End Sub


    Friend Sub InitializeThirdSession()
        Try
            _listState = PreviewProgress
            RightListView = PreviewProgress.RightList
            ContextButtons = ExportTab
            FilePanelState = Navigator
            TextGroupState = StartupForm
            LeftListView = Navigator.LeftList
            PreviousView = AppSettings.ViewMode.GeneralLoggerTab
            ParseRichTextBox = StartupForm.RichText
            FilePanelState.Items = New ArrayList
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shows the activation page over the window (Help > Activate and the trial panel's Activate button).
    ''' </summary>
    Friend Sub ShowRegistrationDialog(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Activate.Click
        ' Reparenting to the form and clearing Dock lets SetBounds place the panel freely over
        ' everything else.
        grp_Activate.Parent = Me
        grp_Activate.Dock = DockStyle.None
        ' Integer division centres a 360 by 120 box. In an 800 by 600 client area, the left edge
        ' is (800-360)\2 = 220 and the top is (600-120)\2 = 240.
        grp_Activate.SetBounds((ClientSize.Width - 360) \ 2, (ClientSize.Height - 120) \ 2, 360, 120)
        grp_Activate.Visible = True
        grp_Activate.BringToFront()
    End Sub

    ''' <summary>
    ''' The welcome page's start button and Actions > ScanSync: scans the folders again and
    ''' compares the result with the stored one.
    ''' </summary>
    Friend Sub RefreshScanResults(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Act_ScanSync.Click
        AlertState.ResumeScan()
    End Sub

    ''' <summary>
    ''' Actions > ScanInit: clears the catalogue (asking first when it holds files) and scans the
    ''' folders anew.
    ''' </summary>
    Private Sub RestartScan(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Act_ScanInit.Click
        AlertState.CancelScan()
    End Sub

    ''' <summary>
    ''' Enter or Escape whose AcceptButton or CancelButton can't be selected (hidden, or on a tab
    ''' page the start removed) leaves the focus where it is, as on Windows; Mono's Form would make
    ''' that button the active control, and throws for one outside the form.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Only Enter and Escape map to a button. Every other key gives Nothing and goes straight
        ' to the base handling.
        Dim button As Control = TryCast(If(keyData = Keys.Enter, AcceptButton, If(keyData = Keys.Escape, CancelButton, Nothing)), Control)
        If button IsNot Nothing AndAlso Not (button.CanSelect AndAlso Contains(button)) Then Return True
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Protected Overrides Sub OnNotifyMessage(ByVal m As System.Windows.Forms.Message)
        Try
            ' Message &H14 is rewritten to 0 in the copy passed on, so the base handler never sees
            ' it as &H14. All other messages pass through unchanged.
            If m.Msg = &H14 Then
                m.Msg = 0
            End If
            MyBase.OnNotifyMessage(m)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' End stops the process at once, so no code after the form closes runs, including any other
    ''' open forms or the bookmark worker thread.
    ''' </summary>
    Private Sub OnFormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            End
        Catch ex As Exception
        End Try
    End Sub

End Class
