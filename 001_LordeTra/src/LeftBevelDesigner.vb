''' <summary>
''' Designer for LeftBevel (see BevelDesignerBase).
''' </summary>
Public NotInheritable Class LeftBevelDesigner
    Inherits BevelDesignerBase

    Protected Overrides Function IsHorizontal() As Boolean
        Return DirectCast(MyBase.Control, LeftBevel).Orientation = LeftBevel.LeftBevelOrientation.Horizontal
    End Function

End Class
