' Writes edited in-memory rows back to an OLE DB database as one UPDATE statement per row, and
' sorts a WinForms ListView by typed column values. UpdateDb checks the setup and makes sure a
' table schema is loaded. It then walks cyviTia.DataHolder, pointing cyviTia.Index and
' cyviTia.DataRow at each row so MakeUpdate can build its SQL, and runs that SQL on the shared
' OleDBCmd. _lvwColumnSorter is wired to a ListView's column click: each click picks the field
' type of that column and the order stored on its _TypedListViewColumnHeader, then starts a sort
' that calls Compare for pairs of items. Errors are passed to cyviTiaException, after which the
' methods return -1 or a default value.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Partial Friend Class a_cyviTia_IO : Implements IDisposable
    ''' <summary>
    ''' UpdateDb opens and closes this connection itself unless cyviTia.ConnectionInitialized is
    ''' True; in that case it may open it but leaves it open.
    ''' </summary>
    Friend OleDbConnection As OleDbConnection
    Friend cyviTia As CyviTia

    ''' <summary>
    ''' Reused for every UPDATE, and UpdateDb sets its Connection and CommandText each time, so it
    ''' must exist before UpdateDb runs.
    ''' </summary>
    Private OleDBCmd As OleDbCommand

    ''' <summary>
    ''' Treats any mapped field name containing a dot as table-qualified, e.g. "Orders.Qty". Returns
    ''' True at the first such name, and False when none is found or reading the map fails.
    ''' </summary>
    Private Function MultiTableSQL() As Boolean
        Try
            For iCount As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                With cyviTia.Setup.FieldMap.DbFields(iCount)
                    If .Contains(".") Then
                        MultiTableSQL = True
                        Exit Function
                    End If
                End With
            Next
        Catch ex As Exception
            cyviTiaException(ex, "")
            MultiTableSQL = False
        End Try
    End Function

    ''' <summary>
    ''' On any failure it logs through cyviTiaException and returns -1. On success, or when
    ''' DataIsInvalid stops it early, no value is assigned, so the Integer default 0 comes back.
    ''' With AtIndex True only the row at cyviTia.Index is processed and progress reporting is
    ''' skipped.
    ''' </summary>
    Friend Function UpdateDb(Optional ByVal AtIndex As Boolean = False) As Integer
        Dim UpdateSQLString As String = ""
        Try
            ' ************************************************************************************************************
            ' Requirements for cyviTia.Update and UpdateAtIndex
            '   1. If DestinationTable is not set, then database connection must be initialized cyviTia.DB.InitConnection
            '   2. Mulit-table sql statements are not supported.  If more than one unique database table name is specified for an update sql statement return an execption.
            '   3. Text, Dbase, and Excel formats are not supported for UpdateAtIndex and Update.
            '   4. At least one update key is required for an update.  cyviTia.Update.AddKey() 
            ' ************************************************************************************************************
            If DataIsInvalid() Then Exit Function
            ' A Throw inside this Try goes to the Catch below, which logs and returns -1; the
            ' format and key checks work the same way.
            If MultiTableSQL() Then
                Throw New InvalidOperationException("cyviTia.Update does not function when more than one table is specified.")
            End If
            ' ************************************************************************************************************
            Select Case cyviTia.DB.DBFormat
                ' These formats fall through with no action; any other DBFormat is refused.
                Case CyviTia.dbFormat.JET_OLEDB_4_0, CyviTia.dbFormat.MDB, CyviTia.dbFormat.XLS, CyviTia.dbFormat.DBF
                Case Else : Throw New InvalidOperationException("cyviTia.Update and cyviTia.UpdateAtIndex must have JET, MDB, XLS, DBF formats. Text based formats are not supported.")
            End Select
        Catch ex As Exception
            cyviTiaException(ex, "")
            UpdateDb = -1 : Exit Function
        End Try

        Try
            ' Nothing and an empty collection are tested on separate lines so Count is never read
            ' on Nothing.
            If cyviTia.Update.UpdateKeys Is Nothing Then Throw New InvalidOperationException("cyviTia.Update and cyviTia.UpdateAtIndex must have a database key specified. Use cyviTia.Update.AddUpdateKey = ""KeyField""")
            If cyviTia.Update.UpdateKeys.Count = 0 Then Throw New InvalidOperationException("cyviTia.Update and cyviTia.UpdateAtIndex must have a database key specified. Use cyviTia.Update.AddUpdateKey = ""KeyField""")
        Catch ex As Exception
            cyviTiaException(ex, "")
            UpdateDb = -1 : Exit Function
        End Try

        Try
            ' ************************************************************************************************************
            If Not cyviTia.ConnectionInitialized Then
                ' ************************************************************************************************************
                ' Destination table not specified; - update table schema
                ' ************************************************************************************************************
                If OleDbConnection.State = ConnectionState.Closed Then OleDbConnection.Open()
                ' If the schema read fails, the connection is closed here and -1 is returned
                ' without calling cyviTiaException.
                If Not cyviTia.Schema.GetDatabaseSchema() Then UpdateDb = -1 : OleDbConnection.Close() : Exit Function
                ' Closed after the schema read; it is reopened just below for the updates.
                OleDbConnection.Close()
            End If
            ' ************************************************************************************************************
            OleDBCmd.Connection = OleDbConnection
            ' A caller-initialised connection may already be open, so Open is called only from the
            ' Closed state.
            If OleDbConnection.State = ConnectionState.Closed Then OleDbConnection.Open()
            ' ************************************************************************************************************
            ' Setup micro Progress Bar 
            ' ************************************************************************************************************
            Dim NumUpdateStmts As Integer = 0
            ' Counts the rows whose DataUpdated marker is set; this total scales the progress bar
            ' in the first pass.
            For iCount As Integer = 0 To cyviTia.DataUpdated.Count - 1
                If Not cyviTia.DataUpdated.Item(iCount) Is Nothing Then
                    NumUpdateStmts += 1
                End If
            Next
            ' Zero means no progress updates. pbSetup returns a row interval, e.g. a step of 10
            ' refreshes the bar at rows 0, 10, 20 and so on.
            Dim ProgresStep As Integer = 0
            If Not AtIndex And Not cyviTia.Progress.ProgressForm Is Nothing Then
                ProgresStep = pbSetup(NumUpdateStmts)
            End If

            LookupPerformed = False
            ' The default range is the whole DataHolder; AtIndex narrows it to Index up to Index +
            ' 1, e.g. Index 4 processes only row 4.
            Dim EndIndex As Integer = cyviTia.DataHolder.Count
            Dim iCount1 As Integer = 0
            If AtIndex Then
                iCount1 = cyviTia.Index
                EndIndex = cyviTia.Index + 1
            End If
            Dim iIncrement1 As Integer = 0

            ' Update all records that have been composed with cyviTia.DataRow = 
            For iCount As Integer = iCount1 To EndIndex - 1
                ' Only rows marked with cyviTia_Index_Updated are written in this pass. AndAlso
                ' keeps the comparison from being evaluated on a Nothing marker.
                If Not cyviTia.DataUpdated(iCount) Is Nothing AndAlso cyviTia.DataUpdated(iCount) = Constants.cyviTia_Index_Updated Then
                    ' MakeUpdate works on the current row, so Index and DataRow must be set before
                    ' it is called.
                    cyviTia.Index = iCount
                    iIncrement1 += 1
                    cyviTia.DataRow = CType(cyviTia.DataHolder(iCount), a_cyviTiaSet)

                    If ProgresStep > 0 And Not AtIndex Then
                        ' The bar advances by the count of updated rows written so far
                        ' (iIncrement1) out of NumUpdateStmts, while the Mod test uses the
                        ' DataHolder position.
                        If iCount Mod ProgresStep = 0 Then PbUpdate(iIncrement1, NumUpdateStmts, False)
                    End If

                    Try
                        UpdateSQLString = MakeUpdate()
                    Catch ex As Exception
                        cyviTiaException(ex, "")
                        Return -1
                    End Try
                    OleDBCmd.CommandText = UpdateSQLString
                    Try
                        ' Only OleDbException is caught here; any other exception reaches the
                        ' outer Catch, which also returns -1.
                        OleDBCmd.ExecuteNonQuery()
                    Catch ex As OleDb.OleDbException
                        cyviTiaException(ex, "")
                        Return -1
                    End Try
                End If
            Next

            ' Rebuilds the single-row range from cyviTia.Index. In this mode the first pass only
            ' ever sets Index to the value it already had, so the same row is used.
            If AtIndex Then
                iCount1 = cyviTia.Index
                EndIndex = cyviTia.Index + 1
            End If

            ' Second pass over the same range. Each row is written unless the field numbered
            ' SkipFieldIsBlank is empty; -1 turns that check off, and no DataUpdated marker is
            ' consulted here.
            For iCount As Integer = iCount1 To EndIndex - 1
                cyviTia.DataRow = CType(cyviTia.DataHolder(iCount), a_cyviTiaSet)
                Dim WriteSet As Boolean = True
                If cyviTia.DB.WriteOptions.SkipFieldIsBlank <> -1 Then
                    cyviTia.Index = iCount
                    ' Index must point at the row before the default indexer reads the field.
                    If cyviTia(cyviTia.DB.WriteOptions.SkipFieldIsBlank) = "" Then WriteSet = False
                End If
                If WriteSet Then
                    Try
                        If ProgresStep > 0 And Not AtIndex Then
                            ' Progress in this pass is reported against the full DataHolder count,
                            ' using the row position.
                            If iCount Mod ProgresStep = 0 Then PbUpdate(iCount, cyviTia.DataHolder.Count, False)
                        End If
                    Catch ex As Exception
                        cyviTiaException(ex, "")
                        Return -1
                    End Try

                    Try
                        UpdateSQLString = MakeUpdate()
                    Catch ex As Exception
                        cyviTiaException(ex, "")
                        Return -1
                    End Try

                    OleDBCmd.CommandText = UpdateSQLString
                    Try
                        OleDBCmd.ExecuteNonQuery()
                    Catch ex As OleDb.OleDbException
                        cyviTiaException(ex, "")
                        Return -1
                    End Try
                End If
            Next
            ' Final call with True once all rows are done, e.g. PbUpdate(250, 250, True) for 250
            ' rows.
            If Not AtIndex Then PbUpdate(cyviTia.DataHolder.Count, cyviTia.DataHolder.Count, True)

            If Not cyviTia.ConnectionInitialized Then OleDbConnection.Close()
        Catch ex As Exception
            cyviTiaException(ex, "")
            Return -1
        Finally
            ' Runs on every exit, including the Return -1 paths, so a connection this method
            ' opened gets closed; a caller-initialised connection is left as it is.
            If Not cyviTia.ConnectionInitialized AndAlso OleDbConnection IsNot Nothing Then OleDbConnection.Close()
        End Try

    End Function

