''' <summary>
''' The pages queued by frmMain's save commands (PageSaver.SaveSelectedPages/SaveAllPages): one
''' row per page, read back by SavePageSet and UpdateDownloadsList.
''' </summary>
Public NotInheritable Class ActionQueue
    Inherits Table

    Public Sub New()
        For Each eValue As Integer In [Enum].GetValues(GetType(eField))
            Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
        Next

        FileInfo.State(SchemaKind.dick)
        Schema.Open()
    End Sub

    ''' <summary>
    ''' Ordinals are the column numbers the save code uses: 0 the page name (emptied when the page
    ''' is skipped), 1 the name in capitals, 2 the page's data file, 3 its Links record, 6 the
    ''' outcome, 7 the Links column 9 value carried back.
    ''' </summary>
    Friend Enum eField As Integer
        Name_NAT
        NameKey_NAT
        DataFile_NAT
        LinkRecord_NAT
        Extra1_NAT
        Extra2_NAT
        Outcome_NAT
        LinkInfo_NAT
    End Enum

End Class
