Option Explicit On

''' <summary>
''' The report object of a cyviTia table. CyviTia.New creates it with the parent table; the
''' font sizes a report uses are CyviTia.Report_FontSize.
''' </summary>
Public Class a_cyviTiaReport

    Private cyviTia As CyviTia

    Friend Sub New(ByVal Parent As CyviTia)
        Try
            cyviTia = Parent
        Catch excep As Exception
            cyviTiaException(excep, "")
        End Try
    End Sub

End Class
