' Temporarily changes how a Graphics object draws and puts the old setting back afterwards, and
' supplies the colours and renderer for tool strips. Each scope class saves a setting in its
' constructor, applies its own value, and restores the saved one in Dispose, so it is meant to
' wrap drawing code in a Using block. Scopes that share one Graphics should be disposed in reverse
' order of creation. Otherwise an earlier saved value can be overwritten by a later one.
Imports System.ComponentModel, System.IO,System.Text.RegularExpressions,System.Xml,System.Drawing.Drawing2D

Public NotInheritable Class SmoothingModeScope
    Implements IDisposable

    Private g As Graphics
    Private PrevSmooth As SmoothingMode
    Public Sub New(ByVal g As Graphics)
        Me.g = g
        ' The mode is saved before it is changed, because Dispose writes back exactly this value.
        Me.PrevSmooth = Me.g.SmoothingMode
        Me.g.SmoothingMode = SmoothingMode.AntiAlias
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.g.SmoothingMode = PrevSmooth
    End Sub
End Class
Public NotInheritable Class TextRenderingScope
    Implements IDisposable

    Private g As Graphics
    Private PrevText_Render As System.Drawing.Text.TextRenderingHint
    Public Sub New(ByVal g As Graphics)
        Me.g = g
        ' Saving the hint first lets text drawn after Dispose render as it did before the scope.
        Me.PrevText_Render = Me.g.TextRenderingHint
        Me.g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.g.TextRenderingHint = PrevText_Render
    End Sub

End Class

''' <summary>
''' Returns fixed colours for the tool strip and menu strip gradients. Only the overridden
''' properties differ from the base table.
''' </summary>
Public NotInheritable Class CustomColorTable
    Inherits ProfessionalColorTable
    Public Sub New()
    End Sub
    Public Overrides ReadOnly Property ToolStripGradientBegin() As Color
        Get
            Return Color.BlueViolet
        End Get
    End Property
    Public Overrides ReadOnly Property ToolStripGradientMiddle() As Color
        Get
            Return Color.CadetBlue
        End Get
    End Property
    Public Overrides ReadOnly Property ToolStripGradientEnd() As Color
        Get
            Return Color.CornflowerBlue
        End Get
    End Property

#Region "Menu Colors"
    Public Overrides ReadOnly Property MenuStripGradientBegin() As Color
        Get
            Return Color.Salmon
        End Get
    End Property
    Public Overrides ReadOnly Property MenuStripGradientEnd() As Color
        Get
            Return Color.OrangeRed
        End Get
    End Property
#End Region

End Class
Public NotInheritable Class ClipScope
    Implements IDisposable
    Private myGraph As Graphics
    Private myRegion As Region
    Public Sub New(ByVal g As Graphics, ByVal myPath As System.Drawing.Drawing2D.GraphicsPath)
        myGraph = g
        ' The region read here is held until Dispose, which restores it as the clip and then
        ' disposes it.
        myRegion = g.Clip
        Dim newRegion As Region = myRegion.Clone
        ' Intersecting with the current clip means the scope can only narrow the drawable area,
        ' never widen it.
        newRegion.Intersect(myPath)
        myGraph.Clip = newRegion
        newRegion.Dispose()
    End Sub
    Public Sub New(ByVal g As Graphics, ByVal myRegion As Region)
        myGraph = g
        Me.myRegion = g.Clip
        Dim newRegion As Region = Me.myRegion.Clone
        newRegion.Intersect(myRegion)
        myGraph.Clip = newRegion
        newRegion.Dispose()
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        myGraph.Clip = myRegion
        myRegion.Dispose()
    End Sub
End Class
Public NotInheritable Class CustomToolStripRenderer
    Inherits ToolStripProfessionalRenderer
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returning without calling the base method means tool strip borders are never drawn.
    ''' </summary>
    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
        Return
    End Sub

    Protected Overrides Sub OnRenderToolStripPanelBackground(ByVal e As ToolStripPanelRenderEventArgs)
        MyBase.OnRenderToolStripPanelBackground(e)
    End Sub
End Class

Friend NotInheritable Class EmptyHelper
    Public Sub New()
    End Sub
End Class
