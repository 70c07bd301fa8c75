' Paints a two-pixel bevel that is docked to the bottom by default: a highlight line lies over a
' slightly darker light line. The Orientation setter swaps width and height so the bevel can run
' across or down. OnResize sets the thin side back to 2 pixels after every size change and
' repaints. OnPaintBackground reads Orientation and both colors on each paint, so a changed color
' shows at the next paint.
#Region "Imports..."
#End Region

<System.ComponentModel.Designer(GetType(GradientPanelDesigner))> Public NotInheritable Class BottomBevel
    Inherits System.Windows.Forms.UserControl

#Region "Class Level Variables..."

    Public Enum BottomBevelOrientation As Integer
        Horizontal
        Vertical
        ''' <summary>
        ''' Left_To_Right has the same value as Horizontal, so either name selects the same branch
        ''' everywhere.
        ''' </summary>
        Left_To_Right = Horizontal
    End Enum
    ''' <summary>
    ''' This ControlLightLight value backs HighlightColor and is drawn on the outer row or column.
    ''' The ControlLight value below backs LightColor and is drawn on the inner one.
    ''' </summary>
    Private __Color_ColorLight As Color = SystemColors.ControlLightLight
    Private __Color_ColorDark As Color = SystemColors.ControlLight
    Private __Direction As BottomBevelOrientation = BottomBevelOrientation.Horizontal
#End Region

#Region "Sub New..."
    Public Sub New()
        InitializeComponent()
        ' The height of 2 leaves room for exactly the two one-pixel lines drawn in
        ' OnPaintBackground, and the bottom dock stretches the width.
        Me.Height = 2
        Me.Dock = DockStyle.Bottom
    End Sub
#End Region

#Region "Orientation Property..."
    Public Property Orientation() As BottomBevelOrientation
        Get
            Return __Direction
        End Get
        Set(ByVal NewDirection As BottomBevelOrientation)
            __Direction = NewDirection
            'Process Settings..
            If NewDirection = BottomBevelOrientation.Horizontal Then
                ' The old long side becomes the new length. A vertical bar 2 wide and 300 high
                ' becomes 300 wide and 2 high.
                Me.Width = Me.Height
                Me.Height = 2
            Else
                Me.Height = Me.Width
                Me.Width = 2
            End If
        End Set
    End Property
#End Region

#Region "Highlight Color Property..."
    Public Property HighlightColor() As Color
        Get
            Return __Color_ColorLight
        End Get
        Set(ByVal NewColor As Color)
            __Color_ColorLight = NewColor
        End Set
    End Property
#End Region

#Region "Light Color Property..."
    Public Property LightColor() As Color
        Get
            Return __Color_ColorDark
        End Get
        Set(ByVal NewColor As Color)
            __Color_ColorDark = NewColor
        End Set
    End Property
#End Region

#Region "Overloaded Methods..."
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Only the thin side is forced, so the long side keeps whatever docking or layout gives
        ' it.
        If Orientation = BottomBevelOrientation.Horizontal Then
            Me.Height = 2
        Else
            Me.Width = 2
        End If
        'Repaint the Control..
        Me.Refresh()
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        Using LightPen As New Pen(HighlightColor), DarkPen As New Pen(LightColor)
            If Orientation = BottomBevelOrientation.Horizontal Then
                ' Row 0 gets the highlight color and row 1 gets the light color, which fills the
                ' 2-pixel height.
                e.Graphics.DrawLine(LightPen, 0, 0, Me.Width, 0) 'Draw The Light Line...
                e.Graphics.DrawLine(DarkPen, 0, 1, Me.Width, 1) 'Draw The Dark Line...
            Else
                e.Graphics.DrawLine(LightPen, 0, 0, 0, Me.Height) 'Draw The Light Line...
                e.Graphics.DrawLine(DarkPen, 1, 0, 1, Me.Height) 'Draw The Dark Line...
            End If
        End Using
    End Sub
#End Region

End Class
