' Builds the main window and wires it to all of its panels and helpers. After the designer
' controls exist, the constructor sets paint styles and hands the form instance to each child
' panel and service object so they can call back into it. It then restores saved window bounds and
' layout, creates the controller objects that each take the form, sets browser start pages and
' captions, starts the session, runs one refresh and enables the refresh timer. The many Friend
' fields are shared state that the other parts of this class read and write; the values given here
' are their state at startup. Any failure during startup is shown in a message bar instead of
' escaping the constructor.
Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Index-like fields throughout start at -1, a value outside any zero-based index, while
    ''' counters and modes start at 0.
    ''' </summary>
    Friend HoveredTabIndex As Integer = -1
    Friend ScanLimit As Integer = 0
    Friend IsScanning As Boolean = False
    Friend IsLoaded As Boolean = True
    Friend IsDirty As Boolean = False
    Friend IsBusy As Boolean = False
    Friend IsPaused As Boolean = False
    Friend IsConnected As Boolean = False
    Friend IsUpdating As Boolean = False
    Friend PageCount As Integer = -1
    Friend ItemCount As Integer = -1
    Friend IsSorted As Boolean = True
    Friend IsVisible As Boolean = False
    Friend StartIndex As Integer = -1
    Friend EndIndex As Integer = -1
    ''' <summary>
    ''' Declared As Object, so 3000 is stored boxed and readers must convert it back before doing
    ''' arithmetic on it.
    ''' </summary>
    Friend LastResult As Object = 3000
    Friend IsFirstRun As Boolean = False
    Friend IsRestoring As Boolean = False
    Friend IsSaving As Boolean = False
    Friend ZoomFactor As Single = 0F
    ''' <summary>
    ''' Shadows hides Form.Opacity (a Double) with an Integer field, so code that sets Opacity
    ''' through a frmMain reference changes this field and not the window's transparency.
    ''' </summary>
    Friend Shadows Opacity As Integer = 5
    Friend RedValue As Byte = 0
    Friend GreenValue As Byte = 1
    Friend ResultState As ViewMode = ViewMode.Can_all
    Friend IsHovering As Boolean = False
    Friend IsSelecting As Boolean = False
    Friend IsExpanded As Boolean = False
    Friend IsCollapsed As Boolean = False
    Friend IsChecked As Boolean = False
    Friend IsEnabled As Boolean = False
    Friend IsModified As Boolean = False
    Friend IsKeyHandled As Boolean = False
    Friend HoverDelay As Integer = -1
    Friend IsTopmost As Boolean = False
    Friend IsMinimized As Boolean = False
    Friend BlueValue As Byte = 0
    Friend AlphaValue As Byte = 0
    Friend HueValue As Byte = 0
    Friend SaturationValue As Byte = 0
    Friend BrightnessValue As Byte = 0
    Friend FontSize As Integer = -1
    Friend LineWeight As Byte = 0
    Friend MarginTop As Byte = 0
    Friend MarginLeft As Byte = 0
    Friend MarginBottom As Byte = 0
    Friend TabWidth As Integer = 0
    Friend TabHeight As Integer = -1
    Friend StepFlag As Integer = 0
    Friend ScaleRed As Byte = 0
    Friend ProcessingFlag As Byte = 0
    Friend ScaleBlue As Byte = 0
    Friend ShadeLevel As Byte = 0
    Friend TintLevel As Byte = 0
    Friend ContrastLevel As Byte = 0
    Friend ClickCount As Integer = -1
    Friend FontWeight As Byte = 0
    Friend BorderStyle As Byte = 0
    Friend BorderWidth As Byte = 0
    Friend RetryCount2 As Integer = 0
    Friend PaddingLeft As Byte = 0
    Friend PaddingRight As Byte = 0
    Friend PaddingTop As Byte = 0
    Friend SelectedRow As Integer = -1
    Friend NextStep As Integer = -1
    Friend ScrollOffset As Integer = -1
    Friend OpacityLevel As Byte = 0
    Friend DisplayMode As Byte = 0
    Friend SortMode As Byte = 0
    Friend FilterMode As Byte = 0
    Friend ExportMode As Byte = 0
    Friend ImportMode As Byte = 0
    Friend ZoomMode As Byte = 0
    Friend ViewStyle As Byte = 0
    Friend ColorMode As Byte = 0
    Friend CloseRequested As Byte = 0
    Friend CloseConfirmed As Byte = 0
    Friend StartupMode As Byte = 0
    Friend SelectedIndex As Integer = 0
    Friend PreviousView As AppSettings.ViewMode = AppSettings.ViewMode.None
    Friend CtrlPressed As Boolean = False
    Friend StatusMessage As String = String.Empty
    ''' <summary>
    ''' The only Private field here; every other field is Friend and can be changed from anywhere in
    ''' the assembly.
    ''' </summary>
    Private DrawFlags As Byte = 0


    ''' <summary>
    ''' Designer controls must exist before anything below touches them, so InitializeComponent
    ''' comes first.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' If any step in this block throws, every later step is skipped, including the refresh
        ' timer start. The exception is reported and the constructor still returns a form that is
        ' only partly wired.
        Try

            'prevent flicker
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
            ' ResizeRedraw invalidates the whole client area on every resize, so custom painting
            ' is redrawn at the new size.
            SetStyle(ControlStyles.ResizeRedraw, True)
            DoubleBuffered = True

            'alow visual .net styles
            System.Windows.Forms.Application.EnableVisualStyles()

            'occasionally need to set a global variable
            'to allow access cross thread to a control elsewhere
            frmMain.CheckForIllegalCrossThreadCalls = False

            ' The registry object is created before it is given the form, so nothing in
            ' SetMainForm can see a Nothing ViewState.
            ViewState = New AssociationRegistry()
            ViewState.SetMainForm(Me)
            PaintHelper.HostForm = Me

            Tracker.AttachMain(Me)
            Queue.SetMainForm(Me)
            Grabber.AttachMain(Me)
            PreviewProgress.SetMainForm(Me)
            Navigator.AttachMain(Me)
            DepthLimit.SetMainForm(Me)
            ScanOptionsValue.SetMainForm(Me)
            FilterOptionsValue.SetMainForm(Me)
            PageScannerValue.InitScanner(Me)
            ImageScannerValue.InitScanner(Me)
            LinkScannerValue.InitScanner(Me)
            LinkScannerValue.InitScanner(Me)
            ImageCollectionValue.InitCollection(Me)
            LinkCollectionValue.InitCollection(Me)
            ExportTab.InitCollection(Me)
            QueueView.SetMainForm(Me)
            FileSaveGroup.AttachToForm(Me)
            Logger.AttachToMain(Me)
            LogWriter.InitLog(Me)
            Scheduler.AttachTo(Me)
            Crawler.SetMainForm(Me)
            LogWriter.InitLog(Me)
            PreviewForm.Initialize(Me)
            TreeHost.SetOwnerForm(Me)
            ActivateGroupField.SetMainForm(Me)
            ' Each panel is given the form first and hidden afterwards, so hiding does not stop it
            ' from being wired.
            ActivateGroupField.Visible = False
            grp_Update.SetMainForm(Me)
            FindDirGroup.SetMainForm(Me)
            StartupForm.SetMainForm(Me)
            MainForm.SetMainForm(Me)
            DetailForm.SetMainForm(Me)
            FindDirGroup.Visible = False
            UrlBox2.SetMainForm(Me)
            UrlBox2._headerText = StringTable.GetText(-1894381239)
            UrlBox2.Visible = False
            DomainFilter.SetMainForm(Me)
            DomainFilter.Title = StringTable.GetText(-1894304661)
            GetExportService.InitExport(Me)
            EmailDetailToolStrip.SetMainForm(Me)
            AboutBox.AttachToHost(Me)
            GetPageHost.SetMainForm(Me)
            GetLoadHost.InitLoadHost(Me)
            GetQueueModel.SetMainForm(Me)
            GetSettingsModel.AttachHostForm(Me)
            GetDownloadManager.AttachMainForm(Me)
            GetQueueModel.SetMainForm(Me)
            GetQueueModel.ListBrowser.AttachMainForm(Me)
            GetQueueModel.DetailBrowser.AttachMainForm(Me)
            GetQueueModel.AuthPanel.InitList(Me)
            GetOptionsModel.SetMainForm(Me)
            ProxyAuth.InitList(Me)
            HeaderList.SetMainForm(Me)
            ' ActiveView is set to each browser host just before that host is attached, here and
            ' again for RetryHost and PreviewHost; the last such assignment in this constructor
            ' leaves it at PreviewHost.
            ActiveView = ProxyHost
            ThreadCounter.BindMainForm(Me)
            ProxyHost.AttachMainForm(Me)
            ' With ScriptErrorsSuppressed, the WebBrowser control does not pop up dialogs for
            ' script errors in the pages it loads.
            ProxyHost.MainWebBrowser.ScriptErrorsSuppressed = True
            ProxyList.InitList(Me)
            ' ProxyList.InitList runs on the line above, so the list and its find control are set
            ' up before the dropdown menu is attached to it.
            ctl_CMSDropdownMenu_A.AttachTo(ProxyList.ctl_Find1)
            RetryCount.SetMainForm(Me)
            CookieJar.InitCookies(Me)
            CookieJar.ImportButton.Visible = False
            CookieJar.ExportButton.Visible = False
            ResumeBox.SetMainForm(Me)
            AgentBox.SetMainForm(Me)
            GetHistoryStore.SetMainForm(Me)
            ActiveView = RetryHost
            RetryHost.AttachMainForm(Me)
            RetryHost.MainWebBrowser.ScriptErrorsSuppressed = True
            SecureBox.HeaderLabel.Image = ImageResources.GetBitmapResource168()
            SecureBox.HeaderLabel.Text = StringTable.GetText(-1894380876)
            CertificateList.TitleLabel.Image = ImageResources.GetBitmapResource168()
            CertificateList.TitleLabel.Text = StringTable.GetText(-1894380876)
            ResumeBox.CaptionLabel.Text = StringTable.GetText(-1894289571)
            RedirectBox.CaptionLabel.Text = StringTable.GetText(-1894380896)
            CookieStore.InitList(Me)
            TimeoutValue.SetMainForm(Me)
            SecureBox.InitCookies(Me)
            RedirectBox.SetMainForm(Me)
            CertificateList.SetMainForm(Me)
            GetSessionState.SetMainForm(Me)
            GetSessionState.Visible = False
            ActiveView = PreviewHost
            PreviewHost.AttachMainForm(Me)
            PreviewHost.MainWebBrowser.ScriptErrorsSuppressed = True
            ExtensionFilter.AttachMainForm(Me)
            ' The program editor shows when the open-with list starts or opens an association.
            ExtensionFilter.Visible = False
            ' Panels that no line above hands the form to.
            Archive.AttachToHost(Me)
            Session.SetParentForm(Me)
            CookieEditor.SetMainForm(Me)
            ExportFilterValue.Initialize(Me)
            ucFindType.AttachMainForm(Me)
            grp_ListFind.SetMainForm(Me)
            ExportOptionsValue.SetMainForm(Me)
            FilterPanel.AttachMainForm(Me)
            StartupFormValue.SetParentForm(Me)
            ImageRecordStore.AttachToForm(Me)
            ThreadPool.AttachToForm(Me)
            GetProgressReporter.AttachToForm(Me)
            EmailHeaderToolStrip.SetMainForm(Me)
            PageRecordStore.SetMainForm(Me)

            ' The state helper needs the panels to be wired first. Its calls run in a fixed order:
            ' list views, then window bounds, then layout (saved or default), then splitter
            ' positions.
            FindState = New FormStatePersistence(Me)
            CalendarState = New DocumentTextExtractor()
            EmailState = New DocumentTextExtractor()
            FindState.ConfigureListViews()
            FindState.LoadWindowBounds(Me)
            FindState.LoadLayoutOrDefaults(Me)
            FindState.ApplySplitterSettings(Me)
            AccountState = New ScrapeWorker(Me)

            ' Both ends of the date range start at the same moment.
            TreeHost.dt_From.Value = Now
            TreeHost.dt_To.Value = Now
            PreviewForm.pan_Find.SendToBack()
            PreviewForm.ctl__DropShadow1.SendToBack()
            ' The Visible toggles end with both the cookie editor and the download manager hidden.
            CookieEditor.Visible = True
            CookieEditor.Visible = False
            GetDownloadManager.Visible = True
            GetDownloadManager.Visible = False

            BookmarkStore = New WebCacheManager(Me)
            ' DoEvents handles pending window messages here, so queued events can run while
            ' construction is still in progress.
            System.Windows.Forms.Application.DoEvents()
            Browser = New MainWindowHelper(Me)
            ' Focus events are hooked as soon as the helper exists, before the other controllers
            ' below are created.
            Browser.HookFocusEvents()
            Session2 = New ProjectController(Me)
            ScanWorker = New ScanWorkerType(Me)
            WebCache = New MailImporter(Me)
            ScanQueue = New QueueUpdater(Me)
            CacheState = New ListSearchBox(Me)
            OptionsState = New PageSaver(Me)
            AlertState = New DirectoryScanner(Me)
            AlertStore = New KeyDownHandler(Me)
            ProxyStore = New ResultsListController(Me)
            ScanState = New ListItemController(Me)

            ' New Uri throws if the text is not an absolute URI; only the browsers' start pages
            ' depend on it, so the rest of startup goes on without them.
            Try
                ' All five browsers parse the same text. A bad URI therefore throws on this first
                ' line and none of the five start pages is set.
                RetryHost.MainWebBrowser.Url = New Uri(StringTable.GetText(-1894310332))
                PreviewHost.MainWebBrowser.Url = New Uri(StringTable.GetText(-1894310332))
                ProxyHost.MainWebBrowser.Url = New Uri(StringTable.GetText(-1894310332))
                GetQueueModel.ListBrowser.MainWebBrowser.Url = New Uri(StringTable.GetText(-1894310332))
                GetQueueModel.DetailBrowser.MainWebBrowser.Url = New Uri(StringTable.GetText(-1894310332))
            Catch ex As UriFormatException
                ' The error is only logged, and startup continues with the captions below.
                ErrorLogger.Log(ex, "frmMain.New: browser start page")
            End Try

            ProxyAuth.LoginButton.Visible = False
            GetQueueModel.AuthPanel.LoginButton.Visible = False
            CookieStore.RemoveButton.Visible = False
            ProxyList.RemoveButton.Visible = False
            StartMenuItem.Visible = False
            GetExitMenuItem.Text = StringTable.GetText(-1894380915)
            GetHelpMenuItem.Text = StringTable.GetText(-1894380824)
            CookieStore.HeadingLabel.Text = StringTable.GetText(-1894380996)
            ProxyList.HeadingLabel.Text = StringTable.GetText(-1894380996)

            ' The session is initialised only after every controller above exists, because
            ' Session2 was created alongside them.
            Session2.InitializeSession()
            ResetMainLayout()

            ' AndAlso short-circuits, so the registry is checked only when the text is not empty.
            ' The offline panel is hidden only when both conditions hold.
            If AppSettings.ResourceText121 <> String.Empty AndAlso Browser.IsRegistryKeyPresent() Then
                QueueView.pan_Offline.Visible = False
            End If

            ' The click handler is called directly with Nothing for the sender and the event
            ' arguments, so it must not depend on either. This runs the first refresh at once
            ' rather than waiting for the first timer tick.
            HandleRefreshClick(Nothing, Nothing)
            GetRefreshTimer.Enabled = True

        Catch ex As Exception

            ' Any exception not caught by the inner Try ends startup here; the user sees a message
            ' bar with an OK button.
            Archive.ShowMessageCore(StringTable.GetText(-1894262066), AppSettings.ResourceText31, MessageBar.MessageButtons.OK, -1, -1, True)

        End Try

    End Sub

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components is Nothing when the designer created no components. The Finally block
            ' makes sure the base Form is disposed even if disposing the components throws.
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
