''' <summary>
''' Shows a progress panel near the lower-right corner of the main form and lets the user pause,
''' resume or cancel a scan. Initialize must bind the form first. ShowSRCH then resets the state,
''' shows and positions the panel, and sends the form's cancel key to the pause button. The click
''' handlers record the user's choice in _scanState. The region below exposes the same controls
''' under other names.
''' </summary>
Friend NotInheritable Class ScanProgressPanel
    Inherits System.Windows.Forms.UserControl

    Dim moParentForm As LordeTra.frmMain
    Friend _statusText As String = String.Empty

    'Flag to check when we hit either of the pause/resume/cancel buttons
    Friend _scanState As Byte = 0

    ''' <summary>
    ''' Must run before ShowSRCH, because the positioning and focus steps both read moParentForm.
    ''' </summary>
    Friend Sub Initialize(ByVal toWhatParentForm As LordeTra.frmMain)
        moParentForm = toWhatParentForm
        Me.Parent = moParentForm
    End Sub

    Private Sub FindParentPosition()

        Dim liX As Integer = 0
        Dim liY As Integer = 0
        Try
            ' For an 800x600 form, a 300x120 panel and a 22-pixel status bar, x = 800-300-20 = 480
            ' and y = 600-120-50-22 = 408. Any exception, such as an unset parent form, is
            ' swallowed and the panel keeps its old bounds.
            liX = CInt(moParentForm.Width - Me.Width - 20)
            liY = CInt(moParentForm.Height - Me.Height - 50 - moParentForm.StatusBar.Height)
            Me.SetBounds(liX, liY, Me.Size.Width, Me.Size.Height)
            Me.Invalidate()
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub ShowSRCH()

        Try

            ' Values written in this class are 0 for running (show, resume), 1 for cancel and 2
            ' for pause. Each write is volatile, so a read on another thread gets the latest
            ' value.
            Threading.Thread.VolatileWrite(_scanState, 0)

            cmd_Resume.Visible = False
            cmd_Pause.Visible = True
            lbl_SearchAvail.SendToBack()

            Me.BringToFront()
            Me.Visible = True
            Me.Refresh()
            Me.Update()
            ' Pumps pending messages so the panel paints before it is moved.
            Application.DoEvents()

            _statusText = "Please select one of the options below to continue working "
            lbl_ScanStep.Text = "Currently searching ..."
            lbl_Found.SendToBack()
            lbl_Parent_Progress.Visible = False

            FindParentPosition()
            Focus_Parent()

            Me.Parent = moParentForm

            Me.Refresh()

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Focus_Parent()
        Try
            Me.Invalidate()
            pbar_Status.Invalidate()
            pbar_Status.Update()
            Application.DoEvents()
            ' Pressing Escape on the form now clicks the pause button's inner image button.
            moParentForm.CancelButton = cmd_Pause.ctl_ImageButton1
            cmd_Pause.ctl_ImageButton1.Focus()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmd_Pause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Pause.Click
        Try
            Threading.Thread.VolatileWrite(_scanState, 2)
            cmd_Resume.Visible = True
            ' Only the buttons swap, so resume becomes the visible choice.
            cmd_Pause.Visible = False
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmd_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Cancel.Click
        Try
            ' The buttons stay as they are; only the recorded state changes.
            Threading.Thread.VolatileWrite(_scanState, 1)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmd_Resume_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Resume.Click
        Try
            Threading.Thread.VolatileWrite(_scanState, 0)
            cmd_Resume.Visible = False
            cmd_Pause.Visible = True
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ParentProgress_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_Parent_Progress.Click


    End Sub


    Private Sub cntrl_Parent_Progress_HasFocus(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_Cancel.Load
    End Sub


#Region "Other Names"

    ' The scanner and the indexer drive this panel through these names; each is a control of
    ' the designer file or a step declared above.

    Friend ReadOnly Property pbProgress() As System.Windows.Forms.ProgressBar
        Get
            Return pbar_Status
        End Get
    End Property

    Friend ReadOnly Property lblProgress() As Label
        Get
            Return lbl_Parent_Progress
        End Get
    End Property

    Friend ReadOnly Property lblStatus() As Label
        Get
            Return lbl_Curr_Dir
        End Get
    End Property

    Friend ReadOnly Property lblTitle() As Label
        Get
            Return lbl_ScanStep
        End Get
    End Property

    Friend ReadOnly Property pnlResults() As Label
        Get
            Return lbl_SearchAvail
        End Get
    End Property

    ''' <summary>
    ''' These return the same controls as the properties above, except CountLabel, which alone
    ''' exposes lbl_Found.
    ''' </summary>
    Friend Function FolderProgress() As System.Windows.Forms.ProgressBar
        Return pbar_Status
    End Function

    Friend Function ProgressLabel() As Label
        Return lbl_Parent_Progress
    End Function

    Friend Function CountLabel() As Label
        Return lbl_Found
    End Function

    Friend Function PathLabel() As Label
        Return lbl_Curr_Dir
    End Function

    Friend Function TitleLabel() As Label
        Return lbl_ScanStep
    End Function

    ''' <summary>
    ''' Re-runs the whole show sequence, so the state returns to 0 and any pause is cleared.
    ''' </summary>
    Friend Sub ResetDisplay()
        ShowSRCH()
    End Sub

#End Region
End Class
