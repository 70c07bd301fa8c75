''' <summary>
''' The Open With options (frmMain grp_Options_OpenWith, reached as LogWriter): the programs of the
''' session's FilterList, one row each, checked when the row has a program path (column 5). The
''' first checked program opens the files of the result lists; double-clicking a row opens it in
''' the program editor (ProgramEditPanel).
''' </summary>
Public Class OpenWithOptionsPanel
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents ProgramList As ListView
    ''' <summary>ProjectController's name for the program list.</summary>
    Friend WithEvents __nef77440b840383e8c2ce96d3 As ListView

    Public Sub New()
        ProgramList = New ListView()
        ProgramList.Dock = DockStyle.Fill
        ProgramList.View = View.Details
        ProgramList.CheckBoxes = True
        ProgramList.FullRowSelect = True
        ProgramList.MultiSelect = False
        For Each caption As String In New String() {"Program", "Extension", "Description", "Command", "Icon", "Path"}
            ProgramList.Columns.Add(caption, 100)
        Next
        Controls.Add(ProgramList)
        Height = 160
        __nef77440b840383e8c2ce96d3 = ProgramList
    End Sub

    Friend Sub InitLog(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    Friend Function GetListView() As ListView
        Return ProgramList
    End Function

    Private Sub ProgramList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ProgramList.DoubleClick
        If ProgramList.SelectedItems.Count = 0 Then Return
        _mainForm.ExtensionFilter.Visible = True
        _mainForm.ExtensionFilter.BringToFront()
    End Sub

End Class
