''' <summary>
''' Holder whose one field is a new, initially empty ObjectList named _controls.
''' </summary>
Friend NotInheritable Class ControlSetHolder
    Friend _controls As ObjectList = New ObjectList()

    Friend Sub New()
    End Sub
End Class
