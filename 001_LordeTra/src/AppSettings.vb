''' <summary>
''' The program's shared settings: texts, colours, limits, folders and lists, and the enums the
''' windows share. The texts are the program's own and are not part of this source: each stays
''' empty (the registration fields ResourceText121-128 too, so no registered state ever shows).
''' The maker's server addresses (ResourceText99/100) all come from ServerBaseUrl, which points
''' at this machine.
''' </summary>
Public NotInheritable Class AppSettings

    Private Sub New()
    End Sub

    ''' <summary>The one address every request to the maker's servers is built on.</summary>
    Public Shared ServerBaseUrl As String = "http://127.0.0.1/"
    Public Shared ResourceText99 As String = ServerBaseUrl
    Public Shared ResourceText100 As String = ServerBaseUrl
    ''' <summary>The export gate of MainWindowHelper.MatchesKnownValue: no address is known here.</summary>
    Public Shared ServerAddresses As String() = New String() {}

    ' Texts, formats and the option values read from and written to the options table.
    Public Shared ResourceText03 As String = String.Empty, ResourceText04 As String = String.Empty, ResourceText05 As String = String.Empty, ResourceText06 As String = String.Empty, ResourceText07 As String = String.Empty
    Public Shared ResourceText08 As String = String.Empty, ResourceText10 As String = String.Empty, ResourceText23 As String = String.Empty, ResourceText27 As String = String.Empty, ResourceText28 As String = String.Empty
    Public Shared ResourceText30 As String = String.Empty, ResourceText31 As String = String.Empty, ResourceText32 As String = String.Empty, ResourceText34 As String = String.Empty, ResourceText35 As String = String.Empty
    Public Shared ResourceText37 As String = String.Empty, ResourceText38 As String = String.Empty, ResourceText41 As String = String.Empty, ResourceText42 As String = String.Empty, ResourceText43 As String = String.Empty
    Public Shared ResourceText44 As String = String.Empty, ResourceText45 As String = String.Empty, ResourceText48 As String = String.Empty, ResourceText49 As String = String.Empty, ResourceText50 As String = String.Empty
    Public Shared ResourceText51 As String = String.Empty, ResourceText52 As String = String.Empty, ResourceText53 As String = String.Empty, ResourceText54 As String = String.Empty, ResourceText56 As String = String.Empty
    Public Shared ResourceText57 As String = String.Empty, ResourceText58 As String = String.Empty, ResourceText59 As String = String.Empty, ResourceText60 As String = String.Empty, ResourceText61 As String = String.Empty
    Public Shared ResourceText62 As String = String.Empty, ResourceText64 As String = String.Empty, ResourceText65 As String = String.Empty, ResourceText66 As String = String.Empty, ResourceText67 As String = String.Empty
    Public Shared ResourceText68 As String = String.Empty, ResourceText69 As String = String.Empty, ResourceText70 As String = String.Empty, ResourceText71 As String = String.Empty, ResourceText72 As String = String.Empty
    Public Shared ResourceText73 As String = String.Empty, ResourceText74 As String = String.Empty, ResourceText75 As String = String.Empty, ResourceText77 As String = String.Empty, ResourceText78 As String = String.Empty
    Public Shared ResourceText79 As String = String.Empty, ResourceText81 As String = String.Empty, ResourceText82 As String = String.Empty, ResourceText83 As String = String.Empty, ResourceText84 As String = String.Empty
    Public Shared ResourceText85 As String = String.Empty, ResourceText87 As String = String.Empty, ResourceText88 As String = String.Empty, ResourceText89 As String = String.Empty, ResourceText90 As String = String.Empty
    Public Shared ResourceText91 As String = String.Empty, ResourceText92 As String = String.Empty, ResourceText93 As String = String.Empty, ResourceText94 As String = String.Empty, ResourceText95 As String = String.Empty
    Public Shared ResourceText96 As String = String.Empty, ResourceText97 As String = String.Empty, ResourceText98 As String = String.Empty, ResourceText101 As String = String.Empty, ResourceText114 As String = String.Empty
    Public Shared ResourceText115 As String = String.Empty, ResourceText116 As String = String.Empty, ResourceText117 As String = String.Empty, ResourceText118 As String = String.Empty, ResourceText120 As String = String.Empty
    Public Shared ResourceText121 As String = String.Empty, ResourceText122 As String = String.Empty, ResourceText123 As String = String.Empty, ResourceText124 As String = String.Empty, ResourceText125 As String = String.Empty
    Public Shared ResourceText126 As String = String.Empty, ResourceText127 As String = String.Empty, ResourceText128 As String = String.Empty
    Public Shared ResourceObject01 As String = String.Empty, ResourceObject02 As String = String.Empty, ResourceObject04 As String = String.Empty, ResourceObject06 As String = String.Empty, ResourceObject13 As String = String.Empty
    Public Shared ResourceObject14 As String = String.Empty, ResourceObject16 As String = String.Empty, ResourceObject17 As String = String.Empty, ResourceObject18 As String = String.Empty
    Public Shared ErrorText As String = String.Empty, Caption As String = String.Empty, Heading As String = String.Empty
    Public Shared Tooltip As String = String.Empty, ServerHost As String = String.Empty, ReportFilePath As String = String.Empty
    Public Shared FormTitle As String = String.Empty, ImageFolder As String = String.Empty, ReleaseUrl As String = String.Empty
    Public Shared DragHintText As String = String.Empty
    ''' <summary>Shown as the product name in titles and used as a registry key part.</summary>
    Public Shared ConfigFileName As String = "LordeTra"

    ''' <summary>The data folder, with its trailing separator; made on first use.</summary>
    Public Shared AppDataFolder As String = CreateDataFolder()

    ' Two folder pairs that MainWindowHelper translates between on the drive of a path: each
    ' X-without-slash maps to its \X\ form and C:\X full form. Here each pair names one folder, so the
    ' translation keeps a path as it is.
    Public Shared IconFile As String = "\Users", HelpUrl As String = "\Users\", ActiveSearch As String = "C:\Users"
    Public Shared LinkPrefix As String = "\Program Files", LinkSuffix As String = "\Program Files\", PendingSearch As String = "C:\Program Files"

    ' Sort key widths in characters (SortKeyBuilder.AddColumn: 0 means 20): paths and names get
    ' the Windows path limit, short keys the default.
    Public Shared ResourceLimit02 As Integer = 260, ResourceLimit06 As Integer = 260
    Public Shared ResourceLimit03 As Integer = 20, ResourceLimit04 As Integer = 20, ResourceLimit05 As Integer = 20, ResourceLimit07 As Integer = 20
    ''' <summary>Result count above which the result list shows its notice.</summary>
    Public Shared ResourceLimit01 As Integer = 1000
    ''' <summary>Number of result tabs whose column widths are restored (tab indexes 0 to 8).</summary>
    Public Shared RetryCount As Integer = 9
    ''' <summary>One flag per result tab: its panel layout has been applied.</summary>
    Public Shared ItemSelections As Boolean() = New Boolean(13) {}

    Public Shared UpdateAvailable As Boolean
    Public Shared SortDate As Date = New Date(2006, 1, 1)
    Public Shared FavoriteList As New ArrayList, JunkList As New ArrayList, TopicList As New ArrayList

    ' Colours of the list rows, panels and messages.
    Public Shared ColorAccent As Color = SystemColors.Highlight, ColorAccentLight As Color = SystemColors.GradientActiveCaption
    Public Shared ColorAccentDark As Color = SystemColors.HotTrack, ColorControlBack As Color = SystemColors.Control
    Public Shared ColorControlBorder As Color = SystemColors.ControlDark, ColorControlFace As Color = SystemColors.ControlLight
    Public Shared ColorPanelLight As Color = SystemColors.ControlLightLight, ColorDivider As Color = SystemColors.ControlDark
    Public Shared ColorFrameBack As Color = SystemColors.Control, ColorHeaderBack As Color = SystemColors.InactiveCaption
    Public Shared ColorRowLight As Color = SystemColors.Window, ColorInactive As Color = SystemColors.InactiveBorder
    Public Shared ColorSeparator As Color = SystemColors.ControlDark, ColorFooterBack As Color = SystemColors.Info
    Public Shared ColorErrorBack As Color = Color.MistyRose, ColorWarningBack As Color = Color.Moccasin
    Public Shared ColorNoticeBack As Color = SystemColors.Info, ColorCautionBack As Color = Color.Khaki
    Public Shared ColorPaleYellow As Color = Color.LightYellow, ColorDragIllegal As Color = Color.MistyRose
    Public Shared ColorSuccess As Color = Color.PaleGreen, ColorSuccessLight As Color = Color.Honeydew
    Public Shared DisabledTextColor As Color = SystemColors.GrayText

    Public Shared Function GetVersionString() As String
        Return GetType(AppSettings).Assembly.GetName().Version.ToString()
    End Function

    Private Shared Function CreateDataFolder() As String
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "LordeTra")
        Directory.CreateDirectory(folder)
        Return folder & Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' The result tab a view stands on: the values are the tab indexes (frmMain.ResultTabs), and each
    ''' file names the three file views in its own way. 5 is the find view, 6 the folder view (first
    ''' session), 7 the dates view (third session), 3 the queue tab.
    ''' </summary>
    Public Enum ViewMode
        None = -1
        Queue = 3
        Settings = 5
        SearchLoggerTab = 5
        Links = 5
        FileManagerSearch = 5
        ReplaceInOneRow = 5
        Grab = 5
        Results = 6
        LoggerTab = 6
        Details = 6
        Folders = 6
        AllLinks = 6
        Internal = 6
        frmUnDo = 6
        ReplaceInSelectedCell = 6
        Preview = 6
        Stack = 6
        AX_ = 6
        ScanOptions = 7
        GeneralLoggerTab = 7
        Pages = 7
        Dates = 7
        ByDate = 7
        SavedPages = 7
        ExtImagesAll = 7
        PreviewFull = 7
        Gallery = 7
    End Enum

    ''' <summary>Paint state of one list row.</summary>
    Public Enum ItemState
        Initial
        Selected
        selNoHover
        SelectedNoHover = selNoHover
        wasSelected
        wasNoSelHover
        disabled
        dragMove
        dragCopy
        dragIllegal
    End Enum

    ''' <summary>Which ordering the main file list holds (frmMain.ListKind).</summary>
    Public Enum ListMode
        Standard
        Tree
        Secondary
        LinksTab
        SavedPages
        MoveAllFiles
    End Enum

    Public Enum RenameScope
        OnlySelected
        AllItems
        OnlyLink
    End Enum

    Public Enum SelectionOutcome
        none
        left
        middle
    End Enum

    Public Enum RefreshMode
        Manual
        Timed
    End Enum

    ''' <summary>Stored by name in the topics table: checked by hand or as an alert.</summary>
    Public Enum CheckMode
        Manual
        Alert
    End Enum

    Public Enum MatchMode
        IgnoreCase
        CaseSensitive
    End Enum

    Public Enum FolderKind
        Normal
        AlwaysDisplay
    End Enum

    ''' <summary>Stored by name as the topic filter that lets every topic through.</summary>
    Public Enum TopicFilter
        AllTopics
    End Enum

End Class