End Class

''' <summary>
''' Compares ListView items by the text of the clicked column, converting that text according to the
''' column's field type so that numbers and dates sort by value rather than alphabetically.
''' </summary>
<ComVisible(False)> _
Friend Class _lvwColumnSorter : Implements IComparer
    ''' <summary>
    ''' Must be assigned before lvwColumnClick runs, because the sorter installs itself on this
    ''' ListView.
    ''' </summary>
    Friend m_Listview As ListView
    ''' <summary>
    ''' Field type of the clicked column, read by Compare. When the override type is not -1 it takes
    ''' precedence over the mapped type.
    ''' </summary>
    Private m_FieldType As CyviTia.DataType
    Private m_sortOrder As SortOrder = SortOrder.None
    Private m_columnIndex As Integer
    ''' <summary>
    ''' ColumnToSort and OrderOfSort back the SortColumn and Order properties; Compare reads
    ''' m_columnIndex and m_sortOrder instead.
    ''' </summary>
    Private ColumnToSort As Integer
    Private OrderOfSort As SortOrder
    Private m_cyviTia As CyviTia

    ''' <summary>
    ''' Keeps the CyviTia instance whose field map supplies the column types.
    ''' </summary>
    Friend Sub New(ByVal pidxMem As CyviTia)
        Try
            m_cyviTia = pidxMem
        Catch ex As Exception
            cyviTiaException(ex, "")
        End Try
    End Sub

    ' Event is raised when the user clicks the column headers
    Friend Sub lvwColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        ' Clicks on plain ColumnHeader columns skip the typed setup and sort again with the
        ' previous type and order.
        Try
            ' Get the column to sort
            m_columnIndex = e.Column

            ' Get the new sort order
            If TypeOf m_Listview.Columns(m_columnIndex) Is _TypedListViewColumnHeader Then
                Dim ch As _TypedListViewColumnHeader = CType(m_Listview.Columns(m_columnIndex), _TypedListViewColumnHeader)
                ' Columns past the end of the field map have no type information, so the click is
                ' ignored.
                If m_columnIndex >= m_cyviTia.Setup.FieldMap.DbFields.Count Then
                    Exit Sub
                End If

                ' Get the data type of the column
                If m_cyviTia.Setup.FieldMaps.FieldOverrideType(m_columnIndex) <> -1 Then
                    m_FieldType = CType(m_cyviTia.Setup.FieldMaps.FieldOverrideType(m_columnIndex), CyviTia.DataType)
                Else
                    m_FieldType = CType(m_cyviTia.Setup.FieldMaps.DataType(m_columnIndex), CyviTia.DataType)
                End If

                ' Get the sort order
                m_sortOrder = ch.SortOrder
                ' Perform the sort
                If m_sortOrder <> SortOrder.None Then
                    ' Assigning ListViewItemSorter makes the ListView sort at once, so Sort is
                    ' called directly only when this sorter is already installed. Afterwards the
                    ' header stores ToggleSort's result for the next click.
                    If m_Listview.ListViewItemSorter Is Nothing Then
                        m_Listview.ListViewItemSorter = Me
                    Else
                        ' Perform the sort with these new sort options.
                        m_Listview.Sort()
                    End If
                    ' Toggle the sort order
                    ch.SortOrder = ToggleSort(m_sortOrder)
                End If
            Else
                ' Perform the sort with these new sort options.
                m_Listview.Sort()
            End If

            ' Reset after the sort, so any later sort not started by a click compares column 0.
            m_columnIndex = 0
        Catch ex As Exception
            cyviTiaException(ex, "")
        End Try
    End Sub

    ' Performs custome sorts for Dates and Integers
    ' If the two datatypes are the same try to compare them accordingly as Integers, Doubles, Dates, or Strings
    ' If the two datatypes are different the try to compare datatypes accordingly.
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer
        ' A Descending order negates the final result, e.g. -1 from the type comparison becomes 1.
        Try
            Dim returnVal As Integer

            ' Get the text of the sorted column.
            Dim compareX As String = CType(x, ListViewItem).SubItems(m_columnIndex).Text
            Dim compareY As String = CType(y, ListViewItem).SubItems(m_columnIndex).Text

            Dim compareType As CyviTia.DataType = m_FieldType
            Select Case compareType
                ' Text that fails to parse is rewritten. A blank becomes a large negative number
                ' so it sorts first in ascending order. Other text becomes "0" because a failed
                ' TryParse leaves the value 0. For example, "n/a" compares as 0 and "" as
                ' -999999999999999999, which still fits Int64 for BigInteger.
                Case CyviTia.DataType.Double, CyviTia.DataType.Numeric, CyviTia.DataType.Currency, CyviTia.DataType.BigInteger
                    ' Parse the two objects passed as a parameter as Doubles.
                    If Not Double.TryParse(compareX, Nothing) Then
                        Dim xValue As Double
                        Double.TryParse(compareX, xValue)
                        If compareX = "" Then
                            compareX = "-999999999999999999"
                        Else
                            compareX = xValue.ToString
                        End If
                    End If
                    If Not Double.TryParse(compareY, Nothing) Then
                        Dim yValue As Double
                        Double.TryParse(compareY, yValue)
                        If compareY = "" Then
                            compareY = "-999999999999999999"
                        Else
                            compareY = yValue.ToString
                        End If
                    End If
                ' One unparsable date is enough to compare both values as text.
                Case CyviTia.DataType.Date, CyviTia.DataType.DateTime, CyviTia.DataType.Time
                    ' If both date values are valid for casting to a date perform the comparison, otherwise compare as a string
                    If Not IsDate(compareX) Then
                        compareType = CyviTia.DataType.Text
                    End If
                    If Not IsDate(compareY) Then
                        compareType = CyviTia.DataType.Text
                    End If
                Case Else
                    ' Compare for Alpha Values
            End Select

            Select Case compareType
                ' Each case converts both strings with CType; a value that cannot be converted
                ' sends control to the Catch.
                Case CyviTia.DataType.BigInteger
                    ' Compare the two values as Integers
                    Dim xInt As Int64 = CType(compareX, Int64)
                    Dim yInt As Int64 = CType(compareY, Int64)
                    returnVal = xInt.CompareTo(yInt)
                Case CyviTia.DataType.Currency, CyviTia.DataType.Numeric
                    ' Compare the two values as Decimals
                    Dim xDecimal As Decimal = CType(compareX, Decimal)
                    Dim yDecimal As Decimal = CType(compareY, Decimal)
                    returnVal = xDecimal.CompareTo(yDecimal)
                Case CyviTia.DataType.Double
                    ' Compare the two values as Doubles
                    Dim xDouble As Double = CType(compareX, Double)
                    Dim yDouble As Double = CType(compareY, Double)
                    returnVal = xDouble.CompareTo(yDouble)
                Case CyviTia.DataType.Date
                    Dim xDate As DateTime = CType(compareX, DateTime)
                    Dim yDate As DateTime = CType(compareY, DateTime)
                    returnVal = xDate.CompareTo(yDate)
                Case CyviTia.DataType.DateTime, CyviTia.DataType.Time
                    ' Compare as Dates
                    Dim xDateTime As DateTime = CType(compareX, DateTime)
                    Dim yDateTime As DateTime = CType(compareY, DateTime)
                    returnVal = xDateTime.CompareTo(yDateTime)
                ' Uses the culture-aware String.CompareTo. When the first character of x, or else
                ' of y, has a code of 128 or more, the result is negated, e.g. 1 becomes -1.
                Case Else
                    ' Compare as strings if different field types
                    returnVal = compareX.CompareTo(compareY)
                    If compareX <> "" AndAlso Asc(compareX.Substring(0, 1)) >= 128 Then
                        ' Foreign languages
                        returnVal = -returnVal
                    ElseIf compareY <> "" AndAlso Asc(compareY.Substring(0, 1)) >= 128 Then
                        ' Foreign language
                        returnVal = -returnVal
                    End If
            End Select

            ' Determine whether the sort order is descending.
            If m_sortOrder = SortOrder.Descending Then
                ' Invert the value returned by compareTo.
                returnVal = -returnVal
            End If

            ' Return the result of the comparison.
            Return returnVal
        Catch ex As Exception
            ' After logging, the function returns its default 0, so the pair is treated as equal.
            cyviTiaException(ex, "")
        End Try
    End Function
    ''' <summary>
    ''' Explicit IComparer implementation used by the ListView; it delegates to Compare so both
    ''' entry points behave alike.
    ''' </summary>
    Private Function Icompare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Icompare = Compare(x, y)
    End Function
    Friend Property SortColumn() As Integer
        Get
            Try
                SortColumn = ColumnToSort
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                ColumnToSort = Value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
    Friend Property Order() As SortOrder
        Get
            Try
                Order = OrderOfSort
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal Value As SortOrder)
            Try
                OrderOfSort = Value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
End Class

''' <summary>
''' Column header that carries its own sort order, starting at Descending. lvwColumnClick sorts with
''' the stored order and then replaces it with the toggled one, so the first click on a typed column
''' sorts descending.
''' </summary>
Friend Class _TypedListViewColumnHeader : Inherits ColumnHeader
    Private m_SortOrder As SortOrder = SortOrder.Descending

    Public Property SortOrder() As SortOrder
        Get
            Try
                SortOrder = m_SortOrder
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal Value As SortOrder)
            Try
                m_SortOrder = Value
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
End Class
