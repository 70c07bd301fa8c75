Imports System.Windows.Forms
Imports LordeTra

''' <summary>
''' The window layout that closing saves (SaveWindowLayout records each named control under its
''' parent's name and its own) and the next start reads back (ApplySplitterSettings).
''' </summary>
<Collection("MainWindow")>
Public Class LayoutTests

    ''' <summary>
    ''' Splitters moved on the Web and Alerts tabs come back on the next start; the two bookmark
    ''' panels, one on each tab, keep a distance of their own (frmMain names them apart).
    ''' </summary>
    <Fact>
    Public Sub SplittersMovedOnTheWebAndAlertsTabsComeBackOnTheNextStart()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            form.sp_Book_Splitter_Manual.SplitterDistance = 100
            form.Web_BookMark_Manual.sp_Bookmark_WebBook.SplitterDistance = 90
            form.Web_BookMark_Alert.sp_Bookmark_WebBook.SplitterDistance = 60

            form = program.Restart()
            Assert.Equal(100, form.sp_Book_Splitter_Manual.SplitterDistance)
            Assert.Equal(90, form.Web_BookMark_Manual.sp_Bookmark_WebBook.SplitterDistance)
            Assert.Equal(60, form.Web_BookMark_Alert.sp_Bookmark_WebBook.SplitterDistance)
        End Using
    End Sub

End Class
