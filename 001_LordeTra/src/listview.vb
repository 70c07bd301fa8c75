' Holds IComparer sorters for ListView items, each comparing the text of one sub-item column.
' ListViewColumnSorter chooses a numeric, decimal, date or text comparison from sortFieldType,
' with column and direction set through SetColumn and SetOrder. ColumnTextSorter compares text
' only, taking its column and direction in the constructor. Both sorters treat a first character
' code of 128 or more specially, negate the result for Descending, and return 0 when anything
' throws. A header type and a designer-backed text box control are also defined here.
Option Explicit On
Imports System.Windows.Forms, System.ComponentModel
Imports System.Collections
Imports System.Drawing


#Region "ListViewColumnSorter"
<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Friend NotInheritable Class ListViewColumnSorter
    Implements IComparer
    Friend SortListView As System.Windows.Forms.ListView
    Private sortFieldType As Table.FieldType

    Private currentOrder As SortOrder
    Private columnIndex As Integer
    Private lastColumnIndex As Integer
    Private lastOrder As SortOrder
    Dim ownerTable As Table
    ''' <summary>
    ''' The order starts as None, so Compare leaves results unflipped until SetOrder sets
    ''' Descending.
    ''' </summary>
    Friend Sub New(ByVal owner As Table)
        Try
            currentOrder = SortOrder.None
            ownerTable = owner
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try

    End Sub ' New

    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer
        Try

            ' A non-ListViewItem argument, or a column past an item's sub-items, throws here; the
            ' Catch logs it and Compare returns 0, so the pair counts as equal.
            Dim xText As String = CType(x, ListViewItem).SubItems(Me.columnIndex).Text
            Dim yText As String = CType(y, ListViewItem).SubItems(Me.columnIndex).Text
            Dim fieldType As Table.FieldType = sortFieldType

            Dim xValue As Double
            Dim yValue As Double
            Select Case fieldType
                Case Table.FieldType.Numeric, Table.FieldType.Currency, Table.FieldType.Double_, Table.FieldType.Decimal_
                    ' When the parse fails, the second TryParse leaves xValue at 0, so non-empty
                    ' text such as "n/a" becomes "0", while empty text is replaced by a
                    ' StringTable string before the typed comparison below.
                    If Not Double.TryParse(xText, xValue) Then
                        Double.TryParse(xText, xValue)
                        If xText = String.Empty Then
                            xText = StringTable.GetString(-1894314823)
                        Else
                            xText = xValue.ToString
                        End If
                    End If
                    If Not Double.TryParse(yText, yValue) Then
                        Double.TryParse(yText, yValue)
                        If yText = String.Empty Then
                            yText = StringTable.GetString(-1894314823)
                        Else
                            yText = yValue.ToString
                        End If
                    End If
                Case Table.FieldType.DateOnly, Table.FieldType.DateTime, Table.FieldType.TimeOnly
                    ' If either text is not a date, both fall back to text comparison, so CDate
                    ' below is never given a value it cannot parse.
                    If Not IsDate(xText) Then
                        fieldType = Table.FieldType.Text
                    End If
                    If Not IsDate(yText) Then
                        fieldType = Table.FieldType.Text
                    End If
            End Select

            Dim comparison As Integer
            Select Case fieldType
                Case Table.FieldType.Numeric

                    ' CLng rounds, so "2.4" and "1.6" both become 2 and compare equal.
                    comparison = CLng(xText).CompareTo(CLng(yText))
                Case Table.FieldType.Currency
                    comparison = CDec(xText).CompareTo(CDec(yText))
                Case Table.FieldType.Decimal_
                    comparison = CDec(xText).CompareTo(CDec(yText))
                Case Table.FieldType.Double_
                    comparison = CDbl(xText).CompareTo(CDbl(yText))
                Case Table.FieldType.DateOnly
                    comparison = CDate(xText).CompareTo(CDate(yText))
                Case Table.FieldType.DateTime, Table.FieldType.TimeOnly
                    comparison = CDate(xText).CompareTo(CDate(yText))
                Case Else
                    comparison = xText.CompareTo(yText)
                    ' Only one negation applies: x's first character is checked first, and y's
                    ' only when x's does not qualify.
                    If xText <> String.Empty AndAlso Asc(xText.Substring(0, 1)) >= 128 Then
                        comparison = -comparison
                    ElseIf yText <> String.Empty AndAlso Asc(yText.Substring(0, 1)) >= 128 Then
                        comparison = -comparison
                    End If
            End Select

            ' Descending is applied last, after every field-type branch.
            If Me.currentOrder = SortOrder.Descending Then
                comparison = -comparison
            End If

            result = CType(comparison, Integer)
        Catch ex As Exception
            ErrorLogger.LogError(ex, String.Empty)
        End Try


        Return result
    End Function ' Compare
    Friend Function GetColumn() As Integer
        Return columnIndex
    End Function

    ''' <summary>
    ''' The previous column is kept in lastColumnIndex before switching; SetOrder does the same for
    ''' the order with lastOrder.
    ''' </summary>
    Friend Sub SetColumn(ByVal value As Integer)
        lastColumnIndex = columnIndex
        columnIndex = value
    End Sub

    Friend Function GetOrder() As SortOrder
        Return currentOrder
    End Function

    Friend Sub SetOrder(ByVal value As SortOrder)
        lastOrder = currentOrder
        currentOrder = value
    End Sub


