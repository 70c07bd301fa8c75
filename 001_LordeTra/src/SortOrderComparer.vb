''' <summary>
''' Orders the sort keys SortKeyBuilder builds in the direction it is set to: the default text
''' order when ascending, the reverse when descending.
''' </summary>
Public NotInheritable Class SortOrderComparer
    Implements IComparer

    Private _builder As SortKeyBuilder

    Friend Sub New(ByVal builder As SortKeyBuilder)
        _builder = builder
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer = Comparer.Default.Compare(x, y)
        If _builder.GetSortDirection() = Windows.Forms.SortOrder.Descending Then result = -result
        Return result
    End Function

End Class
