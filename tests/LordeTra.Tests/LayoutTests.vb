Imports System.Drawing
Imports System.Linq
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

    ''' <summary>
    ''' The notice that asks for a mail account (shown by the start while none exists) stands over
    ''' the main tabs: it covers none of the window's menu, tool strips or status strip, so the
    ''' menus take a click.
    ''' </summary>
    <Fact>
    Public Sub TheMailAccountNoticeCoversNoMenuOrToolStrip()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form
            Assert.True(form.grp_Must_Configure.Visible)
            Dim notice As Rectangle = form.grp_Must_Configure.RectangleToScreen(form.grp_Must_Configure.ClientRectangle)
            Assert.True(form.tab_Main.RectangleToScreen(form.tab_Main.ClientRectangle).Contains(notice))
            Dim strips As New List(Of Control) From {form.ts_Main}
            Dim pending As New Queue(Of Control)(form.Controls.Cast(Of Control)().Where(Function(child) child IsNot form.tab_Main))
            While pending.Count > 0
                Dim child As Control = pending.Dequeue()
                If TypeOf child Is ToolStrip Then strips.Add(child)
                For Each grandChild As Control In child.Controls
                    pending.Enqueue(grandChild)
                Next
            End While
            Assert.Contains(form.ms_Main, strips)
            Assert.Contains(form.sBar, strips)
            For Each strip As Control In strips
                If strip.Visible Then Assert.False(strip.RectangleToScreen(strip.ClientRectangle).IntersectsWith(notice), strip.Name)
            Next
        End Using
    End Sub

End Class
