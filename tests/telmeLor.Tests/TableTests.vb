Imports System.Text
Imports System.Windows.Forms
Imports telmeLor
Imports System.Linq

''' <summary>
''' One test per job of the telmeLor library, called as a program calls it. Every table has its
''' debug mode off, so errors come back as exceptions or return values, never as message boxes.
''' </summary>
Public Class TableTests
    Implements IDisposable

    Public Enum F
        ID
        Name
        Dept
        Salary
    End Enum

    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "telmeLor_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly FS As String = ChrW(253)
    Private Shared ReadOnly RS As String = ChrW(254)

    Public Sub New()
        Directory.CreateDirectory(Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Dir, True)
    End Sub

    ' Defines a table of the F fields (or the given names) on a file in Dir, as a program does.
    Private Function NewTable(ByVal File As String, ByVal Format As CyviTia.dbFormat, Optional ByVal Names As String() = Nothing) As CyviTia
        Dim t As New CyviTia()
        t.Debug.DebugMode = False
        If Names Is Nothing Then Names = [Enum].GetNames(GetType(F))
        For i As Integer = 0 To Names.Length - 1
            t.Setup(i) = Names(i)
        Next
        t.DB.DBFormat = Format
        t.DB.PathName = Dir
        t.DB.FileName = File
        Assert.True(t.Setup.Close())
        Return t
    End Function

    Private Shared Sub AddRow(ByVal t As CyviTia, ByVal ParamArray Values As String())
        Assert.True(t.Data.Add())
        For i As Integer = 0 To Values.Length - 1
            t(i) = Values(i)
        Next
    End Sub

    Private Shared Function Rows(ByVal t As CyviTia, ByVal Field As Integer) As String
        Dim s As New List(Of String)
        For i As Integer = 0 To t.DataHolder.Count - 1
            t.Index = i
            s.Add(t(Field))
        Next
        Return String.Join(",", s)
    End Function

    Private Function Staff() As CyviTia
        Dim t As CyviTia = NewTable("staff.tab", CyviTia.dbFormat.TAB)
        AddRow(t, "3", "Cleo", "Sales", "900.5")
        AddRow(t, "1", "ann", "IT", "1200")
        AddRow(t, "2", "Bob", "Sales", "75")
        AddRow(t, "4", "Dan", "IT", "1200")
        Return t
    End Function

    <Fact>
    Public Sub DefineTable_MapsUnderscoresAndRefusesSecondClose()
        Dim t As CyviTia = NewTable("def.tab", CyviTia.dbFormat.TAB, {"Cust_Name", "_1st", "Odd__Name"})
        AddRow(t, "a", "b", "c")
        Assert.Equal(0, t.Write())
        Dim header As String = File.ReadAllText(Path.Combine(Dir, "def.tab")).Split(RS(0))(0)
        Assert.Equal("Cust.Name" & FS & "1st" & FS & "Odd_Name" & FS, header)
        Assert.Throws(Of InvalidOperationException)(Function() t.Setup.Close())
    End Sub

    <Fact>
    Public Sub ReadTab_PlainFileInAnyColumnOrder()
        File.WriteAllText(Path.Combine(Dir, "in.tab"), "SALARY" & FS & "NAME" & FS & "ID" & FS & "DEPT" & FS & RS &
                          "10" & FS & "Ann" & FS & "1" & FS & "IT" & FS & RS & "20" & FS & ChrW(321) & "ukasz" & FS & "2" & FS & FS & RS)
        Dim t As CyviTia = NewTable("in.tab", CyviTia.dbFormat.TAB)
        Assert.Equal(2, t.Read())
        Assert.Equal(2, t.Count)
        Assert.Equal("Ann," & ChrW(321) & "ukasz", Rows(t, F.Name))
        Assert.Equal("IT,", Rows(t, F.Dept))
        Assert.Equal("10,20", Rows(t, F.Salary))
        ' A read limit of one record reads one
        Dim one As CyviTia = NewTable("in.tab", CyviTia.dbFormat.TAB)
        one.DB.ReadOptions.MaxRecords = 1
        Assert.Equal(1, one.Read())
    End Sub

    <Fact>
    Public Sub ReadTab_GzipFile()
        Using fsOut As New FileStream(Path.Combine(Dir, "in.tgz"), FileMode.Create),
              gz As New Compression.GZipStream(fsOut, Compression.CompressionMode.Compress),
              w As New StreamWriter(gz)
            w.Write("ID" & FS & "NAME" & FS & "DEPT" & FS & "SALARY" & FS & RS & "7" & FS & "Zoe" & FS & "HR" & FS & "5" & FS & RS)
        End Using
        Dim t As CyviTia = NewTable("in.tgz", CyviTia.dbFormat.TAB)
        t.DB.UseCompression = True
        Assert.Equal(1, t.Read())
        t.Index = 0
        Assert.Equal("Zoe", t(F.Name))
    End Sub

    <Fact>
    Public Sub ReadTab_EncryptedFieldsRoundTrip()
        Dim t As CyviTia = Staff()
        t.DB.UseCompression = True
        t.DB.UseEncryption = True
        t.Index = 0
        t(F.Name) = "Cl" & FS & "eo" & RS & "!"
        Assert.Equal(0, t.Write())
        Dim raw As String
        Using gz As New Compression.GZipStream(File.OpenRead(Path.Combine(Dir, "staff.tab")), Compression.CompressionMode.Decompress),
              r As New StreamReader(gz)
            raw = r.ReadToEnd()
        End Using
        Assert.DoesNotContain("Sales", raw)
        Dim u As CyviTia = NewTable("staff.tab", CyviTia.dbFormat.TAB)
        u.DB.UseCompression = True
        u.DB.UseEncryption = True
        Assert.Equal(4, u.Read())
        Assert.Equal("Cl" & FS & "eo" & RS & "!,ann,Bob,Dan", Rows(u, F.Name))
        Assert.Equal("900.5,1200,75,1200", Rows(u, F.Salary))
    End Sub

    <Fact>
    Public Sub ReadCsvAndText()
        File.WriteAllText(Path.Combine(Dir, "in.csv"), "ID,""NAME"",DEPT,SALARY" & vbCrLf & "1,""Smith, Ann"",IT,10" & RS & "2,Bob,,20" & RS)
        Dim c As CyviTia = NewTable("in.csv", CyviTia.dbFormat.CSV)
        Assert.Equal(2, c.Read())
        Assert.Equal("Smith, Ann,Bob", Rows(c, F.Name))
        Assert.Equal("10,20", Rows(c, F.Salary))

        File.WriteAllText(Path.Combine(Dir, "in.txt"), "first line" & RS & "second, line" & RS)
        Dim t As CyviTia = NewTable("in.txt", CyviTia.dbFormat.TEXT, {"Line"})
        Assert.Equal(2, t.Read())
        Assert.Equal("first line,second, line", Rows(t, 0))
    End Sub

    <Fact>
    Public Sub RowsInMemory_AddInsertDeleteCopyRestoreClear()
        Dim t As CyviTia = Staff()
        Assert.Equal(4, t.Count)
        t.Index = 1
        Assert.True(t.Data.InsertBeforeIndex(True))
        Assert.Equal(5, t.Count)
        t(F.Name) = "Ann2"
        Assert.Equal("Cleo,Ann2,ann,Bob,Dan", Rows(t, F.Name))
        t.Index = 0
        Assert.True(t.Data.DeleteAtIndex())
        Assert.True(t.Data.ReIndex())
        Assert.Equal("Ann2,ann,Bob,Dan", Rows(t, F.Name))
        t.Index = 3
        Assert.True(t.Data.CopyAndAdd())
        t(F.ID) = "5"
        Assert.Equal("1,1,2,4,5", Rows(t, F.ID))

        t.Index = 2
        Assert.True(t.Data.SaveIndexedData())
        t(F.Name) = "changed"
        Assert.True(t.Data.RestoreIndexedData())
        t.Index = 2
        Assert.Equal("Bob", t(F.Name))

        Dim other As CyviTia = NewTable("o.tab", CyviTia.dbFormat.TAB, {"Salary", "Name", "Extra"})
        AddRow(other, "99", "Copied", "x")
        t.Index = 0
        Assert.True(t.Data.CopyFieldsSameName(other))
        Assert.Equal("Copied|99|1", t(F.Name) & "|" & t(F.Salary) & "|" & t(F.ID))

        t.Data.Clear(False)
        Assert.Equal(0, t.Count)
        Assert.Equal(0, t.DataHolder.Count)
    End Sub

    <Fact>
    Public Sub Write_ReplacesTabAndTextFiles()
        Dim p As String = Path.Combine(Dir, "staff.tab")
        File.WriteAllText(p, "old")
        Dim t As CyviTia = Staff()
        Assert.Equal(0, t.Write())
        Dim u As CyviTia = NewTable("staff.tab", CyviTia.dbFormat.TAB)
        Assert.Equal(4, u.Read())
        Assert.Equal("Cleo,ann,Bob,Dan", Rows(u, F.Name))

        File.WriteAllText(Path.Combine(Dir, "out.txt"), "old")
        Dim x As CyviTia = NewTable("out.txt", CyviTia.dbFormat.TEXT, {"Line"})
        AddRow(x, "one")
        AddRow(x, "two")
        Assert.Equal(0, x.Write())
        Dim y As CyviTia = NewTable("out.txt", CyviTia.dbFormat.TEXT, {"Line"})
        Assert.Equal(2, y.Read())
        Assert.Equal("one,two", Rows(y, 0))
    End Sub

    <Fact>
    Public Sub Merge_TwoTablesInOneGzipFile()
        Dim a As CyviTia = Staff()
        Dim b As CyviTia = NewTable("b.tab", CyviTia.dbFormat.TAB, {"Code", "Label"})
        AddRow(b, "X", "Ex")
        AddRow(b, "Y", "Why")
        Dim w As CyviTia = NewTable("all.mrg", CyviTia.dbFormat.TAB, {"Merged"})
        Assert.Equal(0, w.WriteMerged(a))
        Assert.Equal(0, w.WriteMerged(b))
        Assert.True(w.WriteMergeClose())

        Dim a2 As CyviTia = NewTable("a2", CyviTia.dbFormat.TAB)
        Dim b2 As CyviTia = NewTable("b2", CyviTia.dbFormat.TAB, {"Code", "Label"})
        Dim r As CyviTia = NewTable("all.mrg", CyviTia.dbFormat.TAB, {"Merged"})
        Assert.Equal(4, r.ReadMerge(a2))
        Assert.Equal(2, r.ReadMerge(b2))
        Assert.True(r.ReadMergeClose())
        Assert.Equal("Cleo,ann,Bob,Dan", Rows(a2, F.Name))
        Assert.Equal("Ex,Why", Rows(b2, 1))
    End Sub

    <Fact>
    Public Sub SortAndLookup_ByTypedKeys()
        Dim t As CyviTia = Staff()
        t.Setup.SetFieldType(F.Salary) = CyviTia.DataType.Currency
        t.Setup.SetFieldType(F.ID) = CyviTia.DataType.SmallInt
        ' Two fields: department, then salary as a number (75 before 900.5 before 1200)
        Assert.True(t.Sort.Initialize())
        t.Sort.Add(F.Dept, 0)
        t.Sort.Add(F.Salary, 0)
        t.Sort.Sort_By = SortOrder.Ascending
        Assert.True(t.Sort.Sort())
        Assert.Equal("ann,Dan,Bob,Cleo", Rows(t, F.Name))
        ' Descending, case sensitive text: upper case sorts before lower case
        t.Sort.Initialize()
        t.Sort.Add(F.Name, 0)
        t.Sort.CaseSensitive = True
        t.Sort.Sort_By = SortOrder.Descending
        t.Sort.Sort()
        Assert.Equal("Dan,Cleo,Bob,ann", Rows(t, F.Name))
        t.Sort.CaseSensitive = False

        ' Lookup by a currency key, every match in turn, and through the async cursor
        t.Sort.Initialize()
        t.Sort.Add(F.Salary, 0)
        t.Sort.SetLookup()
        t.Sort.Sort()
        Assert.True(t.Lookup.Lookup("900.50"))
        Assert.Equal("Cleo", t(F.Name))
        Assert.False(t.Lookup.Lookup("901"))
        t.Lookup.Initialize()
        Assert.True(t.Lookup.LookupMultiKey("1200"))
        Dim first As String = t(F.Name)
        Assert.True(t.Lookup.LookupMultiKey("1200"))
        Assert.Equal("ann,Dan", String.Join(",", {first, t(F.Name)}.OrderBy(Function(s) s)))
        Assert.False(t.Lookup.LookupMultiKey("1200"))
        t.Index = 0
        Assert.True(t.Lookup.AsyncLookup("75"))
        Assert.Equal("Bob", t.AsyncField(F.Name))
        Assert.Equal(0, t.Index)

        ' A case-sensitive lookup finds a lower-case key
        t.Sort.Initialize()
        t.Sort.Add(F.Name, 0)
        t.Sort.CaseSensitive = True
        t.Sort.SetLookup()
        t.Sort.Sort()
        Assert.True(t.Lookup.Lookup("ann"))
        Assert.Equal("1", t(F.ID))
        Assert.True(t.Lookup.AsyncLookup("ann"))
        t.Sort.CaseSensitive = False

        ' Lookup from another table's current row, on a SmallInt key (10 digits wide)
        t.Sort.Initialize()
        t.Sort.Add(F.ID, 0)
        t.Sort.SetLookup()
        t.Sort.Sort()
        Dim keys As CyviTia = NewTable("k.tab", CyviTia.dbFormat.TAB, {"Num"})
        keys.Setup.SetFieldType(0) = CyviTia.DataType.SmallInt
        AddRow(keys, "4")
        keys.Sort.Initialize()
        keys.Sort.Add(0, 0)
        keys.Sort.SetLookup()
        keys.Sort.Sort()
        keys.Index = 0
        Assert.True(t.Lookup.Lookup(keys))
        Assert.Equal("Dan", t(F.Name))

        ' Negative numbers sort before zero and the positives, and their keys are found
        Dim nums As CyviTia = NewTable("n.tab", CyviTia.dbFormat.TAB, {"Num"})
        nums.Setup.SetFieldType(0) = CyviTia.DataType.SmallInt
        For Each n As String In {"3", "-1", "0", "-5"}
            AddRow(nums, n)
        Next
        nums.Sort.Initialize()
        nums.Sort.Add(0, 0)
        nums.Sort.SetLookup()
        nums.Sort.Sort()
        Assert.Equal("-5,-1,0,3", Rows(nums, 0))
        Assert.True(nums.Lookup.Lookup("-1"))
        Assert.Equal("-1", nums(0))
    End Sub

    <Fact>
    Public Sub CompressedSaveAndLoad()
        Dim t As CyviTia = Staff()
        t.DB.FileName = "c.tgz"
        Assert.True(New a_cyviTiaCompress(t).WriteCompressed())
        Dim u As CyviTia = NewTable("c.tgz", CyviTia.dbFormat.TAB)
        Assert.Equal(4, New a_cyviTiaCompress(u).ReadCompressed())
        Assert.Equal(4, u.Count)
        Assert.Equal("Cleo,ann,Bob,Dan", Rows(u, F.Name))
        Assert.Equal("Sales,IT,Sales,IT", Rows(u, F.Dept))
    End Sub

    <Fact>
    Public Sub ErrorReporting_DebugModeOffKeepsTheException()
        File.WriteAllText(Path.Combine(Dir, "bad.tab"), "ID" & FS & "NAME" & FS & RS & "1" & FS & "a" & FS & RS)
        Dim t As CyviTia = NewTable("bad.tab", CyviTia.dbFormat.TAB)
        Assert.False(t.Debug.DebugMode)
        Assert.Equal(-1, t.Read())
        Assert.Contains("DEPT", t.Debug.Exception.Message.ToUpper)
        t.DB.DBFormat = CyviTia.dbFormat.CSV
        Assert.Equal(-1, t.Write())
        Assert.Contains("CSV", t.Debug.Exception.Message)
        t.Setup.MergedDatabase = True
        t.DB.DBFormat = CyviTia.dbFormat.XLS
        Assert.Equal(-1, t.Write())
        Assert.Contains("WriteMerge", t.Debug.Exception.Message)
    End Sub

    ' A list view whose column headers can be clicked from a test.
    Private Class ClickableListView
        Inherits ListView
        Public Sub ClickColumn(ByVal Column As Integer)
            OnColumnClick(New ColumnClickEventArgs(Column))
        End Sub
    End Class

    <Fact>
    Public Sub ListView_LoadFindSelectAndColumnSort()
        Dim t As CyviTia = Staff()
        t.Setup.SetFieldType(F.Salary) = CyviTia.DataType.Double_
        Using frm As New Form(), lv As New ClickableListView(), menu As New ContextMenuStrip(), flagView As New ListView()
            frm.Controls.Add(lv)
            frm.Show()
            t.ListView.MyListview = lv
            t.ListView.ContextMenu = menu
            t.ListView.Setup.ColAlias(F.Name) = "Who"
            t.ListView.Setup.SetColumnWidth(F.Dept) = 33
            t.ListView.Setup(F.Salary) = "0.00"
            t.ListView.Load()
            Assert.Equal(4, t.ListView.Count)
            Assert.Equal("Who", lv.Columns(F.Name).Text)
            Assert.Equal(33, lv.Columns(F.Dept).Width)
            Assert.Equal("900.50", lv.Items(0).SubItems(F.Salary).Text)
            Assert.True(menu.Enabled)

            Assert.Equal(2, t.ListView.FindIndex(F.Name, "Bob", False))
            Assert.Equal(1, t.ListView.FindListViewIndex(F.Name, "ANN", True))
            Assert.Equal(-1, t.ListView.FindListViewIndex(F.Name, "ANN", False))
            Assert.Equal(2, t.ListView.SetSelectionAtListViewIndex(2))
            Assert.Equal("Bob", t.ListView.GetSelectedField(F.Name))
            Assert.Equal(2, t.ListView.GetSelectedIndexes(CyviTia.Selection_Type.Single_Selection))
            t.Index = 3
            Assert.Equal("Dan", t.ListView.SetSelectionAtIndex(CyviTia.Selection_Type.Single_Selection).SubItems(F.Name).Text)
            Assert.Equal(3, t.ListView.GetSelectedPosition)

            ' A click on the salary header sorts by number, highest first
            lv.ClickColumn(F.Salary)
            Assert.Equal("1200.00,1200.00,900.50,75.00", String.Join(",", lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(F.Salary).Text)))

            t.ListView.LoadUsingKey(F.Dept, "IT")
            Assert.Equal("ann,Dan", String.Join(",", lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(F.Name).Text)))
            t.ListView.LoadUsingKey(F.Dept, "none")
            Assert.Equal(0, lv.Items.Count)
            Assert.False(menu.Enabled)

            ' Pages of three: the last page holds the one record left
            Assert.Equal(0, t.ListView.Load(0, 3))
            Assert.Equal(0, t.ListView.Load(3, 3))
            Assert.Equal(4, lv.Items.Count)

            ' A formatted Boolean field shows its value
            Dim flags As CyviTia = NewTable("flags.tab", CyviTia.dbFormat.TAB, {"Flag"})
            AddRow(flags, "true")
            flags.Setup.SetFieldType(0) = CyviTia.DataType.Boolean_
            flags.ListView.MyListview = flagView
            flags.ListView.Setup(0) = "x"
            Assert.Equal(0, flags.ListView.Load())
            Assert.Equal("True", flagView.Items(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub Progress_ShownWhileWritingReadingAndLoading()
        Dim t As CyviTia = NewTable("p.tab", CyviTia.dbFormat.TAB)
        For i As Integer = 1 To 60
            AddRow(t, i.ToString, "n" & i, "d", "1")
        Next
        Dim u As CyviTia = NewTable("p.tab", CyviTia.dbFormat.TAB)
        Using frm As New Form(), bar As New ProgressBar(), lbl As New Label(), lv As New ListView()
            frm.Controls.AddRange({bar, lbl, lv})
            ' The write steps the bar up to its Maximum, never past it.
            t.Progress.ProgressForm = frm
            t.Progress.ProgressBar = bar
            Assert.Equal(0, t.Write())
            Assert.Equal(60, bar.Maximum)
            Assert.Equal(60, bar.Value)

            u.Progress.ProgressForm = frm
            u.Progress.ProgressBar = bar
            Assert.Equal(60, u.Read())
            Assert.Equal(61, bar.Maximum)
            Assert.InRange(bar.Value, 50, 60)

            u.Progress.ProgressLabel = lbl
            lbl.Text = "{0} of {1}"
            u.ListView.MyListview = lv
            u.ListView.Load()
            Assert.Equal(bar.Maximum, bar.Value)
            Assert.Equal("60 of 60", lbl.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Pdf_TextOfAFlateCompressedPage()
        Dim content As Byte() = Encoding.ASCII.GetBytes("BT /F1 12 Tf 72 712 Td (Hello PDF World) Tj ET")
        Dim packed As Byte()
        Using ms As New MemoryStream()
            Using z As New Ionic.Zlib.ZlibStream(ms, Ionic.Zlib.CompressionMode.Compress)
                z.Write(content, 0, content.Length)
            End Using
            packed = ms.ToArray()
        End Using
        Dim pdf As New MemoryStream()
        Dim offsets As New List(Of Long)
        Dim put As Action(Of String) = Sub(s As String)
                                           Dim b As Byte() = Encoding.ASCII.GetBytes(s)
                                           pdf.Write(b, 0, b.Length)
                                       End Sub
        put("%PDF-1.4" & vbLf)
        For Each obj As String In {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                                   "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Contents 4 0 R >>"}
            offsets.Add(pdf.Position)
            put((offsets.Count) & " 0 obj" & vbLf & obj & vbLf & "endobj" & vbLf)
        Next
        offsets.Add(pdf.Position)
        put("4 0 obj" & vbLf & "<< /Length " & packed.Length & " /Filter /FlateDecode >>" & vbLf & "stream" & vbLf)
        pdf.Write(packed, 0, packed.Length)
        put(vbLf & "endstream" & vbLf & "endobj" & vbLf)
        Dim xref As Long = pdf.Position
        put("xref" & vbLf & "0 5" & vbLf & "0000000000 65535 f " & vbLf)
        For Each o As Long In offsets
            put(o.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        put("trailer" & vbLf & "<< /Size 5 /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        Dim p As String = Path.Combine(Dir, "t.pdf")
        File.WriteAllBytes(p, pdf.ToArray())
        Assert.Contains("Hello PDF World", New cls_idxPDF().GetPDF(p))
    End Sub

    <Fact>
    Public Sub OleDbStatements_SelectInsertUpdateText()
        Dim t As CyviTia = Staff()
        ' What GetDatabaseSchema would have read: ID a long, Salary currency, Dept nullable
        t.Setup.FieldMaps.DataType(F.ID) = CyviTia.DataType.Numeric
        t.Setup.FieldMaps.DataType(F.Salary) = CyviTia.DataType.Currency
        t.Setup.FieldMaps.FieldNoNulls(F.Dept) = CyviTia.Schema_Allow_Nulls.NullAllowed
        t.DB.DBFormat = CyviTia.dbFormat.MDB
        t.DB.TableName = "Staff"
        t.DB.SQLJoinStmt = "Staff"
        t.DB.SQLFollowing = "Where [Dept] = 'IT'"
        Assert.Equal("Select [ID], [Name], [Dept], [Salary] From Staff Where [Dept] = 'IT'", t.IO.MakeSelect())
        t.Index = 2
        t(F.Name) = "O'Neil"
        t(F.Dept) = ""
        Assert.Equal("Insert into Staff ([ID], [Name], [Dept], [Salary]) Values (2.00, 'O''Neil', NULL, 75.00)", t.IO.MakeInsert())
        Assert.True(t.Update.AddUpdateKey(F.ID))
        Assert.Equal("Update Staff set [ID] = 2.00, [Name] = 'O''Neil', [Dept] = NULL, [Salary] = 75.00 Where [ID] = 2.00", t.IO.MakeUpdate())
        ' A culture with a decimal comma writes the same numbers
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Contains("75.00)", t.IO.MakeInsert())
            Assert.Contains("[Salary] = 75.00", t.IO.MakeUpdate())
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

End Class
