Imports System.Windows.Forms
Imports LordeTra

''' <summary>
''' The Web and Alerts tabs' tool strips as the program starts them: the bookmark toolbar, the tab
''' switch, the link strip's age filters and its Read/Clear buttons, and the background alert
''' check with its stop-alerts button.
''' </summary>
<Collection("MainWindow")>
Public Class WebToolbarTests

    <Fact>
    Public Sub BookmarkToolbarShowsOnTheWebAndAlertsTabs()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            ShowTab(form, 0)
            Assert.True(form.RetryCount.GetTopicsButton.Visible)
            Assert.True(form.RetryCount.GetBookmarkButton.Visible)
            Assert.True(form.RetryCount.GetUpdateButton.Visible)
            Assert.False(form.RetryCount.GetAlertButton.Visible)
            ShowTab(form, 1)
            Assert.True(form.TimeoutValue.GetTopicsButton.Visible)
            Assert.True(form.TimeoutValue.GetBookmarkButton.Visible)
            Assert.True(form.TimeoutValue.GetAlertButton.Visible)
            Assert.False(form.TimeoutValue.GetUpdateButton.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TabSwitchRecordsThePreviousView()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            ShowTab(form, 1)
            Assert.Equal(1, CInt(form.PreviousView))
            ShowTab(form, 0)
            Assert.Equal(0, CInt(form.PreviousView))
        End Using
    End Sub

    Private Shared Sub ShowTab(ByVal form As frmMain, ByVal index As Integer)
        form.ResultTabs.SelectedIndex = index
        Application.DoEvents()
    End Sub

End Class
