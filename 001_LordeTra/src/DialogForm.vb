''' <summary>
''' The small form DirectoryListControl shows its command in: one button whose caption names the
''' step it offers ("GoDown").
''' </summary>
Public Class DialogForm
    Inherits Form

    Friend WithEvents __n8af4cce47f5262d89f282855 As Button

    Public Sub New()
        __n8af4cce47f5262d89f282855 = New Button()
        __n8af4cce47f5262d89f282855.Dock = DockStyle.Fill
        __n8af4cce47f5262d89f282855.DialogResult = DialogResult.OK
        Controls.Add(__n8af4cce47f5262d89f282855)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(160, 40)
        AcceptButton = __n8af4cce47f5262d89f282855
    End Sub

End Class
