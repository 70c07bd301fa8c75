' Designer for the BottomBevel control: it ties the edges that can be dragged to the control's
' orientation, hides several properties from the property grid and supplies a smart-tag panel. The
' nested action list reads and writes the control's HighlightColor, LightColor and Orientation
' directly. Its SwapColors command asks the designer UI service to refresh the panel afterwards.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Public NotInheritable Class GradientPanelDesigner
    Inherits ControlDesigner

    ''' <summary>
    ''' Built on the first ActionLists read and returned on every later read, so one list instance
    ''' is reused.
    ''' </summary>
    Private mColl As DesignerActionListCollection

    ''' <summary>
    ''' DirectCast throws if the designed control is not a BottomBevel.
    ''' </summary>
    Private Function mControl() As BottomBevel
        Return DirectCast(Me.Control, BottomBevel)
    End Function

    Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
        Get
            If mColl Is Nothing Then
                mColl = New DesignerActionListCollection
                Me.mColl.Add(New GradientPanelActionList(Me.Component))
            End If

            Return mColl
        End Get
    End Property

    Public Overrides ReadOnly Property SelectionRules() As System.Windows.Forms.Design.SelectionRules
        Get
            ' Moving is always allowed; Left_To_Right adds left and right resize handles, and any
            ' other orientation adds top and bottom ones.
            Dim oRules As System.Windows.Forms.Design.SelectionRules = System.Windows.Forms.Design.SelectionRules.Moveable
            If Me.mControl().Orientation = BottomBevel.BottomBevelOrientation.Left_To_Right Then
                oRules = oRules Or System.Windows.Forms.Design.SelectionRules.LeftSizeable Or System.Windows.Forms.Design.SelectionRules.RightSizeable
            Else
                oRules = oRules Or System.Windows.Forms.Design.SelectionRules.TopSizeable Or System.Windows.Forms.Design.SelectionRules.BottomSizeable
            End If
            Return oRules
        End Get
    End Property

    Protected Overrides Sub PostFilterProperties(ByVal properties As System.Collections.IDictionary)
        'This method allows me to prevent these properties from
        'being viewed in the property grid.
        properties.Remove("Location")
        properties.Remove("MainMenuStrip")
        properties.Remove("Anchor")
        properties.Remove("AutoScrollMargin")
        properties.Remove("AutoScrollMinSize")
        properties.Remove("GenerateMember")
        properties.Remove("Modifiers")

        MyBase.PostFilterProperties(properties)
    End Sub


    Public NotInheritable Class GradientPanelActionList
        Inherits DesignerActionList

        ''' <summary>
        ''' The BottomBevel whose properties the smart tag edits.
        ''' </summary>
        Private mo As BottomBevel
        Private mdsUI As DesignerActionUIService = Nothing

        'The custom constructor accepts the instance of the control whose properties
        'we want to expose.
        Public Sub New(ByVal c As IComponent)
            MyBase.New(c)
            mo = DirectCast(c, BottomBevel)
            ' The UI service is looked up once here and used by SwapColors to refresh the panel.
            mdsUI = DirectCast(Me.GetService(GetType(DesignerActionUIService)), DesignerActionUIService)
        End Sub

        ''' <summary>
        ''' Color1 and Color2 are the smart-tag names for HighlightColor and LightColor; the strings
        ''' given to DesignerActionPropertyItem must match these property names exactly, since the
        ''' panel binds them by name.
        ''' </summary>
        Public Property Color1() As Color
            Get
                Return mo.HighlightColor
            End Get
            Set(ByVal value As Color)
                mo.HighlightColor = value
            End Set
        End Property

        Public Property Color2() As Color
            Get
                Return mo.LightColor
            End Get
            Set(ByVal value As Color)
                mo.LightColor = value
            End Set
        End Property

        Public Property Orientation() As BottomBevel.BottomBevelOrientation
            Get
                Return mo.Orientation
            End Get
            Set(ByVal value As BottomBevel.BottomBevelOrientation)
                mo.Orientation = value
            End Set
        End Property

        Public Sub SwapColors()
            Dim oColor As Color
            oColor = mo.HighlightColor
            mo.HighlightColor = mo.LightColor
            ' The temporary holds the old highlight color so the two values can be exchanged.
            mo.LightColor = oColor

            'Notify the IDE that properties have changed on my component.  This way
            'the IDE will refresh the property grid to show the current values of the
            'control properties.
            mdsUI.Refresh(mo)

        End Sub

        Public Overrides Function GetSortedActionItems() As System.ComponentModel.Design.DesignerActionItemCollection
            'Here we'll add the headers and properties.
            Dim list As New DesignerActionItemCollection()

            'Add a header item for the first control-specific section.
            list.Add(New _
              DesignerActionHeaderItem("Appearence"))

            ' Each item's category is Appearence, the same text as the header, so all items appear
            ' under that header.
            list.Add(New _
              DesignerActionPropertyItem("Color1", _
              "First Color", _
              "Appearence", _
              "Sets the first color"))

            list.Add(New _
              DesignerActionPropertyItem("Color2", _
              "Second Color", _
              "Appearence", _
              "Sets the second color"))

            list.Add(New _
              DesignerActionPropertyItem("Orientation", _
              "Orientation", _
              "Appearence", _
              "Sets the vertical or horizontal orientation"))

            'Add an action method item for swapping the colors.
            list.Add(New _
              DesignerActionMethodItem(Me, _
              "SwapColors", _
              "&Swap Colors", _
              "Appearence", _
              "Switches the two colors", _
              True))

            ' The panel shows the items in this order: header, two colors, orientation, then the
            ' swap command, which the final True also offers as a designer verb.
            Return list
        End Function
    End Class
End Class
