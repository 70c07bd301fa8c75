Imports LordeTra

''' <summary>
''' DocumentTextExtractor (F12, indexing Office files) on a small package the test makes.
''' </summary>
Public Class SharedDocumentTextTests

    <Fact>
    Public Sub PackageWithoutItsMainPartGivesNoTextAndNoPathIsRefused()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".docx")
        Try
            Using zip As New Ionic.Zip.ZipFile()
                zip.AddEntry("word/document.xml", "<w:document xmlns:w=""urn:w""><w:body><w:p><w:r><w:t>Hello</w:t></w:r></w:p></w:body></w:document>")
                zip.Save(path)
            End Using
            Dim extractor As New DocumentTextExtractor()
            Assert.Equal(String.Empty, extractor.ReadDocumentText(path))
            Assert.ThrowsAny(Of Exception)(Function() extractor.ReadDocumentText(String.Empty))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

End Class
