''' <summary>
''' The toolbar over a web-links list (frmMain ts_Web_Link_Manual/CookieJar and
''' ts_Web_Link_Alert/SecureBox). Its age buttons set the hours box, which limits the links the
''' bookmark store lists to those newer than that many hours (0 lists all), and rebuild the list;
''' the multiline switch shows each link's text on several lines.
''' </summary>
Public Class LinkStrip
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents Strip As ToolStrip
    Friend HeaderLabel As ToolStripLabel
    Friend WithEvents ImportButton, ExportButton As ToolStripButton
    Friend WithEvents AllButton, Days3Button, Hours22Button, Hours8Button, Hours3Button, Hour1Button, Minutes15Button, ClearButton, MarkReadButton As ToolStripButton
    ''' <summary>The multiline switch.</summary>
    Friend WithEvents MultilineButton As ToolStripButton
    ''' <summary>The hours box.</summary>
    Friend HoursBox As NumericUpDown
    ''' <summary>Set to let the next bookmark selection skip its navigation once.</summary>
    Friend SkipNavigate As Boolean

    Public Sub New()
        Strip = New ToolStrip()
        Strip.Dock = DockStyle.Fill
        Strip.GripStyle = ToolStripGripStyle.Hidden
        HeaderLabel = New ToolStripLabel()
        ImportButton = New ToolStripButton("Import") : ExportButton = New ToolStripButton("Export")
        AllButton = New ToolStripButton("All") : Days3Button = New ToolStripButton("3d")
        Hours22Button = New ToolStripButton("22h") : Hours8Button = New ToolStripButton("8h")
        Hours3Button = New ToolStripButton("3h") : Hour1Button = New ToolStripButton("1h")
        Minutes15Button = New ToolStripButton("15m") : ClearButton = New ToolStripButton("Clear")
        MarkReadButton = New ToolStripButton("Read")
        MultilineButton = New ToolStripButton("Multiline")
        MultilineButton.Name = "LinksMultiline"
        MultilineButton.CheckOnClick = True
        HoursBox = New NumericUpDown()
        HoursBox.Name = "LinksHours"
        HoursBox.DecimalPlaces = 2
        HoursBox.Maximum = 8760
        HoursBox.Width = 60
        Strip.Items.AddRange(New ToolStripItem() {HeaderLabel, AllButton, Days3Button, Hours22Button, Hours8Button, Hours3Button, Hour1Button, Minutes15Button, New ToolStripControlHost(HoursBox), New ToolStripSeparator(), MultilineButton, MarkReadButton, ClearButton, ImportButton, ExportButton})
        Controls.Add(Strip)
        Height = Strip.PreferredSize.Height
    End Sub

    Friend Sub InitCookies(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    Friend Function GetNumberBox() As NumericUpDown
        Return HoursBox
    End Function

    ''' <summary>
    ''' Sets the hours box and lists this strip's own tab again: the Web tab scans its selected
    ''' bookmark again (the merge reads this box), the Alerts tab lists the current alert's stored
    ''' links.
    ''' </summary>
    Private Sub ShowNewerThan(ByVal hours As Decimal)
        HoursBox.Value = hours
        If Me Is _mainForm.CookieJar Then
            _mainForm.ResumeBox.RefreshBookmarkClick(Nothing, Nothing)
        Else
            _mainForm.BookmarkStore.RebuildItemList(_mainForm.Session2.EntryList.GetValue(0), True)
        End If
    End Sub

    ''' <summary>All links, whatever their age.</summary>
    Friend Sub AllButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AllButton.Click
        ShowNewerThan(0)
    End Sub

    ''' <summary>Applies the multiline switch to the links list.</summary>
    Friend Sub SetMultiline(ByVal multiline As Boolean)
        MultilineButton.Checked = multiline
        If _mainForm.LinkState Is Nothing Then Return
        For Each list As Control In _mainForm.LinkState.Controls
            If TypeOf list Is ListView Then DirectCast(list, ListView).LabelWrap = multiline
        Next
        _mainForm.LinkState.Invalidate(True)
    End Sub

    Friend Sub MultilineButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MultilineButton.Click
        SetMultiline(MultilineButton.Checked)
    End Sub

    Friend Sub Days3Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Days3Button.Click
        ShowNewerThan(72)
    End Sub

    Friend Sub Hours22Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Hours22Button.Click
        ShowNewerThan(22)
    End Sub

    Friend Sub Hours8Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Hours8Button.Click
        ShowNewerThan(8)
    End Sub

    Friend Sub Hours3Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Hours3Button.Click
        ShowNewerThan(3)
    End Sub

    Friend Sub Hour1Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Hour1Button.Click
        ShowNewerThan(1)
    End Sub

    Friend Sub Minutes15Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Minutes15Button.Click
        ShowNewerThan(0.25D)
    End Sub

    ''' <summary>Clears the links list's selection (WebLinksControl.ClearSelection).</summary>
    Friend Sub ClearButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearButton.Click
        GetLinkControl().ClearSelection()
        GetLinkControl().ResultList.Invalidate()
    End Sub

    ''' <summary>
    ''' Records every link of the list as read, as leaving a hovered link does
    ''' (WebLinksControl.ProcessHover): on the Web tab column 4 of its link row gets "Y"; on the
    ''' Alerts tab, with the hours box at 0, column 8 of its stored article gets "Y" and the
    ''' alert's count of new links (column 12) drops by one, never below zero.
    ''' </summary>
    Friend Sub MarkReadButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MarkReadButton.Click
        Dim s2 As ProjectController = _mainForm.Session2
        Try
            If Me Is _mainForm.CookieJar Then
                For idx As Integer = 0 To s2.ReportList.GetCursor() - 1
                    s2.ReportList.SelectRecord(idx)
                    s2.ReportList.SetValue(4, "Y")
                Next
            ElseIf Not GetLinkControl().IsCompact AndAlso HoursBox.Value = 0 Then
                For idx As Integer = 0 To s2.ReportCache.GetCursor() - 1
                    s2.ReportCache.SelectRecord(idx)
                    s2.BackupList.SelectRecord(CInt(s2.ReportCache.GetValue(0)))
                    If s2.BackupList.GetValue(8) = String.Empty Then
                        If s2.EntrySnapshot.Cursors.Find(s2.BackupList.GetValue(0)) AndAlso s2.EntrySnapshot.GetValue(12) <> String.Empty AndAlso CInt(s2.EntrySnapshot.GetValue(12)) > 0 Then
                            s2.EntrySnapshot.SetValue(12, (CInt(s2.EntrySnapshot.GetValue(12)) - 1).ToString())
                        End If
                        s2.BackupList.SetValue(8, "Y")
                    End If
                Next
                _mainForm.RedirectBox.lvw.Invalidate()
            End If
        Catch ex As Exception
        End Try
        GetLinkControl().ResultList.Invalidate()
    End Sub

    ''' <summary>The links list under this strip: AgentBox on the Web tab, CertificateList on the Alerts tab.</summary>
    Private Function GetLinkControl() As WebLinksControl
        If Me Is _mainForm.CookieJar Then Return _mainForm.AgentBox
        Return _mainForm.CertificateList
    End Function

End Class
