' Adds a smart-tag panel to the designer of a control. ControlActionDesigner builds its action
' list collection on first request. That collection holds one ControlActionList for the designed
' component, and the list returns a "Provider details" header with one ProviderName property item.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Friend NotInheritable Class ControlActionDesigner : Inherits ControlDesigner

    Private _actionLists As DesignerActionListCollection
    ''' <summary>
    ''' CType throws InvalidCastException if the designed control is not a HoverButtonControl.
    ''' </summary>
    Private ReadOnly Property MyControl As HoverButtonControl
        Get
            Return CType(Me.Control, HoverButtonControl)
        End Get
    End Property
    Public Overrides ReadOnly Property ActionLists As DesignerActionListCollection
        Get
            ' The collection is built on first read and cached, so later reads return the same
            ' ControlActionList.
            If _actionLists Is Nothing Then
                _actionLists = New DesignerActionListCollection
                _actionLists.Add(New ControlActionList(Component))
            End If

            Return _actionLists
        End Get
    End Property
End Class

#Region "Hover Button DesignerActionList"
Friend NotInheritable Class ControlActionList : Inherits DesignerActionList
    Private _designerActionUIService As DesignerActionUIService = Nothing
    Public Sub New(ByVal e As IComponent)

        MyBase.New(e)

        'Save a reference to the DesignerActionUIService service when the ActionList is constructed.
        _designerActionUIService = CType(GetService(GetType(DesignerActionUIService)), DesignerActionUIService)


    End Sub
    Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
        Dim items As New DesignerActionItemCollection

        items.Add(New DesignerActionHeaderItem("Provider details"))
        ' The category argument repeats the header text, which puts this item under that header.
        items.Add(New DesignerActionPropertyItem("ProviderName", "ProviderName", "Provider details", "Provider display name"))
        Return items
    End Function

End Class

#End Region
