Imports System.Windows.Forms
Imports LordeTra

''' <summary>
''' The program's main window as My.Application starts it (frmMain's default instance), with HOME
''' and the data folder in a temp folder of its own; Restart saves what closing saves and starts
''' the window again, Dispose ends it and deletes the folder. The background alert check that the
''' start begins is asked to stop at once, as closing asks it, unless the test is about that check:
''' its thread pumps messages and waits on the window's own work.
''' </summary>
Public NotInheritable Class TestProgram
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "LordeTra.Tests." & Guid.NewGuid().ToString("N"))
    Public Form As frmMain
    Private ReadOnly savedHome As String = Environment.GetEnvironmentVariable("HOME")
    Private ReadOnly savedFolder As String = AppSettings.AppDataFolder
    Private ReadOnly alertCheck As Boolean

    Public Sub New(Optional ByVal alertCheck As Boolean = False)
        Me.alertCheck = alertCheck
        ' The layout table joins its folder and file name itself, so its file lands beside the
        ' data folder: both sit in Root.
        Environment.SetEnvironmentVariable("HOME", Root)
        AppSettings.AppDataFolder = Path.Combine(Root, "data") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(AppSettings.AppDataFolder)
        Start()
    End Sub

    Private Sub Start()
        Form = LordeTra.My.MyProject.Forms.frmMain
        If Not alertCheck Then Threading.Thread.VolatileWrite(Form.PaddingRight, 1)
        Application.DoEvents()
    End Sub

    ''' <summary>Saves the state as closing does (HandleFormClosing hands on to ResetProjectState) and starts again.</summary>
    Public Function Restart() As frmMain
        Form.Session2.ResetProjectState()
        Form.Dispose()
        Start()
        Return Form
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose, not Close: frmMain's FormClosed runs End, which would end the test run. The
        ' background alert check is asked to stop as closing asks it (PaddingRight).
        If Form IsNot Nothing Then Threading.Thread.VolatileWrite(Form.PaddingRight, 1)
        If Form IsNot Nothing Then Form.Dispose()
        AppSettings.AppDataFolder = savedFolder
        Environment.SetEnvironmentVariable("HOME", savedHome)
        Directory.Delete(Root, True)
    End Sub

End Class
