''' <summary>
''' A project file: one XML file that holds several of the session's tables, written with
''' AttachAndRefresh/DetachParent (export) and read with AttachParent (import, open, merge and the
''' saved session state in ProjectController).
''' </summary>
Public NotInheritable Class ProjectFile
    Inherits Table

    Public Sub New()
        FileInfo.dso(SchemaKind.Xml)
    End Sub

End Class
