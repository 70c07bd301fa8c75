''' <summary>
''' The toolbar over the email header list (frmMain TS_email_header). Like EmailToolbar over the
''' detail list, its size switch sets the list's row height through the size of its small image
''' list: 30 pixels when checked, 14 otherwise.
''' </summary>
Public Class EmailToolbar2
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents ts As ToolStrip
    Friend WithEvents ts_Email_Size As ToolStripButton

    Public Sub New()
        ts = New ToolStrip()
        ts.Dock = DockStyle.Fill
        ts.GripStyle = ToolStripGripStyle.Hidden
        ts_Email_Size = New ToolStripButton("Size")
        ts_Email_Size.CheckOnClick = True
        ts.Items.Add(ts_Email_Size)
        Controls.Add(ts)
        Height = ts.Height
    End Sub

    Public Sub SetMainForm(ByVal frm As LordeTra.frmMain)
        _mainForm = frm
    End Sub

    Private Sub ts_Email_Size_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_Email_Size.Click
        Dim size As Integer = If(ts_Email_Size.Checked, 30, 14)
        Dim icons As New ImageList()
        icons.ImageSize = New Size(size, size)
        _mainForm.ThreadCounter.EmailListView.SmallImageList = icons
    End Sub

End Class
