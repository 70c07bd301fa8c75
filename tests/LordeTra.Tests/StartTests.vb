Imports System.Drawing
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
        ' The layout table joins its folder and file name itself, so its file lands beside the
        ' data folder: both sit in one temp folder that the test deletes.
        Dim root As String = Path.Combine(Path.GetTempPath(), "LordeTra.StartTests." & Guid.NewGuid().ToString("N"))
        Dim savedHome As String = Environment.GetEnvironmentVariable("HOME")
        Environment.SetEnvironmentVariable("HOME", root)
        Dim savedFolder As String = AppSettings.AppDataFolder
        AppSettings.AppDataFolder = Path.Combine(root, "data") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(AppSettings.AppDataFolder)
        Dim form As frmMain = Nothing
        Try
            form = LordeTra.My.MyProject.Forms.frmMain
            Application.DoEvents()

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
        Finally
            ' Dispose, not Close: frmMain's FormClosed runs End, which would end the test run.
            If form IsNot Nothing Then form.Dispose()
            AppSettings.AppDataFolder = savedFolder
            Environment.SetEnvironmentVariable("HOME", savedHome)
            Directory.Delete(root, True)
        End Try
    End Sub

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
