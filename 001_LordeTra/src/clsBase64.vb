Imports System.Text

''' <summary>
''' Base64 text helper.
''' </summary>
Public NotInheritable Class clsBase64

    ''' <summary>Returns the text (UTF-8) that the base64 string encodes.</summary>
    Public Shared Function Base64Decode(ByVal encoded As String) As String
        Return Encoding.UTF8.GetString(Convert.FromBase64String(encoded))
    End Function

End Class
