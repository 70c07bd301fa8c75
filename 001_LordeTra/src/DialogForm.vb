''' <summary>
''' The small form DirectoryListControl shows its command in: one button whose caption names the
''' step it offers ("GoDown").
''' </summary>
Public Class DialogForm
    Inherits Form

    Friend WithEvents OkButton As Button

    Public Sub New()
        OkButton = New Button()
        OkButton.Dock = DockStyle.Fill
        OkButton.DialogResult = DialogResult.OK
        Controls.Add(OkButton)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(160, 40)
        AcceptButton = OkButton
    End Sub

End Class
