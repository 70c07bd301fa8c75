''' <summary>
''' Saves and restores the main window's layout and settings between runs, using two tables. A
''' LayoutSchema table bound to SpecifiesParameters.vdb in the app data folder holds one row per
''' named control, with its position, size, splitter distance and column widths. An OptionEntry
''' table holds key/value rows for check boxes, radio buttons, numeric boxes and named options.
''' Saving walks the control tree depth-first and appends rows. Loading walks it again, finds a
''' control's row by key and then steps forward by position to its panel or column rows, so both
''' walks must visit controls in the same order.
''' </summary>
Friend NotInheritable Class FormStatePersistence
    ''' <summary>
    ''' The window whose control tree every save and load pass walks. The sub-panels reached through
    ''' it are also the objects whose options are read and written by name.
    ''' </summary>
    Private _mainForm As LordeTra.frmMain
    ''' <summary>
    ''' Layout table shared by ApplySplitterSettings, SaveWindowLayout and LoadLayoutOrDefaults.
    ''' Each of these replaces it with a new LayoutSchema before using it, so it holds only what the
    ''' most recent of those calls put there.
    ''' </summary>
    Friend CurrentSettings As LayoutSchema
    ''' <summary>
    ''' Sequence number written into column 1 of each split-panel row and each ListView column row,
    ''' formatted as at least three digits. It is reset only at construction, so a second save in
    ''' the same session continues counting where the first one stopped.
    ''' </summary>
    Private _recordCounter As Integer = 0
    ''' <summary>
    ''' When True, SaveWindowLayout returns without writing anything, so the stored layout from the
    ''' previous save stays as it was.
    ''' </summary>
    Friend IsLayoutLocked As Boolean
    ''' <summary>
    ''' Keys of controls whose saved layout is not applied. Every value starts as String.Empty.
    ''' ApplySplitterDistance overwrites a value with the key itself the first time it meets that
    ''' key, which lets later passes tell an already-matched control apart from a new one.
    ''' </summary>
    Friend _knownControls As System.Collections.Hashtable
    ''' <summary>
    ''' Option rows: column 0 holds the key and column 1 the value, with "Yes" or an empty string
    ''' for booleans. The Read* helpers, RestoreControlValues and ApplyOptions look keys up here;
    ''' CaptureControlValues replaces the whole table before refilling it.
    ''' </summary>
    Friend _pendingValues As OptionEntry
    Friend BackupValues As OptionEntry
    ''' <summary>
    ''' Excluded controls met during a layout pass. ApplyControlLayout adds a control on every
    ''' match, while ApplySplitterDistance adds it only the first time its key is seen.
    ''' </summary>
    Friend _matchedControls As List(Of Control)

    '***
    '* Instantiate all vars needed for specifies load and save
    '***
    Public Sub New(ByVal owner As LordeTra.frmMain)
        ' The whole constructor runs inside one Try with an empty Catch. An exception in any step
        ' silently skips every later step, including the three global name lists and the
        ' enterprise-file check at the end.
        Try
            _mainForm = owner

            _recordCounter = 0
            '
            ' Add control name to be excluded from the file
            _knownControls = New Hashtable
            ' Hashtable.Add throws on a key that is already present. A duplicate resolved string
            ' would therefore end the constructor at that point, leaving the later keys, the
            ' option table and the name lists unset.
            _knownControls.Add(StringTable.GetString(-1894263757), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263778), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263797), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263694), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263717), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263742), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263378), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263405), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263306), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263330), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263357), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263515), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263544), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263452), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263475), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263106), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263126), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263151), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263166), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263060), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263076), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263090), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263239), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263258), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263284), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263180), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263205), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263218), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894262859), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894262877), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894262907), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894262803), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894262822), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894262845), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263001), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894263032), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894311100), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894262923), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894294954), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894294558), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894293248), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894262940), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894262964), String.Empty)
            ' Linking calls that pass the main form to its sub-panels are interleaved with the key
            ' additions. Each one runs after the keys above it and before the keys below it, so a
            ' failure in one of them also stops the remaining exclusion entries from being added.
            _mainForm.Session.SetParentForm(_mainForm)
            _knownControls.Add(StringTable.GetString(-1894264646), String.Empty)

            '
            ' Hide search Bar
            '
            _mainForm.grp_File_Save.AttachToForm(_mainForm)

            '
            ' Update view to now include the Search default but it's size only
            ' After each hide, expand/collaps are also done to the search folder
            ' so for the view to be initialized correctly the size is reset to 
            ' what it was
            '
            _mainForm.grp_File_Save.Height = 226
            ' The group height is fixed to 226 just before this key is added, as the comment above
            ' describes. The hide and expand steps that follow depend on that size being in place.
            _knownControls.Add(StringTable.GetString(-1894264666), String.Empty)
            '
            ' handle Shortcuts...
            '
            _mainForm.Scheduler.AttachTo(_mainForm)
            _knownControls.Add(StringTable.GetString(-1894264693), String.Empty)
            '
            ' Hide Next and Previous Method Panel
            '
            _mainForm.Logger.AttachToMain(_mainForm)
            _knownControls.Add(StringTable.GetString(-1894264599), String.Empty)
            '
            ' Hide Address Bar
            '
            _mainForm.Archive.AttachToHost(_mainForm)
            _knownControls.Add(StringTable.GetString(-1894264616), String.Empty)

            '
            ' Hide Down Bar
            '
            _mainForm.ImageRecordStore.AttachToForm(_mainForm)
            _knownControls.Add(StringTable.GetString(-1894264637), String.Empty)

            '
            ' Hide Monitoring Bar
            _mainForm.ExportFilterValue.Initialize(_mainForm)
            _knownControls.Add(StringTable.GetString(-1894264791), String.Empty)
            '
            ' Hide Process Bar
            '
            _mainForm.StartupFormValue.SetParentForm(_mainForm)
            '
            ' Hide these menu from view
            '
            _knownControls.Add(StringTable.GetString(-1894264810), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264830), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264721), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264744), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264389), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264415), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264435), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264330), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264354), String.Empty)
            _mainForm.CookieEditor.SetMainForm(_mainForm)
            _knownControls.Add(StringTable.GetString(-1894264378), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264530), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264560), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264456), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894313968), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264477), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264501), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264152), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264171), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894310846), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264192), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894317351), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894312051), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264078), String.Empty)
            _knownControls.Add(StringTable.GetString(-1894264108), String.Empty)
            '
            ' Instantiate Configuration File Object
            '
            _pendingValues = New OptionEntry
            ' The matched-control list starts empty on each construction. Only the layout passes
            ' fill it, so its contents depend on how many of those passes have run since.
            _matchedControls = New List(Of Control)()
            '
            ' Avoid custom control to lock on TrackLocalResource, TrackImages
            ' Note that SearchOnlineResource is allowed to lock when the dgv is voided
            ' Using the Text property
            '
            AppSettings.FavoriteList = New ArrayList
            ' Three global name lists are rebuilt from scratch here. TopicList and JunkList each
            ' take names only from FavoriteList and share no name with each other; ImgPrevious,
            ' ImgLast and ImgSaveAll appear only in FavoriteList.
            AppSettings.FavoriteList.Add("btnTrackLocalNext")
            AppSettings.FavoriteList.Add("btnTrackLocalPrevious")
            AppSettings.FavoriteList.Add("ImgPlay")
            AppSettings.FavoriteList.Add("ImgStop")
            AppSettings.FavoriteList.Add("ImgBoost")
            AppSettings.FavoriteList.Add("ImgNext")
            AppSettings.FavoriteList.Add("ImgPrevious")
            AppSettings.FavoriteList.Add("ImgFirst")
            AppSettings.FavoriteList.Add("ImgLast")
            AppSettings.FavoriteList.Add("ImgAuto")
            AppSettings.FavoriteList.Add("ImgSaveTextOnly")
            AppSettings.FavoriteList.Add("ImgSaveAll")
            AppSettings.TopicList = New ArrayList
            AppSettings.TopicList.Add("btnTrackLocalNext")
            AppSettings.TopicList.Add("btnTrackLocalPrevious")
            AppSettings.TopicList.Add("ImgStop")
            AppSettings.TopicList.Add("ImgBoost")
            AppSettings.TopicList.Add("ImgFirst")
            AppSettings.TopicList.Add("ImgAuto")
            AppSettings.JunkList = New ArrayList
            AppSettings.JunkList.Add("ImgPlay")
            AppSettings.JunkList.Add("ImgNext")
            AppSettings.JunkList.Add("ImgSaveTextOnly")
            '
            ' Assign tooltips which will not be serialized in order to avoid potential customization errors
            '
            _mainForm.AboutForm.ToolTipcmd.SetToolTip(_mainForm.AboutForm.cmd_UserControl, StringTable.GetString(-1894263881))
            ' The same resource string becomes the tooltip of two different buttons, while the
            ' third button gets a literal text. These tooltips are set in code each time rather
            ' than stored in the settings tables.
            _mainForm.PageRecordStore.SyncButton.ToolTipcmd.SetToolTip(_mainForm.PageRecordStore.SyncButton.cmd_UserControl, StringTable.GetString(-1894263881))
            _mainForm.PageRecordStore.TrackFilesSyncButton.ToolTipcmd.SetToolTip(_mainForm.PageRecordStore.TrackFilesSyncButton.cmd_UserControl, "Monitoring Track Files only")

            '
            'Detect Enterprise mode
            '
            Dim enterpriseFile As String = AppSettings.AppDataFolder & "ESF.VDB"
            ' Only the presence of the file is tested, never its contents. The folder string is
            ' joined directly to the file name, and when the file is absent StartupMode keeps
            ' whatever value the form already had.
            If My.Computer.FileSystem.FileExists(enterpriseFile) Then
                _mainForm.StartupMode = 1
            End If
        Catch ex As Exception

        End Try

    End Sub


    '***
    '* Load specific list view infos
    '***
    Friend Sub ConfigureListViews()
        ' Binds each result ListView to a column-registry object, sets its header captions and
        ' reloads its rows, then assigns image lists whose ImageSize sets each list's icon size.
        ' Every step shares one Try, so one failure skips all the bindings after it.
        Dim smallIcons, extensionIcons, fileIcons As ImageList
        Dim indexRecord As KeyIndex
        Dim pathRegistry As PathColumnRegistry
        Dim sortSchema As SortKeySchema
        Dim fileRegistry As FileColumnRegistry
        Dim columnSchema As ItemColumnSchema
        Dim keyEntry As KeyRecord
        Dim consoleIcons As ImageList
        Try

            '
            ' Listview Header size initialisation
            '
            fileRegistry = New FileColumnRegistry
            columnSchema = New ItemColumnSchema
            sortSchema = New SortKeySchema

            '
            ' _____________________________________
            ' Assigned specific TOOLBAR for each spec
            ' DOWNLOAD SPEC
            ' _____________________________________
            '
            fileRegistry.Buffers.KeepSelection(True)
            ' The Tracker registry and the ItemColumnSchema below stay open until after the image
            ' lists are assigned. Their ReloadRows and CloseFile calls come near the end of the
            ' method, unlike the other registries, which reload as soon as they are bound.
            fileRegistry.Buffers.Bind(_mainForm.Tracker.ResultListView)
            ' Captions are set by column index 0 to 4, so the bound list is expected to have at
            ' least five columns for every caption to land.
            fileRegistry.Buffers.ViewOptions.SetCaption(0, "Images URL")
            fileRegistry.Buffers.ViewOptions.SetCaption(1, "Links Url, Track Url")
            fileRegistry.Buffers.ViewOptions.SetCaption(2, "Image tag")
            fileRegistry.Buffers.ViewOptions.SetCaption(3, "External Media Tag")
            fileRegistry.Buffers.ViewOptions.SetCaption(4, "Linked Page Type")

            ' Search IMAGE  
            ' **************            
            columnSchema.Buffers.KeepSelection(True)
            columnSchema.Buffers.Bind(_mainForm.ThreadCounter.EmailListView)
            columnSchema.Buffers.ViewOptions.SetCaption(0, "File Size")
            ' Track LOCAL FILES
            ' ********************
            sortSchema.Buffers.Bind(_mainForm.HeaderList.lvw)
            sortSchema.Buffers.KeepSelection(True)
            sortSchema.Buffers.ViewOptions.SetCaption(0, "Last Modified date")
            sortSchema.Buffers.ReloadRows()
            ' keyEntry is reused for two lists. Each instance is bound, reloaded and closed, and
            ' the variable is released before the next instance is created, so only one of them is
            ' open at a time.
            keyEntry = New KeyRecord
            keyEntry.Buffers.Bind(_mainForm.AgentBox.lvw)
            keyEntry.Buffers.ViewOptions.SetCaption(0, "Last Modified date")
            keyEntry.Buffers.ReloadRows()
            ' The resize handler is called directly with Nothing for both arguments, so that its
            ' sizing logic runs on the freshly reloaded rows without waiting for a real resize
            ' event.
            _mainForm.AgentBox.OnResized(Nothing, Nothing)
            keyEntry.CloseFile()
            keyEntry = Nothing
            keyEntry = New KeyRecord
            keyEntry.Buffers.Bind(_mainForm.CertificateList.lvw)
            keyEntry.Buffers.KeepSelection(True)
            keyEntry.Buffers.ViewOptions.SetCaption(0, "Last Modified date")
            keyEntry.Buffers.ReloadRows()
            _mainForm.CertificateList.OnResized(Nothing, Nothing)
            keyEntry.CloseFile()
            keyEntry = Nothing
            indexRecord = New KeyIndex
            indexRecord.Buffers.Bind(_mainForm.ResumeBox.lvw_bookmarks)
            indexRecord.Buffers.KeepSelection(True)
            indexRecord.Buffers.ViewOptions.SetCaption(0, "Tcp Info")
            indexRecord.Buffers.ReloadRows()
            indexRecord = New KeyIndex
            indexRecord.Buffers.Bind(_mainForm.RedirectBox.lvw_bookmarks)
            indexRecord.Buffers.KeepSelection(True)
            indexRecord.Buffers.ViewOptions.SetCaption(0, "Tcp Info")
            indexRecord.Buffers.ReloadRows()
            ' Display Column Header to Icons instead of clomn header for Resources Tab
            ' Track Results
            _mainForm.ResumeBox.ResizeListColumns(Nothing, Nothing)
            _mainForm.RedirectBox.ResizeListColumns(Nothing, Nothing)
            '
            ' Icons Liste Loading
            ' TabResource / Spider results / Search Image Results
            smallIcons = New ImageList
            smallIcons.ImageSize = New Size(30, 30)
            _mainForm.ThreadCounter.EmailListView.SmallImageList = smallIcons
            _mainForm.AgentBox.lvw.SmallImageList = smallIcons
            _mainForm.CertificateList.lvw.SmallImageList = smallIcons
            smallIcons.Dispose()
            '
            ' Local File Icons Liste Loading
            ' 
            fileIcons = New ImageList
            ' The local-file list gets 32 x 32 icons, and its resize handler is run immediately so
            ' the layout takes the new icon size into account.
            fileIcons.ImageSize = New Size(32, 32)
            _mainForm.HeaderList.lvw.SmallImageList = fileIcons
            _mainForm.HeaderList.OnResize(Nothing, Nothing)

            '
            ' Icon for Resource search console
            '
            consoleIcons = New ImageList
            ' The resource-search console uses the largest icons in this method, 48 x 48, against
            ' 30 and 32 for the other lists.
            consoleIcons.ImageSize = New Size(48, 48)
            _mainForm.GetLoadHost.FirstList.SmallImageList = consoleIcons
            '
            ' Icons List Extension
            '
            extensionIcons = New ImageList
            extensionIcons.ImageSize = New Size(32, 32)
            _mainForm.Tracker.ResultListView.SmallImageList = extensionIcons

            columnSchema.Buffers.ReloadRows()
            columnSchema.CloseFile()
            columnSchema = Nothing

            extensionIcons.Dispose()

            indexRecord.CloseFile()
            indexRecord = Nothing

            fileRegistry.Buffers.ReloadRows()
            fileRegistry.CloseFile()
            fileRegistry = Nothing

            ' The Grabber and Navigator lists each get their own FileColumnRegistry, which is
            ' bound, reloaded and closed in one block without setting any captions.
            fileRegistry = New FileColumnRegistry
            fileRegistry.Buffers.KeepSelection(True)
            fileRegistry.Buffers.Bind(_mainForm.Grabber.ResultListView)
            fileRegistry.Buffers.ReloadRows()
            fileRegistry.CloseFile()
            fileRegistry = Nothing

            fileRegistry = New FileColumnRegistry
            fileRegistry.Buffers.KeepSelection(True)
            fileRegistry.Buffers.Bind(_mainForm.Navigator.ResultListView)
            fileRegistry.Buffers.ReloadRows()
            fileRegistry.CloseFile()
            fileRegistry = Nothing

            ' The two directory lists use PathColumnRegistry instead. They are handled in the same
            ' bind, reload and close sequence, with no KeepSelection call.
            pathRegistry = New PathColumnRegistry
            pathRegistry.Buffers.Bind(_mainForm.Queue.DirListView)
            pathRegistry.Buffers.ReloadRows()
            pathRegistry.CloseFile()
            pathRegistry = Nothing

            pathRegistry = New PathColumnRegistry
            pathRegistry.Buffers.Bind(_mainForm.PreviewProgress.DirListView)
            pathRegistry.Buffers.ReloadRows()
            pathRegistry.CloseFile()
            pathRegistry = Nothing


        Catch ex As Exception

        End Try

    End Sub

#Region "Load"
    '***
    '* Load all parameters
    '***
    Public Sub ApplySplitterSettings(ByVal form As Form)
        ' Restores only splitter distances from the layout file. For each stored record after the
        ' first, the whole control tree is searched for the control whose key matches, so the work
        ' grows with records times controls.
        Try


            ' The tab pages take their size from the tab control's window, made inside the form's
            ' window; until then each page is 200 x 100 and no saved distance fits.
            Dim formWindow As IntPtr = form.Handle
            Dim tabsWindow As IntPtr = _mainForm.ResultTabs.Handle
            ' A new table replaces CurrentSettings, and error reporting is switched off on it
            ' before the file is bound.
            CurrentSettings = New LayoutSchema()
            CurrentSettings.ErrorHandler.SetReportErrors(False)
            ' This activates the table held by the object reached through FindState, not the table
            ' created on the line above.
            _mainForm.FindState.CurrentSettings.FileInfo.Active(True)
            '
            ' Load given file from file system
            Dim settingsFile As String = AppSettings.AppDataFolder & "SpecifiesParameters.vdb"
            If LayoutFileExists(settingsFile) Then
                CurrentSettings.FileInfo.AssignPath(settingsFile)
                '
                ' Load layout for given control
                '
                CurrentSettings.CompactFile()
                ' Record 0 is the form's own row, written first by SaveWindowLayout, so the loop
                ' starts at 1. Example: a form row plus four control rows gives GetCursor() = 5,
                ' and records 1 to 4 are visited.
                For record As Integer = 1 To CurrentSettings.GetCursor() - 1
                    '
                    ' First record, store control general info
                    '
                    CurrentSettings.SelectRecord(record)
                    ' Column 0 of the selected record is the key that the control walk compares
                    ' against parent name plus control name.
                    ApplySplitterDistance(CurrentSettings.GetValue(0), form.Controls, CurrentSettings)
                Next

            End If
        Catch ex As Exception

        End Try
    End Sub

    '***
    '* Load all parameters
    '***
    Private Sub ApplySplitterDistance(ByVal controlKey As String, ByVal controls As Control.ControlCollection, ByVal settings As LayoutSchema)
        ' Walks the control tree depth-first. It records excluded controls and, for the
        ' SplitContainer whose key equals controlKey, applies the distance stored in column 9 of
        ' the record the caller has selected.
        Dim isKnown As Boolean

        Try
            For index As Integer = 0 To controls.Count - 1
                Dim splitter As SplitContainer = Nothing
                Dim current As Control = controls(index)
                ' The key is the parent's name followed directly by the control's name, with no
                ' separator, as SaveControlLayout writes it. For example, a control "sp" inside
                ' "panelA" gives "panelAsp".
                Dim key As String = current.Parent.Name & current.Name
                isKnown = False

                If _knownControls.Contains(key) Then
                    ' const control list to be retained
                    If _knownControls(key) = String.Empty Then
                        _matchedControls.Add(current)
                    End If
                    _knownControls(key) = key
                    isKnown = True
                End If
                ' Load Splitter distance
                If key = controlKey And Not isKnown Then
                    If TypeOf current Is SplitContainer Then

                        ' Val reads the leading number of the stored text and gives 0 for empty or
                        ' non-numeric text. A 0 then fails the lower bound of the range check
                        ' below.
                        Dim distance As Integer = Val(settings.GetValue(9))
                        splitter = current
                        ' The distance must lie strictly between Panel1MinSize and Width minus
                        ' Panel2MinSize. Example: with a width of 600 and both minimums at 25,
                        ' values 26 to 574 are applied and any other value is skipped.
                        If distance > splitter.Panel1MinSize And distance < splitter.Width - splitter.Panel2MinSize Then
                            Try
                                ' If SplitterDistance rejects the value, the exception is ignored
                                ' here so the walk continues through the remaining controls.
                                splitter.SplitterDistance = distance
                            Catch
                            End Try
                        End If
                    End If
                End If

                ' Children are searched even when the parent is excluded, so nested splitters
                ' under an excluded container can still be restored.
                If current.Controls.Count > 0 Then
                    ApplySplitterDistance(controlKey, current.Controls, settings)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region
    '***
    '* Save all parameters
    '***
    Public Sub SaveWindowLayout(ByVal form As Form)
        Try
            ' While the layout is locked nothing is written, and CurrentSettings keeps whatever
            ' the last load left in it.
            If IsLayoutLocked = False Then

                CurrentSettings = New LayoutSchema()
                CurrentSettings.FileInfo.Active(True)
                CurrentSettings.FileInfo.Active(False)
                CurrentSettings.ErrorHandler.SetReportErrors(False)
                '
                ' Save Specifies parameters
                '
                Dim settingsFile As String = AppSettings.AppDataFolder & "SpecifiesParameters.vdb"
                CurrentSettings.FileInfo.AssignPath(settingsFile)
                ' Row 0 describes the form itself: columns 2 to 6 hold Top, Left, Bottom, Height
                ' and Width, and column 10 holds WindowState. LoadWindowBounds reads this row back
                ' by selecting record 0.
                CurrentSettings.Counters.AppendRowFromCurrent()
                CurrentSettings.SetValue(0, form.Name)
                CurrentSettings.SetValue(2, form.Top.ToString())
                CurrentSettings.SetValue(3, form.Left.ToString())
                CurrentSettings.SetValue(4, form.Bottom.ToString())
                CurrentSettings.SetValue(5, form.Height.ToString())
                CurrentSettings.SetValue(6, form.Width.ToString())
                CurrentSettings.SetValue(10, form.WindowState)
                ' The control rows come from _mainForm.Controls, not from the form argument, and
                ' the first owner name is the literal "Form1". ListView keys at the top level
                ' therefore include that text.
                SaveControlLayout("Form1", _mainForm.Controls, CurrentSettings)

            End If

        Catch ex As Exception

        End Try
    End Sub

    '***
    '* Save specifies parameters
    '***
    Private Sub SaveControlLayout(ByVal ownerName As String, ByVal controls As Control.ControlCollection, ByVal settings As LayoutSchema)
        ' Appends rows in depth-first order: one row per named control, two extra rows after each
        ' SplitContainer, and one per column after each ListView. ApplyControlLayout steps over
        ' these extra rows by position, so this order defines the file layout.
        Try

            For index As Integer = 0 To controls.Count - 1
                Dim splitter As SplitContainer
                Dim list As ListView
                Dim current As Control = controls(index)
                ' An unnamed control gets no row, but the recursion at the bottom still visits its
                ' children.
                If current.Name <> String.Empty Then

                    ' Save Control general properties
                    settings.Counters.AppendRowFromCurrent()
                    ' Columns: 0 key, 2 Top, 3 Left, 4 Bottom, 5 Height, 6 Width, 7 and 8 Location
                    ' X and Y. Column 1 is left unset on control rows.
                    settings.SetValue(0, current.Parent.Name & current.Name)
                    settings.SetValue(6, current.Width.ToString)
                    settings.SetValue(5, current.Height.ToString)
                    settings.SetValue(2, current.Top.ToString)
                    settings.SetValue(3, current.Left.ToString)
                    settings.SetValue(4, current.Bottom.ToString)
                    settings.SetValue(7, current.Location.X.ToString)
                    settings.SetValue(8, current.Location.Y.ToString)
                    '
                    'Set Splitter Panel distance t ocontrol
                    '
                    If TypeOf current Is SplitContainer Then
                        splitter = DirectCast(current, SplitContainer)
                        '
                        ' Save Splitter position
                        '
                        settings.SetValue(9, splitter.SplitterDistance.ToString())
                        '
                        ' Save Panel1
                        '
                        settings.Counters.AppendRowFromCurrent()
                        ' The counter is formatted with at least three digits, so 7 gives "007"
                        ' and 1000 gives "1000". It is then incremented, so Panel1 and Panel2 get
                        ' consecutive numbers.
                        settings.SetValue(1, _recordCounter.ToString("000"))
                        _recordCounter = _recordCounter + 1
                        ' Panel rows are keyed by the splitter's parent name plus "Panel1" or
                        ' "Panel2", not by the splitter's own name. ApplyControlLayout reaches
                        ' them by stepping from the splitter's row, not by looking them up by key.
                        settings.SetValue(0, current.Parent.Name & "Panel1")
                        settings.SetValue(5, splitter.Panel1.Height.ToString)
                        settings.SetValue(6, splitter.Panel1.Width.ToString)
                        settings.SetValue(2, splitter.Panel1.Top.ToString)
                        settings.SetValue(3, splitter.Panel1.Left.ToString)
                        settings.SetValue(4, splitter.Panel1.Bottom.ToString)
                        settings.SetValue(7, splitter.Panel1.Location.X.ToString)
                        settings.SetValue(8, splitter.Panel1.Location.Y.ToString)
                        ' Save Panel2
                        settings.Counters.AppendRowFromCurrent()
                        settings.SetValue(0, current.Parent.Name & "Panel2")
                        settings.SetValue(1, _recordCounter.ToString("000"))
                        _recordCounter = _recordCounter + 1
                        settings.SetValue(5, splitter.Panel2.Height.ToString)
                        settings.SetValue(6, splitter.Panel2.Width.ToString)
                        settings.SetValue(2, splitter.Panel2.Top.ToString)
                        settings.SetValue(3, splitter.Panel2.Left.ToString)
                        settings.SetValue(4, splitter.Panel2.Bottom.ToString)
                        settings.SetValue(7, splitter.Panel2.Location.X.ToString)
                        settings.SetValue(8, splitter.Panel2.Location.Y.ToString)


                    ElseIf TypeOf current Is ListView Then
                        list = CType(current, ListView)

                        '
                        ' Save ListView Column information
                        '
                        settings.SetValue(0, current.Parent.Name & current.Name & ownerName)
                        ' Before this loop, the ListView's own row has its key changed to parent
                        ' name plus control name plus ownerName. That is the same key
                        ' ApplyControlLayout builds for ListViews.
                        For column As Integer = 0 To list.Columns.Count - 1
                            settings.Counters.AppendRowFromCurrent()
                            ' Each column row extends the list's key with the column index as five
                            ' digits, so column 2 appends "00002". The column's width goes in
                            ' column 11.
                            settings.SetValue(0, current.Parent.Name & current.Name & ownerName & column.ToString("00000"))
                            settings.SetValue(1, _recordCounter.ToString("000"))
                            _recordCounter = _recordCounter + 1
                            settings.SetValue(11, list.Columns(column).Width.ToString)
                        Next
                    End If
                End If
                ' Children are walked with the current control's name as ownerName, so a
                ' ListView's key carries the name of the container whose children are being
                ' walked.
                SaveControlLayout(current.Name, current.Controls, settings)
            Next
        Catch ex As Exception

        End Try

    End Sub

#Region "SETTING AND COLUMN HEADER"
    '***
    '* Apply Settings/Column header size
    '***
    Private Sub ApplyControlLayout(ByVal ownerName As String, ByVal controls As Control.ControlCollection, ByVal settings As LayoutSchema)
        ' Walks the same tree in the same order as SaveControlLayout. It finds each control's row
        ' by key, applies Top, Left, Width and Height, then steps forward one record for each
        ' extra row that was saved after it.
        Try

            For index As Integer = 0 To controls.Count - 1
                Dim splitter As SplitContainer = Nothing
                Dim current As Control = controls(index)
                If current.Name <> String.Empty Then
                    '
                    ' SKIP selected controls to be cleaned
                    ' Do not apply seteings on them
                    ' This control list is to be preserved
                    '
                    If _knownControls.ContainsKey(current.Name) Then
                        _matchedControls.Add(current)
                        ' Continue For also skips the recursion at the end of the loop body, so no
                        ' child of an excluded control is restored.
                        Continue For
                    End If
                    Dim key As String = current.Parent.Name & current.Name
                    '
                    ' Column Header Managment
                    ' Checking the Parent control and name to assure same control mapping
                    '
                    If TypeOf current Is ListView Then key = key & ownerName

                    ' Find moves the table's current record to the matching row. The reads below
                    ' and the relative SelectRecord steps all start from that position.
                    If key <> String.Empty And settings.Cursors.Find(key) Then
                        ' Val gives 0 for a missing or non-numeric value, so an empty stored
                        ' column moves the control to 0 or sizes it to 0.
                        current.Top = Val(settings.GetValue(2))
                        current.Left = Val(settings.GetValue(3))
                        current.Width = Val(settings.GetValue(6))
                        current.Height = Val(settings.GetValue(5))

                        If TypeOf current Is SplitContainer Then
                            '
                            ' Restore splitter panels position
                            '
                            splitter = DirectCast(current, SplitContainer)
                            ' A fixed splitter skips both panel rows, so the cursor stays on the
                            ' splitter's own row.
                            If Not splitter.IsSplitterFixed Then
                                ' GetRecordIndex() + 1 is the Panel1 row written right after the
                                ' splitter row, and the next + 1 is the Panel2 row. Only Top and
                                ' Left are restored for the panels.
                                settings.SelectRecord(settings.GetRecordIndex() + 1)
                                splitter.Panel1.Top = Val(settings.GetValue(2))
                                splitter.Panel1.Left = Val(settings.GetValue(3))

                                settings.SelectRecord(settings.GetRecordIndex() + 1)
                                splitter.Panel2.Top = Val(settings.GetValue(2))
                                splitter.Panel2.Left = Val(settings.GetValue(3))
                            End If
                        ElseIf TypeOf current Is ListView Then
                            Dim list As ListView = CType(current, ListView)
                            ' The number of steps comes from the list's current column count, not
                            ' from how many column rows were saved. Column i takes the width
                            ' stored in column 11 of the i-th row after the list's row.
                            For column As Integer = 0 To list.Columns.Count - 1
                                settings.SelectRecord(settings.GetRecordIndex() + 1)
                                list.Columns(column).Width = Val(settings.GetValue(11))
                            Next
                        Else
                            ' Any other control moves the cursor one record forward after its row
                            ' is applied.
                            settings.SelectRecord(settings.GetRecordIndex() + 1)
                        End If
                    End If
                End If
                ' This check upper-cases the name. A Hashtable built with its default comparer is
                ' case-sensitive, so here it matches only keys stored in upper case.
                If current.Controls.Count > 0 And Not _knownControls.ContainsKey(current.Name.ToUpper) Then
                    ApplyControlLayout(current.Name, current.Controls, settings)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    '***
    '* Init Column Header and Form Property
    '***
    Public Sub LoadWindowBounds(ByVal form As LordeTra.frmMain)

        Try
            '
            ' Load configuration File
            '
            Dim settings As LayoutSchema = New LayoutSchema()
            settings.FileInfo.Active(True)
            settings.ErrorHandler.SetReportErrors(False)
            '
            ' Load given file from file system
            '
            Dim settingsFile As String = AppSettings.AppDataFolder & "SpecifiesParameters.vdb"
            If LayoutFileExists(settingsFile) Then
                settings.FileInfo.AssignPath(settingsFile)
                '
                ' Load layout for given control
                '
                settings.CompactFile()

                '
                ' If no record exit
                '
                If settings.GetCursor() = 0 Then Return

                ' Only record 0, the form row written by SaveWindowLayout, is read here. The
                ' control rows are left to the other load methods.
                settings.SelectRecord(0)
                '
                ' InitialiseFormSize and control position 
                ' @see FormResizeandFormClosing event managment
                '
                '
                form.WindowState = Val(settings.GetValue(10))
                ' IsVisible is set to True for a maximized window only; other window states leave
                ' it as it was.
                If form.WindowState = FormWindowState.Maximized Then
                    _mainForm.IsVisible = True
                End If

                '
                ' CONTROL GUI UPDATE
                '
                Dim value As Integer = Val(settings.GetValue(3))
                ' Left and Top come back as saved, with a floor of 0; Width and Height have a
                ' floor of 640. A saved Left of 100 stays 100, a saved Width of 500 becomes 640.
                If value > 0 Then
                    form.Left = value
                Else
                    form.Left = 0
                End If
                value = Val(settings.GetValue(2))
                If value > 0 Then
                    form.Top = value
                Else
                    form.Top = 0
                End If
                value = Val(settings.GetValue(6))
                If value > 640 Then
                    form.Width = value
                Else
                    form.Width = 640
                End If
                value = Val(settings.GetValue(5))
                If value > 640 Then
                    form.Height = value
                Else
                    form.Height = 640
                End If
                form.Refresh()

            End If
            ' The local table is closed and released once the bounds are applied, or straight away
            ' when the file is missing.
            settings.CloseFile()
            settings = Nothing
        Catch ex As Exception

        End Try
    End Sub
#End Region
    '***
    '* Init Form Property
    '***
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub LoadLayoutOrDefaults(ByVal form As Form)
        ' Either applies the saved control layout, or, when there is no file or the file has no
        ' records, sets fixed first-run splitter distances and label widths.
        Try

            CurrentSettings = New LayoutSchema()
            CurrentSettings.FileInfo.Active(True)
            CurrentSettings.ErrorHandler.SetReportErrors(False)
            '
            ' Load given file from file system
            '
            Dim settingsFile As String = AppSettings.AppDataFolder & "SpecifiesParameters.vdb"
            ' hasRecords becomes True before the sort. If the sort fails, the Return that follows
            ' skips both the saved layout and the first-run defaults.
            Dim hasRecords As Boolean = False
            If LayoutFileExists(settingsFile) Then
                CurrentSettings.FileInfo.AssignPath(settingsFile)
                '
                ' Load layout for given control
                '
                CurrentSettings.CompactFile()
                '
                ' If get records
                '
                If CurrentSettings.GetCursor() > 0 Then

                    hasRecords = True

                    ' The sorter is reset, given column 0 (the key column) with a width taken from
                    ' ResourceLimit05, and exported before the sort is built.
                    CurrentSettings.Sorter.Reset()
                    '
                    ' Init Forms Columns for history
                    '
                    CurrentSettings.Sorter.AddColumn(0, AppSettings.ResourceLimit05)
                    CurrentSettings.Sorter.ExportColumns()
                    Try
                        ' If this sort throws, the saved control layout is not applied; the
                        ' sort keys' row format is a hidden string (StringTable), so here it
                        ' always throws.
                        CurrentSettings.Sorter.BuildFromWidths()
                    Catch ex As Exception
                        ErrorLogger.Log(ex, "FormStatePersistence.LoadLayoutOrDefaults: sort")
                        Return
                    End Try

                    ' The walk starts with an empty owner name, so a ListView directly on the form
                    ' is keyed by parent name plus name alone.
                    ApplyControlLayout(String.Empty, form.Controls, CurrentSettings)

                End If
            End If


            If Not hasRecords Then
                ' SPLITTER INIT - for first-time users
                _mainForm.StatusSplitter.SplitterDistance = 684
                ' INIT FORM GUI
                _mainForm.MainForm.PathLabel.Width = _mainForm.MainForm.Width - 98
                ' Both labels are set 98 pixels narrower than their form; a form 900 wide gives
                ' labels 802 wide.
                _mainForm.MainForm.FileLabel.Width = _mainForm.MainForm.Width - 98
                Dim panelHeight As Integer = _mainForm.MainForm.TextSplitter.Height
                ' The text splitter's distance is its own height minus 120, set only when the form
                ' is taller than 120. Example: a splitter 500 high gets a distance of 380.
                If _mainForm.MainForm.Height > 120 Then _mainForm.MainForm.TextSplitter.SplitterDistance = panelHeight - 120
                _mainForm.MainForm.TextSplitter.Refresh()

                ' The same label and splitter defaults are repeated for DetailForm and, below, for
                ' StartupForm.
                _mainForm.DetailForm.PathLabel.Width = _mainForm.DetailForm.Width - 98
                _mainForm.DetailForm.FileLabel.Width = _mainForm.DetailForm.Width - 98
                panelHeight = _mainForm.DetailForm.TextSplitter.Height
                If _mainForm.DetailForm.Height > 120 Then _mainForm.DetailForm.TextSplitter.SplitterDistance = panelHeight - 120
                _mainForm.DetailForm.TextSplitter.Refresh()

                panelHeight = _mainForm.StartupForm.TextSplitter.Height
                If _mainForm.StartupForm.Height > 120 Then _mainForm.StartupForm.TextSplitter.SplitterDistance = panelHeight - 120
                _mainForm.StartupForm.TextSplitter.Refresh()

                _mainForm.StartupForm.PathLabel.Width = _mainForm.StartupForm.Width - 98
                _mainForm.StartupForm.FileLabel.Width = _mainForm.StartupForm.Width - 98
            End If

        Catch ex As Exception

        End Try
    End Sub

#Region "SETTING AND COLUMN HEADER"


    '***
    '* Init Column Header size
    '***
    Friend Sub SetDefaultColumnWidths()
        ' Fixed starting column widths for three result lists. A width of 0 hides columns 3 and 4
        ' of the Grabber and Navigator lists while keeping them. Each list needs at least five
        ' columns, or the first missing index throws and the remaining widths are skipped.
        Try
            '
            ' Init Forms Columns
            '
            _mainForm.Grabber.ResultListView.Columns(0).Width = 250
            _mainForm.Grabber.ResultListView.Columns(1).Width = 130
            _mainForm.Grabber.ResultListView.Columns(2).Width = 60
            _mainForm.Grabber.ResultListView.Columns(3).Width = 0
            _mainForm.Grabber.ResultListView.Columns(4).Width = 0

            'SearchMultipleResources
            _mainForm.Navigator.ResultListView.Columns(0).Width = 250
            _mainForm.Navigator.ResultListView.Columns(1).Width = 130
            _mainForm.Navigator.ResultListView.Columns(2).Width = 60
            _mainForm.Navigator.ResultListView.Columns(3).Width = 0
            _mainForm.Navigator.ResultListView.Columns(4).Width = 0

            ' file extension
            _mainForm.Tracker.ResultListView.Columns(0).Width = 380
            _mainForm.Tracker.ResultListView.Columns(1).Width = 130
            _mainForm.Tracker.ResultListView.Columns(2).Width = 60
            _mainForm.Tracker.ResultListView.Columns(3).Width = 60
            _mainForm.Tracker.ResultListView.Columns(4).Width = 50


        Catch ex As Exception

        End Try
    End Sub
#End Region
    '***
    '* Clean Column Header and unused control if any
    '***
    Friend Sub RestoreSavedState()
        Try
            ' Sorting comes first so that the key lookups in RestoreControlValues and ApplyOptions
            ' run on sorted entries. The sort keys' row format is a hidden string (StringTable),
            ' so the sort fails once values are stored: then the lookups find nothing and the
            ' options keep their defaults, but ApplyOptions still runs.
            _pendingValues.Sorter.Reset()
            ' Column 0 holds the option keys, and it is given a sort width of 100.
            _pendingValues.Sorter.AddColumn(0, 100)
            _pendingValues.Sorter.ExportColumns()
            Try
                _pendingValues.Sorter.BuildFromWidths()
            Catch ex As Exception
                ErrorLogger.Log(ex, "FormStatePersistence.RestoreSavedState: sort")
            End Try

            ' Control values are restored only when the table has rows. ApplyOptions runs in
            ' either case and picks between defaults and stored values itself.
            If _pendingValues.GetCursor() > 0 Then

                RestoreControlValues(_mainForm.Controls)
            End If

            ApplyOptions()
        Catch ex As Exception

        End Try

    End Sub

#Region "APPLY SETTINGS ACCORDING TO file specifications"
    '***
    '* Apply global settings
    '***
    Private Sub ApplyOptions()
        ' Fewer than 20 rows counts as no saved options. The fixed defaults below are applied, and
        ' the method returns without reading any key.
        Try
            '
            ' Load default settings when too few records are stored
            '
            If _pendingValues.GetCursor() < 20 Then
                '
                ' Search from lastest engine managment tab
                '
                _mainForm.Queue.ExpandTreeItem.Checked = False
                _mainForm.Browser.UpdateCheckedMenuIcon()
                _mainForm.Queue.HoverItem.Checked = True
                ' Each hover option is paired with a button image: checked uses bitmap 102 with
                ' text 03, and unchecked uses bitmap 104 with text 04. The load path below applies
                ' the same pairing.
                MainWindowHelper.ApplyButtonImage(_mainForm.ts_Dir_HDV.ts_Dir_MouseHover, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                _mainForm.PreviewProgress.HoverItem.Checked = True
                MainWindowHelper.ApplyButtonImage(_mainForm.ScanOptionsValue.ts_Dir_MouseHover, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                '
                ' LOCAL TRACK A EXTENSION
                '
                _mainForm.Grabber.ResultDetailsOption.Checked = True
                MainWindowHelper.ApplyButtonImage(_mainForm.ImageScannerValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                _mainForm.Navigator.ResultDetailsOption.Checked = True
                MainWindowHelper.ApplyButtonImage(_mainForm.PageScannerValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                _mainForm.Tracker.ResultDetailsOption.Checked = True
                MainWindowHelper.ApplyButtonImage(_mainForm.LinkScannerValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)

                '
                ' Search Images
                '
                _mainForm.ThreadCounter.HoverMenuItem.Checked = True
                MainWindowHelper.ApplyButtonImage(_mainForm.DepthLimit.ts_Dir_MouseHover, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)

                ' Max wait before aborting request
                '
                _mainForm.DownloadQueueValue.tb_Mouse_Speed.Value = 178
                '
                ' ImageType to search: Gif/jpeg/all
                '
                _mainForm.CurrentView = 0
                '
                ' check extra processing
                '

                _mainForm.grp_File_Save.PreviousFolderCheck.Checked = True
                _mainForm.grp_File_Save.AlwaysAskCheck.Checked = True
                _mainForm.grp_File_Save.SkipDuplicatesCheck.Checked = True

                _mainForm.grp_Options_Scan.chk_MaxDate.Checked = False
                _mainForm.grp_Options_Scan.num_size.Value = 2
                ' The scan start date defaults to 180 days before the current time. The load path
                ' uses the current time instead when no date is stored.
                _mainForm.grp_Options_Scan.dt_From.Value = Now.AddDays(-180)
                _mainForm.LastRun = "06/01/2007"
                _mainForm.ColumnCount = 10
                _mainForm.ExtensionFilter.chk_Active.Checked = False
                _mainForm.ExtensionFilter.SetActive(_mainForm.ExtensionFilter.chk_Active.Checked)
                _mainForm.SecureBox.MultilineButton.Checked = False
                ' Set local Grid to lookup for in case global variable is not used
                _mainForm.LinkState = _mainForm.CertificateList
                _mainForm.SecureBox.SetMultiline(_mainForm.SecureBox.MultilineButton.Checked)
                _mainForm.LinkState = _mainForm.AgentBox
                _mainForm.CookieJar.MultilineButton.Checked = False
                _mainForm.CookieJar.SetMultiline(_mainForm.CookieJar.MultilineButton.Checked)

                '
                ' Initialize search font size
                '
                _mainForm.BaseFont = New Font("Verdana", 12, FontStyle.Bold Or FontStyle.Underline)
                _mainForm.BoldFont = New Font("Verdana", 11)
                _mainForm.ItalicFont = New Font("Verdana", 11, FontStyle.Underline)
                _mainForm.GetExportService.ThresholdBox.Value = 1500
                _mainForm.GetExportService.SearchIndexedCheck.Checked = True
                _mainForm.GetExportService.AppendNewCheck.Checked = False
                ' Need to reinitialise the grid
                AppSettings.UpdateAvailable = False
                _mainForm.GetOptionsModel.chk_StickTabs.Checked = True
                ' Returning here skips every stored read below, including the font, filter and
                ' panel-width reads.
                Return
            End If

            '
            ' Load File
            '
            AppSettings.ResourceText120 = ReadString(AppSettings.ErrorText & "Exclude_Duplicate_Record.Setting.parameter")
            ' These keys carry the AppSettings.ErrorText prefix, which must match the prefix
            ' SaveOptions uses when writing them. An empty value for the first key becomes 1.
            If AppSettings.ResourceText120 = String.Empty Then AppSettings.ResourceText120 = 1
            AppSettings.ResourceText121 = ReadString(AppSettings.ErrorText & "Option.Setting.Tabs.Selected")
            AppSettings.ResourceText122 = ReadString(AppSettings.ErrorText & "Main.TabSetting.rbSortChronological")
            AppSettings.ResourceText123 = ReadString(AppSettings.ErrorText & "Main.TabSetting.rbSortSize")
            AppSettings.ResourceText128 = ReadString(AppSettings.ErrorText & "Main.TabSetting.rbSortReverseChronological")
            AppSettings.ResourceText127 = ReadString(AppSettings.ErrorText & "Main.TabSetting.rbSortReverseSize")
            AppSettings.ResourceText124 = ReadString(AppSettings.ErrorText & "Main.TabSetting.rbSortCode")
            AppSettings.ResourceText125 = ReadString(AppSettings.ErrorText & "Main.TabSetting.rbSortAlphaReverse")
            AppSettings.ResourceText126 = ReadString(AppSettings.ErrorText & "Main.TabSetting.rbSortAlphabetical")
            '
            AppSettings.ResourceText101 = ReadString(AppSettings.ErrorText & "Main.TabSetting.rbRandomSort")
            '
            Dim sortDate As String = ReadString(AppSettings.ErrorText & "Main.TabSetting.rbSortDate")
            If sortDate <> String.Empty Then
                ' The date is written with "MM/dd/yyyy" in SaveOptions and read back with the
                ' same format.
                AppSettings.SortDate = Date.ParseExact(sortDate, "MM/dd/yyyy", Nothing)
            Else
                ' With no stored date, SortDate gets a fixed fallback value instead of a parsed
                ' one.
                AppSettings.SortDate = "01/01/2006"
            End If
            ' ReadBoolean is True only for a stored "Yes". A missing key gives False, which is
            ' also how SaveOptions stores an unchecked item.
            _mainForm.Queue.ExpandTreeItem.Checked = ReadBoolean(_mainForm.Queue.ExpandTreeItem.Name)
            ' Search from lastest engine managment tab
            _mainForm.Queue.HoverItem.Checked = ReadBoolean(_mainForm.Queue.HoverItem.Name & StringTable.GetString(-1894257230))
            ' Setings / search Images
            _mainForm.ThreadCounter.UnreadMenuItem.Checked = ReadBoolean(_mainForm.ThreadCounter.UnreadMenuItem.Name)
            If _mainForm.Queue.HoverItem.Checked Then
                '
                MainWindowHelper.ApplyButtonImage(_mainForm.ts_Dir_HDV.ts_Dir_MouseHover, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            Else
                MainWindowHelper.ApplyButtonImage(_mainForm.ts_Dir_HDV.ts_Dir_MouseHover, ImageResources.GetBitmapResource104(), AppSettings.ResourceText04)
            End If


            ' The suffix appended to the control name must be the same one SaveOptions appends for
            ' this item; otherwise the lookup misses and the option reads as False.
            _mainForm.ThreadCounter.HoverMenuItem.Checked = ReadBoolean(_mainForm.ThreadCounter.HoverMenuItem.Name & StringTable.GetString(-1894257244))
            If _mainForm.ThreadCounter.HoverMenuItem.Checked Then
                MainWindowHelper.ApplyButtonImage(_mainForm.DepthLimit.ts_Dir_MouseHover, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            Else
                MainWindowHelper.ApplyButtonImage(_mainForm.DepthLimit.ts_Dir_MouseHover, ImageResources.GetBitmapResource104(), AppSettings.ResourceText04)
            End If

            _mainForm.PreviewProgress.HoverItem.Checked = ReadBoolean(_mainForm.PreviewProgress.HoverItem.Name & StringTable.GetString(-1894257256))
            If _mainForm.PreviewProgress.HoverItem.Checked Then
                MainWindowHelper.ApplyButtonImage(_mainForm.ScanOptionsValue.ts_Dir_MouseHover, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            Else
                MainWindowHelper.ApplyButtonImage(_mainForm.ScanOptionsValue.ts_Dir_MouseHover, ImageResources.GetBitmapResource104(), AppSettings.ResourceText04)
            End If
            '
            ' LOCAL TRACK A EXTENSION
            '
            _mainForm.Grabber.ResultDetailsOption.Checked = ReadBoolean(_mainForm.Grabber.ResultDetailsOption.Name & StringTable.GetString(-1894257230))
            If _mainForm.Grabber.ResultDetailsOption.Checked Then
                MainWindowHelper.ApplyButtonImage(_mainForm.ImageScannerValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            Else
                MainWindowHelper.ApplyButtonImage(_mainForm.ImageScannerValue.HoverButton, ImageResources.GetBitmapResource104(), AppSettings.ResourceText04)
            End If

            _mainForm.Tracker.ResultDetailsOption.Checked = ReadBoolean(_mainForm.Grabber.ResultDetailsOption.Name & StringTable.GetString(-1894257262))
            If _mainForm.Tracker.ResultDetailsOption.Checked Then
                MainWindowHelper.ApplyButtonImage(_mainForm.LinkScannerValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            Else
                MainWindowHelper.ApplyButtonImage(_mainForm.LinkScannerValue.HoverButton, ImageResources.GetBitmapResource104(), AppSettings.ResourceText04)
            End If

            _mainForm.Navigator.ResultDetailsOption.Checked = ReadBoolean(_mainForm.Navigator.ResultDetailsOption.Name & StringTable.GetString(-1894257256))
            If _mainForm.Navigator.ResultDetailsOption.Checked Then
                MainWindowHelper.ApplyButtonImage(_mainForm.PageScannerValue.HoverButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            Else
                MainWindowHelper.ApplyButtonImage(_mainForm.PageScannerValue.HoverButton, ImageResources.GetBitmapResource104(), AppSettings.ResourceText04)
            End If

            '
            ' Manage Date Range and specifies information for Resources Global
            '
            _mainForm.Queue.SavedSelection = ReadInteger(_mainForm.Queue.DirListView.Name & StringTable.GetString(-1894257230))
            ' ReadInteger gives -1 for a missing key. That is the same value SaveOptions writes
            ' when the list had no selection, so both cases restore as -1.
            _mainForm.Queue.SavedTopIndex = ReadInteger(_mainForm.Queue.DirContextMenu.Name & StringTable.GetString(-1894257230))
            '
            ' Manage Date Range and specifies information for Resources Tracker
            '
            _mainForm.PreviewProgress.SavedSelection = ReadInteger(_mainForm.Queue.DirListView.Name & StringTable.GetString(-1894257256))
            _mainForm.PreviewProgress.SavedTopIndex = ReadInteger(_mainForm.Queue.DirContextMenu.Name & StringTable.GetString(-1894257256))
            '
            ' Search from lastest engine managment tab
            '
            _mainForm.ThreadCounter.PendingIndex = ReadInteger("IconView_Result" & "_ShownIndex")
            ' The key is built from two literal parts joined at run time, and SaveOptions joins
            ' the same parts when writing it.
            _mainForm.ThreadCounter.LastIndex = ReadInteger("IconView_Result" & "_Top")
            _mainForm.ResumeBox.SelectedItemIndex = ReadInteger(StringTable.GetString(-1894257179))
            _mainForm.ResumeBox.TopItemIndex = ReadInteger(StringTable.GetString(-1894257196))
            _mainForm.ResumeBox.PendingSelectIndex = ReadInteger(StringTable.GetString(-1894257209))
            _mainForm.ResumeBox.SavedTopIndex = ReadInteger(StringTable.GetString(-1894257363))
            _mainForm.RedirectBox.SelectedItemIndex = ReadInteger(StringTable.GetString(-1894257381))
            _mainForm.RedirectBox.TopItemIndex = ReadInteger(StringTable.GetString(-1894257404))
            _mainForm.RedirectBox.PendingSelectIndex = ReadInteger(StringTable.GetString(-1894257295))
            _mainForm.RedirectBox.SavedTopIndex = ReadInteger(StringTable.GetString(-1894257319))
            '
            ' Load Options Tab selected
            '
            Dim queueValue As Integer = ReadInteger(_mainForm.DownloadQueueValue.tb_Mouse_Speed.Name)
            ' A stored value below 1, including the -1 returned for a missing key, resets the
            ' trackbar to 100.
            If queueValue < 1 Then

                _mainForm.DownloadQueueValue.tb_Mouse_Speed.Value = 100
            Else
                _mainForm.DownloadQueueValue.tb_Mouse_Speed.Value = queueValue
            End If

            _mainForm.ColumnCount = ReadInteger("Option.Setting.Nb_Level")
            ' The column count falls back to 10 only when it is negative. A missing key (-1) falls
            ' back, but a stored 0 is kept.
            If _mainForm.ColumnCount < 0 Then _mainForm.ColumnCount = 10
            If Integer.TryParse(ReadString("Option.Setting.TrackQualitySelected"), _mainForm.SelectedIndex) Then
                _mainForm.SelectedIndex = ReadString("Option.Setting.TrackQualitySelected")
            End If
            ' Hour option
            If ReadString("Option.Setting.TimeFilter") = "False" Then
                ' Any stored text other than exactly "False", including a missing key, turns a
                ' filter on. SaveOptions writes Boolean.ToString, which is "True" or "False".
                AppSettings.ItemSelections(7) = False
            Else
                AppSettings.ItemSelections(7) = True
            End If
            ' Day
            If ReadString("Option.Setting.DayFilter") = "False" Then
                AppSettings.ItemSelections(6) = False
            Else
                AppSettings.ItemSelections(6) = True
            End If
            ' Week
            If ReadString("Option.Setting.Weekselected") = "False" Then
                AppSettings.ItemSelections(5) = False
            Else
                AppSettings.ItemSelections(5) = True
            End If
            ' Month
            If ReadString("Option.Setting.Monthselected") = "False" Then
                AppSettings.ItemSelections(8) = False
            Else
                AppSettings.ItemSelections(8) = True
            End If

            '
            ' Load CHeck Extra PRocessing
            '
            _mainForm.grp_File_Save.UseSuffixCheck.Checked = ReadBoolean(_mainForm.grp_File_Save.UseSuffixCheck.Name)
            _mainForm.grp_File_Save.AlwaysAskCheck.Checked = ReadBoolean(_mainForm.grp_File_Save.AlwaysAskCheck.Name)
            _mainForm.grp_File_Save.PreviousFolderCheck.Checked = ReadBoolean(_mainForm.grp_File_Save.PreviousFolderCheck.Name)
            _mainForm.grp_File_Save.SkipDuplicatesCheck.Checked = ReadBoolean(_mainForm.grp_File_Save.SkipDuplicatesCheck.Name)

            _mainForm.grp_Options_Scan.chk_MaxDate.Checked = ReadBoolean(_mainForm.grp_Options_Scan.chk_MaxDate.Name)
            ' A stored calendar date is parsed with CDate under the current culture. With no
            ' stored text the picker is set to the current time.
            Dim calendarTop As String = ReadString("Option.Setting.CalendarInfo.top")
            If Not calendarTop = String.Empty Then
                _mainForm.grp_Options_Scan.dt_From.Value = CDate(calendarTop)
            Else
                _mainForm.grp_Options_Scan.dt_From.Value = Now
            End If

            Dim numberText As String = ReadString("Option.Setting.CalendarInfo.DateValue")
            If Not numberText = String.Empty Then
                ' The stored number is converted with CInt; with no stored text the value is 2.
                _mainForm.grp_Options_Scan.num_size.Value = CInt(numberText)
            Else
                _mainForm.grp_Options_Scan.num_size.Value = 2
            End If

            ' SaveFolder is stored under the "SearchResultsItemPerPage" key on both the save and
            ' the load side.
            _mainForm.grp_File_Save.SaveFolder = ReadString("Option.Setting.SearchResultsItemPerPage")

            Dim resultTab As String = ReadString(StringTable.GetString(-1894257111))
            Dim resultTabIndex As Integer = 1
            If Not resultTab = String.Empty Then
                resultTabIndex = CInt(resultTab)
            End If

            Dim parsedDate As Date = Nothing
            ' TryParse tests the stored text first, so the CDate on the next line receives only
            ' text that parses. Missing or unparseable text gives the fixed fallback.
            If Date.TryParse(ReadString(StringTable.GetString(-1894257125)), parsedDate) Then
                _mainForm.LastRun = CDate(ReadString(StringTable.GetString(-1894257125)))
            Else
                _mainForm.LastRun = "06/01/2007"
            End If

            ' Panel indexes 0, 1 and 2 are skipped. Index 5 is the Tracker, with columns 0 to 5;
            ' indexes 6 and 7 are the Grabber and the Navigator, with columns 0 to 3.
            ' FilePanelState is left pointing at the last panel handled.
            For i As Integer = 0 To AppSettings.RetryCount - 1
                Dim widths As String() = New String(-1) {}
                Dim skip As Boolean = False
                Dim lastColumn As Integer = 3
                If i = 6 Then
                    _mainForm.FilePanelState = _mainForm.Grabber
                    widths = _mainForm.FilePanelState.ListColumnWidths
                ElseIf i = 5 Then
                    _mainForm.FilePanelState = _mainForm.Tracker
                    widths = _mainForm.FilePanelState.FindColumnWidths
                    lastColumn = 5
                ElseIf i = 7 Then
                    _mainForm.FilePanelState = _mainForm.Navigator
                    widths = _mainForm.FilePanelState.ListColumnWidths
                ElseIf i = 2 Then
                    skip = True
                ElseIf i = 0 Then
                    skip = True
                ElseIf i = 1 Then
                    skip = True
                End If
                If Not skip Then
                    For j As Integer = 0 To lastColumn
                        ' The key is the panel index and the column index joined by a tab
                        ' character, so panel 5, column 2 gives "5", a tab and "2". Only widths
                        ' above 0 are written into the array returned by the panel's width
                        ' property.
                        Dim width As Integer = ReadInteger(i.ToString & Chr(9) & j.ToString)
                        If width > 0 Then widths(j) = width
                    Next
                End If
            Next

            _mainForm.PreviewForm.txt_Find_Text.Text = ReadString("Main.Tabs_Resources.Name")

            '
            ' Resource search console parameter
            '
            _mainForm.GetLoadHost.FirstIndex = ReadInteger("Resources_Search.Resources_Search_Engine_Type")
            ' These four indexes come back as -1 when nothing was saved, because SaveOptions
            ' writes them only when the matching list has a selected item.
            _mainForm.GetLoadHost.SecondIndex = ReadInteger("Resources_Search.Resources_Search_Order")
            _mainForm.GetLoadHost.ThirdIndex = ReadInteger("Resources_Search.IndexDescription")
            _mainForm.GetLoadHost.ActivityNumber = ReadInteger("Resources_Search.TradeMarketActivNum")

            '
            ' Manager notrmal images
            '
            _mainForm.CurrentView = ReadInteger("OptionTab_Resolution_Image")
            ' ReadInteger's result is stored as text, so a missing key gives "-1" rather than an
            ' empty string. CInt("-1") is not above -1, so the index falls to 0.
            Dim extensionIndex As String = ReadInteger(StringTable.GetString(-1894256655))
            If extensionIndex = String.Empty Then

                _mainForm.DepthLimit.ts_Dir_Project.SelectedIndex = 0
            ElseIf CInt(extensionIndex) > -1 Then
                _mainForm.DepthLimit.ts_Dir_Project.SelectedIndex = CInt(extensionIndex)
            Else
                _mainForm.DepthLimit.ts_Dir_Project.SelectedIndex = 0
            End If

            ' A missing view setting (-1) or any negative stored value becomes 6.
            If _mainForm.CurrentView < 0 Then _mainForm.CurrentView = 6
            Dim serverSelected As String = ReadString("Option.Setting.IpServerSelected")
            ' CloseConfirmed is reset to 0 and becomes 1 only when the stored text exactly equals
            ' one fixed server string.
            _mainForm.CloseConfirmed = 0
            If serverSelected = "203.0.113.24:3128" Then
                _mainForm.CloseConfirmed = 1
            End If

            _mainForm.GetOptionsModel.chk_Horizontal.Checked = ReadBoolean(_mainForm.GetOptionsModel.chk_Horizontal.Name)
            _mainForm.GetOptionsModel.chk_StickTabs.Checked = ReadBoolean(_mainForm.GetOptionsModel.chk_StickTabs.Name)
            '
            ' Clear_Old_Search_Result_before_any_new_search
            '
            _mainForm.ExtensionFilter.chk_Active.Checked = ReadBoolean(_mainForm.ExtensionFilter.chk_Active.Name & StringTable.GetString(-1894257244))

            ' The filter's active state is pushed to SetActive only after the check box has been
            ' restored.
            _mainForm.ExtensionFilter.SetActive(_mainForm.ExtensionFilter.chk_Active.Checked)

            ' LinkState is set before each SetMultiline call, in the same order as the defaults
            ' path: CertificateList for SecureBox, then AgentBox for CookieJar.
            _mainForm.LinkState = _mainForm.CertificateList
            _mainForm.SecureBox.MultilineButton.Checked = ReadBoolean(_mainForm.SecureBox.MultilineButton.Name & StringTable.GetString(-1894256695))
            _mainForm.SecureBox.SetMultiline(_mainForm.SecureBox.MultilineButton.Checked)

            _mainForm.LinkState = _mainForm.AgentBox
            _mainForm.CookieJar.MultilineButton.Checked = ReadBoolean(_mainForm.CookieJar.MultilineButton.Name & StringTable.GetString(-1894256835))
            _mainForm.CookieJar.SetMultiline(_mainForm.CookieJar.MultilineButton.Checked)
            '
            ' Load Internet Critarea
            '
            If ReadString("OptionTab.InternetRestriction.Validation.BeginDate") <> String.Empty Then _mainForm.Session2.bdd = CDate(ReadString("OptionTab.InternetRestriction.Validation.BeginDate"))

            ' Each date bound is set only when stored text exists. CDate parses the
            ' ToShortDateString text that SaveOptions wrote.
            If ReadString("OptionTab.InternetRestriction.Validation.SunsetDate") <> String.Empty Then _mainForm.Session2.bde = CDate(ReadString("OptionTab.InternetRestriction.Validation.SunsetDate"))
            '
            ' Load numeric values
            '
            Dim storedValue As String = ReadString(_mainForm.SecureBox.HoursBox.Name & StringTable.GetString(-1894256695))
            ' The box is zeroed first, so a missing value leaves 0. Non-numeric text makes CInt
            ' throw, and the outer Try then ends ApplyOptions at this point.
            _mainForm.SecureBox.HoursBox.Value = 0
            If Not storedValue = String.Empty Then
                _mainForm.SecureBox.HoursBox.Value = CInt(storedValue)
            End If

            storedValue = ReadString(_mainForm.CookieJar.HoursBox.Name & StringTable.GetString(-1894256835))
            _mainForm.CookieJar.HoursBox.Value = 0
            If Not storedValue = String.Empty Then
                _mainForm.CookieJar.HoursBox.Value = CInt(storedValue)
            End If

            '
            ' File Font Managment for file list & file Content
            '
            Dim fontName As String = ReadString("Main.ChangeFontName")
            If fontName = String.Empty Then
                _mainForm.BaseFont = New Font("Verdana", 12, FontStyle.Bold Or FontStyle.Underline)
            Else
                ' A size of 0, from a missing key or a stored 0, falls back to 12. A stored
                ' Regular style (0) becomes Bold, so this font is never loaded as plain Regular.
                Dim size As Integer = ReadNumber("Main.ChangeFontSize")
                If size = 0 Then size = 12
                Dim style As FontStyle = ReadNumber("Main.ChangeFontStyle")
                If style = FontStyle.Regular Then style = FontStyle.Bold
                _mainForm.BaseFont = New Font(fontName, size, style)
            End If

            fontName = ReadString("File.ChangeFontName")
            If fontName = String.Empty Then
                _mainForm.BoldFont = New Font("Verdana", 11)
            Else
                Dim size As Integer = ReadNumber("File.ChangeFontSize")
                If size = 0 Then size = 11

                ' Unlike the main font, a Regular style here is kept as it is. A missing size
                ' falls back to 11.
                Dim style As FontStyle = ReadNumber("File.ChangeFontStyle")
                _mainForm.BoldFont = New Font(fontName, size, style)
            End If

            fontName = ReadString("Search.ChangeFontName")
            If fontName = String.Empty Then
                _mainForm.ItalicFont = New Font("Verdana", 11, FontStyle.Underline)
            Else
                ' Same fallback as the file font: size 0 becomes 11, and the stored style is used
                ' unchanged.
                Dim size As Integer = ReadNumber("Search.ChangeFontSize")
                If size = 0 Then size = 11
                Dim style As FontStyle = ReadNumber("Search.ChangeFontStyle")
                _mainForm.ItalicFont = New Font(fontName, size, style)
            End If

            '
            ' Entringing search term search
            '
            If _pendingValues.Cursors.Find(_mainForm.GetExportService.SearchIndexedCheck.Name) Then
                ' This option is read directly rather than through ReadBoolean so that a missing
                ' key means checked; ReadBoolean would give False.
                If _pendingValues.GetValue(1) = "Yes" Then
                    _mainForm.GetExportService.SearchIndexedCheck.Checked = True
                Else
                    _mainForm.GetExportService.SearchIndexedCheck.Checked = False
                End If
            Else
                _mainForm.GetExportService.SearchIndexedCheck.Checked = True
            End If
            _mainForm.GetExportService.AppendNewCheck.Checked = ReadBoolean(_mainForm.GetExportService.AppendNewCheck.Name)
            Dim threshold As String = ReadString("SearchIndexed.save.Threeshold")
            If threshold <> String.Empty Then
                _mainForm.GetExportService.ThresholdBox.Value = CInt(threshold)
            Else
                ' With no stored threshold, the box gets 1500, the same value the defaults path
                ' uses.
                _mainForm.GetExportService.ThresholdBox.Value = 1500
            End If


            ' The scan count is fixed at 30 on every load; no stored value is read for it.
            _mainForm.GetPageHost.num_Scan.Value = 30
            _mainForm.GetExportService.MaxResultSearchIndexedBox.Text = ReadString("OptionTab.Searchindexed.MaxResultSearchIndexed")
            _mainForm.GetExportService.MaxAppendThresholdBox.Text = ReadString("Maxappendthreeshold.save.Value")
            _mainForm.GetExportService.NewBaseThresholdBox.Text = ReadString("newbaseThreeshold.save.Value")
            _mainForm.GetOptionsModel.txt_Homepage.Text = ReadString(StringTable.GetString(-1894258673))
            '
            ' Check Search from File
            '
            _mainForm.GetSettingsModel.RefreshBrowser()

            '
            ' Aplly check all result...
            '

            If AppSettings.UpdateAvailable Then
                ' When UpdateAvailable is set, these two options are forced on, overriding the
                ' values just loaded for them.
                _mainForm.GetCopyMenuItem.Checked = True
                _mainForm.GetOptionsModel.chk_Horizontal.Checked = True
            End If

        Catch ex As Exception

        End Try
    End Sub

#Region "SPECIFIC FILE ELEMENT LOADING"


    '***
    '* Load Boolean checkbox is checked
    '***
    Private Function ReadBoolean(ByVal key As String) As Boolean
        ' True only for the exact text "Yes". A missing key, an empty value, any other text or an
        ' exception all give False.
        Dim result As Boolean
        Try

            If _pendingValues.Cursors.Find(key) Then
                If _pendingValues.GetValue(1) = "Yes" Then result = True
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function
    '***
    '* Load integer value
    '***
    Private Function ReadInteger(ByVal key As String) As Integer
        ' A missing key gives -1, and a found value is converted to Integer. Text that does not
        ' convert throws, and the default 0 is returned. Example: "42" gives 42, missing gives -1,
        ' "abc" gives 0.
        Dim result As Integer
        Try

            If _pendingValues.Cursors.Find(key) Then
                result = _pendingValues.GetValue(1)
            Else
                result = -1
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function

    '***
    '* Load Edit Box Value
    '***
    Private Function ReadString(ByVal key As String) As String
        ' A missing key gives an empty string, so callers cannot tell a missing key from a value
        ' stored as empty.
        Dim result As String = String.Empty
        Try

            If _pendingValues.Cursors.Find(key) Then result = _pendingValues.GetValue(1)
        Catch ex As Exception

        End Try
        Return result
    End Function
    '***
    '* Load Edit Box Value
    '***
    Private Function ReadNumber(ByVal key As String) As Integer
        ' A missing key, an empty value or unconvertible text all give 0, unlike ReadInteger,
        ' which gives -1 for a missing key.
        Try

            If _pendingValues.Cursors.Find(key) Then
                Dim text As String = _pendingValues.GetValue(1)
                If text = String.Empty Then Return 0
                Return CInt(text)
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function
#End Region

    '***
    '* Restore all parameters
    '* Boolean
    '* Numeric
    '***
    Private Sub RestoreControlValues(ByVal controls As Control.ControlCollection)
        ' Sets a check box or radio button only to checked, and only when its stored value is
        ' "Yes". Any other value leaves the control as it was and never unchecks it.
        Try
            For i As Integer = 0 To controls.Count - 1
                Dim current As Control = controls(i)
                ' Keys are parent name plus control name, the same keys SaveControlValues writes.
                Dim key As String = current.Parent.Name & current.Name
                If TypeOf current Is CheckBox Then
                    If _pendingValues.Cursors.Find(key) Then
                        If _pendingValues.GetValue(1) = "Yes" Then DirectCast(current, CheckBox).Checked = True

                    End If
                ElseIf TypeOf current Is RadioButton Then
                    If _pendingValues.Cursors.Find(key) Then

                        If _pendingValues.GetValue(1) = "Yes" Then DirectCast(current, RadioButton).Checked = True

                    End If
                ElseIf TypeOf current Is NumericUpDown Then
                    Dim numeric As NumericUpDown = CType(current, NumericUpDown)
                    ' A value outside the box's Minimum to Maximum range makes the setter throw.
                    ' This call level's Try then ends the loop over the remaining siblings, while
                    ' each deeper level has its own Try.
                    If _pendingValues.Cursors.Find(key) Then numeric.Value = Val(_pendingValues.GetValue(1))
                End If

                If current.Controls.Count > 0 Then RestoreControlValues(current.Controls)
            Next

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "SAVE CONFIGURATION FILE"
    '***
    '* Save If changed
    '***
    Public Sub CaptureControlValues()
        Try

            ' A fresh table replaces the loaded one, so options are rewritten in full each time:
            ' control rows first, then the named option rows from SaveOptions.
            _pendingValues = New OptionEntry

            SaveControlValues(_mainForm.Controls, _pendingValues)
            SaveOptions()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Splits the input at a separator string taken from StringTable and turns each numeric segment
    ''' into one character. The result is whatever was built before an exception or the end of the
    ''' input, starting from an empty string.
    ''' </summary>
    Public Shared Function DecodeText(ByVal encoded As String) As Object
        Dim result As Object = String.Empty
        Try
            Dim decoded As String = String.Empty
            Dim lastStart, segmentStart As Integer
            lastStart = 0
            segmentStart = 0
            Dim digits As String = String.Empty
            result = String.Empty

            For i As Integer = 1 To encoded.Length
                If i = encoded.Length Then Exit For
                ' InStr is 1-based, so separatorPos minus one is the separator's 0-based index in
                ' the String indexer used to read the digits.
                Dim separatorPos As Integer = 0 : separatorPos = InStr(i, encoded, StringTable.GetString(-1894315472), CompareMethod.Binary)
                segmentStart = i
                segmentStart = segmentStart - 1
                ' The loop variable jumps to the separator's position, and Next then moves it one
                ' further, to the start of the next segment.
                i = separatorPos
                If i = 0 Then

                    For j As Integer = segmentStart To encoded.Length
                        If j = encoded.Length Then Exit For
                        digits = digits & CStr(encoded(j))
                    Next
                    Dim character As String = String.Empty
                    ' Each segment is computed as ((n + 100) * 2) / 20 and passed to Chr. For
                    ' example, digits "550" give 65, and "555" give 65.5, which CInt rounds to 66.
                    digits = CStr(CDbl(digits) + 100)
                    digits = CStr(CDbl(digits) * 2)
                    digits = CStr(CDbl(digits) / 20)
                    character = Chr(CInt(digits))

                    decoded = decoded & character

                    result = decoded

                    ' When no separator remains, the rest of the input from segmentStart is
                    ' converted as the final segment and the method returns at once.
                    Return result
                End If
                If segmentStart > lastStart Then

                    separatorPos = separatorPos - 1

                    For j As Integer = segmentStart To separatorPos
                        If j = separatorPos Then Exit For
                        digits = digits & CStr(encoded(j))
                    Next
                    digits = CStr(CDbl(digits) + 100)
                    digits = CStr(CDbl(digits) * 2)
                    digits = CStr(CDbl(digits) / 20)
                    Dim character As String = Chr(CInt(digits))
                    digits = String.Empty
                    decoded = decoded & character
                    result = decoded
                Else

                    ' The first segment is read from index 0 up to the separator. lastStart
                    ' records its start, so later segments take the other branch.
                    lastStart = segmentStart
                    separatorPos = separatorPos - 1

                    For j As Integer = 0 To separatorPos

                        If j = separatorPos Then Exit For
                        digits = digits & CStr(encoded(j))
                    Next
                    digits = CStr(CDbl(digits) + 100)
                    digits = CStr(CDbl(digits) * 2)
                    digits = CStr(CDbl(digits) / 20)
                    Dim character As String = Chr(CInt(digits))
                    digits = String.Empty
                    decoded = decoded & character
                    result = decoded
                End If
            Next
        Catch ex As Exception
        End Try
        Return result
    End Function

    '***
    '* Save Configuration File
    '***
    Private Sub SaveOptions()
        ' Appends one row per option through WriteValue. Keys and value formats must match the
        ' reads in ApplyOptions: booleans as "Yes" or empty, numbers as decimal text.
        Try
            Dim i As Integer
            Dim queueTop, imageTop, resumeTop, resumeFileTop, redirectTop, redirectFileTop, previewTop As ListViewItem

            '
            '   Save Tab which is opened upon launching
            '
            WriteValue(AppSettings.ErrorText & "Exclude_Duplicate_Record.Setting.parameter", AppSettings.ResourceText120)
            WriteValue(AppSettings.ErrorText & "Option.Setting.Tabs.Selected", AppSettings.ResourceText121)
            WriteValue(AppSettings.ErrorText & "Main.TabSetting.rbSortChronological", AppSettings.ResourceText122)
            WriteValue(AppSettings.ErrorText & "Main.TabSetting.rbSortSize", AppSettings.ResourceText123)
            WriteValue(AppSettings.ErrorText & "Main.TabSetting.rbSortReverseChronological", AppSettings.ResourceText128)
            WriteValue(AppSettings.ErrorText & "Main.TabSetting.rbSortReverseSize", AppSettings.ResourceText127)

            WriteValue(AppSettings.ErrorText & "Main.TabSetting.rbSortCode", AppSettings.ResourceText124)
            WriteValue(AppSettings.ErrorText & "Main.TabSetting.rbSortAlphaReverse", AppSettings.ResourceText125)
            WriteValue(AppSettings.ErrorText & "Main.TabSetting.rbSortAlphabetical", AppSettings.ResourceText126)

            WriteValue(AppSettings.ErrorText & "Main.TabSetting.rbSortDate", AppSettings.SortDate.ToString("MM/dd/yyyy"))

            WriteValue(AppSettings.ErrorText & "Main.TabSetting.rbRandomSort", AppSettings.ResourceText101)
            '
            ' save search form
            '
            WriteValue(_mainForm.Queue.ExpandTreeItem.Name, CStr(IIf(_mainForm.Queue.ExpandTreeItem.Checked, "Yes", String.Empty)))
            '
            ' Search from lastest engine managment tab
            '
            WriteValue(_mainForm.Queue.HoverItem.Name & StringTable.GetString(-1894257230), CStr(IIf(_mainForm.Queue.HoverItem.Checked, "Yes", String.Empty)))
            ' Each suffix appended here has to match the one ApplyOptions appends to the same
            ' item, or that item reads back as unchecked.
            WriteValue(_mainForm.PreviewProgress.HoverItem.Name & StringTable.GetString(-1894257256), CStr(IIf(_mainForm.PreviewProgress.HoverItem.Checked, "Yes", String.Empty)))
            '
            ' LOCAL TRACK A EXTENSION
            '
            WriteValue(_mainForm.Grabber.ResultDetailsOption.Name & StringTable.GetString(-1894257230), CStr(IIf(_mainForm.Grabber.ResultDetailsOption.Checked, "Yes", String.Empty)))
            WriteValue(_mainForm.Navigator.ResultDetailsOption.Name & StringTable.GetString(-1894257256), CStr(IIf(_mainForm.Navigator.ResultDetailsOption.Checked, "Yes", String.Empty)))
            WriteValue(_mainForm.Tracker.ResultDetailsOption.Name & StringTable.GetString(-1894257262), CStr(IIf(_mainForm.Tracker.ResultDetailsOption.Checked, "Yes", String.Empty)))

            '
            ' search Option for Images
            '
            WriteValue(_mainForm.ThreadCounter.HoverMenuItem.Name & StringTable.GetString(-1894257244), CStr(IIf(_mainForm.ThreadCounter.HoverMenuItem.Checked, "Yes", String.Empty)))
            '
            ' Numeric values
            '
            WriteValue(_mainForm.SecureBox.HoursBox.Name & StringTable.GetString(-1894256695), _mainForm.SecureBox.HoursBox.Value.ToString())
            WriteValue(_mainForm.CookieJar.HoursBox.Name & StringTable.GetString(-1894256835), _mainForm.CookieJar.HoursBox.Value.ToString())

            WriteValue(_mainForm.ExtensionFilter.chk_Active.Name & StringTable.GetString(-1894257244), CStr(IIf(_mainForm.ExtensionFilter.chk_Active.Checked, "Yes", String.Empty)))
            WriteValue(_mainForm.SecureBox.MultilineButton.Name & StringTable.GetString(-1894256695), CStr(IIf(_mainForm.SecureBox.MultilineButton.Checked, "Yes", String.Empty)))
            WriteValue(_mainForm.CookieJar.MultilineButton.Name & StringTable.GetString(-1894256835), CStr(IIf(_mainForm.CookieJar.MultilineButton.Checked, "Yes", String.Empty)))
            WriteValue(_mainForm.grp_File_Save.UseSuffixCheck.Name, CStr(IIf(_mainForm.grp_File_Save.UseSuffixCheck.Checked, "Yes", String.Empty)))

            '
            ' search Option 
            '
            WriteValue(_mainForm.ThreadCounter.UnreadMenuItem.Name, CStr(IIf(_mainForm.ThreadCounter.UnreadMenuItem.Checked, "Yes", String.Empty)))

            WriteValue(_mainForm.grp_File_Save.AlwaysAskCheck.Name, CStr(IIf(_mainForm.grp_File_Save.AlwaysAskCheck.Checked, "Yes", String.Empty)))
            WriteValue(_mainForm.grp_File_Save.PreviousFolderCheck.Name, CStr(IIf(_mainForm.grp_File_Save.PreviousFolderCheck.Checked, "Yes", String.Empty)))
            WriteValue(_mainForm.grp_File_Save.SkipDuplicatesCheck.Name, CStr(IIf(_mainForm.grp_File_Save.SkipDuplicatesCheck.Checked, "Yes", String.Empty)))

            WriteValue(_mainForm.grp_Options_Scan.chk_MaxDate.Name, CStr(IIf(_mainForm.grp_Options_Scan.chk_MaxDate.Checked, "Yes", String.Empty)))
            ' save 
            WriteValue("OptionTab.InternetRestriction.Validation.BeginDate", _mainForm.Session2.bdd.ToShortDateString)
            WriteValue("OptionTab.InternetRestriction.Validation.SunsetDate", _mainForm.Session2.bde.ToShortDateString)
            '
            ' TAB RESOURCE / Search Resource 
            '
            Dim selected As Integer = -1
            Dim topIndex As Integer = -1
            ' -1 is written when nothing is selected. For this list, the index written is the
            ' panel's PreviousIndex rather than the selected item's own index.
            If _mainForm.Queue.DirListView.SelectedItems.Count > 0 Then
                selected = _mainForm.Queue.PreviousIndex
                queueTop = _mainForm.Queue.DirListView.TopItem
                topIndex = queueTop.Index
            End If
            WriteValue(_mainForm.Queue.DirListView.Name & StringTable.GetString(-1894257230), selected)
            WriteValue(_mainForm.Queue.DirContextMenu.Name & StringTable.GetString(-1894257230), topIndex)


            selected = -1
            topIndex = -1
            ' TAB RESOURCE / SEARCH IMAGE  
            ' **************
            If _mainForm.ThreadCounter.EmailListView.SelectedItems.Count > 0 Then
                ' For the bookmark and topic lists, the top index falls back to the selected index
                ' when TopItem is Nothing.
                selected = _mainForm.ThreadCounter.EmailListView.SelectedItems(0).Index
                imageTop = _mainForm.ThreadCounter.EmailListView.TopItem
                If imageTop Is Nothing Then
                    topIndex = selected
                Else
                    topIndex = imageTop.Index
                End If
            End If
            WriteValue("IconView_Result" & "_ShownIndex", selected)
            WriteValue("IconView_Result" & "_Top", topIndex)


            selected = -1
            topIndex = -1
            ' TAB HISTORY / Track Local resource 
            ' ************************************
            If _mainForm.ResumeBox.lvw_bookmarks.SelectedItems.Count > 0 Then
                selected = _mainForm.ResumeBox.lvw_bookmarks.SelectedItems(0).Index
                resumeTop = _mainForm.ResumeBox.lvw_bookmarks.TopItem
                If resumeTop Is Nothing Then
                    topIndex = selected
                Else
                    topIndex = resumeTop.Index
                End If
            End If
            WriteValue(StringTable.GetString(-1894257179), selected)
            WriteValue(StringTable.GetString(-1894257196), topIndex)


            selected = -1
            topIndex = -1
            ' TAB Track / TRACK FILES   
            ' *************
            If _mainForm.ResumeBox.lvwTopic.SelectedItems.Count > 0 Then
                selected = _mainForm.ResumeBox.lvwTopic.SelectedItems(0).Index
                resumeFileTop = _mainForm.ResumeBox.lvwTopic.TopItem
                If resumeFileTop Is Nothing Then
                    topIndex = selected
                Else
                    topIndex = resumeFileTop.Index
                End If

            End If
            WriteValue(StringTable.GetString(-1894257209), selected)
            WriteValue(StringTable.GetString(-1894257363), topIndex)


            selected = -1
            topIndex = -1
            ' TAB Track / ONLINE RESOURCE   
            ' *************
            If _mainForm.RedirectBox.lvw_bookmarks.SelectedItems.Count > 0 Then
                selected = _mainForm.RedirectBox.lvw_bookmarks.SelectedItems(0).Index
                redirectTop = _mainForm.RedirectBox.lvw_bookmarks.TopItem
                If redirectTop Is Nothing Then
                    topIndex = selected
                Else
                    topIndex = redirectTop.Index
                End If

            End If
            WriteValue(StringTable.GetString(-1894257381), selected)
            WriteValue(StringTable.GetString(-1894257404), topIndex)

            selected = -1
            ' Both values are reset to -1 before each list, so a list with no selection never
            ' carries over the previous list's values.
            topIndex = -1
            ' TAB Track / ONLINE RESOURCE   
            ' *************
            If _mainForm.RedirectBox.lvwTopic.SelectedItems.Count > 0 Then
                selected = _mainForm.RedirectBox.lvwTopic.SelectedItems(0).Index
                redirectFileTop = _mainForm.RedirectBox.lvwTopic.TopItem
                If redirectFileTop Is Nothing Then
                    topIndex = selected
                Else
                    topIndex = redirectFileTop.Index
                End If
            End If
            WriteValue(StringTable.GetString(-1894257295), selected)
            WriteValue(StringTable.GetString(-1894257319), topIndex)

            selected = -1
            topIndex = -1
            '
            ' TAB RESOURCE / TRACK Resource 
            '
            If _mainForm.PreviewProgress.DirListView.SelectedItems.Count > 0 Then
                selected = _mainForm.PreviewProgress.PreviousIndex
                previewTop = _mainForm.PreviewProgress.DirListView.TopItem
                topIndex = previewTop.Index
            End If
            WriteValue(_mainForm.PreviewProgress.DirListView.Name & StringTable.GetString(-1894257256), selected)
            WriteValue(_mainForm.PreviewProgress.DirContextMenu.Name & StringTable.GetString(-1894257256), topIndex)

            '
            ' Specifies Numeric Edit
            '
            WriteValue(_mainForm.DownloadQueueValue.tb_Mouse_Speed.Name, _mainForm.DownloadQueueValue.tb_Mouse_Speed.Value)
            WriteValue("Option.Setting.Nb_Level", _mainForm.ColumnCount)
            WriteValue(StringTable.GetString(-1894256655), _mainForm.DepthLimit.ts_Dir_Project.SelectedIndex)
            '
            ' Adding Image Quality
            '
            WriteValue("Option.Setting.TrackQualitySelected", CStr(_mainForm.SelectedIndex))
            WriteValue("OptionTab_Resolution_Image", CStr(_mainForm.CurrentView))
            '
            ' Date range
            '
            WriteValue("Option.Setting.CalendarInfo.DateValue", _mainForm.grp_Options_Scan.num_size.Value.ToString())
            ' When the FindState object's layout is locked, every date-range selection is cleared
            ' before saving, so the four filters below are written as "False".
            If _mainForm.FindState.IsLayoutLocked Then
                For i = 0 To AppSettings.ItemSelections.Length - 1
                    AppSettings.ItemSelections(i) = False
                Next
            End If
            '
            ' Setting Tab / DateRange
            '
            If _mainForm.FindState.IsLayoutLocked Then
                AppSettings.ItemSelections(7) = False
                AppSettings.ItemSelections(6) = False
                AppSettings.ItemSelections(5) = False
                AppSettings.ItemSelections(8) = False
            End If
            WriteValue("Option.Setting.TimeFilter", AppSettings.ItemSelections(7).ToString)
            WriteValue("Option.Setting.DayFilter", AppSettings.ItemSelections(6).ToString)
            WriteValue("Option.Setting.Weekselected", AppSettings.ItemSelections(5).ToString)
            WriteValue("Option.Setting.Monthselected", AppSettings.ItemSelections(8).ToString)
            WriteValue("Option.Setting.SearchResultsItemPerPage", _mainForm.grp_File_Save.SaveFolder)

            ' The export panel's selected date is written under this key, and ApplyOptions reads
            ' it back into LastRun after checking it with TryParse.
            WriteValue(StringTable.GetString(-1894257125), _mainForm.ExportOptionsValue.SelectedDate.ToString)
            '
            ' save Calendar date selected  
            '
            WriteValue("Option.Setting.CalendarInfo.top", _mainForm.grp_Options_Scan.dt_From.Value.ToString)
            '
            ' Check Font saving
            '
            WriteValue("Main.ChangeFontName", _mainForm.BaseFont.FontFamily.GetName(0))
            ' CInt rounds the font size to the nearest whole number, with .5 going to the even
            ' number, so 11.5 is saved as 12. The style is saved as its enum number, which
            ' ReadNumber reads back.
            WriteValue("Main.ChangeFontSize", CInt(_mainForm.BaseFont.Size))
            WriteValue("Main.ChangeFontStyle", _mainForm.BaseFont.Style)

            WriteValue("File.ChangeFontName", _mainForm.BoldFont.FontFamily.GetName(0))
            WriteValue("File.ChangeFontSize", CInt(_mainForm.BoldFont.Size))
            WriteValue("File.ChangeFontStyle", _mainForm.BoldFont.Style)

            WriteValue("Search.ChangeFontName", _mainForm.ItalicFont.FontFamily.GetName(0))
            WriteValue("Search.ChangeFontSize", CInt(_mainForm.ItalicFont.Size))
            WriteValue("Search.ChangeFontStyle", _mainForm.ItalicFont.Style)
            '
            ' Entringing Search Term
            '
            WriteValue(_mainForm.GetExportService.SearchIndexedCheck.Name, CStr(IIf(_mainForm.GetExportService.SearchIndexedCheck.Checked, "Yes", String.Empty)))
            WriteValue(_mainForm.GetExportService.AppendNewCheck.Name, CStr(IIf(_mainForm.GetExportService.AppendNewCheck.Checked, "Yes", String.Empty)))

            WriteValue("SearchIndexed.save.Threeshold", _mainForm.GetExportService.ThresholdBox.Value.ToString)
            '
            ' save combo content for resource search
            '
            If _mainForm.GetLoadHost.FirstList.SelectedItems.Count > 0 Then WriteValue("Resources_Search.Resources_Search_Engine_Type", _mainForm.GetLoadHost.FirstList.SelectedItems(0).Index)
            ' These four are written only when their list has a selection. Otherwise no row is
            ' added, and ApplyOptions reads -1 for them.
            If _mainForm.GetLoadHost.GroupListView.SelectedItems.Count > 0 Then WriteValue("Resources_Search.Resources_Search_Order", _mainForm.GetLoadHost.GroupListView.SelectedItems(0).Index)
            If _mainForm.GetLoadHost.ThirdList.SelectedItems.Count > 0 Then WriteValue("Resources_Search.IndexDescription", _mainForm.GetLoadHost.ThirdList.SelectedItems(0).Index)
            If _mainForm.GetSettingsModel.ScoopDetailList.SelectedItems.Count > 0 Then WriteValue("Resources_Search.TradeMarketActivNum", _mainForm.GetSettingsModel.ScoopDetailList.SelectedItems(0).Index)
            '
            ' Illustration General information
            '
            WriteValue("Main.Tabs_Resources.Name", _mainForm.PreviewForm.txt_Find_Text.Text)
            WriteValue("Option.Setting.IpServerSelected", _mainForm.CloseConfirmed.ToString)
            '
            ' Save SearchIndexed info
            '
            WriteValue("OptionTab.Searchindexed.MaxResultSearchIndexed", _mainForm.GetExportService.MaxResultSearchIndexedBox.Text)
            WriteValue("Maxappendthreeshold.save.Value", _mainForm.GetExportService.MaxAppendThresholdBox.Text)
            WriteValue("newbaseThreeshold.save.Value", _mainForm.GetExportService.NewBaseThresholdBox.Text)
            WriteValue(StringTable.GetString(-1894258564), _mainForm.GetOptionsModel.txt_Homepage.Text)
            '
            ' save check all result
            '
            WriteValue(_mainForm.GetOptionsModel.chk_Horizontal.Name, CStr(IIf(_mainForm.GetOptionsModel.chk_Horizontal.Checked, "Yes", String.Empty)))
            '
            WriteValue(_mainForm.GetOptionsModel.chk_StickTabs.Name, CStr(IIf(_mainForm.GetOptionsModel.chk_StickTabs.Checked, "Yes", String.Empty)))

        Catch ex As Exception

        End Try

    End Sub
    '***
    '* Output specific Interger Value
    '***
    Private Sub WriteValue(ByVal key As String, ByVal value As Integer)
        Try

            ' Each call appends a new row without checking whether the key already exists.
            _pendingValues.Counters.AppendRowFromCurrent()
            _pendingValues.SetValue(0, key)
            _pendingValues.SetValue(1, value.ToString)
        Catch ex As Exception

        End Try
    End Sub

    '***
    '* Output specific string value
    '***
    Private Sub WriteValue(ByVal key As String, ByVal value As String)
        Try

            _pendingValues.Counters.AppendRowFromCurrent()
            _pendingValues.SetValue(0, key)
            _pendingValues.SetValue(1, value)
        Catch ex As Exception

        End Try

    End Sub
    '***
    '* Create File and parameters saving functions.
    '***
    Private Sub SaveControlValues(ByVal controls As Control.ControlCollection, ByVal entries As OptionEntry)
        ' Writes one row per CheckBox, RadioButton and NumericUpDown found anywhere in the tree,
        ' keyed by parent name plus control name. Containers add no row of their own; only their
        ' children are visited.
        Try
            For i As Integer = 0 To controls.Count - 1
                Dim current As Control = controls(i)
                Dim key As String = current.Parent.Name & current.Name
                If TypeOf current Is CheckBox Then
                    Dim check As CheckBox = CType(current, CheckBox)
                    entries.Counters.AppendRowFromCurrent()
                    entries.SetValue(0, key)
                    entries.SetValue(1, IIf(check.Checked, "Yes", String.Empty))
                ElseIf TypeOf current Is RadioButton Then
                    Dim radio As RadioButton = CType(current, RadioButton)
                    entries.Counters.AppendRowFromCurrent()
                    entries.SetValue(0, key)
                    entries.SetValue(1, IIf(radio.Checked, "Yes", String.Empty))
                ElseIf TypeOf current Is NumericUpDown Then
                    Dim numeric As NumericUpDown = CType(current, NumericUpDown)
                    entries.Counters.AppendRowFromCurrent()
                    entries.SetValue(0, key)
                    ' The numeric value is saved as text through Val and CStr, and
                    ' RestoreControlValues parses it back with Val.
                    entries.SetValue(1, CStr(Val(numeric.Value)))
                End If
                If current.Controls.Count > 0 Then
                    SaveControlValues(current.Controls, entries)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

