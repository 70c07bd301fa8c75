''' <summary>
''' The toolbar over a result list (frmMain ts_File_Org/HDV/Find, reached as PageScannerValue,
''' ImageScannerValue and LinkScannerValue). Its buttons act on frmMain.FilePanelState, the list
''' of the tab shown.
''' </summary>
Public Class ToolbarControl
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents Strip As ToolStrip
    Friend WithEvents StartButton, ScanButton, LockButton, HoverButton, SortButton, FilterButton, CopyButton, ExportButton, ClearListButton, SettingsButton As ToolStripButton
    ' Other names the code uses for the hover (quick navigation) switch.
    Friend WithEvents mnu_eMail_QuickNavi_Enabled As ToolStripButton
    ''' <summary>Space at the strip's right end for the scan options; hidden in the Pages view.</summary>
    Friend WithEvents OptionsPanel As Panel

    Public Sub New()
        Strip = New ToolStrip()
        Strip.Dock = DockStyle.Fill
        Strip.GripStyle = ToolStripGripStyle.Hidden
        StartButton = New ToolStripButton("Start") : ScanButton = New ToolStripButton("Scan")
        LockButton = New ToolStripButton("Lock") : HoverButton = New ToolStripButton("Hover")
        SortButton = New ToolStripButton("Sort") : FilterButton = New ToolStripButton("Filter")
        CopyButton = New ToolStripButton("Copy") : ExportButton = New ToolStripButton("Save")
        ClearListButton = New ToolStripButton("Clear") : SettingsButton = New ToolStripButton("Settings")
        Strip.Items.AddRange(New ToolStripItem() {StartButton, ScanButton, New ToolStripSeparator(), LockButton, HoverButton, SortButton, FilterButton, New ToolStripSeparator(), CopyButton, ExportButton, ClearListButton, SettingsButton})
        OptionsPanel = New Panel()
        OptionsPanel.Dock = DockStyle.Right
        OptionsPanel.Width = 0
        Controls.Add(Strip)
        Controls.Add(OptionsPanel)
        Height = Strip.Height
        mnu_eMail_QuickNavi_Enabled = HoverButton
    End Sub

    Friend Sub InitScanner(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    ''' <summary>Starts the scan of the folders chosen in the scan options.</summary>
    Private Sub ScanButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ScanButton.Click, StartButton.Click
        _mainForm.FolderOptionsGroupField.BeginScan(_mainForm)
    End Sub

    ''' <summary>Switches row tracking: the list keeps the rows passed over highlighted.</summary>
    Private Sub LockButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LockButton.Click
        Dim switch As ToolStripMenuItem = _mainForm.FilePanelState.ToolStripTrackSwitch1
        switch.Checked = Not switch.Checked
        If switch.Checked Then
            _mainForm.Browser.EnableHighlightMode()
        Else
            _mainForm.Browser.DisableHighlightMode()
        End If
    End Sub

    ''' <summary>Switches selecting rows by hovering over them.</summary>
    Private Sub HoverButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HoverButton.Click
        _mainForm.FilePanelState.HoverOption.Checked = Not _mainForm.FilePanelState.HoverOption.Checked
    End Sub

    ''' <summary>Sorts the list by its first column, reversing the order on each click.</summary>
    Private Sub SortButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SortButton.Click
        Dim list As ListView = _mainForm.LeftListView
        list.Sorting = If(list.Sorting = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
        list.Sort()
        _mainForm.FilePanelState.RefreshList()
    End Sub

    ''' <summary>Shows the date and size filter over the list, or hides it.</summary>
    Private Sub FilterButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FilterButton.Click
        _mainForm.FilterPanel.Visible = Not _mainForm.FilterPanel.Visible
        If _mainForm.FilterPanel.Visible Then _mainForm.FilterPanel.BringToFront()
    End Sub

    Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyButton.Click
        _mainForm.FilePanelState.CopyItems(sender, e)
    End Sub

    Private Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
        _mainForm.FilePanelState.SaveItems(sender, e)
    End Sub

    Private Sub ClearListButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearListButton.Click
        _mainForm.Browser.ClearResultLists()
    End Sub

    Private Sub SettingsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SettingsButton.Click
        _mainForm.ResultTabs.SelectedTab = _mainForm.OptScoopTab
    End Sub

End Class
