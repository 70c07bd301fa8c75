Imports telmeLor

''' <summary>
''' A short program on the telmeLor table engine: it defines a table, writes a TAB file, reads
''' the file into a second table, sorts it by salary and looks a salary up.
''' Run: mono telmeLorExample.exe [folder]   (the folder defaults to the temp folder)
''' </summary>
Module Example

    Enum Fld
        ID
        Name
        Salary
    End Enum

    ' Defines the staff table on Folder\staff.tab.
    Function Staff(ByVal Folder As String) As CyviTia
        Dim t As New CyviTia()
        t.Debug.DebugMode = False   ' errors come back to the caller, no message boxes
        For Each f As Fld In [Enum].GetValues(GetType(Fld))
            t.Setup(f) = f.ToString()
        Next
        t.DB.DBFormat = CyviTia.dbFormat.TAB
        t.DB.PathName = Folder
        t.DB.FileName = "staff.tab"
        t.Setup.Close()
        Return t
    End Function

    Sub Main(ByVal args As String())
        Dim folder As String = If(args.Length > 0, args(0), Path.GetTempPath())

        Dim w As CyviTia = Staff(folder)
        For Each row As String In {"1,Ann,1200", "2,Bob,75", "3,Cleo,900.5"}
            w.Data.Add()
            For i As Integer = 0 To 2
                w(i) = row.Split(","c)(i)
            Next
        Next
        w.Write()

        Dim t As CyviTia = Staff(folder)
        Console.WriteLine("Read {0} rows from {1}", t.Read(), Path.Combine(folder, "staff.tab"))
        t.Setup.SetFieldType(Fld.Salary) = CyviTia.DataType.Currency
        t.Sort.Initialize()
        t.Sort.Add(Fld.Salary, 0)
        t.Sort.SetLookup()
        t.Sort.Sort()
        For i As Integer = 0 To t.Count - 1
            t.Index = i
            Console.WriteLine("{0,-6}{1,8}", t(Fld.Name), t(Fld.Salary))
        Next
        If t.Lookup.Lookup("900.5") Then Console.WriteLine("Salary 900.5 is paid to " & t(Fld.Name))
    End Sub

End Module
