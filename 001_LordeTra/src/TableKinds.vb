''' <summary>
''' The nested enumerations of Table that its callers name. Several files name one kind under a
''' name of their own; such names are given the value of the kind they stand for.
''' </summary>
Partial Public Class Table

    ''' <summary>
    ''' The kind of source a table reads and writes. Delimited, Csv and Lines are text files that
    ''' DataTransfer reads and writes itself; the database kinds go through OLE DB.
    ''' </summary>
    Public Enum SchemaKind As Integer
        None = 0
        ''' <summary>Comma separated values, read only.</summary>
        Csv = 1
        CsvFile = Csv
        ''' <summary>One field per line.</summary>
        Lines = 2
        Text = Lines
        TextFile = Lines
        Xml = 3
        XmlFile = Xml
        Html = 4
        ''' <summary>A gzip file written by FileExporter.SaveCompressed.</summary>
        Compressed = 5
        ''' <summary>
        ''' The program's own table file: fields and records end in marker characters. The
        ''' column registries set this kind by its number, 6.
        ''' </summary>
        Delimited = 6
        DataFile = Delimited
        Standard = Delimited
        dick = Delimited
        Ini = Delimited
        Excel = 7
        ExcelFile = Excel
        DBase = 8
        Access = 9
        Database = 10
        DatabaseFile = 11
        SqlServer = 12
        OleDb = 13
        Odbc = 14
    End Enum

    ''' <summary>The languages FieldTemplate labels its output for.</summary>
    Public Enum OutputLanguage As Integer
        html4
        xhtml
        php
        asp
        aspvb
        vb
        cs
        sql
        vbscript
        javascript
        wikimedia
        yml
    End Enum

    ''' <summary>How ListViewBinder moves through the selected items.</summary>
    Public Enum MoveDirection As Integer
        [Next] = 0
        Reset = 1
    End Enum

    ''' <summary>The index of the field a column sorts by; -1 when it sorts by none.</summary>
    Public Enum SelectionKey As Integer
        None = -1
    End Enum

    ''' <summary>The kind of a sort key column, taken from its FieldType by SortKeyBuilder.</summary>
    Public Enum ColumnKind As Integer
        None = 0
        Character = 1
        Currency = 2
        Decimal_ = Currency
        Numeric = 3
        SmallInt = 4
        Tiny = 5
        DateTime = 6
        Date_ = DateTime
    End Enum

End Class
