''' <summary>
''' A transparent, double-buffered panel that shows a text preview in OutputBox, with path,
''' file-name, size, date and line-number labels above a splitter. Nearly every handler forwards to
''' MainForm, so SetMainForm must run before the user interacts; otherwise each handler's exception
''' is caught and the action does nothing. Double-click, the context menu and the caret position
''' drive open-with, save, copy, print, find and line-number updates through the main form's state
''' objects. Read-only properties expose the same controls under several names. They also expose the
''' buttons of whichever main-form toolbar is paired with this panel instance.
''' </summary>
Public NotInheritable Class TextPreviewPanel

#Region "init"

    ''' <summary>
    ''' Set only through SetMainForm. Every handler and every toolbar property dereferences it, so
    ''' it must be assigned before any of them runs.
    ''' </summary>
    Friend MainForm As LordeTra.frmMain

#End Region


#Region "Form Properties"
    Private b_LoadCompleted As Boolean = False

#End Region

    Public Sub New()
        MyBase.New()
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
            Me.DoubleBuffered = True
            ' Applies the style bits set above to the existing control.
            Me.UpdateStyles()
            Me.BackColor = Color.Transparent
        Catch ex As Exception

        End Try
    End Sub

#Region "method"

    Public Sub SetMainForm(ByVal frm As LordeTra.frmMain)
        MainForm = frm
    End Sub

    Private Sub CustomControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            ' All drawing of the panel itself is delegated to the shared PaintHelper, which
            ' receives this control as the target.
            PaintHelper.GraphicDrawControl(e.Graphics, Me)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RichTextBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputBox.DoubleClick
        Try
            ' Double-clicking the text does the same as the Open With context-menu item; both pass
            ' Nothing because the target comes from FilePanelState, not from the event.
            MainForm.FilePanelState.OpenWith(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_out_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutputBox.Enter
        Try
            ' Focus is released from the browser first, and only then is the text box's handle
            ' registered as active. The same two steps run on mouse-enter, so hovering has the
            ' same effect as tabbing in.
            MainForm.Browser.ReleaseFocus()
            Dim rtb As RichTextBox = CType(sender, RichTextBox)
            MainForm.Browser.SetActiveHandle(rtb.Handle)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_out_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutputBox.MouseEnter
        Try
            MainForm.Browser.ReleaseFocus()
            Dim rtb As RichTextBox = CType(sender, RichTextBox)
            MainForm.Browser.SetActiveHandle(rtb.Handle)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnu_textbox_openwith_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenWithMenuItem.Click
        Try
            MainForm.FilePanelState.OpenWith(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub OnPanelResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            'This procedure resizes controls, such as textboxes, when the page is resized
            PathLabel.Width = Me.Width - 130
            FileLabel.Width = Me.Width - 130
            Dim s_Height As Integer = TextSplitter.Height
            ' A guard keeps SplitterDistance from going zero or negative on a short panel. For
            ' example, a height of 400 gives a distance of 280, while a height of 100 leaves the
            ' splitter where it was.
            If s_Height > 120 Then
                TextSplitter.SplitterDistance = s_Height - 120
            End If
            TextSplitter.Refresh()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnu_TextBox_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextContextMenu.Opening
        Try
            ' The Open With item is relabelled every time the menu opens, so it always names the
            ' application FilePanelState reports at that moment.
            Dim s_name As String = MainForm.FilePanelState.GetAppName()
            OpenWithMenuItem.Text = s_name
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_TextBox_Saveas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsMenuItem.Click
        Try
            MainForm.FilePanelState.SaveFileDialog2()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_TextBox_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyMenuItem.Click
        Try
            ' Context-menu commands reuse the main form's toolbar handlers with Nothing arguments,
            ' so those handlers must not rely on sender or e.
            MainForm.ToolButtons.Clipboard_OnClick(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_TextBox_PrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewMenuItem.Click
        Try
            MainForm.ToolButtons.prewText_OnClick(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_TextBox_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintMenuItem.Click
        Try
            MainForm.ToolButtons.Print_OnClick(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnu_text_Find_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindMenuItem.Click
        Try
            ' The find dialog is owned by the results grid and is given the main form as its
            ' context.
            MainForm.ResultsGrid.ShowFind(MainForm)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lbl_txt4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CaptionLabelFour.Click

    End Sub


    Private Sub txt_out_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutputBox.SelectionChanged
        Try
            ' The line index comes from MainForm.ParseRichTextBox using this box's caret position.
            ' It is zero-based, so +1 shows the caret on the first line as "1".
            MainForm.TextGroupState.LineNumberLabel.Text = CStr(MainForm.ParseRichTextBox.GetLineFromCharIndex(OutputBox.SelectionStart) + 1)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_textbox_findNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNextMenuItem.Click
        Try
            ' Find next and previous share the main form's context buttons, so the search state
            ' lives there rather than in this panel.
            MainForm.ContextButtons.FindNext_OnClick(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnu_textbox_findprevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindPrevMenuItem.Click
        Try
            MainForm.ContextButtons.FindPrev_OnClick(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lbl_txt3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CaptionLabelThree.Click

    End Sub

    Private Sub lbl_path_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PathLabel.Click

    End Sub

    Private Sub lbl_txt1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CaptionLabelOne.Click

    End Sub

#End Region

#Region "Other Names"

    ' The result list clears the file details and the find panel writes the line number
    ' through these names.

    Friend ReadOnly Property cmb_Lines() As Label
        Get
            ' These aliases return the same controls under the names other parts of the program
            ' use; txtH1 and txtH2 are FileLabel and PathLabel.
            Return LineNumberLabel
        End Get
    End Property

    Friend ReadOnly Property txtH1() As Label
        Get
            Return FileLabel
        End Get
    End Property

    Friend ReadOnly Property txtH2() As Label
        Get
            Return PathLabel
        End Get
    End Property

    Friend ReadOnly Property txtWordCount() As Label
        Get
            Return SizeLabel
        End Get
    End Property

    Friend ReadOnly Property txtKeyword() As Label
        Get
            Return DateLabel
        End Get
    End Property

    Friend ReadOnly Property RichText() As RichTextBox
        Get
            ' RichText, rtbPreview and ResultData all return the one OutputBox, so changes through
            ' any of them affect the same text.
            Return OutputBox
        End Get
    End Property

    Friend ReadOnly Property rtbPreview() As RichTextBox
        Get
            Return OutputBox
        End Get
    End Property

    Friend ReadOnly Property DetailSplitter() As SplitContainer
        Get
            Return TextSplitter
        End Get
    End Property

#End Region

#Region "Toolbar names"

    ' The main form reaches the path and file-name lines, the splitter and the text through
    ' these names too; the preview toolbar beside this panel (a ContextMenuHost) holds the
    ' search, scroll, export and print buttons the main form enables per panel.

    Friend ReadOnly Property HeaderPanel() As Label
        Get
            ' HeaderPanel is PathLabel and FooterPanel is FileLabel, the same controls as txtH2
            ' and txtH1.
            Return PathLabel
        End Get
    End Property

    Friend ReadOnly Property FooterPanel() As Label
        Get
            Return FileLabel
        End Get
    End Property

    Friend ReadOnly Property ResultData() As RichTextBox
        Get
            Return OutputBox
        End Get
    End Property

    ''' <summary>
    ''' The preview toolbar that goes with this panel: the main form pairs DetailForm with
    ''' LinkCollectionValue, MainForm with SearchButtons and StartupForm with ExportTab
    ''' (frmMain.Startup.vb, the three Initialize...Session methods).
    ''' </summary>
    Private Function Toolbar() As ContextMenuHost
        ' The check compares references against this instance. Any panel that is neither the
        ' detail nor the startup form falls back to SearchButtons. No Try guards this, so reading
        ' a toolbar property before SetMainForm throws.
        If MainForm.DetailForm Is Me Then Return MainForm.LinkCollectionValue
        If MainForm.StartupForm Is Me Then Return MainForm.ExportTab
        Return MainForm.SearchButtons
    End Function

    Friend ReadOnly Property SearchInput() As ToolStripTextBox
        Get
            ' Toolbar() is evaluated on every read, so the returned control follows whatever
            ' pairing MainForm holds at that moment.
            Return Toolbar().SearchBox
        End Get
    End Property

    Friend ReadOnly Property SearchGoButton() As ToolStripButton
        Get
            Return Toolbar().SearchButton
        End Get
    End Property

    Friend ReadOnly Property SearchOptionsButton() As ToolStripButton
        Get
            ' The options button maps to the toolbar's match-case button.
            Return Toolbar().MatchCaseButton
        End Get
    End Property

    Friend ReadOnly Property SearchNextButton() As ToolStripButton
        Get
            Return Toolbar().FindNextButton
        End Get
    End Property

    Friend ReadOnly Property SearchPrevButton() As ToolStripButton
        Get
            Return Toolbar().FindPreviousButton
        End Get
    End Property

    Friend ReadOnly Property SearchClearButton() As ToolStripButton
        Get
            Return Toolbar().ClearSearchButton
        End Get
    End Property

    Friend ReadOnly Property ScrollUpButton() As ToolStripButton
        Get
            Return Toolbar().UpButton
        End Get
    End Property

    Friend ReadOnly Property ScrollDownButton() As ToolStripButton
        Get
            Return Toolbar().DownButton
        End Get
    End Property

    Friend ReadOnly Property btnExport() As ToolStripButton
        Get
            ' btnExport and ExportButton return the same toolbar button, as do btnPrint and
            ' PrintButton.
            Return Toolbar().btnExport
        End Get
    End Property

    Friend ReadOnly Property btnPrint() As ToolStripButton
        Get
            Return Toolbar().btnPrint
        End Get
    End Property

    Friend ReadOnly Property ExportButton() As ToolStripButton
        Get
            Return Toolbar().btnExport
        End Get
    End Property

    Friend ReadOnly Property PrintButton() As ToolStripButton
        Get
            Return Toolbar().btnPrint
        End Get
    End Property

#End Region
End Class
