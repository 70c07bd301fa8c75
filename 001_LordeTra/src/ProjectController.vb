' Holds the application's in-memory tables and runs their life cycle. LoadProjectState builds each
' table from its file under AppSettings.AppDataFolder, binds the tables to the list views of the
' form passed to New, adds default rows and runs the once-a-day trims. SaveProjectFile and the
' smaller Save methods write the tables back. The import, merge, export and clear operations edit
' the tables through mainForm.Session2, then save and reload so that the views match the files.
' The state file and the export files are ProjectFile containers, and each must be read in the
' same table order in which it was written.
Option Explicit On

#Region " Imports "

Imports System
Imports System.IO
Imports System.Collections
Imports System.Diagnostics
Imports System.Data
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

#End Region

Friend NotInheritable Class ProjectController

#Region " Private Window Structures "

    ''' <summary>
    ''' The form passed to the constructor. Every method reaches the form's panels, list views,
    ''' flags and mainForm.Session2 through it, so nothing here can work before New has stored it.
    ''' </summary>
    Private mainForm As LordeTra.frmMain

#End Region

#Region " Friend Properties "

    ''' <summary>
    ''' Filled from the state file by LoadProjectState. LoadDriveList adds drives only while this
    ''' table has no rows, so drives already loaded from the file are kept as they are.
    ''' </summary>
    Friend DriveList As ExcludeSchema
    ''' <summary>
    ''' Catalogue folder rows. ImportProjectFile writes the folder path into columns 0 and 1 and a
    ''' numeric id into column 2. LookupFolderName finds a row here from a FileList row's column 0
    ''' and returns its column 1.
    ''' </summary>
    Friend FolderList As DirectoryUpdate
    ''' <summary>
    ''' Holds one row per distinct date string in column 1. RebuildDateGroups rebuilds it from
    ''' FileList column 7 and RecentList, and each LoadProjectState replaces it with a new table.
    ''' </summary>
    Friend DateGroupList As DirectoryMapping
    Friend ScheduleList As FileLocationSettings
    ''' <summary>
    ''' Catalogue file rows. Column 0 is what LookupFolderName matches against FolderList, column 2
    ''' is the file name, and column 7 is the value RebuildDateGroups groups on. Several methods
    ''' re-sort this table, so its row order is whatever the last sort left.
    ''' </summary>
    Friend FileList As FileUndoSchema
    ''' <summary>
    ''' The third table in the state file. LoadProjectState sorts it on columns 1 and 2 and derives
    ''' PendingCount from its last row. RebuildDateGroups adds a date group for each row whose
    ''' column 0 is 9 and whose column 4 is set.
    ''' </summary>
    Friend RecentList As UndoActionSchema
    Friend CategoryList As FileUndoSchema
    ''' <summary>
    ''' Program rows shown in the LogWriter panel's ProgramList. Whenever LoadProjectState finds
    ''' fewer than four rows here, it replaces them with four default rows.
    ''' </summary>
    Friend FilterList As FileAssociation
    ''' <summary>
    ''' Read from its own file, not from the state file. Its column 0 values fill the ts_Dir_Project
    ''' choice list, and RefreshItemView filters mail by the record index of the chosen name.
    ''' </summary>
    Friend ProjectList As MailAccountSettings
    Friend ExtensionList As MailAccountSettings
    ''' <summary>
    ''' Page rows with numeric column 0 ids. LoadProjectState sets BookmarkStore.ItemCounter to the
    ''' highest id, so pages imported by OpenProjectFile are numbered after the existing ones.
    ''' </summary>
    Friend PageList As ArticleSchema
    Friend ArchivePages As ArticleSchema
    ''' <summary>
    ''' Named groups bound to the load host's GroupListView. OpenProjectFile keeps the column 0
    ''' names unique, ignoring case, by appending underscores to a new name.
    ''' </summary>
    Friend BookmarkList As GroupDateSchema
    Friend PageListSource As KeyRecord
    ''' <summary>
    ''' Pairs pages with groups: column 0 holds a PageList id and column 1 holds the group name.
    ''' ExportSelectedProject reads this pairing and OpenProjectFile writes it.
    ''' </summary>
    Friend SessionList As GroupSchema
    Friend CollectionView As KeyRecord
    Friend FavoriteView As KeyRecord
    ''' <summary>
    ''' Each LoadProjectState replaces these three with new, empty tables.
    ''' </summary>
    Friend TaskQueue As UrlSchema
    Friend PendingTasks As UrlSchema
    Friend DoneTasks As UrlSchema
    ''' <summary>
    ''' Topic rows for ItemList; an item belongs to the topic whose column 0 equals the item's
    ''' column 9. Rows with a non-empty column 2 are left out of the views and out of the merge. A
    ''' non-empty column 3 makes FilterEntriesByTopic list every visible item under that topic.
    ''' </summary>
    Friend TopicList As TopicSubscription
    ''' <summary>
    ''' Has the same structure as TopicList but serves EntryList. LoadProjectState also makes sure
    ''' each subtopic has three marker entries in EntryList, identified by column 13.
    ''' </summary>
    Friend SubtopicList As TopicSubscription
    Friend TopicView As KeyRecord
    Friend SubtopicView As KeyRecord
    Friend RecentView As KeyRecord
    ''' <summary>
    ''' Item rows keyed by numeric column 0 ids from NextItemId. A non-empty column 8 keeps a row
    ''' out of the views and the merge, and out of the list that ResetProjectState keeps. Column 9
    ''' is the topic id and column 3 is the check mode.
    ''' </summary>
    Friend ItemList As FeedEntry
    ''' <summary>
    ''' Filled with a copy of every ItemList row at load. FilterEntriesByTopic empties it and
    ''' refills it with every item, not only the items it lists.
    ''' </summary>
    Friend ItemSnapshot As FeedEntry
    Friend EntryList As FeedEntry
    ''' <summary>
    ''' Filled with a copy of EntryList at load. FilterEntriesByName first copies its column 12
    ''' values back into EntryList, then refills it with only the entries that filter lists.
    ''' </summary>
    Friend EntrySnapshot As FeedEntry
    ''' <summary>
    ''' Key-only views bound to the bookmark lists of ResumeBox (ItemView) and RedirectBox
    ''' (EntryView). Each row holds just the column 0 id of a listed item or entry.
    ''' </summary>
    Friend ItemView As KeyIndex
    Friend EntryView As KeyIndex
    ''' <summary>
    ''' Mail rows read from the schedule file and written back by SaveBookmarks. RefreshItemView
    ''' copies the rows that pass its filters into MatchList.
    ''' </summary>
    Friend ScheduleEntries As MailSchema
    Friend ConfigStore As FeedItemSchema
    Friend StatusList As SortKeySchema
    Friend ReportList As ScoopTable
    Friend ReportCache As ScoopTable
    Friend SearchView As KeyRecord
    Friend ResultView As KeyRecord
    ''' <summary>
    ''' Article rows that CollectRecentArticles trims once a day to the articles of known items that
    ''' are still recent.
    ''' </summary>
    Friend ActiveList As ArticleTable
    ''' <summary>
    ''' Article rows that RegroupByDate cuts down to each key's newest four dates and at most 5999
    ''' rows. SaveBackupList writes this table together with EntryList and SubtopicList.
    ''' </summary>
    Friend BackupList As ArticleTable
    ''' <summary>
    ''' LoadProjectState creates this table empty. RegroupByDate trims it by the same four-date rule
    ''' as BackupList but with no row cap.
    ''' </summary>
    Friend ArchiveList As ArticleTable
    ''' <summary>
    ''' The number written into column 1 of the next LogList row for a new folder. LoadProjectState
    ''' sets it to one past the column 1 value of the last RecentList row, so a last value of 41
    ''' gives 42.
    ''' </summary>
    Friend PendingCount As Integer = 0
    Friend LogList As UndoActionSchema
    ''' <summary>
    ''' LoadProjectState recreates this table empty and sorts it on column 6. ImportProjectFile
    ''' appends one row per new file to mainForm.Session2.LogEntries.
    ''' </summary>
    Friend LogEntries As FileUndoSchema
    Friend ErrorLog As FileUndoSchema
    ''' <summary>
    ''' InitializeSession binds this table to the Grabber panel's ResultListView, with the selection
    ''' kept and error reporting off.
    ''' </summary>
    Friend Updater As FileColumnRegistry
    Friend ExportWriter As FileColumnRegistry
    ''' <summary>
    ''' Mail rows shown in ThreadCounter's EmailListView. Column 4 holds the ScheduleEntries key and
    ''' is used to avoid listing the same mail twice.
    ''' </summary>
    Friend MatchList As ItemColumnSchema
    ''' <summary>
    ''' Each LoadProjectState ends by replacing this table and LinkHistoryAlt with new, empty ones.
    ''' </summary>
    Friend LinkHistory As DirectoryColumnRegistry
    Friend LinkIndex As PathColumnRegistry
    Friend LinkHistoryAlt As DirectoryColumnRegistry
    Friend LinkIndexAlt As PathColumnRegistry
    ''' <summary>
    ''' Maps each FileList column 7 value to the number of FileList rows that carry it.
    ''' RebuildDateGroups rebuilds the whole map on each call.
    ''' </summary>
    Friend GroupIndex As Hashtable
    ''' <summary>
    ''' Holds one table per SlotCounts element, each backed by file n_ImageUrls.ini in the ImageUrls
    ''' folder. Thumbnails is the parallel list of n_ProblemUrls.ini tables, with the same count and
    ''' order.
    ''' </summary>
    Friend Documents As List(Of SearchIndexTable)
    Friend Thumbnails As List(Of SearchIndexTable)
    ''' <summary>
    ''' The upper bound 54 gives 55 elements. RebuildDocumentLists uses Length as the number of slot
    ''' files, so replacing the array through IndexFiles changes how many files it closes and opens.
    ''' </summary>
    Friend SlotCounts(54) As Integer
    ''' <summary>
    ''' InitSearchIndex creates this table, backed by MissingRefererLinks.ini in the app data
    ''' folder.
    ''' </summary>
    Friend SearchIndex As WordLookupTable
    Friend DownloadQueue As SearchResultTable
    Friend OptionStore As WordSchema
    ''' <summary>
    ''' ImportProjectFile sets CurrentFolder and CurrentFileName from the directory and name parts
    ''' of mainForm.StatusMessage, before it checks that the file exists.
    ''' </summary>
    Friend CurrentFolder As String
    Friend CurrentFileName As String
    ''' <summary>
    ''' Holds the first ten characters of the chosen file's last write time, formatted with a
    ''' StringTable pattern. It keeps its old value when no listed file has the chosen name.
    ''' </summary>
    Friend LastWriteDate As String

#End Region

#Region " Private Properties "

    ''' <summary>
    ''' True only while LoadProjectState runs; that method's Finally clears it even when loading
    ''' fails.
    ''' </summary>
    Friend IsLoading As Boolean = False
    ''' <summary>
    ''' The string converts to a DateTime that is never a run date, so the first LoadProjectState in
    ''' a process always runs the daily trim of ActiveList. After the trim, the field holds the day
    ''' of that trim.
    ''' </summary>
    Friend LastCleanupDate As DateTime = "1/1/1801"
    ''' <summary>
    ''' Same rule as LastCleanupDate, but for the daily RegroupByDate step. RegroupByDate and
    ''' ResetDailyCounters also set this field.
    ''' </summary>
    Friend LastRefreshDate As DateTime = "1/1/1801"
    ''' <summary>
    ''' First and last day of the internet restriction, kept with the window options.
    ''' </summary>
    Friend bdd As DateTime
    Friend bde As DateTime

#End Region

#Region " Other Names "

    ' The files that use these tables and methods name them their own way. Each name below is the
    ' table or method declared above.

    Friend Property WordIndex() As WordLookupTable
        Get
            ' Each alias in this region only passes through to its field: the getter returns the
            ' field and the setter replaces it. A table assigned under one name is therefore the
            ' table every other name of that field returns.
            Return SearchIndex
        End Get
        Set(ByVal value As WordLookupTable)
            SearchIndex = value
        End Set
    End Property
    Friend Property IndexTables() As List(Of SearchIndexTable)
        Get
            Return Documents
        End Get
        Set(ByVal value As List(Of SearchIndexTable))
            Documents = value
        End Set
    End Property
    Friend Property DataTables() As List(Of SearchIndexTable)
        Get
            Return Thumbnails
        End Get
        Set(ByVal value As List(Of SearchIndexTable))
            Thumbnails = value
        End Set
    End Property
    Friend Property IndexFiles() As Integer()
        Get
            Return SlotCounts
        End Get
        Set(ByVal value As Integer())
            SlotCounts = value
        End Set
    End Property
    Friend Property Words() As WordSchema
        Get
            Return OptionStore
        End Get
        Set(ByVal value As WordSchema)
            OptionStore = value
        End Set
    End Property
    Friend Property SearchHits() As SearchResultTable
        Get
            Return DownloadQueue
        End Get
        Set(ByVal value As SearchResultTable)
            DownloadQueue = value
        End Set
    End Property
    Friend Property Results() As FileColumnRegistry
        Get
            Return Updater
        End Get
        Set(ByVal value As FileColumnRegistry)
            Updater = value
        End Set
    End Property
    Friend Property Columns() As FileColumnRegistry
        Get
            Return ExportWriter
        End Get
        Set(ByVal value As FileColumnRegistry)
            ExportWriter = value
        End Set
    End Property
    Friend Property Files() As FileUndoSchema
        Get
            ' Files, FileTable, History, Source, Entries and the later ItemDetails, CurrentTable,
            ' ActivityTable and ByteCounter all reach the one FileList field.
            Return FileList
        End Get
        Set(ByVal value As FileUndoSchema)
            FileList = value
        End Set
    End Property
    Friend Property FileTable() As FileUndoSchema
        Get
            Return FileList
        End Get
        Set(ByVal value As FileUndoSchema)
            FileList = value
        End Set
    End Property
    Friend Property History() As FileUndoSchema
        Get
            Return FileList
        End Get
        Set(ByVal value As FileUndoSchema)
            FileList = value
        End Set
    End Property
    Friend Property Source() As FileUndoSchema
        Get
            Return FileList
        End Get
        Set(ByVal value As FileUndoSchema)
            FileList = value
        End Set
    End Property
    Friend Property Entries() As FileUndoSchema
        Get
            Return FileList
        End Get
        Set(ByVal value As FileUndoSchema)
            FileList = value
        End Set
    End Property
    Friend Property Directories() As DirectoryUpdate
        Get
            Return FolderList
        End Get
        Set(ByVal value As DirectoryUpdate)
            FolderList = value
        End Set
    End Property
    Friend Property Folders() As DirectoryUpdate
        Get
            Return FolderList
        End Get
        Set(ByVal value As DirectoryUpdate)
            FolderList = value
        End Set
    End Property
    Friend Property FolderTable() As DirectoryUpdate
        Get
            Return FolderList
        End Get
        Set(ByVal value As DirectoryUpdate)
            FolderList = value
        End Set
    End Property
    Friend Property Lookups() As ExcludeSchema
        Get
            Return DriveList
        End Get
        Set(ByVal value As ExcludeSchema)
            DriveList = value
        End Set
    End Property
    Friend Property TreeTable() As ExcludeSchema
        Get
            Return DriveList
        End Get
        Set(ByVal value As ExcludeSchema)
            DriveList = value
        End Set
    End Property
    Friend Property FileTypes() As FileAssociation
        Get
            Return FilterList
        End Get
        Set(ByVal value As FileAssociation)
            FilterList = value
        End Set
    End Property
    Friend Property ExtensionTable() As FileAssociation
        Get
            Return FilterList
        End Get
        Set(ByVal value As FileAssociation)
            FilterList = value
        End Set
    End Property
    Friend Property Associations() As FileAssociation
        Get
            Return FilterList
        End Get
        Set(ByVal value As FileAssociation)
            FilterList = value
        End Set
    End Property
    Friend Property PendingChanges() As UndoActionSchema
        Get
            Return RecentList
        End Get
        Set(ByVal value As UndoActionSchema)
            RecentList = value
        End Set
    End Property
    Friend Property Links() As ScoopTable
        Get
            Return ReportList
        End Get
        Set(ByVal value As ScoopTable)
            ReportList = value
        End Set
    End Property
    Friend Property SelectedLinks() As ScoopTable
        Get
            Return ReportCache
        End Get
        Set(ByVal value As ScoopTable)
            ReportCache = value
        End Set
    End Property
    Friend Property LinkKeys() As KeyRecord
        Get
            Return SearchView
        End Get
        Set(ByVal value As KeyRecord)
            SearchView = value
        End Set
    End Property
    Friend Property SelectedKeys() As KeyRecord
        Get
            Return ResultView
        End Get
        Set(ByVal value As KeyRecord)
            ResultView = value
        End Set
    End Property
    Friend Property CurrentFeed() As FeedEntry
        Get
            ' CurrentFeed, BookmarkEntries and SearchEntry all return ItemList.
            Return ItemList
        End Get
        Set(ByVal value As FeedEntry)
            ItemList = value
        End Set
    End Property
    Friend Property FeedMirror() As FeedEntry
        Get
            Return ItemSnapshot
        End Get
        Set(ByVal value As FeedEntry)
            ItemSnapshot = value
        End Set
    End Property
    Friend Property Topics() As FeedEntry
        Get
            ' Despite its name, Topics returns EntryList, which is a FeedEntry, not TopicList.
            ' BeginCheck stamps EntryList's current row through this property.
            Return EntryList
        End Get
        Set(ByVal value As FeedEntry)
            EntryList = value
        End Set
    End Property
    Friend Property TopicMirror() As FeedEntry
        Get
            Return EntrySnapshot
        End Get
        Set(ByVal value As FeedEntry)
            EntrySnapshot = value
        End Set
    End Property
    Friend Property Groups() As TopicSubscription
        Get
            ' Groups returns SubtopicList, while Categories below returns TopicList.
            Return SubtopicList
        End Get
        Set(ByVal value As TopicSubscription)
            SubtopicList = value
        End Set
    End Property
    Friend Property Categories() As TopicSubscription
        Get
            Return TopicList
        End Get
        Set(ByVal value As TopicSubscription)
            TopicList = value
        End Set
    End Property
    Friend Property Clippings() As ArticleSchema
        Get
            Return PageList
        End Get
        Set(ByVal value As ArticleSchema)
            PageList = value
        End Set
    End Property
    Friend Property DataParser() As ArticleSchema
        Get
            Return PageList
        End Get
        Set(ByVal value As ArticleSchema)
            PageList = value
        End Set
    End Property
    Friend Property ViewParser() As ArticleSchema
        Get
            Return ArchivePages
        End Get
        Set(ByVal value As ArticleSchema)
            ArchivePages = value
        End Set
    End Property
    Friend Property PageArticles() As ArticleTable
        Get
            Return ActiveList
        End Get
        Set(ByVal value As ArticleTable)
            ActiveList = value
        End Set
    End Property
    Friend Property AllArticles() As ArticleTable
        Get
            Return BackupList
        End Get
        Set(ByVal value As ArticleTable)
            BackupList = value
        End Set
    End Property
    Friend Property Articles() As ArticleTable
        Get
            Return ArchiveList
        End Get
        Set(ByVal value As ArticleTable)
            ArchiveList = value
        End Set
    End Property
    Friend Property EmailAccounts() As MailAccountSettings
        Get
            Return ProjectList
        End Get
        Set(ByVal value As MailAccountSettings)
            ProjectList = value
        End Set
    End Property
    Friend Property BookmarkEntries() As FeedEntry
        Get
            Return ItemList
        End Get
        Set(ByVal value As FeedEntry)
            ItemList = value
        End Set
    End Property
    Friend Property BookmarkTopics() As TopicSubscription
        Get
            Return TopicList
        End Get
        Set(ByVal value As TopicSubscription)
            TopicList = value
        End Set
    End Property
    Friend Property BookmarkView() As FeedEntry
        Get
            Return ItemSnapshot
        End Get
        Set(ByVal value As FeedEntry)
            ItemSnapshot = value
        End Set
    End Property
    Friend Property HistoryEntries() As FeedEntry
        Get
            Return EntryList
        End Get
        Set(ByVal value As FeedEntry)
            EntryList = value
        End Set
    End Property
    Friend Property HistoryTopics() As TopicSubscription
        Get
            Return SubtopicList
        End Get
        Set(ByVal value As TopicSubscription)
            SubtopicList = value
        End Set
    End Property
    Friend Property HistoryView() As FeedEntry
        Get
            Return EntrySnapshot
        End Get
        Set(ByVal value As FeedEntry)
            EntrySnapshot = value
        End Set
    End Property
    Friend Property AnchorTable() As FeedEntry
        Get
            Return EntryList
        End Get
        Set(ByVal value As FeedEntry)
            EntryList = value
        End Set
    End Property
    Friend Property SiteTable() As TopicSubscription
        Get
            Return SubtopicList
        End Get
        Set(ByVal value As TopicSubscription)
            SubtopicList = value
        End Set
    End Property
    Friend Property ItemDetails() As FileUndoSchema
        Get
            Return FileList
        End Get
        Set(ByVal value As FileUndoSchema)
            FileList = value
        End Set
    End Property
    Friend Property CurrentItems() As FileUndoSchema
        Get
            ' CurrentItems is the one name here that reaches CategoryList, the sixth table in the
            ' state file.
            Return CategoryList
        End Get
        Set(ByVal value As FileUndoSchema)
            CategoryList = value
        End Set
    End Property
    Friend Property ErrorDetails() As FileUndoSchema
        Get
            ' ErrorDetails, ExportTable and LinkClipboard all reach LogEntries, which
            ' LoadProjectState recreates empty on every load.
            Return LogEntries
        End Get
        Set(ByVal value As FileUndoSchema)
            LogEntries = value
        End Set
    End Property
    Friend Property CurrentTable() As FileUndoSchema
        Get
            Return FileList
        End Get
        Set(ByVal value As FileUndoSchema)
            FileList = value
        End Set
    End Property
    Friend Property ExportTable() As FileUndoSchema
        Get
            Return LogEntries
        End Get
        Set(ByVal value As FileUndoSchema)
            LogEntries = value
        End Set
    End Property
    Friend Property LeftPaths() As PathColumnRegistry
        Get
            Return LinkIndex
        End Get
        Set(ByVal value As PathColumnRegistry)
            LinkIndex = value
        End Set
    End Property
    Friend Property RightPaths() As PathColumnRegistry
        Get
            Return LinkIndexAlt
        End Get
        Set(ByVal value As PathColumnRegistry)
            LinkIndexAlt = value
        End Set
    End Property

    Friend Property EmailCore() As MailSchema
        Get
            ' EmailCore, DetailTable and MailRules all reach ScheduleEntries, the table that
            ' CurrentItem also wraps.
            Return ScheduleEntries
        End Get
        Set(ByVal value As MailSchema)
            ScheduleEntries = value
        End Set
    End Property
    Friend Property DetailTable() As MailSchema
        Get
            Return ScheduleEntries
        End Get
        Set(ByVal value As MailSchema)
            ScheduleEntries = value
        End Set
    End Property
    Friend Property ReadBaseTable() As FeedItemSchema
        Get
            Return ConfigStore
        End Get
        Set(ByVal value As FeedItemSchema)
            ConfigStore = value
        End Set
    End Property
    Friend Property ActivityTable() As FileUndoSchema
        Get
            Return FileList
        End Get
        Set(ByVal value As FileUndoSchema)
            FileList = value
        End Set
    End Property
    Friend Property bstList() As WordLookupTable
        Get
            Return SearchIndex
        End Get
        Set(ByVal value As WordLookupTable)
            SearchIndex = value
        End Set
    End Property
    Friend Property topicsTb() As TopicSubscription
        Get
            Return TopicList
        End Get
        Set(ByVal value As TopicSubscription)
            TopicList = value
        End Set
    End Property
    Friend Property alertsTb() As TopicSubscription
        Get
            Return SubtopicList
        End Get
        Set(ByVal value As TopicSubscription)
            SubtopicList = value
        End Set
    End Property
    Friend Property IndexEntry() As FeedEntry
        Get
            Return EntryList
        End Get
        Set(ByVal value As FeedEntry)
            EntryList = value
        End Set
    End Property
    Friend Property IndexTable() As ScoopTable
        Get
            Return ReportCache
        End Get
        Set(ByVal value As ScoopTable)
            ReportCache = value
        End Set
    End Property
    Friend Property SearchEntry() As FeedEntry
        Get
            Return ItemList
        End Get
        Set(ByVal value As FeedEntry)
            ItemList = value
        End Set
    End Property
    Friend Property SearchTable() As ScoopTable
        Get
            Return ReportList
        End Get
        Set(ByVal value As ScoopTable)
            ReportList = value
        End Set
    End Property
    Friend Property Actions() As UndoActionSchema
        Get
            Return RecentList
        End Get
        Set(ByVal value As UndoActionSchema)
            RecentList = value
        End Set
    End Property
    Friend Property SavedPages() As UndoActionSchema
        Get
            Return LogList
        End Get
        Set(ByVal value As UndoActionSchema)
            LogList = value
        End Set
    End Property
    Friend Property MailRules() As MailSchema
        Get
            Return ScheduleEntries
        End Get
        Set(ByVal value As MailSchema)
            ScheduleEntries = value
        End Set
    End Property
    Friend Property ResultTable() As DirectoryColumnRegistry
        Get
            Return LinkHistory
        End Get
        Set(ByVal value As DirectoryColumnRegistry)
            LinkHistory = value
        End Set
    End Property
    Friend Property LinkClipboard() As FileUndoSchema
        Get
            Return LogEntries
        End Get
        Set(ByVal value As FileUndoSchema)
            LogEntries = value
        End Set
    End Property
    Friend Sub RefreshImages(ByVal restoreSelection As Boolean)
        ' Only forwards to RefreshItemView. Passing True lets a saved ThreadCounter PendingIndex
        ' be selected again if it still lies inside the rebuilt list.
        RefreshItemView(restoreSelection)
    End Sub

    ''' <summary>
    ''' The one-argument form is InitSearchIndex, the bare form RebuildDocumentLists; with a file
    ''' name the working state is saved, as SaveProjectFile does.
    ''' </summary>
    Friend Sub LoadIndex()
        RebuildDocumentLists()
    End Sub

    Friend Sub LoadIndex(ByVal loadExisting As Boolean)
        InitSearchIndex(loadExisting)
    End Sub

    Friend Sub LoadIndex(ByVal keepFindState As Boolean, ByVal fileName As String)
        SaveProjectFile(keepFindState, fileName)
    End Sub

    Friend Sub SaveState()
        ' The bare SaveState writes only the FindState.ResultTable file. The two-argument overload
        ' below writes the whole project state through SaveProjectFile.
        SaveUpdaterConfig()
    End Sub

    Friend Sub SaveState(ByVal keepFindState As Boolean, ByVal fileName As String)
        SaveProjectFile(keepFindState, fileName)
    End Sub

    Friend Sub SaveCatalogue(ByVal keepFindState As Boolean, ByVal fileName As String)
        SaveProjectFile(keepFindState, fileName)
    End Sub

    Friend Sub SaveSettings(ByVal keepFindState As Boolean, ByVal fileName As String)
        SaveProjectFile(keepFindState, fileName)
    End Sub

    Friend Sub ReloadTopics(ByVal keepFindState As Boolean, ByVal fileName As String)
        SaveProjectFile(keepFindState, fileName)
    End Sub

    Friend Function NewEntryId(ByVal table As FeedEntry) As String
        ' Works for any FeedEntry table, ItemList or EntryList, and returns one more than that
        ' table's highest numeric column 0 value.
        Return NextItemId(table)
    End Function

    Friend Sub ShowBookmarkTopic(ByVal topicId As String)
        ' A bookmark topic filters ItemList by a TopicList id. A history topic, below, filters
        ' EntryList by a SubtopicList id.
        FilterEntriesByTopic(topicId)
    End Sub

    Friend Sub ShowHistoryTopic(ByVal subtopicId As String)
        FilterEntriesByName(subtopicId)
    End Sub

    Friend Sub RefreshTopics()
        LoadAllViews()
    End Sub

    Friend Sub LoadBookmarks()
        LoadAllViews()
    End Sub

    Friend Sub LoadViews()
        LoadAllViews()
    End Sub

    Friend Sub ClearViews()
        ' ClearViews calls ResetDirtyFlags, which runs ResetRows(False) on eight catalogue tables
        ' rather than on the list views.
        ResetDirtyFlags()
    End Sub

    Friend Sub Restore()
        RunQuickSync()
    End Sub

    Friend Function ExportList() As Boolean
        Return ExportSelectedProject()
    End Function

    Friend Sub ImportList()
        ' Merges topics, subtopics, items and entries from the chosen file. Unlike
        ' OpenProjectFile, it adds no bookmark group.
        MergeProjectFile()
    End Sub

    Friend Sub WriteData()
        ' WriteData and SaveClippings both write PageList, BookmarkList and SessionList, and do so
        ' only when PageList exists.
        SaveLogLists()
    End Sub

    Friend Sub SaveClippings()
        SaveLogLists()
    End Sub

    Friend Sub SaveTopics()
        ' Writes ItemList and TopicList only; EntryList and SubtopicList are written through
        ' SaveEntryLists.
        SaveItemAndTopicLists()
    End Sub

    Friend Function GetAddress(ByVal fileIndex As String) As String
        ' GetAddress, GetMirrorPath, GetEntryFolder and DataPath share one rule: an empty
        ' fileIndex keeps FileList's current row instead of selecting row 0.
        Return LookupFolderName(fileIndex)
    End Function

    Friend Function GetMirrorPath(ByVal fileIndex As String) As String
        Return LookupFolderName(fileIndex)
    End Function

    Friend Function GetEntryFolder(ByVal fileIndex As String) As String
        Return LookupFolderName(fileIndex)
    End Function

    Friend Function DataPath(ByVal fileIndex As String) As String
        Return LookupFolderName(fileIndex)
    End Function

    Friend Function GetHost(ByVal fileIndex As String) As String
        ' Unlike the folder lookups above, the file-name lookups treat an empty fileIndex as row
        ' 0.
        Return LookupFileName(fileIndex)
    End Function

    Friend Function GetEntryFileName(ByVal fileIndex As String) As String
        Return LookupFileName(fileIndex)
    End Function

    Friend Function DataFileName(ByVal fileIndex As String) As String
        Return LookupFileName(fileIndex)
    End Function

    ''' <summary>
    ''' Writes every list the web side keeps (items, entries, their topics, the article lists and
    ''' the page lists). Each save has its own Try, so one failure does not stop the rest.
    ''' </summary>
    Friend Sub SaveAll()
        ' SaveBackupList also calls SaveEntryLists, so EntryList and SubtopicList are written here
        ' even though no call names them directly.
        SaveItemAndTopicLists()
        SaveBackupList()
        SaveActiveList()
        SaveLogLists()
    End Sub

    ''' <summary>
    ''' Empties the catalogue tables that SaveProjectFile writes to the state file, so the save
    ''' that follows a data reset stores an empty catalogue.
    ''' </summary>
    Friend Sub ResetCatalogue()
        Try
            ' Each catalogue table's Records is replaced with those of a new, empty instance of
            ' its type. A table that is still Nothing, before LoadProjectState has run, throws,
            ' and the shared Try then skips the remaining tables. FindState.BackupValues, the
            ' other table in the state file, is not touched.
            DriveList.Records = New ExcludeSchema().Records
            RecentList.Records = New UndoActionSchema().Records
            FileList.Records = New FileUndoSchema().Records
            FolderList.Records = New DirectoryUpdate().Records
            CategoryList.Records = New FileUndoSchema().Records
            FilterList.Records = New FileAssociation().Records
            ExtensionList.Records = New MailAccountSettings().Records
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " Native Methods "

    ''' <summary>
    ''' Passing -1 for both sizes asks Windows to remove as many pages as it can from the process
    ''' working set; TrimWorkingSet uses it that way.
    ''' </summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="SetProcessWorkingSetSize", SetLastError:=True, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function SetProcessWorkingSetSize(ByVal processHandle As IntPtr, ByVal minimumWorkingSetSize As Integer, ByVal maximumWorkingSetSize As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Returns the pseudo-handle of the calling process, which needs no closing.
    ''' </summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="GetCurrentProcess", SetLastError:=True, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function GetCurrentProcess() As IntPtr
    End Function

