' Each time the panel is shown, it sends a request through HttpPostClient and then either shows a
' status line or loads a page in its web browser control. Only an UPDATED reply to the first
' request leads to a second PREMIUMCHECK request, and that reply decides which of two pages opens.
' SetMainForm must be called before the close button is used.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System, System.IO, System.Xml

Partial Public NotInheritable Class UpdateCheckPanel

    Public Sub New()

        InitializeComponent()

    End Sub

    Dim _mainForm As frmMain
    Public Sub SetMainForm(ByVal mainForm As frmMain)
        Me._mainForm = mainForm
    End Sub

    Private Sub UpdateCheckPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
        Catch ex As Exception
        End Try
    End Sub

    Dim Downloaded As Boolean = False

    ''' <summary>
    ''' This handler runs on hide as well as show, and the Visible test makes hiding a no-op.
    ''' </summary>
    Private Sub Added(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Me.lbl_Connecting.Text = "Loading slideCloud Premium Services..."
            Me.lbl_Connecting.Visible = True
            Downloaded = False
            AppSettings.ResourceText99 = PaintHelper.REF_WK_API
            Dim requestSent As Boolean = HttpPostClient.SubmitPostRequest(AppSettings.ResourceText99 & AppSettings.ResourceObject04, CSTInstants.URLCalls.GETUPDATECHECK, "")
            ' The branch follows the reply stored in LastResponse, not the Boolean returned by
            ' SubmitPostRequest.
            Select Case HttpPostClient.LastResponse
                Case CSTInstants.TextFlags.UPDATED
                    requestSent = HttpPostClient.SubmitPostRequest(AppSettings.ResourceText99 & AppSettings.ResourceObject06, "PREMIUMCHECK", AppSettings.ResourceObject14)
                    If HttpPostClient.LastResponse = CSTInstants.TextFlags.ISPREMIUM Then
                        Me.web_Update.Url = New Uri(AppSettings.ResourceText99 & AppSettings.ResourceText116)
                        Me.web_Update.Visible = True
                        Me.lbl_Connecting.Visible = False
                    Else
                        Me.web_Update.Url = New Uri(AppSettings.ResourceText99 & AppSettings.ResourceText117)
                        Me.web_Update.Visible = True
                        Me.lbl_Connecting.Visible = False
                    End If
                Case Else
                    ' Any reply other than UPDATED keeps the browser hidden and shows a date
                    ' decoded from ResourceText97.
                    Me.lbl_Connecting.Text = "slideCloud Premium Services last updated on " & FormStatePersistence.DecodeText(AppSettings.ResourceText97) & ""
            End Select

        End If
    End Sub

    Private Sub cmd_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Close.Click
        Try

            Me.Visible = False

            ' Clearing these means Enter and Escape on frmMain no longer trigger a button once the
            ' panel is hidden.
            _mainForm.CancelButton = Nothing
            _mainForm.AcceptButton = Nothing

            _mainForm.Browser.ya()

        Catch ex As Exception
        End Try
    End Sub

End Class
