' Edits one e-mail account (address, POP server, password, port, SSL flag) kept as fields 0 to 4
' of the main form's Session2.EmailAccounts table, with field 5 holding a numeric ID. SetMainForm
' has to run before anything else, because every other routine goes through mf_MainForm.
' LoadSettings and ClearFields fill the boxes and show the panel. The test button connects with a
' Pop3Client and reports the result through Archive.ShowMessageCore. Saving finds the row by
' address or adds one, writes the fields, then saves and refreshes the session. The shared flag
' mb_IgnoreEvents lets an unanswered test skip the next save prompt.
Option Strict On

Imports System.Windows.Forms

Partial Public NotInheritable Class EmailOptionsControl
  Inherits System.Windows.Forms.UserControl

#Region "Variables"
  ''' <summary>
  ''' Stays Nothing until SetMainForm is called, so an earlier call to LoadSettings or ClearFields
  ''' fails and its error is swallowed, leaving the panel unshown.
  ''' </summary>
  Private mf_MainForm As LordeTra.frmMain
  ''' <summary>
  ''' Heading drawn by SetControlLook; HintText reads and replaces it.
  ''' </summary>
  Friend _headerText As String = "Email Options"
  Private mb_AddingNew As Boolean = False
  ''' <summary>
  ''' Starts False, so the first save always asks for confirmation.
  ''' </summary>
  Private mb_IgnoreEvents As Boolean = False
