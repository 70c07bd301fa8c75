''' <summary>
''' Asks how to handle a file-name conflict: overwrite, add a suffix, or skip. AttachToMain must
''' come first, because PositionPrompt and ShowAndWait both work through MainFrm. ShowAndWait shows
''' the form and has PositionPrompt place the main form's Logger and hand it MainFrm and Context. It
''' then pumps messages until a button handler moves Result off None. Finally it hides the form,
''' restores the main form's accept and cancel buttons and returns the choice.
''' </summary>
Friend Class FileConflictDialog


    Friend UseAlternateText As Boolean = False

    Dim MainFrm As LordeTra.frmMain

    Friend Context As ActionQueue


    Friend Enum ConflictChoice
        None = 0
        Overwrite = 1
        Suffix = 2
        ''' <summary>
        ''' Rename is an alias with the same value as Suffix, so either name reports and compares as
        ''' Suffix.
        ''' </summary>
        Rename = Suffix
        Skip = 3
    End Enum

    ''' <summary>
    ''' None means no choice yet. The wait loop ends only once a click handler stores another value.
    ''' </summary>
    Friend Result As ConflictChoice

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Friend Sub AttachToMain(ByVal frm As LordeTra.frmMain)
        MainFrm = frm
        Me.Parent = MainFrm
    End Sub


    Private Sub DropShadow_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DropShadow.Paint
        Try
            If UseAlternateText = False Then
                ' The header text is chosen by UseAlternateText. Paint errors are swallowed so
                ' drawing never throws.
                ColorPanel.DrawShadow(e, AppSettings.ResourceText41, Width, 14)
            Else
                ColorPanel.DrawShadow(e, AppSettings.ResourceText42, Width, 14)
            End If
        Catch ex As Exception
        End Try
    End Sub


    Friend Sub PositionPrompt()
        Try

            ' As the form's accept button, this button is clicked when Enter is pressed on the
            ' main form.
            MainFrm.AcceptButton = MainFrm.Logger.SkipButton.btn_1
            Result = ConflictChoice.None


            Dim _left As Integer, _top As Integer
            ' Example: a main form 900 wide, an X offset of 30 and a Logger 250 wide give 300 + 30
            ' - 100 = 230, and CInt rounds any fraction.
            _left = CInt((MainFrm.Width / 3) + MainFrm.Scheduler.ctl__TextBoxButton1.Location.X - MainFrm.Logger.Width / 2.5)

            _top = CInt((MainFrm.Height / 3) + MainFrm.Scheduler.btn_Down.Location.Y - MainFrm.Logger.Height)

            MainFrm.Logger.SetBounds(_left, _top, MainFrm.Logger.Size.Width, MainFrm.Logger.Size.Height)

            MainFrm.Logger.MainFrm = MainFrm
            MainFrm.Logger.Context = Context

            MainFrm.Logger.BringToFront()
            MainFrm.Logger.Visible = True
            MainFrm.Cursor = Cursors.Arrow

        Catch ex As Exception
        End Try
    End Sub


    Friend Function ShowAndWait() As ConflictChoice
        ' If anything throws, the function ends without a Return and so yields 0, which is
        ' ConflictChoice.None.
        Try


            Show()


            PositionPrompt()


            Dim AcceptButton As Control = MainFrm.AcceptButton
            Dim CancelButton As Control = MainFrm.CancelButton
            Result = ConflictChoice.None

            ' DoEvents lets the button clicks be processed during the wait, and the 40 ms sleep
            ' keeps the loop from spinning the CPU.
            Do While Result = ConflictChoice.None
                Application.DoEvents()
                Threading.Thread.Sleep(40)
            Loop


            Visible = False


            MainFrm.AcceptButton = AcceptButton
            MainFrm.CancelButton = CancelButton

            Return Result

        Catch ex As Exception
        End Try
    End Function

    Friend Sub OnSkipClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SkipButton.Click
        Try
            Result = ConflictChoice.Skip
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SuffixButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SuffixButton.Click
        Try
            Result = ConflictChoice.Suffix
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OverwriteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverwriteButton.Click
        Try
            Result = ConflictChoice.Overwrite
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SkipButton_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SkipButton.Load

    End Sub
#Region "Other Names"

    ' The download code reaches the dialog's controls through these accessors.

    Friend Function GetAlwaysCheckBox() As CheckBox
        Return AlwaysCheckBox
    End Function

    Friend Function GetBottomSeparator() As DividerLine
        Return BottomSeparator
    End Function

    Friend Function GetFileNameTextBox() As Label
        Return FilenameLabel
    End Function

    Friend Function GetOverwriteSelectLabel() As Label
        Return OverwriteSelectLabel
    End Function

    Friend Function GetOverwriteButton() As HoverButtonControl
        Return OverwriteButton
    End Function

    Friend Function GetSuffixButton() As HoverButtonControl
        Return SuffixButton
    End Function

    Friend Function GetSkipButton() As HoverButtonControl
        Return SkipButton
    End Function

#End Region
End Class
