''' <summary>
''' State of the email message shown in the Email tab (frmMain.WebCache): whether the header list is
''' being rebuilt, the images the message refers to, and the line showing the message above its
''' browser (frmMain.ProxyHost).
''' </summary>
Public NotInheritable Class MailImporter

    Private ReadOnly _main As frmMain

    ''' <summary>True while ProjectController rebuilds the header list; selection handlers wait for it.</summary>
    Friend IsLoading As Boolean
    ''' <summary>True while the message browser loads the images of the message.</summary>
    Friend IsNavigating As Boolean
    ''' <summary>Addresses of the images in the message shown.</summary>
    Friend ReadOnly Images As New List(Of String)

    Public Sub New(ByVal main As frmMain)
        _main = main
    End Sub

    Friend ReadOnly Property IsLoadingNow() As Boolean
        Get
            Return IsLoading
        End Get
    End Property

    ''' <summary>Forgets the message shown before another one is written into the browser.</summary>
    Friend Sub Clear()
        Images.Clear()
        IsNavigating = False
    End Sub

    ''' <summary>Shows column 2 of the current message (EmailCore) above the message browser.</summary>
    Friend Sub UpdateDisplay()
        _main.ProxyHost.AddressLabel.Text = CStr(_main.Session2.EmailCore.GetColumn(2))
    End Sub

    ''' <summary>
    ''' Collects the image addresses (img src) of a message body. Relative addresses are resolved
    ''' against baseAddress when that is an absolute address. Returns the number found.
    ''' </summary>
    Friend Function CheckImages(ByVal html As String, ByVal baseAddress As String) As Integer
        Clear()
        If String.IsNullOrEmpty(html) Then Return 0
        Dim baseUri As Uri = Nothing
        Uri.TryCreate(baseAddress, UriKind.Absolute, baseUri)
        Dim pattern As New Text.RegularExpressions.Regex("<img[^>]+src\s*=\s*[""']?([^""'\s>]+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        For Each m As Text.RegularExpressions.Match In pattern.Matches(html)
            Dim address As String = m.Groups(1).Value
            Dim resolved As Uri = Nothing
            If Uri.TryCreate(address, UriKind.Absolute, resolved) Then
                Images.Add(resolved.ToString())
            ElseIf baseUri IsNot Nothing AndAlso Uri.TryCreate(baseUri, address, resolved) Then
                Images.Add(resolved.ToString())
            End If
        Next
        Return Images.Count
    End Function

End Class
