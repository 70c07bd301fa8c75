' A panel that shows the machine's drives and folders as a checkbox tree and keeps the main form's
' lookup records in step with the boxes the user ticks; each record holds a path in value 0 and a
' state number in value 1 (0 included, 1 excluded, 2 marked for removal, 3 child of an included
' drive). BeginScan builds the drive tree once per form and then restores the ticks from the
' records. Folders load two levels at a time, and deeper levels load as a node is expanded. The
' AfterCheck handler rewrites the records for each user click. The shared frmChildActive flag
' marks check changes made by code, so that handler ignores them.
Option Explicit On

Partial Friend NotInheritable Class ScanOptionsPanel


    ''' <summary>
    ''' Drawn as the caption of the gradient header in DropShadow_Paint.
    ''' </summary>
    Private sngTitle As String = "Scan Local File System"
    ''' <summary>
    ''' Main form that owns the lookup records and record stores; set by BeginScan and again from
    ''' ParentForm in the button and mouse handlers.
    ''' </summary>
    Private frmApp As LordeTra.frmMain
    ''' <summary>
    ''' True while code is changing check boxes; Deliteralize_CheckParents exits at once while it is
    ''' set, so programmatic ticks never rewrite the records.
    ''' </summary>
    Private frmChildActive As Boolean = False

    Private Sub DropShadow_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DropShadow.Paint
        Try
            ' Paints a 12-pixel-high gradient across the panel's full width; a drawing failure is
            ' swallowed so painting never raises.
            ColorPanel.DrawLinearGradient(e, sngTitle, Me.Width, 12)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: the tree is hidden and the page store disabled while nodes are rebuilt and
    ''' re-ticked, then both are restored. An exception skips the remaining steps without notice, so
    ''' the tree can stay hidden.
    ''' </summary>
    Friend Sub BeginScan(ByVal frm As LordeTra.frmMain)

        Try
            frmApp = frm

            frmApp.PageRecordStore.Enabled = False

            frmApp.ImageRecordStore.ToolTip = "Manage lookups on the local file system"
            frmApp.ImageRecordStore.SingleTooltip = frmApp.PagesTab
            ' The image store is initialised against the page store before the tree work begins.
            frmApp.ImageRecordStore.Init(frmApp.PageRecordStore)
            frmApp.ImageRecordStore.Refresh()

            FolderTree.Visible = False
            ' Lets the hidden tree repaint before the slower drive and record work starts.
            System.Windows.Forms.Application.DoEvents()

            RefreshLookups()

            ' The tree is built from the drives only on the first scan for this form; later calls,
            ' such as the Refresh button, keep the existing nodes and only re-apply the ticks.
            If Not frmApp.IsKeyHandled Then
                RefreshTree_FromDB(frm)
                frmApp.IsKeyHandled = True
            End If

            RecurseTree_LoadNodes()
            frmApp.ImageRecordStore.SendToBack()

            FolderTree.Visible = True
            frmApp.PageRecordStore.Enabled = True
            Me.Invalidate()

            ' Runs again because the tick pass and any tree rebuild happen between the two calls.
            RefreshLookups()


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Ticks each drive node that has a record, then sets its loaded children from the records. The
    ''' whole pass runs with frmChildActive set, so AfterCheck does not treat these ticks as user
    ''' clicks.
    ''' </summary>
    Private Sub RecurseTree_LoadNodes()
        Dim strTag As String
        Dim blnFound As Boolean
        Dim intIndex As Integer
        Dim tvNode As TreeNode

        Try

            frmChildActive = True

            RefreshLookups()

            ' LOOP ALL ROOT NODES
            If frmApp.Session2.Lookups.GetCursor() > 0 Then

                ' Only top-level drive nodes are visited; deeper folders get their state later,
                ' when they are expanded.
                For intIndex = 0 To FolderTree.Nodes.Count - 1

                    tvNode = FolderTree.Nodes(intIndex)
                    ' Drive tags look like "C:\" and are upper-cased before the Seek against the
                    ' records.
                    strTag = tvNode.Tag.ToString.ToUpper

                    blnFound = False
                    ' The cursor is reset before each Seek so every drive is searched from the
                    ' start of the records.
                    frmApp.Session2.Lookups.Cursors.Reset()

                    ' CHECK IF ROOT NODE IS IN THE DB
                    If frmApp.Session2.Lookups.Cursors.Seek(strTag) Then

                        ' A found drive passes True for both flags, so all of its loaded children
                        ' start ticked before their own records are applied.
                        blnFound = True

                        ' CHECK THE NODE
                        tvNode.Checked = True

                        ' RECURSE THRU CHILDREN
                        RecurseTree_CheckChildren(tvNode, blnFound, blnFound)

                    End If
                Next
            End If

            frmChildActive = False

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Gives every loaded child the blanket state blnChecked, then lets a child's own record
    ''' override it: state 0 ticks it and state 1 unticks it. Any other state keeps the blanket
    ''' value. Example: the parent is ticked and child "C:\DATA" has state 1, so that child ends up
    ''' unticked.
    ''' </summary>
    Private Sub RecurseTree_CheckChildren(ByVal tvNode As TreeNode, ByVal blnFound As Boolean, ByVal blnChecked As Boolean)
        Dim intIndex As Integer
        Dim intChild As Integer
        ' The previous flag value is restored at the end, so a nested call from
        ' RecurseTree_LoadNodes leaves the flag True for its caller.
        Dim blnWasActive As Boolean = frmChildActive
        Dim strTag As String

        Try
            Me.Cursor = Cursors.WaitCursor
            frmChildActive = True

            For intIndex = 0 To tvNode.Nodes.Count - 1
                tvNode.Nodes(intIndex).Checked = blnChecked
            Next

            ' The second pass runs after the blanket pass, so record states take priority over the
            ' parent's state.
            For intChild = 0 To tvNode.Nodes.Count - 1
                strTag = CStr(tvNode.Nodes(intChild).Tag)
                If frmApp.Session2.Lookups.Cursors.Seek(strTag) Then
                    If frmApp.Session2.Lookups.GetValue(1) = 0 Then
                        tvNode.Nodes(intChild).Checked = True
                    ElseIf frmApp.Session2.Lookups.GetValue(1) = 1 Then
                        tvNode.Nodes(intChild).Checked = False
                    End If
                End If
            Next

            Me.Cursor = Cursors.Arrow
            frmChildActive = blnWasActive

        Catch ex As Exception
        End Try
    End Sub

#Region "TreeView and Node Events"

#Region "Import Trees"

    ''' <summary>
    ''' Rebuilds the root level: one node per ready drive, tagged with the drive name (three
    ''' characters, such as "C:\"). Deliteralize_CheckParents relies on that length to tell drive
    ''' nodes from folders.
    ''' </summary>
    Private Sub RefreshTree_FromDB(ByVal frm As LordeTra.frmMain)

        Dim intDriveIndex As Integer
        Dim strDrive As String
        Dim strDriveLabel As String
        Dim newdrive As TreeNode
        Dim strNodeText As String

        Try

            frmApp = frm
            frmChildActive = True

            ' Clearing first means a repeated call never leaves duplicate drive nodes.
            FolderTree.Nodes.Clear()

            ' ADD DRIVE NODES -------------------------------------------------------

            For intDriveIndex = 0 To My.Computer.FileSystem.Drives.Count - 1

                ' Drives that are not ready, such as an empty removable drive, are skipped, so
                ' they never show up in the tree.
                If My.Computer.FileSystem.Drives(intDriveIndex).IsReady = True Then

                    strDrive = My.Computer.FileSystem.Drives(intDriveIndex).Name
                    strDriveLabel = My.Computer.FileSystem.Drives.Item(intDriveIndex).VolumeLabel

                    ' A failure on one drive is swallowed here so the remaining drives are still
                    ' added.
                    Try
                        strNodeText = strDrive & " [" & strDriveLabel
                        newdrive = New TreeNode(strNodeText)
                        FolderTree.Nodes.Add(newdrive)
                        ' The tag, not the text, carries the path; the text also holds the volume
                        ' label.
                        newdrive.Tag = strDrive

                        ' Loads the drive's folders with UI refreshes enabled, because this first
                        ' load can be long.
                        RefreshTree_FromFiles_AppendChildren(newdrive, True)

                    Catch
                    End Try
                End If
            Next

            frmChildActive = False

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Replaces the node's children with its visible subfolders and gives each new child at most
    ''' one grandchild. That grandchild only makes the expand button appear; when the user expands
    ''' the node, BeforeExpand calls this method for it, which clears and reloads the full list.
    ''' Both failure levels only write the message to the console.
    ''' </summary>
    Private Sub RefreshTree_FromFiles_AppendChildren(ByVal tvNode As TreeNode, ByVal blnEnableRefresh As Boolean)
        Dim diFolder As System.IO.DirectoryInfo
        Dim diSubfolder As System.IO.DirectoryInfo
        Dim tvNewNode As TreeNode
        Dim tvBranchNode As TreeNode

        Dim diSubSubfolder As System.IO.DirectoryInfo
        Dim tvNewSubNode As TreeNode
        Dim exError As Exception

        Try

            ' POP SEARCH PARAM
            tvNode.Nodes.Clear()
            ' The tag holds a full path, so it can open the folder directly.
            diFolder = New System.IO.DirectoryInfo(tvNode.Tag)

            ' LOOP ALL SUBFOLDERS ------------------------------------------------------
            For Each diSubfolder In diFolder.GetDirectories

                ' Folders that DirectoryScanner rejects are left out of the tree and never get a
                ' node.
                If DirectoryScanner.IsVisibleDirectory(diSubfolder) Then

                    ' Create Child Folder Node
                    tvNewNode = New TreeNode(diSubfolder.Name)
                    tvNewNode.Tag = diSubfolder.FullName

                    ' During the first drive load, pending UI messages are processed so the form
                    ' stays responsive between folders.
                    If blnEnableRefresh Then
                        Application.DoEvents()
                        frmApp.ImageRecordStore.Refresh()
                    End If
                    tvNode.Nodes.Add(tvNewNode)
                    frmApp.ImageRecordStore.Refresh()
                End If
            Next
            ' END SCAN LOOP ------------------------------------------------------------

            ' LOOP BRANCH FOLDERS --------------------------------------------------
            For Each tvBranchNode In tvNode.Nodes

                ' Opens each freshly added child so one grandchild can be added beneath it.
                diFolder = New System.IO.DirectoryInfo(tvBranchNode.Tag)

                ' A per-branch handler means a folder that cannot be read, for example because
                ' access is denied, only loses its expand button and the loop goes on.
                Try
                    ' POP SEARCH PARAM
                    tvBranchNode.Nodes.Clear()

                    ' LOOP ALL SUBFOLDERS ------------------------------------------------------
                    For Each diSubSubfolder In diFolder.GetDirectories

                        If DirectoryScanner.IsVisibleDirectory(diSubSubfolder) Then

                            ' Create Child Folder Node
                            tvNewSubNode = New TreeNode(diSubSubfolder.Name)
                            tvNewSubNode.Tag = diSubSubfolder.FullName

                            If blnEnableRefresh Then
                                Application.DoEvents()
                                frmApp.ImageRecordStore.Refresh()
                            End If

                            tvBranchNode.Nodes.Add(tvNewSubNode)
                            ' Stops after the first visible grandchild; one node is enough to show
                            ' the expand button.
                            Exit For
                        End If
                    Next
                Catch exError
                    Console.WriteLine(exError.Message)
                End Try
            Next
            ' END SUBFOLDER LOOP -------------------------------------------------------


        Catch exError
            Console.WriteLine(exError.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a key from the node's display path by removing its first backslash when it sits past
    ''' index 1. Example: a root text of "C:\ [Label" with child "Windows" gives the FullPath "C:\
    ''' [Label\Windows"; the backslash at index 2 is removed, giving "C: [Label\Windows". If
    ''' FullPath fails, the empty string is returned.
    ''' </summary>
    Private Shared Function RecurseTree_KeyGen(ByVal tvNode As TreeNode) As String

        Dim strTag As String = String.Empty

        Try

            strTag = tvNode.FullPath
            Dim tgh As Integer = strTag.IndexOf("\")

            ' A backslash at index 0 or 1 is left in place.
            If tgh > 1 Then
                strTag = tvNode.FullPath.Remove(tgh, 1)
            End If

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        Return strTag

    End Function
#End Region

#Region "Node States"

    ''' <summary>
    ''' Runs the lookup counters' refresh and the sorter steps (populate, bounded populate,
    ''' complete, clear) in that order; every edit of the records in this panel is followed by a
    ''' call here. Errors are swallowed.
    ''' </summary>
    Private Sub RefreshLookups()
        Try
            frmApp.Session2.Lookups.Counters.Refresh()
            frmApp.Session2.Lookups.Sorter.Populate()
            frmApp.Session2.Lookups.Sorter.Populate(0, AppSettings.ResourceLimit05)
            frmApp.Session2.Lookups.Sorter.Complete()
            frmApp.Session2.Lookups.Sorter.Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Re-runs BeginScan for the stored form; after the first scan this only re-applies ticks,
    ''' because IsKeyHandled is already set.
    ''' </summary>
    Private Sub cmd_Refresh_Click(ByVal e As Object, ByVal m As System.EventArgs) Handles cmd_Refresh.Click
        Try
            BeginScan(frmApp)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmd_Help_Click(ByVal e As Object, ByVal m As System.EventArgs) Handles cmd_Help.Click
        Try
            ToolTip.Show(AppSettings.ResourceText93, cmd_Help)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The form is marked paused for the duration of CancelScan and the wait cursor is shown around
    ''' it.
    ''' </summary>
    Private Sub cmd_Scan_Init_Click(ByVal e As Object, ByVal m As System.EventArgs) Handles ScanInitButton.Click
        Try

            frmApp = Me.ParentForm
            frmApp.Cursor = Cursors.WaitCursor

            frmApp.ResultTabs.Refresh()

            ' Processes pending messages so the wait cursor and the refreshed result tabs appear
            ' before the call that can block.
            System.Windows.Forms.Application.DoEvents()
            frmApp.IsPaused = True

            frmApp.AlertState.CancelScan()

            frmApp.IsPaused = False
            frmApp.Cursor = Cursors.Arrow

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the cancel handler, but calls ResumeScan inside the same pause and cursor sequence.
    ''' </summary>
    Friend Sub OnSyncClick(ByVal e As Object, ByVal m As System.EventArgs) Handles SyncButton.Click
        Try
            frmApp = Me.ParentForm
            frmApp.Cursor = Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()
            frmApp.IsPaused = True
            frmApp.AlertState.ResumeScan()
            frmApp.IsPaused = False
            frmApp.Cursor = Cursors.Arrow
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Tree Menu: Node States"

    ''' <summary>
    ''' Translates one user click into record edits. Ticking a drive replaces all of that drive's
    ''' records with the drive itself (state 0) and its direct children (state 3). Ticking a folder
    ''' removes the records under it and adds it as state 0 when no ancestor covers it. Unticking a
    ''' drive drops that drive's records. Unticking a folder turns its drive entry into explicit
    ''' child entries, marks the records under the folder for removal and adds the folder as state
    ''' 1.
    ''' </summary>
    Private Sub Deliteralize_CheckParents(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles FolderTree.AfterCheck
        Dim blnPurge As Boolean
        Dim lngIndexLoop As Integer
        Dim strClean_SearchItem As String
        Dim blnAllChildren_ON As Boolean
        Dim blnParent_Found As Boolean
        Dim blnPassed_Tmp As Boolean
        Dim blnFound As Boolean
        Dim strRootKey As String
        Dim xScan As TreeNode
        Dim blnExclu_Val As Boolean

        Try

            ' IGNORE USER CLICK DURING SYNC
            If frmChildActive Then Exit Sub

            ' Any change to the folder selection switches the panel back to the all-files option.
            AllFilesRadio.Checked = True
            blnPurge = False

            If e.Node.Checked Then

                frmApp.Session2.Lookups.Cursors.Reset()

                ' A three-character tag such as "C:\" identifies a drive node.
                If e.Node.Tag.ToString.Length = 3 Then

                    ' User clicked a root node:
                    ' keep only the entries outside this root
                    Dim objMergeTmp As New ExcludeSchema

                    ' LOOP ALL ENTRIES
                    For lngIndexLoop = 0 To frmApp.Session2.Lookups.GetCursor() - 1

                        frmApp.Session2.Lookups.SelectRecord(lngIndexLoop)

                        ' The comparison is case-insensitive, so "c:\temp" and "C:\TEMP" both
                        ' count as belonging to drive "C:\". Example: ticking "C:\" with records
                        ' "C:\TEMP"(1) and "D:\"(0) keeps only "D:\", then adds "C:\"(0) and one
                        ' state 3 record for each loaded child.
                        If Not frmApp.Session2.Lookups.GetValue(0).ToUpper.StartsWith(e.Node.Tag.ToString.ToUpper) Then

                            ' Keep these values
                            objMergeTmp.Counters.AddNew()
                            objMergeTmp.Counters.AddNew(frmApp.Session2.Lookups)

                        End If
                    Next

                    ' Reload the cleaned records into the main array
                    frmApp.Session2.Lookups.Records = objMergeTmp.Records
                    ' After Records is reassigned, the temporary schema is disposed and released.
                    objMergeTmp.Dispose()
                    objMergeTmp = Nothing

                    ' Add Root Node to DB
                    frmApp.Session2.Lookups.Counters.AddNew()
                    frmApp.Session2.Lookups.SetValue(0, e.Node.Tag.ToString)
                    frmApp.Session2.Lookups.SetValue(1, 0)

                    ' ADD THE CHILDREN
                    For lngIndexLoop = 0 To e.Node.Nodes.Count - 1
                        frmApp.Session2.Lookups.Counters.AddNew()
                        frmApp.Session2.Lookups.SetValue(0, e.Node.Nodes(lngIndexLoop).Tag.ToString)
                        ' State 3 marks a child that is included because its drive is ticked;
                        ' unticking a folder later turns these into state 0.
                        frmApp.Session2.Lookups.SetValue(1, 3)

                        ' The flag covers each child tick and the recursive ticking below it, so
                        ' those changes do not come back into this handler.
                        frmChildActive = True
                        e.Node.Nodes(lngIndexLoop).Checked = True
                        Deliteralize_TvwNodes(e.Node.Nodes(lngIndexLoop))
                        frmChildActive = False
                    Next
                    RefreshLookups()

                Else
                    ' Not a root node:

                    strClean_SearchItem = e.Node.Tag.ToString.ToUpper
                    blnAllChildren_ON = False

                    ' Loops backwards so that removing a record does not shift the records still
                    ' to be visited.
                    For lngIndexLoop = frmApp.Session2.Lookups.GetCursor() - 1 To 0 Step -1

                        frmApp.Session2.Lookups.SelectRecord(lngIndexLoop)

                        ' PICK THE DB ITEMS TO DELETE

                        blnPassed_Tmp = False

                        ' A record is removed only if it is the folder itself or lies under it on
                        ' a "\" boundary, and is longer than three characters, so drive records
                        ' are never removed here. Example: for "C:\DATA", the record "C:\DATA\X"
                        ' is removed and "C:\DATABASE" is kept, because its next character is "B".
                        If frmApp.Session2.Lookups.GetValue(0).StartsWith(strClean_SearchItem) And _
                            frmApp.Session2.Lookups.GetValue(0).Length > 3 Then

                            If frmApp.Session2.Lookups.GetValue(0).Length > strClean_SearchItem.Length Then
                                If frmApp.Session2.Lookups.GetValue(0).ToUpper.Substring(strClean_SearchItem.Length, 1) = "\" Then
                                    blnPassed_Tmp = True
                                End If
                            ElseIf frmApp.Session2.Lookups.GetValue(0).ToUpper = strClean_SearchItem.ToUpper Then
                                blnPassed_Tmp = True
                            End If
                        End If

                        If blnPassed_Tmp Then
                            frmApp.Session2.Lookups.Counters.RemoveSelected()
                            frmApp.Session2.Lookups.Counters.Refresh()
                        End If
                    Next

                    ' ----------------------------------------------------------------------------------------------
                    ' Check if a parent folder of this node is in the DB
                    blnParent_Found = False

                    ' Searches for any record that is this folder or one of its ancestors, using
                    ' the same "\" boundary test; the first match ends the search.
                    For lngIndexLoop = 0 To frmApp.Session2.Lookups.GetCursor() - 1
                        frmApp.Session2.Lookups.SelectRecord(lngIndexLoop)

                        'LOOK FOR PARENT FOLDER IN DB
                        If strClean_SearchItem.ToUpper.StartsWith(frmApp.Session2.Lookups.GetValue(0).ToUpper) Then

                            blnPassed_Tmp = False

                            ' CHECK IF ONLY CHARACTERS ARE APPENDED
                            If strClean_SearchItem.Length > frmApp.Session2.Lookups.GetValue(0).Length Then
                                If strClean_SearchItem.ToUpper.Substring(frmApp.Session2.Lookups.GetValue(0).Length, 1) = "\" Then
                                    blnPassed_Tmp = True
                                End If
                            ElseIf strClean_SearchItem.ToUpper = frmApp.Session2.Lookups.GetValue(0).ToUpper Then
                                blnPassed_Tmp = True
                            End If

                            If blnPassed_Tmp Then
                                blnParent_Found = True
                                Exit For
                            End If
                        End If
                    Next

                    ' With no covering ancestor, the folder needs its own included record.
                    If Not blnParent_Found Then
                        blnAllChildren_ON = True
                    Else
                        ' When several ancestors match, the state of the last match in record
                        ' order decides. Example: "C:\DATA"(1) is an excluded ancestor of
                        ' "C:\DATA\PICS", so ticking PICS adds "C:\DATA\PICS"(0). An included
                        ' ancestor adds nothing, because it already covers the folder.
                        For lngIndexLoop = 0 To frmApp.Session2.Lookups.GetCursor() - 1
                            frmApp.Session2.Lookups.SelectRecord(lngIndexLoop)

                            If strClean_SearchItem.ToUpper.StartsWith(frmApp.Session2.Lookups.GetValue(0).ToUpper) And _
                                frmApp.Session2.Lookups.GetValue(0).Length > 3 Then

                                blnPassed_Tmp = False

                                If strClean_SearchItem.Length > frmApp.Session2.Lookups.GetValue(0).Length Then
                                    If strClean_SearchItem.ToUpper.Substring(frmApp.Session2.Lookups.GetValue(0).Length, 1) = "\" Then
                                        blnPassed_Tmp = True
                                    End If
                                ElseIf strClean_SearchItem.ToUpper = frmApp.Session2.Lookups.GetValue(0).ToUpper Then
                                    blnPassed_Tmp = True
                                End If

                                If blnPassed_Tmp Then
                                    If frmApp.Session2.Lookups.GetValue(1) = CStr(1) Then
                                        blnAllChildren_ON = True
                                    Else
                                        blnAllChildren_ON = False
                                    End If
                                End If
                            End If
                        Next
                    End If

                    If blnAllChildren_ON Then
                        frmApp.Session2.Lookups.Counters.AddNew()
                        frmApp.Session2.Lookups.SetValue(0, e.Node.Tag.ToString)
                        frmApp.Session2.Lookups.SetValue(1, 0)
                    End If

                    'CHECK ALL TVW CHILDREN OF SELECTED TVW NODE
                    frmChildActive = True 'avoiding recursion
                    ' Only loaded descendants are ticked; unloaded levels get their state through
                    ' RecurseTree_CheckChildren when they are expanded.
                    Deliteralize_TvwNodes(e.Node)
                    frmChildActive = False

                End If

            ElseIf e.Node.Tag.ToString.Length = 3 Then

                ' USER UNTICKED A ROOT NODE
                ' Keep only the records outside this root node
                Dim objDrafts As New ExcludeSchema

                ' Keeps only records outside the unticked drive, using the same case-insensitive
                ' prefix test as the ticking branch.
                For lngIndexLoop = 0 To frmApp.Session2.Lookups.GetCursor() - 1
                    frmApp.Session2.Lookups.SelectRecord(lngIndexLoop)
                    If Not frmApp.Session2.Lookups.GetValue(0).ToUpper.StartsWith(e.Node.Tag.ToString.ToUpper) Then

                        ' NOT THE SAME ROOT NODE
                        objDrafts.Counters.AddNew()
                        objDrafts.Counters.AddNew(frmApp.Session2.Lookups)

                    End If
                Next
                frmApp.Session2.Lookups.Records = objDrafts.Records
                objDrafts.Dispose()
                objDrafts = Nothing

                ' Uncheck the children
                frmChildActive = True
                ' Unticks every loaded descendant; the drive's own box is already clear, since the
                ' user unticked it.
                Deliteralize_ClearNodes(e.Node)
                frmChildActive = False

                RefreshLookups()

            Else
                ' USER UNTICKED A SUBFOLDER

                ' KEY GEN : GET THE DRIVE PART OF THE TAG
                strRootKey = e.Node.Tag.ToString.Substring(0, 3).ToUpper

                ' Check if drive is found in DB
                blnFound = False
                ' The drive key is the first three characters of the tag, so "C:\USERS\BOB" gives
                ' "C:\".
                For lngIndexLoop = 0 To frmApp.Session2.Lookups.GetCursor() - 1

                    frmApp.Session2.Lookups.SelectRecord(lngIndexLoop)

                    If frmApp.Session2.Lookups.GetValue(0).ToUpper = strRootKey Then

                        ' FOUND THE DRIVE NODE
                        blnFound = True
                        Exit For
                    End If
                Next

                ' An included drive cannot stay included once one of its folders is excluded. Its
                ' record is removed and its state 3 children become state 0, so they stay included
                ' on their own. Example: "C:\"(0), "C:\USERS"(3) and "C:\WINDOWS"(3) become
                ' "C:\USERS"(0) and "C:\WINDOWS"(0).
                If blnFound Then

                    ' LOOP BACKWARD
                    For lngIndexLoop = frmApp.Session2.Lookups.GetCursor() - 1 To 0 Step -1

                        frmApp.Session2.Lookups.SelectRecord(lngIndexLoop)

                        If frmApp.Session2.Lookups.GetValue(0).ToUpper = strRootKey.ToUpper Then
                            ' REMOVE THE DRIVE ENTRY
                            frmApp.Session2.Lookups.Counters.RemoveSelected()

                        ElseIf frmApp.Session2.Lookups.GetValue(0).ToUpper.StartsWith(strRootKey.ToUpper) Then

                            ' The DB value belongs to the same branch

                            If frmApp.Session2.Lookups.GetValue(1) = 3 Then
                                frmApp.Session2.Lookups.SetValue(1, 0)
                            End If
                        End If

                    Next
                    RefreshLookups()

                    ' Walks up Level parents to reach the drive node; a node at level 2 takes two
                    ' steps.
                    xScan = e.Node
                    For lngIndexLoop = 0 To e.Node.Level - 1
                        xScan = xScan.Parent
                    Next

                    ' The drive's box is unticked with the flag set, so that change does not
                    ' re-enter this handler as a drive untick.
                    frmChildActive = True
                    xScan.Checked = False
                    Deliteralize_ClearNodes(e.Node)
                    frmChildActive = False

                End If

                ' LOOK FOR THE SELECTED NODE OR ITS CHILDREN IN THE DB
                For lngIndexLoop = 0 To frmApp.Session2.Lookups.GetCursor() - 1

                    frmApp.Session2.Lookups.SelectRecord(lngIndexLoop)

                    ' The tag is matched as stored, then the "\" boundary test keeps
                    ' "C:\USERS\BOBBY" from matching "C:\USERS\BOB".
                    If frmApp.Session2.Lookups.GetValue(0).StartsWith(CType(e.Node.Tag, String)) Then

                        ' Reset before loop
                        blnExclu_Val = False

                        If frmApp.Session2.Lookups.GetValue(0).Length > e.Node.Tag.Length Then

                            If frmApp.Session2.Lookups.GetValue(0).ToUpper.Substring(e.Node.Tag.Length, 1) = "\" Then

                                'WE KEEP THE SUBFOLDERS ONLY.
                                blnExclu_Val = True
                            End If
                        ElseIf frmApp.Session2.Lookups.GetValue(0).ToUpper = e.Node.Tag.ToUpper Then
                            'WE KEEP THE PARENT ALSO
                            blnExclu_Val = True
                        End If

                        ' Every record at or below this folder is marked 2; they are dropped
                        ' in the purge below.
                        If blnExclu_Val Then
                            frmApp.Session2.Lookups.SetValue(1, 2)
                            blnPurge = True
                        End If
                    End If
                Next

                ' The excluded folder is added after the marking loop, so its state 1 record is
                ' not marked 2 and survives the purge.
                frmApp.Session2.Lookups.Counters.AddNew()
                frmApp.Session2.Lookups.SetValue(0, e.Node.Tag.ToString)
                frmApp.Session2.Lookups.SetValue(1, 1)

                frmChildActive = True
                Deliteralize_ClearNodes(e.Node)
                frmChildActive = False
            End If

            ' ----------------------------------------------------------------------------------------------
            ' Drop the records marked with state 2

            If blnPurge Then

                ' Rebuilds the records without the state 2 entries; the previous branches only set
                ' the state and leave removal to this step.
                Dim objNewList As New ExcludeSchema
                For lngIndexLoop = frmApp.Session2.Lookups.GetCursor() - 1 To 0 Step -1

                    frmApp.Session2.Lookups.SelectRecord(lngIndexLoop)

                    If frmApp.Session2.Lookups.GetValue(1) <> CStr(2) Then
                        objNewList.Counters.AddNew()
                        objNewList.Counters.AddNew(frmApp.Session2.Lookups)
                    End If
                Next

                frmApp.Session2.Lookups.Records = objNewList.Records
                objNewList.Dispose()
                objNewList = Nothing

            End If

            ' Runs on every branch so the counters and sorter match the final records.
            RefreshLookups()


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Unticks every loaded descendant depth-first but leaves tvNode itself alone; callers set
    ''' frmChildActive first so these changes are ignored by the AfterCheck handler.
    ''' </summary>
    Private Sub Deliteralize_ClearNodes(ByVal tvNode As TreeNode)

        Dim lngIndexLoop As Integer

        Try
            For lngIndexLoop = 0 To tvNode.Nodes.Count - 1

                tvNode.Nodes(lngIndexLoop).Checked = False
                Deliteralize_ClearNodes(tvNode.Nodes(lngIndexLoop))
            Next

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Ticks every loaded descendant depth-first, leaving tvNode unchanged; it needs the same
    ''' frmChildActive guard as Deliteralize_ClearNodes.
    ''' </summary>
    Private Sub Deliteralize_TvwNodes(ByVal tvNode As TreeNode)

        Dim lngIndexLoop As Integer

        Try
            For lngIndexLoop = 0 To tvNode.Nodes.Count - 1

                tvNode.Nodes(lngIndexLoop).Checked = True
                Deliteralize_TvwNodes(tvNode.Nodes(lngIndexLoop))

            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs before a node opens: its children are reloaded from disk (replacing the single
    ''' placeholder), then given their ticks from the node's own state and the records. The reload
    ''' passes False, so it does not pump messages for each folder.
    ''' </summary>
    Private Sub Deliteralize_UpdateTreeColors(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles FolderTree.BeforeExpand

        Try
            RefreshTree_FromFiles_AppendChildren(e.Node, False)
            RecurseTree_CheckChildren(e.Node, False, e.Node.Checked)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Deliteralize_ToolTip(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderTree.MouseEnter
        Try
            frmApp = Me.ParentForm
            ' Releases any earlier attachment before attaching to this tree's handle, so the
            ' browser is attached to one control at a time.
            frmApp.Browser.Release()
            Dim tv As TreeView = sender
            frmApp.Browser.Attach(tv.Handle)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Detaches when the pointer leaves the tree; it uses the form stored on MouseEnter.
    ''' </summary>
    Private Sub Deliteralize_ToolTipLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderTree.MouseLeave
        Try
            frmApp.Browser.Release()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#End Region

End Class