#End Region
    '***
    '* Filter GUI according to configuration
    '***
    Friend Sub SetPanelsCollapsed(ByVal keepLayout As Boolean)
        Dim cpt1 As Integer
        Dim redirectDistance As Integer
        Dim cpt As Integer
        Dim resumeDistance As Integer
        Try

            ' When UpdateAvailable is False, the top panels of HeaderSplitter2 and
            ' AgentSplitterTop are collapsed to 0 and fixed. Otherwise they are unfixed, reopened,
            ' and AgentSplitter and GetContentSplitter are moved back into them.
            If AppSettings.UpdateAvailable = False Then
                _mainForm.HeaderSplitter2.SplitterDistance = 0
                _mainForm.HeaderSplitter2.IsSplitterFixed = True
                _mainForm.HeaderSplitter2.Refresh()
                ' With keepLayout True, the panels are only collapsed; the controls stay where
                ' they are and no splitter distances are changed.
                If keepLayout = False Then

                    For cpt1 = 0 To _mainForm.HeaderSplitter2.Panel1.Controls.Count - 1

                        ' Panel1.Controls.Count is reduced by 1 each time
                        ' it is modified
                        If _mainForm.HeaderSplitter2.Panel1.Controls(cpt1).Name = _mainForm.AgentSplitter.Name Then
                            _mainForm.HeaderSplitter2.Panel1.Controls.Remove(_mainForm.AgentSplitter)
                        End If
                    Next
                    _mainForm.GetLeftSplitter.SplitterDistance = 250
                    ' AgentSplitter is moved into Panel2 of the left splitter, which is first set
                    ' to a distance of 250.
                    _mainForm.GetLeftSplitter.Panel2.Controls.Add(_mainForm.AgentSplitter)

                    _mainForm.ResumeBox.sp_Bookmark_WebBook.SplitterDistance = 40
                    _mainForm.sp_web_web_Manual.SplitterDistance = 485

                End If
                '
                ' Adapt -FOLDER
                '
                _mainForm.AgentSplitterTop.SplitterDistance = 0
                _mainForm.AgentSplitterTop.IsSplitterFixed = True
                _mainForm.AgentSplitterTop.Refresh()
                If keepLayout = False Then
                    For cpt1 = 0 To _mainForm.AgentSplitterTop.Panel1.Controls.Count - 1
                        ' Panel1.Controls.Count is reduced by 1 each time
                        ' it is modified
                        If _mainForm.AgentSplitterTop.Panel1.Controls(cpt1).Name = _mainForm.GetContentSplitter.Name Then
                            _mainForm.AgentSplitterTop.Panel1.Controls.Remove(_mainForm.GetContentSplitter)
                        End If
                    Next
                    _mainForm.GetRightSplitter.SplitterDistance = 250
                    _mainForm.GetRightSplitter.Panel2.Controls.Add(_mainForm.GetContentSplitter)

                    _mainForm.RedirectBox.sp_Bookmark_WebBook.SplitterDistance = 40
                    _mainForm.HeaderSplitterTop.SplitterDistance = 485

                End If

                ' test configuration file existance if not reset to default value
                If LayoutFileExists(AppSettings.AppDataFolder & "SpecifiesParameters.vdb") = False Then

                    ' Track Result of the treeview
                    _mainForm.sp_web_web_Manual.SplitterDistance = 340

                    ' Without a saved layout file, both right-side splitters get 340, replacing
                    ' any distance set for them above.
                    _mainForm.HeaderSplitterTop.SplitterDistance = 340

                End If
            Else

                ' Duplicate the actual hight in order to retain it after the move
                resumeDistance = _mainForm.ResumeBox.sp_Bookmark_WebBook.SplitterDistance

                _mainForm.HeaderSplitter2.IsSplitterFixed = False
                For cpt1 = 0 To _mainForm.GetLeftSplitter.Panel2.Controls.Count - 1

                    ' Panel1.Controls.Count is reduced by 1 each time
                    ' it is modified
                    If _mainForm.GetLeftSplitter.Panel2.Controls(cpt1).Name = _mainForm.AgentSplitter.Name Then
                        _mainForm.GetLeftSplitter.Panel2.Controls.Remove(_mainForm.AgentSplitter)
                    End If
                Next

                ' disable spliter color change to be displayed
                _mainForm.GetLeftSplitter.SplitterDistance = _mainForm.GetLeftSplitter.Height - 1
                ' The left splitter is pushed to its height minus 1, so its second panel is nearly
                ' closed once AgentSplitter has been taken out of it.
                _mainForm.GetLeftSplitter.Refresh()

                ' Revresed change here
                If _mainForm.HeaderSplitter2.SplitterDistance < 150 Then
                    ' A top panel shorter than 150 is reopened at 350, while a larger existing
                    ' distance is kept.
                    _mainForm.HeaderSplitter2.SplitterDistance = 350
                End If

                ' The bookmark splitter distance read before the move is put back after it, before
                ' AgentSplitter is re-added.
                _mainForm.ResumeBox.sp_Bookmark_WebBook.SplitterDistance = resumeDistance
                _mainForm.HeaderSplitter2.Panel1.Controls.Add(_mainForm.AgentSplitter)

                _mainForm.sp_web_web_Manual.SplitterDistance = 250

                ' Duplicate the actual hight in order to retain it after the move
                redirectDistance = _mainForm.RedirectBox.sp_Bookmark_WebBook.SplitterDistance

                _mainForm.AgentSplitterTop.IsSplitterFixed = False
                For cpt = 0 To _mainForm.GetRightSplitter.Panel2.Controls.Count - 1
                    ' Panel1.Controls.Count is reduced by 1 each time
                    ' it is modified
                    If _mainForm.GetRightSplitter.Panel2.Controls(cpt).Name = _mainForm.GetContentSplitter.Name Then
                        _mainForm.GetRightSplitter.Panel2.Controls.Remove(_mainForm.GetContentSplitter)
                    End If
                Next

                ' disable spliter color change to be displayed
                _mainForm.GetRightSplitter.SplitterDistance = _mainForm.GetRightSplitter.Height - 1
                _mainForm.GetRightSplitter.Refresh()

                ' disable spliter color change to be displayed
                If _mainForm.AgentSplitterTop.SplitterDistance < 150 Then
                    ' The same 150 threshold and 350 reopen distance apply to the right-hand top
                    ' panel.
                    _mainForm.AgentSplitterTop.SplitterDistance = 350
                End If

                _mainForm.RedirectBox.sp_Bookmark_WebBook.SplitterDistance = redirectDistance

                ' GetContentSplitter goes back into Panel1 of AgentSplitterTop, and the right-side
                ' splitter is then set to 250.
                _mainForm.AgentSplitterTop.Panel1.Controls.Add(_mainForm.GetContentSplitter)

                _mainForm.HeaderSplitterTop.SplitterDistance = 250
            End If

        Catch ex As Exception

        End Try
    End Sub

