Imports Ionic.Zip
Imports System.IO
Imports System.Xml

''' <summary>
''' ExtractText overwrites the fields on each call, so one instance should not serve overlapping
''' calls.
''' </summary>
Public NotInheritable Class DocumentTextExtractor

    Dim _filePath As String = String.Empty
    Dim _documentPath As String = String.Empty
    Public _skipContent As Byte

#Region " E X P O R T E R "

    Public Function ExtractText(ByVal filePath As String) As String

        Me._filePath = filePath

        If String.IsNullOrEmpty(Me._filePath) Then
            Throw New Exception(StringTable.GetString(-1894255379))
        End If

        Me._documentPath = Me.GetMainDocumentPath()

        If String.IsNullOrEmpty(Me._documentPath) Then
            Return String.Empty
        End If

        Return Me.ReadDocumentText()

    End Function

    ''' <summary>The name ScrapeWorker reads a file's text by: ExtractText.</summary>
    Public Function ReadDocumentText(ByVal filePath As String) As String
        Return Me.ExtractText(filePath)
    End Function

    Private Function GetMainDocumentPath() As String

        Using zip As New Ionic.Zip.ZipFile(Me._filePath)
            For Each entry As Ionic.Zip.ZipEntry In zip
                If String.Compare(entry.FileName, StringTable.GetString(-1894255411), True) = 0 Then

                    Dim doc As New XmlDocument()
                    ' With no resolver, Load fetches no external entities or DTDs named in the
                    ' part.
                    doc.XmlResolver = Nothing
                    Using stream = New MemoryStream()
                        entry.Extract(stream)
                        ' Extract leaves the stream at its end, so it is rewound before Load reads
                        ' it.
                        stream.Position = 0
                        ' Whitespace nodes are kept so spaces between words survive the load.
                        doc.PreserveWhitespace = True
                        doc.Load(stream)
                    End Using

                    Dim nsManager As New XmlNamespaceManager(doc.NameTable)
                    nsManager.AddNamespace(StringTable.GetString(-1894255561), StringTable.GetString(-1894255569))

                    Dim node As XmlNode = doc.DocumentElement.SelectSingleNode(StringTable.GetString(-1894255512), nsManager)
                    If node Is Nothing Then
                        ' Without the node there is no target, so Nothing is returned and
                        ' ExtractText yields an empty string.
                        Exit For
                    End If

                    Dim target As String = DirectCast(node, XmlElement).GetAttribute(StringTable.GetString(-1894255123))
                    ' A leading slash is stripped so the target matches zip entry names, e.g.
                    ' "/a/b.xml" becomes "a/b.xml".
                    Dim result As String = target.TrimStart("/"c)
                    Return result

                End If
            Next
        End Using

        Return Nothing

    End Function

    Private Function ReadDocumentText() As String

        Dim builder As New System.Text.StringBuilder

        Using zip As New Ionic.Zip.ZipFile(Me._filePath)
            For Each entry As Ionic.Zip.ZipEntry In zip
                If String.Compare(entry.FileName, Me._documentPath, True) = 0 Then

                    Dim doc As New XmlDocument
                    doc.XmlResolver = Nothing
                    Using stream = New MemoryStream()
                        ' When _skipContent is nonzero, the matching part is located but never
                        ' extracted or parsed, so the result is an empty string.
                        If Me._skipContent <> 0 Then
                            Return String.Empty
                        End If
                        entry.Extract(stream)
                        stream.Position = 0
                        doc.PreserveWhitespace = True
                        doc.Load(stream)
                    End Using

                    Dim nsManager As New XmlNamespaceManager(doc.NameTable)
                    nsManager.AddNamespace(StringTable.GetString(-1894255134), StringTable.GetString(-1894255142))

                    Dim node As XmlNode = doc.DocumentElement.SelectSingleNode(StringTable.GetString(-1894255337), nsManager)
                    If node Is Nothing Then
                        Return String.Empty
                    End If

                    builder.Append(Me.ExtractNodeText(node))
                    Exit For

                End If
            Next
        End Using

        Return builder.ToString

    End Function

    Private Function ExtractNodeText(ByVal node As XmlNode) As String

        If node Is Nothing OrElse node.NodeType <> XmlNodeType.Element Then
            Return String.Empty
        End If

        Dim builder As New System.Text.StringBuilder
        For Each child As XmlNode In node.ChildNodes
            ' Only element children are read, so text directly inside this node is ignored.
            If child.NodeType = XmlNodeType.Element Then
                Select Case child.LocalName

                    Case StringTable.GetString(-1894255561)
                        ' Trailing whitespace is dropped, and one space is added back only when
                        ' the attribute holds the expected value.
                        builder.Append(child.InnerText.TrimEnd())
                        Dim attrValue As String = DirectCast(child, XmlElement).GetAttribute(StringTable.GetString(-1894255234))
                        If Not String.IsNullOrEmpty(attrValue) AndAlso attrValue = StringTable.GetString(-1894255250) Then
                            builder.Append(" "c)
                        End If

                    Case StringTable.GetString(-1894255265), StringTable.GetString(-1894255274)
                        builder.Append(System.Environment.NewLine)

                    Case StringTable.GetString(-1894255287)
                        builder.Append(vbTab)

                    ' Two line breaks follow this element's text, so blocks are separated by a
                    ' blank line.
                    Case StringTable.GetString(-1894255293)
                        builder.Append(Me.ExtractNodeText(child))
                        builder.Append(System.Environment.NewLine)
                        builder.Append(System.Environment.NewLine)

                    ' Other elements are walked recursively so nested text is kept.
                    Case Else
                        builder.Append(Me.ExtractNodeText(child))
                End Select
            End If
        Next

        Return builder.ToString()

    End Function

#End Region

End Class