End Class ' ListViewColumnSorter
#End Region ' ListViewColumnSorter

#Region "ColumnTextSorter"

<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Friend NotInheritable Class ColumnTextSorter
    Implements System.Collections.IComparer
    Private sortDirection As SortOrder
    Private columnIndex As Integer
    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        columnIndex = column : sortDirection = order
    End Sub ' New

    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim result As Integer
        Try

            Dim xText As String = CType(x, ListViewItem).SubItems(columnIndex).Text
            Dim yText As String = CType(y, ListViewItem).SubItems(columnIndex).Text

            Dim comparison As Integer
            ' DoEvents pumps pending window messages on every comparison, so the UI keeps handling
            ' input while a long sort runs.
            System.Windows.Forms.Application.DoEvents()
            comparison = xText.CompareTo(yText)

            ' Text that starts with a character code of 128 or more comes before the rest, and
            ' such texts are in reverse order among themselves.
            Dim xHigh As Boolean = xText <> String.Empty AndAlso Asc(xText.Substring(0, 1)) >= 128
            Dim yHigh As Boolean = yText <> String.Empty AndAlso Asc(yText.Substring(0, 1)) >= 128
            If xHigh And yHigh Then
                comparison = -comparison
            ElseIf xHigh Or yHigh Then
                ' For example, when xText starts with such a character and yText is "abc", the
                ' result is -1 before the direction check and 1 when Descending.
                comparison = If(xHigh, -1, 1)
            End If

            If sortDirection = SortOrder.Descending Then
                comparison = -comparison
            End If

            result = CType(comparison, Integer)
        Catch ex As Exception
        End Try
        ' Any failure, such as a bad cast or column index, leaves the result at 0.
        Return result
    End Function 'Compare

End Class ' ColumnTextSorter
#End Region ' ColumnTextSorter

#Region "DescendingColumnHeader"

Friend NotInheritable Class DescendingColumnHeader
    Inherits ColumnHeader
    Private headerOrder As SortOrder

    Friend Sub New()
        ' The header's private order starts as Descending.
        headerOrder = SortOrder.Descending
    End Sub ' New

End Class ' DescendingColumnHeader
#End Region ' DescendingColumnHeader

#Region "TextBoxControl"

Partial Public NotInheritable Class TextBoxControl

    Public Sub New()
        ' The base constructor runs first, then InitializeComponent builds the designer layout.
        MyBase.New()
        InitializeComponent()

    End Sub

End Class ' TextBoxControl
#End Region ' TextBoxControl
