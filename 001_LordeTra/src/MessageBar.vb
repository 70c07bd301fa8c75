''' <summary>
''' Shows a message box drawn inside the main form as a child control, with up to three image
''' buttons, and returns the button the user pressed as an MsgBoxResult. AttachToHost must run
''' first, because every show reads host for placement, for the Enter and Esc buttons and for the
''' browser UI toggle. ShowMessage saves the layout and runs ShowMessageCore, which picks the
''' visible buttons and their images by MessageButtons and swaps the host's Accept and Cancel
''' buttons. ShowMessageCore then pumps messages until a click handler sets userChoice, after which
''' the layout is put back. ShowMessageNonBlocking shows the same box with no buttons and returns at
''' once, leaving the caller to hide it with SendToBack. buttonsType is the state the show methods
''' share with the click handlers, which read it to turn each button into a result.
''' </summary>
Friend NotInheritable Class MessageBar

#Region "members"
    ''' <summary>
    ''' The main form the box lives on; AttachToHost sets it, and every show method dereferences it,
    ''' so it must be attached before the first message.
    ''' </summary>
    Private host As LordeTra.frmMain
    Private messageText As String
    ''' <summary>
    ''' A value of -1 here or in topPosition makes PlaceOnHost ignore both given coordinates and
    ''' place the box at a third of the host's size.
    ''' </summary>
    Private leftPosition As Integer
    Private topPosition As Integer
    ''' <summary>
    ''' Set by a click handler and read by ShowMessageCore's wait loop, where -1 means no answer
    ''' yet.
    ''' </summary>
    Private userChoice As MsgBoxResult
    ''' <summary>
    ''' Button set of the current message; the click handlers read it, so the same button can yield
    ''' different results.
    ''' </summary>
    Private buttonsType As MessageButtons

    ''' <summary>
    ''' PlaceOnHost focuses this button; ShowMessageCore sets it in each case, while a non-blocking
    ''' message keeps whatever the last blocking one set.
    ''' </summary>
    Private defaultButton As HoverButtonControl
    Private isShowing As Boolean = False
    ''' <summary>
    ''' Holds the box's width in X and its height in Y, not a location; the fields below pair each
    ''' part's Location with its Size for RestoreLayout.
    ''' </summary>
    Private savedSize As System.Drawing.Point
    Private cmd3Location As System.Drawing.Point
    Private cmd3Size As System.Drawing.Point
    Private cmd2Location As System.Drawing.Point
    Private cmd2Size As System.Drawing.Point
    Private cmd1Location As System.Drawing.Point
    Private cmd1Size As System.Drawing.Point
    Private sepRightLocation As System.Drawing.Point
    Private sepRightSize As System.Drawing.Point
    Private sepLeftLocation As System.Drawing.Point
    Private sepLeftSize As System.Drawing.Point
    Private sepBottomLocation As System.Drawing.Point
    Private sepBottomSize As System.Drawing.Point
    Private spareLocation As System.Drawing.Point
    Private spareSize As System.Drawing.Point
    Private sepMiddleLocation As System.Drawing.Point
    Private sepMiddleSize As System.Drawing.Point
    Private sepTopLocation As System.Drawing.Point
    Private sepTopSize As System.Drawing.Point
    Private labelLocation As System.Drawing.Point
    Private labelSize As System.Drawing.Point


#End Region
#Region "Enums"

    ''' <summary>
    ''' The values 0 to 3 pick the case in ShowMessageCore and in the click handlers; the aliases
    ''' share those values, so OkCancel and Button_OK_Cancel both equal 1 and take the two-button
    ''' path.
    ''' </summary>
    Enum MessageButtons
        Ok_Cancel = 0
        Ok_only = 1
        Yes_No = 2
        Yes_no_cancel = 3
        ' Other spellings the callers use, joined by what each case shows: Ok_Cancel shows the one
        ' OK button, Ok_only shows OK and Cancel.
        OK = Ok_Cancel
        OkOnly = Ok_Cancel
        None = Ok_Cancel
        Normal = Ok_Cancel
        OkCancel = Ok_only
        Button_OK_Cancel = Ok_only
        YesNo = Yes_No
        YesNoCancel = Yes_no_cancel
    End Enum