#End Region

  Public Sub New()
    InitializeComponent()
  End Sub

  Public Sub SetMainForm(ByVal f_MainForm As LordeTra.frmMain)
    mf_MainForm = f_MainForm
  End Sub

  Friend Sub LoadSettings()
    Try
      ' Reads whichever EmailAccounts row is currently selected, so the caller must select the
      ' account first.
      txt_eMail.Text = mf_MainForm.Session2.EmailAccounts.GetField(0)
      txt_PopServer.Text = mf_MainForm.Session2.EmailAccounts.GetField(1)
      txt_Password.Text = mf_MainForm.Session2.EmailAccounts.GetField(2)
      txt_Port.Text = mf_MainForm.Session2.EmailAccounts.GetField(3)
      ' Only the exact text "False" clears the box; any other value, including an empty field or
      ' "false", checks it.
      chk_SSL.Checked = CType(IIf(mf_MainForm.Session2.EmailAccounts.GetField(4) = "False", False, True), Boolean)
      Me.BringToFront()
      Me.Visible = True
    Catch ef_Error As Exception
    End Try
  End Sub
  Private Sub SetControlLook(ByVal o_Sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pan_EmailOpt.Paint
    Try
      ' Runs on every repaint of Pan_EmailOpt, so a new HintText shows the next time the panel
      ' paints.
      ColorPanel.DrawHeading(e, _headerText, Me.Width, 12)
    Catch ef_Error As Exception

    End Try
  End Sub
  Private Sub SvrChng(ByVal o_Sender As System.Object, ByVal e As System.EventArgs) Handles txt_PopServer.Leave
    Try
      ' Leaving a field only clears the flag, so the next save prompts again.
      mb_IgnoreEvents = False
    Catch ex As Exception
    End Try
  End Sub
  Private Sub EMailChng(ByVal o_Sender As System.Object, ByVal e As System.EventArgs) Handles txt_eMail.Leave
    Try
      mb_IgnoreEvents = False
    Catch ex As Exception
    End Try
  End Sub
  Private Sub PwChng(ByVal o_Sender As System.Object, ByVal e As System.EventArgs) Handles txt_Password.Leave
    Try
      mb_IgnoreEvents = False
    Catch ex As Exception
    End Try
  End Sub
  Private Sub PortChng(ByVal o_Sender As System.Object, ByVal e As System.EventArgs) Handles txt_Port.Leave
    Try
      ' Empty or non-numeric text such as "abc" becomes 25 when focus leaves; text IsNumeric
      ' accepts, such as "25.5", stays as typed.
      If Not IsNumeric(txt_Port.Text) Then
        txt_Port.Text = "25"
      End If
      mb_IgnoreEvents = False
    Catch ex As Exception
    End Try
  End Sub
  Private Sub SSLChng(ByVal o_Sender As System.Object, ByVal e As System.EventArgs) Handles chk_SSL.Click
    Try
      ' The port becomes 465 when SSL is turned on and 25 when it is turned off.
      If chk_SSL.Checked Then
        ' Overwrites any port the user typed, e.g. a custom 995 becomes 465.
        txt_Port.Text = "465"
      Else
        txt_Port.Text = "25"
      End If
      mb_IgnoreEvents = False
    Catch ex As Exception
    End Try
  End Sub
  Private Sub TestClicky(ByVal o_Sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Test.Click
    ' Each path below sets the cursor back to Arrow, whether it reports, fails or gets no answer.
    mf_MainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
    Dim b_WorkFinished As Boolean = False
    Dim l_TimeOutTicker As Integer = 0
    Dim c_Emailer As Pop3Client
    Dim i_SMTPResponse As Integer
    Try
      ' CInt throws on an empty or out-of-range port. The outer Catch then reports "Verify
      ' parameters", and the inner Finally never runs because no client exists.
      c_Emailer = New Pop3Client(txt_PopServer.Text, CInt(txt_Port.Text), chk_SSL.Checked, txt_eMail.Text, txt_Password.Text)
      Try
        ' Lets pending UI work, such as the wait cursor, run before Connect blocks.
        Application.DoEvents()
        c_Emailer.AutoReconnect = True
        c_Emailer.Connect()
        c_Emailer.GetMailboxStatus(l_TimeOutTicker, i_SMTPResponse)
        ' The outcome is reported here only if l_TimeOutTicker is still 0 after the status call.
        ' Otherwise Finally reports no answer and shows its value as seconds.
        If l_TimeOutTicker = 0 Then
          mf_MainForm.Cursor = System.Windows.Forms.Cursors.Arrow
          If Not c_Emailer.HasError Then
            mf_MainForm.Archive.ShowMessageCore("Test email was sent successfully to you.", c_Emailer.LastError, MessageBar.MessageButtons.OK, -1, -1, True)
          Else
            mf_MainForm.Archive.ShowMessageCore("Test email has failed", "Try again", MessageBar.MessageButtons.OK, -1, -1, True)
          End If
          b_WorkFinished = True
        End If
      Catch exSMTP As Exception
        mf_MainForm.Cursor = System.Windows.Forms.Cursors.Arrow
        mf_MainForm.Archive.ShowMessageCore("Test email has failed", "Verify parameters", MessageBar.MessageButtons.OK, -1, -1, True)
        b_WorkFinished = True
      Finally
        ' An error from Disconnect is ignored, so the rest of this block still runs.
        Try
          c_Emailer.Disconnect()
        Catch exDisc As Exception
        End Try
        c_Emailer = Nothing
        ' Still False only when no exception occurred and the ticker was nonzero.
        If Not b_WorkFinished Then
          mf_MainForm.Cursor = System.Windows.Forms.Cursors.Arrow
          ' After an unanswered test, the next save skips its confirmation prompt.
          mb_IgnoreEvents = True
          mf_MainForm.Archive.ShowMessageCore("Test Answer not received.", l_TimeOutTicker.ToString & " seconds", MessageBar.MessageButtons.OK, -1, -1, True)
        End If
      End Try
    Catch ex As Exception
      mf_MainForm.Cursor = System.Windows.Forms.Cursors.Arrow
      mf_MainForm.Archive.ShowMessageCore("Test email has failed", "Verify parameters", MessageBar.MessageButtons.OK, -1, -1, True)
    End Try
  End Sub
  ''' <summary>
  ''' Resets the form for a new account; port 25 with SSL off matches what SSLChng sets when SSL is
  ''' unchecked.
  ''' </summary>
  Friend Sub ClearFields()
    Try
      mb_AddingNew = True
      txt_PopServer.Text = String.Empty
      txt_eMail.Text = String.Empty
      txt_Password.Text = String.Empty
      txt_Port.Text = "25"
      chk_SSL.Checked = False
      Me.BringToFront()
      Me.Visible = True
    Catch ef_Error As Exception
    End Try
  End Sub
  Private Sub btn_SaveIt_Click(ByVal e As Object, ByVal m As System.EventArgs) Handles cmd_SaveIt.Click
    Dim b_SaveFailed As Boolean = False
    Try
      Dim b_FoundMatch As Boolean
      Dim i_Row As Integer
      Dim i_MaxID As Integer
      Dim i_Index As Integer
      Try
        ' Only a Yes answer saves; No and Cancel both stop the save. The prompt is skipped while
        ' mb_IgnoreEvents is True, which a test with no answer sets and leaving any field clears.
        If Not mb_IgnoreEvents AndAlso mf_MainForm.Archive.ShowMessageCore("SMTP e-Mail settings changed", "Save settings made?", MessageBar.MessageButtons.YesNoCancel, -1, -1, True) <> MsgBoxResult.Yes Then
          Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        b_FoundMatch = False
        ' Compares addresses without regard to case and stops at the first match, leaving that row
        ' selected so the writes below overwrite it.
        For i_Row = 0 To mf_MainForm.Session2.EmailAccounts.RowCount - 1
          mf_MainForm.Session2.EmailAccounts.SelectRow(i_Row)
          If mf_MainForm.Session2.EmailAccounts.GetField(0).ToUpper = txt_eMail.Text.ToUpper Then
            b_FoundMatch = True
            Exit For
          End If
        Next
        If Not b_FoundMatch Then
          ' No row has this address, so a new record is started before it gets an ID.
          mf_MainForm.Session2.EmailAccounts.Counters.AddNew()
          i_MaxID = 0
            ' The new ID is one above the largest field 5, e.g. IDs 3 and 7 give 8. Empty IDs are
            ' skipped, and so are non-numeric ones.
            For i_Index = 0 To mf_MainForm.Session2.EmailAccounts.RowCount - 1
              mf_MainForm.Session2.EmailAccounts.SelectRow(i_Index)
              Try
                ' The Try around each row keeps one bad ID from stopping the search.
                If mf_MainForm.Session2.EmailAccounts.GetField(5) <> String.Empty AndAlso CInt(mf_MainForm.Session2.EmailAccounts.GetField(5)) > i_MaxID Then
                  i_MaxID = CInt(mf_MainForm.Session2.EmailAccounts.GetField(5))
                End If
              Catch ex As Exception
              End Try
            Next
          mf_MainForm.Session2.EmailAccounts.SetField(5, (i_MaxID + 1).ToString)
        End If
        ' The fields are written to the selected row; the numbers match the ones LoadSettings
        ' reads.
        mf_MainForm.Session2.EmailAccounts.SetField(1, txt_PopServer.Text)
        mf_MainForm.Session2.EmailAccounts.SetField(2, txt_Password.Text)
        mf_MainForm.Session2.EmailAccounts.SetField(0, txt_eMail.Text)
        mf_MainForm.Session2.EmailAccounts.SetField(3, txt_Port.Text)
        mf_MainForm.Session2.EmailAccounts.SetField(4, chk_SSL.Checked.ToString)
        ' Saves first, then refreshes the session so it picks up what was just written.
        mf_MainForm.Session2.SaveSettings(False, "")
        mf_MainForm.Session2.RefreshSettings()
      Catch ex As Exception
        ' Keeps the panel open with the user's entries so they can retry.
        b_SaveFailed = True
        mf_MainForm.Archive.ShowMessageCore("SMTP e-Mail settings not saved", ex.Message, MessageBar.MessageButtons.OK, -1, -1, True)
      End Try
    Finally
      ' This also runs after a No or Cancel answer above, so the panel hides then too; it stays
      ' open only when saving failed.
      If Not b_SaveFailed Then
        Me.Visible = False
      End If
      Me.Cursor = System.Windows.Forms.Cursors.Arrow
    End Try
  End Sub
  Private Sub btn_Cancel_Click(ByVal o_Sender As System.Object, ByVal e As System.EventArgs) Handles cmd_CancelIt.Click
    Try
      ' Hides without writing anything; the typed values stay in the boxes until the next
      ' LoadSettings or ClearFields.
      Me.Visible = False
    Catch ef_Error As Exception

    End Try
  End Sub
  Private Sub lbl_email6_Click(ByVal o_Sender As System.Object, ByVal e As System.EventArgs) Handles lbl_email6.Click

  End Sub

#Region "Other Names"

  ' The accounts panel opens this one through ClearFields (new account) and LoadSettings (selected account);
  ' the main form sets the heading as HintText.

  Friend Property HintText() As String
    Get
      ' Returns the same text the paint handler draws.
      Return _headerText
    End Get
    Set(ByVal value As String)
      ' The new heading appears only on the next repaint.
      _headerText = value
    End Set
  End Property

#End Region
End Class
