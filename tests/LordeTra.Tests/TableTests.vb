Imports System.Windows.Forms
Imports LordeTra

''' <summary>
''' The jobs of the text-table engine, run through the schema classes the program uses, on files
''' in a temporary folder. Every table is switched to record its errors (ErrorState.ReportErrors
''' off), so no message box opens.
''' </summary>
Public Class TableTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "lordetra-tables-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_folder, True)
    End Sub

    Private Shared Function Quiet(Of T As Table)(ByVal table As T) As T
        table.ErrorHandler.SetReportErrors(False)
        Return table
    End Function

    ''' <summary>A table of the given schema class pointed at a file of the temporary folder.</summary>
    Private Function Open(Of T As {Table, New})(ByVal name As String) As T
        Dim table = Quiet(New T())
        table.FileInfo.AssignPath(Path.Combine(_folder, "data", name))
        Return table
    End Function

    ''' <summary>Appends a record the way the program does (Counters.AppendRowFromCurrent, then SetValue).</summary>
    Private Shared Sub AddRecord(ByVal table As Table, ParamArray values As String())
        Assert.True(table.Counters.AppendRowFromCurrent())
        For i As Integer = 0 To values.Length - 1
            table.SetValue(i, values(i))
        Next
    End Sub

    Private Shared Function Rows(ByVal table As Table, ByVal field As Integer) As String()
        Dim result As New List(Of String)
        For i As Integer = 0 To table.GetCursor() - 1
            table.SelectRecord(i)
            result.Add(table.GetField(field))
        Next
        Return result.ToArray()
    End Function

    <Fact>
    Public Sub Job1_DelimitedTableSavesAndReadsBack()
        Dim topics = Open(Of TopicSubscription)("topics.dat")
        AddRecord(topics, "1", "News", "False", "True")
        AddRecord(topics, "2", "Sport", "False", "False")
        Assert.Equal(0, topics.Repair())

        Dim again = Open(Of TopicSubscription)("topics.dat")
        Assert.Equal(2, again.CompactFile())
        Assert.Equal({"News", "Sport"}, Rows(again, TopicSubscription.eField.Topic))
        again.SelectRecord(0)
        Assert.Equal("True", again.GetField(TopicSubscription.eField.IsAllTopics))
    End Sub

    <Fact>
    Public Sub Job2_CompressedTableIsGzipAndReadsBack()
        Dim items = Open(Of FeedItemSchema)("items.dat")
        AddRecord(items, "u1", "1", "First headline", "Summary", "http://a", "False")
        AddRecord(items, "u2", "2", "Second headline", "", "http://b", "True")
        Assert.Equal(0, items.Repair())
        Dim file As String = items.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & items.FileInfo.GetFileName()
        Dim head As Byte() = System.IO.File.ReadAllBytes(file)
        Assert.Equal({CByte(&H1F), CByte(&H8B)}, {head(0), head(1)})

        Dim again = Open(Of FeedItemSchema)("items.dat")
        Assert.Equal(2, again.CompactFile())
        Assert.Equal({"First headline", "Second headline"}, Rows(again, FeedItemSchema.eField.eHeadLine))
    End Sub

    <Fact>
    Public Sub Job2_OneFileHoldsSeveralTables()
        Dim groups = Quiet(New GroupSchema())
        Dim pages = Quiet(New ArticleSchema())
        AddRecord(groups, "7", "Science", "False")
        AddRecord(pages, "7", "1", "2026-01-01", "3", "Headline", "http://x")
        AddRecord(pages, "8", "1", "2026-01-02", "3", "Other", "http://y")
        Dim export = Open(Of GroupSchema)("project.dat")
        Assert.Equal(0, export.AttachAndRefresh(groups))
        Assert.Equal(0, export.AttachAndRefresh(pages))
        Assert.True(export.DetachParent())

        Dim groupsIn = Quiet(New GroupSchema())
        Dim pagesIn = Quiet(New ArticleSchema())
        Dim import = Open(Of GroupSchema)("project.dat")
        Assert.Equal(1, import.AttachParent(groupsIn))
        Assert.Equal(2, import.AttachParent(pagesIn))
        Assert.True(import.CloseFile())
        Assert.Equal({"Science"}, Rows(groupsIn, GroupSchema.eField.GroupName))
        Assert.Equal({"Headline", "Other"}, Rows(pagesIn, ArticleSchema.eField.Headline))
    End Sub

    <Fact>
    Public Sub Job2_EncryptedTableHidesItsValues()
        Dim items = Open(Of FeedItemSchema)("secret.dat")
        items.FileInfo._isEncoded = True
        AddRecord(items, "u1", "1", "Hidden headline", "S", "http://a", "False")
        Assert.Equal(0, items.Repair())
        Dim file As String = items.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & items.FileInfo.GetFileName()
        Using reader As New StreamReader(New Compression.GZipStream(System.IO.File.OpenRead(file), Compression.CompressionMode.Decompress))
            Dim text As String = reader.ReadToEnd()
            Assert.Contains("EHEADLINE", text.ToUpperInvariant())
            Assert.DoesNotContain("Hidden headline", text)
        End Using
    End Sub

    <Fact>
    Public Sub Job3_EditInsertDeleteAndSaveAgain()
        Dim topics = Open(Of TopicSubscription)("edit.dat")
        AddRecord(topics, "1", "News")
        AddRecord(topics, "2", "Sport")
        AddRecord(topics, "3", "Weather")
        Assert.Equal(0, topics.Repair())

        Dim again = Open(Of TopicSubscription)("edit.dat")
        Assert.Equal(3, again.CompactFile())
        again.SelectRecord(0)
        again.SetField(TopicSubscription.eField.Topic, "World news")
        again.SelectRecord(1)
        Assert.True(again.Counters.InsertRow(False))
        again.SetField(TopicSubscription.eField.Topic, "Local")
        again.SelectRecord(3)
        Assert.True(again.Counters.ClearCurrentRow())
        Assert.True(again.Counters.RemoveDeletedRows())
        Assert.Equal(0, again.Repair())

        Dim saved = Open(Of TopicSubscription)("edit.dat")
        Assert.Equal(3, saved.CompactFile())
        Assert.Equal({"World news", "Local", "Sport"}, Rows(saved, TopicSubscription.eField.Topic))
    End Sub

    <Fact>
    Public Sub Job3_RepairKeepsItsBackupWhenTheRewriteFails()
        Dim topics = Open(Of TopicSubscription)("backup.dat")
        AddRecord(topics, "1", "News")
        Assert.Equal(0, topics.Repair())
        Assert.Equal(0, topics.Repair())
        topics.FileInfo.SetKind(Table.SchemaKind.Csv)
        Assert.Equal(-1, topics.Repair())

        Dim again = Open(Of TopicSubscription)("backup.dat")
        Assert.Equal(1, again.CompactFile())
        Assert.Equal({"News"}, Rows(again, TopicSubscription.eField.Topic))
    End Sub

    <Fact>
    Public Sub Job4_SortKeysThatGiveNoRecordFailTheSortAndKeepTheRecords()
        ' The key suffix is formatted with a hidden format text; the stand-in's text holds no
        ' digit, so no key can give back its record and the build must fail without losing any.
        Dim topics = Open(Of TopicSubscription)("sort.dat")
        AddRecord(topics, "1", "Weather")
        AddRecord(topics, "2", "News")
        Assert.True(topics.Sorter.Reset())
        Assert.True(topics.Sorter.AddColumn(TopicSubscription.eField.Topic, 20))
        Assert.True(topics.Sorter.ExportColumns())
        Assert.Throws(Of InvalidOperationException)(Function() topics.Sorter.BuildFromWidths())
        Assert.Equal({"Weather", "News"}, Rows(topics, TopicSubscription.eField.Topic))
    End Sub

    Private Class ClickableList
        Inherits ListView
        Public Sub ClickHeader(ByVal column As Integer)
            OnColumnClick(New ColumnClickEventArgs(column))
        End Sub
    End Class

    <Fact>
    Public Sub Job5_ListShowsTheRecordsAndSortsOnHeaderClick()
        Dim topics = Open(Of TopicSubscription)("list.dat")
        AddRecord(topics, "1", "Sport")
        AddRecord(topics, "2", "Weather")
        AddRecord(topics, "3", "News")
        Using list As New ClickableList()
            list.CreateControl()
            topics.Buffers.Bind(list)
            topics.Buffers.ReloadRows()
            Dim shown = Function() list.Items.Cast(Of ListViewItem)().Select(Function(item) item.SubItems(1).Text).ToArray()
            Assert.Equal({"Sport", "Weather", "News"}, shown())
            list.ClickHeader(1)
            Assert.Equal({"News", "Sport", "Weather"}, shown())
            list.ClickHeader(1)
            Assert.Equal({"Weather", "Sport", "News"}, shown())
        End Using
    End Sub

    <Fact>
    Public Sub Job6_BadFieldIndexIsRefusedWithoutThrowing()
        Dim topics = Open(Of TopicSubscription)("fields.dat")
        AddRecord(topics, "1", "News")
        Assert.Equal(String.Empty, topics.GetField(-1))
        Assert.Equal(String.Empty, topics.GetField(4))
        topics.SetField(-1, "x")
        topics.SetField(4, "x")
        Assert.Equal({"1", "News", "", ""}, topics.Values.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub Job6_WritePastTheEndOfDataIsRefusedUntilARecordIsAdded()
        Dim topics = Open(Of TopicSubscription)("empty.dat")
        Assert.True(topics.Sorter.Reset())
        Assert.True(topics.Sorter.AddColumn(TopicSubscription.eField.Topic, 20))
        Assert.True(topics.Sorter.ExportColumns())
        Assert.True(topics.Sorter.BuildFromWidths())
        Assert.False(topics.Cursors.Find("News"))
        topics.SetField(TopicSubscription.eField.Topic, "News")
        Assert.Null(topics.Values)
        AddRecord(topics, "1")
        topics.SetField(TopicSubscription.eField.Topic, "News")
        Assert.Equal({"News"}, Rows(topics, TopicSubscription.eField.Topic))
    End Sub

    <Fact>
    Public Sub Job6_MissingFileFailsTheRead()
        Dim topics = Open(Of TopicSubscription)("missing.dat")
        Assert.Throws(Of InvalidOperationException)(Function() topics.CompactFile())
        Assert.NotNull(topics.ErrorHandler.GetLastException())
        Assert.Equal(0, topics.GetCursor())
    End Sub

    <Fact>
    Public Sub Job6_CsvTableIsReadOnly()
        Dim topics = Open(Of TopicSubscription)("topics.csv")
        topics.FileInfo.SetKind(Table.SchemaKind.Csv)
        AddRecord(topics, "1", "News")
        Assert.Equal(-1, topics.Repair())
        Assert.Equal(StringTable.GetString(-1894285496), topics.ErrorHandler.GetLastException().Message)
        Assert.False(System.IO.File.Exists(topics.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & topics.FileInfo.GetFileName()))
    End Sub

End Class
