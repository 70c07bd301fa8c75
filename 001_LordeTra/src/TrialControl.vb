''' <summary>
''' A trial-notice control that passes its button clicks to the main form set through SetMainForm,
''' which must be called before any click because every handler uses that reference. Closing records
''' the click and may ask the main form to close. Activating hides the control and opens
''' registration. A finished page load attaches a document click handler and marks the page loaded.
''' </summary>
Public NotInheritable Class TrialControl

    Private frm As LordeTra.frmMain

    ''' <summary>
    ''' Byte flags hold 0 or 1 and are written with VolatileWrite.
    ''' </summary>
    Friend ClickCount As Byte = 0
    Friend DocumentLoaded As Byte = 0
    Private boolInit As Boolean = False
    ''' <summary>
    ''' When True, a close click is still recorded but the main form is not asked to close.
    ''' </summary>
    Friend SkipRefresh As Boolean = False

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Public Sub SetMainForm(ByVal Parent As LordeTra.frmMain)
        Me.frm = Parent
    End Sub

    Private Sub TrialControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmd_Act_Buy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Act_Buy.Click
        Try
            Me.frm.Browser.xn()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmd_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_close.Click
        Try
            ' The click is recorded before the SkipRefresh check, so it counts even when closing
            ' is skipped.
            System.Threading.Thread.VolatileWrite(ClickCount, 1)
            If SkipRefresh = False Then Me.frm.OnCloseRequested(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub web_Trial_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles web_Trial.DocumentCompleted
        Try
            Dim _Doc As System.Windows.Forms.HtmlDocument = web_Trial.Document
            ' If the document cannot be read or hooked, the exception skips the flag, so
            ' DocumentLoaded stays 0.
            AddHandler _Doc.Click, AddressOf HandleDocumentClick
            System.Threading.Thread.VolatileWrite(DocumentLoaded, 1)
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    Public Sub HandleDocumentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.HtmlElementEventArgs)

        Try

        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    Private Sub lbl_Trial_Message_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Trial_Message.Click

    End Sub

    Private Sub cmd_Activate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Activate.Click
        ' Unlike the other handlers, this one has no Try block, so any exception here reaches the
        ' caller.
        Me.Visible = False
        Me.frm.ShowRegistrationDialog(Nothing, Nothing)
    End Sub

End Class
