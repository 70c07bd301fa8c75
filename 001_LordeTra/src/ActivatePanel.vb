''' <summary>
''' The activation page (frmMain grp_Activate). Activate asks the maker's activation server through
''' MainWindowHelper.CheckActivationStatus and reports its answer; nothing here decides or stores an
''' activation by itself.
''' </summary>
Public Class ActivatePanel
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents ActivateButton, CloseButton As Button
    Friend StatusLabel As Label

    Public Sub New()
        ActivateButton = New Button()
        ActivateButton.Text = "Activate"
        ActivateButton.Dock = DockStyle.Top
        StatusLabel = New Label()
        StatusLabel.Dock = DockStyle.Top
        StatusLabel.AutoSize = False
        StatusLabel.Height = 40
        CloseButton = New Button()
        CloseButton.Text = "Close"
        CloseButton.Dock = DockStyle.Bottom
        Controls.Add(CloseButton)
        Controls.Add(StatusLabel)
        Controls.Add(ActivateButton)
    End Sub

    Public Sub SetMainForm(ByVal frm As LordeTra.frmMain)
        _mainForm = frm
    End Sub

    Private Sub ActivateButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ActivateButton.Click
        Cursor = Cursors.WaitCursor
        Dim activated As Boolean = _mainForm.Browser.CheckActivationStatus()
        Cursor = Cursors.Default
        StatusLabel.Text = If(activated, "Activated.", "The activation was not confirmed.")
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        Visible = False
    End Sub

End Class
