''' <summary>
''' Shows a progress overlay inside the main form while long work runs on the UI thread.
''' SetParentForm must come first, because every later step reads myParent. StartProgress clears the
''' cancel flag, positions and shows the overlay; RefreshOverlay and doProgress re-show and repaint
''' it. The cancel button sets the shared flag, which loaders read through loadTimeout, and hides
''' the overlay by moving it onto OptionsTab2.
''' </summary>
Friend NotInheritable Class ProgressOverlay

    ''' <summary>
    ''' The paint handler draws this text on each repaint, so a new value appears at the next Paint.
    ''' </summary>
    Friend _titleText As String = "Processing....... Please wait........ "
    Friend _progressCount As Integer = 0
    Friend _cancelRequested As Boolean = False

    Public Sub New()
        Me.InitializeComponent()

    End Sub

    Private Sub Ctl_DropShadow1_Paint(ByVal sender As Object, _
                                      ByVal e As System.Windows.Forms.PaintEventArgs) Handles Ctl_DropShadow1.Paint
        Try
            ColorPanel.FillBackground(e, _titleText, Me.Width, 14)
        Catch ex As Exception
        End Try
    End Sub

    Private myParent As LordeTra.frmMain

    Friend Overloads Sub SetParentForm(ByVal p_Parent As LordeTra.frmMain)
        ' Setting the WinForms Parent makes the overlay draw inside the main form.
        Me.myParent = p_Parent
        Me.Parent = Me.myParent
    End Sub

    Private Sub CenterMessage()
        Dim y As Integer
        Dim x As Integer
        Try
            ' Each offset is a third of a parent dimension; a 900x600 parent gives 300 and 200.
            ' The bounds are applied to StartupFormValue, not to this control.
            y = Me.myParent.Width / 3
            x = Me.myParent.Height / 3
            Me.myParent.StartupFormValue.SetBounds(y, x, _
                   Me.Size.Width, Me.Size.Height)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ShowMessage()
        Try
            ' With this as the form's CancelButton, pressing Escape on the main form clicks
            ' cmd_CancelIt.
            Me.myParent.CancelButton = Me.cmd_CancelIt.ControlToInterface()
            Me.myParent.Scheduler.Invalidate()

            Me.Parent = Me.myParent
            Me.pbar_Status.Invalidate()
            Me.pbar_Status.Update()
            ' DoEvents runs pending paint messages, so the overlay appears while the caller's work
            ' holds the UI thread.
            Application.DoEvents()
            Me.BringToFront()
            Me.Visible = True
            Me.Refresh()
            Me.Update()
            Application.DoEvents()

        Catch ex As Exception
        End Try
    End Sub

    Friend Overloads Sub StartProgress()
        Try
            ' Clearing the flag first stops a cancel from an earlier run from ending this one.
            Me._cancelRequested = False
            Me.CenterMessage()
            Me.ShowMessage()
            Me.Refresh()

        Catch ex As Exception
        End Try
    End Sub

    Friend Overloads Sub RefreshOverlay()
        Try
            Me.ShowMessage()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub HideMessage()
        Try
            ' BeginUpdate and EndUpdate pause Browser redraws while parent and focus change.
            Me.myParent.Browser.BeginUpdate()

            ' This moves the overlay off the main form; ShowMessage moves it back.
            Me.Parent = Me.myParent.OptionsTab2

            Me.Visible = False
            Me.myParent.IsChecked = True
            Me.myParent.LeftListView.Focus()
            Me.myParent.IsChecked = False
            Me.myParent.LeftListView.Select()
            Me.myParent.LeftListView.Invalidate()
            Me.myParent.LeftListView.Refresh()
            Me.myParent.Browser.EndUpdate()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmd_CancelIt_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles cmd_CancelIt.Click
        Try
            ' The flag is set before hiding, so a loader polling loadTimeout sees the cancel even
            ' if hiding throws.
            Me._cancelRequested = True
            Me.HideMessage()
        Catch ex As Exception
        End Try
    End Sub
#Region "Other Names"

    ' The result loader drives this overlay through these names; each is a control of the
    ' designer file or a field or step declared above.

    Friend Property numOfTimes() As Integer
        Get
            Return _progressCount
        End Get
        Set(ByVal value As Integer)
            _progressCount = value
        End Set
    End Property
    Friend Property thisShouldBe() As String
        Get
            Return _titleText
        End Get
        Set(ByVal value As String)
            _titleText = value
        End Set
    End Property
    Friend Property loadTimeout() As Boolean
        Get
            Return _cancelRequested
        End Get
        Set(ByVal value As Boolean)
            _cancelRequested = value
        End Set
    End Property
    Friend ReadOnly Property mySTSTProgressBar() As System.Windows.Forms.ProgressBar
        Get
            Return pbar_Status
        End Get
    End Property

    Friend ReadOnly Property myLBL() As Label
        Get
            Return lbl_Parent_Progress
        End Get
    End Property

    ''' <summary>
    ''' Each call re-shows the overlay and pumps messages.
    ''' </summary>
    Friend Sub doProgress()
        RefreshOverlay()
    End Sub

#End Region
End Class
