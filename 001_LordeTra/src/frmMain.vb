' Declares the main window's designer half: one WithEvents field for each menu, split container,
' tab page, toolbar, dialog, timer and custom panel, plus plain Friend fields that hold shared
' state for the rest of the class. The controls come in parallel sets for three file views (HDV,
' ORG, FIND), an email area and two mirrored web areas (Manual and Alert), and each set reuses the
' same panel types. The state fields are typed so that one field can point at whichever set is
' active. An enum chooses how the directory list reacts to the pointer. Three user32 entry points
' are declared for window messages and device contexts.
Option Explicit On

Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private Components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets methods of this class use Handles clauses on the field. Assigning a new
    ''' instance moves those handlers from the old control to the new one, and assigning Nothing
    ''' removes them.
    ''' </summary>
    Friend WithEvents ms_Main As System.Windows.Forms.MenuStrip
    Friend WithEvents mnu_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_File_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents mnu_Activate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Actions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents status_lbl_status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_License As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnu_Book As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Each declaration fixes only the type. A split container's orientation, splitter position and
    ''' nesting are properties of the instance assigned here, not of the field.
    ''' </summary>
    Friend WithEvents SpMain1 As System.Windows.Forms.SplitContainer
    Friend WithEvents spMain2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label_m3 As System.Windows.Forms.Label
    Friend WithEvents lbl_main1 As System.Windows.Forms.Label
    Friend WithEvents Label9_m As System.Windows.Forms.Label
    Friend WithEvents Label8_m As System.Windows.Forms.Label
    ''' <summary>
    ''' cmd_HDV_HorizNext and cmd_HDV_HorizPrev are a Button pair, as are cmd_HDV_FileUp and
    ''' cmd_HDV_FileDown. Their handlers are reached through WithEvents, so renaming a field also
    ''' means renaming every Handles clause that names it.
    ''' </summary>
    Friend WithEvents cmd_HDV_HorizNext As System.Windows.Forms.Button
    Friend WithEvents Label_m4 As System.Windows.Forms.Label
    Friend WithEvents Label5_m As System.Windows.Forms.Label
    Friend WithEvents cmd_HDV_HorizPrev As System.Windows.Forms.Button
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sp_TopComamnds As System.Windows.Forms.SplitContainer
    Friend WithEvents tab_Main As System.Windows.Forms.TabControl
    Friend WithEvents Tab_Main_HDV As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The HDV, ORG and FIND views repeat one pattern: a DirectoryPanel, a ControlHost file list, a
    ''' DirectoryToolbar, a ToolbarControl, a ContextMenuHost and a TextPreviewPanel. Code written
    ''' against these shared types can therefore serve any of the three views.
    ''' </summary>
    Friend WithEvents sp_Dir_HDV As System.Windows.Forms.SplitContainer
    Friend WithEvents Splitter1 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Dir_HDV, Dir_ORG, _ctl_Dir_lvw1 and the _listState field are all DirectoryPanel. Any of the
    ''' first three can be assigned to _listState without a cast.
    ''' </summary>
    Friend WithEvents Dir_HDV As DirectoryPanel
    Friend WithEvents sp_File_HDV As System.Windows.Forms.SplitContainer
    Friend WithEvents File_HDV As ControlHost
    Friend WithEvents sp_HDV_PicBox As System.Windows.Forms.SplitContainer
    Friend WithEvents Tab_Main_Options As System.Windows.Forms.TabPage
    Friend WithEvents Tab_Main_WinControls As System.Windows.Forms.TabPage
    Friend WithEvents txt_Dir_Rename As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Extra As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmd_HDV_FileUp As System.Windows.Forms.Button
    Friend WithEvents cmd_HDV_FileDown As System.Windows.Forms.Button
    ''' <summary>
    ''' grp_File_Rename is a RenameFilePanel. txt_File_Rename and txt_Dir_Rename are plain TextBox
    ''' fields declared beside it.
    ''' </summary>
    Friend WithEvents grp_File_Rename As RenameFilePanel
    Friend WithEvents txt_File_Rename As System.Windows.Forms.TextBox
    Friend WithEvents Tab_Main_ORG As System.Windows.Forms.TabPage
    Friend WithEvents sp_Dir_ORG As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_File_ORG As System.Windows.Forms.SplitContainer
    Friend WithEvents spMain8 As System.Windows.Forms.SplitContainer
    Friend WithEvents File_ORG As ControlHost
    Friend WithEvents spMain11 As System.Windows.Forms.SplitContainer
    Friend WithEvents Tab_Main_Find As System.Windows.Forms.TabPage
    Friend WithEvents Label_m2 As System.Windows.Forms.Label
    Friend WithEvents dlg_Folder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Tab_Main_WinControls1 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The save path uses three separate types: SaveOptionsPanel for choices, StatusOverlay for
    ''' progress and FileConflictDialog for existing targets.
    ''' </summary>
    Friend WithEvents grp_File_Save As SaveOptionsPanel
    Friend WithEvents grp_FIle_Save_Status As StatusOverlay
    Friend WithEvents grp_File_Save_Overwrite As FileConflictDialog
    Friend WithEvents mnu_Help_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grp_MsgBox As MessageBar
    Friend WithEvents sp_Find_And_Calendar_Dist_356 As System.Windows.Forms.SplitContainer
    Friend WithEvents spMain16 As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_Find_File As System.Windows.Forms.SplitContainer
    Friend WithEvents spMain555 As System.Windows.Forms.SplitContainer
    Friend WithEvents File_FIND As ControlHost
    Friend WithEvents spMain19 As System.Windows.Forms.SplitContainer
    Friend WithEvents spMain4 As System.Windows.Forms.SplitContainer
    Friend WithEvents spMain7 As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Bevel separators come in four kinds: BevelLine for top, LeftBevel, BottomBevel and
    ''' RightBevel. There are six of each, with top and left numbered 16 to 21 and bottom and right
    ''' numbered 15 to 20. VB identifiers ignore case, so _ctl__sepRight15 and a field named
    ''' _ctl__SepRight15 would clash.
    ''' </summary>
    Friend WithEvents _ctl__SepTop16 As BevelLine
    Friend WithEvents _ctl__SepLeft16 As LeftBevel
    Friend WithEvents _ctl__SepBottom15 As BottomBevel
    Friend WithEvents _ctl__sepRight15 As RightBevel
    Friend WithEvents _ctl_Dir_lvw1 As DirectoryPanel
    Friend WithEvents _ctl__sepRight16 As RightBevel
    Friend WithEvents _ctl__SepBottom16 As BottomBevel
    Friend WithEvents _ctl__SepLeft17 As LeftBevel
    Friend WithEvents _ctl__SepTop17 As BevelLine
    Friend WithEvents spMain12 As System.Windows.Forms.SplitContainer
    Friend WithEvents spMain13 As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton14 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton16 As System.Windows.Forms.ToolStripButton
    Friend WithEvents _ctl__SepLeft18 As LeftBevel
    Friend WithEvents _ctl__SepBottom17 As BottomBevel
    Friend WithEvents _ctl__sepRight17 As RightBevel
    Friend WithEvents _ctl__SepTop18 As BevelLine
    Friend WithEvents _ctl_File_lvw1 As ControlHost
    Friend WithEvents _ctl__SepLeft19 As LeftBevel
    Friend WithEvents _ctl__sepRight18 As RightBevel
    Friend WithEvents _ctl__SepBottom18 As BottomBevel
    Friend WithEvents _ctl__SepTop19 As BevelLine
    Friend WithEvents spMain14 As System.Windows.Forms.SplitContainer
    Friend WithEvents _ctl__SepTop20 As BevelLine
    Friend WithEvents _ctl__sepRight19 As RightBevel
    Friend WithEvents _ctl__SepLeft20 As LeftBevel
    Friend WithEvents _ctl__SepBottom19 As BottomBevel
    Friend WithEvents _ctl__SepLeft21 As LeftBevel
    Friend WithEvents _ctl__SepTop21 As BevelLine
    Friend WithEvents _ctl__sepRight20 As RightBevel
    Friend WithEvents _ctl__SepBottom20 As BottomBevel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents spMain6 As System.Windows.Forms.SplitContainer
    Friend WithEvents Dir_ORG As DirectoryPanel
    Friend WithEvents sp_Find_Files_Dist_143 As System.Windows.Forms.SplitContainer
    Friend WithEvents grp_Findit As FindPanel3
    ''' <summary>
    ''' mnu_Cal is a ContextMenuStrip, not part of ms_Main. Its items show the calendar gestures:
    ''' Ctrl-click for unique days, Shift-click for a sequence and the wheel for scrolling months.
    ''' </summary>
    Friend WithEvents mnu_Cal As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu_Cal_Week As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cal_Month As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectMultipleUniqueDaysCtlMouseClickToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectSequentialDaysShiftMouseClickToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ScrollMonthMouseWheelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grp_Options_Folder As ScanOptionsPanel
    ''' <summary>
    ''' grp_Wait, grp_Must_Configure and grp_Shutdown are three separate LoadingOverlay instances.
    ''' Showing or hiding one does not affect the other two.
    ''' </summary>
    Friend WithEvents grp_Wait As LoadingOverlay
    Friend WithEvents grp_Calendar As CalendarGroupPanel
    Friend WithEvents grp_Scan_Status As ScanProgressPanel
    Friend WithEvents mnu_Act_ScanSync As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Act_ScanInit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grp_Options_Scan As DateSizeFilterPanel
    ''' <summary>
    ''' grp_Pbar_Generic is a ProgressOverlay. It is separate from sBar_PBar, the
    ''' ToolStripProgressBar inside sBar.
    ''' </summary>
    Friend WithEvents grp_Pbar_Generic As ProgressOverlay
    Friend WithEvents Tab_Main_WinControls2 As System.Windows.Forms.TabPage
    Friend WithEvents ts_Dir_ORG As DirectoryToolbar
    Friend WithEvents ts_Dir_HDV As DirectoryToolbar
    Friend WithEvents ts_Dir_FIND As DirectoryToolbar
    Friend WithEvents ts_File_Org As ToolbarControl
    Friend WithEvents spMain10 As System.Windows.Forms.SplitContainer
    Friend WithEvents ts_File_HDV As ToolbarControl
    Friend WithEvents ts_File_Find As ToolbarControl
    ''' <summary>
    ''' ts_Pbox_HDV, ts_Pbox_FIND and ts_Pbox_ORG are all ContextMenuHost, which is the type of the
    ''' ContextButtons field.
    ''' </summary>
    Friend WithEvents ts_Pbox_HDV As ContextMenuHost
    Friend WithEvents ts_Main As StatusToolbar
    Friend WithEvents grp_Options_HoverSpeed As MouseSpeedOptions
    Friend WithEvents grp_Options_Stats As FileCountPanel
    Friend WithEvents mn_Act_Reset1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_act_RestoreScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_act_reinstall As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' cmd_Sync is a HoverButtonControl and not a standard Button, so only the events that type
    ''' declares are available to Handles clauses.
    ''' </summary>
    Friend WithEvents cmd_Sync As HoverButtonControl
    Friend WithEvents dlg_File As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ts_Pbox_FIND As ContextMenuHost
    Friend WithEvents grp_Dir_Find As FindDirPanel
    Friend WithEvents tab_Main_WinControls3 As System.Windows.Forms.TabPage
    Friend WithEvents grp_Help_About As AboutBox
    Friend WithEvents grp_Activate As ActivatePanel
    Friend WithEvents grp_Update As UpdateCheckPanel
    Friend WithEvents tab_Main_WinControls4 As System.Windows.Forms.TabPage
    Friend WithEvents grp_Welcome As ScanWelcomeView
    Friend WithEvents grp_Trial As TrialControl
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_help_help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Help_Upgrades As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ts_Pbox_ORG As ContextMenuHost
    ''' <summary>
    ''' grp_Text_ORG, grp_text_Find and grp_Text_HDV share the TextPreviewPanel type with
    ''' TextGroupState.
    ''' </summary>
    Friend WithEvents grp_Text_ORG As TextPreviewPanel
    Friend WithEvents grp_text_Find As TextPreviewPanel
    Friend WithEvents grp_Text_HDV As TextPreviewPanel
    Friend WithEvents sBar As System.Windows.Forms.StatusStrip
    Friend WithEvents sBar_PBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents sBar_Msg_Center As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sBar_Status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Sp_210 As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_Findit_1063 As System.Windows.Forms.SplitContainer
    Friend WithEvents grp_Findit_Limit As FindFilesPanel
    Friend WithEvents grp_find_lvw As FindPanel
    ''' <summary>
    ''' txt_Parse is a RichTextBox, the same type as ParseRichTextBox, so that field can refer to
    ''' it.
    ''' </summary>
    Friend WithEvents txt_Parse As System.Windows.Forms.RichTextBox
    Friend WithEvents grp_Options_OpenWith As OpenWithOptionsPanel
    ''' <summary>
    ''' The Tick events of tmr_CheckScan, tmr_PopupNotify, tmr_RefreshAlertBookmarks and
    ''' tmr_Commercial run on the UI thread. Because this is a Windows.Forms.Timer, their handlers
    ''' can touch these controls without Invoke. A tick that arrives while the thread is busy is
    ''' delayed, not run in parallel.
    ''' </summary>
    Friend WithEvents tmr_CheckScan As System.Windows.Forms.Timer
    Friend WithEvents grp_options_OpenWithModify As ProgramEditPanel
    ''' <summary>
    ''' dlg_SaveFile and BookMark_Save are both SaveFileDialog, and dlg_File and BookMark_Restore
    ''' are both OpenFileDialog. Each dialog keeps its own filter and last folder.
    ''' </summary>
    Friend WithEvents dlg_SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnu_File_OpenWith As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_File_SaveAsTxt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_File_Print As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Print_Dialog and Print_Preview are separate components. A PrintDocument is needed on each
    ''' before it can print or preview.
    ''' </summary>
    Friend WithEvents Print_Dialog As System.Windows.Forms.PrintDialog
    Friend WithEvents Print_Preview As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents grp_txtBox_Find As FindPanel2
    ''' <summary>
    ''' lvwTest1 and lvw_test are plain ListView controls, the type that LeftListView and
    ''' RightListView also use.
    ''' </summary>
    Friend WithEvents lvwTest1 As System.Windows.Forms.ListView
    Friend WithEvents lvw_test As System.Windows.Forms.ListView
    Friend WithEvents mnu_file_PrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tab_Main_Email As System.Windows.Forms.TabPage
    Friend WithEvents sp_Google_lvw_300 As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_email_Header As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_email_detail As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_email_Detail2 As System.Windows.Forms.SplitContainer
    Friend WithEvents spMain20 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' email_Header is an EmailListPanel2 and email_Detail is an EmailListPanel. These are
    ''' different types, so code for one list cannot take the other without conversion.
    ''' </summary>
    Friend WithEvents email_Header As EmailListPanel2
    Friend WithEvents Tab_Main_OptScoop As System.Windows.Forms.TabPage
    Friend WithEvents grp_Options_Email As EmailOptionsControl
    ''' <summary>
    ''' TS_email_header is an EmailToolbar2 and TS_eMail_Detail is an EmailToolbar. This matches the
    ''' type split between the two email lists.
    ''' </summary>
    Friend WithEvents TS_email_header As EmailToolbar2
    Friend WithEvents TS_eMail_Detail As EmailToolbar
    Friend WithEvents grp_Options_EmailGroup As EmailAccountsControl
    Friend WithEvents grp_Must_Configure As LoadingOverlay
    Friend WithEvents mnu_act_ClearEmail As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' email_WebBrowser, web_WebBrowser_Manual and web_WebBrowser_Alert are the three TabbedBrowser
    ''' instances. Any of them can be held in ActiveView.
    ''' </summary>
    Friend WithEvents email_WebBrowser As TabbedBrowser
    Friend WithEvents Tab_Main_Web As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The Manual and Alert web areas mirror each other with twelve fields each: split containers,
    ''' a TabbedBrowser, toolbars, a BookmarkBrowser and a WebLinksControl. The suffixes differ once
    ''' (ts_WebBrowser_Man), and sp_web_web_Manual and sp_Web_Web_Alert differ only in case.
    ''' </summary>
    Friend WithEvents sp_Book_Main_Manual As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_Book_Manual As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_Book_Horiz_Manual As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_Book_Splitter_Manual As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_web_web_Manual As System.Windows.Forms.SplitContainer
    Friend WithEvents web_WebBrowser_Manual As TabbedBrowser
    Friend WithEvents ts_Web_Bookmarks_Manual As WebBookToolbar
    Friend WithEvents Web_BookMark_Manual As BookmarkBrowser
    Friend WithEvents ts_Web_Link_Manual As LinkStrip
    Friend WithEvents email_Detail As EmailListPanel
    Friend WithEvents Web_Link_Manual As WebLinksControl
    Friend WithEvents ts_WebBrowser_Man As BrowserHostPanel
    Friend WithEvents TS_Email_Webbrowser As BrowserHostPanel
    Friend WithEvents Tab_Main_Alerts As System.Windows.Forms.TabPage
    Friend WithEvents mnu_Clear_Bookmarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grp_web_Add_Topic As TopicEditorControl
    Friend WithEvents sp_Book_Main_Alert As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_Book_Alert As System.Windows.Forms.SplitContainer
    Friend WithEvents ts_Web_Bookmarks_Alert As WebBookToolbar
    Friend WithEvents Web_BookMark_Alert As BookmarkBrowser
    Friend WithEvents sp_Book_Horiz_Alert As System.Windows.Forms.SplitContainer
    Friend WithEvents ts_Web_Link_Alert As LinkStrip
    Friend WithEvents Web_Link_Alert As WebLinksControl
    Friend WithEvents sp_Web_Web_Alert As System.Windows.Forms.SplitContainer
    Friend WithEvents ts_WebBrowser_Alert As BrowserHostPanel
    Friend WithEvents web_WebBrowser_Alert As TabbedBrowser
    ''' <summary>
    ''' grp_web_Add_bookmark, grp_web_Add_Alert and grp_web_Add_Topic are three distinct editor
    ''' types: BookmarkEditor, AddAlertControl and TopicEditorControl.
    ''' </summary>
    Friend WithEvents grp_web_Add_bookmark As BookmarkEditor
    Friend WithEvents lbl_CurrTab As System.Windows.Forms.Label
    Friend WithEvents grp_web_Add_Alert As AddAlertControl
    Friend WithEvents tmr_PopupNotify As System.Windows.Forms.Timer
    Friend WithEvents mnu_File_LordeTraOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_File_DocuGrabOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grp_Shutdown As LoadingOverlay
    Friend WithEvents grp_Web_Filter As WebFilterPanel
    Friend WithEvents mnu_act_ResetOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents grp_Options_ScoopFonts As ScoopFontsOptionsPanel
    Friend WithEvents Tab_Main_Aggregate As System.Windows.Forms.TabPage
    Friend WithEvents sp_edit_Headlines As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_edit_Body As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' The aggregate tab's editors are also distinct types: ArticleEditor for the body,
    ''' CmsEditorControl, EditHeadlinesPanel and AddGroupPanel.
    ''' </summary>
    Friend WithEvents grp_Edit_Body As ArticleEditor
    Friend WithEvents grp_Edit_CMS As CmsEditorControl
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BookMark_Restore As System.Windows.Forms.OpenFileDialog
    Friend WithEvents BookMark_Save As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnu_Book_Export As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Book_Import As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Book_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sBar_Alerts As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tmr_RefreshAlertBookmarks As System.Windows.Forms.Timer
    Friend WithEvents grp_Edit_Headlines As EditHeadlinesPanel
    Friend WithEvents Web_ManageAlerts As AlertsPanel
    Friend WithEvents grp_edit_AddGroup As AddGroupPanel
    Friend WithEvents cmd_frmStopAlerts As System.Windows.Forms.Button
    Friend WithEvents mnu_help_Subscribe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_help_quickstart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TellYourFriendsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PostOnFacebookToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoToTalbeVoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Book_New As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tmr_Commercial As System.Windows.Forms.Timer
    Friend WithEvents pan_Wait As RoundedPanel
    Friend WithEvents sp_Book_Vertical_Manual As System.Windows.Forms.SplitContainer
    Friend WithEvents grp_Options_ScoopGeneral As BrowserOptionsPanel
    Friend WithEvents mnu_view As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_view_SideBySide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sp_Book_Vertical_Alert As System.Windows.Forms.SplitContainer
    Friend WithEvents sp_Book_Splitter_Alert As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents mnu_Browser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Browser_Homepage As System.Windows.Forms.ToolStripMenuItem

