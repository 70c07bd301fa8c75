Option Explicit On

Imports System.Collections
Imports System.Windows.Forms

Public Class cyviTiaSortComp
    Implements IComparer

    Dim m_SortOrder As SortOrder

    Public Sub New(ByVal idxSort As a_cyviTiaSort)
        Try
            m_SortOrder = idxSort.Sort_By
        Catch
        End Try
    End Sub
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer

        Dim in1 As String
        Dim in2 As String
        Dim u As Integer

        Try
            in1 = CStr(x) & ""
            in2 = CStr(y) & ""
            u = in1.CompareTo(in2)

            ' If either key starts with "~" or a higher character, the result is negated once. An
            ' empty or missing key is compared as an empty string, which starts with no character.
            If in1.Length > 0 AndAlso in1.Substring(0, 1) >= "~" Then u = -u Else If in2.Length > 0 AndAlso in2.Substring(0, 1) >= "~" Then u = -u

            ' Descending order negates the result a second time.
            If Me.m_SortOrder = SortOrder.Descending Then
                u = -u
            End If

            Compare = u
        Catch e As Exception
            cyviTiaException(e, "")
        End Try

    End Function 'Compare

    Function IComparer_Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Return Compare(x, y)
    End Function

End Class
