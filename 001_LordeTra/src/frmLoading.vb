''' <summary>
''' The small "loading" window frmMain.ResetMainLayout creates off screen at start (My.Forms.frmLoading):
''' a borderless, topmost box with one line of text, centred on the screen when shown.
''' </summary>
Public Class frmLoading
    Inherits Form

    Friend MessageLabel As Label

    Public Sub New()
        MessageLabel = New Label()
        MessageLabel.Dock = DockStyle.Fill
        MessageLabel.TextAlign = ContentAlignment.MiddleCenter
        MessageLabel.Text = "Loading..."
        Controls.Add(MessageLabel)
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        TopMost = True
        ClientSize = New Size(220, 60)
    End Sub

End Class
