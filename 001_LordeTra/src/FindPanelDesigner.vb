' Supplies design-time behavior for the RightBevel control: a smart-tag panel, resize handles that
' depend on its orientation, and a property grid without the REM entries. ActionLists builds the
' nested GradientActionList once and caches it. That list exposes the control's LightColor,
' HighlightColor and Orientation as Color1, Color2 and Orientation, plus a SwapColors command that
' writes back to the control and refreshes the panel.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Windows.Forms

Imports System.ComponentModel.Design.Serialization
Imports System.CodeDom
Imports System.Drawing.Design
Imports System.Drawing

Public NotInheritable Class FindPanelDesigner
    Inherits ControlDesigner

    ''' <summary>
    ''' Built on the first read of ActionLists and reused afterwards.
    ''' </summary>
    Private _actionLists As DesignerActionListCollection

    Private ReadOnly Property Control() As RightBevel

        Get
            ' Shadows the base Control with a RightBevel view; DirectCast throws if the designed
            ' component is any other type.
            Return DirectCast(CObj(MyBase.Control), RightBevel)
        End Get
    End Property

    Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection

        Get
            If _actionLists Is Nothing Then
                _actionLists = New DesignerActionListCollection()
                _actionLists.Add(New GradientActionList(Me.Component))
            End If
            Return _actionLists
        End Get
    End Property

    Public Overrides ReadOnly Property SelectionRules() As SelectionRules

        Get
            ' Every control is visible and movable, and only the edges along its orientation can
            ' be dragged: left and right for Horizontal, top and bottom otherwise.
            Dim rules As SelectionRules = SelectionRules.Visible Or SelectionRules.Moveable

            If Me.Control.Orientation = RightBevel.RightBevelOrientation.Horizontal Then
                rules = rules Or SelectionRules.LeftSizeable Or SelectionRules.RightSizeable
            Else
                rules = rules Or SelectionRules.TopSizeable Or SelectionRules.BottomSizeable
            End If

            Return rules
        End Get
    End Property

    ''' <summary>
    ''' Removes the REM entries before the property grid sees them; removing a key that is absent
    ''' leaves the dictionary unchanged, so the repeated REMTitle has no further effect.
    ''' </summary>
    Protected Overrides Sub PostFilterProperties(ByVal properties As System.Collections.IDictionary)
        properties.Remove("REMRow")
        properties.Remove("REMTitle")
        properties.Remove("REMColumn")
        properties.Remove("REMText")
        properties.Remove("REMTitle")
        properties.Remove("REMToolTipText")
        properties.Remove("REMImage")

        MyBase.PostFilterProperties(properties)
    End Sub


    Public NotInheritable Class GradientActionList
        Inherits DesignerActionList

        Private _gradient As RightBevel
        Private _service As DesignerActionUIService = Nothing

        Public Sub New(ByVal component As IComponent)
            MyBase.New(component)

            _gradient = DirectCast(CObj(component), RightBevel)
            ' GetService returns Nothing when no DesignerActionUIService is available, which
            ' leaves _service as Nothing.
            _service = DirectCast(GetService(GetType(DesignerActionUIService)), DesignerActionUIService)
        End Sub

        Public Property Color1() As Color

            Get
                Return _gradient.LightColor
            End Get
            Set(ByVal value As Color)
                _gradient.LightColor = value
            End Set
        End Property

        Public Property Color2() As Color

            Get
                Return _gradient.HighlightColor
            End Get
            Set(ByVal value As Color)
                _gradient.HighlightColor = value
            End Set
        End Property

        Public Property Orientation() As RightBevel.RightBevelOrientation

            Get
                Return _gradient.Orientation
            End Get
            Set(ByVal value As RightBevel.RightBevelOrientation)
                _gradient.Orientation = value
            End Set
        End Property

        Public Sub SwapColors()
            Dim oldColor1 As Color = _gradient.LightColor

            _gradient.LightColor = _gradient.HighlightColor
            _gradient.HighlightColor = oldColor1
            ' Refresh redraws the smart-tag panel so Color 1 and Color 2 show the swapped values.
            _service.Refresh(_gradient)
        End Sub

        ''' <summary>
        ''' The property items bind by the member names "Color1", "Color2" and "Orientation", so
        ''' renaming a property means changing these strings; the final True also lists Swap Colors
        ''' as a designer verb.
        ''' </summary>
        Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection

            Dim items As New DesignerActionItemCollection()

            items.Add(New DesignerActionHeaderItem("Appearance"))
            items.Add(New DesignerActionPropertyItem("Color1", "Color 1", "Appearance", "Sets the gradient's first color."))
            items.Add(New DesignerActionPropertyItem("Color2", "Color 2", "Appearance", "Sets the gradient's second color."))
            items.Add(New DesignerActionPropertyItem("Orientation", "Orientation", "Appearance", "Sets the gradient's orientation."))

            items.Add(New DesignerActionMethodItem(Me, "SwapColors", "Swap Colors", "Appearance", "Exchanges the gradient's colors", True))

            Return items
        End Function
    End Class
End Class
