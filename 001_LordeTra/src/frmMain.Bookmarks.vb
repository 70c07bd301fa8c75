Partial Public Class frmMain

#Region "Bookmarks menu"

    ' New and Delete run the Web tab's bookmark list menu (Create Bookmark opens the bookmark
    ' editor; Delete asks and marks the selected bookmark deleted). Export writes the topics and
    ' bookmarks to a project file the user picks, Import merges one back, and Clear Bookmarks
    ' exports them first and then empties them.

    Private Sub OnBookNewClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Book_New.Click
        ResumeBox.mnu_Bookmarks_Create.PerformClick()
    End Sub

    Private Sub OnBookExportClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Book_Export.Click
        Session2.PromptSaveFile()
    End Sub

    Private Sub OnBookImportClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Book_Import.Click
        Session2.MergeProjectFile()
    End Sub

    Private Sub OnBookDeleteClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Book_Delete.Click
        ResumeBox.mnu_Bookmark_Delete.PerformClick()
    End Sub

    Private Sub OnClearBookmarksClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Clear_Bookmarks.Click
        Session2.ClearProject()
    End Sub

#End Region

End Class
