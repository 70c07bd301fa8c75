''' <summary>
''' The Open With options (frmMain grp_Options_OpenWith, reached as LogWriter): the programs of the
''' session's FilterList, one row each (the table's binder makes the columns, the record index
''' last), checked when the row has the active mark (column 5). The first checked program opens
''' the files of the result lists; double-clicking a row opens its association in the program
''' editor (ProgramEditPanel), New starts a new one there.
''' </summary>
Public Class OpenWithOptionsPanel
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents ProgramList As ListView
    Friend WithEvents NewButton As Button

    Public Sub New()
        ProgramList = New ListView()
        ProgramList.Dock = DockStyle.Fill
        ProgramList.View = View.Details
        ProgramList.CheckBoxes = True
        ProgramList.FullRowSelect = True
        ProgramList.MultiSelect = False
        Controls.Add(ProgramList)
        NewButton = New Button()
        NewButton.Text = "New"
        NewButton.Dock = DockStyle.Bottom
        Controls.Add(NewButton)
        Height = 160
    End Sub

    Friend Sub InitLog(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    Friend Function GetListView() As ListView
        Return ProgramList
    End Function

    Private Sub ProgramList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ProgramList.DoubleClick
        If ProgramList.SelectedItems.Count = 0 Then Return
        _mainForm.Session2.Associations.Buffers.SetCurrentRow(ProgramList.SelectedItems(0).Index)
        _mainForm.ExtensionFilter.LoadEntryFields()
        _mainForm.ExtensionFilter.BringToFront()
    End Sub

    Private Sub NewButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewButton.Click
        _mainForm.ExtensionFilter.ResetForNewEntry()
        _mainForm.ExtensionFilter.BringToFront()
    End Sub

End Class
