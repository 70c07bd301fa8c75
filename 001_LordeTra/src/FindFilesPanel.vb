''' <summary>
''' Gathers a file-name filter, a date range and a size limit, and starts a filter run on the owning
''' main form. A run starts from the Find button or from Enter in the name box. It sets the preview
''' form's searching flag, disables the export, print and browser controls, and runs
''' MainFormController.ApplyTextFilter. SetOwnerForm must be called before any search with a
''' non-empty name, because each step of a run goes through the owning form. The inputs are exposed
''' through read-only Friend properties, and several of these are pairs that return the same
''' control.
''' </summary>
Public NotInheritable Class FindFilesPanel

#Region "Variables"
    ''' <summary>
    ''' Caption text is decoded from a Base64 literal once per instance, and the Paint handler draws
    ''' it.
    ''' </summary>
    Dim stringRep As String = clsBase64.Base64Decode("VEhFIFNFQVJDSFRIRU5FVCBCUk9XU0VSIGJ5IFNDT09QRFJJVkU=")
    ''' <summary>
    ''' Stays Nothing until SetOwnerForm assigns it.
    ''' </summary>
    Dim frmParent As LordeTra.frmMain
#End Region

#Region "Form"

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub FindFilesPanel_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Try
            ' Draws the caption across the panel's current width; any exception raised while
            ' painting is swallowed.
            ColorPanel.DrawCaption(e, stringRep, Width, 14)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FindFilesPanel_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Functions"
    Public Sub SetOwnerForm(sender As LordeTra.frmMain)
        frmParent = sender
    End Sub

#End Region

#Region "Search"
    Private Sub cmd_Find_FindIt_Click(sender As Object, e As EventArgs) Handles cmd_Find_FindIt.Click
        Try
            ' With an empty name box, the handler leaves without changing the cursor or any
            ' controls, though the Finally block still runs.
            If txt_FileName.Text = String.Empty Then
                Exit Sub
            Else
                'Define cursor
                frmParent.Cursor = Cursors.WaitCursor
                ' The searching flag acts as a re-entry guard, so a trigger that arrives while a
                ' run is in progress does nothing.
                If frmParent.PreviewForm.searching = False Then
                    frmParent.PreviewForm.searching = True
                    frmParent.ContextButtons.btnExport().Enabled = False
                    frmParent.ContextButtons.btnPrint().Enabled = False
                    frmParent.MainForm.ExportButton().Enabled = False
                    frmParent.MainForm.PrintButton().Enabled = False
                    ' These controls are disabled before the filter runs, and this handler
                    ' re-enables them only when the filter throws.
                    frmParent.Browser.SetAllControls(False)
                    ' A new controller bound to the owning form is built for each run.
                    Dim swok As MainFormController = New MainFormController(frmParent)
                    swok.ApplyTextFilter()
                    frmParent.PreviewForm.searching = False
                End If
            End If
        Catch exc As Exception
            ' On failure, the cursor, the export and print buttons and the browser controls are
            ' restored before the error text is shown.
            frmParent.Cursor = Cursors.Default
            frmParent.ContextButtons.btnExport().Enabled = True
            frmParent.ContextButtons.btnPrint().Enabled = True
            frmParent.MainForm.ExportButton().Enabled = True
            frmParent.MainForm.PrintButton().Enabled = True
            frmParent.Browser.SetAllControls(True)
            MessageBox.Show(exc.Message)
        Finally
            ' Runs on every exit from the Try, including the early exit for an empty name, so the
            ' flag is cleared after success, failure and no-op alike.
            frmParent.PreviewForm.searching = False
        End Try
    End Sub

    Private Sub txt_FileName_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FileName.KeyDown
        If e.KeyCode = Keys.Enter Then
        End If
    End Sub

    Private Sub txt_FileName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_FileName.KeyPress
        Try
            ' Carriage return is marked handled so the text box does no default Enter processing,
            ' and then a search is started; the click handler reads neither of its arguments.
            If e.KeyChar = ChrW(13) Then
                e.Handled = True
                cmd_Find_FindIt_Click(e, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_FileName_KeyUp(sender As Object, e As KeyEventArgs) Handles txt_FileName.KeyUp
        Try
            If e.KeyCode = Keys.Enter Then
                ' The Enter key is also acted on here, when the key is released, separately from
                ' the KeyPress path.
                cmd_Find_FindIt_Click(e, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_FileName_TextChanged(sender As Object, e As EventArgs) Handles txt_FileName.TextChanged
    End Sub

    Private Sub dt_From_ValueChanged(sender As Object, e As EventArgs) Handles dt_From.ValueChanged

    End Sub

    Private Sub cmd_Find_FindIt_Load(sender As Object, e As EventArgs) Handles cmd_Find_FindIt.Load

    End Sub

#End Region

#Region "Other Names"

    ' The file filter (MainFormController.ApplyTextFilter) and the main form read the name box,
    ' the date range and the size limit through these names.

    Friend ReadOnly Property FilterTextBox() As System.Windows.Forms.TextBox
        Get
            Return txt_FileName
        End Get
    End Property

    ''' <summary>
    ''' Returns the same TextBox as FilterTextBox.
    ''' </summary>
    Friend ReadOnly Property TreeViewControl() As System.Windows.Forms.TextBox
        Get
            Return txt_FileName
        End Get
    End Property

    Friend ReadOnly Property DateFromPicker() As System.Windows.Forms.DateTimePicker
        Get
            Return dt_From
        End Get
    End Property

    ''' <summary>
    ''' Returns the same picker as DateFromPicker.
    ''' </summary>
    Friend ReadOnly Property FromDatePicker() As System.Windows.Forms.DateTimePicker
        Get
            Return dt_From
        End Get
    End Property

    Friend ReadOnly Property DateToPicker() As System.Windows.Forms.DateTimePicker
        Get
            Return dt_To
        End Get
    End Property

    ''' <summary>
    ''' Returns the same picker as DateToPicker.
    ''' </summary>
    Friend ReadOnly Property ToDatePicker() As System.Windows.Forms.DateTimePicker
        Get
            Return dt_To
        End Get
    End Property

    Friend ReadOnly Property MaxSizeInput() As System.Windows.Forms.NumericUpDown
        Get
            ' Exposes the size-limit input that is read during filtering.
            Return num_size
        End Get
    End Property

#End Region
End Class