#End Region

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Sets both the host reference and the WinForms parent, so the box is drawn inside the main
    ''' form.
    ''' </summary>
    Friend Sub AttachToHost(ByVal mainForm As LordeTra.frmMain)
        host = mainForm
        Me.Parent = host
    End Sub

    ''' <summary>The first of the three buttons (cmd1).</summary>
    Friend Function GetFirstButton() As HoverButtonControl
        Return cmd1
    End Function

    Private Sub Pan_Msg_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pan_Msg.Paint
        Try
            ' The message text, not the caption, is drawn here; any drawing error is swallowed so
            ' the paint handler never throws.
            ColorPanel.DrawCaption(e, messageText, Me.Width, 14)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PlaceOnHost()
        Try
            ' Example: a 900 by 600 host gives 900 / 3 = 300 and 600 / 3 = 200; / is floating
            ' division, so a 1000-wide host gives 333.33, rounded to 333 when stored in the
            ' Integer.
            If leftPosition = -1 Or topPosition = -1 Then
                Dim left, top As Integer
                left = host.Width / 3
                top = host.Height / 3
                Me.SetBounds(left, top, Me.Width, Me.Height)
            Else
                Me.SetBounds(leftPosition, topPosition, Me.Width, Me.Height)
            End If
            If defaultButton IsNot Nothing Then defaultButton.Focus()
            Me.Parent = host
            Me.BringToFront()
            Me.Invalidate()
            Me.Focus()
            ' Pumps pending messages once so the move, z-order and repaint show before the caller
            ' goes on.
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' If ShowMessageCore fails before returning, answer keeps its default of 0, which is no
    ''' MsgBoxResult member.
    ''' </summary>
    Friend Function ShowMessage(ByVal Message As String, ByVal Caption As String, ByVal Message_Type As MessageButtons, ByVal Left As Integer, ByVal Top As Integer) As MsgBoxResult
        Dim answer As MsgBoxResult
        Try
            isShowing = True
            SaveLayout()
            answer = ShowMessageCore(Message, Caption, Message_Type, Left, Top, True)
            RestoreLayout()
            isShowing = False
        Catch ex As Exception
        End Try
        Return answer
    End Function
    Friend Function ShowMessageCore(ByVal Message As String, ByVal Caption As String, ByVal Message_Type As MessageButtons, ByVal Left As Integer, ByVal Top As Integer, ByVal WriteToFile As Boolean) As MsgBoxResult
        Try
            ' The host's own Accept and Cancel buttons are kept here and put back once the user
            ' answers, so Enter and Esc on the main form work as before.
            Dim accept, cancel As Windows.Forms.Control

            accept = host.AcceptButton
            cancel = host.CancelButton
            Me.Focus()
            buttonsType = Message_Type
            leftPosition = Left
            topPosition = Top
            messageText = Message
            Me.Invalidate()
            lbl_msg.Text = Caption

            cmd1.Visible = False
            cmd2.Visible = False
            cmd3.Visible = False

            ' Each case points the host's AcceptButton and CancelButton at the shown buttons; with
            ' two or three buttons Esc presses cmd1, which the click handlers map to Cancel or No,
            ' and with one button both keys press it.
            Select Case Message_Type
                Case MessageButtons.Ok_Cancel

                    cmd1.BackGroundControl(ImageResources.GetBitmapResource107())
                    cmd1.Visible = True

                    host.AcceptButton = cmd1.cmd_UserControl
                    host.CancelButton = cmd1.cmd_UserControl
                    cmd1.BringToFront()
                    cmd1.Focus()
                    defaultButton = cmd1
                Case MessageButtons.Ok_only

                    cmd2.BackGroundControl(ImageResources.GetBitmapResource107())
                    cmd2.Visible = True

                    host.AcceptButton = cmd2.cmd_UserControl
                    cmd2.BringToFront()

                    cmd1.BackGroundControl(ImageResources.GetBitmapResource105())
                    cmd1.Visible = True
                    host.CancelButton = cmd1.cmd_UserControl
                    cmd2.Focus()
                    defaultButton = cmd2
                Case MessageButtons.Yes_No


                    cmd2.BackGroundControl(ImageResources.GetBitmapResource108())
                    cmd2.Visible = True
                    host.AcceptButton = cmd2.cmd_UserControl
                    cmd2.BringToFront()
                    cmd1.BackGroundControl(ImageResources.GetBitmapResource106())
                    cmd1.Visible = True
                    host.CancelButton = cmd1.cmd_UserControl
                    cmd2.Focus()
                    defaultButton = cmd2

                Case MessageButtons.Yes_no_cancel

                    cmd3.BackGroundControl(ImageResources.GetBitmapResource108())
                    cmd3.Visible = True
                    host.AcceptButton = cmd3.cmd_UserControl
                    cmd3.BringToFront()
                    cmd2.BackGroundControl(ImageResources.GetBitmapResource106())
                    cmd2.Visible = True
                    cmd1.BackGroundControl(ImageResources.GetBitmapResource105())
                    cmd1.Visible = True
                    host.CancelButton = cmd1.cmd_UserControl
                    cmd3.Focus()
                    defaultButton = cmd3

            End Select
            ' -1 is the "no answer yet" sentinel. Only a click handler that assigns userChoice
            ' ends the loop (or the box or its host being disposed unanswered). It is set before
            ' the box shows, so a click that the first DoEvents below already handles is not lost.
            userChoice = -1
            PlaceOnHost()
            Me.Visible = True
            ' Only a call with WriteToFile True disables the main UI, but EnableMainUi below runs
            ' on every return path that gets past the loop.
            If WriteToFile = True Then host.Browser.DisableMainUi()
            Application.DoEvents()
            ' Polls every 40 ms and pumps messages in between, so clicks reach the handlers; if
            ' the box or the host is disposed first, the loop ends with userChoice still -1, and
            ' that value is returned.
            While userChoice = -1 AndAlso Not Me.IsDisposed AndAlso Not host.IsDisposed
                Application.DoEvents()
                System.Threading.Thread.Sleep(40)
            End While

            ' This calls the shadowing SendToBack below, which also hides the box.
            Me.SendToBack()
            host.CancelButton = cancel
            host.AcceptButton = accept
            host.Browser.EnableMainUi()
            ' If any step above throws, the catch swallows it and the function falls through to
            ' return the default 0.
            Return userChoice

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Fills in the text as ShowMessageCore does, but hides all three buttons, leaves the host's
    ''' Accept and Cancel buttons untouched and does not wait; the box stays up until a caller runs
    ''' SendToBack.
    ''' </summary>
    Friend Sub ShowMessageNonBlocking(ByVal Message As String, ByVal Caption As String, ByVal Message_Type As MessageButtons, ByVal Left As Integer, ByVal Top As Integer)
        Try
            Me.Focus()
            buttonsType = Message_Type
            leftPosition = Left
            topPosition = Top
            messageText = Message


            lbl_msg.Text = Caption
            cmd1.Visible = False
            cmd2.Visible = False
            cmd3.Visible = False
            PlaceOnHost()
            Me.Visible = True
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Callers end a non-blocking message this way, so the box is hidden too.
    ''' </summary>
    Friend Shadows Sub SendToBack()
        ' Because this Shadows rather than Overrides, only calls through a MessageBar reference
        ' hide the box; a call through a Control reference changes only the z-order.
        MyBase.SendToBack()
        Me.Visible = False
    End Sub

#Region "Commands"


    Private Sub cmd1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd1.Click
        Try
            ' Setting userChoice is what ends ShowMessageCore's wait loop; hiding the box follows
            ' so it disappears even before that loop reaches SendToBack.
            Select Case buttonsType
                Case MessageButtons.Ok_Cancel
                    userChoice = MsgBoxResult.Ok
                Case MessageButtons.Ok_only
                    userChoice = MsgBoxResult.Cancel
                Case MessageButtons.Yes_No

                    userChoice = MsgBoxResult.No
                Case MessageButtons.Yes_no_cancel
                    userChoice = MsgBoxResult.Cancel
            End Select
            Me.Visible = False
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmd2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd2.Click
        Try

            ' There is no Ok_Cancel case because that set never shows cmd2.
            Select Case buttonsType
                Case MessageButtons.Ok_only
                    userChoice = MsgBoxResult.Ok
                Case MessageButtons.Yes_No
                    userChoice = MsgBoxResult.Yes
                Case MessageButtons.Yes_no_cancel
                    userChoice = MsgBoxResult.No
            End Select
            Me.Visible = False
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmd3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd3.Click
        Try
            ' Only the Yes_no_cancel set shows cmd3, so in practice this button gives Yes in the
            ' three-button set.
            Select Case buttonsType
                Case MessageButtons.Ok_Cancel
                    userChoice = MsgBoxResult.Yes
                Case MessageButtons.Yes_no_cancel
                    userChoice = MsgBoxResult.Yes
            End Select
            Me.Visible = False
        Catch ex As Exception
        End Try
    End Sub

#End Region
#Region "Position"

    ''' <summary>
    ''' Records the box's size and the bounds of its parts, so RestoreLayout can put them back after
    ''' a message has moved or resized them.
    ''' </summary>
    Private Sub SaveLayout()
        Try
            savedSize = New System.Drawing.Point(Me.Width, Me.Height)
            labelSize = lbl_msg.Size
            labelLocation = lbl_msg.Location
            sepTopSize = ctl_Sep_Top_Top.Size
            sepTopLocation = ctl_Sep_Top_Top.Location
            sepMiddleSize = ctl__Sep_Middle.Size
            sepMiddleLocation = ctl__Sep_Middle.Location
            sepBottomSize = ctl_sep_Bottom.Size
            sepBottomLocation = ctl_sep_Bottom.Location
            sepLeftSize = Ctl__Sep_Left.Size
            sepLeftLocation = Ctl__Sep_Left.Location
            sepRightSize = ctl_Sep_right.Size
            sepRightLocation = ctl_Sep_right.Location
            cmd1Size = cmd1.Size
            cmd1Location = cmd1.Location
            cmd2Size = cmd2.Size
            cmd2Location = cmd2.Location
            cmd3Size = cmd3.Size
            cmd3Location = cmd3.Location
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RestoreLayout()
        Try

            ' Only ShowMessage calls this, always after SaveLayout in the same call, so these are
            ' the bounds from just before this message was shown.
            Me.Width = savedSize.X
            Me.Height = savedSize.Y
            lbl_msg.Size = labelSize
            lbl_msg.Location = labelLocation

            ctl_Sep_Top_Top.Size = sepTopSize
            ctl_Sep_Top_Top.Location = sepTopLocation
            ctl__Sep_Middle.Size = sepMiddleSize
            ctl__Sep_Middle.Location = sepMiddleLocation

            ctl_sep_Bottom.Size = sepBottomSize
            ctl_sep_Bottom.Location = sepBottomLocation
            Ctl__Sep_Left.Size = sepLeftSize
            Ctl__Sep_Left.Location = sepLeftLocation
            ctl_Sep_right.Location = sepRightLocation
            ctl_Sep_right.Size = sepRightSize

            cmd1.Location = cmd1Location
            cmd1.Size = cmd1Size

            cmd2.Location = cmd2Location
            cmd2.Size = cmd2Size


            cmd3.Location = cmd3Location
            cmd3.Size = cmd3Size
        Catch ex As Exception
        End Try
    End Sub

#End Region

    Private Sub ctl_Sep_right_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctl_Sep_right.Load
    End Sub

    Private Sub MessageBar_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
End Class
