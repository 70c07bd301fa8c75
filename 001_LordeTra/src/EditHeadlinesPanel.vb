''' <summary>
''' The headline editor of the Aggregate tab (frmMain grp_Edit_Headlines, reached as GetLoadHost):
''' the groups of saved pages (the session's BookmarkList, bound to GroupListView by
''' ProjectController) with a state per row, the pages of the selected group (SessionList ties a
''' page id to its group, PageList holds the page), and the favourite and recent lists
''' (FavoriteView, RecentView). The selected rows of the three lists are kept with the settings.
''' </summary>
Public Class EditHeadlinesPanel
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents GroupListView As ListView
    Friend WithEvents QueueList As ListView
    Friend WithEvents FirstList, ThirdList As ListView
    ' Other names of the lists above.
    Friend WithEvents SecondList, SourceList As ListView
    ''' <summary>Per-row states of GroupListView (AppSettings.ItemState).</summary>
    Friend ItemStates As New ArrayList
    Friend ViewStates As New ArrayList
    Friend RowStates, SelectionStates As ArrayList
    Friend SelectionMap As Hashtable
    ''' <summary>Selected rows of the three search lists, kept when the tab is left.</summary>
    Friend FirstIndex, SecondIndex, ThirdIndex, SettingsIndex As Integer
    ''' <summary>The stored activity number of the search console.</summary>
    Friend ActivityNumber As Integer
    Friend IsPanned, HighlightActive As Boolean

    Public Sub New()
        Dim split As New SplitContainer()
        split.Dock = DockStyle.Fill
        GroupListView = NewList("Group")
        QueueList = NewList("Page")
        FirstList = NewList("Favourites") : ThirdList = NewList("Recent")
        Dim search As New TableLayoutPanel()
        search.Dock = DockStyle.Bottom
        search.ColumnCount = 2
        search.Height = 90
        search.Controls.Add(FirstList) : search.Controls.Add(ThirdList)
        split.Panel1.Controls.Add(GroupListView)
        split.Panel2.Controls.Add(QueueList)
        Controls.Add(split)
        Controls.Add(search)
        SourceList = GroupListView
        SecondList = GroupListView
    End Sub

    Private Shared Function NewList(ByVal caption As String) As ListView
        Dim list As New ListView()
        list.Dock = DockStyle.Fill
        list.View = View.Details
        list.FullRowSelect = True
        list.HideSelection = False
        list.MultiSelect = False
        list.Columns.Add(caption, 200)
        Return list
    End Function

    Friend Sub InitLoadHost(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    Friend Function GetSourceList() As ListView
        Return GroupListView
    End Function

    Friend Function GetEntryList() As ListView
        Return QueueList
    End Function

    ''' <summary>
    ''' Fills the group list from BookmarkList, each row starting in the Initial state, and selects
    ''' the rows kept from the last visit.
    ''' </summary>
    Friend Sub LoadData()
        _mainForm.Session2.BookmarkList.Buffers.ReloadRows()
        ItemStates = New ArrayList
        ViewStates = New ArrayList
        For i As Integer = 0 To GroupListView.Items.Count - 1
            ItemStates.Add(AppSettings.ItemState.Initial)
            ViewStates.Add(AppSettings.ItemState.Initial)
        Next
        SelectRow(FirstList, FirstIndex) : SelectRow(GroupListView, SecondIndex) : SelectRow(ThirdList, ThirdIndex)
    End Sub

    Private Shared Sub SelectRow(ByVal list As ListView, ByVal index As Integer)
        If index > -1 And index < list.Items.Count Then list.Items(index).Selected = True
    End Sub

    Friend Sub BringUp()
        LoadData()
    End Sub

    ''' <summary>Lists the pages of the selected group (SessionList column 1 = group, column 0 = page id).</summary>
    Friend Sub OnRefresh(ByVal sender As Object, ByVal e As EventArgs)
        QueueList.Items.Clear()
        If GroupListView.Items.Count = 0 Then Return
        If GroupListView.SelectedItems.Count = 0 Then GroupListView.Items(0).Selected = True
        Dim group As String = GroupListView.SelectedItems(0).Text
        Dim sessions = _mainForm.Session2.SessionList
        Dim pages = _mainForm.Session2.PageList
        For i As Integer = 0 To sessions.GetCursor() - 1
            sessions.SelectRecord(i)
            If CStr(sessions.GetValue(1)) <> group Then Continue For
            Dim id As String = CStr(sessions.GetValue(0))
            For j As Integer = 0 To pages.GetCursor() - 1
                pages.SelectRecord(j)
                If CStr(pages.GetValue(0)) = id Then
                    Dim item As ListViewItem = QueueList.Items.Add(CStr(pages.GetValue(1)))
                    item.Tag = id
                    Exit For
                End If
            Next
        Next
    End Sub

    Friend Sub RefreshContent(ByVal sender As Object, ByVal e As EventArgs)
        OnRefresh(sender, e)
    End Sub

    Private Sub GroupListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GroupListView.SelectedIndexChanged
        If GroupListView.SelectedItems.Count = 0 Then Return
        Dim index As Integer = GroupListView.SelectedItems(0).Index
        For i As Integer = 0 To ItemStates.Count - 1
            ItemStates(i) = If(i = index, AppSettings.ItemState.Selected, AppSettings.ItemState.Initial)
        Next
        OnRefresh(sender, e)
    End Sub

End Class
