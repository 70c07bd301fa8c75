Option Explicit On

Imports System.Drawing.Drawing2D

Friend NotInheritable Class DateSizeFilterPanel
    Inherits System.Windows.Forms.UserControl

#Region "fields"
    Dim c_Location As String = "HomeHistoryMode"
    Private mForm As LordeTra.frmMain

    ' Store values :
    Friend _maxDateEnabled As Boolean
    Friend _fromDate As Date
    Friend _sizeValue As Integer

#End Region

#Region "constructor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

#End Region

    Public Sub AttachMainForm(ByVal mForm As LordeTra.frmMain)
        Me.mForm = mForm
        ' Take the current control values as the stored ones, so a later restore never writes
        ' unset defaults.
        RefreshctlFromSettings()
    End Sub

    Private Sub Section_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ctl__DropShadow1.Paint
        Try
            ColorPanel.DrawCaption(e, Me.c_Location, Me.Width, 12)
        Catch ex As Exception
        End Try
    End Sub

#Region "Selections"
    Private Sub SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_MaxDate.CheckedChanged
        Try
            ' Changes made before AttachMainForm are neither stored nor undone.
            If mForm Is Nothing Then Exit Sub

            ' While the main window is importing, write the stored values back so the user's
            ' change is undone. Setting a control raises these handlers again, but the values then
            ' already match, so no further change event fires.
            If System.Threading.Thread.VolatileRead(mForm.ImportMode) = 1 Then
                SetSettings()
                Exit Sub
            End If

            'toggle enabaled the date_picker
            If Me.chk_MaxDate.Checked Then
                Me.dt_From.Enabled = True
            Else
                Me.dt_From.Enabled = False
            End If

            RefreshctlFromSettings()

        Catch ex As Exception
        End Try
    End Sub
    Private Sub RefreshctlFromSettings()
        Try
            _maxDateEnabled = Me.chk_MaxDate.Checked
            _fromDate = Me.dt_From.Value
            ' num_size allows only whole numbers from 0 to 99, so the conversion never rounds.
            _sizeValue = CInt(num_size.Value)
        Catch ex As Exception
        End Try


    End Sub
    Private Sub SetSettings()
        Try
            Me.chk_MaxDate.Checked = _maxDateEnabled
            Me.dt_From.Value = _fromDate
            num_size.Value = _sizeValue
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "changed values"


    Private Sub Mi_lastHistory_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_size.ValueChanged
        Try
            If mForm Is Nothing Then Exit Sub

            If System.Threading.Thread.VolatileRead(mForm.ImportMode) = 1 Then
                SetSettings()
                Exit Sub
            End If

            RefreshctlFromSettings()


        Catch ex As Exception
        End Try

    End Sub


    Private Sub MaxDate(ByVal sender As Object, ByVal e As System.EventArgs) Handles dt_From.ValueChanged
        Try
            If mForm Is Nothing Then Exit Sub

            If System.Threading.Thread.VolatileRead(mForm.ImportMode) = 1 Then
                SetSettings()
                Exit Sub
            End If

            RefreshctlFromSettings()


        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Other Names"

    ' The scanner reads the date and size filter through these names.

    Friend Function UseModifiedAfter() As CheckBox
        Return chk_MaxDate
    End Function

    Friend Function ModifiedAfter() As DateTimePicker
        Return dt_From
    End Function

    Friend Function MaxSizeMB() As NumericUpDown
        Return num_size
    End Function

#End Region
End Class
