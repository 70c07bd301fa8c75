Partial Class frmMain
	Inherits System.Windows.Forms.Form

	Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
	Friend WithEvents OpeningMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ActionMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents PageSetup As System.Windows.Forms.PageSetupDialog
	Friend WithEvents ActivateMenu As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents SaveMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents OpenMenuItem2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents FirstSeparator As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents ProgressStatusLabel As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents HelpMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MainSplitter2 As System.Windows.Forms.SplitContainer
	Friend WithEvents LeftSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents TitleLabel As System.Windows.Forms.Label
	Friend WithEvents SubtitleLabel As System.Windows.Forms.Label
	Friend WithEvents PathLabel As System.Windows.Forms.Label
	Friend WithEvents CountLabel As System.Windows.Forms.Label
	Friend WithEvents BrowseButton As System.Windows.Forms.Button
	Friend WithEvents HintLabel As System.Windows.Forms.Label
	Friend WithEvents InfoLabel As System.Windows.Forms.Label
	Friend WithEvents StopButton2 As System.Windows.Forms.Button
	Friend WithEvents ToolTipHelper As System.Windows.Forms.ToolTip
	Friend WithEvents ExportMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents SecondSeparator2 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents SettingsMenuItem2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ViewMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolsMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents WindowMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolSeparator4 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents ExitMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents AboutMenuItem2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ContentSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents ResultTabs As System.Windows.Forms.TabControl
	Friend WithEvents ResultsTab As System.Windows.Forms.TabPage
	Friend WithEvents PreviewSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents DetailSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents Queue As DirectoryPanel
	Friend WithEvents OutputSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents Grabber As ControlHost
	Friend WithEvents TreeSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents PagesTab As System.Windows.Forms.TabPage
	Friend WithEvents ImagesTab As System.Windows.Forms.TabPage
	Friend WithEvents SearchBox As System.Windows.Forms.TextBox
	Friend WithEvents SearchLabel As System.Windows.Forms.Label
	Friend WithEvents GoButton As System.Windows.Forms.Button
	Friend WithEvents CancelButton As System.Windows.Forms.Button
	Friend WithEvents RetryButton As System.Windows.Forms.Button
	Friend WithEvents ClearButton As System.Windows.Forms.Button
	Friend WithEvents Session As RenameFilePanel
	Friend WithEvents UrlBox As System.Windows.Forms.TextBox
	Friend WithEvents OrgTab As System.Windows.Forms.TabPage
	Friend WithEvents LogSplitter2 As System.Windows.Forms.SplitContainer
	Friend WithEvents QueueSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents SideSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents Navigator As ControlHost
	Friend WithEvents FooterSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents SettingsTab As System.Windows.Forms.TabPage
	Friend WithEvents FolderLabel2 As System.Windows.Forms.Label
	Friend WithEvents FolderPicker As System.Windows.Forms.FolderBrowserDialog
	Friend WithEvents OptionsTab2 As System.Windows.Forms.TabPage
	Friend WithEvents FileSaveGroup As SaveOptionsPanel
	Friend WithEvents Scheduler As StatusOverlay
	Friend WithEvents Logger As FileConflictDialog
	Friend WithEvents HistoryMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents Archive As MessageBar
	Friend WithEvents ProgressSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents ThumbSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents StatusSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents PanelSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents Tracker As ControlHost
	Friend WithEvents HeaderSplitter As System.Windows.Forms.SplitContainer
	Friend WithEvents FilterSplitter2 As System.Windows.Forms.SplitContainer
	Friend WithEvents SpareSplitter As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Creates each control of the main window once, under its designer name (frmMain.vb), and hands
    ''' the same instance to the other field names the code uses for it (the lists in this file,
    ''' frmMain.Panels.Designer.vb, frmMain.Controls.vb and frmMain.Startup.vb). Tab order follows the indexes
    ''' RefreshLayout switches on: 0 Web, 1 Alerts, 2 Email, 3 Aggregate, 4 Options, 5 Find,
    ''' 6 Folders, 7 Organize, then the pages ResetMainLayout removes.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.dlg_Folder = New System.Windows.Forms.FolderBrowserDialog()
        Me.dlg_File = New System.Windows.Forms.OpenFileDialog()
        Me.dlg_SaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.BookMark_Restore = New System.Windows.Forms.OpenFileDialog()
        Me.BookMark_Save = New System.Windows.Forms.SaveFileDialog()
        Me.Print_Dialog = New System.Windows.Forms.PrintDialog()
        Me.Print_Preview = New System.Windows.Forms.PrintPreviewDialog()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.tmr_CheckScan = New System.Windows.Forms.Timer(Me.Components)
        Me.tmr_PopupNotify = New System.Windows.Forms.Timer(Me.Components)
        Me.tmr_RefreshAlertBookmarks = New System.Windows.Forms.Timer(Me.Components)
        Me.tmr_Commercial = New System.Windows.Forms.Timer(Me.Components)
        Me.TT = New System.Windows.Forms.ToolTip(Me.Components)
        Me.mnu_Cal = New System.Windows.Forms.ContextMenuStrip(Me.Components)
        Me.ms_Main = New System.Windows.Forms.MenuStrip()
        Me.mnu_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_File_OpenWith = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_File_SaveAsTxt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_File_Print = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_file_PrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_File_LordeTraOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_File_DocuGrabOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_File_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Actions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Act_ScanSync = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Act_ScanInit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mn_Act_Reset1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_act_RestoreScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_act_reinstall = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_act_ClearEmail = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_act_ResetOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Book = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Book_New = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Book_Export = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Book_Import = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Book_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Clear_Bookmarks = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_view = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_view_SideBySide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Browser = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Browser_Homepage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_help_help = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_help_quickstart = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Help_Upgrades = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_help_Subscribe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Activate = New System.Windows.Forms.ToolStripMenuItem()
        Me.TellYourFriendsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PostOnFacebookToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoToTalbeVoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Help_About = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Cal_Week = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Cal_Month = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectMultipleUniqueDaysCtlMouseClickToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectSequentialDaysShiftMouseClickToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ScrollMonthMouseWheelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.sBar = New System.Windows.Forms.StatusStrip()
        Me.sBar_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.status_lbl_status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sBar_Msg_Center = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sBar_PBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.sBar_Alerts = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_License = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ts_Main = New StatusToolbar()
        Me.tab_Main = New System.Windows.Forms.TabControl()
        Me.Tab_Main_Web = New System.Windows.Forms.TabPage()
        Me.Tab_Main_Alerts = New System.Windows.Forms.TabPage()
        Me.Tab_Main_Email = New System.Windows.Forms.TabPage()
        Me.Tab_Main_Aggregate = New System.Windows.Forms.TabPage()
        Me.Tab_Main_OptScoop = New System.Windows.Forms.TabPage()
        Me.Tab_Main_Find = New System.Windows.Forms.TabPage()
        Me.Tab_Main_HDV = New System.Windows.Forms.TabPage()
        Me.Tab_Main_ORG = New System.Windows.Forms.TabPage()
        Me.Tab_Main_Options = New System.Windows.Forms.TabPage()
        Me.Tab_Main_WinControls = New System.Windows.Forms.TabPage()
        Me.Tab_Main_WinControls1 = New System.Windows.Forms.TabPage()
        Me.Tab_Main_WinControls2 = New System.Windows.Forms.TabPage()
        Me.tab_Main_WinControls3 = New System.Windows.Forms.TabPage()
        Me.tab_Main_WinControls4 = New System.Windows.Forms.TabPage()
        Me.sp_Book_Main_Manual = New System.Windows.Forms.SplitContainer()
        Me.sp_Book_Manual = New System.Windows.Forms.SplitContainer()
        Me.Web_BookMark_Manual = New BookmarkBrowser()
        Me.ts_Web_Bookmarks_Manual = New WebBookToolbar()
        Me.sp_Book_Horiz_Manual = New System.Windows.Forms.SplitContainer()
        Me.Web_Link_Manual = New WebLinksControl()
        Me.ts_Web_Link_Manual = New LinkStrip()
        Me.sp_Book_Splitter_Manual = New System.Windows.Forms.SplitContainer()
        Me.ts_WebBrowser_Man = New BrowserHostPanel()
        Me.sp_web_web_Manual = New System.Windows.Forms.SplitContainer()
        Me.web_WebBrowser_Manual = New TabbedBrowser()
        Me.sp_Book_Vertical_Manual = New System.Windows.Forms.SplitContainer()
        Me.sp_Book_Main_Alert = New System.Windows.Forms.SplitContainer()
        Me.sp_Book_Alert = New System.Windows.Forms.SplitContainer()
        Me.Web_BookMark_Alert = New BookmarkBrowser()
        Me.ts_Web_Bookmarks_Alert = New WebBookToolbar()
        Me.sp_Book_Horiz_Alert = New System.Windows.Forms.SplitContainer()
        Me.Web_Link_Alert = New WebLinksControl()
        Me.ts_Web_Link_Alert = New LinkStrip()
        Me.sp_Book_Splitter_Alert = New System.Windows.Forms.SplitContainer()
        Me.ts_WebBrowser_Alert = New BrowserHostPanel()
        Me.sp_Web_Web_Alert = New System.Windows.Forms.SplitContainer()
        Me.web_WebBrowser_Alert = New TabbedBrowser()
        Me.sp_Book_Vertical_Alert = New System.Windows.Forms.SplitContainer()
        Me.grp_Web_Filter = New WebFilterPanel()
        Me.grp_web_Add_bookmark = New BookmarkEditor()
        Me.grp_web_Add_Topic = New TopicEditorControl()
        Me.grp_web_Add_Alert = New AddAlertControl()
        Me.Web_ManageAlerts = New AlertsPanel()
        Me.cmd_frmStopAlerts = New System.Windows.Forms.Button()
        Me.sp_email_Header = New System.Windows.Forms.SplitContainer()
        Me.sp_Google_lvw_300 = New System.Windows.Forms.SplitContainer()
        Me.email_Header = New EmailListPanel2()
        Me.TS_email_header = New EmailToolbar2()
        Me.sp_email_detail = New System.Windows.Forms.SplitContainer()
        Me.email_Detail = New EmailListPanel()
        Me.TS_eMail_Detail = New EmailToolbar()
        Me.sp_email_Detail2 = New System.Windows.Forms.SplitContainer()
        Me.TS_Email_Webbrowser = New BrowserHostPanel()
        Me.email_WebBrowser = New TabbedBrowser()
        Me.sp_edit_Headlines = New System.Windows.Forms.SplitContainer()
        Me.grp_Edit_Headlines = New EditHeadlinesPanel()
        Me.sp_edit_Body = New System.Windows.Forms.SplitContainer()
        Me.grp_Edit_Body = New ArticleEditor()
        Me.grp_Edit_CMS = New CmsEditorControl()
        Me.grp_edit_AddGroup = New AddGroupPanel()
        Me.grp_options_OpenWithModify = New ProgramEditPanel()
        Me.grp_Options_OpenWith = New OpenWithOptionsPanel()
        Me.grp_Options_Stats = New FileCountPanel()
        Me.grp_Options_HoverSpeed = New MouseSpeedOptions()
        Me.grp_Options_EmailGroup = New EmailAccountsControl()
        Me.grp_Options_Email = New EmailOptionsControl()
        Me.grp_Options_ScoopFonts = New ScoopFontsOptionsPanel()
        Me.grp_Options_ScoopGeneral = New BrowserOptionsPanel()
        Me.sp_Find_And_Calendar_Dist_356 = New System.Windows.Forms.SplitContainer()
        Me.sp_Find_Files_Dist_143 = New System.Windows.Forms.SplitContainer()
        Me.sp_Findit_1063 = New System.Windows.Forms.SplitContainer()
        Me.grp_Findit = New FindPanel3()
        Me.grp_Findit_Limit = New FindFilesPanel()
        Me.grp_Calendar = New CalendarGroupPanel()
        Me.grp_Dir_Find = New FindDirPanel()
        Me.ts_Dir_FIND = New DirectoryToolbar()
        Me.sp_Find_File = New System.Windows.Forms.SplitContainer()
        Me.File_FIND = New ControlHost()
        Me.ts_File_Find = New ToolbarControl()
        Me.grp_text_Find = New TextPreviewPanel()
        Me.ts_Pbox_FIND = New ContextMenuHost()
        Me.grp_find_lvw = New FindPanel()
        Me.grp_txtBox_Find = New FindPanel2()
        Me.sp_Dir_HDV = New System.Windows.Forms.SplitContainer()
        Me.Dir_HDV = New DirectoryPanel()
        Me.ts_Dir_HDV = New DirectoryToolbar()
        Me.sp_File_HDV = New System.Windows.Forms.SplitContainer()
        Me.File_HDV = New ControlHost()
        Me.ts_File_HDV = New ToolbarControl()
        Me.Splitter1 = New System.Windows.Forms.SplitContainer()
        Me.grp_Text_HDV = New TextPreviewPanel()
        Me.ts_Pbox_HDV = New ContextMenuHost()
        Me.sp_Dir_ORG = New System.Windows.Forms.SplitContainer()
        Me.Dir_ORG = New DirectoryPanel()
        Me.ts_Dir_ORG = New DirectoryToolbar()
        Me.sp_File_ORG = New System.Windows.Forms.SplitContainer()
        Me.File_ORG = New ControlHost()
        Me.ts_File_Org = New ToolbarControl()
        Me.grp_Text_ORG = New TextPreviewPanel()
        Me.ts_Pbox_ORG = New ContextMenuHost()
        Me.grp_Scan_Status = New ScanProgressPanel()
        Me.grp_Options_Folder = New ScanOptionsPanel()
        Me.grp_Options_Scan = New DateSizeFilterPanel()
        Me.grp_Help_About = New AboutBox()
        Me.grp_File_Rename = New RenameFilePanel()
        Me.txt_File_Rename = New System.Windows.Forms.TextBox()
        Me.txt_Dir_Rename = New System.Windows.Forms.TextBox()
        Me.lbl_Extra = New System.Windows.Forms.Label()
        Me.grp_File_Save = New SaveOptionsPanel()
        Me.grp_Activate = New ActivatePanel()
        Me.grp_Welcome = New ScanWelcomeView()
        Me.grp_MsgBox = New MessageBar()
        Me.grp_Wait = New LoadingOverlay()
        Me.grp_Must_Configure = New LoadingOverlay()
        Me.grp_Shutdown = New LoadingOverlay()
        Me.grp_Pbar_Generic = New ProgressOverlay()
        Me.pan_Wait = New RoundedPanel()
        Me.grp_FIle_Save_Status = New StatusOverlay()
        Me.grp_File_Save_Overwrite = New FileConflictDialog()
        Me.grp_Trial = New TrialControl()
        Me.cmd_Sync = New HoverButtonControl()
        Me.cmd_HDV_FileDown = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label_m3 = New System.Windows.Forms.Label()
        Me.Label9_m = New System.Windows.Forms.Label()
        Me.Label8_m = New System.Windows.Forms.Label()
        Me.Label5_m = New System.Windows.Forms.Label()
        Me.Label_m4 = New System.Windows.Forms.Label()
        Me.lbl_CurrTab = New System.Windows.Forms.Label()
        Me.grp_ListFind = New ListFindPanel()
        Me.ctl_CMSDropdownMenu_A = New SearchDropdown()
        Me.SuspendLayout()
        Me.Print_Preview.Name = "Print_Preview"
        Me.mnu_File.Text = "File"
        Me.mnu_File.Name = "mnu_File"
        Me.mnu_File_OpenWith.Text = "OpenWith"
        Me.mnu_File_OpenWith.Name = "mnu_File_OpenWith"
        Me.mnu_File_SaveAsTxt.Text = "SaveAsTxt"
        Me.mnu_File_SaveAsTxt.Name = "mnu_File_SaveAsTxt"
        Me.mnu_File_Print.Text = "Print"
        Me.mnu_File_Print.Name = "mnu_File_Print"
        Me.mnu_file_PrintPreview.Text = "file PrintPreview"
        Me.mnu_file_PrintPreview.Name = "mnu_file_PrintPreview"
        Me.mnu_File_LordeTraOptions.Text = "LordeTraOptions"
        Me.mnu_File_LordeTraOptions.Name = "mnu_File_LordeTraOptions"
        Me.mnu_File_DocuGrabOptions.Text = "DocuGrabOptions"
        Me.mnu_File_DocuGrabOptions.Name = "mnu_File_DocuGrabOptions"
        Me.ToolStripMenuItem2.Text = "2"
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.mnu_File_Exit.Text = "Exit"
        Me.mnu_File_Exit.Name = "mnu_File_Exit"
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.mnu_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_File_OpenWith, Me.mnu_File_SaveAsTxt, Me.mnu_File_Print, Me.mnu_file_PrintPreview, Me.ToolStripSeparator6, Me.mnu_File_LordeTraOptions, Me.mnu_File_DocuGrabOptions, Me.ToolStripMenuItem2, Me.ToolStripSeparator2, Me.mnu_File_Exit})
        Me.mnu_Actions.Text = "Actions"
        Me.mnu_Actions.Name = "mnu_Actions"
        Me.mnu_Act_ScanSync.Text = "ScanSync"
        Me.mnu_Act_ScanSync.Name = "mnu_Act_ScanSync"
        Me.mnu_Act_ScanInit.Text = "ScanInit"
        Me.mnu_Act_ScanInit.Name = "mnu_Act_ScanInit"
        Me.mn_Act_Reset1.Text = "Reset1"
        Me.mn_Act_Reset1.Name = "mn_Act_Reset1"
        Me.mnu_act_RestoreScreen.Text = "RestoreScreen"
        Me.mnu_act_RestoreScreen.Name = "mnu_act_RestoreScreen"
        Me.mnu_act_reinstall.Text = "reinstall"
        Me.mnu_act_reinstall.Name = "mnu_act_reinstall"
        Me.mnu_act_ClearEmail.Text = "ClearEmail"
        Me.mnu_act_ClearEmail.Name = "mnu_act_ClearEmail"
        Me.mnu_act_ResetOptions.Text = "ResetOptions"
        Me.mnu_act_ResetOptions.Name = "mnu_act_ResetOptions"
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.mnu_Actions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Act_ScanSync, Me.mnu_Act_ScanInit, Me.ToolStripSeparator3, Me.mn_Act_Reset1, Me.mnu_act_RestoreScreen, Me.mnu_act_reinstall, Me.mnu_act_ClearEmail, Me.ToolStripSeparator7, Me.mnu_act_ResetOptions})
        Me.mnu_Book.Text = "Bookmarks"
        Me.mnu_Book.Name = "mnu_Book"
        Me.mnu_Book_New.Text = "New"
        Me.mnu_Book_New.Name = "mnu_Book_New"
        Me.mnu_Book_Export.Text = "Export"
        Me.mnu_Book_Export.Name = "mnu_Book_Export"
        Me.mnu_Book_Import.Text = "Import"
        Me.mnu_Book_Import.Name = "mnu_Book_Import"
        Me.mnu_Book_Delete.Text = "Delete"
        Me.mnu_Book_Delete.Name = "mnu_Book_Delete"
        Me.mnu_Clear_Bookmarks.Text = "Clear Bookmarks"
        Me.mnu_Clear_Bookmarks.Name = "mnu_Clear_Bookmarks"
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.mnu_Book.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Book_New, Me.ToolStripSeparator9, Me.mnu_Book_Export, Me.mnu_Book_Import, Me.ToolStripSeparator11, Me.mnu_Book_Delete, Me.mnu_Clear_Bookmarks})
        Me.mnu_view.Text = "View"
        Me.mnu_view.Name = "mnu_view"
        Me.mnu_view_SideBySide.Text = "SideBySide"
        Me.mnu_view_SideBySide.Name = "mnu_view_SideBySide"
        Me.mnu_view.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_view_SideBySide})
        Me.mnu_Browser.Text = "Browser"
        Me.mnu_Browser.Name = "mnu_Browser"
        Me.mnu_Browser_Homepage.Text = "Homepage"
        Me.mnu_Browser_Homepage.Name = "mnu_Browser_Homepage"
        Me.mnu_Browser.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Browser_Homepage})
        Me.mnu_Help.Text = "Help"
        Me.mnu_Help.Name = "mnu_Help"
        Me.mnu_help_help.Text = "help"
        Me.mnu_help_help.Name = "mnu_help_help"
        Me.mnu_help_quickstart.Text = "quickstart"
        Me.mnu_help_quickstart.Name = "mnu_help_quickstart"
        Me.mnu_Help_Upgrades.Text = "Upgrades"
        Me.mnu_Help_Upgrades.Name = "mnu_Help_Upgrades"
        Me.mnu_help_Subscribe.Text = "Subscribe"
        Me.mnu_help_Subscribe.Name = "mnu_help_Subscribe"
        Me.mnu_Activate.Text = "Activate"
        Me.mnu_Activate.Name = "mnu_Activate"
        Me.TellYourFriendsToolStripMenuItem.Text = "TellYourFriends"
        Me.TellYourFriendsToolStripMenuItem.Name = "TellYourFriendsToolStripMenuItem"
        Me.PostOnFacebookToolStripMenuItem.Text = "PostOnFacebook"
        Me.PostOnFacebookToolStripMenuItem.Name = "PostOnFacebookToolStripMenuItem"
        Me.GoToTalbeVoToolStripMenuItem.Text = "GoToTalbeVo"
        Me.GoToTalbeVoToolStripMenuItem.Name = "GoToTalbeVoToolStripMenuItem"
        Me.TellYourFriendsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PostOnFacebookToolStripMenuItem, Me.GoToTalbeVoToolStripMenuItem})
        Me.mnu_Help_About.Text = "About"
        Me.mnu_Help_About.Name = "mnu_Help_About"
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.mnu_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_help_help, Me.mnu_help_quickstart, Me.ToolStripSeparator5, Me.mnu_Help_Upgrades, Me.mnu_help_Subscribe, Me.mnu_Activate, Me.TellYourFriendsToolStripMenuItem, Me.ToolStripSeparator1, Me.mnu_Help_About})
        Me.ms_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_File, Me.mnu_Actions, Me.mnu_Book, Me.mnu_view, Me.mnu_Browser, Me.mnu_Help})
        Me.ms_Main.Dock = System.Windows.Forms.DockStyle.Top
        Me.ms_Main.Name = "ms_Main"
        Me.mnu_Cal_Week.Text = "Week"
        Me.mnu_Cal_Week.Name = "mnu_Cal_Week"
        Me.mnu_Cal_Month.Text = "Month"
        Me.mnu_Cal_Month.Name = "mnu_Cal_Month"
        Me.SelectMultipleUniqueDaysCtlMouseClickToolStripMenuItem.Text = "SelectMultipleUniqueDaysCtlMouseClick"
        Me.SelectMultipleUniqueDaysCtlMouseClickToolStripMenuItem.Name = "SelectMultipleUniqueDaysCtlMouseClickToolStripMenuItem"
        Me.SelectSequentialDaysShiftMouseClickToolStripMenuItem.Text = "SelectSequentialDaysShiftMouseClick"
        Me.SelectSequentialDaysShiftMouseClickToolStripMenuItem.Name = "SelectSequentialDaysShiftMouseClickToolStripMenuItem"
        Me.ScrollMonthMouseWheelToolStripMenuItem.Text = "ScrollMonthMouseWheel"
        Me.ScrollMonthMouseWheelToolStripMenuItem.Name = "ScrollMonthMouseWheelToolStripMenuItem"
        Me.mnu_Cal.Name = "mnu_Cal"
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.mnu_Cal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Cal_Week, Me.mnu_Cal_Month, Me.ToolStripSeparator14, Me.SelectMultipleUniqueDaysCtlMouseClickToolStripMenuItem, Me.SelectSequentialDaysShiftMouseClickToolStripMenuItem, Me.ToolStripSeparator16, Me.ScrollMonthMouseWheelToolStripMenuItem})
        Me.sBar.Name = "sBar"
        Me.status_lbl_status.Name = "status_lbl_status"
        Me.sBar_Msg_Center.Name = "sBar_Msg_Center"
        Me.sBar_PBar.Name = "sBar_PBar"
        Me.sBar_Alerts.Name = "sBar_Alerts"
        Me.lbl_License.Name = "lbl_License"
        Me.sBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sBar_Status, Me.status_lbl_status, Me.sBar_Msg_Center, Me.sBar_PBar, Me.sBar_Alerts, Me.lbl_License})
        Me.sBar_Status.Spring = True
        Me.sBar_Status.Name = "sBar_Status"
        Me.ts_Main.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Main.Name = "ts_Main"
        Me.tab_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Main.Name = "tab_Main"
        Me.Tab_Main_Web.Text = "Web"
        Me.Tab_Main_Web.Name = "Tab_Main_Web"
        Me.tab_Main.Controls.Add(Me.Tab_Main_Web)
        Me.Tab_Main_Alerts.Text = "Alerts"
        Me.Tab_Main_Alerts.Name = "Tab_Main_Alerts"
        Me.tab_Main.Controls.Add(Me.Tab_Main_Alerts)
        Me.Tab_Main_Email.Text = "Email"
        Me.Tab_Main_Email.Name = "Tab_Main_Email"
        Me.tab_Main.Controls.Add(Me.Tab_Main_Email)
        Me.Tab_Main_Aggregate.Text = "Aggregate"
        Me.Tab_Main_Aggregate.Name = "Tab_Main_Aggregate"
        Me.tab_Main.Controls.Add(Me.Tab_Main_Aggregate)
        Me.Tab_Main_OptScoop.Text = "Options"
        Me.Tab_Main_OptScoop.Name = "Tab_Main_OptScoop"
        Me.tab_Main.Controls.Add(Me.Tab_Main_OptScoop)
        Me.Tab_Main_Find.Text = "Find"
        Me.Tab_Main_Find.Name = "Tab_Main_Find"
        Me.tab_Main.Controls.Add(Me.Tab_Main_Find)
        Me.Tab_Main_HDV.Text = "Folders"
        Me.Tab_Main_HDV.Name = "Tab_Main_HDV"
        Me.tab_Main.Controls.Add(Me.Tab_Main_HDV)
        Me.Tab_Main_ORG.Text = "Organize"
        Me.Tab_Main_ORG.Name = "Tab_Main_ORG"
        Me.tab_Main.Controls.Add(Me.Tab_Main_ORG)
        Me.Tab_Main_Options.Text = "About"
        Me.Tab_Main_Options.Name = "Tab_Main_Options"
        Me.tab_Main.Controls.Add(Me.Tab_Main_Options)
        Me.Tab_Main_WinControls.Text = "Rename"
        Me.Tab_Main_WinControls.Name = "Tab_Main_WinControls"
        Me.tab_Main.Controls.Add(Me.Tab_Main_WinControls)
        Me.Tab_Main_WinControls1.Text = "Save"
        Me.Tab_Main_WinControls1.Name = "Tab_Main_WinControls1"
        Me.tab_Main.Controls.Add(Me.Tab_Main_WinControls1)
        Me.Tab_Main_WinControls2.Text = "Scan"
        Me.Tab_Main_WinControls2.Name = "Tab_Main_WinControls2"
        Me.tab_Main.Controls.Add(Me.Tab_Main_WinControls2)
        Me.tab_Main_WinControls3.Text = "Activate"
        Me.tab_Main_WinControls3.Name = "tab_Main_WinControls3"
        Me.tab_Main.Controls.Add(Me.tab_Main_WinControls3)
        Me.tab_Main_WinControls4.Text = "Welcome"
        Me.tab_Main_WinControls4.Name = "tab_Main_WinControls4"
        Me.tab_Main.Controls.Add(Me.tab_Main_WinControls4)
        Me.Tab_Main_OptScoop.AutoScroll = True
        ' Web tab (the Alerts tab below has the same nesting): sp_Book_Main_Manual's Panel1 stays empty
        ' for the links list in the side-by-side view (SetPanelsCollapsed), its Panel2 holds
        ' sp_web_web_Manual: the bookmark column, then sp_Book_Vertical_Manual with the browser's strip
        ' over the browser (sp_Book_Splitter_Manual) in its one panel.
        Me.sp_Book_Main_Manual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Book_Main_Manual.Name = "sp_Book_Main_Manual"
        Me.Tab_Main_Web.Controls.Add(Me.sp_Book_Main_Manual)
        Me.sp_Book_Manual.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_Book_Manual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Book_Manual.Name = "sp_Book_Manual"
        Me.sp_web_web_Manual.Panel1.Controls.Add(Me.sp_Book_Manual)
        Me.Web_BookMark_Manual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Web_BookMark_Manual.Name = "Web_BookMark_Manual"
        Me.sp_Book_Manual.Panel1.Controls.Add(Me.Web_BookMark_Manual)
        Me.ts_Web_Bookmarks_Manual.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Web_Bookmarks_Manual.Name = "ts_Web_Bookmarks_Manual"
        Me.sp_Book_Manual.Panel1.Controls.Add(Me.ts_Web_Bookmarks_Manual)
        Me.sp_Book_Horiz_Manual.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_Book_Horiz_Manual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Book_Horiz_Manual.Name = "sp_Book_Horiz_Manual"
        Me.sp_Book_Manual.Panel2.Controls.Add(Me.sp_Book_Horiz_Manual)
        Me.Web_Link_Manual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Web_Link_Manual.Name = "Web_Link_Manual"
        Me.sp_Book_Horiz_Manual.Panel1.Controls.Add(Me.Web_Link_Manual)
        Me.ts_Web_Link_Manual.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Web_Link_Manual.Name = "ts_Web_Link_Manual"
        Me.sp_Book_Horiz_Manual.Panel1.Controls.Add(Me.ts_Web_Link_Manual)
        Me.sp_Book_Splitter_Manual.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_Book_Splitter_Manual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Book_Splitter_Manual.Name = "sp_Book_Splitter_Manual"
        Me.sp_Book_Vertical_Manual.Panel1.Controls.Add(Me.sp_Book_Splitter_Manual)
        Me.ts_WebBrowser_Man.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ts_WebBrowser_Man.Name = "ts_WebBrowser_Man"
        Me.sp_Book_Splitter_Manual.Panel1.Controls.Add(Me.ts_WebBrowser_Man)
        Me.sp_web_web_Manual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_web_web_Manual.Name = "sp_web_web_Manual"
        Me.sp_Book_Main_Manual.Panel2.Controls.Add(Me.sp_web_web_Manual)
        Me.web_WebBrowser_Manual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.web_WebBrowser_Manual.Name = "web_WebBrowser_Manual"
        Me.sp_Book_Splitter_Manual.Panel2.Controls.Add(Me.web_WebBrowser_Manual)
        Me.sp_Book_Vertical_Manual.Panel2Collapsed = True
        Me.sp_Book_Vertical_Manual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Book_Vertical_Manual.Name = "sp_Book_Vertical_Manual"
        Me.sp_web_web_Manual.Panel2.Controls.Add(Me.sp_Book_Vertical_Manual)
        Me.sp_Book_Main_Alert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Book_Main_Alert.Name = "sp_Book_Main_Alert"
        Me.Tab_Main_Alerts.Controls.Add(Me.sp_Book_Main_Alert)
        Me.sp_Book_Alert.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_Book_Alert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Book_Alert.Name = "sp_Book_Alert"
        Me.sp_Web_Web_Alert.Panel1.Controls.Add(Me.sp_Book_Alert)
        Me.Web_BookMark_Alert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Web_BookMark_Alert.Name = "Web_BookMark_Alert"
        Me.sp_Book_Alert.Panel1.Controls.Add(Me.Web_BookMark_Alert)
        Me.ts_Web_Bookmarks_Alert.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Web_Bookmarks_Alert.Name = "ts_Web_Bookmarks_Alert"
        Me.sp_Book_Alert.Panel1.Controls.Add(Me.ts_Web_Bookmarks_Alert)
        Me.sp_Book_Horiz_Alert.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_Book_Horiz_Alert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Book_Horiz_Alert.Name = "sp_Book_Horiz_Alert"
        Me.sp_Book_Alert.Panel2.Controls.Add(Me.sp_Book_Horiz_Alert)
        Me.Web_Link_Alert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Web_Link_Alert.Name = "Web_Link_Alert"
        Me.sp_Book_Horiz_Alert.Panel1.Controls.Add(Me.Web_Link_Alert)
        Me.ts_Web_Link_Alert.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Web_Link_Alert.Name = "ts_Web_Link_Alert"
        Me.sp_Book_Horiz_Alert.Panel1.Controls.Add(Me.ts_Web_Link_Alert)
        Me.sp_Book_Splitter_Alert.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_Book_Splitter_Alert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Book_Splitter_Alert.Name = "sp_Book_Splitter_Alert"
        Me.sp_Book_Vertical_Alert.Panel1.Controls.Add(Me.sp_Book_Splitter_Alert)
        Me.ts_WebBrowser_Alert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ts_WebBrowser_Alert.Name = "ts_WebBrowser_Alert"
        Me.sp_Book_Splitter_Alert.Panel1.Controls.Add(Me.ts_WebBrowser_Alert)
        Me.sp_Web_Web_Alert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Web_Web_Alert.Name = "sp_Web_Web_Alert"
        Me.sp_Book_Main_Alert.Panel2.Controls.Add(Me.sp_Web_Web_Alert)
        Me.web_WebBrowser_Alert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.web_WebBrowser_Alert.Name = "web_WebBrowser_Alert"
        Me.sp_Book_Splitter_Alert.Panel2.Controls.Add(Me.web_WebBrowser_Alert)
        Me.sp_Book_Vertical_Alert.Panel2Collapsed = True
        Me.sp_Book_Vertical_Alert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Book_Vertical_Alert.Name = "sp_Book_Vertical_Alert"
        Me.sp_Web_Web_Alert.Panel2.Controls.Add(Me.sp_Book_Vertical_Alert)
        Me.grp_Web_Filter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Web_Filter.Name = "grp_Web_Filter"
        Me.sp_Book_Horiz_Manual.Panel2.Controls.Add(Me.grp_Web_Filter)
        Me.grp_web_Add_bookmark.Visible = False
        Me.grp_web_Add_bookmark.Name = "grp_web_Add_bookmark"
        Me.Tab_Main_Web.Controls.Add(Me.grp_web_Add_bookmark)
        Me.grp_web_Add_Topic.Visible = False
        Me.grp_web_Add_Topic.Name = "grp_web_Add_Topic"
        Me.Tab_Main_Web.Controls.Add(Me.grp_web_Add_Topic)
        Me.grp_web_Add_Alert.Visible = False
        Me.grp_web_Add_Alert.Name = "grp_web_Add_Alert"
        Me.Tab_Main_Web.Controls.Add(Me.grp_web_Add_Alert)
        Me.Web_ManageAlerts.Visible = False
        Me.Web_ManageAlerts.Name = "Web_ManageAlerts"
        Me.Tab_Main_Alerts.Controls.Add(Me.Web_ManageAlerts)
        ' The stop-alerts button (as ArticleEditor's cmd_StopAlerts) sits at the tab's top right,
        ' over the tab's panels.
        Me.cmd_frmStopAlerts.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cmd_frmStopAlerts.BackColor = System.Drawing.Color.Gainsboro
        Me.cmd_frmStopAlerts.BackgroundImage = ImageResources.GetBitmapResource129()
        Me.cmd_frmStopAlerts.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmd_frmStopAlerts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_frmStopAlerts.Location = New System.Drawing.Point(181, 2)
        Me.cmd_frmStopAlerts.Size = New System.Drawing.Size(15, 16)
        Me.cmd_frmStopAlerts.Name = "cmd_frmStopAlerts"
        Me.Tab_Main_Alerts.Controls.Add(Me.cmd_frmStopAlerts)
        Me.cmd_frmStopAlerts.BringToFront()
        Me.sp_email_Header.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_email_Header.Name = "sp_email_Header"
        Me.Tab_Main_Email.Controls.Add(Me.sp_email_Header)
        Me.sp_Google_lvw_300.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_Google_lvw_300.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Google_lvw_300.Name = "sp_Google_lvw_300"
        Me.sp_email_Header.Panel1.Controls.Add(Me.sp_Google_lvw_300)
        Me.email_Header.Dock = System.Windows.Forms.DockStyle.Fill
        Me.email_Header.Name = "email_Header"
        Me.sp_Google_lvw_300.Panel1.Controls.Add(Me.email_Header)
        Me.TS_email_header.Dock = System.Windows.Forms.DockStyle.Top
        Me.TS_email_header.Name = "TS_email_header"
        Me.sp_Google_lvw_300.Panel1.Controls.Add(Me.TS_email_header)
        Me.sp_email_detail.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_email_detail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_email_detail.Name = "sp_email_detail"
        Me.sp_Google_lvw_300.Panel2.Controls.Add(Me.sp_email_detail)
        Me.email_Detail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.email_Detail.Name = "email_Detail"
        Me.sp_email_detail.Panel1.Controls.Add(Me.email_Detail)
        Me.TS_eMail_Detail.Dock = System.Windows.Forms.DockStyle.Top
        Me.TS_eMail_Detail.Name = "TS_eMail_Detail"
        Me.sp_email_detail.Panel1.Controls.Add(Me.TS_eMail_Detail)
        Me.sp_email_Detail2.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_email_Detail2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_email_Detail2.Name = "sp_email_Detail2"
        Me.sp_email_Header.Panel2.Controls.Add(Me.sp_email_Detail2)
        Me.TS_Email_Webbrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TS_Email_Webbrowser.Name = "TS_Email_Webbrowser"
        Me.sp_email_Detail2.Panel1.Controls.Add(Me.TS_Email_Webbrowser)
        Me.email_WebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.email_WebBrowser.Name = "email_WebBrowser"
        Me.sp_email_Detail2.Panel2.Controls.Add(Me.email_WebBrowser)
        Me.sp_edit_Headlines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_edit_Headlines.Name = "sp_edit_Headlines"
        Me.Tab_Main_Aggregate.Controls.Add(Me.sp_edit_Headlines)
        Me.grp_Edit_Headlines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Edit_Headlines.Name = "grp_Edit_Headlines"
        Me.sp_edit_Headlines.Panel1.Controls.Add(Me.grp_Edit_Headlines)
        Me.sp_edit_Body.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_edit_Body.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_edit_Body.Name = "sp_edit_Body"
        Me.sp_edit_Headlines.Panel2.Controls.Add(Me.sp_edit_Body)
        Me.grp_Edit_Body.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Edit_Body.Name = "grp_Edit_Body"
        Me.sp_edit_Body.Panel1.Controls.Add(Me.grp_Edit_Body)
        Me.grp_Edit_CMS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Edit_CMS.Name = "grp_Edit_CMS"
        Me.sp_edit_Body.Panel2.Controls.Add(Me.grp_Edit_CMS)
        Me.grp_edit_AddGroup.Visible = False
        Me.grp_edit_AddGroup.Name = "grp_edit_AddGroup"
        Me.Tab_Main_Aggregate.Controls.Add(Me.grp_edit_AddGroup)
        Me.grp_options_OpenWithModify.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_options_OpenWithModify.Name = "grp_options_OpenWithModify"
        Me.Tab_Main_OptScoop.Controls.Add(Me.grp_options_OpenWithModify)
        Me.grp_Options_OpenWith.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_Options_OpenWith.Name = "grp_Options_OpenWith"
        Me.Tab_Main_OptScoop.Controls.Add(Me.grp_Options_OpenWith)
        Me.grp_Options_Stats.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_Options_Stats.Name = "grp_Options_Stats"
        Me.Tab_Main_OptScoop.Controls.Add(Me.grp_Options_Stats)
        Me.grp_Options_HoverSpeed.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_Options_HoverSpeed.Name = "grp_Options_HoverSpeed"
        Me.Tab_Main_OptScoop.Controls.Add(Me.grp_Options_HoverSpeed)
        Me.grp_Options_EmailGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_Options_EmailGroup.Name = "grp_Options_EmailGroup"
        Me.Tab_Main_OptScoop.Controls.Add(Me.grp_Options_EmailGroup)
        Me.grp_Options_Email.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_Options_Email.Name = "grp_Options_Email"
        Me.Tab_Main_OptScoop.Controls.Add(Me.grp_Options_Email)
        Me.grp_Options_ScoopFonts.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_Options_ScoopFonts.Name = "grp_Options_ScoopFonts"
        Me.Tab_Main_OptScoop.Controls.Add(Me.grp_Options_ScoopFonts)
        Me.grp_Options_ScoopGeneral.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_Options_ScoopGeneral.Name = "grp_Options_ScoopGeneral"
        Me.Tab_Main_OptScoop.Controls.Add(Me.grp_Options_ScoopGeneral)
        Me.sp_Find_And_Calendar_Dist_356.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Find_And_Calendar_Dist_356.Name = "sp_Find_And_Calendar_Dist_356"
        Me.Tab_Main_Find.Controls.Add(Me.sp_Find_And_Calendar_Dist_356)
        Me.sp_Find_Files_Dist_143.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_Find_Files_Dist_143.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Find_Files_Dist_143.Name = "sp_Find_Files_Dist_143"
        Me.sp_Find_And_Calendar_Dist_356.Panel1.Controls.Add(Me.sp_Find_Files_Dist_143)
        Me.sp_Findit_1063.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Findit_1063.Name = "sp_Findit_1063"
        Me.sp_Find_Files_Dist_143.Panel1.Controls.Add(Me.sp_Findit_1063)
        Me.grp_Findit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Findit.Name = "grp_Findit"
        Me.sp_Findit_1063.Panel1.Controls.Add(Me.grp_Findit)
        Me.grp_Findit_Limit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Findit_Limit.Name = "grp_Findit_Limit"
        Me.sp_Findit_1063.Panel2.Controls.Add(Me.grp_Findit_Limit)
        Me.grp_Calendar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Calendar.Name = "grp_Calendar"
        Me.sp_Find_Files_Dist_143.Panel2.Controls.Add(Me.grp_Calendar)
        Me.grp_Dir_Find.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_Dir_Find.Name = "grp_Dir_Find"
        Me.sp_Find_Files_Dist_143.Panel2.Controls.Add(Me.grp_Dir_Find)
        Me.ts_Dir_FIND.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Dir_FIND.Name = "ts_Dir_FIND"
        Me.sp_Find_Files_Dist_143.Panel2.Controls.Add(Me.ts_Dir_FIND)
        Me.sp_Find_File.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_Find_File.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Find_File.Name = "sp_Find_File"
        Me.sp_Find_And_Calendar_Dist_356.Panel2.Controls.Add(Me.sp_Find_File)
        Me.File_FIND.Dock = System.Windows.Forms.DockStyle.Fill
        Me.File_FIND.Name = "File_FIND"
        Me.sp_Find_File.Panel1.Controls.Add(Me.File_FIND)
        Me.ts_File_Find.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_File_Find.Name = "ts_File_Find"
        Me.sp_Find_File.Panel1.Controls.Add(Me.ts_File_Find)
        Me.grp_text_Find.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_text_Find.Name = "grp_text_Find"
        Me.sp_Find_File.Panel2.Controls.Add(Me.grp_text_Find)
        Me.ts_Pbox_FIND.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Pbox_FIND.Name = "ts_Pbox_FIND"
        Me.sp_Find_File.Panel2.Controls.Add(Me.ts_Pbox_FIND)
        Me.grp_find_lvw.Visible = False
        Me.grp_find_lvw.Name = "grp_find_lvw"
        Me.Tab_Main_Find.Controls.Add(Me.grp_find_lvw)
        Me.grp_txtBox_Find.Visible = False
        Me.grp_txtBox_Find.Name = "grp_txtBox_Find"
        Me.Tab_Main_Find.Controls.Add(Me.grp_txtBox_Find)
        Me.sp_Dir_HDV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Dir_HDV.Name = "sp_Dir_HDV"
        Me.Tab_Main_HDV.Controls.Add(Me.sp_Dir_HDV)
        Me.Dir_HDV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Dir_HDV.Name = "Dir_HDV"
        Me.sp_Dir_HDV.Panel1.Controls.Add(Me.Dir_HDV)
        Me.ts_Dir_HDV.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Dir_HDV.Name = "ts_Dir_HDV"
        Me.sp_Dir_HDV.Panel1.Controls.Add(Me.ts_Dir_HDV)
        Me.sp_File_HDV.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_File_HDV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_File_HDV.Name = "sp_File_HDV"
        Me.sp_Dir_HDV.Panel2.Controls.Add(Me.sp_File_HDV)
        Me.File_HDV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.File_HDV.Name = "File_HDV"
        Me.sp_File_HDV.Panel1.Controls.Add(Me.File_HDV)
        Me.ts_File_HDV.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_File_HDV.Name = "ts_File_HDV"
        Me.sp_File_HDV.Panel1.Controls.Add(Me.ts_File_HDV)
        Me.Splitter1.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Splitter1.Name = "Splitter1"
        Me.sp_File_HDV.Panel2.Controls.Add(Me.Splitter1)
        Me.grp_Text_HDV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Text_HDV.Name = "grp_Text_HDV"
        Me.Splitter1.Panel1.Controls.Add(Me.grp_Text_HDV)
        Me.ts_Pbox_HDV.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Pbox_HDV.Name = "ts_Pbox_HDV"
        Me.Splitter1.Panel1.Controls.Add(Me.ts_Pbox_HDV)
        Me.sp_Dir_ORG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_Dir_ORG.Name = "sp_Dir_ORG"
        Me.Tab_Main_ORG.Controls.Add(Me.sp_Dir_ORG)
        Me.Dir_ORG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Dir_ORG.Name = "Dir_ORG"
        Me.sp_Dir_ORG.Panel1.Controls.Add(Me.Dir_ORG)
        Me.ts_Dir_ORG.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Dir_ORG.Name = "ts_Dir_ORG"
        Me.sp_Dir_ORG.Panel1.Controls.Add(Me.ts_Dir_ORG)
        Me.sp_File_ORG.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sp_File_ORG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp_File_ORG.Name = "sp_File_ORG"
        Me.sp_Dir_ORG.Panel2.Controls.Add(Me.sp_File_ORG)
        Me.File_ORG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.File_ORG.Name = "File_ORG"
        Me.sp_File_ORG.Panel1.Controls.Add(Me.File_ORG)
        Me.ts_File_Org.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_File_Org.Name = "ts_File_Org"
        Me.sp_File_ORG.Panel1.Controls.Add(Me.ts_File_Org)
        Me.grp_Text_ORG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Text_ORG.Name = "grp_Text_ORG"
        Me.sp_File_ORG.Panel2.Controls.Add(Me.grp_Text_ORG)
        Me.ts_Pbox_ORG.Dock = System.Windows.Forms.DockStyle.Top
        Me.ts_Pbox_ORG.Name = "ts_Pbox_ORG"
        Me.sp_File_ORG.Panel2.Controls.Add(Me.ts_Pbox_ORG)
        Me.grp_Scan_Status.Visible = False
        Me.grp_Scan_Status.Name = "grp_Scan_Status"
        Me.Tab_Main_ORG.Controls.Add(Me.grp_Scan_Status)
        Me.grp_Options_Folder.Visible = False
        Me.grp_Options_Folder.Name = "grp_Options_Folder"
        Me.Tab_Main_ORG.Controls.Add(Me.grp_Options_Folder)
        Me.grp_Options_Scan.Visible = False
        Me.grp_Options_Scan.Name = "grp_Options_Scan"
        Me.Tab_Main_ORG.Controls.Add(Me.grp_Options_Scan)
        Me.grp_Help_About.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Help_About.Name = "grp_Help_About"
        Me.Tab_Main_Options.Controls.Add(Me.grp_Help_About)
        Me.grp_File_Rename.Visible = False
        Me.grp_File_Rename.Name = "grp_File_Rename"
        Me.Tab_Main_WinControls.Controls.Add(Me.grp_File_Rename)
        Me.txt_File_Rename.Visible = False
        Me.txt_File_Rename.Name = "txt_File_Rename"
        Me.Controls.Add(Me.txt_File_Rename)
        Me.txt_Dir_Rename.Visible = False
        Me.txt_Dir_Rename.Name = "txt_Dir_Rename"
        Me.Controls.Add(Me.txt_Dir_Rename)
        Me.lbl_Extra.Visible = False
        Me.lbl_Extra.Name = "lbl_Extra"
        Me.Controls.Add(Me.lbl_Extra)
        Me.grp_File_Save.Visible = False
        Me.grp_File_Save.Name = "grp_File_Save"
        Me.Controls.Add(Me.grp_File_Save)
        Me.grp_Activate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Activate.Name = "grp_Activate"
        Me.tab_Main_WinControls3.Controls.Add(Me.grp_Activate)
        Me.grp_Welcome.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Welcome.Name = "grp_Welcome"
        Me.tab_Main_WinControls4.Controls.Add(Me.grp_Welcome)
        Me.grp_MsgBox.Visible = False
        Me.grp_MsgBox.Name = "grp_MsgBox"
        Me.Controls.Add(Me.grp_MsgBox)
        Me.grp_Wait.Visible = False
        Me.grp_Wait.Name = "grp_Wait"
        Me.Controls.Add(Me.grp_Wait)
        Me.grp_Must_Configure.Visible = False
        Me.grp_Must_Configure.Name = "grp_Must_Configure"
        Me.Controls.Add(Me.grp_Must_Configure)
        Me.grp_Shutdown.Visible = False
        Me.grp_Shutdown.Name = "grp_Shutdown"
        Me.Controls.Add(Me.grp_Shutdown)
        Me.grp_Pbar_Generic.Visible = False
        Me.grp_Pbar_Generic.Name = "grp_Pbar_Generic"
        Me.Controls.Add(Me.grp_Pbar_Generic)
        Me.pan_Wait.Visible = False
        Me.pan_Wait.Name = "pan_Wait"
        Me.Controls.Add(Me.pan_Wait)
        Me.grp_FIle_Save_Status.Visible = False
        Me.grp_FIle_Save_Status.Name = "grp_FIle_Save_Status"
        Me.Controls.Add(Me.grp_FIle_Save_Status)
        Me.grp_File_Save_Overwrite.Visible = False
        Me.grp_File_Save_Overwrite.Name = "grp_File_Save_Overwrite"
        Me.Controls.Add(Me.grp_File_Save_Overwrite)
        Me.grp_Trial.Visible = False
        Me.grp_Trial.Name = "grp_Trial"
        Me.Controls.Add(Me.grp_Trial)
        Me.grp_Update = New UpdateCheckPanel()
        Me.grp_Update.Visible = False
        Me.Controls.Add(Me.grp_Update)
        Me.cmd_Sync.Visible = False
        Me.cmd_Sync.Name = "cmd_Sync"
        Me.Controls.Add(Me.cmd_Sync)
        Me.cmd_HDV_FileDown.Visible = False
        Me.cmd_HDV_FileDown.Name = "cmd_HDV_FileDown"
        Me.Controls.Add(Me.cmd_HDV_FileDown)
        Me.Button1.Visible = False
        Me.Button1.Name = "Button1"
        Me.Controls.Add(Me.Button1)
        Me.Label_m3.Visible = False
        Me.Label_m3.Name = "Label_m3"
        Me.Controls.Add(Me.Label_m3)
        Me.Label9_m.Visible = False
        Me.Label9_m.Name = "Label9_m"
        Me.Controls.Add(Me.Label9_m)
        Me.Label8_m.Visible = False
        Me.Label8_m.Name = "Label8_m"
        Me.Controls.Add(Me.Label8_m)
        Me.Label5_m.Visible = False
        Me.Label5_m.Name = "Label5_m"
        Me.Controls.Add(Me.Label5_m)
        Me.Label_m4.Visible = False
        Me.Label_m4.Name = "Label_m4"
        Me.Controls.Add(Me.Label_m4)
        Me.lbl_CurrTab.Visible = False
        Me.lbl_CurrTab.Name = "lbl_CurrTab"
        Me.Controls.Add(Me.lbl_CurrTab)
        Me.grp_ListFind.Visible = False
        Me.grp_ListFind.Name = "grp_ListFind"
        Me.Controls.Add(Me.grp_ListFind)
        Me.ctl_CMSDropdownMenu_A.Name = "ctl_CMSDropdownMenu_A"
        Me.Controls.Add(Me.ctl_CMSDropdownMenu_A)
        Me.Controls.Add(Me.tab_Main)
        Me.Controls.Add(Me.ts_Main)
        Me.Controls.Add(Me.ms_Main)
        Me.Controls.Add(Me.sBar)
        Me.MainMenuStrip = Me.ms_Main
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Name = "frmMain"
        Me.ResumeLayout(False)
        Me.PerformLayout()
        ' The mail-account notice stands at the main tabs' centre, as LoadingOverlay.AttachToControl
        ' places its overlays, and keeps that place when the window is resized, clear of the menus,
        ' tool strips and status strip.
        Me.grp_Must_Configure.Location = New System.Drawing.Point(PaintHelper.centerControl(Me.tab_Main))
        Me.grp_Must_Configure.Anchor = System.Windows.Forms.AnchorStyles.None

        Me.FolderPicker = Me.dlg_Folder
        Me.FileDialog = Me.dlg_File
        Me.SaveDialog2 = Me.dlg_SaveFile
        Me.BookmarkRestoreDialog = Me.BookMark_Restore
        Me.BookmarkSaveDialog = Me.BookMark_Save
        Me.PrintSetupDialog = Me.Print_Dialog
        Me.PrintPreview2 = Me.Print_Preview
        Me.PageSetup = Me.PageSetupDialog1
        Me.CheckScanTimer = Me.tmr_CheckScan
        Me.PopupNotifyTimer = Me.tmr_PopupNotify
        Me.RefreshAlertsTimer = Me.tmr_RefreshAlertBookmarks
        Me.CommercialTimer = Me.tmr_Commercial
        Me.ToolTipHelper = Me.TT
        Me.CalendarMenu = Me.mnu_Cal
        ' Handlers of this form that no Handles clause attaches.
        Me.KeyPreview = True
        AddHandler Me.KeyDown, AddressOf Me.HandleKeyDown
        AddHandler Me.KeyUp, AddressOf Me.OnKeyReleased
        AddHandler Me.tab_Main.Selecting, AddressOf Me.OnTabSelecting
        AddHandler Me.tab_Main.SelectedIndexChanged, AddressOf Me.HandleRefreshClick
        ' The tabs are drawn by the form, with a hover highlight.
        Me.tab_Main.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        AddHandler Me.tab_Main.DrawItem, AddressOf Me.OnDrawTab
        AddHandler Me.tab_Main.MouseMove, AddressOf Me.OnTabHover
        AddHandler Me.tab_Main.MouseLeave, AddressOf Me.ResetHoveredTab
        AddHandler Me.mnu_File_Exit.Click, AddressOf Me.OnCloseRequested
        AddHandler Me.mnu_act_reinstall.Click, AddressOf Me.ConfirmReset
        AddHandler Me.mnu_act_RestoreScreen.Click, AddressOf Me.DeleteDataFile
        Me.mnu_view_SideBySide.CheckOnClick = True
        AddHandler Me.mnu_view_SideBySide.Click, AddressOf Me.ToggleOption
        AddHandler Me.mnu_Help_Upgrades.Click, AddressOf Me.CheckForUpdates
        AddHandler Me.mnu_help_help.Click, AddressOf Me.NavigateToDefaultSite
        AddHandler Me.mnu_help_quickstart.Click, AddressOf Me.NavigateToLocalPage
        AddHandler Me.PostOnFacebookToolStripMenuItem.Click, AddressOf Me.NavigateToCompanionSite
        AddHandler Me.GoToTalbeVoToolStripMenuItem.Click, AddressOf Me.NavigateToMirrorSite
        AddHandler Me.mnu_help_Subscribe.Click, AddressOf Me.NavigateToBackupSite
        AddHandler Me.txt_Dir_Rename.KeyDown, AddressOf Me.ForwardKeyDown
        AddHandler Me.txt_Dir_Rename.KeyDown, AddressOf Me.HandleEscapeKey
        AddHandler Me.txt_Dir_Rename.KeyPress, AddressOf Me.ForwardKeyPress
        AddHandler Me.txt_Dir_Rename.TextChanged, AddressOf Me.RefreshItemList
        Me.MainMenu = Me.ms_Main
        Me.OpeningMenuItem = Me.mnu_File
        Me.FileOpenWithMenu = Me.mnu_File_OpenWith
        Me.FileSaveAsTxtMenu = Me.mnu_File_SaveAsTxt
        Me.FilePrintMenu = Me.mnu_File_Print
        Me.FilePrintPreviewMenu = Me.mnu_file_PrintPreview
        Me.ToolSeparator6 = Me.ToolStripSeparator6
        Me.LordeTraOptionsMenu = Me.mnu_File_LordeTraOptions
        Me.DocuGrabOptionsMenu = Me.mnu_File_DocuGrabOptions
        Me.ExportMenuItem = Me.ToolStripMenuItem2
        Me.FirstSeparator = Me.ToolStripSeparator2
        Me.ActionMenuItem = Me.mnu_File_Exit
        Me.OpenMenuItem2 = Me.mnu_Actions
        Me.ScanSyncMenu = Me.mnu_Act_ScanSync
        Me.ScanInitMenu = Me.mnu_Act_ScanInit
        Me.SecondSeparator2 = Me.ToolStripSeparator3
        Me.ResetMenu = Me.mn_Act_Reset1
        Me.RestoreScreenMenu = Me.mnu_act_RestoreScreen
        Me.ReinstallMenu = Me.mnu_act_reinstall
        Me.ClearEmailMenu = Me.mnu_act_ClearEmail
        Me.ToolSeparator7 = Me.ToolStripSeparator7
        Me.ResetOptionsMenu = Me.mnu_act_ResetOptions
        Me.HelpMenuItem = Me.mnu_Book
        Me.BookNewMenu = Me.mnu_Book_New
        Me.ToolSeparator9 = Me.ToolStripSeparator9
        Me.BookExportMenu = Me.mnu_Book_Export
        Me.BookImportMenu = Me.mnu_Book_Import
        Me.ToolSeparator11 = Me.ToolStripSeparator11
        Me.BookDeleteMenu = Me.mnu_Book_Delete
        Me.ClearBookmarksMenu = Me.mnu_Clear_Bookmarks
        Me.ViewMenu = Me.mnu_view
        Me.SideBySideMenu = Me.mnu_view_SideBySide
        Me.BrowserMenu = Me.mnu_Browser
        Me.BrowserHomepageMenu = Me.mnu_Browser_Homepage
        Me.SaveMenuItem = Me.mnu_Help
        Me.HelpHelpMenu = Me.mnu_help_help
        Me.QuickstartMenu = Me.mnu_help_quickstart
        Me.ToolSeparator5 = Me.ToolStripSeparator5
        Me.UpgradesMenu = Me.mnu_Help_Upgrades
        Me.SubscribeMenu = Me.mnu_help_Subscribe
        Me.ActivateMenu = Me.mnu_Activate
        Me.TellFriendsMenu = Me.TellYourFriendsToolStripMenuItem
        Me.PostFacebookMenu = Me.PostOnFacebookToolStripMenuItem
        Me.GoToAlrarelMenu = Me.GoToTalbeVoToolStripMenuItem
        Me.ToolSeparator1 = Me.ToolStripSeparator1
        Me.HistoryMenuItem = Me.mnu_Help_About
        Me.CalendarWeekMenu = Me.mnu_Cal_Week
        Me.CalendarMonthMenu = Me.mnu_Cal_Month
        Me.ToolSeparator14 = Me.ToolStripSeparator14
        Me.SelectMultipleDaysMenu = Me.SelectMultipleUniqueDaysCtlMouseClickToolStripMenuItem
        Me.CalendarOptionsMenu = Me.SelectSequentialDaysShiftMouseClickToolStripMenuItem
        Me.ToolSeparator16 = Me.ToolStripSeparator16
        Me.ScrollMonthWheelMenu = Me.ScrollMonthMouseWheelToolStripMenuItem
        Me.StatusBar2 = Me.sBar
        Me.StatusTextLabel = Me.sBar_Status
        Me.StatusLabel = Me.status_lbl_status
        Me.StatusMessageLabel = Me.sBar_Msg_Center
        Me.StatusProgressBar = Me.sBar_PBar
        Me.StatusAlertsLabel = Me.sBar_Alerts
        Me.ProgressStatusLabel = Me.lbl_License
        Me.MainToolStrip2 = Me.ts_Main
        Me.ResultTabs = Me.tab_Main
        Me.WebTab = Me.Tab_Main_Web
        Me.AlertsTab = Me.Tab_Main_Alerts
        Me.EmailTab = Me.Tab_Main_Email
        Me.AggregateTab = Me.Tab_Main_Aggregate
        Me.OptScoopTab = Me.Tab_Main_OptScoop
        Me.SettingsTab = Me.Tab_Main_Find
        Me.ResultsTab = Me.Tab_Main_HDV
        Me.OrgTab = Me.Tab_Main_ORG
        Me.PagesTab = Me.Tab_Main_Options
        Me.ImagesTab = Me.Tab_Main_WinControls
        Me.OptionsTab2 = Me.Tab_Main_WinControls1
        Me.WinControlsTab2 = Me.Tab_Main_WinControls2
        Me.WinControlsTab3 = Me.tab_Main_WinControls3
        Me.WinControlsTab4 = Me.tab_Main_WinControls4
        Me.BookMainManualSplitter = Me.sp_Book_Main_Manual
        Me.BookManualSplitter = Me.sp_Book_Manual
        Me.ManualBookmarks = Me.Web_BookMark_Manual
        Me.ManualBookmarksToolStrip = Me.ts_Web_Bookmarks_Manual
        Me.BookHorizManualSplitter = Me.sp_Book_Horiz_Manual
        Me.ManualLinks = Me.Web_Link_Manual
        Me.ManualLinkToolStrip = Me.ts_Web_Link_Manual
        Me.BookSplitterManual = Me.sp_Book_Splitter_Manual
        Me.ManualBrowserToolStrip = Me.ts_WebBrowser_Man
        Me.WebManualSplitter = Me.sp_web_web_Manual
        Me.ManualWebBrowser = Me.web_WebBrowser_Manual
        Me.BookVerticalManualSplitter = Me.sp_Book_Vertical_Manual
        Me.BookMainAlertSplitter = Me.sp_Book_Main_Alert
        Me.BookAlertSplitter = Me.sp_Book_Alert
        Me.AlertBookmarks = Me.Web_BookMark_Alert
        Me.AlertBookmarksToolStrip = Me.ts_Web_Bookmarks_Alert
        Me.BookHorizAlertSplitter = Me.sp_Book_Horiz_Alert
        Me.AlertLinks = Me.Web_Link_Alert
        Me.AlertLinkToolStrip = Me.ts_Web_Link_Alert
        Me.BookSplitterAlert = Me.sp_Book_Splitter_Alert
        Me.AlertBrowserToolStrip = Me.ts_WebBrowser_Alert
        Me.WebAlertSplitter = Me.sp_Web_Web_Alert
        Me.AlertWebBrowser = Me.web_WebBrowser_Alert
        Me.BookVerticalAlertSplitter = Me.sp_Book_Vertical_Alert
        Me.WebFilterField = Me.grp_Web_Filter
        Me.AddBookmarkField = Me.grp_web_Add_bookmark
        Me.AddTopicField = Me.grp_web_Add_Topic
        Me.AddAlertField = Me.grp_web_Add_Alert
        Me.ManageAlertsControl = Me.Web_ManageAlerts
        Me.StopAlertsButton = Me.cmd_frmStopAlerts
        Me.EmailHeaderSplitter = Me.sp_email_Header
        Me.GoogleListSplitter = Me.sp_Google_lvw_300
        Me.EmailHeaderPanel = Me.email_Header
        Me.EmailHeaderToolStrip = Me.TS_email_header
        Me.EmailDetailSplitter = Me.sp_email_detail
        Me.EmailDetailPanel = Me.email_Detail
        Me.EmailDetailToolStrip = Me.TS_eMail_Detail
        Me.EmailDetailSplitter2 = Me.sp_email_Detail2
        Me.EmailBrowserToolStrip = Me.TS_Email_Webbrowser
        Me.EmailWebBrowser = Me.email_WebBrowser
        Me.HeadlinesSplitter = Me.sp_edit_Headlines
        Me.EditHeadlinesField = Me.grp_Edit_Headlines
        Me.BodySplitter = Me.sp_edit_Body
        Me.EditBodyField = Me.grp_Edit_Body
        Me.EditCmsField = Me.grp_Edit_CMS
        Me.AddGroupField = Me.grp_edit_AddGroup
        Me.OpenWithModifyGroup = Me.grp_options_OpenWithModify
        Me.OpenWithOptionsGroup = Me.grp_Options_OpenWith
        Me.StatsOptionsField = Me.grp_Options_Stats
        Me.HoverSpeedOptionsField = Me.grp_Options_HoverSpeed
        Me.EmailGroupOptionsField = Me.grp_Options_EmailGroup
        Me.EmailOptionsField = Me.grp_Options_Email
        Me.ScoopFontsOptionsField = Me.grp_Options_ScoopFonts
        Me.ScoopGeneralOptionsField = Me.grp_Options_ScoopGeneral
        Me.ProgressSplitter = Me.sp_Find_And_Calendar_Dist_356
        Me.FindFilesSplitter = Me.sp_Find_Files_Dist_143
        Me.FindSplitter1063 = Me.sp_Findit_1063
        Me.FindGroupPanel = Me.grp_Findit
        Me.FindLimitGroup = Me.grp_Findit_Limit
        Me.CalendarGroupField = Me.grp_Calendar
        Me.FindDirGroup = Me.grp_Dir_Find
        Me.FindDirToolStrip = Me.ts_Dir_FIND
        Me.StatusSplitter = Me.sp_Find_File
        Me.Tracker = Me.File_FIND
        Me.FindFileToolStrip = Me.ts_File_Find
        Me.FindTextGroup = Me.grp_text_Find
        Me.FindPictureToolStrip = Me.ts_Pbox_FIND
        Me.FindListGroup = Me.grp_find_lvw
        Me.FindTextBoxGroup = Me.grp_txtBox_Find
        Me.PreviewSplitter = Me.sp_Dir_HDV
        Me.Queue = Me.Dir_HDV
        Me.HdvDirToolStrip = Me.ts_Dir_HDV
        Me.OutputSplitter = Me.sp_File_HDV
        Me.Grabber = Me.File_HDV
        Me.HdvFileToolStrip = Me.ts_File_HDV
        Me.DetailSplitter = Me.Splitter1
        Me.HdvTextGroup = Me.grp_Text_HDV
        Me.HdvPictureToolStrip = Me.ts_Pbox_HDV
        Me.LogSplitter2 = Me.sp_Dir_ORG
        Me.OrgDirectoryPanel = Me.Dir_ORG
        Me.OrgDirToolStrip = Me.ts_Dir_ORG
        Me.QueueSplitter = Me.sp_File_ORG
        Me.Navigator = Me.File_ORG
        Me.OrgFileToolStrip = Me.ts_File_Org
        Me.OrgTextGroup = Me.grp_Text_ORG
        Me.OrgPictureToolStrip = Me.ts_Pbox_ORG
        Me.ScanStatusGroupField = Me.grp_Scan_Status
        Me.FolderOptionsGroupField = Me.grp_Options_Folder
        Me.ScanOptionsGroupField = Me.grp_Options_Scan
        Me.HelpAboutGroupField = Me.grp_Help_About
        Me.Session = Me.grp_File_Rename
        Me.UrlBox = Me.txt_File_Rename
        Me.SearchBox = Me.txt_Dir_Rename
        Me.SearchLabel = Me.lbl_Extra
        Me.FileSaveGroup = Me.grp_File_Save
        Me.ActivateGroupField = Me.grp_Activate
        Me.WelcomeGroupField = Me.grp_Welcome
        Me.Archive = Me.grp_MsgBox
        Me.WaitingGroup = Me.grp_Wait
        Me.MustConfigureGroup = Me.grp_Must_Configure
        Me.ShutdownGroup = Me.grp_Shutdown
        Me.ProgressOverlayGroup = Me.grp_Pbar_Generic
        Me.WaitOverlayPanel = Me.pan_Wait
        Me.Scheduler = Me.grp_FIle_Save_Status
        Me.Logger = Me.grp_File_Save_Overwrite
        Me.TrialGroupField = Me.grp_Trial
        Me.SyncButton = Me.cmd_Sync
        Me.ClearButton = Me.cmd_HDV_FileDown
        Me.CancelButton = Me.Button1
        Me.TitleLabel = Me.Label_m3
        Me.PathLabel = Me.Label9_m
        Me.CountLabel = Me.Label8_m
        Me.InfoLabel = Me.Label5_m
        Me.HintLabel = Me.Label_m4
        Me.CurrentTabLabel = Me.lbl_CurrTab
    End Sub

    ''' <summary>The directory list's find box; no field list of frmMain names it.</summary>
    Friend WithEvents grp_ListFind As ListFindPanel

    ''' <summary>The browser find box's word list; no field list of frmMain names it.</summary>
    Friend WithEvents ctl_CMSDropdownMenu_A As SearchDropdown
    Friend ReadOnly Property SearchPopup() As SearchDropdown
        Get
            Return Me.ctl_CMSDropdownMenu_A
        End Get
    End Property

    ' Further names the code uses for the controls created above.
    ' Web set, Manual side (tab 0)
    Friend ReadOnly Property RetryHost() As TabbedBrowser
        Get
            Return Me.web_WebBrowser_Manual
        End Get
    End Property
    Friend ReadOnly Property ProxyList() As BrowserHostPanel
        Get
            Return Me.ts_WebBrowser_Man
        End Get
    End Property
    Friend ReadOnly Property RetryCount() As WebBookToolbar
        Get
            Return Me.ts_Web_Bookmarks_Manual
        End Get
    End Property
    Friend ReadOnly Property CookieJar() As LinkStrip
        Get
            Return Me.ts_Web_Link_Manual
        End Get
    End Property
    Friend ReadOnly Property ResumeBox() As BookmarkBrowser
        Get
            Return Me.Web_BookMark_Manual
        End Get
    End Property
    Friend ReadOnly Property AgentBox() As WebLinksControl
        Get
            Return Me.Web_Link_Manual
        End Get
    End Property
    Friend ReadOnly Property HeaderSplitter2() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Book_Main_Manual
        End Get
    End Property
    Friend ReadOnly Property GetLeftSplitter() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Book_Manual
        End Get
    End Property
    Friend ReadOnly Property AgentSplitter() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Book_Horiz_Manual
        End Get
    End Property
    Friend ReadOnly Property RetrySplitter() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Book_Splitter_Manual
        End Get
    End Property
    Friend ReadOnly Property CookieSplitter() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Book_Vertical_Manual
        End Get
    End Property
    Friend ReadOnly Property GetHistoryStore() As WebFilterPanel
        Get
            Return Me.grp_Web_Filter
        End Get
    End Property
    Friend ReadOnly Property AboutBox() As BookmarkEditor
        Get
            Return Me.grp_web_Add_bookmark
        End Get
    End Property
    Friend ReadOnly Property CookieEditor() As TopicEditorControl
        Get
            Return Me.grp_web_Add_Topic
        End Get
    End Property
    Friend ReadOnly Property GetPageHost() As AddAlertControl
        Get
            Return Me.grp_web_Add_Alert
        End Get
    End Property
    Friend ReadOnly Property ProxyTab() As System.Windows.Forms.TabPage
        Get
            Return Me.Tab_Main_Web
        End Get
    End Property
    ' Web set, Alert side (tab 1)
    Friend ReadOnly Property HeaderHost() As TabbedBrowser
        Get
            Return Me.web_WebBrowser_Alert
        End Get
    End Property
    Friend ReadOnly Property PreviewHost() As TabbedBrowser
        Get
            Return Me.web_WebBrowser_Alert
        End Get
    End Property
    Friend ReadOnly Property __nefa94f63486d4ed30b03bb43() As TabbedBrowser
        Get
            Return Me.web_WebBrowser_Alert
        End Get
    End Property
    Friend ReadOnly Property CookieStore() As BrowserHostPanel
        Get
            Return Me.ts_WebBrowser_Alert
        End Get
    End Property
    Friend ReadOnly Property TimeoutValue() As WebBookToolbar
        Get
            Return Me.ts_Web_Bookmarks_Alert
        End Get
    End Property
    Friend ReadOnly Property SecureBox() As LinkStrip
        Get
            Return Me.ts_Web_Link_Alert
        End Get
    End Property
    Friend ReadOnly Property RedirectBox() As BookmarkBrowser
        Get
            Return Me.Web_BookMark_Alert
        End Get
    End Property
    Friend ReadOnly Property CertificateList() As WebLinksControl
        Get
            Return Me.Web_Link_Alert
        End Get
    End Property
    Friend ReadOnly Property AgentSplitterTop() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Book_Main_Alert
        End Get
    End Property
    Friend ReadOnly Property GetRightSplitter() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Book_Alert
        End Get
    End Property
    Friend ReadOnly Property GetContentSplitter() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Book_Horiz_Alert
        End Get
    End Property
    Friend ReadOnly Property HeaderSplitterTop() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Web_Web_Alert
        End Get
    End Property
    Friend ReadOnly Property HeaderSplitterBottom() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Book_Vertical_Alert
        End Get
    End Property
    Friend ReadOnly Property GetSessionState() As AlertsPanel
        Get
            Return Me.Web_ManageAlerts
        End Get
    End Property
    Friend ReadOnly Property CookiesTab() As System.Windows.Forms.TabPage
        Get
            Return Me.Tab_Main_Alerts
        End Get
    End Property
    Friend ReadOnly Property PageBrowser() As TabbedBrowser
        Get
            Return Me.web_WebBrowser_Alert
        End Get
    End Property
    Friend ReadOnly Property HistoryHost() As TabbedBrowser
        Get
            Return Me.web_WebBrowser_Alert
        End Get
    End Property
    ' Email (tab 2)
    Friend ReadOnly Property ProxyHost() As TabbedBrowser
        Get
            Return Me.email_WebBrowser
        End Get
    End Property
    Friend ReadOnly Property ProxyAuth() As BrowserHostPanel
        Get
            Return Me.TS_Email_Webbrowser
        End Get
    End Property
    Friend ReadOnly Property ThreadCounter() As EmailListPanel2
        Get
            Return Me.email_Header
        End Get
    End Property
    Friend ReadOnly Property HeaderList() As EmailListPanel
        Get
            Return Me.email_Detail
        End Get
    End Property
    Friend ReadOnly Property OptionsSplitter() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_email_Header
        End Get
    End Property
    Friend ReadOnly Property LogTab() As System.Windows.Forms.TabPage
        Get
            Return Me.Tab_Main_Email
        End Get
    End Property
    Friend ReadOnly Property UrlBox2() As EmailOptionsControl
        Get
            Return Me.grp_Options_Email
        End Get
    End Property
    Friend ReadOnly Property DomainFilter() As EmailAccountsControl
        Get
            Return Me.grp_Options_EmailGroup
        End Get
    End Property
    Friend ReadOnly Property GetDownloadManager() As AddGroupPanel
        Get
            Return Me.grp_edit_AddGroup
        End Get
    End Property
    Friend ReadOnly Property InputPanel() As AddGroupPanel
        Get
            Return Me.grp_edit_AddGroup
        End Get
    End Property
    ' Aggregate (tab 3)
    Friend ReadOnly Property GetLoadHost() As EditHeadlinesPanel
        Get
            Return Me.grp_Edit_Headlines
        End Get
    End Property
    Friend ReadOnly Property GetSettingsModel() As ArticleEditor
        Get
            Return Me.grp_Edit_Body
        End Get
    End Property
    Friend ReadOnly Property GetQueueModel() As CmsEditorControl
        Get
            Return Me.grp_Edit_CMS
        End Get
    End Property
    Friend ReadOnly Property GetMainSplitter() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_edit_Headlines
        End Get
    End Property
    Friend ReadOnly Property GetSettingsTab() As System.Windows.Forms.TabPage
        Get
            Return Me.Tab_Main_Aggregate
        End Get
    End Property
    ' Options (tab 4)
    Friend ReadOnly Property GetOptionsModel() As BrowserOptionsPanel
        Get
            Return Me.grp_Options_ScoopGeneral
        End Get
    End Property
    Friend ReadOnly Property GetExportService() As ScoopFontsOptionsPanel
        Get
            Return Me.grp_Options_ScoopFonts
        End Get
    End Property
    Friend ReadOnly Property DownloadQueueValue() As MouseSpeedOptions
        Get
            Return Me.grp_Options_HoverSpeed
        End Get
    End Property
    Friend ReadOnly Property LoggerValue() As FileCountPanel
        Get
            Return Me.grp_Options_Stats
        End Get
    End Property
    Friend ReadOnly Property LogWriter() As OpenWithOptionsPanel
        Get
            Return Me.grp_Options_OpenWith
        End Get
    End Property
    Friend ReadOnly Property ExtensionFilter() As ProgramEditPanel
        Get
            Return Me.grp_options_OpenWithModify
        End Get
    End Property
    ' Find, Folders and Organize (tabs 5-7: second, first and third session)
    Friend ReadOnly Property MainForm() As TextPreviewPanel
        Get
            Return Me.grp_text_Find
        End Get
    End Property
    Friend ReadOnly Property DetailForm() As TextPreviewPanel
        Get
            Return Me.grp_Text_HDV
        End Get
    End Property
    Friend ReadOnly Property StartupForm() As TextPreviewPanel
        Get
            Return Me.grp_Text_ORG
        End Get
    End Property
    Friend ReadOnly Property SearchButtons() As ContextMenuHost
        Get
            Return Me.ts_Pbox_FIND
        End Get
    End Property
    Friend ReadOnly Property ImageCollectionValue() As ContextMenuHost
        Get
            Return Me.ts_Pbox_FIND
        End Get
    End Property
    Friend ReadOnly Property LinkCollectionValue() As ContextMenuHost
        Get
            Return Me.ts_Pbox_HDV
        End Get
    End Property
    Friend ReadOnly Property ExportTab() As ContextMenuHost
        Get
            Return Me.ts_Pbox_ORG
        End Get
    End Property
    Friend ReadOnly Property PageScannerValue() As ToolbarControl
        Get
            Return Me.ts_File_Org
        End Get
    End Property
    Friend ReadOnly Property ImageScannerValue() As ToolbarControl
        Get
            Return Me.ts_File_HDV
        End Get
    End Property
    Friend ReadOnly Property LinkScannerValue() As ToolbarControl
        Get
            Return Me.ts_File_Find
        End Get
    End Property
    Friend ReadOnly Property DepthLimit() As DirectoryToolbar
        Get
            Return Me.ts_Dir_HDV
        End Get
    End Property
    Friend ReadOnly Property ScanOptionsValue() As DirectoryToolbar
        Get
            Return Me.ts_Dir_ORG
        End Get
    End Property
    Friend ReadOnly Property FilterOptionsValue() As DirectoryToolbar
        Get
            Return Me.ts_Dir_FIND
        End Get
    End Property
    Friend ReadOnly Property TreeOptionsValue() As DirectoryToolbar
        Get
            Return Me.ts_Dir_FIND
        End Get
    End Property
    Friend ReadOnly Property PreviewProgress() As DirectoryPanel
        Get
            Return Me.Dir_ORG
        End Get
    End Property
    Friend ReadOnly Property PreviewForm() As FindPanel3
        Get
            Return Me.grp_Findit
        End Get
    End Property
    Friend ReadOnly Property ucFindType() As FindPanel
        Get
            Return Me.grp_find_lvw
        End Get
    End Property
    Friend ReadOnly Property TreeHost() As FindFilesPanel
        Get
            Return Me.grp_Findit_Limit
        End Get
    End Property
    Friend ReadOnly Property ExportOptionsValue() As CalendarGroupPanel
        Get
            Return Me.grp_Calendar
        End Get
    End Property
    Friend ReadOnly Property StatusSplit() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Find_Files_Dist_143
        End Get
    End Property
    Friend ReadOnly Property ListSplitter() As System.Windows.Forms.SplitContainer
        Get
            Return Me.sp_Findit_1063
        End Get
    End Property
    Friend ReadOnly Property ExportFilterValue() As ScanProgressPanel
        Get
            Return Me.grp_Scan_Status
        End Get
    End Property
    Friend ReadOnly Property FilterPanel() As DateSizeFilterPanel
        Get
            Return Me.grp_Options_Scan
        End Get
    End Property
    Friend ReadOnly Property ScanOptionsTab() As System.Windows.Forms.TabPage
        Get
            Return Me.Tab_Main_ORG
        End Get
    End Property
    Friend ReadOnly Property ImagesTab2() As System.Windows.Forms.TabPage
        Get
            Return Me.Tab_Main_ORG
        End Get
    End Property
    Friend ReadOnly Property ResultsPanel() As DirectoryToolbar
        Get
            Return Me.ts_Dir_HDV
        End Get
    End Property
    Friend ReadOnly Property ResultsGrid() As FindPanel2
        Get
            Return Me.grp_txtBox_Find
        End Get
    End Property
    ''' <summary>The find toolbar of the preview shown (set by the Initialize*Session methods).</summary>
    Friend ReadOnly Property ToolButtons() As ContextMenuHost
        Get
            Return Me.ContextButtons
        End Get
    End Property
    Friend ReadOnly Property _ufm_ReplaceMyText() As ListFindPanel
        Get
            Return Me.grp_ListFind
        End Get
    End Property
    Friend ReadOnly Property FindPanel() As ListFindPanel
        Get
            Return Me.grp_ListFind
        End Get
    End Property
    Friend ReadOnly Property ZoomPanel() As ListFindPanel
        Get
            Return Me.grp_ListFind
        End Get
    End Property
    Friend ReadOnly Property UcNav() As ListFindPanel
        Get
            Return Me.grp_ListFind
        End Get
    End Property
    Friend ReadOnly Property SummaryPanel() As ContextMenuHost
        Get
            Return Me.ts_Pbox_FIND
        End Get
    End Property
    Friend ReadOnly Property SearchPanel() As FindPanel3
        Get
            Return Me.grp_Findit
        End Get
    End Property
    ' Other pages and the form
    Friend ReadOnly Property AboutForm() As HoverButtonControl
        Get
            Return Me.cmd_Sync
        End Get
    End Property
    Friend ReadOnly Property QueueView() As ScanWelcomeView
        Get
            Return Me.grp_Welcome
        End Get
    End Property
    Friend ReadOnly Property Crawler() As TrialControl
        Get
            Return Me.grp_Trial
        End Get
    End Property
    Friend ReadOnly Property IntroTab() As System.Windows.Forms.TabPage
        Get
            Return Me.tab_Main_WinControls4
        End Get
    End Property
    Friend ReadOnly Property MainTab() As System.Windows.Forms.TabPage
        Get
            Return Me.tab_Main_WinControls3
        End Get
    End Property
    Friend ReadOnly Property ReportsTab() As System.Windows.Forms.TabPage
        Get
            Return Me.Tab_Main_WinControls2
        End Get
    End Property
    Friend ReadOnly Property _tabPages() As System.Windows.Forms.TabControl
        Get
            Return Me.tab_Main
        End Get
    End Property
    Friend ReadOnly Property SaveOptionsPanel1() As SaveOptionsPanel
        Get
            Return Me.grp_File_Save
        End Get
    End Property
    Friend ReadOnly Property GetSaveOptionsPanel() As SaveOptionsPanel
        Get
            Return Me.grp_File_Save
        End Get
    End Property
    Friend ReadOnly Property DownloadOptions() As SaveOptionsPanel
        Get
            Return Me.grp_File_Save
        End Get
    End Property
    ''' <summary>The save-status overlay (same ResourceText38 heading) prints the text of the chosen save options.</summary>
    Friend ReadOnly Property SACL_PopulateTextBasedOnUSerOptions() As SaveOptionsPanel
        Get
            Return Me.grp_File_Save
        End Get
    End Property
    Friend ReadOnly Property ImageRecordStore() As LoadingOverlay
        Get
            Return Me.grp_Wait
        End Get
    End Property
    Friend ReadOnly Property ThreadPool() As LoadingOverlay
        Get
            Return Me.grp_Must_Configure
        End Get
    End Property
    Friend ReadOnly Property GetProgressReporter() As LoadingOverlay
        Get
            Return Me.grp_Shutdown
        End Get
    End Property
    Friend ReadOnly Property StartupFormValue() As ProgressOverlay
        Get
            Return Me.grp_Pbar_Generic
        End Get
    End Property
    Friend ReadOnly Property BrowserToolbar() As DirectoryToolbar
        Get
            Return Me.ts_Dir_HDV
        End Get
    End Property
    Friend ReadOnly Property ScanResultValue() As DirectoryToolbar
        Get
            Return Me.ts_Dir_FIND
        End Get
    End Property
    Friend ReadOnly Property PageRecordStore() As StatusToolbar
        Get
            Return Me.ts_Main
        End Get
    End Property
    Friend ReadOnly Property StatusBar() As System.Windows.Forms.StatusStrip
        Get
            Return Me.sBar
        End Get
    End Property
    Friend ReadOnly Property ScanProgressBar() As System.Windows.Forms.ToolStripProgressBar
        Get
            Return Me.sBar_PBar
        End Get
    End Property
    Friend ReadOnly Property ToolStripProgressBar1() As System.Windows.Forms.ToolStripProgressBar
        Get
            Return Me.sBar_PBar
        End Get
    End Property
    Friend ReadOnly Property ProgressBar1() As System.Windows.Forms.ToolStripProgressBar
        Get
            Return Me.sBar_PBar
        End Get
    End Property
    Friend ReadOnly Property CountLabel2() As System.Windows.Forms.ToolStripStatusLabel
        Get
            Return Me.sBar_Msg_Center
        End Get
    End Property
    Friend ReadOnly Property StatusBox() As System.Windows.Forms.ToolStripStatusLabel
        Get
            Return Me.sBar_Status
        End Get
    End Property
    Friend ReadOnly Property TabTitleLabel() As System.Windows.Forms.Label
        Get
            Return Me.lbl_CurrTab
        End Get
    End Property
    Friend ReadOnly Property PathTextBox() As System.Windows.Forms.Label
        Get
            Return Me.Label_m4
        End Get
    End Property
    Friend ReadOnly Property GetStartButton() As HoverButtonControl
        Get
            Return Me.cmd_Sync
        End Get
    End Property
    Friend ReadOnly Property GetOpenDialog() As System.Windows.Forms.OpenFileDialog
        Get
            Return Me.BookMark_Restore
        End Get
    End Property
    Friend ReadOnly Property OpenDialog() As System.Windows.Forms.OpenFileDialog
        Get
            Return Me.dlg_File
        End Get
    End Property
    Friend ReadOnly Property SaveDialog() As System.Windows.Forms.SaveFileDialog
        Get
            Return Me.dlg_SaveFile
        End Get
    End Property
    Friend ReadOnly Property SaveDialogExcelExport() As System.Windows.Forms.SaveFileDialog
        Get
            Return Me.dlg_SaveFile
        End Get
    End Property
    Friend ReadOnly Property GetExitMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Get
            Return Me.mnu_File_Exit
        End Get
    End Property
    Friend ReadOnly Property GetHelpMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Get
            Return Me.mnu_help_help
        End Get
    End Property
    Friend ReadOnly Property AboutMenuItem3() As System.Windows.Forms.ToolStripMenuItem
        Get
            Return Me.mnu_Help_About
        End Get
    End Property
    Friend ReadOnly Property StartMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Get
            Return Me.mnu_help_quickstart
        End Get
    End Property
    Friend ReadOnly Property GetCopyMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Get
            Return Me.mnu_view_SideBySide
        End Get
    End Property
    Friend ReadOnly Property GetRefreshTimer() As System.Windows.Forms.Timer
        Get
            Return Me.tmr_RefreshAlertBookmarks
        End Get
    End Property
End Class
