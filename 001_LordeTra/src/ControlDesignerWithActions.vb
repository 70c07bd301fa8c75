Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Windows Forms designer for the DividerLine control that supplies a smart-tag panel and limits
''' the resize handles. ActionLists builds one collection on first read, holding a ControlActionList
''' for the designed component, and returns that same collection on later reads. The list's
''' GetSortedActionItems returns a header, three property items and one method item, all filed under
''' the header's own text as their category. SelectionRules casts the designed control to
''' DividerLine and offers resize handles only on the two sides that match its orientation.
''' PostFilterProperties removes seven properties from the grid before the base filter runs.
''' </summary>
Friend NotInheritable Class ControlDesignerWithActions
	Inherits ControlDesigner

	''' <summary>
	''' Holds the action lists; stays Nothing until ActionLists is first read and is reused
	''' afterwards.
	''' </summary>
	Private _actionListColl As DesignerActionListCollection

	Friend NotInheritable Class ControlActionList
		Inherits DesignerActionList

#Region " Constructors "

		''' <summary>
		''' Class used to list actions in the Designer tab.
		''' </summary>
		''' <param name="ctl">Control item.</param>
		Public Sub New(ByVal ctl As IComponent)
			' The base DesignerActionList keeps ctl as its Component, which the designer host uses
			' to tie this list to the selected control.
			MyBase.New(ctl)
		End Sub

#End Region

#Region " Methods "

		''' <summary>
		''' Provides the created items to the Designer.
		''' </summary>
		Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
			' Items appear in the order they are added, so the header must come first.
			Dim items As New DesignerActionItemCollection

			' This header text is also passed as the category of every item below, which places
			' all four items under it.
			items.Add(New DesignerActionHeaderItem(StringTable.GetString(-1894267555)))

			items.Add( _
				New DesignerActionPropertyItem( _
					StringTable.GetString(-1894380335), _
					StringTable.GetString(-1894380348), _
					StringTable.GetString(-1894267555), _
					StringTable.GetString(-1894380486)))

			items.Add( _
				New DesignerActionPropertyItem( _
					StringTable.GetString(-1894380516), _
					StringTable.GetString(-1894380525), _
					StringTable.GetString(-1894267555), _
					StringTable.GetString(-1894380543)))

			items.Add( _
				New DesignerActionPropertyItem( _
					StringTable.GetString(-1894380441), _
					StringTable.GetString(-1894380463), _
					StringTable.GetString(-1894267555), _
					StringTable.GetString(-1894380478)))

			' Me is the list that owns the method, and the final True also exposes the item as a
			' designer verb in the control's context menu.
			items.Add( _
				New DesignerActionMethodItem( _
					Me, _
					StringTable.GetString(-1894380134), _
					StringTable.GetString(-1894380155), _
					StringTable.GetString(-1894267555), _
					StringTable.GetString(-1894380041), _
					True))

			Return items
		End Function

#End Region

	End Class

#Region " Private Functions "

	''' <summary>
	''' Gets the Control object.
	''' </summary>
	Private Function GetDividerLine() As DividerLine
		' CType throws InvalidCastException if this designer is attached to a control that is not
		' a DividerLine.
		Return CType(Control, DividerLine)
	End Function

#End Region

#Region " Properties "

	''' <summary>
	''' Specifies the action list for SmartTags.
	''' </summary>
	Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
		Get
			' Builds the collection only once.
			If _actionListColl Is Nothing Then
				_actionListColl = New DesignerActionListCollection
				_actionListColl.Add(New ControlDesignerWithActions.ControlActionList(Component))
			End If

			Return _actionListColl
		End Get
	End Property

	Public Overrides ReadOnly Property SelectionRules() As System.Windows.Forms.Design.SelectionRules
		Get
			' Moving is always allowed; only the choice of sizeable edges depends on orientation.
			Dim sr As System.Windows.Forms.Design.SelectionRules = System.Windows.Forms.Design.SelectionRules.Moveable

			' A Horizontal line gets left and right handles, so only its width can be dragged; any
			' other orientation gets top and bottom handles, so only its height can.
			If GetDividerLine().Orientation = DividerLine.SeparatorStyle.Horizontal Then
				sr = sr Or System.Windows.Forms.Design.SelectionRules.LeftSizeable
				sr = sr Or System.Windows.Forms.Design.SelectionRules.RightSizeable
			Else
				sr = sr Or System.Windows.Forms.Design.SelectionRules.TopSizeable
				sr = sr Or System.Windows.Forms.Design.SelectionRules.BottomSizeable
			End If

			Return sr
		End Get
	End Property

#End Region

#Region " Methods "

	''' <summary>
	''' Removes un-needed property references for this designer.
	''' </summary>
	Protected Overrides Sub PostFilterProperties(ByVal properties As IDictionary)
		' IDictionary.Remove does nothing when the key is absent, so a name that is not in the
		' grid causes no error.
		properties.Remove(StringTable.GetString(-1894380069))
		properties.Remove(StringTable.GetString(-1894380085))
		properties.Remove(StringTable.GetString(-1894380239))
		properties.Remove(StringTable.GetString(-1894380267))
		properties.Remove(StringTable.GetString(-1894380281))
		properties.Remove(StringTable.GetString(-1894380168))
		properties.Remove(StringTable.GetString(-1894380184))
		' The base filter runs after the removals and sees the reduced set.
		MyBase.PostFilterProperties(properties)
	End Sub

#End Region
End Class
