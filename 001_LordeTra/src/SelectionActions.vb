''' <summary>
''' Acts on the rows picked in the result list (frmMain.PendingItems: list index to record number).
''' A paste or a drop on a folder copies (ViewMode.newAdd) or moves (ViewMode.[New]) their stored
''' files into that folder; the list keys (Delete or D with Ctrl or Shift) take the rows out of the
''' list ("1") or only out of the selection ("0").
''' </summary>
Public NotInheritable Class SelectionActions

    Private ReadOnly _main As frmMain

    Public Sub New(ByVal main As frmMain)
        _main = main
    End Sub

    ''' <summary>
    ''' The stored file of a record (column 6 of a result row), as MainFormActions.CopyFilesToClipboard
    ''' finds it: the record's mirror folder and the file name in column 2 of the current table.
    ''' </summary>
    Friend Function StoredFile(ByVal record As String) As String
        _main.Session2.CurrentTable.SelectRecord(CInt(record))
        Return _main.Session2.GetMirrorPath(record) & StringTable.GetString(-1894306900) & _main.Session2.CurrentTable.GetValue(2)
    End Function

    ''' <summary>
    ''' Copies or moves the files of the pending rows into folder, keeping any file already there.
    ''' Returns True when at least one file was copied or moved; the count goes to the status line
    ''' after heading.
    ''' </summary>
    Friend Function TryProcessSelection(ByVal folder As String, ByVal mode As ViewMode, ByVal heading As String) As Boolean
        If mode <> ViewMode.[New] AndAlso mode <> ViewMode.newAdd Then Return False
        If _main.PendingItems Is Nothing OrElse Not Directory.Exists(folder) Then Return False
        Dim done As Integer = 0
        For Each entry As DictionaryEntry In _main.PendingItems
            Dim source As String = StoredFile(CStr(entry.Value))
            If Not File.Exists(source) Then Continue For
            Dim target As String = Path.Combine(folder, Path.GetFileName(source))
            If File.Exists(target) Then Continue For
            If mode = ViewMode.[New] Then
                File.Move(source, target)
            Else
                File.Copy(source, target)
            End If
            done += 1
        Next
        If done > 0 Then
            _main.StatusLabel.Text = String.Format("{0} {1}", heading, done).Trim()
            _main.FilePanelState.RefreshList()
        End If
        Return done > 0
    End Function

    ''' <summary>
    ''' ViewMode.[New]/newAdd: as TryProcessSelection into the folder target. Other modes: target
    ''' "1" takes the selected rows out of the result list, "0" only unselects them.
    ''' </summary>
    Friend Sub RunAction(ByVal target As String, ByVal mode As ViewMode)
        If mode = ViewMode.[New] OrElse mode = ViewMode.newAdd Then
            TryProcessSelection(target, mode, String.Empty)
            Return
        End If
        Dim list As ListView = _main.LeftListView
        If list Is Nothing Then Return
        If target = "1" Then
            For i As Integer = list.SelectedItems.Count - 1 To 0 Step -1
                list.Items.Remove(list.SelectedItems(i))
            Next
            _main.PendingItems.Clear()
            _main.FilePanelState.RefreshList()
        Else
            _main.FilePanelState.ClearSelection()
            _main.PendingItems.Clear()
        End If
    End Sub

End Class
