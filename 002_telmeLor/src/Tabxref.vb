Friend Class Tabxref
    Inherits CyviTia

#Region "Fields"
    Friend Enum eField
        ObjNum
        RecNum
        RecNumObjEnd
        XrefNum
    End Enum
#End Region

#Region "Methods"

    Public Sub New()

        Try
            ' Each eField name is stored in Setup under its enum value, ObjNum to XrefNum as 0 to
            ' 3, before Setup.Close runs.
            For Each ThisField As Integer In [Enum].GetValues(GetType(eField))
                Setup(ThisField) = [Enum].GetName(GetType(eField), ThisField)
            Next ThisField

            DB.DBFormat = dbFormat.TAB


            Setup.Close()


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Releases the table's open streams and connection once the PDF is read.
    ''' </summary>
    Public Sub Dispose()
        IO.Dispose()
    End Sub

#End Region

End Class
