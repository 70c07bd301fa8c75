''' <summary>
''' The state of the main window's current job: the page or title being edited (CurrentPage),
''' the kind of result rows listed (ResultState), and the change kinds queued in the pending-change
''' and undo tables, whose column 0 holds the value as a number.
''' </summary>
Public Enum ViewMode
    None = 0
    ' CurrentPage
    Renaming
    Creating
    Deleting
    close_
    LinkMap
    SoftExpand
    ListTitle
    TabTitle
    MetaTitle
    TreeTitle
    ' ResultState
    Can_all
    Links
    Pages
    Meta
    Visited
    Broken
    TimedOut
    ' drop and key actions (SelectionActions)
    [New]
    newAdd
    newterms
    addtoexcluded
    ' file operations (FileOperationRunner)
    Rename
    RenameTree
    Copy
    Move
    CopyTree
    FolderRename
    FolderRenameTree
    FolderChange
    FolderChangeTree
    ' queued changes (QueueUpdater)
    NewFile
    EditFile
    MoveFile
    CopyFile
    EditDate
    MoveDate
    EditLink
    EditNote
    RenameFolder
    DeleteFolder
    ShowFolder
    HideFolder
    RemoveEntries
End Enum