#Region "Informational Properties"
    ''' <summary>
    ''' Font objects hold GDI handles. When one of these three is replaced, the old Font stays alive
    ''' until it is disposed or finalized.
    ''' </summary>
    Friend BaseFont As System.Drawing.Font
    Friend BoldFont As System.Drawing.Font
    Friend ItalicFont As System.Drawing.Font
    ''' <summary>
    ''' These fields hold whatever instance is assigned to them. The declared type, not the name,
    ''' decides which members are reachable: WebCache exposes MailImporter members, AlertStore
    ''' exposes KeyDownHandler members, and BookmarkStore exposes WebCacheManager members.
    ''' </summary>
    Friend ProgressDialogInstance As ViewModeState
    ''' <summary>
    ''' Hashtable is not generic, so keys and values are Object and reads need casts. Add with an
    ''' existing key throws ArgumentException, while indexer assignment replaces the value, and
    ''' reading a missing key returns Nothing.
    ''' </summary>
    Friend PendingItems As Hashtable
    Friend Session2 As ProjectController
    Friend Browser As MainWindowHelper
    Friend ScanQueue As QueueUpdater
    Friend ScanWorker As ScanWorkerType
    Friend WebCache As MailImporter
    Friend BookmarkStore As WebCacheManager
    Friend AlertStore As KeyDownHandler
    Friend ProxyStore As ResultsListController
    Friend ScanState As ListItemController
    Friend FindState As FormStatePersistence
    Friend AccountState As ScrapeWorker
    ''' <summary>
    ''' CalendarState and EmailState share the DocumentTextExtractor type. They can hold one shared
    ''' instance or two separate ones, depending on what is assigned.
    ''' </summary>
    Friend CalendarState As DocumentTextExtractor
    Friend EmailState As DocumentTextExtractor
    Friend OptionsState As PageSaver
    Friend AlertState As DirectoryScanner
    Friend CacheState As ListSearchBox
    Friend ViewState As AssociationRegistry
    ''' <summary>
    ''' CurrentPage uses the unqualified ViewMode while CurrentView names AppSettings.ViewMode. The
    ''' unqualified name binds to whatever ViewMode the imports and namespaces put in scope, so the
    ''' two fields are not guaranteed to share a type.
    ''' </summary>
    Friend CurrentPage As ViewMode
    Friend CurrentView As AppSettings.ViewMode
    ''' <summary>
    ''' LastRun is Date.MinValue until something assigns it. Comparisons against it treat the unset
    ''' state as the earliest possible moment.
    ''' </summary>
    Friend LastRun As Date
    ''' <summary>
    ''' RowCount and ColumnCount start at 0. A product such as RowCount * ColumnCount is 0 until
    ''' both are set, and it can overflow Integer above 2,147,483,647.
    ''' </summary>
    Friend RowCount As Integer
    Friend ColumnCount As Integer
    ''' <summary>
    ''' IsDragging starts False, and MouseX and MouseY start at 0. A drag computed before the first
    ''' mouse-down therefore measures from the origin of whatever coordinates are stored.
    ''' </summary>
    Friend IsDragging As Boolean
    Friend MouseX As Integer
    Friend MouseY As Integer
    ''' <summary>
    ''' Bitmap holds unmanaged image memory, so a replaced ThumbnailImage or PreviewImage stays
    ''' allocated until it is disposed. Rectangle is a structure: ThumbnailBounds and PreviewBounds
    ''' start as Rectangle.Empty, and copying one gives an independent value.
    ''' </summary>
    Friend ThumbnailImage As Bitmap
    Friend PreviewImage As Bitmap
    Friend ThumbnailBounds As Rectangle
    Friend PreviewBounds As Rectangle
    ''' <summary>
    ''' CurrentUrl and CurrentTitle are Nothing until assigned. Len(CurrentUrl) returns 0 for
    ''' Nothing, but CurrentUrl.Length throws NullReferenceException.
    ''' </summary>
    Friend CurrentUrl As String
    Friend CurrentTitle As String
    ''' <summary>
    ''' LastKeyEvent keeps a reference to the event arguments. Setting Handled or SuppressKeyPress
    ''' on it after that key event has been dispatched does not change how that key was processed.
    ''' </summary>
    Friend LastKeyEvent As System.Windows.Forms.KeyEventArgs
    ''' <summary>
    ''' An enum field defaults to the member with value 0, so KeyboardMode starts as click until it
    ''' is assigned.
    ''' </summary>
    Friend KeyboardMode As ScanModeInfo
    ''' <summary>
    ''' How the directory list reacts to the pointer: click only, or expand a hovered folder on
    ''' hover (hoverclick) or hover plus click (hoverclickplus).
    ''' </summary>
    Friend Enum ScanModeInfo
        ''' <summary>
        ''' Only click is numbered explicitly. The others count on from it, giving hoverclick = 1
        ''' and hoverclickplus = 2, and inserting or reordering members shifts those numbers for any
        ''' code that stores or compares them as Integer.
        ''' </summary>
        click = 0
        hoverclick
        hoverclickplus
    End Enum
    ''' <summary>
    ''' DefaultTitle and DefaultUrl are Nothing until assigned, the same as CurrentTitle and
    ''' CurrentUrl.
    ''' </summary>
    Friend DefaultTitle As String
    Friend DefaultUrl As String
    ''' <summary>
    ''' FilePanelState is a ControlHost, so it can refer to File_HDV, File_ORG, File_FIND or
    ''' _ctl_File_lvw1. Work done through it reaches whichever list is assigned.
    ''' </summary>
    Friend FilePanelState As ControlHost
    Friend _listState As DirectoryPanel
    Friend LeftListView As System.Windows.Forms.ListView
    Friend RightListView As System.Windows.Forms.ListView
    Friend ParseRichTextBox As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' TextGroupState can point at grp_Text_ORG, grp_text_Find or grp_Text_HDV. Reassigning it
    ''' changes which preview later calls affect.
    ''' </summary>
    Friend TextGroupState As TextPreviewPanel
    ''' <summary>
    ''' ListKind starts at whichever AppSettings.ListMode member has value 0.
    ''' </summary>
    Friend ListKind As AppSettings.ListMode
    ''' <summary>
    ''' ActiveView, BrowserStripState, LinkStripState, BookmarkState and LinkState share their types
    ''' with the email, Manual and Alert controls. For example, BrowserStripState can hold
    ''' ts_WebBrowser_Man, ts_WebBrowser_Alert or TS_Email_Webbrowser.
    ''' </summary>
    Friend ActiveView As TabbedBrowser
    Friend BrowserStripState As BrowserHostPanel
    Friend LinkStripState As LinkStrip
    Friend BookmarkState As BookmarkBrowser
    Friend LinkState As WebLinksControl
    ''' <summary>
    ''' ContextButtons is a ContextMenuHost, so it can hold any of ts_Pbox_HDV, ts_Pbox_FIND or
    ''' ts_Pbox_ORG.
    ''' </summary>
    Friend ContextButtons As ContextMenuHost
#End Region

#Region "IDE:M"
    ''' <summary>
    ''' Declare Ansi marshals string arguments as ANSI, matching the SendMessageA entry point. The
    ''' handle and message are 32-bit Integer, and lParam is passed ByRef as Object. Because the
    ''' declaration is Private, only this class can call it.
    ''' </summary>
    Private Declare Ansi Function SendMessageA Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Object) As Integer
    ''' <summary>
    ''' With DllImport the empty body is never run; calls go straight to user32. GetDC returns
    ''' IntPtr.Zero on failure, and SetLastError lets Marshal.GetLastWin32Error read the reason.
    ''' Passing IntPtr.Zero as hwnd requests the screen's device context.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetDC", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function GetDC(ByVal hwnd As IntPtr) As IntPtr
        'The caller must release the device context by calling ReleaseDC, otherwise a memory leak will occur.
    End Function
    ''' <summary>
    ''' ReleaseDC returns 1 when the device context was released and 0 when it was not. The hwnd
    ''' passed must be the same one that was given to GetDC.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="ReleaseDC", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function ReleaseDC(ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Int32
        'Applications must call ReleaseDC for every call to GetDC to free the DC.
    End Function
#End Region

End Class
