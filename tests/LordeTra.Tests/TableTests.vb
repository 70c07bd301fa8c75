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

    ''' <summary>A table of the given schema class pointed at a file of the temporary folder.</summary>
    Private Function Open(Of T As {Table, New})(ByVal name As String) As T
        Dim table As New T()
        table.ErrorHandler.SetReportErrors(False)
        table.FileInfo.dsp(Path.Combine(_folder, "data", name))
        Return table
    End Function

    ''' <summary>Appends a record the way the program does (Counters.dut, then SetValue).</summary>
    Private Shared Sub AddRecord(ByVal table As Table, ParamArray values As String())
        Assert.True(table.Counters.dut())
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

End Class
