''' <summary>
''' A search bar control that keeps a suggestion list (the main form's ucFindType) in step with the
''' last word typed and runs searches through the main form's AccountState.Find. Each text change
''' rebuilds the list from the Session2.bstList entries that begin with that word. Tab,
''' GoToMarkedTab or UpdateText then replace the word with a chosen suggestion followed by ", ".
''' Enter or the Find button submit the whole text, and the _searchInProgress flag keeps those two
''' paths from overlapping. Initialize must run before the handlers can reach the main form, and the
''' focus flags pass context from ProcessTabKey and KeyDown to the Enter and Leave handlers.
''' </summary>
Friend NotInheritable Class FindPanel3
    Inherits System.Windows.Forms.UserControl

#Region " Instance Fields "

    ''' <summary>
    ''' Set only by Initialize; until then Resize skips its layout, and the handlers that reach the
    ''' main form fail inside their Try blocks.
    ''' </summary>
    Private moFrmMain As LordeTra.frmMain
    ''' <summary>
    ''' The pan_Find width captured in Initialize; each Resize restores this width before it narrows
    ''' the panel to fit.
    ''' </summary>
    Private mnScrollBarWidth As Integer

    ''' <summary>
    ''' Title text drawn on the drop shadow panel by its Paint handler.
    ''' </summary>
    Private msLastSearch As String = AppSettings.ConfigFileName & "Site Outline and Source Debugger"

    ''' <summary>
    ''' Offset in txt_Find_Text where the word being typed begins, recomputed on every text change.
    ''' For "cat, do" the offset is 7 - 2 = 5, so a completion keeps the prefix "cat, ".
    ''' </summary>
    Private mnLastWordIndex As Integer = 0

    ''' <summary>
    ''' Set when Tab inserts a suggestion, so that the Leave fired by the tab move pulls the focus
    ''' back and puts the caret at the end; IsTabbing reads and writes it.
    ''' </summary>
    Friend _completedSuggestion As Boolean
    ''' <summary>
    ''' True while the Down arrow has sent the focus into the suggestion list, so that Leave does
    ''' not count that move as focus going outside.
    ''' </summary>
    Friend _suggestionsFocused As Boolean
    ''' <summary>
    ''' Set by Leave when the focus went elsewhere, and cleared by Enter and by the Down arrow.
    ''' </summary>
    Friend _focusedFromOutside As Boolean
    ''' <summary>
    ''' When True, Leave skips its focus handling once, then clears the flag.
    ''' </summary>
    Friend _skipNextFocus As Boolean
    ''' <summary>
    ''' Guards against overlapping calls to AccountState.Find from the button and the Enter key; the
    ''' searching property exposes it.
    ''' </summary>
    Friend _searchInProgress As Boolean

#End Region

#Region " Construction/Destruction/Initialization "

    Public Sub New()
        MyBase.New()

        _completedSuggestion = False
        _suggestionsFocused = False
        _focusedFromOutside = False
        _skipNextFocus = False
        _searchInProgress = False

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Must be called once with the main form after construction; the panel's designed width is
    ''' stored here as the default width for Resize.
    ''' </summary>
    Public Overloads Sub Initialize(ByVal frm As LordeTra.frmMain)
        Me.moFrmMain = frm
        Me.mnScrollBarWidth = Me.pan_Find.Width

    End Sub

#End Region

#Region " Control Event Handlers "

    Private Sub lbl_StepWindowLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ctl__DropShadow1.Paint
        Try
            ' Errors while drawing are swallowed so a failed title bar draw does not break
            ' painting.
            ColorPanel.TitleBar(e, msLastSearch, Me.Width, 14)

        Catch
        End Try

    End Sub

    Friend Sub cmd_Find_FindIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Find_FindIt.Click
        Try

            ' The wait cursor is set before the guard, so the Finally block restores the arrow
            ' whether or not a search ran.
            Me.moFrmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
            If Me._searchInProgress = False Then

                Me._searchInProgress = True

                Me.moFrmMain.Browser.ResetNavigation(False)

                Me.moFrmMain.AccountState.Find(Me.txt_Find_Text.Text)

                Me._searchInProgress = False
            End If

        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        Finally
            Me.moFrmMain.Cursor = System.Windows.Forms.Cursors.Arrow
            ' Cleared in Finally so that an exception thrown by Find cannot leave later searches
            ' blocked.
            Me._searchInProgress = False

        End Try
    End Sub

    ''' <summary>
    ''' When the list is showing a real, selected suggestion, Tab completes the last word instead of
    ''' only moving on. With "cat, do" and "Dog ... [1,234]" selected, the text becomes "cat, Dog,
    ''' ". Both paths return False after calling the base handler.
    ''' </summary>
    Protected Overrides Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        Dim sSentence As String
        Dim asWords() As String

        If Me.moFrmMain.ucFindType.Visible = True And Me.moFrmMain.ucFindType.GetFindListView().Items.Count > 0 Then
            If Me.moFrmMain.ucFindType.GetFindListView().Items(0).Text.StartsWith("No suggested matches") = False AndAlso Me.moFrmMain.ucFindType.GetFindListView().SelectedItems.Count > 0 Then
                Dim sRawSuggestion As String = Me.moFrmMain.ucFindType.GetFindListView().SelectedItems(0).Text
                asWords = sRawSuggestion.Split(" "c)

                ' Only the first space-separated word of the row is kept, which drops the " ...
                ' [count]" suffix. Setting the text fires TextChanged, which finds an empty last
                ' word and hides the list.
                sSentence = Me.txt_Find_Text.Text.Substring(0, Me.mnLastWordIndex) & asWords(0) & ", "

                Me.txt_Find_Text.Text = sSentence
                Me.moFrmMain.ucFindType.Visible = False

                Me._completedSuggestion = True
                ' The base tab move takes the focus away and fires Leave; because
                ' _completedSuggestion is set, Leave returns the focus to the text box.
                MyBase.ProcessTabKey(forward)

                Return False
            End If
        End If

        MyBase.ProcessTabKey(forward)
        Return False
    End Function

    Private Sub txt_Find_Text_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Find_Text.Enter
        Try
            ' Entering the text box ends any list navigation, so both focus flags start from
            ' False.
            Me._suggestionsFocused = False
            Me._focusedFromOutside = False

        Catch
        End Try
    End Sub

    Private Sub txt_Find_Text_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Find_Text.KeyDown
        Try
            If e.KeyCode = Keys.Down Then
                Me._focusedFromOutside = False
                ' Set before the focus moves, so that the Leave this triggers does not mark the
                ' focus as having gone outside.
                Me._suggestionsFocused = True
                Me.moFrmMain.ucFindType.GetFindListView().Focus()
            ElseIf e.KeyCode = Keys.Enter Then
            End If

        Catch
        End Try
    End Sub

    Private Sub txt_Find_Text_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Find_Text.KeyUp
        Try
            If Me._searchInProgress = False Then

                ' Searches on key-up of Enter, under the same guard as the Find button.
                If e.KeyCode = Keys.Enter Then
                    Me._searchInProgress = True
                    Me.moFrmMain.AccountState.Find(Me.txt_Find_Text.Text)
                    Me._searchInProgress = False

                End If
            End If

        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        Finally
            Me._searchInProgress = False

        End Try
    End Sub

    Private Sub txt_Find_Text_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Find_Text.Leave
        Try
            If Me._skipNextFocus = False Then
                ' A just-completed suggestion reclaims the focus with the caret at the end; the
                ' flag is cleared so this happens only once.
                If Me._completedSuggestion = True Then
                    Me.txt_Find_Text.Focus()
                    Me.txt_Find_Text.SelectionStart = Me.txt_Find_Text.Text.Length
                    Me._completedSuggestion = False

                ElseIf Me._suggestionsFocused = False Then
                    Me._focusedFromOutside = True

                End If
            End If
            ' Reset in every case, so a requested skip covers one Leave only.
            Me._skipNextFocus = False

        Catch
        End Try
    End Sub

    Private Sub txt_Find_Text_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Find_Text.TextChanged
        Try

            Dim caret As System.Drawing.Point

            ' The Find button is usable only while there is text.
            If Me.txt_Find_Text.Text = String.Empty Then
                Me.cmd_Find_FindIt.btn_Button.Enabled = False
            Else
                Me.cmd_Find_FindIt.btn_Button.Enabled = True
            End If

            If Me.txt_Find_Text.Text <> String.Empty Then

                Dim sFind As String = Me.txt_Find_Text.Text
                ' Commas followed by a space become plain spaces before splitting, so the last
                ' element is the word being typed. Text ending in ", " gives an empty last word,
                ' and the list is hidden.
                sFind = sFind.Replace(", ", " ")

                Dim asParts() As String = sFind.Split(" "c)

                Dim sText As String = asParts(asParts.Length - 1)

                ' Measured on the unmodified text; this works because the last word is the same
                ' suffix in both strings.
                Me.mnLastWordIndex = (Me.txt_Find_Text.Text.Length - sText.Length)

                Dim afiWords As New System.Collections.Generic.List(Of ListViewItem)

                ' At least two characters are needed before suggestions are looked up; a single
                ' letter hides the list.
                If sText.Length > 1 Then
                    Dim i As Integer

                    For i = 0 To Me.moFrmMain.Session2.bstList.Count - 1
                        Me.moFrmMain.Session2.bstList.MoveTo(i)

                        ' Checked before each add, so at most 21 suggestions are collected.
                        If afiWords.Count > 20 Then Exit For

                        ' Field 0 is compared with the upper-cased typed word, so only entries
                        ' whose field 0 begins with those upper-case characters match.
                        If Me.moFrmMain.Session2.bstList.CurrentValue(0).StartsWith(sText.ToUpper) = True Then
                            Dim sWord As String

                            sWord = Me.moFrmMain.Session2.bstList.CurrentValue(0) 'first field is the word

                            ' Shown in title case, for example "DOGMA" becomes "Dogma".
                            sWord = sWord.Substring(0, 1).ToUpper & sWord.Substring(1, sWord.Length - 1).ToLower

                            If Me.moFrmMain.Session2.bstList.CurrentValue(6) <> String.Empty Then
                                ' A non-empty field 6 is shown as a grouped count, for example
                                ' "1234" gives "Dogma ... [1,234]".
                                sWord &= " ... [" & CInt(Me.moFrmMain.Session2.bstList.CurrentValue(6)).ToString("#,##0") & "]"
                            End If

                            afiWords.Add(New ListViewItem(sWord))

                        End If
                    Next i

                    If afiWords.Count = 0 Then
                        ' The placeholder row keeps Items(0) valid for the selection below; Tab
                        ' and GoToMarkedTab recognise it by its text and do not insert it.
                        afiWords.Add(New ListViewItem("No suggested matches"))
                    End If

                    ' set coords for list box
                    Dim nTop As Integer = ((Me.moFrmMain.PreviewForm.pan_Find.Bottom) + 20)
                    ' The list is placed 10 pixels right of and 20 pixels below the preview form's
                    ' find panel.
                    Dim nLeft As Integer = ((Me.moFrmMain.PreviewForm.pan_Find.Left) + 10)

                    caret = PaintHelper.GetCaretPosition(moFrmMain, Me.moFrmMain.PreviewForm)

                    ' show list box
                    Me.moFrmMain.ucFindType.Visible = False
                    ' The list is moved onto SettingsTab and positioned while hidden, then filled
                    ' and shown.
                    Me.moFrmMain.ucFindType.Parent = Me.moFrmMain.SettingsTab
                    Me.moFrmMain.ucFindType.Location = New System.Drawing.Point(nLeft, nTop)
                    Me.moFrmMain.ucFindType.Update()
                    Me.moFrmMain.ucFindType.BringToFront()

                    Me.moFrmMain.ucFindType.GetFindListView().Items.Clear()

                    Dim i2 As Integer
                    For i2 = 0 To afiWords.Count - 1
                        Me.moFrmMain.ucFindType.GetFindListView().Items.Add(afiWords.Item(i2))
                    Next
                    ' The top row is preselected, so Tab takes the first suggestion without any
                    ' arrowing.
                    Me.moFrmMain.ucFindType.GetFindListView().Items(0).Selected = True

                    Me.moFrmMain.ucFindType.Visible = True
                    Me.moFrmMain.ucFindType.Update()

                    ' The focus goes back to the text box, so typing continues while the list is
                    ' visible.
                    Me.moFrmMain.PreviewForm.txt_Find_Text.Focus()
                Else
                    Me.moFrmMain.ucFindType.Visible = False
                    Me.moFrmMain.PreviewForm.txt_Find_Text.Focus()

                End If

            Else
                Me.moFrmMain.ucFindType.Visible = False
                Me.moFrmMain.PreviewForm.txt_Find_Text.Focus()

            End If
        Catch ex As System.Exception

        End Try


    End Sub

    ''' <summary>
    ''' Replaces the text after the last comma or space with the first word of sTest, followed by ",
    ''' ". For "cat, do" and "Dog ... [5]" the scan stops at the space at index 4, keeping "cat, "
    ''' and giving "cat, Dog, ". With no separator the whole text is replaced.
    ''' </summary>
    Friend Sub UpdateText(ByVal sTest As String)
        Try

            Dim nPos As Integer

            If Me.txt_Find_Text.Text.Length = 0 Then
                ' Empty text takes sTest whole, suffix included, with no trailing ", ".
                Me.txt_Find_Text.Text = sTest
                Exit Sub
            End If

            For nPos = Me.txt_Find_Text.Text.Length - 1 To 0 Step -1
                If Me.txt_Find_Text.Text.Substring(nPos, 1) = "," Or _
                    Me.txt_Find_Text.Text.Substring(nPos, 1) = " " Or _
                    nPos = 0 Then

                    Dim asParts() As String = sTest.Split(" "c)
                    Dim sKept As String = ""
                    If Me.txt_Find_Text.Text.Substring(nPos, 1) = "," Or Me.txt_Find_Text.Text.Substring(nPos, 1) = " " Then sKept = Me.txt_Find_Text.Text.Substring(0, nPos + 1)
                    Me.txt_Find_Text.Text = (sKept & asParts(0)).Trim() & ", "
                    Exit For
                End If
            Next

            Me.moFrmMain.ucFindType.Visible = False

            ' Moves the caret to the end of the completed text.
            Me.txt_Find_Text.SelectionStart = Me.txt_Find_Text.Text.Length + 1
            Me.txt_Find_Text.Focus()
        Catch ex As System.Exception
        End Try
    End Sub

#End Region

    Private Sub ucFind_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' Resize can fire before Initialize; until then there is nothing to measure against,
            ' so the layout is skipped.
            If Me.moFrmMain Is Nothing = False Then
                ' Hidden during the layout and shown again once every control has been placed.
                Me.pan_Find.Visible = False
                Me.pan_Find.Width = Me.mnScrollBarWidth

                ' Narrows the panel when the splitter's left pane is less than the text box width
                ' plus 230.
                If Me.moFrmMain.ListSplitter.Panel1.Width < Me.txt_Find_Text.Width + 230 Then
                    Me.pan_Find.Width = Me.moFrmMain.ListSplitter.Panel1.Width - 230
                End If

                ' Places the panel left of centre; a width of 800 with a 400-wide panel gives a
                ' left edge of 160.
                Dim nLeft As Single = (Me.Width - Me.pan_Find.Width) / 2.5
                Dim nTop As Single = Me.pan_Find.Top
                Me.pan_Find.Location = New System.Drawing.Point(nLeft, nTop)
                Me.pbar_Status.Location = New System.Drawing.Point(nLeft, nTop + Me.pan_Find.Height + Me.lbl_Step.Height + 4)
                Me.pbar_Status.Width = Me.pan_Find.Width
                Me.lbl_Index.Location = New System.Drawing.Point(nLeft, Me.lbl_Index.Top)
                Me.lbl_Step.Location = New System.Drawing.Point(6, Me.moFrmMain.ListSplitter.Height - Me.lbl_Step.Height - 45)
                Me.lbl_WordCount.Location = New System.Drawing.Point(6, Me.moFrmMain.ListSplitter.Height - Me.lbl_Step.Height - 5)
                Me.lbl_Warning.Location = New System.Drawing.Point(10, Me.moFrmMain.ListSplitter.Height - Me.lbl_Step.Height - 28)

                ' The Find button sits 20 pixels to the right of the panel.
                nLeft = (Me.pan_Find.Left + Me.pan_Find.Width) + 20
                nTop = Me.cmd_Find_FindIt.Top
                Me.cmd_Find_FindIt.Location = New System.Drawing.Point(nLeft, nTop)

                Me.pan_Find.Visible = True
            End If

        Catch
        End Try

    End Sub

    Private Sub ucFind_Load(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cmd_Find_FindIt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Find_FindIt.Load

    End Sub
#Region "Other Names"

    ' The word indexer reports its progress on this panel through these names.

    Friend ReadOnly Property lblIndexStatus() As Label
        Get
            Return lbl_Index
        End Get
    End Property

    Friend ReadOnly Property lblProgress() As Label
        Get
            Return lbl_Step
        End Get
    End Property

    Friend ReadOnly Property lblCurrentFile() As Label
        Get
            Return lbl_Warning
        End Get
    End Property

    Friend ReadOnly Property lblWordCount() As Label
        Get
            Return lbl_WordCount
        End Get
    End Property

    Friend ReadOnly Property pbProgress() As System.Windows.Forms.ProgressBar
        Get
            Return pbar_Status
        End Get
    End Property

    Friend ReadOnly Property pnlProgress() As Label
        Get
            ' Returns the total words label.
            Return lbl_TotalWords
        End Get
    End Property

    Friend Property searching() As Boolean
        Get
            Return _searchInProgress
        End Get
        Set(ByVal value As Boolean)
            ' Writes the same flag that the Find button and the Enter key check before searching.
            _searchInProgress = value
        End Set
    End Property

    ' The main form lays out, restores and submits the search through these names.

    Friend ReadOnly Property BackPanel() As System.Windows.Forms.Panel
        Get
            Return pan_Find
        End Get
    End Property

    Friend ReadOnly Property ShadowPanel() As ColorPanel
        Get
            Return ctl__DropShadow1
        End Get
    End Property

    Friend ReadOnly Property SearchTextBox() As System.Windows.Forms.TextBox
        Get
            Return txt_Find_Text
        End Get
    End Property

    Friend ReadOnly Property SearchBar() As FindPanel3
        Get
            ' Returns this control itself.
            Return Me
        End Get
    End Property

    Friend ReadOnly Property SearchButton() As System.Windows.Forms.Button
        Get
            ' The button inside the cmd_Find_FindIt control, not that control.
            Return cmd_Find_FindIt.InnerButton()
        End Get
    End Property

    ' The suggestion list (the main form's ucFindType) completes the last word through these:
    ' the text box takes the focus back, and the flags tell its Leave handler that the focus
    ' move came from the completion and the list.

    ' The focus guard of MainWindowHelper keeps the focus on the browser that previews the found
    ' pages (the main form's PreviewHost) while the preview is not locked; nothing locks it yet.
    Friend lock, lock2 As Boolean

    Friend ReadOnly Property BrowserHost() As TabbedBrowser
        Get
            ' Read from the main form on each access, so Initialize must have run first.
            Return moFrmMain.PreviewHost
        End Get
    End Property

    Friend ReadOnly Property PreviewBrowser() As WebBrowser
        Get
            Return BrowserHost.MainWebBrowser
        End Get
    End Property

    Friend ReadOnly Property ActiveWeb() As System.Windows.Forms.TextBox
        Get
            ' The same text box as SearchTextBox.
            Return txt_Find_Text
        End Get
    End Property

    Friend Property IsTabbing() As Boolean
        Get
            ' Exposes _completedSuggestion, which decides whether Leave pulls the focus back.
            Return _completedSuggestion
        End Get
        Set(ByVal value As Boolean)
            _completedSuggestion = value
        End Set
    End Property

    Friend Property IsFocusing() As Boolean
        Get
            ' Exposes _suggestionsFocused, which stops Leave from marking the focus as outside.
            Return _suggestionsFocused
        End Get
        Set(ByVal value As Boolean)
            _suggestionsFocused = value
        End Set
    End Property

    ''' <summary>
    ''' Puts the chosen suggestion (its first word; the rest is the count) in place of the word
    ''' being typed, as Tab in the text box does, and hides the list. The "No suggested matches"
    ''' row is not inserted.
    ''' </summary>
    Friend Sub GoToMarkedTab(ByVal suggestion As String)
        ' Does not set _completedSuggestion, so Leave will not pull the focus back after this
        ' completion.
        If suggestion.StartsWith("No suggested matches") Then Exit Sub
        Dim asWords() As String = suggestion.Split(" "c)
        ' Relies on mnLastWordIndex from the most recent TextChanged; "cat, do" with "Dog ... [3]"
        ' becomes "cat, Dog, ".
        Me.txt_Find_Text.Text = Me.txt_Find_Text.Text.Substring(0, Me.mnLastWordIndex) & asWords(0) & ", "
        Me.moFrmMain.ucFindType.Visible = False
    End Sub

#End Region
End Class
