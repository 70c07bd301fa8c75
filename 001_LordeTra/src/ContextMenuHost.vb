''' <summary>
''' The find toolbar over a text preview (frmMain ts_Pbox_HDV/FIND/ORG, reached as
''' frmMain.ContextButtons). It searches the preview text (frmMain.ParseRichTextBox) for the text
''' in its box, forwards or backwards, optionally matching case and whole words, and exports or
''' prints that text.
''' </summary>
Public Class ContextMenuHost
    Inherits UserControl

    Private _mainForm As frmMain
    Private _printLines As String()
    Private _printLine As Integer

    Friend WithEvents Strip As ToolStrip
    Friend WithEvents SearchBox As ToolStripTextBox
    Friend WithEvents SearchButton, FindNextButton, FindPreviousButton, MatchCaseButton, WholeWordButton, ClearSearchButton, UpButton, DownButton, btnExport, btnPrint, OpenItem, DeleteItem As ToolStripButton
    ''' <summary>Position in the preview text where the last match starts; 0 starts from the top.</summary>
    Friend ActiveIndex As Integer

    Public Sub New()
        Strip = New ToolStrip()
        Strip.Dock = DockStyle.Fill
        Strip.GripStyle = ToolStripGripStyle.Hidden
        SearchBox = New ToolStripTextBox()
        SearchButton = New ToolStripButton("Find") : FindNextButton = New ToolStripButton("Next")
        FindPreviousButton = New ToolStripButton("Previous") : MatchCaseButton = New ToolStripButton("Aa")
        WholeWordButton = New ToolStripButton("Word") : ClearSearchButton = New ToolStripButton("Clear")
        UpButton = New ToolStripButton("Up") : DownButton = New ToolStripButton("Down")
        btnExport = New ToolStripButton("Export") : btnPrint = New ToolStripButton("Print")
        OpenItem = New ToolStripButton("Open") : DeleteItem = New ToolStripButton("Delete")
        MatchCaseButton.CheckOnClick = True
        WholeWordButton.CheckOnClick = True
        Strip.Items.AddRange(New ToolStripItem() {SearchBox, SearchButton, FindPreviousButton, FindNextButton, MatchCaseButton, WholeWordButton, ClearSearchButton, New ToolStripSeparator(), UpButton, DownButton, New ToolStripSeparator(), OpenItem, DeleteItem, btnExport, btnPrint})
        Controls.Add(Strip)
        Height = Strip.Height
    End Sub

    Friend Sub InitCollection(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    Private Function Options() As RichTextBoxFinds
        Dim result As RichTextBoxFinds = RichTextBoxFinds.None
        If MatchCaseButton.Checked Then result = result Or RichTextBoxFinds.MatchCase
        If WholeWordButton.Checked Then result = result Or RichTextBoxFinds.WholeWord
        Return result
    End Function

    ''' <summary>
    ''' Selects the next match after the current one (or the one before it) in the preview text and
    ''' scrolls to it. Returns False when there is none in that direction.
    ''' </summary>
    Friend Function FindMatch(ByVal forward As Boolean) As Boolean
        Dim box As RichTextBox = _mainForm.ParseRichTextBox
        If box Is Nothing OrElse SearchBox.Text = String.Empty Then Return False
        Dim found As Integer
        If forward Then
            Dim start As Integer = Math.Min(box.SelectionStart + box.SelectionLength, box.TextLength)
            If box.SelectionLength = 0 Then start = Math.Min(ActiveIndex, box.TextLength)
            found = box.Find(SearchBox.Text, start, box.TextLength, Options())
        Else
            If box.SelectionStart = 0 Then Return False
            found = box.Find(SearchBox.Text, 0, box.SelectionStart, Options() Or RichTextBoxFinds.Reverse)
        End If
        If found < 0 Then Return False
        ActiveIndex = found
        box.ScrollToCaret()
        Return True
    End Function

    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SearchButton.Click
        ActiveIndex = 0
        _mainForm.ParseRichTextBox.Select(0, 0)
        FindMatch(True)
    End Sub

    Friend Sub FindNext_OnClick(ByVal sender As Object, ByVal e As EventArgs) Handles FindNextButton.Click, DownButton.Click
        FindMatch(True)
    End Sub

    Friend Sub FindPrev_OnClick(ByVal sender As Object, ByVal e As EventArgs) Handles FindPreviousButton.Click, UpButton.Click
        FindMatch(False)
    End Sub

    Private Sub SearchBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SearchBox.KeyDown
        If e.KeyCode = Keys.Enter Then FindMatch(Not e.Shift)
    End Sub

    Private Sub ClearSearchButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearSearchButton.Click
        SearchBox.Text = String.Empty
        ActiveIndex = 0
        _mainForm.ParseRichTextBox.Select(0, 0)
    End Sub

    Private Sub OpenItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenItem.Click
        _mainForm.FilePanelState.OpenWith(sender, e)
    End Sub

    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExport.Click
        _mainForm.FilePanelState.SaveFileDialog2()
    End Sub

    ''' <summary>Copies the selected preview text, or all of it, to the clipboard.</summary>
    Friend Sub Clipboard_OnClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim box As RichTextBox = _mainForm.ParseRichTextBox
        Dim text As String = If(box.SelectionLength > 0, box.SelectedText, box.Text)
        If text <> String.Empty Then Clipboard.SetText(text)
    End Sub

    Private Function NewPrintDocument() As Drawing.Printing.PrintDocument
        Dim document As New Drawing.Printing.PrintDocument()
        AddHandler document.BeginPrint, AddressOf BeginPrint
        AddHandler document.PrintPage, AddressOf PrintPage
        Return document
    End Function

    ''' <summary>Prints the preview text on the printer the print dialog picks.</summary>
    Friend Sub Print_OnClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        Dim document As Drawing.Printing.PrintDocument = NewPrintDocument()
        _mainForm.Print_Dialog.Document = document
        If _mainForm.Print_Dialog.ShowDialog(Me) = DialogResult.OK Then document.Print()
    End Sub

    ''' <summary>Shows the preview text as it would print.</summary>
    Friend Sub prewText_OnClick(ByVal sender As Object, ByVal e As EventArgs)
        _mainForm.Print_Preview.Document = NewPrintDocument()
        _mainForm.Print_Preview.ShowDialog(Me)
    End Sub

    Private Sub BeginPrint(ByVal sender As Object, ByVal e As Drawing.Printing.PrintEventArgs)
        _printLines = _mainForm.ParseRichTextBox.Lines
        _printLine = 0
    End Sub

    Private Sub PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)
        Dim font As Font = _mainForm.ParseRichTextBox.Font
        Dim y As Single = e.MarginBounds.Top
        While _printLine < _printLines.Length AndAlso y + font.GetHeight(e.Graphics) <= e.MarginBounds.Bottom
            e.Graphics.DrawString(_printLines(_printLine), font, Brushes.Black, e.MarginBounds.Left, y)
            y += font.GetHeight(e.Graphics)
            _printLine += 1
        End While
        e.HasMorePages = _printLine < _printLines.Length
    End Sub

End Class
