' Gathers the main window's UI helpers behind one object that holds the main form and reaches
' every panel through it. Mouse moves feed UpdateHoverHighlight, which marks rows in a per-item
' state list, and DrawItemBackground reads that list to paint each row, so both must be given the
' same list. The title editors' key handlers show balloon hints and record the last text and
' caret, and RestoreTypedText writes these back. DisableMainUi and EnableMainUi are used as a pair
' to lock and unlock the window, and the alias members at the end forward to these helpers under
' the names the panels call. Other members start a browser from registry data, rewrite the leading
' part of link strings, steer focus, and install or remove a mouse-wheel message filter.
Imports System.IO

''' <summary>
''' Every instance method reads the main form through mf, which only the constructor sets, so an
''' instance is useful only when it is built with a live form.
''' </summary>
Friend NotInheritable Class MainWindowHelper
#Region "Variables"

    ''' <summary>
    ''' The main form; the constructor sets it and nothing in this class replaces it.
    ''' </summary>
    Private mf As LordeTra.frmMain
    ''' <summary>
    ''' Incremented once per GotFocus event that OnControlGotFocus receives, including focus changes
    ''' it redirects itself.
    ''' </summary>
    Friend FocusEventCount As Integer
    ''' <summary>
    ''' Text of the title box as it was before the last key press, saved by the key-press hint
    ''' handlers and written back by RestoreTypedText and the EditText property.
    ''' </summary>
    Friend LastTypedText As String
    ''' <summary>
    ''' Caret position saved together with LastTypedText, so the two are restored as a pair.
    ''' </summary>
    Friend LastCaretPosition As Integer
    ''' <summary>
    ''' Name of the control that last got focus; OnControlGotFocus compares names instead of
    ''' references to decide where focus should go.
    ''' </summary>
    Friend LastFocusedName As String
    ''' <summary>
    ''' The control that last got focus; OnControlGotFocus uses it to hand focus back when it is
    ''' still visible.
    ''' </summary>
    Friend LastFocusedControl As Control
    Private toggleLock As Boolean
    Friend IsBusy As Boolean
    ''' <summary>
    ''' When True, UpdateHoverHighlight returns at once, so rows keep their current hover marks.
    ''' </summary>
    Public SuppressHover As Boolean
    ''' <summary>
    ''' The mouse-wheel filter currently registered with the application, or Nothing when none is.
    ''' </summary>
    Private messageFilter As MessageRedirectFilter
#End Region
    ''' <summary>
    ''' Builds the helper for one main form and makes sure at least one of the three statistics view
    ''' menu items is checked.
    ''' </summary>
    Sub New(ByVal _frmMain As LordeTra.frmMain)
        ' The field defaults are set before the Try, so they hold even when the menu check below
        ' throws.
        FocusEventCount = 0
        LastTypedText = String.Empty
        LastCaretPosition = 0
        IsBusy = False
        messageFilter = Nothing

        Try
            mf = _frmMain
            ' When none of the three view items is checked, the session graph item is checked, so
            ' one view is always chosen; when any one is already checked, nothing changes.
            If mf.PageRecordStore.SessionStatisticsToolStripMenuItem.Checked = False And _
                    mf.PageRecordStore.SessionGraphToolStripMenuItem.Checked = False And _
                    mf.PageRecordStore.HistoryGraphToolStripMenuItem.Checked = False Then
                mf.PageRecordStore.SessionGraphToolStripMenuItem.Checked = True
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Returns True when the export service's direct text box holds exactly one of the configured
    ''' server addresses; any exception gives False.
    ''' </summary>
    Friend Function MatchesKnownValue() As Boolean
        Try
            MatchesKnownValue = False
            Dim cnt As Integer = -1
            Dim sel As String
            ' The loop stops at the first address equal to the box text; if the list is empty, the
            ' result is False.
            For Each sel In AppSettings.ServerAddresses
                cnt += 1
                If sel = mf.GetExportService.DirectTextBox.Text Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reports whether the mouse position in e lies on a list item.
    ''' </summary>
    Friend Function HasItemAt(ByVal e As MouseEventArgs, ByVal lvw As ListView) As Boolean
        ' When GetItemAt throws, the Catch falls through, and the function returns the default
        ' False of a Boolean function.
        Try
            Dim itm As ListViewItem = Nothing
            itm = lvw.GetItemAt(e.X, e.Y)
            If itm Is Nothing Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Moves the hover mark in selItemsList to the row under the mouse: the new row gets
    ''' selNoHover, the old row goes back to Initial, and both rows are invalidated so
    ''' DrawItemBackground repaints them. e0 keeps the previous mouse event and hoverItm the hovered
    ''' item between calls, which is why both are ByRef.
    ''' </summary>
    Friend Sub UpdateHoverHighlight(ByVal e As MouseEventArgs, ByRef e0 As MouseEventArgs, ByVal lvw As ListView, ByVal invl As ArrayList, _
    ByRef hoverItm As ListViewItem, ByVal selItemsList As ArrayList)
        Try
            If SuppressHover Then Exit Sub
            If mf.IsChecked Then Exit Sub
            ' An empty or missing state list means there are no rows to mark, so nothing is
            ' tracked.
            If selItemsList IsNot Nothing Then
                If selItemsList.Count = 0 Then Exit Sub
            Else
                Exit Sub
            End If
            ' On the first call e0 is Nothing, so this block is skipped and only e0 is recorded at
            ' the end.
            If e0 Is Nothing = False Then
                ' A move is handled only when the pointer changed position by at most one pixel on
                ' each axis. For example, from (10,10) to (11,10) goes on, while from (10,10) to
                ' (13,10) only records the new position and returns.
                If Not (e0.X = e.X And e0.Y = e.Y) Then
                    If Math.Abs(e0.X - e.X) > 1 Or Math.Abs(e0.Y - e.Y) > 1 Then
                        e0 = e
                        Exit Sub
                    End If
                    Dim itmAt As ListViewItem = Nothing
                    Try
                        ' No item is looked up while the list is sorted, so itmAt stays Nothing
                        ' and the marks are left unchanged.
                        If mf.IsSorted = False Then
                            itmAt = lvw.GetItemAt(e.X, e.Y)
                        End If
                    Catch ex As Exception
                        Exit Sub
                    End Try
                    If itmAt Is Nothing = False Then
                        If hoverItm Is Nothing = False Then
                            ' Still on the same row, so the method returns before e0 is updated.
                            If itmAt.Bounds = hoverItm.Bounds Then
                                Exit Sub
                            End If
                        End If
                        ' On the very first hover hoverItm is Nothing, so no marks change and the
                        ' row is only remembered.
                        If hoverItm Is Nothing = False Then
                            ' Selected rows keep their Selected state, so only an unselected row
                            ' gets the hover mark.
                            If itmAt.Selected = False Then
                                selItemsList.Item(itmAt.Index) = AppSettings.ItemState.selNoHover
                                lvw.Invalidate(itmAt.GetBounds(ItemBoundsPortion.Entire), False)
                            End If
                            ' flg is 1 only when the previous hover row is not selected; a
                            ' selected row keeps its state.
                            Dim flg As Integer
                            If hoverItm Is Nothing OrElse hoverItm.Selected = True Then
                                flg = 0
                            Else
                                flg = 1
                            End If
                            ' With an Integer and a Boolean, And works bitwise and True counts as
                            ' -1, so 1 And True is nonzero while 0 And anything is zero. The old
                            ' row is reset only when flg is 1 and its index is non-negative.
                            If flg And hoverItm.Index >= 0 Then
                                selItemsList.Item(hoverItm.Index) = AppSettings.ItemState.Initial
                                lvw.Invalidate(hoverItm.GetBounds(ItemBoundsPortion.Entire), False)
                            End If
                        End If
                        hoverItm = itmAt
                    End If
                End If
            End If
            ' Recorded on every path that reaches here, so the next call measures its move from
            ' this position.
            e0 = e
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Paints one cell's background from the row's state in selItemsList: Selected gets the accent
    ''' gradient, selNoHover the control-face gradient, and any other state the row gradient. Each
    ''' brush is disposed in a Finally, even when FillRectangle throws.
    ''' </summary>
    Friend Sub DrawItemBackground(ByVal e As DrawListViewSubItemEventArgs, ByVal selItemsList As ArrayList)
        Dim myBrush As Drawing2D.LinearGradientBrush = Nothing
        ' With no states recorded, the owner's default drawing is left as it is.
        If selItemsList.Count = 0 Then Exit Sub
        Try 'Benötigt zur Anzeige der selektierten Einträge.
            ' selItemsList is indexed by row, so it must have at least as many entries as the list
            ' has items; a shorter list throws here, and the outer Catch then leaves the cell
            ' unpainted.
            If selItemsList.Item(e.ItemIndex) = AppSettings.ItemState.Selected Then
                If e.Item.GetBounds(ItemBoundsPortion.Entire).Height > 0 Then 'Workaround für .net Bug
                    ' The gradient spans the whole item's bounds while only this cell's bounds are
                    ' filled, so all the cells of a row share one continuous gradient.
                    myBrush = New Drawing2D.LinearGradientBrush( _
                    e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, Drawing2D.LinearGradientMode.Vertical)
                Else
                    Exit Sub
                End If
                Try
                    e.Graphics.FillRectangle(myBrush, e.Bounds)
                Catch ex As Exception
                Finally
                    myBrush.Dispose()
                    myBrush = Nothing
                End Try
                ' Leaves after painting so that the later branches do not paint over the selected
                ' row.
                Exit Sub
            End If
            If selItemsList.Item(e.ItemIndex) = AppSettings.ItemState.selNoHover Then
                If mf.FilePanelState.ToolStripTrackSwitch1.Checked Then
                    myBrush = New Drawing2D.LinearGradientBrush( _
                    e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, Drawing2D.LinearGradientMode.Vertical)
                Else
                    myBrush = New Drawing2D.LinearGradientBrush( _
                    e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorControlFace, AppSettings.ColorControlBorder, Drawing2D.LinearGradientMode.Vertical)
                End If
                Try
                    e.Graphics.FillRectangle(myBrush, e.Bounds)
                Catch ex As Exception
                Finally
                    myBrush.Dispose()
                    myBrush = Nothing
                End Try
                Exit Sub
            End If
            ''Wenn keine Selektion und nicht in Modus selectAll
            myBrush = New Drawing2D.LinearGradientBrush( _
            e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorRowLight, AppSettings.ColorHeaderBack, Drawing2D.LinearGradientMode.Vertical)
            Try
                e.Graphics.FillRectangle(myBrush, e.Bounds)
            Catch ex As Exception
            Finally
                myBrush.Dispose()
                myBrush = Nothing
            End Try
        Catch ex As Exception

        End Try
    End Sub
