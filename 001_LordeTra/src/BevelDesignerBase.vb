Imports System.Windows.Forms.Design

''' <summary>
''' Shared part of the bevel designers: the control stays movable and resizes only along its
''' orientation.
''' </summary>
Public MustInherit Class BevelDesignerBase
    Inherits ControlDesigner

    Protected MustOverride Function IsHorizontal() As Boolean

    Public Overrides ReadOnly Property SelectionRules() As SelectionRules
        Get
            If IsHorizontal() Then
                Return SelectionRules.Moveable Or SelectionRules.LeftSizeable Or SelectionRules.RightSizeable
            End If
            Return SelectionRules.Moveable Or SelectionRules.TopSizeable Or SelectionRules.BottomSizeable
        End Get
    End Property

End Class