#End Region

#Region " Constructor "

    Public Sub New(ByVal mainWindow As LordeTra.frmMain)
        Try
            ' Only stores the form. Until InitializeSession or LoadProjectState has built the
            ' tables, the list fields are Nothing, and most methods end in their Catch without any
            ' effect.
            mainForm = mainWindow
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " Public Methods "


    Friend Sub InitSearchIndex(ByVal loadExisting As Boolean)

        Try
            ' Each call replaces SearchIndex with a new table. When loadExisting is False or the
            ' file is absent, the new table starts empty.
            SearchIndex = New WordLookupTable()
            SearchIndex.FileInfo.AssignPath(AppSettings.AppDataFolder & "\MissingRefererLinks.ini")
            SearchIndex.FileInfo.Active(True)
            SearchIndex.FileInfo.State(Table.SchemaKind.Ini)
            If loadExisting = True Then
                If System.IO.File.Exists(AppSettings.AppDataFolder & "\MissingRefererLinks.ini") = True Then
                    SearchIndex.CompactFile()
                End If
            End If

            ' The sort on column 1 is set up whether or not any rows were loaded.
            SearchIndex.Sorter.Reset()
            SearchIndex.Sorter.AddColumn(1, 20)
            SearchIndex.Sorter.ExportColumns()
            SearchIndex.Sorter.BuildFromWidths()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Closes the slot tables of any earlier build. It then creates one ImageUrls table and one
    ''' NoImageFoundUrls table per SlotCounts element (55 with the array as declared) and points
    ''' mainForm.Session2's lists at the same file paths.
    ''' </summary>
    Friend Sub RebuildDocumentLists()

        Try
            Dim index As Integer
            If Documents IsNot Nothing = True Then
                ' When Documents exists, it must hold at least SlotCounts.Length tables. CloseFile is
                ' called on each one before the list is replaced.
                For index = 0 To SlotCounts.Length - 1
                    Dim document As SearchIndexTable = Documents.Item(index)
                    document.CloseFile()
                    document = Nothing
                    ' Pumps window messages between file closes so the form stays responsive
                    ' during the loop.
                    Application.DoEvents()
                Next
            End If
            ' The old lists are dropped only after every slot table in them has been closed.
            Documents = Nothing
            Documents = New Generic.List(Of SearchIndexTable)
            Thumbnails = New Generic.List(Of SearchIndexTable)

            ' Both folders are created before any table is given a path inside them.
            If Directory.Exists(AppSettings.AppDataFolder & "\ImageUrls") = False Then
                Directory.CreateDirectory(AppSettings.AppDataFolder & "\ImageUrls")
            End If

            If Directory.Exists(AppSettings.AppDataFolder & "\NoImageFoundUrls") = False Then
                Directory.CreateDirectory(AppSettings.AppDataFolder & "\NoImageFoundUrls")
            End If

            For index = 0 To SlotCounts.Length - 1
                Dim imageTable As New SearchIndexTable()
                ' Slot 3, for example, gets ImageUrls\3_ImageUrls.ini here and
                ' NoImageFoundUrls\3_ProblemUrls.ini below.
                imageTable.FileInfo.AssignPath(AppSettings.AppDataFolder & "\ImageUrls\" & index.ToString & "_ImageUrls.ini")
                imageTable.FileInfo.State(Table.SchemaKind.Ini)
                imageTable.FileInfo.Active(True)
                Documents.Add(imageTable)

                ' mainForm.Session2.Documents must already hold an entry at this index. If it does
                ' not, the outer Catch ends the rebuild with the lists only partly filled.
                mainForm.Session2.Documents.Item(index).FileInfo.AssignPath(AppSettings.AppDataFolder & "\ImageUrls\" & index.ToString & "_ImageUrls.ini")

                Dim problemTable As New SearchIndexTable()
                problemTable.FileInfo.AssignPath(AppSettings.AppDataFolder & "\NoImageFoundUrls\" & index.ToString & "_ProblemUrls.ini")
                problemTable.FileInfo.State(Table.SchemaKind.Ini)
                problemTable.FileInfo.Active(True)
                Thumbnails.Add(problemTable)

                mainForm.Session2.Thumbnails.Item(index).FileInfo.AssignPath(AppSettings.AppDataFolder & "\NoImageFoundUrls\" & index.ToString & "_ProblemUrls.ini")
            Next
        Catch ex As Exception


        End Try
    End Sub

    Friend Sub TrimWorkingSet()
        Try
            Dim currentProcess As Process = Process.GetCurrentProcess
            ' WorkingSet64 is in bytes, so dividing by 1024 gives kilobytes. For example,
            ' 800,000,000 bytes is 781,250 KB, which is above 650000, so the set is trimmed but no
            ' message is shown.
            Dim workingSetKb As Integer = CInt(currentProcess.WorkingSet64 / 1024)
            If workingSetKb > 650000 Then
                Dim processHandle As IntPtr = GetCurrentProcess()
                SetProcessWorkingSetSize(processHandle, -1, -1)
            End If

            If workingSetKb > 1000000 Then
                ' Above 1000000 KB, a modal message is also shown after the trim.
                mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894267927), StringTable.GetString(-1894267942), MessageBar.MessageButtons.OK, -1, -1, True)

            End If

        Catch

        End Try

    End Sub

    Friend Sub InitializeSession()
        Try
            ' The order matters. The search index, the slot lists and Updater exist before
            ' LoadProjectState builds the rest, and LoadDriveList runs last so it adds drives only
            ' when the state file supplied none.
            InitSearchIndex(True)
            RebuildDocumentLists()

            Updater = New FileColumnRegistry()
            Updater.Buffers.KeepSelection(True)
            Updater.Buffers.Bind(mainForm.Grabber().ResultListView())
            Updater.Buffers.ViewOptions.SetResizing(5)
            Updater.ErrorHandler.SetReportErrors(False)
            Updater.Buffers.ReloadRows()
            LoadProjectState()
            LoadDriveList()

        Catch ex As Exception

        End Try
    End Sub


    Friend Sub ImportProjectFile()
        Try
            Dim folderIndex As Integer
            Dim files() As FileInfo
            Dim folderFound As Boolean
            ' The file to import is named by mainForm.StatusMessage. CurrentFileName and
            ' CurrentFolder are set even if that file turns out to be missing.
            Dim folderPath As String = System.IO.Path.GetDirectoryName(mainForm.StatusMessage)
            Dim fileName As String = System.IO.Path.GetFileName(mainForm.StatusMessage)
            CurrentFileName = fileName
            CurrentFolder = folderPath
            ' A missing file clears StatusMessage and ends the import with nothing else changed.
            If MyAccessors.GetComputer().FileSystem.FileExists(mainForm.StatusMessage) = False Then
                mainForm.StatusMessage = String.Empty
                Exit Sub
            End If

            folderIndex = -1
            folderFound = False
            ' Folders are matched on column 1, ignoring case, so Data and DATA count as the same
            ' folder.
            For searchIndex As Integer = 0 To mainForm.Session2.FolderList.GetCursor - 1
                mainForm.Session2.FolderList.SelectRecord(searchIndex)
                If mainForm.Session2.FolderList.GetValue(1).ToUpper = folderPath.ToUpper Then
                    folderFound = True
                    folderIndex = CInt(searchIndex.ToString)
                    Exit For
                End If
            Next

            If folderFound = False Then
                ' A new folder gets an id one above the highest column 2 value: with ids 1, 4 and
                ' 2 present it gets 5, and an empty folder list gives 1.
                Dim highestId As Integer = 0
                For scanIndex As Integer = 0 To mainForm.Session2.FolderList.GetCursor - 1
                    mainForm.Session2.FolderList.SelectRecord(scanIndex)
                    If CInt(mainForm.Session2.FolderList.GetValue(2)) > highestId Then
                        highestId = CInt(mainForm.Session2.FolderList.GetValue(2))
                    End If
                Next

                ' The path goes into both column 1 and column 0, and column 2 receives the new id.
                mainForm.Session2.FolderList.Counters.AppendRowFromCurrent()
                mainForm.Session2.FolderList.SetValue(1, folderPath)
                mainForm.Session2.FolderList.SetValue(0, folderPath)
                mainForm.Session2.FolderList.SetValue(2, (highestId + 1).ToString())
                folderIndex = mainForm.Session2.FolderList.GetRecordIndex

                ' Each new folder is also logged in LogList with code 5 in column 0. The row gets
                ' the folder id in column 3, the display path in columns 9 and 10, and the current
                ' PendingCount in column 1, after which PendingCount is raised by one.
                mainForm.Session2.LogList.Counters.AppendRowFromCurrent()
                mainForm.Session2.LogList.SetValue(0, CStr(5))
                mainForm.Session2.LogList.SetValue(3, mainForm.Session2.FolderList.GetValue(2))
                Dim folderName As String = mainForm.Session2.FolderList.GetValue(0)
                If folderName = String.Empty Then folderName = mainForm.Session2.FolderList.GetValue(1)
                mainForm.Session2.LogList.SetValue(9, MainWindowHelper.RestoreUrlPrefixes(folderName))
                mainForm.Session2.LogList.SetValue(10, MainWindowHelper.RestoreUrlPrefixes(folderName))
                mainForm.Session2.LogList.SetValue(2, "All Topics")
                mainForm.Session2.LogList.SetValue(1, mainForm.Session2.PendingCount.ToString)
                mainForm.Session2.PendingCount += 1

                mainForm.ScanQueue.CopyPendingRows()
                Application.DoEvents()
            End If

            files = Nothing
            ' If the folder cannot be listed, the import stops here, after any new folder row has
            ' already been added.
            Try
                Dim folderInfo As System.IO.DirectoryInfo
                folderInfo = New System.IO.DirectoryInfo(folderPath)
                files = folderInfo.GetFiles(StringTable.GetString(-1894268070))
            Catch ex As Exception
                Exit Sub
            End Try

            If files IsNot Nothing Then
                ' FileList is sorted on column 0 before FindNext walks the rows matching folderId,
                ' the value that new file rows below also put in column 0.
                mainForm.Session2.FileList.Sorter.Reset()
                mainForm.Session2.FileList.Sorter.AddColumn(0, AppSettings.ResourceLimit02)
                mainForm.Session2.FileList.Sorter.ExportColumns()
                mainForm.Session2.FileList.Sorter.BuildFromWidths()

                Dim knownFiles As New Hashtable

                mainForm.Session2.FolderList.SelectRecord(folderIndex)
                Dim folderId As String = mainForm.Session2.FolderList.GetValue(2)
                mainForm.Session2.FileList.Cursors.Reset()
                Do While mainForm.Session2.FileList.Cursors.FindNext(folderId) = True
                    Try
                        ' Hashtable.Add throws on a key already present, and the empty Catch skips
                        ' it, so each upper-cased file name is recorded once.
                        knownFiles.Add(mainForm.Session2.FileList.GetValue(2).ToUpper, mainForm.Session2.FileList.GetValue(2).ToUpper)
                    Catch ex As Exception

                    End Try

                Loop

                mainForm.Session2.FileList.Sorter.Reset()
                mainForm.Session2.FileList.Sorter.AddColumn(2, AppSettings.ResourceLimit04)
                mainForm.Session2.FileList.Sorter.ExportColumns()
                mainForm.Session2.FileList.Sorter.BuildFromWidths()

                Dim addedCount As Integer = 0
                Dim fileEntry As FileInfo
                Dim isTrackedType As Boolean
                For Each fileEntry In files
                    isTrackedType = False
                    ' Only files whose upper-cased extension the alert state lists count as
                    ' tracked.
                    If mainForm.AlertState.IsExtensionListed(fileEntry.Extension.ToUpper) = True Then
                        isTrackedType = True
                    End If

                    ' The chosen file's date is taken even when its type is not tracked or it is
                    ' already catalogued.
                    If System.IO.Path.GetFileName(fileEntry.FullName).ToUpper = fileName.ToUpper Then
                        LastWriteDate = fileEntry.LastWriteTime.ToString(StringTable.GetString(-1894268084)).Substring(0, 10)
                    End If

                    ' A file is queued only when its type is tracked and its name, ignoring case,
                    ' is not already catalogued under this folder.
                    If isTrackedType = True And knownFiles.ContainsKey(System.IO.Path.GetFileName(fileEntry.FullName).ToUpper) = False Then
                        mainForm.Session2.LogEntries.Counters.AppendRowFromCurrent()
                        ' Column 6 gets the position the file would take after FileList's existing
                        ' rows: with 120 rows, the first new file gets 120 and the second 121.
                        mainForm.Session2.LogEntries.SetValue(6, (mainForm.Session2.FileList.GetCursor + addedCount).ToString)
                        addedCount += 1
                        mainForm.Session2.LogEntries.SetValue(5, fileEntry.LastWriteTime.ToString(StringTable.GetString(-1894268084)))
                        mainForm.Session2.LogEntries.SetValue(2, System.IO.Path.GetFileName(fileEntry.FullName))
                        mainForm.Session2.LogEntries.SetValue(3, System.IO.Path.GetFileName(fileEntry.FullName))
                        mainForm.Session2.LogEntries.SetValue(1, folderId)
                        mainForm.Session2.LogEntries.SetValue(0, folderId)
                        mainForm.Session2.LogEntries.SetValue(7, fileEntry.LastWriteTime.ToString(StringTable.GetString(-1894268084)).Substring(0, 10))
                        ' Column 8 reads this controller's LogEntries, while the other columns are
                        ' written to mainForm.Session2.LogEntries.
                        mainForm.Session2.LogEntries.SetValue(8, LogEntries.GetRecordIndex.ToString)
                        mainForm.Session2.LogEntries.SetValue(4, CStr(13))

                        ' Each new file also appends a LogList row with code 13, the same code
                        ' that the file row receives in column 4.
                        mainForm.Session2.LogList.Counters.AppendRowFromCurrent()

                        mainForm.Session2.LogList.SetValue(0, CStr(13))

                    End If
                Next
                ' FileList stays sorted on column 2 during the scan and is put back on column 0
                ' here.
                mainForm.Session2.FileList.Sorter.Reset()
                mainForm.Session2.FileList.Sorter.AddColumn(0, AppSettings.ResourceLimit02)
                mainForm.Session2.FileList.Sorter.ExportColumns()
                mainForm.Session2.FileList.Sorter.BuildFromWidths()

            End If

            ' The tab and the list mode are set before the tree list is rebuilt.
            mainForm.ResultTabs().SelectedIndex = 6

            mainForm.ListKind = AppSettings.ListMode.MoveAllFiles
            mainForm.RebuildTreeList()
            ' A folder that was new to the catalogue also gets a full RunSynchronization, with the
            ' queue's saved selection reset to 0 first.
            If folderFound = False Then
                mainForm.Queue().SavedSelection = 0
                RunSynchronization()
            End If

            mainForm.InitializeFirstSession()
            mainForm.ListKind = AppSettings.ListMode.MoveAllFiles
            mainForm.RefreshLayout()
            mainForm.PreviewProgress().SavedSelection = 0
            RebuildDateGroups()


        Catch ex As Exception

        End Try
    End Sub

    Friend Sub ClearProject()

        Try
            ' Nothing is cleared unless the user answers Yes and then completes the backup in
            ' PromptSaveFile. A cancelled or failed backup shows a message and stops here.
            If mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894268092), StringTable.GetString(-1894261603), MessageBar.MessageButtons.YesNo, -1, -1, True) = MsgBoxResult.Yes Then
                If PromptSaveFile() = False Then
                    mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894261562), StringTable.GetString(-1894261724), MessageBar.MessageButtons.OK, -1, -1, True)
                    Exit Sub
                End If
                ' The Finally below sets the arrow cursor on every path, including a No answer.
                mainForm.Cursor = Cursors.WaitCursor
                Dim treeFile As New FeedEntry()
                treeFile.FileInfo.Folder(AppSettings.AppDataFolder)
                treeFile.FileInfo.AssignPath(StringTable.GetString(-1894261662))
                ' Deletes the older tree file in the app data folder, the same file that
                ' LoadProjectState migrates items from when the item file is missing.
                If System.IO.File.Exists(treeFile.FileInfo.Folder & StringTable.GetString(-1894306900) & treeFile.FileInfo.FileName) = True Then
                    System.IO.File.Delete(treeFile.FileInfo.Folder & StringTable.GetString(-1894306900) & treeFile.FileInfo.FileName)
                End If
                If mainForm.BookmarkStore.WorkerThread.IsAlive = True Then
                    ' Writing 1 to PaddingRight asks the bookmark worker to stop. The loop pumps
                    ' messages every 10 ms until the value changes from 1, with no time limit, so
                    ' a worker that never answers keeps this method waiting.
                    System.Threading.Thread.VolatileWrite(mainForm.PaddingRight, 1)
                    While System.Threading.Thread.VolatileRead(mainForm.PaddingRight) = 1
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(10)
                    End While
                End If
                Try

                    mainForm.BookmarkStore.WorkerThread = Nothing
                Catch ex As Exception

                End Try
                ' Empties the topic, subtopic, item, entry, active and backup lists in memory. The
                ' save that follows writes them out empty, and LoadProjectState then reads those
                ' files back.
                TopicList.Counters.ResetRows(False)
                SubtopicList.Counters.ResetRows(False)
                ItemList.Counters.ResetRows(False)
                EntryList.Counters.ResetRows(False)
                ActiveList.Counters.ResetRows(False)
                BackupList.Counters.ResetRows(False)

                mainForm.Session2.SaveProjectFile(False, StringTable.GetString(-1894316815))
                LoadProjectState()
                ' The worker is started again only after the reload, so it works on the new
                ' tables.
                mainForm.BookmarkStore.StartWorkerThread()
                mainForm.RefreshLayout()
            End If
        Catch ex As Exception

        Finally
            mainForm.Cursor = Cursors.Arrow
        End Try
    End Sub

    Friend Function PromptSaveFile() As Boolean
        Try
            ' The suggested file name ends with the current time, formatted with a StringTable
            ' pattern.
            mainForm.BookMark_Save().FileName = StringTable.GetString(-1894261682) & Now.ToString(StringTable.GetString(-1894261327)) & ".xml"
            ' The filter is built from hidden strings (no "|" pair), so setting it throws; the dialog then
            ' opens without it.
            Try
                mainForm.BookMark_Save().Filter = AppSettings.ConfigFileName & StringTable.GetString(-1894261363)
            Catch ex As Exception

            End Try
            If mainForm.BookMark_Save().ShowDialog = DialogResult.OK Then
                ' The tables are written in the order TopicList, SubtopicList, ItemList,
                ' EntryList. MergeProjectFile attaches tables in that same order, so this backup
                ' can be merged back later.
                Dim exportFile As New ProjectFile()
                exportFile.Schema.SetEnabled(True)
                exportFile.FileInfo.AssignPath(mainForm.BookMark_Save().FileName)
                exportFile.AttachAndRefresh(mainForm.Session2.TopicList)
                exportFile.AttachAndRefresh(mainForm.Session2.SubtopicList)
                exportFile.AttachAndRefresh(mainForm.Session2.ItemList)
                exportFile.AttachAndRefresh(mainForm.Session2.EntryList)
                exportFile.DetachParent()
                Return True
            End If
            ' Cancel returns False. An exception also yields False, because the function leaves
            ' its Catch without a Return and so returns the Boolean default.
            Return False
        Catch ex As Exception

        End Try
    End Function

    Friend Function ExportSelectedProject() As Boolean
        Try
            ' The first selected group's name is both the filter key and the suggested file name.
            ' With nothing selected, SelectedItems(0) throws and the function returns False.
            Dim projectName As String = mainForm.GetLoadHost().GroupListView().SelectedItems(0).Text
            mainForm.BookMark_Save().FileName = mainForm.GetLoadHost().GroupListView().SelectedItems(0).Text & ".xml"
            mainForm.BookMark_Save().Filter = AppSettings.ConfigFileName & StringTable.GetString(-1894261282)
            If mainForm.BookMark_Save().ShowDialog = DialogResult.OK Then
                Dim groups As New GroupSchema()
                Dim pages As New ArticleSchema()
                ' Each SessionList row with this group name is copied into groups, and the page
                ' named in its column 0 is copied from PageList into pages. The two tables
                ' therefore end with the same number of rows.
                For sessionIndex As Integer = 0 To SessionList.GetCursor - 1
                    SessionList.SelectRecord(sessionIndex)
                    If SessionList.GetValue(1) = projectName Then
                        groups.Counters.AppendRowFromCurrent()
                        groups.Counters.CopyMatchingColumns(SessionList)
                        Dim pageKey As String = groups.GetValue(0)

                        ' Find makes the PageList row for pageKey current before its columns are
                        ' copied.
                        mainForm.Session2.PageList.Cursors.Find(pageKey)
                        pages.Counters.AppendRowFromCurrent()
                        pages.Counters.CopyMatchingColumns(mainForm.Session2.PageList)
                    End If
                Next

                ' Groups are written before pages; OpenProjectFile reads them back in that order.
                Dim exportFile As New ProjectFile()
                exportFile.Schema.SetEnabled(True)

                exportFile.FileInfo.AssignPath(mainForm.BookMark_Save().FileName)
                exportFile.AttachAndRefresh(groups)
                exportFile.AttachAndRefresh(pages)
                exportFile.DetachParent()
                Return True
            End If

            Return False
        Catch ex As Exception

        End Try
    End Function

    Friend Sub OpenProjectFile()

        Try
            mainForm.GetOpenDialog().Filter = StringTable.GetString(-1894261460)
            mainForm.GetOpenDialog().FileName = String.Empty
            If mainForm.GetOpenDialog().ShowDialog = DialogResult.OK Then
                Dim groups As New GroupSchema()
                Dim pages As New ArticleSchema()
                Dim importFile As New ProjectFile()
                importFile.FileInfo.AssignPath(mainForm.GetOpenDialog().FileName)
                importFile.ErrorHandler.SetReportErrors(False)
                ' The file's tables are read in the order ExportSelectedProject writes them:
                ' groups, then pages.
                importFile.AttachParent(groups)
                importFile.AttachParent(pages)
                importFile.CloseFile()
                importFile = Nothing
                ' A file with no group rows is rejected with a message and nothing is added.
                If groups.GetCursor <= 0 Then
                    mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894261501), StringTable.GetString(-1894261390), MessageBar.MessageButtons.OK, -1, -1, True)
                    Return
                End If
                groups.SelectRecord(0)
                ' Only the first group row's name is used, with "For Later" appended directly, so
                ' Trips becomes "TripsFor Later". Every page in the file goes under this one new
                ' group.
                Dim bookmarkName As String = groups.GetValue(1) + "For Later"
                Dim nameTaken As Boolean = True
                Dim bookmarkIndex As Integer
                ' The scan restarts after each clash. If "TripsFor Later" and "TripsFor Later_"
                ' both exist, ignoring case, the name becomes "TripsFor Later__".
                Do While nameTaken = True
                    nameTaken = False
                    For bookmarkIndex = 0 To mainForm.Session2.BookmarkList.GetCursor - 1
                        mainForm.Session2.BookmarkList.SelectRecord(bookmarkIndex)
                        If mainForm.Session2.BookmarkList.GetValue(0).ToUpper = bookmarkName.ToUpper Then
                            nameTaken = True
                            bookmarkName = bookmarkName & "_"
                            Exit For
                        End If

                    Next
                Loop

                ' The new group gets a BookmarkList row, a PageListSource row, and one Initial
                ' entry each in the load host's ItemStates and ViewStates.
                mainForm.Session2.BookmarkList.Counters.AppendRowFromCurrent()
                mainForm.Session2.BookmarkList.SetValue(0, bookmarkName)
                mainForm.Session2.PageListSource.Counters.AppendRowFromCurrent()
                mainForm.Session2.PageListSource.SetValue(0, bookmarkName)
                mainForm.GetLoadHost().ItemStates.Add(AppSettings.ItemState.Initial)
                mainForm.GetLoadHost().ViewStates.Add(AppSettings.ItemState.Initial)

                Dim pageIndex As Integer
                For pageIndex = 0 To pages.GetCursor - 1
                    pages.SelectRecord(pageIndex)
                    ' Each imported page keeps its copied columns but gets a new id one past
                    ' BookmarkStore.ItemCounter (with a counter of 9, the pages get 10, 11 and so
                    ' on). It is marked TopLevel in column 9 and linked to the new group by a
                    ' SessionList row.
                    mainForm.Session2.PageList.Counters.AppendRowFromCurrent()
                    mainForm.Session2.PageList.Counters.CopyMatchingColumns(pages)
                    mainForm.BookmarkStore.ItemCounter += 1
                    mainForm.Session2.PageList.SetValue(0, mainForm.BookmarkStore.ItemCounter.ToString)
                    mainForm.Session2.PageList.SetValue(9, "TopLevel")
                    mainForm.Session2.SessionList.Counters.AppendRowFromCurrent()
                    mainForm.Session2.SessionList.SetValue(1, bookmarkName)
                    mainForm.Session2.SessionList.SetValue(0, mainForm.BookmarkStore.ItemCounter.ToString)
                Next

                mainForm.Archive().ShowMessageNonBlocking(StringTable.GetString(-1894261095), StringTable.GetString(-1894261120), MessageBar.MessageButtons.OK, -1, -1)
                mainForm.Archive().Visible = True
                mainForm.Archive().BringToFront()
                mainForm.Archive().Refresh()
                ' The Archive panel is brought forward while the load host reloads its data, then
                ' sent back before the refresh.
                mainForm.GetLoadHost().LoadData()
                mainForm.IsLoaded = False
                mainForm.Archive().SendToBack()

                mainForm.GetLoadHost().OnRefresh(Nothing, Nothing)
            End If
        Catch ex As Exception
            ' On failure, only the message panel is sent back; rows already appended stay in the
            ' tables.
            mainForm.Archive().SendToBack()
        End Try

    End Sub

    Friend Sub MergeProjectFile()

        Try
            Try
                mainForm.GetOpenDialog().Filter = StringTable.GetString(-1894261045)
            Catch ex As Exception

            End Try
            mainForm.GetOpenDialog().FileName = String.Empty
            If mainForm.GetOpenDialog().ShowDialog = DialogResult.OK Then
                mainForm.Cursor = Cursors.WaitCursor
                ' The four tables are read in the order PromptSaveFile writes them: topics,
                ' subtopics, items, entries.
                Dim importFile As New ProjectFile()
                importFile.FileInfo.AssignPath(mainForm.GetOpenDialog().FileName)
                importFile.ErrorHandler.SetReportErrors(False)
                Dim importedTopics As New TopicSubscription()
                Dim importedSubtopics As New TopicSubscription()
                Dim importedItems As New FeedEntry()
                Dim importedEntries As New FeedEntry()
                importFile.AttachParent(importedTopics)
                importFile.AttachParent(importedSubtopics)
                importFile.AttachParent(importedItems)
                importFile.AttachParent(importedEntries)
                importFile.CloseFile()
                importFile = Nothing
                mainForm.ResumeBox().lvw_bookmarks().Items.Clear()
                mainForm.RedirectBox().lvw_bookmarks().Items.Clear()
                ' Uses the same PaddingRight stop request as ClearProject, again with no time
                ' limit.
                If mainForm.BookmarkStore.WorkerThread.IsAlive Then
                    System.Threading.Thread.VolatileWrite(mainForm.PaddingRight, 1)
                    While System.Threading.Thread.VolatileRead(mainForm.PaddingRight) = 1
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(10)
                    End While
                    Try

                        mainForm.BookmarkStore.WorkerThread = Nothing
                    Catch ex As Exception

                    End Try
                End If
                Dim merged As Boolean = False
                ' The ImageRecordStore panel is shown over the selected tab and the main UI is
                ' disabled. The Finally below re-enables the UI and sends the panel back on every
                ' path.
                mainForm.ImageRecordStore().Caption = StringTable.GetString(-1894261224)
                mainForm.ImageRecordStore().HostTab = mainForm.ResultTabs().SelectedTab
                mainForm.ImageRecordStore().AttachToControl(mainForm.ResultTabs().SelectedTab)
                mainForm.ImageRecordStore().Refresh()
                mainForm.Browser.DisableMainUi()
                Dim topicIndex As Integer
                ' First pass: each imported topic that matches an existing topic by name has its
                ' items merged into that topic.
                For topicIndex = 0 To importedTopics.GetCursor - 1
                    importedTopics.SelectRecord(topicIndex)
                    ' Imported topics with a non-empty column 2 are ignored in both passes, as are
                    ' existing topics with one.
                    If importedTopics.GetValue(2) <> String.Empty Then Continue For
                    Dim topicFound As Boolean = False
                    Dim importedTopicId As String = String.Empty
                    Dim existingTopicId As String = String.Empty
                    Dim topicName As String = String.Empty
                    Dim existingIndex As Integer
                    For existingIndex = 0 To TopicList.GetCursor - 1
                        TopicList.SelectRecord(existingIndex)
                        If TopicList.GetValue(2) <> String.Empty Then Continue For
                        ' The name match ignores case, so an imported "news" joins an existing
                        ' "News".
                        If TopicList.GetValue(1).ToUpper = importedTopics.GetValue(1).ToUpper Then
                            topicFound = True
                            topicName = importedTopics.GetValue(1).ToUpper
                            importedTopicId = importedTopics.GetValue(0)
                            existingTopicId = TopicList.GetValue(0)
                            ' Blanking the imported topic's name and id marks it as merged. The
                            ' second pass, which only adds topics with a non-empty id, therefore
                            ' skips it.
                            importedTopics.SetValue(1, String.Empty)
                            importedTopics.SetValue(0, String.Empty)
                            Exit For
                        End If
                    Next

                    If topicFound Then
                        Dim itemIndex As Integer
                        For itemIndex = 0 To importedItems.GetCursor - 1
                            importedItems.SelectRecord(itemIndex)
                            If importedItems.GetValue(8) <> String.Empty Then Continue For
                            If importedItems.GetValue(9) = importedTopicId Then
                                Dim isDuplicate As Boolean
                                isDuplicate = False
                                Dim currentIndex As Integer
                                ' An imported item counts as a duplicate when the existing topic
                                ' already has a visible item whose column 2 is the same, ignoring
                                ' case.
                                For currentIndex = 0 To ItemList.GetCursor - 1
                                    ItemList.SelectRecord(currentIndex)
                                    If ItemList.GetValue(8) <> String.Empty Then Continue For
                                    If ItemList.GetValue(9) = existingTopicId Then
                                        If ItemList.GetValue(2).ToUpper = importedItems.GetValue(2).ToUpper Then
                                            isDuplicate = True
                                            Exit For
                                        End If
                                    End If
                                Next

                                If isDuplicate = False Then
                                    ItemList.Counters.AppendRowFromCurrent()
                                    ItemList.Counters.CopyMatchingColumns(importedItems)
                                    ItemList.SetValue(9, existingTopicId)
                                    ' The copied item moves to the existing topic's id and then
                                    ' receives a new column 0 id from NextItemId.
                                    ItemList.SetValue(0, mainForm.Session2.NextItemId(mainForm.Session2.ItemList))
                                End If
                            End If
                        Next
                    End If
                Next

                Dim newTopicIndex As Integer
                ' Second pass: imported topics still holding an id had no match. Each is added as
                ' a new topic along with its visible items.
                For newTopicIndex = 0 To importedTopics.GetCursor - 1

                    importedTopics.SelectRecord(newTopicIndex)
                    If importedTopics.GetValue(2) <> String.Empty Then Continue For
                    If importedTopics.GetValue(0) <> String.Empty Then
                        TopicList.Counters.AppendRowFromCurrent()
                        TopicList.Counters.CopyMatchingColumns(importedTopics)
                        ' The topic is appended with its imported columns before NextTopicId runs,
                        ' so its own imported id takes part in the maximum.
                        TopicList.SetValue(0, NextTopicId(TopicList))
                        Dim newTopicId As String = TopicList.GetValue(0)
                        Dim newItemIndex As Integer
                        For newItemIndex = 0 To importedItems.GetCursor - 1
                            importedItems.SelectRecord(newItemIndex)
                            If importedItems.GetValue(8) <> String.Empty Then Continue For
                            ' Items still carry the imported topic id, which is kept for unmatched
                            ' topics, so the link is found here.
                            If importedItems.GetValue(9) = importedTopics.GetValue(0) Then

                                ItemList.Counters.AppendRowFromCurrent()
                                ItemList.Counters.CopyMatchingColumns(importedItems)
                                ItemList.SetValue(9, newTopicId)
                                ' NextItemId runs after the copy, so the row's imported id counts
                                ' toward the maximum: an existing highest of 40 and an imported id
                                ' of 500 give 501. NextItemId restores the current row, which is
                                ' why the id lands on the new row.
                                ItemList.SetValue(0, NextItemId(ItemList))
                            End If
                        Next
                    End If
                Next
                merged = False

                Dim subtopicIndex As Integer
                ' Subtopics and entries go through the same two passes as topics and items.
                For subtopicIndex = 0 To importedSubtopics.GetCursor - 1
                    importedSubtopics.SelectRecord(subtopicIndex)

                    If importedSubtopics.GetValue(2) <> String.Empty Then Continue For
                    Dim subtopicFound As Boolean
                    Dim existingSubtopicId As String
                    Dim importedSubtopicId As String
                    Dim subtopicName As String
                    subtopicFound = False
                    existingSubtopicId = String.Empty
                    importedSubtopicId = String.Empty
                    subtopicName = String.Empty
                    Dim existingSubIndex As Integer
                    For existingSubIndex = 0 To SubtopicList.GetCursor - 1
                        SubtopicList.SelectRecord(existingSubIndex)
                        If SubtopicList.GetValue(2) <> String.Empty Then Continue For
                        If SubtopicList.GetValue(1).ToUpper = importedSubtopics.GetValue(1).ToUpper Then
                            subtopicFound = True
                            subtopicName = importedSubtopics.GetValue(1).ToUpper
                            importedSubtopicId = importedSubtopics.GetValue(0)
                            existingSubtopicId = SubtopicList.GetValue(0)
                            importedSubtopics.SetValue(1, String.Empty)
                            importedSubtopics.SetValue(0, String.Empty)
                            Exit For
                        End If
                    Next

                    If subtopicFound Then
                        Dim entryIndex As Integer
                        For entryIndex = 0 To importedEntries.GetCursor - 1
                            importedEntries.SelectRecord(entryIndex)
                            If importedEntries.GetValue(8) <> String.Empty Then Continue For
                            If importedEntries.GetValue(9) = importedSubtopicId Then
                                Dim isDuplicateEntry As Boolean
                                isDuplicateEntry = False
                                Dim currentEntryIndex As Integer
                                For currentEntryIndex = 0 To EntryList.GetCursor - 1
                                    EntryList.SelectRecord(currentEntryIndex)
                                    If EntryList.GetValue(8) <> String.Empty Then Continue For
                                    If EntryList.GetValue(9) = existingSubtopicId Then
                                        If EntryList.GetValue(2).ToUpper = importedEntries.GetValue(2).ToUpper Then
                                            isDuplicateEntry = True
                                            Exit For
                                        End If
                                    End If
                                Next

                                If isDuplicateEntry = False Then
                                    EntryList.Counters.AppendRowFromCurrent()
                                    EntryList.Counters.CopyMatchingColumns(importedEntries)
                                    EntryList.SetValue(9, existingSubtopicId)
                                    EntryList.SetValue(0, mainForm.Session2.NextItemId(mainForm.Session2.EntryList))
                                End If
                            End If
                        Next
                    End If
                Next
                Dim newSubtopicIndex As Integer
                For newSubtopicIndex = 0 To importedSubtopics.GetCursor - 1

                    importedSubtopics.SelectRecord(newSubtopicIndex)
                    If importedSubtopics.GetValue(2) <> String.Empty Then Continue For
                    If importedSubtopics.GetValue(0) <> String.Empty Then
                        SubtopicList.Counters.AppendRowFromCurrent()
                        SubtopicList.Counters.CopyMatchingColumns(importedSubtopics)
                        SubtopicList.SetValue(0, NextTopicId(SubtopicList))
                        Dim newSubtopicId As String = SubtopicList.GetValue(0)
                        Dim newEntryIndex As Integer
                        For newEntryIndex = 0 To importedEntries.GetCursor - 1
                            importedEntries.SelectRecord(newEntryIndex)
                            If importedEntries.GetValue(8) <> String.Empty Then Continue For
                            If importedEntries.GetValue(9) = importedSubtopics.GetValue(0) And importedEntries.GetValue(8) = String.Empty Then
                                EntryList.Counters.AppendRowFromCurrent()
                                EntryList.Counters.CopyMatchingColumns(importedEntries)
                                EntryList.SetValue(9, newSubtopicId)
                                EntryList.SetValue(0, NextItemId(EntryList))
                            End If
                        Next
                    End If
                Next
                merged = False

                ' Both topic lists are put back into column 0 order before the save.
                TopicList.Sorter.Reset()
                TopicList.Sorter.AddColumn(0, 10)
                TopicList.Sorter.ExportColumns()
                TopicList.Sorter.ApplyOrKeepOrder()
                SubtopicList.Sorter.Reset()
                SubtopicList.Sorter.AddColumn(0, 10)
                SubtopicList.Sorter.ExportColumns()
                SubtopicList.Sorter.ApplyOrKeepOrder()
                ' LoadProjectState replaces these lists with new tables read from their files. The
                ' merge survives only because SaveProjectFile writes the item, entry and topic
                ' lists first.
                mainForm.Session2.SaveProjectFile(False, StringTable.GetString(-1894316815))
                LoadProjectState()
                mainForm.BookmarkStore.StartWorkerThread()
                mainForm.RefreshLayout()
            End If
            ' CheckPageLimit runs whether or not a file was chosen.
            CheckPageLimit()
        Catch ex As Exception
        Finally
            mainForm.Browser.EnableMainUi()
            mainForm.ImageRecordStore().SendToBack()
            mainForm.Cursor = Cursors.Arrow
        End Try
    End Sub


    Friend Sub CheckPageLimit()
        Try
            Dim alertCount As Integer = 0
            Dim needsSave As Boolean = False
            Dim entryIndex As Integer
            ' A single pass over EntryList enforces the alert limit on column 11 and the minimum
            ' on column 5.
            For entryIndex = 0 To EntryList.GetCursor - 1
                EntryList.SelectRecord(entryIndex)
                If EntryList.GetValue(11) <> String.Empty Then alertCount += 1
                ' An entry's column 11 is cleared once the running count passes
                ' mainForm.GetPageHost().cmb. With a value of 3, the fourth filled entry onward is
                ' cleared.
                If alertCount > mainForm.GetPageHost().cmb Then
                    EntryList.SetValue(11, String.Empty)
                End If
                ' An empty column 5 is set to a StringTable value, and so is any value below 15.
                ' Only the below-15 case marks the list for saving.
                If EntryList.GetValue(5) = String.Empty Then
                    EntryList.SetValue(5, StringTable.bwt(-1894299817))
                Else
                    ' CInt of a non-numeric column 5 throws, and the Catch then ends the whole
                    ' check, skipping the save.
                    If CInt(EntryList.GetValue(5)) < 15 Then
                        EntryList.SetValue(5, StringTable.bwt(-1894299817))
                        needsSave = True
                    End If
                End If

            Next
            If alertCount > mainForm.GetPageHost().cmb Then
                ' Only when the limit was passed is a request posted. HttpPostClient.LastResponse
                ' is compared with a StringTable value, and on a match both browser hosts are
                ' pointed at offerUrl.
                Dim posted As Boolean = HttpPostClient.SubmitPostRequest(AppSettings.ResourceText99 & AppSettings.ResourceObject04, StringTable.bwt(-1894315931), "")
                Dim response As String = HttpPostClient.LastResponse
                If response = StringTable.bwt(-1894297178) Then
                    needsSave = True
                    Dim offerUrl As String = AppSettings.ResourceText99 & AppSettings.ResourceObject13
                    mainForm.RetryHost().dfp(offerUrl)
                    mainForm.RetryHost().__n98b20ba67a7a6f5178bf47f3().Url = New System.Uri(offerUrl)
                    mainForm.__nefa94f63486d4ed30b03bb43().dfp(offerUrl)
                    mainForm.__nefa94f63486d4ed30b03bb43().__n98b20ba67a7a6f5178bf47f3().Url = New System.Uri(offerUrl)
                    Application.DoEvents()
                End If
                mainForm.Archive().ShowMessageCore(StringTable.bwt(-1894290264), StringTable.bwt(-1894290289) + mainForm.GetPageHost().cma + StringTable.bwt(-1894261122), MessageBar.MessageButtons.OK, -1, -1, True)
            End If
            ' Writes EntryList and SubtopicList when column 5 was raised or the response matched.
            If needsSave = True Then
                SaveEntryLists()
            End If

        Catch ex As Exception

        End Try
    End Sub
    Friend Sub LoadProjectState()

        Try
            ' These two views are rebound first. PageListSource and BookmarkList, below, are both
            ' bound to the load host's GroupListView.
            mainForm.Session2.FavoriteView = New KeyRecord()
            mainForm.Session2.FavoriteView.Buffers.Bind(mainForm.GetLoadHost().FirstList())
            mainForm.Session2.PageListSource = New KeyRecord()
            mainForm.Session2.PageListSource.Buffers.Bind(mainForm.GetLoadHost().GroupListView())


            Dim projectsMissing As Boolean = False
            IsLoading = True

            Try
                mainForm.FindState.ResultTable = New OptionEntry()
                mainForm.FindState.ResultTable.ErrorHandler.SetReportErrors(False)
                mainForm.FindState.ResultTable.FileInfo.Active(True)
                mainForm.FindState.ResultTable.FileInfo.Dirty(True)
                mainForm.FindState.ResultTable.FileInfo.Folder(AppSettings.AppDataFolder)
                mainForm.FindState.ResultTable.FileInfo.AssignPath(StringTable.GetString(-1894261145))
                ' FindState.ResultTable is read only when its file exists; otherwise it starts
                ' empty but marked dirty.
                If mainForm.FindState.ResultTable.FileInfo.TableExists = True Then
                    mainForm.FindState.ResultTable.CompactFile()
                End If
            Catch ex As Exception

            End Try

            Try
                mainForm.Session2.ProjectList = New MailAccountSettings()
                mainForm.Session2.ProjectList.ErrorHandler.SetReportErrors(False)
                mainForm.Session2.ProjectList.FileInfo.Active(True)
                mainForm.Session2.ProjectList.FileInfo.Folder(AppSettings.AppDataFolder)
                mainForm.Session2.ProjectList.FileInfo.AssignPath(StringTable.GetString(-1894261172))
                ' ProjectList is read from its own file, separate from the state file.
                If mainForm.Session2.ProjectList.FileInfo.TableExists = True Then
                    mainForm.Session2.ProjectList.CompactFile()
                Else
                    projectsMissing = True
                End If
            Catch ex As Exception

            End Try

            Dim stateFile As New ProjectFile()
            stateFile.Schema.SetEnabled(True)
            stateFile.FileInfo.Folder(AppSettings.AppDataFolder)
            stateFile.FileInfo.AssignPath(StringTable.GetString(-1894316815))
            ' New tables for all eight state-file slots are created whether or not the file
            ' exists, so a missing state file leaves them all empty.
            DriveList = New ExcludeSchema()

            RecentList = New UndoActionSchema()
            RecentList.FileInfo.Active(True)
            RecentList.ErrorHandler.SetReportErrors(False)
            FolderList = New DirectoryUpdate()
            FolderList.ErrorHandler.SetReportErrors(False)
            FolderList.FileInfo.AssignPath(True)
            FolderList.FileInfo.Active(True)
            CategoryList = New FileUndoSchema()
            CategoryList.ErrorHandler.SetReportErrors(False)
            CategoryList.FileInfo.Active(True)
            FileList = New FileUndoSchema()
            FileList.FileInfo.Active(True)
            FileList.ErrorHandler.SetReportErrors(False)
            ExtensionList = New MailAccountSettings()
            ExtensionList.ErrorHandler.SetReportErrors(False)
            ExtensionList.FileInfo.Active(True)
            FilterList = New FileAssociation()
            FilterList.ErrorHandler.SetReportErrors(False)
            FilterList.FileInfo.Active(True)
            RecentList.ErrorHandler.SetReportErrors(False)
            FileList.ErrorHandler.SetReportErrors(False)
            FolderList.ErrorHandler.SetReportErrors(False)
            DriveList.ErrorHandler.SetReportErrors(False)

            mainForm.FindState.BackupValues = New OptionEntry()
            mainForm.FindState.BackupValues.ErrorHandler.SetReportErrors(False)

            ' The state file holds eight tables. They must be attached in exactly the order
            ' SaveProjectFile writes them: DriveList, FindState.BackupValues, RecentList, FileList,
            ' FolderList, CategoryList, FilterList, ExtensionList. A change on one side needs the
            ' same change on the other.
            If stateFile.FileInfo.TableExists = True Then
                Dim stateFileName As String = StringTable.GetString(-1894316815)
                Dim treeViewFile As String = AppSettings.AppDataFolder & "\LoadTreeView.xml"
                ' When LoadTreeView.xml is present, a message is shown and a different state file
                ' name is read instead. ResetProjectState deletes LoadTreeView.xml.
                If System.IO.File.Exists(treeViewFile) = True Then
                    MessageDialog.ShowMessage(StringTable.GetString(-1894260826), MessageBoxButtons.OK)
                    stateFileName = StringTable.GetString(-1894260785)
                End If

                stateFile.ErrorHandler.SetReportErrors(False)
                stateFile.FileInfo.AssignPath(True)
                ' AssignPath(True) binds to AssignPath(String) here (the Boolean overload is not in the files) and
                ' names the file "True", so the state file's name is given after it.
                stateFile.FileInfo.AssignPath(stateFileName)
                Dim readFailed As Boolean = False
                Try
                    ' A slot that AttachParent reports as -1 marks the read as failed, but the
                    ' remaining slots are still read. An exception, by contrast, stops at the slot
                    ' where it occurred.
                    If stateFile.AttachParent(mainForm.Session2.DriveList) = -1 Then
                        readFailed = True
                    End If
                    If stateFile.AttachParent(mainForm.FindState.BackupValues) = -1 Then
                        readFailed = True
                    End If
                    If stateFile.AttachParent(mainForm.Session2.RecentList) = -1 Then
                        readFailed = True
                    End If
                    If stateFile.AttachParent(mainForm.Session2.FileList) = -1 Then
                        readFailed = True
                    End If
                    If stateFile.AttachParent(mainForm.Session2.FolderList) = -1 Then
                        readFailed = True
                    End If
                    If stateFile.AttachParent(mainForm.Session2.CategoryList) = -1 Then
                        readFailed = True
                    End If
                    If stateFile.AttachParent(mainForm.Session2.FilterList) = -1 Then
                        readFailed = True
                    End If

                    If stateFile.AttachParent(mainForm.Session2.ExtensionList) = -1 Then
                        readFailed = True
                    End If


                Catch ex As Exception
                    ' The error goes to a modal dialog when mainForm.IsSorted is True and to the
                    ' Archive panel otherwise.
                    If mainForm.IsSorted = True Then
                        MessageDialog.ShowMessage(AppSettings.ResourceText32, MessageBoxButtons.OK)
                    Else
                        mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894260933), AppSettings.ResourceText32, MessageBar.MessageButtons.OK, -1, -1, True)
                    End If
                End Try
                If readFailed = True Then
                    If mainForm.IsSorted = True Then
                        MessageDialog.ShowMessage(AppSettings.ResourceText32, MessageBoxButtons.OK)
                    Else
                        mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894260933), AppSettings.ResourceText32, MessageBar.MessageButtons.OK, -1, -1, True)
                    End If
                End If

                stateFile.CloseFile()
            End If


            ' The choice list starts with one fixed entry at index 0, which is why RefreshItemView
            ' treats SelectedIndex 0 as no project.
            mainForm.DepthLimit().ts_Dir_Project().Items.Clear()
            mainForm.DepthLimit().ts_Dir_Project().Items.Add(StringTable.GetString(-1894260964))
            For projectIndex As Integer = 0 To mainForm.Session2.ProjectList.GetCursor - 1
                mainForm.Session2.ProjectList.SelectRecord(projectIndex)
                mainForm.DepthLimit().ts_Dir_Project().Items.Add(mainForm.Session2.ProjectList.GetValue(0))
            Next
            mainForm.FindState.RestoreSavedState()
            PendingTasks = New UrlSchema()
            DoneTasks = New UrlSchema()
            TaskQueue = New UrlSchema()
            LogEntries = New FileUndoSchema()
            LogEntries.ErrorHandler.SetReportErrors(False)
            ScheduleEntries = New MailSchema()
            ScheduleEntries.ErrorHandler.SetReportErrors(False)
            ScheduleEntries.FileInfo.Active(True)

            ' The item and entry views are rebound and emptied, and their list columns resized,
            ' before any items are read.
            ItemView = New KeyIndex()
            ItemView.Buffers.Bind(mainForm.ResumeBox().lvw_bookmarks())
            ItemView.Buffers.ReloadRows()
            mainForm.ResumeBox().ResizeListColumns(Nothing, Nothing)
            EntryView = New KeyIndex()
            EntryView.Buffers.Bind(mainForm.RedirectBox().lvw_bookmarks())
            EntryView.Buffers.ReloadRows()
            mainForm.RedirectBox().ResizeListColumns(Nothing, Nothing)

            ArchiveList = New ArticleTable()
            ArchiveList.ErrorHandler.SetReportErrors(False)
            ConfigStore = New FeedItemSchema()
            Dim needsSave As Boolean = False
            ItemList = New FeedEntry()
            ItemList.ErrorHandler.SetReportErrors(False)
            ItemList.FileInfo.Active(True)
            ItemList.FileInfo.Folder(AppSettings.AppDataFolder)
            ItemList.FileInfo.AssignPath(StringTable.GetString(-1894260983))
            If ItemList.FileInfo.TableExists = True Then
                ItemList.CompactFile()
            Else
                ' When the item file is missing, rows from the older tree file, the one
                ' ClearProject deletes, are copied into ItemList and needsSave is set.
                Dim legacyFeeds As New NewsFeedRecord()
                legacyFeeds.FileInfo.Active(True)
                legacyFeeds.FileInfo.Folder(AppSettings.AppDataFolder)
                legacyFeeds.FileInfo.AssignPath(StringTable.GetString(-1894261662))
                If legacyFeeds.FileInfo.TableExists = True Then
                    legacyFeeds.CompactFile()
                    Dim legacyIndex As Integer
                    For legacyIndex = 0 To legacyFeeds.GetCursor - 1
                        legacyFeeds.SelectRecord(legacyIndex)
                        ItemList.Counters.AppendRowFromCurrent()
                        ItemList.Counters.CopyMatchingColumns(legacyFeeds)
                        needsSave = True
                    Next
                End If
            End If
            PageList = New ArticleSchema()
            PageList.ErrorHandler.SetReportErrors(False)
            PageList.FileInfo.Active(True)
            PageList.FileInfo.Folder(AppSettings.AppDataFolder)
            PageList.FileInfo.AssignPath(StringTable.GetString(-1894260872))
            If PageList.FileInfo.TableExists = True Then
                PageList.CompactFile()
            End If
            Dim highestPageId As Integer = 0
            Dim index As Integer
            ' ItemCounter becomes the highest page id: pages 3, 9 and 5 give 9, so the next
            ' imported page gets 10. An empty or non-numeric id throws, and the load then ends in
            ' the Catch.
            For index = 0 To PageList.GetCursor - 1
                PageList.SelectRecord(index)
                If CInt(PageList.GetValue(0)) > highestPageId Then highestPageId = CInt(PageList.GetValue(0))
            Next
            mainForm.BookmarkStore.ItemCounter = highestPageId
            PageList.Sorter.Reset()
            PageList.Sorter.AddColumn(0, 10)
            PageList.Sorter.ExportColumns()
            PageList.Sorter.ApplyOrKeepOrder()
            BookmarkList = New GroupDateSchema()
            BookmarkList.ErrorHandler.SetReportErrors(False)
            BookmarkList.FileInfo.Active(True)
            BookmarkList.Buffers.Bind(mainForm.GetLoadHost().GroupListView())
            BookmarkList.FileInfo.Folder(AppSettings.AppDataFolder)
            BookmarkList.FileInfo.AssignPath(StringTable.GetString(-1894260888))
            If BookmarkList.FileInfo.TableExists = True Then
                BookmarkList.CompactFile()
            End If
            SessionList = New GroupSchema()
            SessionList.ErrorHandler.SetReportErrors(False)
            SessionList.FileInfo.Active(True)
            SessionList.FileInfo.Folder(AppSettings.AppDataFolder)
            SessionList.FileInfo.AssignPath(StringTable.GetString(-1894260901))
            If SessionList.FileInfo.TableExists = True Then
                SessionList.CompactFile()
            End If

            CollectionView = New KeyRecord()
            CollectionView.Buffers.Bind(mainForm.GetSettingsModel().ScoopDetailList)

            EntryList = New FeedEntry()
            EntryList.ErrorHandler.SetReportErrors(False)
            EntryList.FileInfo.Active(True)
            EntryList.FileInfo.Folder(AppSettings.AppDataFolder)
            EntryList.FileInfo.AssignPath(StringTable.GetString(-1894260918))
            If EntryList.FileInfo.TableExists = True Then
                EntryList.CompactFile()
            End If

            RecentView = New KeyRecord()
            RecentView.Buffers.Bind(mainForm.GetLoadHost().ThirdList())

            ArchivePages = New ArticleSchema()

            ' Items with no topic get "All Topics", and items in Alert check mode have column 11
            ' cleared.
            For index = 0 To ItemList.GetCursor - 1
                ItemList.SelectRecord(index)
                If ItemList.GetValue(9) = String.Empty Then ItemList.SetValue(9, "All Topics")
                If ItemList.GetValue(3) = AppSettings.CheckMode.Alert.ToString Then ItemList.SetValue(11, String.Empty)
            Next
            TopicList = New TopicSubscription()
            TopicList.ErrorHandler.SetReportErrors(False)
            TopicList.FileInfo.Active(True)
            TopicList.FileInfo.Folder(AppSettings.AppDataFolder)
            TopicList.FileInfo.AssignPath(StringTable.GetString(-1894262604))
            If TopicList.FileInfo.TableExists = True Then
                TopicList.CompactFile()
            End If

            SubtopicList = New TopicSubscription()
            SubtopicList.ErrorHandler.SetReportErrors(False)
            SubtopicList.FileInfo.Active(True)
            SubtopicList.FileInfo.Folder(AppSettings.AppDataFolder)
            SubtopicList.FileInfo.AssignPath(StringTable.GetString(-1894262617))
            If SubtopicList.FileInfo.TableExists = True Then
                SubtopicList.CompactFile()
            End If
            ' An empty topic list gets one default topic named by a StringTable entry, with id 1
            ' from NextTopicId on the empty table. The subtopic list below is handled the same
            ' way.
            If TopicList.GetCursor = 0 Then
                TopicList.Counters.AppendRowFromCurrent()
                TopicList.SetValue(0, mainForm.Session2.NextTopicId(TopicList))
                TopicList.SetValue(1, StringTable.GetString(-1894262639))
                needsSave = True
            End If
            If SubtopicList.GetCursor = 0 Then
                SubtopicList.Counters.AppendRowFromCurrent()
                SubtopicList.SetValue(0, mainForm.Session2.NextTopicId(SubtopicList))
                SubtopicList.SetValue(1, StringTable.GetString(-1894262639))
                needsSave = True
            End If

            ' Every topic whose name equals that default name gets "None" in column 3.
            For index = 0 To TopicList.GetCursor - 1
                TopicList.SelectRecord(index)
                If TopicList.GetValue(1) = StringTable.GetString(-1894262639) Then
                    TopicList.SetValue(3, "None")
                End If
            Next

            For index = 0 To SubtopicList.GetCursor - 1
                SubtopicList.SelectRecord(index)
                If SubtopicList.GetValue(1) = StringTable.GetString(-1894262639) Then
                    SubtopicList.SetValue(3, "None")
                End If
            Next

            ' Three passes give each subtopic one entry for each of three column 13 markers. A
            ' subtopic lacking all three gets three new entries, so two such subtopics add six.
            ' These additions do not set needsSave.
            For index = 0 To SubtopicList.GetCursor - 1
                SubtopicList.SelectRecord(index)
                Dim entryFound As Boolean = False
                Dim entryIndex As Integer
                For entryIndex = 0 To EntryList.GetCursor - 1
                    EntryList.SelectRecord(entryIndex)
                    If EntryList.GetValue(13) = StringTable.GetString(-1894297346) And EntryList.GetValue(9) = SubtopicList.GetValue(0) Then
                        entryFound = True
                        Exit For
                    End If
                Next
                If entryFound = False Then
                    mainForm.Session2.EntryList.Counters.AppendRowFromCurrent()
                    ' A marker entry gets its name in column 2, a new id, its subtopic's id in
                    ' column 9, "None" in column 11 and its marker in column 13.
                    mainForm.Session2.EntryList.SetValue(2, StringTable.GetString(-1894289804))
                    mainForm.Session2.EntryList.SetValue(0, mainForm.Session2.NextItemId(mainForm.Session2.EntryList))
                    mainForm.Session2.EntryList.SetValue(9, SubtopicList.GetValue(0))
                    mainForm.Session2.EntryList.SetValue(11, "None")
                    mainForm.Session2.EntryList.SetValue(13, StringTable.GetString(-1894297346))

                End If
            Next

            For index = 0 To SubtopicList.GetCursor - 1
                SubtopicList.SelectRecord(index)
                Dim entryFound As Boolean = False
                Dim entryIndex As Integer
                For entryIndex = 0 To EntryList.GetCursor - 1
                    EntryList.SelectRecord(entryIndex)
                    If EntryList.GetValue(13) = StringTable.GetString(-1894297354) And EntryList.GetValue(9) = SubtopicList.GetValue(0) Then
                        entryFound = True
                        Exit For
                    End If
                Next
                If entryFound = False Then
                    mainForm.Session2.EntryList.Counters.AppendRowFromCurrent()
                    mainForm.Session2.EntryList.SetValue(2, StringTable.GetString(-1894289817))
                    mainForm.Session2.EntryList.SetValue(0, mainForm.Session2.NextItemId(mainForm.Session2.EntryList))
                    mainForm.Session2.EntryList.SetValue(9, SubtopicList.GetValue(0))
                    mainForm.Session2.EntryList.SetValue(11, "None")
                    mainForm.Session2.EntryList.SetValue(13, StringTable.GetString(-1894297354))
                End If
            Next
            For index = 0 To SubtopicList.GetCursor - 1
                SubtopicList.SelectRecord(index)
                Dim entryFound As Boolean = False
                Dim entryIndex As Integer
                For entryIndex = 0 To EntryList.GetCursor - 1
                    EntryList.SelectRecord(entryIndex)
                    If EntryList.GetValue(13) = StringTable.GetString(-1894289836) And EntryList.GetValue(9) = SubtopicList.GetValue(0) Then
                        entryFound = True
                        Exit For
                    End If
                Next
                If entryFound = False Then
                    mainForm.Session2.EntryList.Counters.AppendRowFromCurrent()
                    mainForm.Session2.EntryList.SetValue(2, StringTable.GetString(-1894289844))
                    mainForm.Session2.EntryList.SetValue(0, mainForm.Session2.NextItemId(mainForm.Session2.EntryList))
                    mainForm.Session2.EntryList.SetValue(9, SubtopicList.GetValue(0))
                    mainForm.Session2.EntryList.SetValue(11, "None")
                    mainForm.Session2.EntryList.SetValue(13, StringTable.GetString(-1894289836))
                End If
            Next
            TopicList.Sorter.Reset()
            TopicList.Sorter.AddColumn(0, 10)
            TopicList.Sorter.ExportColumns()
            TopicList.Sorter.ApplyOrKeepOrder()
            ' Column 12 becomes "All Topics" for ordinary entries, those with an empty column 13,
            ' and empty for marker entries.
            For index = 0 To mainForm.Session2.EntryList.GetCursor - 1
                mainForm.Session2.EntryList.SelectRecord(index)
                If mainForm.Session2.EntryList.GetValue(13) = String.Empty Then
                    mainForm.Session2.EntryList.SetValue(12, "All Topics")
                Else
                    mainForm.Session2.EntryList.SetValue(12, String.Empty)
                End If
            Next
            SubtopicList.Sorter.Reset()
            SubtopicList.Sorter.AddColumn(0, 10)
            SubtopicList.Sorter.ExportColumns()
            SubtopicList.Sorter.ApplyOrKeepOrder()

            For index = 0 To ItemList.GetCursor - 1
                ItemList.SelectRecord(index)
                ' An item whose column 9 is "All Topics" or empty, and which TopicList cannot find
                ' by that value, gets the AllTopics enum name instead.
                If ItemList.GetValue(9) = "All Topics" Or ItemList.GetValue(9) = String.Empty Then
                    If TopicList.Cursors.Find(ItemList.GetValue(9)) = False Then
                        ItemList.SetValue(9, AppSettings.TopicFilter.AllTopics.ToString)
                        needsSave = True
                    End If
                End If
                ' An item with no check mode gets the Manual mode name.
                If ItemList.GetValue(3) = String.Empty Then
                    ItemList.SetValue(3, AppSettings.CheckMode.Manual.ToString)
                    needsSave = True
                End If
            Next


            ' Both snapshots start as full copies; the filter methods refill them later.
            ItemSnapshot = New FeedEntry()
            For index = 0 To ItemList.GetCursor - 1
                ItemList.SelectRecord(index)
                ItemSnapshot.Counters.AppendRowFromCurrent()
                ItemSnapshot.Counters.CopyMatchingColumns(ItemList)
            Next

            EntrySnapshot = New FeedEntry()
            For index = 0 To EntryList.GetCursor - 1
                EntryList.SelectRecord(index)
                EntrySnapshot.Counters.AppendRowFromCurrent()
                EntrySnapshot.Counters.CopyMatchingColumns(EntryList)
            Next

            ActiveList = New ArticleTable()
            ActiveList.ErrorHandler.SetReportErrors(False)

            ActiveList.FileInfo.Active(True)
            ActiveList.FileInfo.Folder(AppSettings.AppDataFolder)
            ActiveList.FileInfo.AssignPath(StringTable.GetString(-1894262654))
            If ActiveList.FileInfo.TableExists = True Then
                ActiveList.CompactFile()
            End If

            ' needsSave causes ActiveList and BackupList to be written here. Writing BackupList
            ' also writes EntryList and SubtopicList through SaveEntryLists.
            If needsSave = True Then
                SaveActiveList()
            End If

            BackupList = New ArticleTable()
            BackupList.ErrorHandler.SetReportErrors(False)
            BackupList.FileInfo.Active(True)
            BackupList.FileInfo.Folder(AppSettings.AppDataFolder)
            BackupList.FileInfo.AssignPath(StringTable.GetString(-1894262548))
            If BackupList.FileInfo.TableExists = True Then
                BackupList.CompactFile()
            End If
            If needsSave = True Then
                SaveBackupList()
            End If

            ItemList.Sorter.Reset()
            ItemList.Sorter.AddColumn(0, 20)
            ItemList.Sorter.ExportColumns()
            ItemList.Sorter.ApplyOrKeepOrder()
            EntryList.Sorter.Reset()
            EntryList.Sorter.AddColumn(0, 20)
            EntryList.Sorter.ExportColumns()
            EntryList.Sorter.ApplyOrKeepOrder()
            ' The topic views are built only after items and entries have their final ids and
            ' column 9 and 12 values.
            LoadAllViews()
            Dim scheduleFile As New ProjectFile()
            scheduleFile.FileInfo.Folder(AppSettings.AppDataFolder)
            scheduleFile.FileInfo.AssignPath(StringTable.GetString(-1894262567))
            If scheduleFile.FileInfo.TableExists = True Then
                Dim scheduleFailed As Boolean = False
                Try
                    ' ScheduleEntries was created empty above. It is filled here only when the
                    ' schedule file exists, and a failed read shows the same kind of message as
                    ' the state file.
                    If scheduleFile.AttachParent(mainForm.Session2.ScheduleEntries) = -1 Then
                        scheduleFailed = True
                    End If
                Catch ex As Exception
                    If mainForm.IsSorted = True Then
                        MessageDialog.ShowMessage(AppSettings.ResourceText32, MessageBoxButtons.OK)
                    Else
                        mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894262583), AppSettings.ResourceText32, MessageBar.MessageButtons.OK, -1, -1, True)
                    End If
                End Try
                If scheduleFailed = True Then
                    If mainForm.IsSorted = True Then
                        MessageDialog.ShowMessage(AppSettings.ResourceText32, MessageBoxButtons.OK)
                    Else
                        mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894262583), AppSettings.ResourceText32, MessageBar.MessageButtons.OK, -1, -1, True)
                    End If
                End If
                scheduleFile.CloseFile()
            End If


            Dim recentArticles As New ArticleTable()
            ' Runs once per day per process: the first load compares the 1801 start value, later
            ' loads compare the day of the last trim, each against today's date.
            If LastCleanupDate <> Now.ToShortDateString Then
                ' ActiveList keeps only the rows CollectRecentArticles copies into recentArticles.
                ' RemoveDeletedRows is then run on the replaced records before the list is
                ' written.
                CollectRecentArticles(recentArticles, ActiveList, ItemList)
                ActiveList.Records = recentArticles.Records
                ActiveList.Counters.RemoveDeletedRows()
                recentArticles.CloseFile()
                recentArticles = Nothing
                SaveActiveList()
                LastCleanupDate = Now.ToShortDateString
            End If
            If LastRefreshDate <> Now.ToShortDateString Then
                ' The regroup step runs on the same once-per-day rule, tracked by LastRefreshDate.
                RegroupByDate()
                SaveBackupList()
                LastRefreshDate = Now.ToShortDateString
            End If
            ActiveList.Sorter.Reset()
            ActiveList.Sorter.AddColumn(0, 10)
            ActiveList.Sorter.ExportColumns()
            ActiveList.Sorter.ApplyOrKeepOrder()
            Dim sortFailed As Boolean = False
            ' An exception from the BackupList sort is caught here, so loading can go on to the
            ' account and program lists.
            Try
                BackupList.Sorter.Reset()
                BackupList.Sorter.AddColumn(0, 10)
                BackupList.Sorter.ExportColumns()
                BackupList.Sorter.BuildFromWidths()
            Catch ex As Exception
                sortFailed = True
            End Try
            ' If BackupList cannot be sorted, a message is shown, ResetRows(False) is called on it, and
            ' loading goes on.
            If sortFailed = True Then
                MessageDialog.ShowMessage(StringTable.GetString(-1894262775), MessageBoxButtons.OK)
                BackupList.Counters.ResetRows(False)
            End If

            ' With no mail accounts, the ThreadPool panel is shown in front. Otherwise the
            ' accounts fill the AccountsList view and its first row is selected, which exists
            ' because GetCursor is above 0.
            If mainForm.Session2.ProjectList.GetCursor = 0 Then
                mainForm.ThreadPool().Caption = StringTable.GetString(-1894262351)
                mainForm.ThreadPool().BringToFront()
                mainForm.ThreadPool().Visible = True
            Else
                mainForm.ThreadPool().Visible = False
                mainForm.Session2.ProjectList.Buffers.Bind(mainForm.DomainFilter().AccountsList)
                mainForm.Session2.ProjectList.Buffers.ReloadRows()
                mainForm.Session2.ProjectList.Buffers.GetListView.Items(0).Selected = True
            End If

            ' Fewer than four program rows, whether one or three, are all dropped and replaced by
            ' the same four default rows.
            If mainForm.Session2.FilterList.GetCursor < 4 Then
                mainForm.Session2.FilterList.Counters.ResetRows(False)
                mainForm.Session2.FilterList.Counters.AppendRowFromCurrent()
                mainForm.Session2.FilterList.SetValue(1, StringTable.GetString(-1894262374))
                mainForm.Session2.FilterList.SetValue(5, "None")
                mainForm.Session2.FilterList.SetValue(4, "None")
                Dim extraValue, resultValue As String
                extraValue = String.Empty
                ' ReadDefaultProgram returns the value for column 3 and fills extraValue, which
                ' goes into column 2.
                resultValue = mainForm.ViewState.ReadDefaultProgram(StringTable.GetString(-1894262374), extraValue)
                mainForm.Session2.FilterList.SetValue(3, resultValue)
                mainForm.Session2.FilterList.SetValue(2, extraValue)

                mainForm.Session2.FilterList.Counters.AppendRowFromCurrent()
                mainForm.Session2.FilterList.SetValue(1, StringTable.GetString(-1894262388))
                mainForm.Session2.FilterList.SetValue(5, "None")
                mainForm.Session2.FilterList.SetValue(4, "None")
                extraValue = String.Empty
                resultValue = mainForm.ViewState.ReadDefaultProgram(StringTable.GetString(-1894262388), extraValue)
                ' The second and third defaults fall back to the fourth default's program when
                ' their own lookup returns empty.
                If resultValue = String.Empty Then resultValue = mainForm.ViewState.ReadDefaultProgram(StringTable.GetString(-1894305215), extraValue)

                mainForm.Session2.FilterList.SetValue(3, resultValue)
                mainForm.Session2.FilterList.SetValue(2, extraValue)

                mainForm.Session2.FilterList.Counters.AppendRowFromCurrent()
                mainForm.Session2.FilterList.SetValue(1, StringTable.GetString(-1894262394))
                mainForm.Session2.FilterList.SetValue(5, "None")
                mainForm.Session2.FilterList.SetValue(4, "None")
                extraValue = String.Empty
                resultValue = mainForm.ViewState.ReadDefaultProgram(StringTable.GetString(-1894262394), extraValue)
                If resultValue = String.Empty Then resultValue = mainForm.ViewState.ReadDefaultProgram(StringTable.GetString(-1894305215), extraValue)

                mainForm.Session2.FilterList.SetValue(3, resultValue)
                mainForm.Session2.FilterList.SetValue(2, extraValue)

                mainForm.Session2.FilterList.Counters.AppendRowFromCurrent()
                mainForm.Session2.FilterList.SetValue(1, StringTable.GetString(-1894305215))
                mainForm.Session2.FilterList.SetValue(5, "None")
                mainForm.Session2.FilterList.SetValue(4, "None")
                extraValue = String.Empty
                resultValue = mainForm.ViewState.ReadDefaultProgram(StringTable.GetString(-1894305215), extraValue)
                mainForm.Session2.FilterList.SetValue(3, resultValue)
                mainForm.Session2.FilterList.SetValue(2, extraValue)

            End If


            mainForm.Session2.FilterList.Sorter.Reset()
            mainForm.Session2.FilterList.Sorter.AddColumn(1, 10)
            mainForm.Session2.FilterList.Sorter.ExportColumns()
            mainForm.Session2.FilterList.Sorter.ApplyOrKeepOrder()


            mainForm.Session2.FilterList.Buffers.ViewOptions.SetResizing(0, 20)
            mainForm.Session2.FilterList.Buffers.ViewOptions.SetResizing(1, 70)
            mainForm.Session2.FilterList.Buffers.ViewOptions.SetResizing(2, 180)
            mainForm.Session2.FilterList.Buffers.ViewOptions.SetResizing(3, 800)

            mainForm.Session2.FilterList.Buffers.Bind(mainForm.LogWriter().ProgramList())
            mainForm.Session2.FilterList.Buffers.ReloadRows()

            ' Item 0 exists because FilterList has at least four rows by this point.
            mainForm.LogWriter().ProgramList().Items(0).Selected = True


            ' A program row is checked exactly when its sub-item 5 has text.
            For index = 0 To mainForm.LogWriter().ProgramList().Items.Count - 1
                If mainForm.LogWriter().ProgramList().Items(index).SubItems(5).Text <> String.Empty Then
                    mainForm.LogWriter().ProgramList().Items(index).Checked = True
                Else
                    mainForm.LogWriter().ProgramList().Items(index).Checked = False
                End If
            Next

            LogList = New UndoActionSchema()

            FolderList.Sorter.Reset()
            FolderList.Sorter.AddColumn(2, AppSettings.ResourceLimit02)
            FolderList.Sorter.ExportColumns()

            FolderList.Sorter.ApplyOrKeepOrder()
            ' DateGroupList must be a new table before RebuildDateGroups fills it.
            mainForm.Session2.DateGroupList = New DirectoryMapping()

            RebuildDateGroups()


            ' MatchList is created just before RefreshItemView, which reads it and appends to it.
            MatchList = New ItemColumnSchema()
            MatchList.Buffers.Bind(mainForm.ThreadCounter().EmailListView())

            MatchList.Schema.SetColumnFlags(1, Table.FieldType.DateTime)
            RefreshItemView(True)
            mainForm.Grabber().ResultListView().Columns.Item(0).Text = StringTable.GetString(-1894268440)
            mainForm.Navigator().ResultListView().Columns.Item(0).Text = StringTable.GetString(-1894268440)

            ' PendingCount is one past the last RecentList row's column 1 after the sort: a last
            ' value of 41 gives 42. An empty last value is first filled with the current
            ' PendingCount.
            If RecentList.GetCursor > 0 Then

                RecentList.Sorter.Reset()
                RecentList.Sorter.AddColumn(1, AppSettings.ResourceLimit06)
                RecentList.Sorter.AddColumn(2, AppSettings.ResourceLimit06)
                RecentList.Sorter.ApplyOrKeepOrder()

                RecentList.SelectRecord(RecentList.GetCursor() - 1)
                If RecentList.GetValue(1) = String.Empty Then RecentList.SetValue(1, PendingCount.ToString)
                PendingCount = CInt(RecentList.GetValue(1)) + 1
            End If

            LogEntries.Sorter.Reset()
            LogEntries.Sorter.AddColumn(6, AppSettings.ResourceLimit02)
            LogEntries.Sorter.ExportColumns()
            LogEntries.Sorter.ApplyOrKeepOrder()

            LinkHistory = New DirectoryColumnRegistry()
            LinkHistoryAlt = New DirectoryColumnRegistry()

        Catch ex As Exception
        Finally

            IsLoading = False
        End Try
    End Sub
    ''' <summary>
    ''' Returns one more than the largest numeric column 0 value, as a string: ids "3", "7" and ""
    ''' give "8", and an empty table gives "1". The Integer + String sum is a numeric addition in
    ''' VB, not a concatenation.
    ''' </summary>
    Friend Function NextItemId(ByVal table As FeedEntry) As String

        Dim highestId As Integer = 0
        Try

            Dim savedPosition As Integer = table.GetRecordIndex
            Dim index As Integer
            For index = 0 To table.GetCursor - 1
                table.SelectRecord(index)
                If table.GetValue(0) <> String.Empty Then
                    If CInt(table.GetValue(0)) > highestId Then
                        highestId = CInt(table.GetValue(0))
                    End If
                End If
            Next
            ' Putting the saved row back lets callers SetValue on the row they had selected, as
            ' MergeProjectFile does with the row it just appended.
            table.SelectRecord(savedPosition)
        Catch ex As Exception

        End Try

        Return (highestId + (1).ToString)
    End Function
    ''' <summary>
    ''' Uses the same scan and the same numeric-plus-one result as NextItemId, but for topic tables.
    ''' </summary>
    Friend Function NextTopicId(ByVal table As TopicSubscription) As String

        Dim highestId As Integer = 0
        Try
            Dim savedPosition As Integer = table.GetRecordIndex
            Dim index As Integer
            For index = 0 To table.GetCursor - 1
                table.SelectRecord(index)
                If table.GetValue(0) <> String.Empty Then
                    If CInt(table.GetValue(0)) > highestId Then
                        highestId = CInt(table.GetValue(0))
                    End If
                End If
            Next

            table.SelectRecord(savedPosition)
        Catch ex As Exception

        End Try

        Return (highestId + (1).ToString)
    End Function

    ''' <summary>
    ''' For each column 0 key in BackupList, and then in ArchiveList, keeps only the rows whose
    ''' column 4 date is no older than that key's fourth-newest distinct date. The original row
    ''' order is restored afterwards.
    ''' </summary>
    Friend Sub RegroupByDate()
        Dim keepDays As Integer = 4

        Try
            Dim archiveGroups As ArticleTable
            Dim rowCount As Integer
            Dim dateCount As Integer
            Dim currentKey As String
            Dim groupDate As DateTime
            Dim backupGroups As ArticleTable

            Dim backupIndex, scanIndex, archiveNumber As Integer
            Dim keepRow As Boolean
            Dim archiveIndex As Integer
            Dim archiveScan As Integer
            Dim keepArchiveRow As Boolean
            ' A message is shown and three panels are disabled while the trim runs; the Finally
            ' re-enables them.
            mainForm.Archive().ShowMessageNonBlocking(StringTable.GetString(-1894262277), StringTable.GetString(-1894262312) & AppSettings.ConfigFileName & StringTable.GetString(-1894262333), MessageBar.MessageButtons.OK, -1, -1)
            mainForm.web_WebBrowser_Alert().Enabled = False
            mainForm.CertificateList().Enabled = False
            mainForm.RedirectBox().Enabled = False
            If mainForm.Session2.BackupList IsNot Nothing Then
                ' Column 5 records each row's position so that the later sort on column 5 puts the
                ' kept rows back in their original order.
                For backupIndex = 0 To mainForm.Session2.BackupList.GetCursor - 1
                    mainForm.Session2.BackupList.SelectRecord(backupIndex)
                    mainForm.Session2.BackupList.SetValue(5, backupIndex.ToString)

                Next
                ' Sorting on key, then date, puts each key's newest rows last, where the backward
                ' walk starts.
                mainForm.Session2.BackupList.Sorter.Reset()
                mainForm.Session2.BackupList.Sorter.AddColumn(0, 10)
                mainForm.Session2.BackupList.Sorter.AddColumn(4, 20)
                mainForm.Session2.BackupList.Sorter.BuildFromWidths()
                backupGroups = New ArticleTable()

                rowCount = 0
                currentKey = String.Empty
                dateCount = 0
                groupDate = Now
                For backupIndex = mainForm.Session2.BackupList.GetCursor - 1 To 0 Step -1
                    mainForm.Session2.BackupList.SelectRecord(backupIndex)
                    If currentKey <> mainForm.Session2.BackupList.GetValue(0) Then

                        currentKey = mainForm.Session2.BackupList.GetValue(0)
                        groupDate = CDate("1/1/1801")
                        dateCount = 0
                        ' Walks back from the key's newest row, counting distinct days, and stops
                        ' at the fourth. For example, a key with days 5, 4, 3, 2, 1, 1 (newest
                        ' first) ends with groupDate on day 2, and its day-1 rows are dropped.
                        For scanIndex = backupIndex To 0 Step -1
                            mainForm.Session2.BackupList.SelectRecord(scanIndex)
                            If mainForm.Session2.BackupList.GetValue(0) <> currentKey Then Exit For
                            If mainForm.Session2.BackupList.GetValue(4) <> String.Empty Then
                                If CDate(mainForm.Session2.BackupList.GetValue(4)).Date <> (groupDate.Date) Then
                                    groupDate = CDate(mainForm.Session2.BackupList.GetValue(4))
                                    dateCount += 1
                                    If dateCount = keepDays Then
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        ' Raising the index makes the loop visit the key's newest row again, now
                        ' in the Else branch, so it is kept or dropped like the other rows. A key
                        ' whose rows have no dates leaves groupDate at 1801, and none of its rows
                        ' is copied.
                        If groupDate <> CDate("1/1/1801") Then backupIndex += 1
                        rowCount = 0

                    Else
                        rowCount += 1
                        If groupDate <> CDate("1/1/1801") Then
                            keepRow = True
                            If CDate(mainForm.Session2.BackupList.GetValue(4)).Date < (groupDate.Date) Then
                                keepRow = False
                            End If
                            ' rowCount counts from the key's newest row backward, so at most 5999
                            ' rows per key are kept.
                            If keepRow = True And rowCount < 6000 Then
                                backupGroups.Counters.AppendRowFromCurrent()
                                backupGroups.Counters.CopyMatchingColumns(mainForm.Session2.BackupList)
                            End If
                        End If
                    End If
                Next

                ' The trimmed copy's records replace BackupList's records. The copy is then closed
                ' and a garbage collection is forced.
                mainForm.Session2.BackupList.Records.Clear()
                mainForm.Session2.BackupList.Records = Nothing
                mainForm.Session2.BackupList.Records = backupGroups.Records
                mainForm.Session2.BackupList.Counters.RemoveDeletedRows()
                backupGroups.CloseFile()
                backupGroups = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
                mainForm.Session2.BackupList.Sorter.Reset()
                mainForm.Session2.BackupList.Sorter.AddColumn(5, 10)
                mainForm.Session2.BackupList.Sorter.ExportColumns()
                mainForm.Session2.BackupList.Sorter.BuildFromWidths()


                For archiveNumber = 0 To mainForm.Session2.ArchiveList.GetCursor - 1
                    mainForm.Session2.ArchiveList.SelectRecord(archiveNumber)
                    mainForm.Session2.ArchiveList.SetValue(5, archiveNumber.ToString)
                Next
                mainForm.Session2.BackupList.Sorter.Reset()
                mainForm.Session2.BackupList.Sorter.AddColumn(0, 10)
                mainForm.Session2.BackupList.Sorter.ExportColumns()
                mainForm.Session2.BackupList.Sorter.BuildFromWidths()
                mainForm.Session2.ArchiveList.Sorter.Reset()
                mainForm.Session2.ArchiveList.Sorter.AddColumn(0, 10)
                mainForm.Session2.ArchiveList.Sorter.AddColumn(4, 20)
                mainForm.Session2.ArchiveList.Sorter.BuildFromWidths()
                archiveGroups = New ArticleTable()

                currentKey = String.Empty
                rowCount = 0
                ' Same walk as for BackupList, without the row cap.
                For archiveIndex = mainForm.Session2.ArchiveList.GetCursor - 1 To 0 Step -1
                    mainForm.Session2.ArchiveList.SelectRecord(archiveIndex)
                    If currentKey <> mainForm.Session2.ArchiveList.GetValue(0) Then

                        currentKey = mainForm.Session2.ArchiveList.GetValue(0)
                        groupDate = CDate("1/1/1801")
                        dateCount = 0
                        For archiveScan = archiveIndex To 0 Step -1
                            mainForm.Session2.ArchiveList.SelectRecord(archiveScan)
                            If mainForm.Session2.ArchiveList.GetValue(0) <> currentKey Then Exit For
                            If mainForm.Session2.ArchiveList.GetValue(4) <> String.Empty Then
                                If CDate(mainForm.Session2.ArchiveList.GetValue(4)).Date <> (groupDate.Date) Then
                                    groupDate = CDate(mainForm.Session2.ArchiveList.GetValue(4))
                                    dateCount += 1
                                    If dateCount = keepDays Then
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        If groupDate <> CDate("1/1/1801") Then archiveIndex += 1

                    Else
                        If groupDate <> CDate("1/1/1801") Then
                            keepArchiveRow = True
                            If CDate(mainForm.Session2.ArchiveList.GetValue(4)).Date < (groupDate.Date) Then
                                keepArchiveRow = False
                            End If
                            If keepArchiveRow = True Then
                                archiveGroups.Counters.AppendRowFromCurrent()
                                archiveGroups.Counters.CopyMatchingColumns(mainForm.Session2.ArchiveList)
                            End If
                        End If
                    End If
                Next

                mainForm.Session2.ArchiveList.Records.Clear()
                mainForm.Session2.ArchiveList.Records = Nothing
                mainForm.Session2.ArchiveList.Records = archiveGroups.Records
                mainForm.Session2.ArchiveList.Counters.RemoveDeletedRows()
                archiveGroups.CloseFile()
                archiveGroups = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
                mainForm.Session2.ArchiveList.Sorter.Reset()
                mainForm.Session2.ArchiveList.Sorter.AddColumn(5, 10)
                mainForm.Session2.ArchiveList.Sorter.ExportColumns()
                mainForm.Session2.ArchiveList.Sorter.BuildFromWidths()
                ' If an entry is selected in RedirectBox, its item list is rebuilt from the
                ' trimmed data.
                If mainForm.RedirectBox().lvw_bookmarks().SelectedItems.Count > 0 Then
                    mainForm.Session2.EntryList.Cursors.Find(mainForm.RedirectBox().lvw_bookmarks().SelectedItems(0).Text)
                    mainForm.BookmarkStore.RebuildItemList(mainForm.Session2.EntryList.GetValue(0), False)
                End If

                mainForm.Session2.SaveBackupList()
                mainForm.Session2.LastRefreshDate = Now.ToShortDateString
                Dim entryIndex As Integer
                ' Every entry, marker entries included, ends with "All Topics" in column 12.
                For entryIndex = 0 To mainForm.Session2.EntryList.GetCursor - 1
                    mainForm.Session2.EntryList.SelectRecord(entryIndex)
                    mainForm.Session2.EntryList.SetValue(12, "All Topics")
                Next
            End If

        Catch ex As Exception
        Finally
            mainForm.web_WebBrowser_Alert().Enabled = True
            mainForm.CertificateList().Enabled = True
            mainForm.RedirectBox().Enabled = True
            mainForm.Archive().SendToBack()

        End Try

    End Sub

    ''' <summary>
    ''' Copies into target the source articles that belong to a known item and are still recent
    ''' relative to that item's last check. For example, an article whose column 4 time is 47 hours
    ''' before the check is kept, and one 49 hours before is dropped unless the column 3 rule
    ''' applies.
    ''' </summary>
    Private Sub CollectRecentArticles(ByVal target As ArticleTable, ByVal source As ArticleTable, ByVal items As FeedEntry)
        Try
            For index As Integer = 0 To source.GetCursor - 1
                source.SelectRecord(index)
                Dim isRecent As Boolean
                Dim lastChecked As DateTime
                isRecent = False
                ' The fallback check time comes from a StringTable value and is used when the
                ' item's column 6 is empty.
                lastChecked = CDate(StringTable.GetString(-1894262520))

                ' Articles whose column 0 is not found among the items are never copied.
                If items.Cursors.Find(source.GetValue(0)) = True Then
                    If items.GetValue(6) <> String.Empty Then lastChecked = CDate(items.GetValue(6))

                    If source.GetValue(4) = String.Empty Then
                        isRecent = False
                    Else
                        ' The column 4 rule: an article is recent when its date plus two days is
                        ' later than the last check.
                        If CDate(source.GetValue(4)).AddDays(2) > lastChecked Then
                            isRecent = True
                        End If
                    End If

                    ' The column 3 rule applies only when column 2 is empty: the column 3 date
                    ' plus three days must be later than the last check.
                    If source.GetValue(2) = String.Empty And source.GetValue(3) <> String.Empty Then
                        If CDate(source.GetValue(3)).AddDays(3) > lastChecked Then isRecent = True
                    End If
                    If isRecent = True Then
                        target.Counters.AppendRowFromCurrent()
                        target.Counters.CopyMatchingColumns(source)
                    End If
                End If

            Next

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Appends to MatchList the ScheduleEntries rows that pass the project and column filters and
    ''' whose column 9 key is not already in MatchList. WebCache.IsLoading and ThreadCounter.SuppressEvents are True
    ''' during the rebuild and reset in Finally, even when it fails.
    ''' </summary>
    Public Sub RefreshItemView(ByVal restoreSelection As Boolean)


        Try
            mainForm.WebCache.IsLoading = True
            mainForm.ThreadCounter().SuppressEvents = True
            ' ScheduleEntries is sorted on column 4 for the pass, so mail is added in that order.
            ScheduleEntries.Sorter.Reset()
            ScheduleEntries.Sorter.AddColumn(4, 40)
            ScheduleEntries.Sorter.ExportColumns()
            ScheduleEntries.Sorter.BuildFromWidths()
            MatchList.Sorter.Reset()
            MatchList.Sorter.AddColumn(2, 20)
            MatchList.Sorter.ExportColumns()
            MatchList.Sorter.BuildFromWidths()
            Dim wasEmpty As Boolean = False
            ' The parallel state lists ItemStates, ItemHistoryStates and SelectedIndexTexts are replaced only when MatchList is empty.
            ' Otherwise they are extended, one entry per appended row.
            If MatchList.GetCursor = 0 Then
                wasEmpty = True
                mainForm.ThreadCounter().ItemStates = New ArrayList
                mainForm.ThreadCounter().ItemHistoryStates = New ArrayList
                mainForm.ThreadCounter().SelectedIndexTexts = New Hashtable
            End If

            ' knownKeys holds the column 4 keys already in MatchList, sorted so Find can test each
            ' new row. It is built before the loop, so two ScheduleEntries rows with the same
            ' column 9 key are both added in one pass.
            Dim knownKeys As New ItemColumnSchema()
            Dim index As Integer
            For index = 0 To MatchList.GetCursor - 1
                MatchList.SelectRecord(index)
                knownKeys.Counters.AppendRowFromCurrent()
                knownKeys.SetValue(4, MatchList.GetValue(4))
            Next
            knownKeys.Sorter.Reset()
            knownKeys.Sorter.AddColumn(4, 20)
            knownKeys.Sorter.ExportColumns()
            knownKeys.Sorter.BuildFromWidths()
            Dim projectIndex As String = String.Empty
            ' Only a SelectedIndex above 0 names a project. If that name is not in ProjectList,
            ' projectIndex stays empty and no project filter applies.
            If mainForm.DepthLimit().ts_Dir_Project().SelectedIndex > 0 Then
                Dim projectName As String = mainForm.DepthLimit().ts_Dir_Project().Text
                For index = 0 To ProjectList.GetCursor - 1
                    ProjectList.SelectRecord(index)
                    If ProjectList.GetValue(0).ToUpper = projectName.ToUpper Then
                        projectIndex = ProjectList.GetRecordIndex.ToString
                        Exit For
                    End If
                Next
            End If
            For index = 0 To ScheduleEntries.GetCursor - 1
                ScheduleEntries.SelectRecord(index)
                ' With no project chosen, every row starts included; otherwise only rows whose
                ' column 0 equals the project's record index are included. A non-empty column 7
                ' always excludes a row, and the unread filter drops rows with a non-empty column
                ' 8.
                Dim include As Boolean = CBool(IIf(projectIndex = String.Empty, True, False))
                If mainForm.ThreadCounter().UnreadMenuItem().Checked = True Then

                    If ScheduleEntries.GetValue(8) <> String.Empty Then Continue For
                End If
                If include = False And ScheduleEntries.GetValue(0) = projectIndex Then include = True
                If include = True And ScheduleEntries.GetValue(7) <> String.Empty Then include = False
                If include = True Then
                    If knownKeys.Cursors.Find(ScheduleEntries.GetValue(9)) = False Then
                        MatchList.Counters.AppendRowFromCurrent()
                        ' Column 1 of the new row takes the ScheduleEntries column 4 value,
                        ' columns 0 and 2 take the title, and column 4 takes the key. One Initial
                        ' state is added per row to each parallel list.
                        MatchList.SetValue(1, ScheduleEntries.GetValue(4))
                        Dim title As String = ScheduleEntries.GetValue(1)
                        MatchList.SetValue(0, title)
                        MatchList.SetValue(2, title)
                        MatchList.SetValue(4, ScheduleEntries.GetValue(9))
                        MatchList.Buffers.QueueCurrentRow()
                        mainForm.ThreadCounter().ItemStates.Add(AppSettings.ItemState.Initial)
                        mainForm.ThreadCounter().ItemHistoryStates.Add(AppSettings.ItemState.Initial)
                    End If
                End If
            Next
            knownKeys.CloseFile()
            knownKeys = Nothing
            MatchList.Buffers.FlushPendingItems()
            ' ScheduleEntries ends sorted on column 9, its key column, not on column 4 as used for
            ' the pass.
            ScheduleEntries.Sorter.Reset()
            ScheduleEntries.Sorter.AddColumn(9, 20)
            ScheduleEntries.Sorter.ExportColumns()
            ScheduleEntries.Sorter.BuildFromWidths()
            ' The saved selection PendingIndex is restored only when it lies inside the rebuilt list.
            ' Otherwise the first row is selected, if there is one.
            If restoreSelection = True And (mainForm.ThreadCounter().PendingIndex > -1 And mainForm.ThreadCounter().PendingIndex < MatchList.GetCursor) Then
                MatchList.Buffers.GetListView.TopItem = MatchList.Buffers.GetListView.Items(mainForm.ThreadCounter().LastIndex)
                MatchList.Buffers.GetListView.Items(mainForm.ThreadCounter().PendingIndex).Selected = True
                MatchList.Buffers.GetListView.Items(mainForm.ThreadCounter().PendingIndex).EnsureVisible()
            Else
                If mainForm.ThreadCounter().EmailListView().Items.Count > 0 Then mainForm.ThreadCounter().EmailListView().Items(0).Selected = True
            End If

            MatchList.Buffers.GetListView.Invalidate()


        Catch ex As Exception

        Finally
            mainForm.WebCache.IsLoading = False
            mainForm.ThreadCounter().SuppressEvents = False
        End Try
    End Sub

    Friend Sub LoadAllViews()
        Try
            ' New views and new parallel state lists are created on each call, so nothing from the
            ' previous build is kept.
            TopicView = New KeyRecord()
            TopicView.Buffers.Bind(mainForm.ResumeBox().lvwTopic())
            SubtopicView = New KeyRecord()
            SubtopicView.Buffers.Bind(mainForm.RedirectBox().lvwTopic())
            mainForm.GetLoadHost().RowStates = New System.Collections.ArrayList
            mainForm.GetLoadHost().SelectionStates = New System.Collections.ArrayList
            mainForm.GetLoadHost().SelectionMap = New Hashtable
            mainForm.ResumeBox().TopicItemStates = New System.Collections.ArrayList
            mainForm.ResumeBox().TopicSelectionStates = New System.Collections.ArrayList
            mainForm.ResumeBox().TopicSelectionMap = New Hashtable
            mainForm.RedirectBox().TopicItemStates = New System.Collections.ArrayList
            mainForm.RedirectBox().TopicSelectionStates = New System.Collections.ArrayList
            mainForm.RedirectBox().TopicSelectionMap = New Hashtable
            ' Both topic lists are sorted by name (column 1) while the views are filled, so the
            ' views list topics alphabetically.
            mainForm.Session2.TopicList.Sorter.Reset()
            mainForm.Session2.TopicList.Sorter.AddColumn(1, 50)
            mainForm.Session2.TopicList.Sorter.ExportColumns()
            mainForm.Session2.TopicList.Sorter.ApplyOrKeepOrder()
            mainForm.Session2.SubtopicList.Sorter.Reset()
            mainForm.Session2.SubtopicList.Sorter.AddColumn(1, 50)
            mainForm.Session2.SubtopicList.Sorter.ExportColumns()
            mainForm.Session2.SubtopicList.Sorter.ApplyOrKeepOrder()
            mainForm.Session2.TopicView.Counters.ResetRows(False)
            For topicIndex As Integer = 0 To TopicList.GetCursor - 1
                TopicList.SelectRecord(topicIndex)
                ' Only topics with an empty column 2 get a view row.
                If TopicList.GetValue(2) = String.Empty Then
                    TopicView.Counters.AppendRowFromCurrent()
                    TopicView.SetValue(0, TopicList.GetValue(0))
                    ' One state entry is added to TopicItemStates and one to TopicSelectionStates for each listed row.
                    mainForm.ResumeBox().TopicItemStates.Add(AppSettings.ItemState.Initial)
                    mainForm.ResumeBox().TopicSelectionStates.Add(AppSettings.ItemState.Initial)
                End If
            Next

            mainForm.Session2.SubtopicView.Counters.ResetRows(False)

            For subtopicIndex As Integer = 0 To SubtopicList.GetCursor - 1
                SubtopicList.SelectRecord(subtopicIndex)
                If SubtopicList.GetValue(2) = String.Empty Then
                    SubtopicView.Counters.AppendRowFromCurrent()
                    SubtopicView.SetValue(0, SubtopicList.GetValue(0))
                    mainForm.RedirectBox().TopicItemStates.Add(AppSettings.ItemState.Initial)
                    mainForm.RedirectBox().TopicSelectionStates.Add(AppSettings.ItemState.Initial)
                End If
            Next
            ' The lists are put back into column 0 order afterwards. The Find by id in the filter
            ' methods then searches that order.
            mainForm.Session2.TopicList.Sorter.Reset()
            mainForm.Session2.TopicList.Sorter.AddColumn(0, 20)
            mainForm.Session2.TopicList.Sorter.ExportColumns()
            mainForm.Session2.TopicList.Sorter.ApplyOrKeepOrder()
            mainForm.Session2.SubtopicList.Sorter.Reset()
            mainForm.Session2.SubtopicList.Sorter.AddColumn(0, 20)
            mainForm.Session2.SubtopicList.Sorter.ExportColumns()
            mainForm.Session2.SubtopicList.Sorter.ApplyOrKeepOrder()

            TopicView.Buffers.ReloadRows()
            SubtopicView.Buffers.ReloadRows()


            ' The first row's text in each topic view is passed to the filter as the topic id, so
            ' the item and entry lists show the first topic.
            If mainForm.ResumeBox().lvwTopic().Items.Count > 0 Then FilterEntriesByTopic(mainForm.ResumeBox().lvwTopic().Items(0).Text)
            If mainForm.RedirectBox().lvwTopic().Items.Count > 0 Then FilterEntriesByName(mainForm.RedirectBox().lvwTopic().Items(0).Text)


        Catch ex As Exception

        End Try

    End Sub

    Friend Sub FilterEntriesByTopic(ByVal topicId As String)
        Try
            mainForm.ResumeBox().ItemStates = New System.Collections.ArrayList
            mainForm.ResumeBox().ItemHistoryStates = New System.Collections.ArrayList
            mainForm.ResumeBox().SelectedIndexTexts = New Hashtable
            ' ItemList is sorted on column 2 while the view is filled, so listed items appear in
            ' column 2 order; it is set back to column 0 at the end.
            mainForm.Session2.ItemList.Sorter.Reset()
            mainForm.Session2.ItemList.Sorter.AddColumn(2, 50)
            mainForm.Session2.ItemList.Sorter.ExportColumns()
            mainForm.Session2.ItemList.Sorter.ApplyOrKeepOrder()
            ' The snapshot is emptied here and refilled below with every item, listed or not.
            mainForm.Session2.ItemSnapshot.Counters.ResetRows(True)
            mainForm.Session2.ItemView.Counters.ResetRows(False)
            mainForm.ResumeBox().ItemStates = New System.Collections.ArrayList
            mainForm.ResumeBox().ItemHistoryStates = New System.Collections.ArrayList
            ' Makes the topic row current; its column 3 is read for each item below.
            mainForm.Session2.TopicList.Cursors.Find(topicId)
            For itemIndex As Integer = 0 To ItemList.GetCursor - 1
                ItemList.SelectRecord(itemIndex)
                mainForm.Session2.ItemSnapshot.Counters.AppendRowFromCurrent()
                mainForm.Session2.ItemSnapshot.Counters.CopyMatchingColumns(mainForm.Session2.ItemList)
                If ItemList.GetValue(8) = String.Empty Then
                    Dim include As Boolean = False
                    ' An item with an empty column 8 is listed when its column 9 equals topicId.
                    If ItemList.GetValue(9) = topicId Then include = True
                    ' When the selected topic has column 3 set, as the default topic does after
                    ' LoadProjectState, every item with an empty column 8 is listed. This reads
                    ' the row made current by the Find lookup on topicId above.
                    If mainForm.Session2.TopicList.GetValue(3) <> String.Empty Then include = True
                    If include = True Then
                        ItemView.Counters.AppendRowFromCurrent()
                        ItemView.SetValue(0, ItemList.GetValue(0))
                        mainForm.ResumeBox().ItemStates.Add(AppSettings.ItemState.Initial)
                        mainForm.ResumeBox().ItemHistoryStates.Add(AppSettings.ItemState.Initial)
                    End If
                End If
            Next
            mainForm.Session2.ItemList.Sorter.Reset()
            mainForm.Session2.ItemList.Sorter.AddColumn(0, 20)
            mainForm.Session2.ItemList.Sorter.ExportColumns()
            mainForm.Session2.ItemList.Sorter.ApplyOrKeepOrder()
            mainForm.Session2.ItemSnapshot.Sorter.Reset()
            mainForm.Session2.ItemSnapshot.Sorter.AddColumn(0, 20)
            mainForm.Session2.ItemSnapshot.Sorter.ExportColumns()
            mainForm.Session2.ItemSnapshot.Sorter.ApplyOrKeepOrder()
            ItemView.Buffers.ReloadRows()
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub FilterEntriesByName(ByVal subtopicId As String)


        Try
            mainForm.RedirectBox().ItemStates = New System.Collections.ArrayList
            mainForm.RedirectBox().ItemHistoryStates = New System.Collections.ArrayList
            mainForm.RedirectBox().SelectedIndexTexts = New Hashtable
            ' EntryList is sorted on column 2 for the view, and the snapshot on column 0 so Find
            ' can look up entries by id.
            mainForm.Session2.EntryList.Sorter.Reset()
            mainForm.Session2.EntryList.Sorter.AddColumn(2, 50)
            mainForm.Session2.EntryList.Sorter.ExportColumns()
            mainForm.Session2.EntryList.Sorter.ApplyOrKeepOrder()
            mainForm.Session2.EntrySnapshot.Sorter.Reset()
            mainForm.Session2.EntrySnapshot.Sorter.AddColumn(0, 20)
            mainForm.Session2.EntrySnapshot.Sorter.ExportColumns()
            mainForm.Session2.EntrySnapshot.Sorter.ApplyOrKeepOrder()
            For entryIndex As Integer = 0 To mainForm.Session2.EntryList.GetCursor - 1
                mainForm.Session2.EntryList.SelectRecord(entryIndex)
                ' Column 12 values kept in the snapshot from the previous filter are copied back
                ' into EntryList before the snapshot is emptied.
                If mainForm.Session2.EntrySnapshot.Cursors.Find(mainForm.Session2.EntryList.GetValue(0)) = True Then
                    mainForm.Session2.EntryList.SetValue(12, mainForm.Session2.EntrySnapshot.GetValue(12))
                End If
            Next

            ' From here the snapshot holds only the entries this filter lists, unlike
            ' ItemSnapshot, which holds every item.
            mainForm.Session2.EntrySnapshot.Counters.ResetRows(True)
            mainForm.Session2.EntryView.Counters.ResetRows(False)
            mainForm.RedirectBox().ItemStates = New System.Collections.ArrayList
            mainForm.RedirectBox().ItemHistoryStates = New System.Collections.ArrayList
            mainForm.Session2.SubtopicList.Cursors.Find(subtopicId)
            For entryIndex As Integer = 0 To EntryList.GetCursor - 1
                EntryList.SelectRecord(entryIndex)
                If EntryList.GetValue(8) = String.Empty Then
                    Dim include As Boolean
                    include = False


                    If EntryList.GetValue(9) = subtopicId Then include = True
                    ' A subtopic with column 3 set lists every visible entry without a column 13
                    ' marker, so marker entries appear only under their own subtopic.
                    If mainForm.Session2.SubtopicList.GetValue(3) <> String.Empty And mainForm.Session2.EntryList.GetValue(13) = String.Empty Then include = True
                    If include = True Then
                        mainForm.Session2.EntrySnapshot.Counters.AppendRowFromCurrent()
                        mainForm.Session2.EntrySnapshot.Counters.CopyMatchingColumns(mainForm.Session2.EntryList)
                        EntryView.Counters.AppendRowFromCurrent()
                        EntryView.SetValue(0, EntryList.GetValue(0))
                        mainForm.RedirectBox().ItemStates.Add(AppSettings.ItemState.Initial)
                        mainForm.RedirectBox().ItemHistoryStates.Add(AppSettings.ItemState.Initial)
                    End If
                End If
            Next

            mainForm.Session2.EntryList.Sorter.Reset()
            mainForm.Session2.EntryList.Sorter.AddColumn(0, 20)
            mainForm.Session2.EntryList.Sorter.ExportColumns()
            mainForm.Session2.EntryList.Sorter.ApplyOrKeepOrder()
            mainForm.Session2.EntrySnapshot.Sorter.Reset()
            mainForm.Session2.EntrySnapshot.Sorter.AddColumn(0, 20)
            mainForm.Session2.EntrySnapshot.Sorter.ExportColumns()
            mainForm.Session2.EntrySnapshot.Sorter.ApplyOrKeepOrder()
            ' Any link list shown for the previous entry selection is cleared before the view
            ' reloads.
            If mainForm.LinkState IsNot Nothing Then mainForm.LinkState.lvw.Items.Clear()
            EntryView.Buffers.ReloadRows()

        Catch ex As Exception

        Finally

        End Try
    End Sub

    Friend Sub SaveUpdaterConfig()
        Try
            ' Points FindState.ResultTable at the same file LoadProjectState reads and marks it
            ' dirty before Repair writes it.
            mainForm.FindState.ResultTable.ErrorHandler.SetReportErrors(False)
            mainForm.FindState.ResultTable.FileInfo.Active(True)
            mainForm.FindState.ResultTable.FileInfo.Folder(AppSettings.AppDataFolder)
            mainForm.FindState.ResultTable.FileInfo.AssignPath(StringTable.GetString(-1894261145))
            mainForm.FindState.ResultTable.FileInfo.Dirty(True)
            mainForm.FindState.ResultTable.Repair()
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub SaveProjectFile(ByVal keepFindState As Boolean, ByVal fileName As String)
        Try
            Dim stateFile As New ProjectFile()
            ' The entry, item and topic lists are written before the IsSaving check, so they are
            ' saved even when this call ends early.
            mainForm.Session2.SaveEntryLists()
            mainForm.Session2.SaveItemAndTopicLists()
            ' Exit Sub inside the Try still runs the Finally, so DisplayMode is written 0 on this
            ' early return too.
            If mainForm.IsSaving = True Then Exit Sub
            ' DisplayMode stays 1 while the rest of the state is written, and the Finally sets it
            ' back to 0.
            System.Threading.Thread.VolatileWrite(mainForm.DisplayMode, 1)
            Try
                SaveActiveList()
            Catch ex As Exception


            End Try
            Try
                SaveLogLists()
            Catch ex As Exception


            End Try
            Try
                ' Passing keepFindState as False calls FindState.CaptureControlValues before the updater config is
                ' written.
                If keepFindState = False Then
                    mainForm.FindState.CaptureControlValues()
                End If
                SaveUpdaterConfig()

            Catch ex As Exception


            End Try
            Try
                ' ProjectList is written to the same file LoadProjectState reads it from.
                mainForm.Session2.ProjectList.ErrorHandler.SetReportErrors(False)
                mainForm.Session2.ProjectList.FileInfo.Active(True)
                mainForm.Session2.ProjectList.FileInfo.Folder(AppSettings.AppDataFolder)
                mainForm.Session2.ProjectList.FileInfo.AssignPath(StringTable.GetString(-1894261172))
                mainForm.Session2.ProjectList.Repair()
            Catch ex As Exception

            End Try
            ' The eight tables are written in the order LoadProjectState reads them. fileName
            ' selects the file, so the same layout serves both the normal state file and other
            ' names.
            stateFile.Schema.SetEnabled(True)
            stateFile.FileInfo.Folder(AppSettings.AppDataFolder)
            stateFile.FileInfo.AssignPath(fileName)
            stateFile.AttachAndRefresh(mainForm.Session2.DriveList)
            ' ResetRows(False) runs on BackupValues just before it fills the second slot.
            mainForm.FindState.BackupValues.Counters.ResetRows(False)
            stateFile.AttachAndRefresh(mainForm.FindState.BackupValues)
            stateFile.AttachAndRefresh(mainForm.Session2.RecentList)
            stateFile.AttachAndRefresh(mainForm.Session2.FileList)
            stateFile.AttachAndRefresh(mainForm.Session2.FolderList)
            stateFile.AttachAndRefresh(mainForm.Session2.CategoryList)
            stateFile.AttachAndRefresh(mainForm.Session2.FilterList)
            stateFile.AttachAndRefresh(mainForm.Session2.ExtensionList)
            stateFile.DetachParent()
            ' The window layout is saved into FindState before its settings are written.
            mainForm.FindState.SaveWindowLayout(mainForm)
            ' When IsLayoutLocked is False, the current CurrentSettings is written. When it is True, CurrentSettings is replaced with
            ' a fresh LayoutSchema, and Favorites.xml is written only if that file already exists.
            If mainForm.FindState.IsLayoutLocked = False Then
                mainForm.FindState.CurrentSettings.FileInfo.Active(True)
                mainForm.FindState.CurrentSettings.Repair()
            Else
                mainForm.FindState.CurrentSettings = New LayoutSchema
                mainForm.FindState.CurrentSettings.FileInfo.Active(True)
                mainForm.FindState.CurrentSettings.ErrorHandler.SetReportErrors(False)
                Dim favoritesFile As String = AppSettings.AppDataFolder & "\Favorites.xml"
                mainForm.FindState.CurrentSettings.FileInfo.AssignPath(favoritesFile)
                If MyAccessors.GetComputer().FileSystem.FileExists(favoritesFile) = True Then
                    Try
                        mainForm.FindState.CurrentSettings.Repair()
                    Catch ex As Exception

                    End Try
                End If
            End If
            Try
                ' BackupList is written last; this also rewrites EntryList and SubtopicList
                ' through SaveEntryLists.
                SaveBackupList()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Only an exception outside the inner Try blocks reaches this message, which appends
            ' ex.Message.
            mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894262427), StringTable.GetString(-1894262448) & ex.Message, MessageBar.MessageButtons.OK, -1, -1, True)


        Finally
            System.Threading.Thread.VolatileWrite(mainForm.DisplayMode, 0)
        End Try
    End Sub

    Friend Sub SaveBookmarks()
        Try
            Dim scheduleFile As New ProjectFile()
            ' Skips the write while mainForm.IsSaving is True; the Finally still writes 0 to
            ' DisplayMode.
            If mainForm.IsSaving = True Then Exit Sub
            System.Threading.Thread.VolatileWrite(mainForm.DisplayMode, 1)

            scheduleFile.Schema.SetEnabled(True)
            scheduleFile.FileInfo.Folder(AppSettings.AppDataFolder)
            ' Uses the same file name that LoadProjectState reads ScheduleEntries from.
            scheduleFile.FileInfo.AssignPath(StringTable.GetString(-1894262567))
            scheduleFile.AttachAndRefresh(mainForm.Session2.ScheduleEntries)
            scheduleFile.DetachParent()

        Catch ex As Exception
            mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894262427), StringTable.GetString(-1894262122) & ex.Message, MessageBar.MessageButtons.OK, -1, -1, True)

        Finally
            System.Threading.Thread.VolatileWrite(mainForm.DisplayMode, 0)
        End Try
    End Sub

    Friend Sub SaveActiveList()
        Try

            ' Does nothing before LoadProjectState has created ActiveList.
            If ActiveList IsNot Nothing Then ActiveList.Repair()
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub SaveLogLists()
        Try
            ' Only PageList is checked for Nothing; LoadProjectState creates BookmarkList and
            ' SessionList right after it.
            If PageList IsNot Nothing Then
                PageList.Repair()
                BookmarkList.Repair()
                SessionList.Repair()

            End If
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub SaveBackupList()
        Try
            If BackupList IsNot Nothing Then
                ' Sets IsUiBusy to 1, then waits while IsRefreshing is non-zero, pumping messages,
                ' with no time limit. IsUiBusy stays 1 for the save and is reset in Finally, even on
                ' failure. EntryList and SubtopicList are written before BackupList.
                System.Threading.Thread.VolatileWrite(mainForm.BookmarkStore.IsUiBusy, 1)
                If System.Threading.Thread.VolatileRead(mainForm.BookmarkStore.IsRefreshing) <> 0 Then
                    While System.Threading.Thread.VolatileRead(mainForm.BookmarkStore.IsRefreshing) <> 0
                        Application.DoEvents()
                    End While
                End If
                SaveEntryLists()
                BackupList.Repair()


            End If

        Catch ex As Exception

        Finally
            System.Threading.Thread.VolatileWrite(mainForm.BookmarkStore.IsUiBusy, 0)
        End Try

    End Sub

    Friend Sub SaveItemAndTopicLists()
        Try
            ' Separate Try blocks let TopicList be written even when the ItemList write fails.
            ItemList.Repair()
        Catch ex As Exception

        End Try

        Try
            TopicList.Repair()
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub SaveEntryLists()
        Try
            ' As above, SubtopicList is written even if the EntryList write fails.
            EntryList.Repair()
        Catch ex As Exception

        End Try

        Try
            SubtopicList.Repair()
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub ResetDirtyFlags()
        Try

            ' All eight calls share one Try, so a table that is still Nothing stops the calls
            ' after it.
            mainForm.Session2.FolderList.Counters.ResetRows(False)
            mainForm.Session2.DateGroupList.Counters.ResetRows(False)
            mainForm.Session2.FileList.Counters.ResetRows(False)
            mainForm.Session2.DriveList.Counters.ResetRows(False)
            mainForm.Session2.RecentList.Counters.ResetRows(False)
            mainForm.Session2.CategoryList.Counters.ResetRows(False)
            mainForm.Session2.FilterList.Counters.ResetRows(False)
            mainForm.Session2.ScheduleEntries.Counters.ResetRows(False)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub RebuildDateGroups()
        Try

            ' DateGroupList is emptied and then refilled from FileList, sorted on column 7.
            mainForm.Session2.DateGroupList.Counters.ResetRows(False)
            Dim lastDate As String = String.Empty

            FileList.Sorter.Reset()
            FileList.Sorter.AddColumn(7, AppSettings.ResourceLimit03)
            FileList.Sorter.ExportColumns()
            FileList.Sorter.BuildFromWidths()

            Dim index As Integer
            For index = 0 To mainForm.Session2.FileList.GetCursor - 1
                mainForm.Session2.FileList.SelectRecord(index)
                ' Only a value equal to the previous row's is skipped, so each run of equal column
                ' 7 values yields one date row.
                If lastDate = mainForm.Session2.FileList.GetValue(7) Then Continue For

                mainForm.Session2.DateGroupList.Counters.AppendRowFromCurrent()
                mainForm.Session2.DateGroupList.SetValue(1, mainForm.Session2.FileList.GetValue(7))
                lastDate = mainForm.Session2.DateGroupList.GetValue(1)
            Next

            FileList.Sorter.Reset()
            FileList.Sorter.AddColumn(7, AppSettings.ResourceLimit03)
            FileList.Sorter.ExportColumns()
            FileList.Sorter.BuildFromWidths()
            GroupIndex = New Hashtable
            Dim groupKey As String = String.Empty

            Dim groupCount As Integer = 0

            If FileList.GetCursor > 0 Then

                ' The loop runs to GetCursor inclusive, and that extra step closes the last group
                ' through a changed key or the GetRecordIndex = -1 test. With keys A, A, B this
                ' gives A→2 and then B→1. Empty keys are never added.
                For fileIndex As Integer = 0 To FileList.GetCursor
                    FileList.SelectRecord(fileIndex)
                    If fileIndex = 0 Then groupKey = FileList.GetField(7)
                    If fileIndex > 0 And (FileList.GetField(7) <> groupKey Or FileList.GetRecordIndex = -1) Then
                        If groupKey <> String.Empty Then GroupIndex.Add(groupKey, groupCount)
                        groupKey = FileList.GetField(7)
                        groupCount = 1
                    Else
                        groupCount += 1
                    End If
                Next
            End If

            ' The calendar bolds its days only after the date groups and GroupIndex have been
            ' rebuilt.
            mainForm.ExportOptionsValue().BoldDaysWithEntries()

            mainForm.Session2.DateGroupList.Sorter.Reset()
            mainForm.Session2.DateGroupList.Sorter.AddColumn(1, AppSettings.ResourceLimit03)
            mainForm.Session2.DateGroupList.Sorter.ExportColumns()
            mainForm.Session2.DateGroupList.Sorter.BuildFromWidths()

            For index = 0 To mainForm.Session2.RecentList.GetCursor - 1
                mainForm.Session2.RecentList.SelectRecord(index)
                If mainForm.Session2.RecentList.GetValue(4) <> String.Empty Then
                    If mainForm.Session2.RecentList.GetValue(0) = (9).ToString Then
                        ' For RecentList rows with code 9 and a non-empty column 4, the first ten
                        ' characters of column 15 become a date row if not already present. The
                        ' list is re-sorted after each addition so the next Find works.
                        If mainForm.Session2.DateGroupList.Cursors.Find(mainForm.Session2.RecentList.GetValue(15).Substring(0, 10)) = False Then

                            mainForm.Session2.DateGroupList.Counters.AppendRowFromCurrent()
                            mainForm.Session2.DateGroupList.SetValue(1, mainForm.Session2.RecentList.GetValue(15).Substring(0, 10))
                            mainForm.Session2.DateGroupList.Counters.RemoveDeletedRows()
                            mainForm.Session2.DateGroupList.Sorter.Reset()
                            mainForm.Session2.DateGroupList.Sorter.AddColumn(1, AppSettings.ResourceLimit03)
                            mainForm.Session2.DateGroupList.Sorter.ExportColumns()
                            mainForm.Session2.DateGroupList.Sorter.BuildFromWidths()
                        End If
                    End If
                End If
            Next

            mainForm.Session2.DateGroupList.Sorter.Reset()
            mainForm.Session2.DateGroupList.Sorter.AddColumn(1, AppSettings.ResourceLimit03)
            mainForm.Session2.DateGroupList.Sorter.ExportColumns()
            mainForm.Session2.DateGroupList.Sorter.BuildFromWidths()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub LoadDriveList()

        Try
            DriveList.ErrorHandler.SetReportErrors(False)


            DriveList.ErrorHandler.SetReportErrors(False)

            ' Drives are added only when DriveList has no rows, so a list loaded from the state
            ' file is kept.
            If DriveList.GetCursor <= 0 Then

                DriveList.Counters.ResetRows(True)
                For driveIndex As Integer = 0 To MyAccessors.GetComputer().FileSystem.Drives.Count - 1

                    If MyAccessors.GetComputer().FileSystem.Drives.Item(driveIndex).IsReady = True Then
                        Dim driveName As String = MyAccessors.GetComputer().FileSystem.Drives.Item(driveIndex).Name
                        Try

                            ' Only a drive whose name equals one StringTable value is added. Since
                            ' drive names differ, this yields at most one row.
                            Select Case driveName
                                Case StringTable.GetString(-1894262060)
                                    DriveList.Counters.AppendRowFromCurrent()
                                    DriveList.SetValue(1, String.Empty)
                                    DriveList.SetValue(0, driveName)


                            End Select
                        Catch

                        End Try
                    End If

                Next
            End If
        Catch ex As Exception
            ' The failure message goes to a modal dialog when mainForm.IsSorted is True and to the
            ' Archive panel otherwise.
            If mainForm.IsSorted = True Then

                MessageDialog.ShowMessage(AppSettings.ResourceText31, MessageBoxButtons.OK)

            Else

                mainForm.Archive().ShowMessageCore(StringTable.GetString(-1894262066), AppSettings.ResourceText31, MessageBar.MessageButtons.OK, -1, -1, True)

            End If

        End Try

    End Sub

    Friend Sub RunSynchronization()
        Try
            Dim refresher As New ViewRefresher(mainForm)

            ' The first session is set up before RebuildForCurrentView, and the third session
            ' before RebuildTreeView.
            mainForm.InitializeFirstSession()
            FolderList.ErrorHandler.SetReportErrors(True)
            refresher.RebuildForCurrentView(False)
            FolderList.ErrorHandler.SetReportErrors(True)
            mainForm.InitializeThirdSession()
            refresher.RebuildTreeView(False)

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub RunQuickSync()

        Try
            Dim refresher As ViewRefresher = Nothing
            refresher = New ViewRefresher(mainForm)
            mainForm.InitializeFirstSession()
            ' Same session order as RunSynchronization, but each step only syncs the selection
            ' instead of rebuilding.
            refresher.SyncSelection()
            mainForm.InitializeThirdSession()
            refresher.SyncSelection()

        Catch ex As Exception

        End Try
    End Sub
    Friend Sub ResetProjectState()
        Try

            Dim treeViewFile As String
            ' The form is marked connected and repainted before the workers are stopped.
            mainForm.IsConnected = True
            mainForm.GetProgressReporter().Refresh()
            mainForm.Refresh()

            If mainForm.ScanWorker.WorkerThread IsNot Nothing Then
                Try
                    ' The scan worker is stopped directly with StopScan and its reference dropped.
                    If mainForm.ScanWorker.WorkerThread.IsAlive = True Then
                        mainForm.ScanWorker.StopScan(False)
                    End If
                    mainForm.ScanWorker.WorkerThread = Nothing
                Catch ex As Exception

                End Try
            End If
            ' IndexThread is asked to stop through the PaddingRight handshake. The wait ends when the
            ' worker writes 0 or one minute after waitStart, and the reference is dropped in both
            ' cases.
            If mainForm.ScanWorker.IndexThread IsNot Nothing Then
                Try
                    If mainForm.ScanWorker.IndexThread.IsAlive = True Then
                        System.Threading.Thread.VolatileWrite(mainForm.PaddingRight, 1)
                        Dim waitStart As DateTime = Now
                        Dim waitDeadline As DateTime
                        Do
                            If System.Threading.Thread.VolatileRead(mainForm.PaddingRight) = 0 Then Exit Do

                            waitDeadline = waitStart.AddMinutes(1)
                            If Now.Ticks > waitDeadline.Ticks Then
                                Exit Do
                            End If
                            Application.DoEvents()
                        Loop
                    End If
                    mainForm.ScanWorker.IndexThread = Nothing
                Catch ex As Exception

                End Try
            End If
            If mainForm.BookmarkStore.WorkerThread IsNot Nothing Then
                Try
                    ' The bookmark worker gets the same PaddingRight request, but unlike the index
                    ' thread above its wait has no time limit.
                    If mainForm.BookmarkStore.WorkerThread.IsAlive = True Then
                        System.Threading.Thread.VolatileWrite(mainForm.PaddingRight, 1)
                        Dim spinCount As Integer
                        While System.Threading.Thread.VolatileRead(mainForm.PaddingRight) = 1
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(10)
                        End While
                    End If
                    mainForm.BookmarkStore.WorkerThread = Nothing
                Catch ex As Exception

                End Try

            End If

            ' When the form is not dirty, the item, entry, subtopic and topic lists keep only
            ' their visible rows: items and entries with an empty column 8, topics with an empty
            ' column 2.
            If mainForm.IsDirty = False Then
                Dim keptEntries As FeedEntry
                keptEntries = New FeedEntry()
                For itemIndex As Integer = 0 To ItemList.GetCursor - 1
                    ItemList.SelectRecord(itemIndex)
                    If ItemList.GetValue(8) = String.Empty Then
                        keptEntries.Counters.AppendRowFromCurrent()
                        keptEntries.Counters.CopyMatchingColumns(ItemList)
                    End If
                Next
                ItemList.Records = keptEntries.Records
                ItemList.Counters.RemoveDeletedRows()
                keptEntries = New FeedEntry()
                For entryIndex As Integer = 0 To EntryList.GetCursor - 1
                    EntryList.SelectRecord(entryIndex)
                    If EntryList.GetValue(8) = String.Empty Then
                        keptEntries.Counters.AppendRowFromCurrent()
                        keptEntries.Counters.CopyMatchingColumns(EntryList)
                    End If
                Next
                EntryList.Records = keptEntries.Records
                EntryList.Counters.RemoveDeletedRows()
                Dim keptTopics As TopicSubscription
                keptTopics = New TopicSubscription()
                For subtopicIndex As Integer = 0 To SubtopicList.GetCursor - 1
                    SubtopicList.SelectRecord(subtopicIndex)
                    If SubtopicList.GetValue(2) = String.Empty Then
                        keptTopics.Counters.AppendRowFromCurrent()
                        keptTopics.Counters.CopyMatchingColumns(SubtopicList)
                    End If
                Next
                SubtopicList.Records = keptTopics.Records
                SubtopicList.Counters.RemoveDeletedRows()
                keptTopics = New TopicSubscription()
                For topicIndex As Integer = 0 To TopicList.GetCursor - 1
                    TopicList.SelectRecord(topicIndex)
                    If TopicList.GetValue(2) = String.Empty Then
                        keptTopics.Counters.AppendRowFromCurrent()
                        keptTopics.Counters.CopyMatchingColumns(TopicList)
                    End If
                Next
                TopicList.Records = keptTopics.Records
                TopicList.Counters.RemoveDeletedRows()
                ' The compacted lists and the mail are written only when the form is not busy.
                If mainForm.IsBusy = False Then
                    mainForm.Session2.SaveProjectFile(False, StringTable.GetString(-1894316815))
                    mainForm.Session2.SaveBookmarks()
                End If
            End If


            treeViewFile = AppSettings.AppDataFolder & "\LoadTreeView.xml"
            ' Removing LoadTreeView.xml means the next LoadProjectState reads the normal state
            ' file name.
            If System.IO.File.Exists(treeViewFile) = True Then
                MyAccessors.GetComputer().FileSystem.DeleteFile(treeViewFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)

            End If
            SaveLogLists()
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub IgnoreEntry(ByVal entry As Table)

    End Sub


#End Region

#Region " Friend Methods "

#End Region

#Region " Private Methods "


#End Region

#Region " Friend Methods "

    Friend Function LookupFolderName(ByVal fileIndex As String) As String
        Dim folderName As String = String.Empty
        Try
            If fileIndex <> String.Empty Then
                ' A non-numeric fileIndex throws, and the function then returns an empty string.
                FileList.SelectRecord(CInt(fileIndex))
            End If

            FolderList.Cursors.Reset()
            ' Looks up the FileList row's column 0 among the folders and returns the folder's
            ' column 1, or an empty string when none matches.
            If FolderList.Cursors.Find(FileList.GetValue(0)) = True Then
                folderName = FolderList.GetValue(1)
            End If

        Catch ex As Exception

        End Try

        Return folderName
    End Function


    Friend Function LookupFileName(ByVal fileIndex As String) As String
        Dim fileName As String = String.Empty
        Try

            ' An empty index reads row 0, and column 2 of that row is returned.
            If fileIndex = String.Empty Then fileIndex = CStr(0)
            FileList.SelectRecord(CInt(fileIndex))

            fileName = FileList.GetValue(2)
        Catch ex As Exception

        End Try

        Return fileName
    End Function


    ''' <summary>
    ''' Returns column 1 of the FolderList row current after Cursors.Reset(). The state argument is
    ''' not used.
    ''' </summary>
    Friend Function GetDefaultFolder(ByVal state As Object) As String
        Try
            Dim folderName As String

            FolderList.Cursors.Reset()

            folderName = FolderList.GetValue(1)


            Return folderName
        Catch ex As Exception

        End Try

        Return String.Empty

    End Function

#End Region

#Region " Tables and Steps Under Other Names "

    ' The scanner clears the catalogue's third file table with the file and folder tables
    ' (the state file holds FileList, FolderList and CategoryList side by side).
    Friend Property LinkTable() As FileUndoSchema
        Get
            Return CategoryList
        End Get
        Set(ByVal value As FileUndoSchema)
            CategoryList = value
        End Set
    End Property

    ' The statistics panel counts the catalogue's folders and files.
    Friend ReadOnly Property HitCounter() As DirectoryUpdate
        Get
            Return FolderList
        End Get
    End Property

    Friend ReadOnly Property ByteCounter() As FileUndoSchema
        Get
            Return FileList
        End Get
    End Property

    ' The main form counts the rows of the left-hand list's table (Updater, bound to the file
    ' panel's list) for its count label.
    Friend ReadOnly Property ItemCounter() As FileColumnRegistry
        Get
            Return Updater
        End Get
    End Property

    ' The bookmark browser resets the active article list when its first tab is shown.
    Friend ReadOnly Property ActiveTable() As ArticleTable
        Get
            Return ActiveList
        End Get
    End Property

    ' After an alert action the alert panel has the topic views rebuilt before it reloads.
    Friend Sub ReloadAlerts()
        LoadAllViews()
    End Sub

    ''' <summary>
    ''' The comparison of a rescan against the stored catalogue: files no longer found, new,
    ''' changed and deleted. The scanner empties all four before it compares.
    ''' </summary>
    Friend MissingTable As New FileUndoSchema()
    Friend NewFileTable As New FileUndoSchema()
    Friend ChangedTable As New FileUndoSchema()
    Friend DeletedTable As New FileUndoSchema()

    ''' <summary>
    ''' After a mail account is saved or removed, the project choice list and the account list are
    ''' filled again from ProjectList, as LoadProjectState fills them.
    ''' </summary>
    Friend Sub ReloadAccountLists()
        Try
            ' Declared as Object, so the Items calls on the choice list are resolved at run time.
            Dim projectChoice As Object = mainForm.DepthLimit().ts_Dir_Project()
            projectChoice.Items.Clear()
            projectChoice.Items.Add(StringTable.GetString(-1894260964))
            For projectIndex As Integer = 0 To ProjectList.GetCursor - 1
                ProjectList.SelectRecord(projectIndex)
                projectChoice.Items.Add(ProjectList.GetValue(0))
            Next
            ' Uses the same rule as LoadProjectState: the ThreadPool panel when there are no
            ' accounts, otherwise the AccountsList view with its first row selected.
            If ProjectList.GetCursor = 0 Then
                mainForm.ThreadPool().Caption = StringTable.GetString(-1894262351)
                mainForm.ThreadPool().BringToFront()
                mainForm.ThreadPool().Visible = True
            Else
                mainForm.ThreadPool().Visible = False
                ProjectList.Buffers.Bind(mainForm.DomainFilter().AccountsList)
                ProjectList.Buffers.ReloadRows()
                ProjectList.Buffers.GetListView.Items(0).Selected = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub RefreshSettings()
        ReloadAccountLists()
    End Sub

    ' The mail list marks the message under its cursor read or unread (MailSchema column eRead;
    ' an empty value is unread and drawn bold).
    Friend ReadOnly Property ReadTracker() As ProjectController
        Get
            Return Me
        End Get
    End Property

    Friend ReadOnly Property CurrentItem() As MailReadState
        Get
            ' Each access wraps the table ScheduleEntries holds at that moment. A wrapper taken
            ' before LoadProjectState replaces ScheduleEntries keeps writing to the old table.
            Return New MailReadState(ScheduleEntries)
        End Get
    End Property

    Friend NotInheritable Class MailReadState
        Private ReadOnly mail As MailSchema

        Friend Sub New(ByVal table As MailSchema)
            mail = table
        End Sub

        Friend Sub SetRead(ByVal isRead As Boolean)
            If isRead Then
                ' Writes to the mail table's current row. Read is stored as Boolean.TrueString and
                ' unread as an empty string.
                mail.SetColumn(MailSchema.eField.eRead, Boolean.TrueString)
            Else
                mail.SetColumn(MailSchema.eField.eRead, String.Empty)
            End If
        End Sub
    End Class

    ' The alert worker runs the load's once-a-day steps (trim of the active list, regroup by
    ' date) when the date has changed since the last run.
    Friend Property LastResetDate() As DateTime
        Get
            Return LastCleanupDate
        End Get
        Set(ByVal value As DateTime)
            LastCleanupDate = value
        End Set
    End Property

    Friend Sub ResetDailyCounters()
        Try
            ' Runs the ActiveList trim and the regroup with no date test. Only LastRefreshDate is
            ' set here; LastCleanupDate is left to the caller through LastResetDate.
            Dim recentArticles As New ArticleTable()
            CollectRecentArticles(recentArticles, ActiveList, ItemList)
            ActiveList.Records = recentArticles.Records
            ActiveList.Counters.RemoveDeletedRows()
            SaveActiveList()
        Catch ex As Exception

        End Try
        Try
            RegroupByDate()
            SaveBackupList()
            LastRefreshDate = Now.ToShortDateString
        Catch ex As Exception

        End Try
    End Sub

    ' Before the alert worker checks a due topic, the topic's LastChecked column is stamped, so a
    ' page that shows no update is not checked again before its interval has passed.
    Friend Sub BeginCheck()
        ' Topics returns EntryList, so the time goes into LastChecked on EntryList's current row,
        ' which the caller must have selected first.
        Topics.SetAltField(FeedEntry.eField.LastChecked, Now.ToString(StringTable.GetString(-1894268084)))
    End Sub

#End Region
End Class