#Region "generalBrowser"
    ''' <summary>
    ''' Tries several ways to start a browser, in a fixed order: the registry app path for HTMLFILE,
    ''' then the user value under WinHistory, then the user value under iexplore.exe, and finally
    ''' the target made by joining ResourceText98 and ResourceText114. It returns True once a
    ''' process has been started; an exception anywhere gives the default False.
    ''' </summary>
    Friend Function OpenSupportPage() As Boolean
        Try
            Dim res As String

            res = Me.GetRegistryAppPath("HTMLFILE")
            ' An empty result means neither registry hive had a default value for that path.
            If res <> String.Empty Then
                Process.Start(res)
                Return True
            End If
            Dim isvista As Boolean
            Dim browser As String = String.Empty
            isvista = False
            browser = Me.GetRegistryUserValue("WinHistory")
            If browser <> String.Empty Then
                Dim index As Integer
                Dim beginning As String
                ' For the WinHistory value, the command is this fixed prefix followed by the value
                ' from its ">>" marker to the end.
                beginning = "iexplore -nohome "
                ' When the value has no ">>", IndexOf gives -1, Substring then throws, and the
                ' function ends with False without trying the later steps.
                index = browser.IndexOf(">>")
                ' A tail that contains "dvtb" is not started, and the method goes on to the
                ' iexplore.exe step.
                If browser.Substring(index, browser.Length - index).Contains("dvtb") Then
                    isvista = False
                Else
                    Dim whistory As String
                    whistory = beginning + browser.Substring(index, browser.Length - index)
                    ' The command splits at the first space: the text before it is the program and
                    ' everything after is the argument string, which begins with "-nohome ".
                    Dim sp As Integer = whistory.IndexOf(" "c)
                    Process.Start(whistory.Substring(0, sp), whistory.Substring(sp + 1))
                    Return True
                End If
            End If
            browser = Me.GetRegistryUserValue("iexplore.exe")
            If browser <> String.Empty Then
                ' A value containing "Legacy" is skipped in favour of the final fallback.
                If browser.Contains("Legacy") Then
                    isvista = False
                Else
                    Process.Start(browser)
                    Return True
                End If
            End If
            If isvista = False Then
                Process.Start(AppSettings.ResourceText98 & AppSettings.ResourceText114)
                Return True
            End If
            Return False
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Reads the default value of a key whose path joins two string-table parts around w, looking
    ''' first in LocalMachine and then in CurrentUser. A non-empty LocalMachine value is returned at
    ''' once; otherwise the CurrentUser value, or String.Empty when that key or value is missing.
    ''' </summary>
    Friend Function GetRegistryAppPath(ByVal w As String) As String
        Dim app As String = String.Empty
        Dim vr As String = StringTable.GetString(-1894258390) + w + StringTable.GetString(-1894258321)
        Try
            Dim reg1 As Microsoft.Win32.RegistryKey = Nothing
            Dim test As String = String.Empty
            ' A failure to open the key is swallowed, so reg1 stays Nothing and the CurrentUser
            ' lookup runs instead.
            Try
                reg1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(vr)
            Catch ex As Exception
            End Try
            If reg1 Is Nothing Then
            Else
                test = CStr(reg1.GetValue("")) 'Get default value
                reg1.Close()
            End If
            ' A value that is Nothing compares equal to String.Empty with the VB = operator, so a
            ' missing value and an empty value both move on to CurrentUser.
            If test = String.Empty Then
            Else
                app = test
                Return app
            End If
        Catch exc As Exception
        End Try

        Try
            Dim reg2 As Microsoft.Win32.RegistryKey = Nothing
            Dim test As String = String.Empty
            Try
                reg2 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(vr)
            Catch ex As Exception
            End Try
            If reg2 Is Nothing Then
                Return String.Empty
            Else
                test = CStr(reg2.GetValue(""))
                reg2.Close()
            End If
            ' Unlike the LocalMachine step, an empty CurrentUser value is returned as it is, which
            ' is still an empty string for the caller.
            If test Is Nothing Then
                Return String.Empty
            Else
                app = test
                Return app
            End If
        Catch exc As Exception
        End Try
        Return app
    End Function
    ''' <summary>
    ''' Returns the Application value of the CurrentUser key at a string-table prefix plus w, or
    ''' String.Empty when the key or the value is missing or cannot be read.
    ''' </summary>
    Friend Function GetRegistryUserValue(ByVal w As String) As String
        Dim app As String = String.Empty
        Dim vr As String = StringTable.GetString(-1894258347) + w
        Try
            Dim reg As Microsoft.Win32.RegistryKey = Nothing
            Dim test As String = String.Empty
            Try
                reg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(vr)
            Catch ex As Exception
            End Try
            If reg Is Nothing Then
                Return String.Empty
            Else
                test = CStr(reg.GetValue("Application"))
                reg.Close()
            End If
            If test Is Nothing Then
                Return String.Empty
            Else
                app = test
                Return app
            End If
        Catch exc As Exception
        End Try
        Return app
    End Function
    ''' <summary>
    ''' Reports whether a fixed CurrentUser key, whose path comes from the string table, exists; any
    ''' failure counts as not present.
    ''' </summary>
    Friend Function IsRegistryKeyPresent() As Boolean
        Dim rv2 As String
        Dim resultX As Boolean = False
        rv2 = StringTable.GetString(-1894258021)
        Try
            Dim reg3 As Microsoft.Win32.RegistryKey = Nothing
            Try
                reg3 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(rv2)
            Catch ex As Exception
            End Try
            If reg3 Is Nothing Then
                resultX = False
            Else
                resultX = True
                reg3.Close()
            End If
        Catch exc As Exception
        End Try
        Return resultX
    End Function
    ''' <summary>
    ''' Checks whether the file's extension, upper-cased and with its leading dot as
    ''' Path.GetExtension returns it (".TXT" for "a.txt"), occurs in AppSettings.FavoriteList.
    ''' BinarySearch gives a correct answer only when that list is sorted in the same order with
    ''' upper-case entries.
    ''' </summary>
    Shared Function HasSupportedExtension(ByVal filename As String) As Boolean
        Dim result As Boolean = False
        Try
            ' A name without an extension searches for an empty string; a Nothing filename throws
            ' here, and the Catch leaves the result False.
            If AppSettings.FavoriteList.BinarySearch(Path.GetExtension(filename).ToUpper) > -1 Then
                result = True
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Posts a fixed string-table body to the address joined from ResourceText100 and
    ''' ResourceObject04, and returns True only when HttpPostClient.LastResponse equals a fixed
    ''' string-table reply; an exception gives the default False.
    ''' </summary>
    Friend Function CheckActivationStatus() As Boolean
        Try
            Dim ret As String
            Dim success As Boolean = HttpPostClient.SubmitPostRequest(CStr(AppSettings.ResourceText100 & AppSettings.ResourceObject04), _
            StringTable.GetString(-1894315931), String.Empty)
            ret = HttpPostClient.LastResponse
            If ret = StringTable.GetString(-1894297178) Then
                Return True
            End If
            Return False
        Catch ex As Exception
        End Try
    End Function

