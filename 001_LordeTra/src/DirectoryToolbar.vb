' Provides a transparent, double-buffered toolbar whose buttons drive the folder view of the main
' form given through SetMainForm. Each click handler calls into that form's members, such as
' Browser, ScanState, _listState and CacheState, and the longer ones show a wait cursor meanwhile.
' The properties in the name regions hand out the same few ToolStripButtons under several names,
' so one button can be reached by each name other code uses for it.
Imports System.Windows.Forms
Imports System.Drawing


Friend Class DirectoryToolbar
    Inherits UserControl
    ''' <summary>
    ''' Stays Nothing until SetMainForm runs; every click handler reads it without checking, so
    ''' SetMainForm must be called before the buttons are used.
    ''' </summary>
    Friend _mainForm As LordeTra.frmMain

    Sub New()


        Try

            InitializeComponent()
            ' Without this style, setting BackColor to Color.Transparent below throws, so it must
            ' stay ahead of that line.
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            ' Together with UserPaint and OptimizedDoubleBuffer, the control paints itself in one
            ' buffered pass, which avoids flicker when the transparent background is drawn.
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
            Me.DoubleBuffered = True
            ' Applies the SetStyle flags set above at once.
            Me.UpdateStyles()
            Me.BackColor = Color.Transparent
        Catch ex As Exception

        End Try

    End Sub

    Public Sub SetMainForm(ByVal frm As LordeTra.frmMain)
        Me._mainForm = frm
    End Sub


    ''' <summary>
    ''' Leaves all drawing to PaintHelper.DrawScene, passing the paint event's Graphics and this
    ''' control.
    ''' </summary>
    Private Sub DirectoryToolbar_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Try
            PaintHelper.DrawScene(e.Graphics, Me)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on ts_Dir_Cut's click, making three calls on the main form in this order, first the
    ''' browser, then the folder tree, then the file panel.
    ''' </summary>
    Private Sub ts_Dir_MouseHover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_Dir_Cut.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            _mainForm.Browser.fns_HoverExpand()
            _mainForm.ProxyStore.fns_ShowHideDirTree()

            _mainForm.FilePanelState.fcShow(Nothing, Nothing)
            Me.Cursor = Cursors.Arrow

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs on the hover button's click: it flips DescriptionShow first, so showDescription is
    ''' called with the state already changed and this control as sender.
    ''' </summary>
    Private Sub ts_Link_Desc_Show_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_Dir_MouseHover.Click
        Try

            _mainForm._listState.DescriptionShow.Checked = Not _mainForm._listState.DescriptionShow.Checked
            _mainForm._listState.showDescription(Me, e)

        Catch ex As Exception

        End Try


    End Sub

    Private Sub SoftExpandOn(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' From the LinkMap page, this switches to SoftExpand with the search box, on-screen
            ' effects and tool tips turned off; from any other page it only calls
            ' Browsing_Mode(False).
            If _mainForm.CurrentPage = ViewMode.LinkMap Then
                _mainForm.SearchBox.Visible = False
                _mainForm.SearchBox.Visible = False
                _mainForm.CurrentPage = ViewMode.SoftExpand
                _mainForm._listState.OnScreenEffects = False


                _mainForm.ToolTipHelper.Active = False

            Else
                _mainForm.ScanState.Browsing_Mode(False)
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub Doc_ImportLatest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_Dir_Save.Click
        Try
            ' Each click builds a fresh dispatcher for the main form and stores it on _listState
            ' in place of any earlier one before running it.
            _mainForm._listState.Dispatcher = New ActivationDispatcher(_mainForm)
            _mainForm._listState.Dispatcher.HandleActivation()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ImportFrom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Me.Cursor = Cursors.WaitCursor
            _mainForm.ScanState.ImportFromPage()
            Me.Cursor = Cursors.Arrow
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Dir_Full_Expand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.Cursor = Cursors.WaitCursor
            _mainForm.ScanState.Full_Expand()
            Me.Cursor = Cursors.Arrow
        Catch ex As Exception

        End Try
    End Sub


    Private Sub SoftExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Sets the wait cursor on the main form rather than on this toolbar.
            _mainForm.Cursor = Cursors.WaitCursor
            _mainForm._listState.fsCollapseLinksTree(Nothing, Nothing)
            _mainForm.Cursor = Cursors.Arrow
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs on ts_Dir_Expand's click and follows the same toggle-then-show order as the description
    ''' button, here for MarkScript and showMarked.
    ''' </summary>
    Private Sub ts_Desc_Objects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_Dir_Expand.Click
        Try
            _mainForm._listState.MarkScript.Checked = Not _mainForm._listState.MarkScript.Checked
            _mainForm._listState.showMarked(Me, e)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub ts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts.Click
        Try
            _mainForm.Browser.CloseAllNodes()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs on ts_Dir_Find's click; after the cache is cleared, focus goes to the path box.
    ''' </summary>
    Private Sub Doc_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_Dir_Find.Click
        Try
            _mainForm.CacheState.Clear()
            _mainForm.UcNav.PathTextB.Focus()

        Catch ex As Exception

        End Try

    End Sub
#Region "Other Names"

    ' The hover option of the folder panel shows its state on this button.

    Friend ReadOnly Property HoverButton() As ToolStripButton
        Get
            Return ts_Dir_MouseHover
        End Get
    End Property

#End Region

#Region "Button names"

    ' The hover-select switch shows its state on the hover button under these names as well
    ' (the e-mail lists and the saved layout set its image, MainWindowHelper its highlight).
    ' The other names are those MainWindowHelper uses for the toolbar's buttons when it
    ' enables them or sets their images.

    Friend ReadOnly Property HighlightButton() As ToolStripButton
        Get
            Return ts_Dir_MouseHover
        End Get
    End Property

    Friend ReadOnly Property SelectButton() As ToolStripButton
        Get
            Return ts_Dir_MouseHover
        End Get
    End Property

    Friend ReadOnly Property mnu_EnableQuickNavi() As ToolStripButton
        Get
            Return ts_Dir_MouseHover
        End Get
    End Property

    Friend ReadOnly Property NavigateButton() As ToolStripButton
        Get
            Return ts_Dir_Expand
        End Get
    End Property

    Friend ReadOnly Property ZoomButton() As ToolStripButton
        Get
            Return ts_Dir_Expand
        End Get
    End Property

    Friend ReadOnly Property RefreshButton() As ToolStripButton
        Get
            Return ts_Dir_Save
        End Get
    End Property

    Friend ReadOnly Property PrintButton() As ToolStripButton
        Get
            Return ts_Dir_Save
        End Get
    End Property

    Friend ReadOnly Property OnlineButton() As ToolStripButton
        Get
            Return ts_Dir_Find
        End Get
    End Property

    Friend ReadOnly Property StopButton() As ToolStripButton
        Get
            Return ts_Dir_Cut
        End Get
    End Property

    Private Sub ts_Dir_Project_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_Dir_Project.SelectedIndexChanged
        Try
            ' The null check keeps a selection change from calling into the main form before
            ' SetMainForm has run.
            If _mainForm IsNot Nothing Then _mainForm.Session2.RefreshItemView(True)
        Catch ex As Exception

        End Try
    End Sub

#End Region
End Class
