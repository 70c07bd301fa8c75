''' <summary>
''' The main toolbar under the menu (frmMain ts_Main, reached as PageRecordStore): what a scan
''' records (one folder only, the folders below it, the folder tree; DirectoryScanner reads the
''' choice), which statistics view is shown (exactly one of three), and the two sync buttons at its
''' right end.
''' </summary>
Public Class StatusToolbar
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents Strip As ToolStrip
    Friend ScanOptionsButton, ViewButton As ToolStripDropDownButton
    Friend WithEvents SingleFolderOption, FolderOption, TreeOption As ToolStripMenuItem
    Friend WithEvents SessionStatisticsToolStripMenuItem, SessionGraphToolStripMenuItem, HistoryGraphToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SyncButton, TrackFilesSyncButton As HoverButtonControl

    Public Sub New()
        Strip = New ToolStrip()
        Strip.Dock = DockStyle.Fill
        Strip.GripStyle = ToolStripGripStyle.Hidden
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
        Strip.Items.AddRange(New ToolStripItem() {ScanOptionsButton, ViewButton})
        SyncButton = New HoverButtonControl()
        TrackFilesSyncButton = New HoverButtonControl()
        SyncButton.Dock = DockStyle.Right
        TrackFilesSyncButton.Dock = DockStyle.Right
        Controls.Add(Strip)
        Controls.Add(SyncButton)
        Controls.Add(TrackFilesSyncButton)
        Height = Strip.Height
    End Sub

    Friend Sub SetMainForm(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    Friend Sub Attach(ByVal frm As frmMain)
        _mainForm = frm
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
