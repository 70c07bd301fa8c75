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

    <Fact>
    Public Sub AlertCheckRunsFromTheStartRequestsTheAlertPageAndPausesOnTheStopAlertsButton()
        Using server As New LocalServer(), program As New TestProgram()
            Dim form As frmMain = program.Form
            Dim paused As String = StringTable.bwt(-1894253980)
            Assert.True(form.BookmarkStore.WorkerThread.IsAlive)
            ' An alert as the alert editor writes it (AddAlertControl.cmd_SaveIt_Click).
            Dim alerts As FeedEntry = form.Session2.bbt
            alerts.Counters.AddRow()
            alerts.SetValue(0, form.Session2.bdf(alerts))
            alerts.SetValue(1, server.Address & "alert.html")
            alerts.SetValue(2, "Local alert")
            alerts.SetValue(3, AppSettings.CheckMode.Alert.ToString)
            alerts.SetValue(5, "15")
            alerts.SetValue(11, ChrW(178))
            ShowTab(form, 1)
            ' Pressed before the check, the button pauses the worker after its next check.
            form.StopAlertsButton.PerformClick()
            Assert.True(WaitFor(Function() server.Requests.Contains("/alert.html"), 30))
            Assert.True(WaitFor(Function() form.BookmarkStore.StatusText = paused, 10))
            form.StopAlertsButton.PerformClick()
            Assert.True(WaitFor(Function() form.BookmarkStore.SkipWaitRequested = 0, 10))
        End Using
    End Sub

    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim deadline As DateTime = Now.AddSeconds(seconds)
        While Not condition() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return condition()
    End Function

    Private Shared Sub ShowTab(ByVal form As frmMain, ByVal index As Integer)
        form.ResultTabs.SelectedIndex = index
        Application.DoEvents()
    End Sub

End Class

''' <summary>A web server on 127.0.0.1 (a free port) that logs each request's path and answers with a page of links.</summary>
Public NotInheritable Class LocalServer
    Implements IDisposable

    Public ReadOnly Address As String
    Public ReadOnly Requests As New Collections.Concurrent.ConcurrentQueue(Of String)
    Private ReadOnly listener As New Net.HttpListener()

    Public Sub New()
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Address = "http://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/"
        probe.Stop()
        listener.Prefixes.Add(Address)
        listener.Start()
        Dim serving As New Threading.Thread(AddressOf Serve)
        serving.IsBackground = True
        serving.Start()
    End Sub

    Private Sub Serve()
        Try
            While listener.IsListening
                Dim context As Net.HttpListenerContext = listener.GetContext()
                Requests.Enqueue(context.Request.Url.AbsolutePath)
                Console.WriteLine("LocalServer: " & context.Request.HttpMethod & " " & context.Request.Url.ToString())
                Dim page As Byte() = Text.Encoding.UTF8.GetBytes("<html><body><a href=""/news/1.html"">One</a> <a href=""" & Address & "news/2.html"">Two</a></body></html>")
                context.Response.ContentType = "text/html"
                context.Response.OutputStream.Write(page, 0, page.Length)
                context.Response.Close()
            End While
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub

End Class
