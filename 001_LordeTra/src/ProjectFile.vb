''' <summary>
''' A project file: one gzip file of the table engine (kind dick) that holds several of the
''' session's tables one after another, written with AttachAndRefresh/DetachParent (export) and
''' read with AttachParent (import, open, merge and the saved session state in ProjectController).
''' Each table brings its own columns; the container's one column only opens its schema, as every
''' table of the engine is opened, so its writes and reads pass the schema's open check.
''' </summary>
Public NotInheritable Class ProjectFile
    Inherits Table

    Public Sub New()
        Schema.AddColumn(0, "Merged")
        FileInfo.State(SchemaKind.dick)
        Schema.Open()
    End Sub

End Class
