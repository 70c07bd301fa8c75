''' <summary>
''' The main toolbar under the menu (frmMain ts_Main, reached as BrowserToolbar, ScanResultValue
''' and PageRecordStore): browser buttons for frmMain.ActiveView, the online and highlight
''' switches, the scan options (what a scan records) and the choice of statistics view.
''' </summary>
Public Class StatusToolbar
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents Strip As ToolStrip
    Friend WithEvents NavigateButton, OnlineButton, HighlightButton, RefreshButton, StopButton, ZoomButton, PrintButton As ToolStripButton
    Friend ScanOptionsButton, ViewButton As ToolStripDropDownButton
    ''' <summary>Scan options: one folder only, the folders below it, and the folder tree.</summary>
    Friend WithEvents SingleFolderOption, FolderOption, TreeOption As ToolStripMenuItem
    ''' <summary>Statistics view: exactly one of the three is checked.</summary>
    Friend WithEvents SessionStatisticsToolStripMenuItem, SessionGraphToolStripMenuItem, HistoryGraphToolStripMenuItem As ToolStripMenuItem
    ''' <summary>The sync buttons at the toolbar's right end.</summary>
    Friend __n16b3cc724361008e987ed183, __ne67f1c94bd84101f0ca876db As HoverButtonControl

    Public Sub New()
        Strip = New ToolStrip()
        Strip.Dock = DockStyle.Fill
        Strip.GripStyle = ToolStripGripStyle.Hidden
        NavigateButton = New ToolStripButton("Go") : OnlineButton = New ToolStripButton("Online")
        HighlightButton = New ToolStripButton("Highlight") : RefreshButton = New ToolStripButton("Refresh")
        StopButton = New ToolStripButton("Stop") : ZoomButton = New ToolStripButton("Zoom")
        PrintButton = New ToolStripButton("Print")
        SingleFolderOption = New ToolStripMenuItem("Single folder") : FolderOption = New ToolStripMenuItem("Folders")
        TreeOption = New ToolStripMenuItem("Tree")
        SessionStatisticsToolStripMenuItem = New ToolStripMenuItem("Session statistics")
        SessionGraphToolStripMenuItem = New ToolStripMenuItem("Session graph")
        HistoryGraphToolStripMenuItem = New ToolStripMenuItem("History graph")
        For Each item As ToolStripMenuItem In New ToolStripMenuItem() {SingleFolderOption, FolderOption, TreeOption}
            item.CheckOnClick = True
        Next
        ScanOptionsButton = New ToolStripDropDownButton("Scan")
        ScanOptionsButton.DropDownItems.AddRange(New ToolStripItem() {SingleFolderOption, FolderOption, TreeOption})
        ViewButton = New ToolStripDropDownButton("Statistics")
        ViewButton.DropDownItems.AddRange(New ToolStripItem() {SessionStatisticsToolStripMenuItem, SessionGraphToolStripMenuItem, HistoryGraphToolStripMenuItem})
        Strip.Items.AddRange(New ToolStripItem() {NavigateButton, StopButton, RefreshButton, ZoomButton, PrintButton, New ToolStripSeparator(), OnlineButton, HighlightButton, New ToolStripSeparator(), ScanOptionsButton, ViewButton})
        __n16b3cc724361008e987ed183 = New HoverButtonControl()
        __ne67f1c94bd84101f0ca876db = New HoverButtonControl()
        __n16b3cc724361008e987ed183.Dock = DockStyle.Right
        __ne67f1c94bd84101f0ca876db.Dock = DockStyle.Right
        Controls.Add(Strip)
        Controls.Add(__n16b3cc724361008e987ed183)
        Controls.Add(__ne67f1c94bd84101f0ca876db)
        Height = Strip.Height
    End Sub

    Friend Sub SetMainForm(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    Friend Sub Attach(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    Private Sub NavigateButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NavigateButton.Click
        _mainForm.ActiveView.Navigate(_mainForm.UrlBox.Text)
    End Sub

    Private Sub StopButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopButton.Click
        _mainForm.ActiveView.MainWebBrowser.Stop()
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshButton.Click
        _mainForm.ActiveView.Reload(sender, e)
    End Sub

    Private Sub PrintButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintButton.Click
        _mainForm.ActiveView.MainWebBrowser.ShowPrintDialog()
    End Sub

    ''' <summary>Doubles the text size of the page shown, or sets it back.</summary>
    Private Sub ZoomButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ZoomButton.Click
        ZoomButton.Checked = Not ZoomButton.Checked
        Dim body = _mainForm.ActiveView.MainWebBrowser.Document
        If body IsNot Nothing AndAlso body.Body IsNot Nothing Then body.Body.Style = If(ZoomButton.Checked, "zoom:200%", "zoom:100%")
    End Sub

    ''' <summary>Switches the online state of the directory list and shows it on the button.</summary>
    Private Sub OnlineButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OnlineButton.Click
        _mainForm._listState.OnlineCheckBox.Checked = Not _mainForm._listState.OnlineCheckBox.Checked
        _mainForm.Browser.UpdateCheckedMenuIcon()
    End Sub

    ''' <summary>Switches hover tracking of the directory list.</summary>
    Private Sub HighlightButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HighlightButton.Click
        Dim switch As ToolStripMenuItem = _mainForm._listState.ToolStripTrackSwitch
        switch.Checked = Not switch.Checked
        If switch.Checked Then
            _mainForm.Browser.EnableHighlightMode()
        Else
            _mainForm.Browser.DisableHighlightMode()
        End If
    End Sub

    ''' <summary>One folder only and the folders below it exclude each other.</summary>
    Private Sub FolderOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SingleFolderOption.Click, FolderOption.Click
        If sender Is SingleFolderOption AndAlso SingleFolderOption.Checked Then FolderOption.Checked = False
        If sender Is FolderOption AndAlso FolderOption.Checked Then SingleFolderOption.Checked = False
    End Sub

    Private Sub StatisticsView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SessionStatisticsToolStripMenuItem.Click, SessionGraphToolStripMenuItem.Click, HistoryGraphToolStripMenuItem.Click
        For Each item As ToolStripMenuItem In New ToolStripMenuItem() {SessionStatisticsToolStripMenuItem, SessionGraphToolStripMenuItem, HistoryGraphToolStripMenuItem}
            item.Checked = item Is sender
        Next
    End Sub

End Class
