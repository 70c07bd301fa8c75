Imports System.Drawing
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports LordeTra

''' <summary>
''' The start of the program: frmMain as My.Application creates it (its default instance), shown
''' under Xvfb, with the data folder in a temp folder; then the save that closing runs and the
''' read-back of the window's place and size on the next start.
''' </summary>
<Collection("MainWindow")>
Public Class StartTests

    <Fact>
    Public Sub MainWindowStartsWithItsPanelsAndItsClosingStateComesBack()
        Using program As New TestProgram()
            Dim form As frmMain = program.Form

            ' frmMain.New ran to its end, and every panel that keeps a main form got this one.
            Assert.True(form.GetRefreshTimer.Enabled)
            Assert.True(form.Visible)
            Assert.Empty(PanelsWithoutTheirForm(form))

            ' Closing saves the state (HandleFormClosing hands on to ResetProjectState); the next
            ' start reads the window's place and size back.
            form.WindowState = FormWindowState.Normal
            form.Bounds = New Rectangle(120, 90, 900, 660)
            Application.DoEvents()
            form.Session2.ResetProjectState()
            form.Bounds = New Rectangle(10, 20, 700, 650)
            form.FindState.LoadWindowBounds(form)
            Assert.Equal(New Rectangle(120, 90, 900, 660), form.Bounds)
        End Using
    End Sub

    ''' <summary>
    ''' The program as its start command runs it (its own process, HOME in a temp folder): the
    ''' window manager's close (WM_DELETE_WINDOW) saves the layout and ends the process.
    ''' </summary>
    <Fact>
    Public Sub ClosingTheProgramSavesItsLayoutAndEndsIt()
        Dim root As String = Path.Combine(Path.GetTempPath(), "LordeTra.StartTests." & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        Assert.NotEqual(IntPtr.Zero, display)
        Dim before As List(Of IntPtr) = ProgramWindows(display)
        Dim start As New ProcessStartInfo("mono", """" & GetType(frmMain).Assembly.Location & """")
        start.UseShellExecute = False
        start.EnvironmentVariables("HOME") = root
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim program As Process = Process.Start(start)
        Try
            Dim window As IntPtr = IntPtr.Zero
            Dim deadline As DateTime = Now.AddSeconds(60)
            While window = IntPtr.Zero AndAlso Now < deadline AndAlso Not program.HasExited
                Threading.Thread.Sleep(500)
                window = ProgramWindows(display).Except(before).FirstOrDefault()
            End While
            Assert.NotEqual(IntPtr.Zero, window)
            ' frmMain shows itself near the end of its constructor; the close waits for the rest.
            Threading.Thread.Sleep(3000)
            Dim closeEvent(23) As Long
            closeEvent(0) = 33 ' ClientMessage
            closeEvent(4) = window.ToInt64()
            closeEvent(5) = XInternAtom(display, "WM_PROTOCOLS", False).ToInt64()
            closeEvent(6) = 32
            closeEvent(7) = XInternAtom(display, "WM_DELETE_WINDOW", False).ToInt64()
            XSendEvent(display, window, False, IntPtr.Zero, closeEvent)
            XFlush(display)
            Assert.True(program.WaitForExit(60000))
            Dim layout As New LayoutSchema()
            layout.FileInfo.AssignPath(Path.Combine(root, ".config", "LordeTra", "SpecifiesParameters.vdb"))
            Assert.True(layout.FileInfo.FileExists())
        Finally
            If Not program.HasExited Then program.Kill()
            XCloseDisplay(display)
            Directory.Delete(root, True)
        End Try
    End Sub

    ''' <summary>The top-level windows named as the program names its main window.</summary>
    Private Shared Function ProgramWindows(ByVal display As IntPtr) As List(Of IntPtr)
        Dim found As New List(Of IntPtr)
        Dim rootWindow, parent, children As IntPtr
        Dim count As Integer
        XQueryTree(display, XDefaultRootWindow(display), rootWindow, parent, children, count)
        For i As Integer = 0 To count - 1
            Dim window As IntPtr = Runtime.InteropServices.Marshal.ReadIntPtr(children, i * IntPtr.Size)
            Dim name As IntPtr
            If XFetchName(display, window, name) <> 0 AndAlso name <> IntPtr.Zero Then
                If Runtime.InteropServices.Marshal.PtrToStringAnsi(name) = AppSettings.ConfigFileName Then found.Add(window)
                XFree(name)
            End If
        Next
        If children <> IntPtr.Zero Then XFree(children)
        Return found
    End Function

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef name As IntPtr) As Integer
    Private Declare Function XFree Lib "libX11.so.6" (ByVal data As IntPtr) As Integer
    Private Declare Function XInternAtom Lib "libX11.so.6" (ByVal display As IntPtr, ByVal name As String, ByVal onlyIfExists As Boolean) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal propagate As Boolean, ByVal mask As IntPtr, ByVal xEvent As Long()) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal display As IntPtr) As Integer

    ''' <summary>
    ''' The names of frmMain's controls whose own frmMain field is still empty. The about box, the
    ''' find box and the folder-scan options are handed the form when they are opened (SetOwnerForm,
    ''' Show, BeginScan), so they are left out.
    ''' </summary>
    Private Shared Function PanelsWithoutTheirForm(ByVal form As frmMain) As List(Of String)
        Dim missing As New List(Of String)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        For Each field As FieldInfo In GetType(frmMain).GetFields(flags)
            Dim panel As Control = TryCast(field.GetValue(form), Control)
            If panel Is Nothing OrElse panel.GetType().Assembly IsNot GetType(frmMain).Assembly OrElse TypeOf panel Is Form Then Continue For
            If TypeOf panel Is AboutBox OrElse TypeOf panel Is FindPanel2 OrElse TypeOf panel Is ScanOptionsPanel Then Continue For
            Dim panelType As Type = panel.GetType()
            While panelType IsNot Nothing AndAlso panelType.Assembly Is GetType(frmMain).Assembly
                For Each hostField As FieldInfo In panelType.GetFields(flags Or BindingFlags.DeclaredOnly)
                    If hostField.FieldType Is GetType(frmMain) AndAlso hostField.GetValue(panel) Is Nothing Then
                        missing.Add(field.Name & "." & hostField.Name)
                    End If
                Next
                panelType = panelType.BaseType
            End While
        Next
        Return missing
    End Function

End Class

<CollectionDefinition("MainWindow", DisableParallelization:=True)>
Public Class MainWindowCollection
End Class
