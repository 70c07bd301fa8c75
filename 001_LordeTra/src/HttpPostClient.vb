Imports System.Net
Imports System.Text

''' <summary>
''' Posts a short text request to a server and keeps the reply. The addresses the program posts
''' to are built on AppSettings.ServerBaseUrl.
''' </summary>
Public NotInheritable Class HttpPostClient

    Private Sub New()
    End Sub

    ''' <summary>The trimmed reply of the last request, or empty text when it failed.</summary>
    Public Shared LastResponse As String = String.Empty

    ''' <summary>
    ''' Posts data (and, when given, the extra value after an ampersand) as form data to url.
    ''' Returns True when the server answered; the answer is in LastResponse.
    ''' </summary>
    Public Shared Function SubmitPostRequest(ByVal url As String, ByVal data As String, Optional ByVal extra As String = "") As Boolean
        LastResponse = String.Empty
        Try
            Dim body As Byte() = Encoding.UTF8.GetBytes(If(String.IsNullOrEmpty(extra), data, data & "&" & extra))
            Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = body.Length
            request.Timeout = 10000
            Using stream As Stream = request.GetRequestStream()
                stream.Write(body, 0, body.Length)
            End Using
            Using response As WebResponse = request.GetResponse(), reader As New StreamReader(response.GetResponseStream())
                LastResponse = reader.ReadToEnd().Trim()
            End Using
            Return True
        Catch ex As Exception
            ErrorLogger.LogError(ex, url)
            Return False
        End Try
    End Function

End Class
