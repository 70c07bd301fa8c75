''' <summary>
''' Designer for BevelLine (see BevelDesignerBase).
''' </summary>
Public NotInheritable Class BevelLineDesigner
    Inherits BevelDesignerBase

    Protected Overrides Function IsHorizontal() As Boolean
        Return DirectCast(MyBase.Control, BevelLine).GetOrientation() = BevelLine.Orientation2.Horizontal
    End Function

End Class
