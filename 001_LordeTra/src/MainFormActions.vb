''' <summary>
''' Runs two batch jobs over the main form's PendingItems, driving its progress bar, status label
''' and cursors while walking each entry. The copy job gathers the mirror files that exist for the
''' items, removes duplicate paths and puts them on the clipboard as a file drop. The batch update
''' accumulates the export table's counters for each record, then sorts, applies and exports that
''' table. Both jobs work on the form's controls and session through the stored form reference. The
''' copy job creates a FileUndoSchema, which the batch update closes and clears if one is still
''' held.
''' </summary>
Friend NotInheritable Class MainFormActions
#Region "private declarations"
    ''' <summary>
    ''' Set once in the constructor, and dereferenced by both methods without a null check.
    ''' </summary>
    Private m_frm As LordeTra.frmMain

    ''' <summary>
    ''' Replaced by a new instance on each copy run that has pending items; RunBatchUpdate closes it
    ''' and sets it to Nothing.
    ''' </summary>
    Private m_frmToolBox As FileUndoSchema
#End Region
#Region "constructors"
    ''' <summary>
    ''' Stores the form whose controls and session both methods operate on.
    ''' </summary>
    Public Sub New(ByVal frm As LordeTra.frmMain)
        Try
            m_frm = frm
        Catch ex As Exception
            'nothing to do here
        End Try
    End Sub
#End Region
#Region "public methods"
    Public Sub CopyFilesToClipboard()
        Try
            System.Windows.Forms.Clipboard.Clear()
            Dim fileMapping As System.Windows.Forms.DataObject = New System.Windows.Forms.DataObject()

            Dim Files As New ArrayList


            ' The clipboard is already cleared at this point, so when PendingItems is Nothing it
            ' stays empty and nothing else happens.
            m_frm.ToolStripProgressBar1.Value = 0
            If (Not m_frm.PendingItems Is Nothing) Then
                m_frm.ToolStripProgressBar1.Maximum = m_frm.PendingItems.Count
                m_frm.ToolStripProgressBar1.Visible = True
                m_frm.StatusLabel.Text = String.Format(AppSettings.ResourceText61, m_frm.PendingItems.Count)

                ' DoEvents runs before and after the cursor change so the status text and progress
                ' bar paint before the blocking loop.
                System.Windows.Forms.Application.DoEvents()
                m_frm.Cursor = System.Windows.Forms.Cursors.WaitCursor
                m_frm.FilePanelState.Cursor = System.Windows.Forms.Cursors.WaitCursor
                m_frm.Refresh()
                System.Windows.Forms.Application.DoEvents()

                m_frmToolBox = New FileUndoSchema()

                For Each de As System.Collections.DictionaryEntry In m_frm.PendingItems

                    ' Each entry's Value is used as the record index for SelectRecord and, as a
                    ' string, as the key for GetMirrorPath. Column 2 of the selected record gives
                    ' the file name, which is joined to the path by a StringTable entry. Only
                    ' files that exist on disk are kept.
                    m_frm.Session2.CurrentTable.SelectRecord(CInt(de.Value))

                    Dim filename As String = m_frm.Session2.CurrentTable.GetValue(2)
                    Dim filepath As String = m_frm.Session2.GetMirrorPath(CStr(de.Value))
                    If System.IO.File.Exists(filepath + StringTable.GetString(-1894306900) + filename) Then
                        Files.Add(filepath + StringTable.GetString(-1894306900) + filename)
                    End If
                    m_frm.ToolStripProgressBar1.Value += 1
                Next

                ' Sorting makes equal paths adjacent, so the backward walk drops each path that
                ' equals its predecessor. Walking from the end keeps the unvisited indexes valid
                ' after RemoveAt. For example, a, a, b loses index 1 and becomes a, b.
                Files.Sort()
                For indx As Integer = Files.Count - 1 To 0 Step -1
                    If indx > 0 Then
                        If Files(indx) = Files(indx - 1) Then
                            Files.RemoveAt(indx)
                        End If
                    End If
                Next
                ' When no file was found, the upper bound is -1 and the array is empty, so an
                ' empty file drop is set.
                Dim ImageFiles(Files.Count - 1) As String
                For j As Integer = 0 To Files.Count - 1
                    ImageFiles(j) = CType(Files.Item(j), String)
                Next

                fileMapping.SetData(System.Windows.Forms.DataFormats.FileDrop, True, ImageFiles)
                ' Passing True asks the clipboard to keep the data after the application exits.
                System.Windows.Forms.Clipboard.SetDataObject(fileMapping, True)

                m_frm.ToolStripProgressBar1.Visible = False
                m_frm.ToolStripProgressBar1.Value = 0
                m_frm.Browser.SetEmpty()
                m_frm.StatusLabel.Text = String.Empty
                System.Windows.Forms.Application.DoEvents()
                m_frm.FilePanelState.Cursor = System.Windows.Forms.Cursors.Arrow
                m_frm.Cursor = System.Windows.Forms.Cursors.Arrow
            End If
        Catch ex As System.Exception
            ' A failure resets the progress bar, status and cursors before the message is shown;
            ' the clipboard may already have been cleared.
            m_frm.ToolStripProgressBar1.Visible = False
            m_frm.ToolStripProgressBar1.Value = 0
            m_frm.StatusLabel.Text = String.Empty
            m_frm.FilePanelState.Cursor = System.Windows.Forms.Cursors.Arrow
            m_frm.Cursor = System.Windows.Forms.Cursors.Arrow
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub


    Public Sub RunBatchUpdate()
        Try
            m_frm.Cursor = System.Windows.Forms.Cursors.WaitCursor
            m_frm.FilePanelState.Cursor = System.Windows.Forms.Cursors.WaitCursor

            m_frm.ToolStripProgressBar1.Value = 0
            If (Not m_frm.PendingItems Is Nothing) Then
                m_frm.ToolStripProgressBar1.Maximum = m_frm.PendingItems.Count
                m_frm.ToolStripProgressBar1.Visible = True
                m_frm.StatusLabel.Text = String.Format(AppSettings.ResourceText62, m_frm.PendingItems.Count)

                System.Windows.Forms.Application.DoEvents()
                ' The counters are set inactive once before the loop. Each record then calls the
                ' parameterless Accumulate, followed by Accumulate with the current table; that
                ' DirectCast throws if the table is not a Table.
                m_frm.Session2.ExportTable.Counters.SetActive(False)

                For Each de As System.Collections.DictionaryEntry In m_frm.PendingItems

                    m_frm.Session2.CurrentTable.SelectRecord(CInt(de.Value))

                    m_frm.Session2.ExportTable.Counters.Accumulate()
                    m_frm.Session2.ExportTable.Counters.Accumulate(DirectCast(m_frm.Session2.CurrentTable, Table))

                    m_frm.ToolStripProgressBar1.Value += 1
                Next
                ' After the loop the export table is sorted without arguments, then sorted with 6
                ' and ResourceLimit02, then applied and exported, in that order.
                m_frm.Session2.ExportTable.Sorter.Sort()
                m_frm.Session2.ExportTable.Sorter.Sort(6, AppSettings.ResourceLimit02)
                m_frm.Session2.ExportTable.Sorter.Apply()
                m_frm.Session2.ExportTable.Sorter.Export()
                m_frm.LeftListView.Invalidate()

                ' Closes any FileUndoSchema that an earlier copy run left behind.
                If Not m_frmToolBox Is Nothing Then
                    m_frmToolBox.Close()
                    m_frmToolBox = Nothing
                End If
                System.Windows.Forms.Application.DoEvents()
                m_frm.ToolStripProgressBar1.Visible = False
                m_frm.ToolStripProgressBar1.Value = 0
                m_frm.Browser.SetEmpty()
                ' The status shows the export table's cursor value, formatted through
                ' ResourceText56.
                m_frm.StatusLabel.Text = String.Format(AppSettings.ResourceText56, m_frm.Session2.ExportTable.GetCursor().ToString())
                System.Windows.Forms.Application.DoEvents()
                m_frm.LeftListView.Invalidate()
                m_frm.Cursor = System.Windows.Forms.Cursors.Arrow
                m_frm.FilePanelState.Cursor = System.Windows.Forms.Cursors.Arrow
            End If
        Catch ex As System.Exception
            m_frm.ToolStripProgressBar1.Visible = False
            m_frm.ToolStripProgressBar1.Value = 0
            m_frm.StatusLabel.Text = String.Empty
            System.Windows.Forms.MessageBox.Show(ex.Message)
        Finally
            ' Finally restores both cursors on every path, including when PendingItems is Nothing.
            m_frm.Cursor = System.Windows.Forms.Cursors.Arrow
            m_frm.FilePanelState.Cursor = System.Windows.Forms.Cursors.Arrow
        End Try
    End Sub
#End Region
End Class