#End Region
    ''' <summary>
    ''' Empties the three result list views and the result data of the three forms; if one of them
    ''' throws, the ones after it are left unchanged.
    ''' </summary>
    Friend Sub ClearResultLists()
        Try
            mf.Tracker.ResultListView.Items.Clear()
            mf.Navigator.ResultListView.Items.Clear()
            mf.Grabber.ResultListView.Items.Clear()

            mf.MainForm.ResultData.Clear()
            mf.DetailForm.ResultData.Clear()
            mf.StartupForm.ResultData.Clear()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides these toolbar buttons on both scan panels; nothing here shows them again.
    ''' </summary>
    Friend Sub HideSideMenuItems()
        Try
            mf.ScanOptionsValue.OnlineButton.Visible = False
            mf.ScanOptionsValue.PrintButton.Visible = False
            mf.ScanOptionsValue.ZoomButton.Visible = False
            mf.ScanOptionsValue.StopButton.Visible = False

            mf.ScanResultValue.NavigateButton.Visible = False
            mf.ScanResultValue.OnlineButton.Visible = False
            mf.ScanResultValue.HighlightButton.Visible = False
            mf.ScanResultValue.RefreshButton.Visible = False
            mf.ScanResultValue.StopButton.Visible = False
            mf.ScanResultValue.ZoomButton.Visible = False
            mf.ScanResultValue.PrintButton.Visible = False
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub HideTwoPanels()
        Try
            mf.ZoomPanel.Visible = False
            mf.ResultsGrid.Visible = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the first and third sessions' lists while keeping the scroll position and the main
    ''' selection, then reselects the row of the queue or preview tab when one of them is showing.
    ''' </summary>
    Friend Sub RestoreListSelection()
        Try
            Dim slvw As ViewRefresher
            ' Read before the rebuild, since rebuilding replaces the items; with an empty list
            ' TopItem is Nothing, this throws, and nothing is rebuilt.
            Dim tpi As Integer = mf.RightListView.TopItem.Index
            mf.InitializeFirstSession()
            slvw = New ViewRefresher(mf)
            slvw.RebuildForCurrentView(False)
            mf.RightListView.TopItem = mf.RightListView.Items(tpi)
            mf.RightListView.TopItem = mf.RightListView.Items(tpi)
            ' The hover index is cleared because the rebuilt rows no longer carry the old hover
            ' mark.
            mf._listState.itemHover = -1
            ' -1 means no selection; any other value must be a valid row index in the rebuilt
            ' list.
            If mf._listState.mainSelectedIndex > -1 Then
                mf.RightListView.Items(mf._listState.mainSelectedIndex).Selected = True
            End If
            mf.InitializeThirdSession()
            ' The top index is read again because the third session's set-up may have scrolled the
            ' list.
            tpi = mf.RightListView.TopItem.Index
            slvw.RebuildTreeView(False)
            mf.RightListView.TopItem = mf.RightListView.Items(tpi)
            mf.RightListView.TopItem = mf.RightListView.Items(tpi)
            mf._listState.itemHover = -1
            If mf._listState.mainSelectedIndex > -1 Then
                mf.RightListView.Items(mf._listState.mainSelectedIndex).Selected = True
            End If
            ' Tab 6 is the queue and tab 7 the preview progress list; each reselects its own
            ' stored main index, and other tabs need no reselection.
            Select Case mf.ResultTabs.SelectedIndex
                Case 6
                    mf.Queue.itemHover = -1
                    mf.Queue.ItemsListView.Items(mf.Queue.mainSelectedIndex).Selected = True
                Case 7
                    mf.PreviewProgress.itemHover = -1
                    mf.PreviewProgress.ItemsListView.Items(mf.PreviewProgress.mainSelectedIndex).Selected = True
            End Select
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Replaces a LinkSuffix or HelpUrl found at index 2 of s with PendingSearch or ActiveSearch
    ''' from their third character on, keeping the first two characters of s. For example, with a
    ''' LinkSuffix of length 5 and s of length 10, s(2..6) is compared and the result is s(0..1)
    ''' plus the rest of PendingSearch plus s from index 6 to the end.
    ''' </summary>
    Friend Shared Function RestoreUrlPrefixes(ByVal s As String) As String
        Dim resS As String = s
        Try
            ' The length check keeps Substring inside s; a shorter s is returned unchanged.
            If s.Length >= AppSettings.LinkSuffix.Length + 2 Then
                If s.Substring(2, AppSettings.LinkSuffix.Length) = AppSettings.LinkSuffix Then
                    resS = s.Substring(0, 2) + AppSettings.PendingSearch.Substring(2, AppSettings.PendingSearch.Length - 2) + s.Substring(AppSettings.LinkSuffix.Length + 1, s.Length - AppSettings.LinkSuffix.Length - 1)
                End If
            End If
            ' This check also reads the original s, so when both tests match, the HelpUrl result
            ' replaces the LinkSuffix result.
            If s.Length >= AppSettings.HelpUrl.Length + 2 Then
                If s.Substring(2, AppSettings.HelpUrl.Length) = AppSettings.HelpUrl Then
                    resS = s.Substring(0, 2) + AppSettings.ActiveSearch.Substring(2, AppSettings.ActiveSearch.Length - 2) + s.Substring(AppSettings.HelpUrl.Length + 1, s.Length - AppSettings.HelpUrl.Length - 1)
                End If
            End If
        Catch ex As Exception
        End Try
        Return resS
    End Function
    ''' <summary>
    ''' Finds the key taken from ActiveSearch (or PendingSearch), dropping its first two characters
    ''' and its last one, compared without case; when the key starts at index 2 of s, that part is
    ''' swapped for IconFile (or LinkPrefix). With a key of length 4 and s of length 12, the result
    ''' is s(0..1) plus IconFile plus s(7..11), so one character after the match is skipped.
    ''' </summary>
    Friend Shared Function ConvertLinkPrefix(ByVal s As String) As String
        Dim resS As String = s
        Try
            If s.ToUpper.Contains(AppSettings.ActiveSearch.Substring(2, AppSettings.ActiveSearch.Length - 3).ToUpper) Then
                Dim index As Integer = s.ToUpper.IndexOf(AppSettings.ActiveSearch.Substring(2, AppSettings.ActiveSearch.Length - 3).ToUpper)
                If index = 2 Then
                    Dim length As Integer = AppSettings.ActiveSearch.Substring(2, AppSettings.ActiveSearch.Length - 3).Length
                    ' When s ends right after the key, the count s.Length - length - 3 is
                    ' negative, Substring throws, and s comes back unchanged.
                    resS = s.Substring(0, 2) + AppSettings.IconFile + s.Substring(index + length + 1, s.Length - length - 3)
                End If
                ' A match on the ActiveSearch key anywhere in s ends the method, even when it is
                ' not at index 2, so the PendingSearch test then does not run.
                Exit Try
            End If
            If s.ToUpper.Contains(AppSettings.PendingSearch.Substring(2, AppSettings.PendingSearch.Length - 3).ToUpper) Then
                Dim index As Integer = s.ToUpper.IndexOf(AppSettings.PendingSearch.Substring(2, AppSettings.PendingSearch.Length - 3).ToUpper)
                If index = 2 Then
                    Dim length As Integer = AppSettings.PendingSearch.Substring(2, AppSettings.PendingSearch.Length - 3).Length
                    resS = s.Substring(0, 2) + AppSettings.LinkPrefix + s.Substring(index + length + 1, s.Length - length - 3)
                End If
            End If
        Catch ex As Exception
        End Try
        Return resS
    End Function
    ''' <summary>
    ''' Maps an IconFile at index 2 to HelpUrl, and otherwise a LinkPrefix at index 2 to LinkSuffix,
    ''' keeping the first two characters of s. Any text after the match loses its first character;
    ''' when nothing follows, the replacement loses its last character instead.
    ''' </summary>
    Friend Shared Function SwapLinkPrefix(ByVal s As String) As String
        Dim resS As String = s
        Try
            If s.Length >= 2 + AppSettings.IconFile.Length Then
                If s.Substring(2, AppSettings.IconFile.Length) = AppSettings.IconFile Then
                    ' With IconFile of length 3 and s of length 8, the tail is s.Substring(6, 2),
                    ' the last two characters; when s has exactly 5 characters, the result is
                    ' s(0..1) plus HelpUrl without its last character.
                    If s.Length > AppSettings.IconFile.Length + 2 Then
                        s = s.Substring(0, 2) + AppSettings.HelpUrl + s.Substring(3 + AppSettings.IconFile.Length, s.Length - 3 - AppSettings.IconFile.Length)
                    Else
                        s = s.Substring(0, 2) + AppSettings.HelpUrl.Substring(0, AppSettings.HelpUrl.Length - 1)
                    End If
                    resS = s
                    ' Once the IconFile form has matched, the LinkPrefix test is skipped.
                    Exit Try
                End If
            End If
            If s.Length >= 2 + AppSettings.LinkPrefix.Length Then
                If s.Substring(2, AppSettings.LinkPrefix.Length) = AppSettings.LinkPrefix Then
                    If s.Length > AppSettings.LinkPrefix.Length + 2 Then
                        s = s.Substring(0, 2) + AppSettings.LinkSuffix + s.Substring(3 + AppSettings.LinkPrefix.Length, s.Length - 3 - AppSettings.LinkPrefix.Length)
                    Else
                        s = s.Substring(0, 2) + AppSettings.LinkSuffix.Substring(0, AppSettings.LinkSuffix.Length - 1)
                    End If
                    resS = s
                End If
            End If
        Catch ex As Exception
        End Try
        Return resS
    End Function
    ''' <summary>
    ''' Compares s with PendingSearch, or else ActiveSearch, from the second character to the end of
    ''' that pattern, and replaces the match with LinkSuffix or HelpUrl after the first two
    ''' characters of s. With a pattern of length 6 and s of length 10, s(1..5) is compared and the
    ''' result is s(0..1) plus LinkSuffix plus s(7..9), so s(6) is dropped.
    ''' </summary>
    Friend Shared Function ApplyLinkPrefix(ByVal s As String) As String
        Dim resS As String = s
        Try
            ' s must be at least as long as the pattern; a shorter s is returned unchanged.
            If s.Length >= AppSettings.PendingSearch.Length Then
                If s.Substring(1, AppSettings.PendingSearch.Length - 1) = AppSettings.PendingSearch.Substring(1, AppSettings.PendingSearch.Length - 1) Then
                    resS = s.Substring(0, 2) + AppSettings.LinkSuffix
                    If s.Length > AppSettings.PendingSearch.Length Then
                        resS = resS + s.Substring(AppSettings.PendingSearch.Length + 1, s.Length - AppSettings.PendingSearch.Length - 1)
                    End If
                    ' A PendingSearch match ends the method, so ActiveSearch is tested only when
                    ' PendingSearch did not match.
                    Exit Try
                End If
            End If
            If s.Length >= AppSettings.ActiveSearch.Length Then
                If s.Substring(1, AppSettings.ActiveSearch.Length - 1) = AppSettings.ActiveSearch.Substring(1, AppSettings.ActiveSearch.Length - 1) Then
                    resS = s.Substring(0, 2) + AppSettings.HelpUrl
                    If s.Length > AppSettings.ActiveSearch.Length Then
                        resS = resS + s.Substring(AppSettings.ActiveSearch.Length + 1, s.Length - AppSettings.ActiveSearch.Length - 1)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Return resS
    End Function
    ''' <summary>
    ''' Handler that HookFocusEvents attaches to every control's GotFocus. While the previously
    ''' focused control is still visible, it may send focus back: to the search box or the URL box,
    ''' to a session text box when focus leaves the three session boxes, or away from the preview
    ''' browser depending on its lock flags. The control that ends up with focus becomes the new
    ''' LastFocusedControl.
    ''' </summary>
    Protected Sub OnControlGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim entry As Control = CType(sender, Control)
            FocusEventCount += 1

            ' With no previous control, or when it is hidden, the new control simply becomes the
            ' last one.
            If LastFocusedControl Is Nothing = False Then
                If LastFocusedControl.Visible = True Then
                    ' The search box and the URL box keep focus for as long as they stay visible,
                    ' whatever control received it.
                    If LastFocusedName = mf.SearchBox.Name Then
                        mf.SearchBox.Focus()
                        entry = mf.SearchBox
                    ElseIf LastFocusedName = mf.UrlBox.Name Then
                        mf.UrlBox.Focus()
                        entry = mf.UrlBox
                    ElseIf LastFocusedName = mf.Session.TitleTextBox.Name Or _
                    LastFocusedName = mf.Session.UrlTextBox.Name Or _
                    LastFocusedName = mf.Session.NoteTextBox.Name Then
                        ' Moving focus among the three session boxes is allowed; moving it
                        ' anywhere else puts it back on the session box that had it.
                        If entry.Name <> mf.Session.TitleTextBox.Name And _
                        entry.Name <> mf.Session.UrlTextBox.Name And _
                        entry.Name <> mf.Session.NoteTextBox.Name Then
                            LastFocusedControl.Focus()
                            entry = LastFocusedControl
                        End If
                    ElseIf (entry.Name = StringTable.GetString(-1894316627) And LastFocusedName = mf.PreviewForm.PreviewBrowser.Name) Then
                        'TabControl gelockt
                        entry = mf.TreeHost.TreeViewControl
                        entry.Focus()
                    ElseIf LastFocusedName = mf.PreviewForm.PreviewBrowser.Name And _
                    mf.PreviewForm.lock = False And mf.PreviewForm.lock2 = False Then
                        If entry.Name <> mf.TreeHost.TreeViewControl.Name Then
                            LastFocusedControl.Focus()
                            entry = LastFocusedControl
                        End If
                    ElseIf LastFocusedName = mf.PreviewForm.PreviewBrowser.Name And _
                    mf.PreviewForm.lock = True Then
                        If entry.Name <> mf.TreeHost.TreeViewControl.Name Then
                            If entry.Name <> mf.SearchPanel.SearchTextBox.Name Then
                                entry = mf.PreviewForm.BrowserHost.WebBrowserControl
                                mf.PreviewForm.BrowserHost.WebBrowserControl.Focus()
                            End If
                        End If

                    End If
                End If
            End If
            ' Stores the final target, which may differ from the sender, so the next event
            ' compares with the control that really has focus.
            LastFocusedControl = entry
            LastFocusedName = entry.Name
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Attaches OnControlGotFocus to every control on the main form and, through
    ''' HandleInnerControls, to all their nested controls. AddHandler does not check for an existing
    ''' handler, so a second call attaches each handler again and every focus event is then handled
    ''' twice; controls added after the call are not hooked.
    ''' </summary>
    Friend Sub HookFocusEvents()
        Dim ctrl As Control
        Try
            For Each ctrl In mf.Controls
                Try
                    AddHandler ctrl.GotFocus, AddressOf OnControlGotFocus
                Catch ex As Exception
                    'No control
                End Try
                ' Called even when AddHandler failed for this control, so its children are still
                ' hooked.
                HandleInnerControls(ctrl)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Walks the control tree depth first, hooking each child before descending into its own
    ''' children.
    ''' </summary>
    Private Sub HandleInnerControls(ByVal ctrlx As Control)
        Try
            Dim ctrl As Control
            For Each ctrl In ctrlx.Controls
                Try
                    AddHandler ctrl.GotFocus, AddressOf OnControlGotFocus
                Catch ex As Exception
                    'No control
                End Try
                If ctrl.Controls.Count > 0 Then
                    HandleInnerControls(ctrl)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Turns on highlight mode for whichever side's track switch is checked: the list side sets
    ''' IsHovering and swaps the highlight buttons to image 103 with ResourceText07, and the file
    ''' side sets IsSelecting and swaps the lock buttons to image 103 with ResourceText08.
    ''' DisableHighlightMode undoes exactly the side whose flag is set.
    ''' </summary>
    Friend Sub EnableHighlightMode()
        Try
            If mf._listState.ToolStripTrackSwitch.Checked Then
                mf.IsHovering = True
                mf._listState.HighlightActive = True
                ApplyButtonImage(mf.BrowserToolbar.HighlightButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText07)
                ApplyButtonImage(mf.ScanOptionsValue.HighlightButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText07)
                ApplyButtonImage(mf.ScanResultValue.HighlightButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText07)
            End If
            If mf.FilePanelState.ToolStripTrackSwitch1.Checked Then
                mf.IsSelecting = True
                mf.FilePanelState.HighlightActive = True
                ApplyButtonImage(mf.ImageScannerValue.LockButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText08)
                ApplyButtonImage(mf.PageScannerValue.LockButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText08)
                ApplyButtonImage(mf.LinkScannerValue.LockButton, ImageResources.GetBitmapResource103(), AppSettings.ResourceText08)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Undoes EnableHighlightMode only for the sides whose flags are set and puts image 102 with
    ''' ResourceText03 back on their buttons, so calling it when nothing is active only clears
    ''' IsExpanded.
    ''' </summary>
    Friend Sub DisableHighlightMode()
        Try
            If mf.IsHovering Then
                mf._listState.HighlightActive = False
                mf.IsHovering = False
                ApplyButtonImage(mf.BrowserToolbar.HighlightButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                ApplyButtonImage(mf.ScanOptionsValue.HighlightButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                ApplyButtonImage(mf.ScanResultValue.HighlightButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            End If
            If mf.IsSelecting Then
                mf.FilePanelState.HighlightActive = False
                mf.IsSelecting = False
                ApplyButtonImage(mf.PageScannerValue.LockButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                ApplyButtonImage(mf.ImageScannerValue.LockButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
                ApplyButtonImage(mf.LinkScannerValue.LockButton, ImageResources.GetBitmapResource102(), AppSettings.ResourceText03)
            End If
            If mf.IsExpanded Then
                mf.IsExpanded = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes the item count into CountLabel2 with the format for the current view: ResourceText58
    ''' for links, ResourceText59 for pages and meta. A count of 1 passes an empty second argument,
    ''' a larger count passes ". ", and a count of 0 or below leaves the label unchanged; for
    ''' example, 3 in the links view gives String.Format(ResourceText58, 3, ". ").
    ''' </summary>
    Friend Sub UpdateItemCountLabel()
        Try
            If mf.Session2.ItemCounter.GetCursor() = 1 Then
                If mf.ResultState = ViewMode.Links Then
                    mf.CountLabel2.Text = String.Format(AppSettings.ResourceText58, _
                    mf.Session2.ItemCounter.GetCursor(), String.Empty)
                ElseIf mf.ResultState = ViewMode.Pages Then
                    mf.CountLabel2.Text = String.Format(AppSettings.ResourceText59, _
                    mf.Session2.ItemCounter.GetCursor(), String.Empty)
                ElseIf mf.ResultState = ViewMode.Meta Then
                    mf.CountLabel2.Text = String.Format(AppSettings.ResourceText59, _
                    mf.Session2.ItemCounter.GetCursor(), String.Empty)
                End If
            Else
                If mf.Session2.ItemCounter.GetCursor() > 0 Then
                    If mf.ResultState = ViewMode.Links Then
                        mf.CountLabel2.Text = String.Format(AppSettings.ResourceText58, _
                        mf.Session2.ItemCounter.GetCursor(), ". ")
                    ElseIf mf.ResultState = ViewMode.Pages Then
                        mf.CountLabel2.Text = String.Format(AppSettings.ResourceText59, _
                        mf.Session2.ItemCounter.GetCursor(), ". ")
                    ElseIf mf.ResultState = ViewMode.Meta Then
                        mf.CountLabel2.Text = String.Format(AppSettings.ResourceText59, _
                        mf.Session2.ItemCounter.GetCursor(), ". ")
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Enables or disables the navigate and refresh buttons and both queue toolbars together, from
    ''' the first argument alone.
    ''' </summary>
    Friend Sub SetToolbarState(ByVal one As Boolean, ByVal two As String)
        Try
            mf.BrowserToolbar.NavigateButton.Enabled = one
            mf.ScanOptionsValue.NavigateButton.Enabled = one
            mf.ScanOptionsValue.RefreshButton.Enabled = one

            mf.Queue.AddButton.Enabled = one
            mf.Queue.RemoveButton.Enabled = one
            mf.Queue.MoveUpButton.Enabled = one
            mf.Queue.MoveDownButton.Enabled = one
            mf.Queue.ClearButton.Enabled = one
            mf.Queue.StartButton.Enabled = one

            mf.PreviewProgress.AddButton.Enabled = one
            mf.PreviewProgress.RemoveButton.Enabled = one
            mf.PreviewProgress.MoveUpButton.Enabled = one
            mf.PreviewProgress.MoveDownButton.Enabled = one
            mf.PreviewProgress.ClearButton.Enabled = one
            mf.PreviewProgress.StartButton.Enabled = one
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Sets the link scanner's buttons and the tracker's menu items to _one. When enabling, edit,
    ''' delete, move up, move down, cut and paste are switched off again, so True leaves those six
    ''' disabled while False disables every item.
    ''' </summary>
    Friend Sub SetMainMenuItemsEnabled(ByVal _one As Boolean)
        Try
            mf.LinkScannerValue.ScanButton.Enabled = _one
            mf.LinkScannerValue.ExportButton.Enabled = _one
            mf.LinkScannerValue.CopyButton.Enabled = _one
            mf.LinkScannerValue.FilterButton.Enabled = _one
            mf.LinkScannerValue.SortButton.Enabled = _one
            mf.LinkScannerValue.ClearListButton.Enabled = _one
            mf.LinkScannerValue.SettingsButton.Enabled = _one

            mf.Tracker.OpenItem.Enabled = _one
            mf.Tracker.EditItem.Enabled = _one
            mf.Tracker.DeleteItem.Enabled = _one
            mf.Tracker.RenameItem.Enabled = _one
            mf.Tracker.MoveUpItem.Enabled = _one
            mf.Tracker.CopyItem.Enabled = _one
            mf.Tracker.MoveDownItem.Enabled = _one
            mf.Tracker.CutItem.Enabled = _one
            mf.Tracker.PasteItem.Enabled = _one
            mf.Tracker.SelectAllItem.Enabled = _one
            mf.Tracker.ExportItem.Enabled = _one
            mf.Tracker.ImportItem.Enabled = _one
            mf.Tracker.PrintItem.Enabled = _one
            ' ImportItem is set a second time here with the same value, which changes nothing.
            mf.Tracker.ImportItem.Enabled = _one
            mf.Tracker.PropertiesItem.Enabled = _one
            mf.Tracker.RefreshItem.Enabled = _one

            If _one Then
                mf.Tracker.EditItem.Enabled = False
                mf.Tracker.DeleteItem.Enabled = False
                mf.Tracker.MoveUpItem.Enabled = False
                mf.Tracker.MoveDownItem.Enabled = False
                mf.Tracker.CutItem.Enabled = False
                mf.Tracker.PasteItem.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Enables or disables the search buttons of the context bar and of the main, detail and
    ''' startup forms together.
    ''' </summary>
    Friend Sub SetSearchControlsEnabled(ByVal one As Boolean)
        Try
            mf.ContextButtons.SearchButton.Enabled = one
            mf.ContextButtons.FindNextButton.Enabled = one
            mf.ContextButtons.FindPreviousButton.Enabled = one
            mf.ContextButtons.MatchCaseButton.Enabled = one
            mf.ContextButtons.WholeWordButton.Enabled = one
            mf.ContextButtons.ClearSearchButton.Enabled = one

            mf.MainForm.SearchInput.Enabled = one
            mf.MainForm.SearchGoButton.Enabled = one
            mf.MainForm.SearchOptionsButton.Enabled = one
            mf.MainForm.SearchNextButton.Enabled = one
            mf.MainForm.SearchPrevButton.Enabled = one
            mf.MainForm.SearchClearButton.Enabled = one

            mf.DetailForm.SearchInput.Enabled = one
            mf.DetailForm.SearchGoButton.Enabled = one
            mf.DetailForm.SearchOptionsButton.Enabled = one
            mf.DetailForm.SearchNextButton.Enabled = one
            mf.DetailForm.SearchPrevButton.Enabled = one
            mf.DetailForm.SearchClearButton.Enabled = one

            mf.StartupForm.SearchInput.Enabled = one
            mf.StartupForm.SearchGoButton.Enabled = one
            mf.StartupForm.SearchOptionsButton.Enabled = one
            mf.StartupForm.SearchNextButton.Enabled = one
            mf.StartupForm.SearchPrevButton.Enabled = one
            mf.StartupForm.SearchClearButton.Enabled = one

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same enabling pattern to the image and page scanners, the grabber and the
    ''' navigator, then to the tracker and the search controls through the two helpers above. When
    ''' enabling, each item list turns its edit, delete, move, cut and paste items off again.
    ''' </summary>
    Friend Sub SetPanelsEnabled(ByVal one As Boolean, ByVal two As String)
        Try

            mf.ImageScannerValue.ScanButton.Enabled = one
            mf.ImageScannerValue.ExportButton.Enabled = one
            mf.ImageScannerValue.CopyButton.Enabled = one
            mf.ImageScannerValue.FilterButton.Enabled = one
            mf.ImageScannerValue.SortButton.Enabled = one
            mf.ImageScannerValue.ClearListButton.Enabled = one
            mf.ImageScannerValue.SettingsButton.Enabled = one

            mf.PageScannerValue.ScanButton.Enabled = one
            mf.PageScannerValue.ExportButton.Enabled = one
            mf.PageScannerValue.CopyButton.Enabled = one
            mf.PageScannerValue.FilterButton.Enabled = one
            mf.PageScannerValue.SortButton.Enabled = one
            mf.PageScannerValue.ClearListButton.Enabled = one
            mf.PageScannerValue.SettingsButton.Enabled = one

            mf.Grabber.OpenItem.Enabled = one
            mf.Grabber.EditItem.Enabled = one
            mf.Grabber.DeleteItem.Enabled = one
            mf.Grabber.MoveUpItem.Enabled = one
            mf.Grabber.RenameItem.Enabled = one
            mf.Grabber.CopyItem.Enabled = one
            mf.Grabber.MoveDownItem.Enabled = one
            mf.Grabber.CutItem.Enabled = one
            mf.Grabber.PasteItem.Enabled = one
            mf.Grabber.SelectAllItem.Enabled = one
            mf.Grabber.ExportItem.Enabled = one
            mf.Grabber.ImportItem.Enabled = one
            mf.Grabber.PrintItem.Enabled = one
            mf.Grabber.RefreshItem.Enabled = one

            If one Then
                mf.Grabber.OpenItem.Enabled = True
                mf.Grabber.EditItem.Enabled = False
                mf.Grabber.DeleteItem.Enabled = False
                mf.Grabber.MoveUpItem.Enabled = False
                mf.Grabber.MoveDownItem.Enabled = False
                mf.Grabber.CutItem.Enabled = False
                mf.Grabber.PasteItem.Enabled = False
            End If

            mf.Navigator.OpenItem.Enabled = one
            mf.Navigator.EditItem.Enabled = one
            mf.Navigator.DeleteItem.Enabled = one
            mf.Navigator.RenameItem.Enabled = one
            mf.Navigator.MoveUpItem.Enabled = one
            mf.Navigator.CopyItem.Enabled = one
            mf.Navigator.MoveDownItem.Enabled = one
            mf.Navigator.CutItem.Enabled = one
            mf.Navigator.PasteItem.Enabled = one
            mf.Navigator.SelectAllItem.Enabled = one
            mf.Navigator.ExportItem.Enabled = one
            mf.Navigator.ImportItem.Enabled = one
            mf.Navigator.PrintItem.Enabled = one
            mf.Navigator.PropertiesItem.Enabled = one
            mf.Navigator.RefreshItem.Enabled = one

            If one Then
                mf.Navigator.EditItem.Enabled = False
                mf.Navigator.DeleteItem.Enabled = False
                mf.Navigator.MoveUpItem.Enabled = False
                mf.Navigator.MoveDownItem.Enabled = False
                mf.Navigator.CutItem.Enabled = False
                mf.Navigator.PasteItem.Enabled = False
            End If

            ' These calls run last, so the tracker and search controls take their state after the
            ' panels above.
            SetMainMenuItemsEnabled(one)
            SetSearchControlsEnabled(one)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Locks the main window for the length of a long task: sets IsPaused and disables the panels,
    ''' list views and option controls. Only the two main-menu items named by the string table stay
    ''' enabled. EnableMainUi is its counterpart and must be called to unlock the window again.
    ''' </summary>
    Friend Sub DisableMainUi()
        Dim tsi As ToolStripMenuItem
        Try
            mf.IsPaused = True
            mf.ImageScannerValue.Enabled = False
            mf.BrowserToolbar.Enabled = False
            mf.PageScannerValue.Enabled = False
            mf.ScanOptionsValue.Enabled = False
            mf.LinkScannerValue.Enabled = False
            mf.SummaryPanel.Enabled = False
            mf.LinkCollectionValue.Enabled = False
            mf.ExportTab.Enabled = False
            For Each tsi In mf.MainMenu.Items
                If tsi.Name <> StringTable.GetString(-1894257923) And _
                tsi.Name <> StringTable.GetString(-1894257934) Then
                    tsi.Enabled = False
                Else
                    tsi.Enabled = True
                End If
            Next
            mf.Queue.ItemsListView.Enabled = False
            mf.Grabber.ResultListView.Enabled = False
            mf.PreviewProgress.ItemsListView.Enabled = False
            mf.Navigator.ResultListView.Enabled = False
            mf.PreviewForm.Enabled = False
            mf.ExportOptionsValue.Enabled = False
            mf.Tracker.Enabled = False
            mf.AboutForm.Enabled = False
            ' Events of the redirect box are suppressed before it is disabled; EnableMainUi lifts
            ' this only as its very last step.
            mf.RedirectBox.SuppressEvents = True
            mf.ResumeBox.Enabled = False
            mf.RedirectBox.Enabled = False
            mf.ResumeBox.IncreaseButton.Enabled = False
            mf.ResumeBox.DecreaseButton.Enabled = False
            mf.RedirectBox.IncreaseButton.Enabled = False
            mf.RedirectBox.DecreaseButton.Enabled = False
            mf.RetryCount.Enabled = False

            mf.TimeoutValue.Enabled = False
            mf.AgentBox.InnerTextBox.Enabled = False
            mf.CookieJar.Enabled = False
            mf.CertificateList.InnerTextBox.Enabled = False
            mf.SecureBox.Enabled = False
            mf.GetHistoryStore.Enabled = False
            mf.GetSettingsModel.Enabled = False
            mf.GetLoadHost.Enabled = False
            mf.ThreadCounter.Enabled = False
            mf.HeaderList.Enabled = False
            mf.IsPaused = True
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Treats the browser toolbar's Enabled state as the lock state that DisableMainUi and
    ''' EnableMainUi set; an exception gives the default False.
    ''' </summary>
    Friend Function IsMainMenuEnabled() As Boolean
        Try
            If mf.BrowserToolbar.Enabled Then
                Return True
            End If
            Return False
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Reverses DisableMainUi: clears IsPaused, enables the same controls and every main-menu item,
    ''' resets the scan and navigate buttons through SetSortArrows, and lets the redirect box raise
    ''' events again. If anything throws, the cursor is reset to the arrow and the steps after the
    ''' failing one are skipped.
    ''' </summary>
    Friend Sub EnableMainUi()
        Dim tsi As ToolStripMenuItem
        Try
            mf.IsPaused = False
            mf.ImageScannerValue.Enabled = True
            mf.BrowserToolbar.Enabled = True
            mf.PageScannerValue.Enabled = True
            mf.ScanOptionsValue.Enabled = True
            mf.LinkScannerValue.Enabled = True
            mf.SummaryPanel.Enabled = True
            mf.LinkCollectionValue.Enabled = True
            mf.ExportTab.Enabled = True
            For Each tsi In mf.MainMenu.Items
                tsi.Enabled = True
            Next
            mf.Queue.ItemsListView.Enabled = True
            mf.Grabber.ResultListView.Enabled = True
            mf.PreviewProgress.ItemsListView.Enabled = True
            mf.Navigator.ResultListView.Enabled = True
            mf.PreviewForm.Enabled = True
            mf.ExportOptionsValue.Enabled = True
            mf.Tracker.Enabled = True
            mf.AboutForm.Enabled = True
            mf.IsPaused = False
            mf.ResumeBox.Enabled = True
            mf.RedirectBox.Enabled = True
            mf.ResumeBox.IncreaseButton.Enabled = True
            mf.ResumeBox.DecreaseButton.Enabled = True
            mf.RedirectBox.IncreaseButton.Enabled = True
            mf.RedirectBox.DecreaseButton.Enabled = True
            mf.RetryCount.Enabled = True
            mf.TimeoutValue.Enabled = True
            mf.AgentBox.InnerTextBox.Enabled = True
            mf.CookieJar.Enabled = True
            mf.CertificateList.InnerTextBox.Enabled = True
            mf.SecureBox.Enabled = True
            mf.GetHistoryStore.Enabled = True
            mf.GetSettingsModel.Enabled = True
            mf.GetLoadHost.Enabled = True
            mf.ThreadCounter.Enabled = True
            mf.HeaderList.Enabled = True
            SetSortArrows(False)
            mf.RedirectBox.SuppressEvents = False
        Catch ex As Exception
            mf.Cursor = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Swaps a toolbar button's image and tooltip text. The button is hidden and AutoToolTip turned
    ''' off while the text changes, then both are restored, so the button ends up visible with
    ''' AutoToolTip on whatever its state before.
    ''' </summary>
    Friend Shared Sub ApplyButtonImage(ByVal entry As ToolStripButton, ByVal img As Bitmap, ByVal two As String)
        Try
            entry.Image = img
            entry.Visible = False
            entry.AutoToolTip = False
            entry.ToolTipText = two
            entry.Visible = True
            entry.AutoToolTip = True
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' While the warning balloon is active and the box is not empty, puts back the text and caret
    ''' saved by the last key-press hint, so a character refused by that hint is undone.
    ''' </summary>
    Friend Sub RestoreTypedText(ByVal sender As TextBox)
        Try
            If mf.ToolTipHelper.Active And sender.Text <> String.Empty Then
                sender.Text = LastTypedText
                sender.SelectionStart = LastCaretPosition
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Key-press check for the list title editors: a character from the forbidden set, or a text
    ''' that already holds such a character, shows ResourceText81 in a balloon, a text over 255
    ''' characters shows ResourceText82, and anything else hides the balloon. KeyPress runs before
    ''' the character is inserted, so the saved text and caret are those from before this key.
    ''' </summary>
    Friend Sub ShowListKeyPressHint(ByVal e As KeyPressEventArgs, ByVal sender As TextBox)
        Try
            Dim location As Point
            If mf.CurrentPage = ViewMode.ListTitle Or mf.CurrentPage = ViewMode.TabTitle Or mf.CurrentPage = ViewMode.MetaTitle Then
                ' Enter, character 13, never hides the balloon here.
                If mf.ToolTipHelper.Active = True And Asc(e.KeyChar) <> 13 Then
                    mf.ToolTipHelper.Active = False
                End If
                If IsValidTitleChar(CStr(e.KeyChar)) = False Then
                    ' The balloon is placed 10 pixels right of and 20 below the selected row; with
                    ' no selected row this throws, and the text and caret are not saved.
                    location = New System.Drawing.Point(mf.RightListView.SelectedItems.Item(0).Position.X + 10, _
                    mf.RightListView.SelectedItems.Item(0).Position.Y + 20)
                    mf.ToolTipHelper.Active = True
                    mf.ToolTipHelper.IsBalloon = True
                    ' Showing an empty text first, then the message, is how every balloon in this
                    ' class is shown.
                    mf.ToolTipHelper.Show(String.Empty, mf._listState, location)
                    mf.ToolTipHelper.Show(AppSettings.ResourceText81, mf._listState, location)

                ElseIf CheckEntryLength(sender.Text) = 1 Then
                    Dim location2 As Point
                    location2 = New Point(mf.RightListView.SelectedItems.Item(0).Position.X + 10, _
                    mf.RightListView.SelectedItems.Item(0).Position.Y + 20)
                    mf.ToolTipHelper.Active = True
                    mf.ToolTipHelper.IsBalloon = True
                    mf.ToolTipHelper.Show(String.Empty, mf._listState, location2)
                    mf.ToolTipHelper.Show(AppSettings.ResourceText81, mf._listState, location2)
                ElseIf CheckEntryLength(sender.Text) = 2 Then
                    Dim location2 As Point
                    location2 = New Point(mf.RightListView.SelectedItems.Item(0).Position.X + 10, _
                    mf.RightListView.SelectedItems.Item(0).Position.Y + 20)
                    mf.ToolTipHelper.Active = True
                    mf.ToolTipHelper.IsBalloon = True
                    mf.ToolTipHelper.Show(String.Empty, mf._listState, location2)
                    mf.ToolTipHelper.Show(AppSettings.ResourceText82, mf._listState, location2)
                Else
                    ' Leaves the balloon up for Enter and hides it for any other accepted key.
                    If Asc(e.KeyChar) <> 13 Then
                        mf.ToolTipHelper.Active = False
                    End If
                End If
                LastCaretPosition = sender.SelectionStart
                LastTypedText = sender.Text
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Tree-view counterpart of ShowListKeyPressHint. It uses the left list's selected row and,
    ''' when the key comes from the session title box, moves the balloon by that box's Left and Top
    ''' + 10. With the row at (5,8) and the box at Left 40, Top 30, the balloon goes to (5+10+40,
    ''' 8+20+40) = (55,68).
    ''' </summary>
    Friend Sub ShowTreeKeyPressHint(ByVal e As KeyPressEventArgs, ByVal sender As TextBox)
        Try
            Dim location As Point
            If mf.CurrentPage = ViewMode.TreeTitle Then
                If mf.ToolTipHelper.Active = True And Asc(e.KeyChar) <> 13 Then
                    mf.ToolTipHelper.Active = False
                End If
                If IsValidTitleChar(CStr(e.KeyChar)) = False Then
                    location = New System.Drawing.Point(mf.LeftListView.SelectedItems.Item(0).Position.X + 10, _
                    mf.LeftListView.SelectedItems.Item(0).Position.Y + 20)
                    If sender Is mf.Session.TitleTextBox Then
                        location.X = location.X + mf.Session.TitleTextBox.Left
                        location.Y = location.Y + (mf.Session.TitleTextBox.Top + 10)
                    End If
                    mf.ToolTipHelper.Active = True
                    mf.ToolTipHelper.IsBalloon = True
                    mf.ToolTipHelper.Show(String.Empty, mf.FilePanelState, location)
                    mf.ToolTipHelper.Show(AppSettings.ResourceText81, mf.FilePanelState, location)

                ElseIf CheckEntryLength(sender.Text) = 1 Then
                    Dim location2 As Point
                    location2 = New Point(mf.LeftListView.SelectedItems.Item(0).Position.X + 10, _
                    mf.LeftListView.SelectedItems.Item(0).Position.Y + 20)
                    If sender Is mf.Session.TitleTextBox Then
                        location2.X = location2.X + mf.Session.TitleTextBox.Left
                        location2.Y = location2.Y + (mf.Session.TitleTextBox.Top + 10)
                    End If
                    mf.ToolTipHelper.Active = True
                    mf.ToolTipHelper.IsBalloon = True
                    mf.ToolTipHelper.Show(String.Empty, mf.FilePanelState, location2)
                    mf.ToolTipHelper.Show(AppSettings.ResourceText81, mf.FilePanelState, location2)
                ElseIf CheckEntryLength(sender.Text) = 2 Then
                    Dim location2 As Point
                    location2 = New Point(mf.LeftListView.SelectedItems.Item(0).Position.X + 10, _
                    mf.LeftListView.SelectedItems.Item(0).Position.Y + 20)
                    If sender Is mf.Session.TitleTextBox Then
                        location2.X = location2.X + mf.Session.TitleTextBox.Left
                        location2.Y = location2.Y + (mf.Session.TitleTextBox.Top + 10)
                    End If
                    mf.ToolTipHelper.Active = True
                    mf.ToolTipHelper.IsBalloon = True
                    mf.ToolTipHelper.Show(String.Empty, mf.FilePanelState, location2)
                    mf.ToolTipHelper.Show(AppSettings.ResourceText82, mf.FilePanelState, location2)
                Else
                    If Asc(e.KeyChar) <> 13 Then
                        mf.ToolTipHelper.Active = False
                    End If
                End If
                LastCaretPosition = sender.SelectionStart
                LastTypedText = sender.Text
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Hides the edit box, marks the list as no longer editing, and lets pending window messages
    ''' run before the caller rebuilds the list.
    ''' </summary>
    Friend Sub HideTextBoxAndProcess(ByVal sender As TextBox)
        Try
            sender.Visible = False
            mf._listState.IsEditing = False
            sender.Visible = False
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Puts image 59 back on the navigate and scan buttons with their ResourceText10 and
    ''' ResourceText23 tooltips.
    ''' </summary>
    Friend Sub SetSortArrows(ByVal one As Boolean)
        Try
            ApplyButtonImage(mf.BrowserToolbar.NavigateButton, ImageResources.GetBitmapResource59(), AppSettings.ResourceText10)
            ApplyButtonImage(mf.ScanOptionsValue.NavigateButton, ImageResources.GetBitmapResource59(), AppSettings.ResourceText10)
            ApplyButtonImage(mf.PageScannerValue.ScanButton, ImageResources.GetBitmapResource59(), AppSettings.ResourceText23)
            ApplyButtonImage(mf.ImageScannerValue.ScanButton, ImageResources.GetBitmapResource59(), AppSettings.ResourceText23)
            ApplyButtonImage(mf.LinkScannerValue.ScanButton, ImageResources.GetBitmapResource59(), AppSettings.ResourceText23)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' KeyDown handler for the list title editor, covering Escape or Alt (Keys.Menu) to cancel and
    ''' Enter to accept. An entry made only of spaces is refused with ResourceText83. A title that
    ''' IsInCurrentCollection accepts unlocks the window and returns focus to the list; otherwise
    ''' ApplyDirectText runs and the typed text is kept in the box.
    ''' </summary>
    Friend Sub HandleListKeyDown(ByVal e As KeyEventArgs, ByVal sender As TextBox)
        Try
            ' And binds more tightly than Or, so the text length is tested only for the meta
            ' title; the list title editor gets here even with an empty box.
            If mf.CurrentPage = ViewMode.ListTitle Or mf.CurrentPage = ViewMode.MetaTitle And sender.Text.Length > 0 Then
                ' For one Escape or Alt key, both this block and the Escape branch below run: this
                ' block restores a meta title and hides the box, and the branch below rebuilds and
                ' refocuses.
                If e.KeyCode = Keys.Escape Or e.KeyCode = Keys.Menu Then
                    If mf.CurrentPage = ViewMode.MetaTitle Then
                        mf.ScanState.RestoreMetaTitle()
                    End If
                    mf.SearchBox.Visible = False
                    mf.CurrentPage = ViewMode.None
                    mf._listState.IsEditing = False
                    sender.Visible = False
                    mf.ToolTipHelper.Active = False
                    mf.Browser.EnableHighlightMode()
                End If
                ' For the list title an empty box also matches here, since Trim of an empty string
                ' is empty.
                If sender.Text.Trim = String.Empty And e.KeyCode = Keys.Enter Then
                    mf.ToolTipHelper.Active = True
                    Dim location As New Point(mf.RightListView.SelectedItems.Item(0).Position.X + 10, mf.RightListView.SelectedItems.Item(0).Position.Y + 20)
                    mf.ToolTipHelper.Show(String.Empty, mf._listState, location)
                    mf.ToolTipHelper.Show(AppSettings.ResourceText83, mf._listState, location)
                    mf.Browser.EnableHighlightMode()
                    sender.Text = String.Empty
                Else
                    Application.DoEvents()
                    If e.KeyCode = Keys.Enter Then
                        ' The key is suppressed while the entry is checked and allowed again only
                        ' when the title is accepted.
                        e.SuppressKeyPress = True
                        Application.DoEvents()
                        If mf.ScanState.IsInCurrentCollection() Then
                            Application.DoEvents()
                            DisableHighlightMode()
                            Application.DoEvents()
                            EnableMainUi()
                            mf.RightListView.Focus()
                            e.SuppressKeyPress = False
                        Else
                            Dim t As String
                            ' ApplyDirectText may change the box, so the typed text is saved and
                            ' written back, and the user keeps editing the same text.
                            t = sender.Text
                            mf.ScanState.ApplyDirectText(False)
                            sender.Text = t
                            mf.Browser.EnableHighlightMode()
                        End If
                    ElseIf e.KeyCode = Keys.Escape Or e.KeyCode = Keys.Menu Then
                        If mf.CurrentPage = ViewMode.MetaTitle Then
                            mf.ScanState.RestoreMetaTitle()
                        End If
                        HideTextBoxAndProcess(sender)
                        EnableMainUi()
                        ' The selected index and the top row are read before the rebuild, so the
                        ' same row is selected and shown afterwards; with no selected row this
                        ' throws and the rest is skipped.
                        Dim v As Integer = mf.RightListView.SelectedItems.Item(0).Index
                        Dim tpi As Integer = mf.RightListView.TopItem.Index
                        mf._listState.Refresher.RebuildForCurrentView(False)
                        mf.RightListView.TopItem = mf.RightListView.Items(tpi)
                        mf.RightListView.TopItem = mf.RightListView.Items(tpi)
                        mf._listState.itemHover = -1
                        mf.RightListView.Items(v).Selected = True
                        mf.RightListView.Focus()

                        mf.ToolTipHelper.Active = False
                        Application.DoEvents()
                        mf.Browser.EnableHighlightMode()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' KeyDown handler for the tree title editor: Enter commits the title, matched case-sensitively
    ''' against the URL box text, Escape cancels the edit and hides the search box, and an entry of
    ''' only spaces with Enter shows ResourceText83 and clears the box. Nothing runs when the box is
    ''' empty.
    ''' </summary>
    Friend Sub HandleTreeKeyDown(ByVal e As KeyEventArgs, ByVal sender As TextBox)
        Try
            If mf.CurrentPage = ViewMode.TreeTitle And sender.Text.Length > 0 Then
                If e.KeyCode = Keys.Escape Then
                    mf.FilePanelState.TitleEditor.CancelEdit()
                End If
                ' After an Escape, CancelEdit has already run above, and this test is false, so
                ' the Escape branch below also hides the search box.
                If sender.Text.Trim = String.Empty And e.KeyCode = Keys.Enter Then
                    mf.ToolTipHelper.Active = True
                    mf.ToolTipHelper.IsBalloon = True
                    Dim location As New Point(mf.LeftListView.SelectedItems.Item(0).Position.X + 10, mf.LeftListView.SelectedItems.Item(0).Position.Y + 20)
                    mf.ToolTipHelper.Show(String.Empty, mf.FilePanelState, location)
                    mf.ToolTipHelper.Show(AppSettings.ResourceText83, mf.FilePanelState, location)
                    mf.Browser.EnableHighlightMode()
                    sender.Text = String.Empty
                Else
                    Application.DoEvents()
                    If e.KeyCode = Keys.Enter Then
                        mf.FilePanelState.TitleEditor.CommitEdit(mf.UrlBox.Text, AppSettings.MatchMode.CaseSensitive)
                    ElseIf e.KeyCode = Keys.Escape Then
                        mf.SearchBox.Visible = False
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' False for any of the nine string-table characters that titles may not contain, True for any
    ''' other; these are the same nine that CheckEntryLength tests.
    ''' </summary>
    Private Shared Function IsValidTitleChar(ByVal c As String) As Boolean
        Dim result As Boolean
        Try
            Select Case c
                Case StringTable.GetString(-1894271285), StringTable.GetString(-1894271436), StringTable.GetString(-1894315130), _
                StringTable.GetString(-1894308724), StringTable.GetString(-1894306900), StringTable.GetString(-1894296219), _
                StringTable.GetString(-1894313645), StringTable.GetString(-1894309233), StringTable.GetString(-1894293648)
                    result = False
                Case Else
                    result = True
            End Select
        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns 1 when the text holds any forbidden character, 2 when it is longer than 255
    ''' characters without one, and 0 otherwise. The character test wins, so a 300-character text
    ''' holding one forbidden character gives 1, while 300 plain characters give 2.
    ''' </summary>
    Private Shared Function CheckEntryLength(ByVal text As String) As Integer
        Dim result As Integer
        Try
            result = 0
            If text.Length > 255 Then
                result = 2
            End If
            ' An empty text skips the loop and gives 0.
            For i As Integer = 0 To text.Length - 1
                Dim c As String = text.Substring(i, 1)
                Select Case c
                    Case StringTable.GetString(-1894271285), StringTable.GetString(-1894271436), StringTable.GetString(-1894315130), _
                    StringTable.GetString(-1894308724), StringTable.GetString(-1894306900), StringTable.GetString(-1894296219), _
                    StringTable.GetString(-1894313645), StringTable.GetString(-1894309233), StringTable.GetString(-1894293648)
                        result = 1
                        Return result
                End Select
            Next
        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' A first Shift press sets IsEnabled and a first Ctrl press sets IsModified, either one
    ''' turning highlight mode on and resetting the sort arrows; any other key clears both flags.
    ''' For example, Ctrl with wasActive False sets IsModified, while a repeated Ctrl with wasActive
    ''' True clears both flags before the sort arrows are considered.
    ''' </summary>
    Friend Sub UpdateModifierKeys(ByVal e As KeyEventArgs, ByVal wasActive As Boolean)
        Try
            'wasActive = True wenn der letzte KeyDown die Ctrl-Taste war.
            If e.KeyCode = Keys.ShiftKey And wasActive = False Then
                mf.IsEnabled = True
            Else
                mf.IsEnabled = False
            End If
            If e.KeyCode = Keys.ControlKey And wasActive = False Then
                mf.IsModified = True
            Else
                mf.IsModified = False
            End If
            If mf.IsModified Or mf.IsEnabled Then
                mf.Browser.EnableHighlightMode()
            End If
            If wasActive Then 'Wenn es ein weiterer KeyDown der Ctrltaste ist, wird der Zustand zurückgesetzt.
                mf.IsModified = False
                mf.IsEnabled = False
            End If
            If mf.IsModified Or mf.IsEnabled Then
                mf.Browser.SetSortArrows(True)
            End If
            ' Refresh and Update make the file list repaint at once with the new modifier state.
            mf.FilePanelState.FileListView.Refresh()
            mf.FilePanelState.FileListView.Update()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows the hit and byte counters with a string-table number format, followed by " Times" and
    ''' " Bytes".
    ''' </summary>
    Friend Sub UpdateSizeLabels()
        Try
            mf.LoggerValue.CountLabel.Text = mf.Session2.HitCounter.GetCursor().ToString(StringTable.GetString(-1894268537)) & " Times"
            mf.LoggerValue.SizeLabel.Text = mf.Session2.ByteCounter.GetCursor().ToString(StringTable.GetString(-1894268537)) & " Bytes"
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes the files in the app data folder that match a string-table pattern, resets and saves
    ''' the session catalogue and counters, shows a message naming the config file, then ends the
    ''' process with exit code 0. If the folder cannot be listed, the method returns without
    ''' resetting anything and the process keeps running.
    ''' </summary>
    Friend Sub CleanTempFilesAndExit()
        Try
            Dim entry As OptionEntry
            Dim crtls As FileInfo()
            Dim dir As DirectoryInfo
            crtls = Nothing
            Try
                dir = New DirectoryInfo(AppSettings.AppDataFolder)
                crtls = dir.GetFiles(StringTable.GetString(-1894268070))
            Catch ex As Exception
                Exit Sub
            End Try
            If Not (crtls Is Nothing) Then
                Try
                    Dim file As IO.FileInfo
                    For Each file In crtls
                        ' A file that cannot be deleted is skipped and the rest are still tried.
                        Try
                            IO.File.Delete(file.FullName)
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try
            End If
            ' A new OptionEntry supplies the empty record set that replaces the current records
            ' before they are saved.
            entry = New OptionEntry
            mf.Session2.ResetCatalogue()
            mf.FindState.ResultTable.Counters.Reset(False)
            mf.FindState.ResultTable.Records = entry.Records
            mf.Session2.SaveState()
            mf.Session2.SaveCatalogue(True, StringTable.GetString(-1894316815))
            mf.Cursor = Cursors.Arrow
            mf.Archive.ShowMessageCore(mf.AboutMenuItem3.Text.Replace(StringTable.GetString(-1894271265), String.Empty), _
                mf.AboutMenuItem3.Text.Replace(StringTable.GetString(-1894271265), String.Empty) & StringTable.GetString(-1894257972) & AppSettings.ConfigFileName & StringTable.GetString(-1894293728), _
                MessageBar.MessageButtons.OK, -1, -1, True)
            ' Set just before Environment.Exit, which ends the process, so no later code in this
            ' application runs.
            mf.IsDirty = True
            Environment.Exit(0)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows image 58 with ResourceText06 on the online button while the online box is checked, and
    ''' image 64 with ResourceText05 otherwise; without a list state nothing changes.
    ''' </summary>
    Friend Sub UpdateCheckedMenuIcon()
        Try
            If mf._listState IsNot Nothing Then
                If mf._listState.OnlineCheckBox.Checked Then
                    ApplyButtonImage(mf.BrowserToolbar.OnlineButton, ImageResources.GetBitmapResource58(), AppSettings.ResourceText06)
                Else
                    ApplyButtonImage(mf.BrowserToolbar.OnlineButton, ImageResources.GetBitmapResource64(), AppSettings.ResourceText05)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the physical address of the first network interface that has a non-empty one, as
    ''' PhysicalAddress.ToString gives it, hex digits without separators; with no such interface, or
    ''' on an exception, it returns String.Empty.
    ''' </summary>
    Friend Function GetMacAddress() As String
        Dim res As String = String.Empty
        Try
            Dim adapter As Net.NetworkInformation.NetworkInterface
            For Each adapter In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                res = adapter.GetPhysicalAddress().ToString
                If res <> String.Empty Then
                    Return res
                End If
            Next
            Return String.Empty
        Catch ex As Exception
        End Try
        Return res
    End Function


    ''' <summary>
    ''' Waits for Duration seconds plus a small fixed offset while pumping window messages, so
    ''' events, including re-entrant clicks, keep running during the wait. A zero or negative
    ''' Duration returns after at most the offset.
    ''' </summary>
    Public Shared Sub WaitSeconds(ByVal Duration As Double)
        Dim endTime As DateTime
        Try
            endTime = Now.AddSeconds(1.1574074074074073E-05).AddSeconds(Duration)
            Do While Now <= endTime ' Loop for duration.
                System.Windows.Forms.Application.DoEvents()       ' Yield to other processes.
            Loop
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Unregisters the filter that was installed last and forgets it; when none is stored, nothing
    ''' happens.
    ''' </summary>
    Public Sub RemoveMessageFilter()
        Try
            If messageFilter IsNot Nothing Then
                System.Windows.Forms.Application.RemoveMessageFilter(messageFilter)
                messageFilter = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Registers a new filter built for WM_MOUSEWHEEL and the given window handle. Each call
    ''' replaces the stored filter, so RemoveMessageFilter can remove only the one stored last.
    ''' </summary>
    Public Sub InstallMessageFilter(ByVal hndle As IntPtr)
        Try
            messageFilter = New MessageRedirectFilter(WindowMessage.WM_MOUSEWHEEL, hndle)
            System.Windows.Forms.Application.AddMessageFilter(messageFilter)
        Catch ex As Exception

        End Try
    End Sub
#Region " Other Names "

    ' The panels call the helpers above under their own names; each one below hands on to the
    ' helper that does the work.

    Friend Sub TrackHover(ByVal e As MouseEventArgs, ByRef e0 As MouseEventArgs, ByVal lvw As ListView, ByVal invl As ArrayList, _
    ByRef hoverItm As ListViewItem, ByVal selItemsList As ArrayList)
        UpdateHoverHighlight(e, e0, lvw, invl, hoverItm, selItemsList)
    End Sub

    ''' <summary>
    ''' Two overloads share this name: with MouseEventArgs it tracks hover, with
    ''' DrawListViewSubItemEventArgs it paints the row, and the argument type picks which one runs.
    ''' </summary>
    Friend Sub mMouseMove(ByVal e As MouseEventArgs, ByRef e0 As MouseEventArgs, ByVal lvw As ListView, ByVal invl As ArrayList, _
    ByRef hoverItm As ListViewItem, ByVal selItemsList As ArrayList)
        UpdateHoverHighlight(e, e0, lvw, invl, hoverItm, selItemsList)
    End Sub

    Friend Sub PaintRow(ByVal e As DrawListViewSubItemEventArgs, ByVal selItemsList As ArrayList)
        DrawItemBackground(e, selItemsList)
    End Sub

    Friend Sub mMouseMove(ByVal e As DrawListViewSubItemEventArgs, ByVal selItemsList As ArrayList)
        DrawItemBackground(e, selItemsList)
    End Sub

    ''' <summary>
    ''' Attach, AttachList, mMouseEnter and SetActiveHandle all install the wheel filter for the
    ''' given handle, and Release, ReleaseFocus, mReset and HideToolTip all remove it.
    ''' </summary>
    Friend Sub Attach(ByVal hndle As IntPtr)
        InstallMessageFilter(hndle)
    End Sub

    Friend Sub AttachList(ByVal hndle As IntPtr)
        InstallMessageFilter(hndle)
    End Sub

    Friend Sub mMouseEnter(ByVal hndle As IntPtr)
        InstallMessageFilter(hndle)
    End Sub

    Friend Sub SetActiveHandle(ByVal hndle As IntPtr)
        InstallMessageFilter(hndle)
    End Sub

    Friend Sub Release()
        RemoveMessageFilter()
    End Sub

    Friend Sub ReleaseFocus()
        RemoveMessageFilter()
    End Sub

    Friend Sub mReset()
        RemoveMessageFilter()
    End Sub

    Friend Sub mStop()
        DisableHighlightMode()
    End Sub

    Friend Sub xn()
        OpenSupportPage()
    End Sub

    ''' <summary>
    ''' The pause pairs: the main window's panels are disabled (IsPaused) until the matching
    ''' resume enables them again.
    ''' </summary>
    Friend Sub PauseUpdates()
        DisableMainUi()
    End Sub

    Friend Sub SuspendUpdates()
        DisableMainUi()
    End Sub

    Friend Sub ResumeUpdates()
        EnableMainUi()
    End Sub

    Friend Sub BeginUpdate()
        DisableMainUi()
    End Sub

    Friend Sub EndUpdate()
        EnableMainUi()
    End Sub

    Friend Sub SuspendView()
        DisableMainUi()
    End Sub

    Friend Sub ResumeView()
        EnableMainUi()
    End Sub

    Friend Sub SuspendDrawing()
        DisableMainUi()
    End Sub

    Friend Sub ResumeDrawing()
        EnableMainUi()
    End Sub

    ''' <summary>
    ''' True unlocks the window and False locks it, just as SetBusy and SetLoading do the other way
    ''' round.
    ''' </summary>
    Friend Sub SetAllControls(ByVal enabled As Boolean)
        If enabled Then EnableMainUi() Else DisableMainUi()
    End Sub

    Friend Sub SetBusy(ByVal busy As Boolean)
        If busy Then DisableMainUi() Else EnableMainUi()
    End Sub

    Friend Sub SetLoading(ByVal loading As Boolean)
        If loading Then DisableMainUi() Else EnableMainUi()
    End Sub

    ''' <summary>
    ''' An editor panel shown over the lists keeps the main window disabled until it is hidden
    ''' again; these are the names the panels use for the two steps.
    ''' </summary>
    Friend Sub HideView()
        DisableMainUi()
    End Sub

    Friend Sub HideOverlays()
        DisableMainUi()
    End Sub

    Friend Sub StartEditing()
        DisableMainUi()
    End Sub

    Friend Sub ShowView()
        EnableMainUi()
    End Sub

    Friend Sub Restore()
        EnableMainUi()
    End Sub

    Friend Sub ya()
        EnableMainUi()
    End Sub

    ''' <summary>
    ''' Despite its name, this only unlocks the window through EnableMainUi, which also puts back
    ''' the default scan and navigate button images.
    ''' </summary>
    Friend Sub SetToolBarButtonImages()
        EnableMainUi()
    End Sub

    Friend Sub ClearHighlight()
        DisableHighlightMode()
    End Sub

    Friend Sub HideToolTip()
        RemoveMessageFilter()
    End Sub

    ''' <summary>
    ''' Enables or disables only the search controls, not the panels.
    ''' </summary>
    Friend Sub SetResultsAvailable(ByVal one As Boolean)
        SetSearchControlsEnabled(one)
    End Sub

    ''' <summary>
    ''' The rename editor stores the full name here, so RestoreTypedText puts it back.
    ''' </summary>
    Friend Property EditText() As String
        Get
            Return LastTypedText
        End Get
        Set(ByVal value As String)
            LastTypedText = value
        End Set
    End Property

#End Region

#Region " Other Names 2 "

    ''' <summary>
    ''' Set while the welcome view must offer only its start button; either welcome button
    ''' clears it.
    ''' </summary>
    Friend OfferStartOnly As Boolean

    ''' <summary>
    ''' The welcome view's engine check: loads the welcome page and waits, pumping messages, until
    ''' the browser reports the page complete. False when there is no page, the engine is missing
    ''' or the page does not complete within WelcomeTimeoutSeconds.
    ''' </summary>
    Friend Function WelcomePageLoads() As Boolean
        ' The wait is bounded by this many seconds, measured with Now, while the loop pumps
        ' messages.
        Const WelcomeTimeoutSeconds As Integer = 10
        Try
            Dim wb As WebBrowser = mf.QueueView.web_Welcome
            ' Navigation needs an absolute URL; a relative or missing one gives False at once,
            ' without loading.
            If wb.Url Is Nothing OrElse Not wb.Url.IsAbsoluteUri Then Return False
            wb.Navigate(wb.Url)
            Dim started As Date = Now
            ' Ends as soon as the page is complete or the timeout passes; the result is then read
            ' from ReadyState once more.
            While wb.ReadyState <> WebBrowserReadyState.Complete AndAlso Now.Subtract(started).TotalSeconds < WelcomeTimeoutSeconds
                Application.DoEvents()
            End While
            Return wb.ReadyState = WebBrowserReadyState.Complete
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when the CMS editor's browser is not loading a page.
    ''' </summary>
    Friend Function mIsReady() As Boolean
        Try
            ' Any exception, such as a missing browser, counts as not ready.
            Return Not mf.GetQueueModel.HandleView.Browser.IsBusy
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' A rebuild of the lists after their tables were re-sorted keeps the selection.
    Friend Sub Reload()
        ' Reload and RefreshView both rebuild the lists with the scroll position and the selection
        ' kept.
        RestoreListSelection()
    End Sub

    Friend Sub RefreshView()
        RestoreListSelection()
    End Sub

    ''' <summary>
    ''' Builds the first session's list for the current view (ResetMainLayout calls it between
    ''' the first and the third session's set-up).
    ''' </summary>
    Friend Sub Initialize()
        Try
            ' Unlike RestoreListSelection, this rebuilds only the current view and does not
            ' restore the scroll position or the selection.
            Dim slvw As New ViewRefresher(mf)
            slvw.RebuildForCurrentView(False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' At the end of start-up, when no scan runs and nothing is being saved, the active browser
    ''' opens the home page, as the browser toolbar's Home button does.
    ''' </summary>
    Friend Sub NavigateHome()
        Try
            ' Navigates to whatever text the general options' home page box holds; any failure is
            ' swallowed.
            mf.ActiveView.Navigate(mf.ScoopGeneralOptionsField.GetHomepageBox.Text)
        Catch ex As Exception
        End Try
    End Sub

    ' A new word search first disables the preview's search controls; the search enables them
    ' again when it finds hits.
    Friend Sub ResetNavigation(ByVal one As Boolean)
        SetSearchControlsEnabled(one)
    End Sub

    ' The bookmark toolbar shows an editor over the lists, or runs an update, with the window
    ' disabled, and enables it again afterwards.
    Friend Sub UpdateTheme()
        DisableMainUi()
    End Sub

    Friend Sub ResetTheme()
        EnableMainUi()
    End Sub

    ' A word search first hides the inline edit box.
    Friend Sub Make_Search_Visible(ByVal visible As Boolean)
        Try
            ' True shows and False hides the inline search box.
            mf.SearchBox.Visible = visible
        Catch ex As Exception
        End Try
    End Sub

    ' After a group is added or the editor is cancelled, the topic and bookmark views are rebuilt.
    Friend Sub ReloadBookmarks()
        ' No Try here, so an exception from LoadBookmarks reaches the caller.
        mf.Session2.LoadBookmarks()
    End Sub

    ' Closing the about box and the preview's find panel hands the focus back.
    Friend Sub FocusWebBrowser()
        ' Failures to focus, for example when no view is active, are swallowed.
        Try
            mf.ActiveView.MainWebBrowser.Focus()
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub FocustheEditor()
        Try
            mf.ParseRichTextBox.Focus()
        Catch ex As Exception
        End Try
    End Sub

    ' Cancelling the status overlay rebuilds the lists for the current view, keeping the
    ' selection, and gives the window its controls back.
    Friend Sub RefreshCurrentBrowserViewByCurrentVisualBrowser()
        RestoreListSelection()
    End Sub

    Friend Sub RefreshBrowserState()
        EnableMainUi()
    End Sub

    ' The directory toolbar's preview switch first ends the hover and expand modes; a click on
    ' its strip closes the zoom panel and the results grid.
    Friend Sub fns_HoverExpand()
        DisableHighlightMode()
    End Sub

    ''' <summary>
    ''' Hides the zoom panel and the results grid and does nothing else.
    ''' </summary>
    Friend Sub CloseAllNodes()
        HideTwoPanels()
    End Sub

    ' After the pending files are copied or cut, the highlight modes are cleared, as ClearHighlight does.
    Friend Sub SetEmpty()
        DisableHighlightMode()
    End Sub

    ' The page-text capture of a clipping is a registered feature: it runs only when the
    ' activation check passes.
    Friend Function IsCodeEnabled() As Boolean
        ' Makes the network request of CheckActivationStatus on each call; no result is kept
        ' between calls.
        Return CheckActivationStatus()
    End Function

#End Region
End Class
