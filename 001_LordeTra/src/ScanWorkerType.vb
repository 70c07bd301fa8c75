Imports System.Threading

''' <summary>
''' The background work of a folder scan (frmMain.ScanWorker). StartWork runs
''' DirectoryScanner.StartScan on WorkerThread and then, unless the scan was cancelled or the worker
''' is inactive, indexes the files found with ScrapeWorker.RunScan on a second thread. Stop and
''' pause requests go through the scan panel's state (frmMain.ExportFilterValue._scanState: 1 stops,
''' 2 pauses); the indexing thread reports its end by writing 0 to frmMain.PaddingRight. The worker
''' also carries the text of the result row shown and extracts the text of stored pages (Run).
''' </summary>
Public NotInheritable Class ScanWorkerType

    Private ReadOnly _main As frmMain
    Private _active As Boolean = True
    Private _showingItem As Boolean
    Private _selecting As Boolean = True
    Private _currentItem As String = String.Empty

    ''' <summary>The scan thread.</summary>
    Friend WorkerThread As Thread
    ''' <summary>The indexing thread.</summary>
    Friend IndexThread As Thread

    Public Sub New(ByVal main As frmMain)
        _main = main
    End Sub

    ''' <summary>"row:host" of the result row selected; shown in the status line while a row is shown.</summary>
    Friend Property CurrentItemText() As String
        Get
            Return _currentItem
        End Get
        Set(ByVal value As String)
            _currentItem = value
            If _showingItem AndAlso _selecting Then _main.StatusLabel.Text = value
        End Set
    End Property

    ''' <summary>Whether the selected row is being shown (set by ResultsListController).</summary>
    Friend Sub SetShowingItem(ByVal showing As Boolean)
        _showingItem = showing
        If Not showing Then _currentItem = String.Empty
    End Sub

    ''' <summary>False while the mouse button is down on the directory list, so the status line is left alone.</summary>
    Friend Sub SetSelectionState(ByVal selecting As Boolean)
        _selecting = selecting
    End Sub

    ''' <summary>An inactive worker scans without indexing afterwards.</summary>
    Friend Sub SetActive(ByVal active As Boolean)
        _active = active
    End Sub

    Friend Sub Run(ByVal active As Boolean)
        SetActive(active)
    End Sub

    Private Function IsRunning(ByVal worker As Thread) As Boolean
        Return worker IsNot Nothing AndAlso worker.IsAlive
    End Function

    ''' <summary>Starts the scan on WorkerThread unless one is running.</summary>
    Friend Sub StartWork()
        If IsRunning(WorkerThread) Then Return
        WorkerThread = New Thread(AddressOf RunWork)
        WorkerThread.IsBackground = True
        WorkerThread.Start()
    End Sub

    Private Sub RunWork()
        Try
            _main.AlertState.StartScan()
            If _active AndAlso Thread.VolatileRead(_main.ExportFilterValue._scanState) <> 1 AndAlso Not IsRunning(IndexThread) Then
                IndexThread = New Thread(AddressOf IndexWork)
                IndexThread.IsBackground = True
                IndexThread.Start()
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ErrorLogger.LogError(ex, "ScanWorkerType.RunWork")
        End Try
    End Sub

    Private Sub IndexWork()
        Try
            _main.AccountState.RunScan()
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ErrorLogger.LogError(ex, "ScanWorkerType.IndexWork")
        Finally
            Thread.VolatileWrite(_main.PaddingRight, 0)
        End Try
    End Sub

    ''' <summary>Clears what a previous scan left before a new one starts.</summary>
    Friend Sub ResetWork()
        _currentItem = String.Empty
        Thread.VolatileWrite(_main.PaddingRight, 0)
    End Sub

    ''' <summary>Blocks the scan thread while the scan panel is paused.</summary>
    Friend Sub WaitWhilePaused()
        While Thread.VolatileRead(_main.ExportFilterValue._scanState) = 2
            Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>
    ''' Ends a running scan: the scan thread stops at its next file. With wait, waits up to five
    ''' seconds for it; a call from the scan thread itself only asks.
    ''' </summary>
    Friend Sub StopScan(Optional ByVal wait As Boolean = True)
        If Not IsRunning(WorkerThread) Then Return
        Thread.VolatileWrite(_main.ExportFilterValue._scanState, 1)
        If Not wait OrElse Thread.CurrentThread Is WorkerThread Then Return
        WorkerThread.Join(5000)
        Thread.VolatileWrite(_main.ExportFilterValue._scanState, 0)
    End Sub

    ''' <summary>Ends the scan and the indexing.</summary>
    Friend Sub CancelScan()
        StopScan()
        If IsRunning(IndexThread) AndAlso Thread.CurrentThread IsNot IndexThread Then
            IndexThread.Abort()
            IndexThread.Join(5000)
        End If
    End Sub

    ''' <summary>
    ''' The text of a stored page, read by its type the way ScrapeWorker.RunScan reads files for the
    ''' index; other types are read as plain text.
    ''' </summary>
    Friend Function Run(ByVal fileName As String) As String
        Dim reader As ScrapeWorker = _main.AccountState
        Select Case Path.GetExtension(fileName.ToUpper())
            Case StringTable.GetString(-1894257672)
                Return reader.ReadWithConverter(fileName)
            Case StringTable.GetString(-1894257683)
                Return reader.RunExternalTool(fileName)
            Case StringTable.GetString(-1894257690)
                Return reader.DecodeText(fileName)
            Case Else
                Return File.ReadAllText(fileName)
        End Select
    End Function

End Class