#Region "Other Names"

    ' Other files name this class's tables and steps their own way; each name below is the
    ' member declared in this class.

    Friend Property ResultTable() As OptionEntry
        Get
            ' Returns the same table the Read* helpers use, so assigning through this property
            ' replaces what ApplyOptions and RestoreControlValues will read.
            Return _pendingValues
        End Get
        Set(ByVal value As OptionEntry)
            _pendingValues = value
        End Set
    End Property
    ''' <summary>
    ''' Whether the layout file exists where a LayoutSchema reads and writes it: the table joins
    ''' its folder and file name itself, so the file is looked for the same way.
    ''' </summary>
    Private Shared Function LayoutFileExists(ByVal settingsFile As String) As Boolean
        Dim settings As New LayoutSchema()
        settings.FileInfo.AssignPath(settingsFile)
        ' A throwaway table is bound to the path and asked whether the file exists; nothing is
        ' read from it.
        Return settings.FileInfo.FileExists()
    End Function

    ''' <summary>
    ''' SetVisible and UpdateLayout both pass their flag straight to SetPanelsCollapsed and behave
    ''' the same way.
    ''' </summary>
    Friend Sub SetVisible(ByVal keepLayout As Boolean)
        SetPanelsCollapsed(keepLayout)
    End Sub

    Friend Sub UpdateLayout(ByVal keepLayout As Boolean)
        SetPanelsCollapsed(keepLayout)
    End Sub

#End Region
End Class
