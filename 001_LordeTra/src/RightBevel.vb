''' <summary>
''' Two-pixel bevel docked to the right edge, vertical by default. LightColor is the first line and
''' HighlightColor the second.
''' </summary>
<System.ComponentModel.Designer(GetType(FindPanelDesigner))> _
Public NotInheritable Class RightBevel
    Inherits System.Windows.Forms.UserControl

#Region "Class Level Variables..."
    Public Enum RightBevelOrientation As Integer
        Horizontal
        Vertical
    End Enum
    Private __Color_FirstLine As Color = SystemColors.ControlLight
    Private __Color_SecondLine As Color = SystemColors.ControlLightLight
    Private __Direction As RightBevelOrientation = RightBevelOrientation.Vertical
#End Region

#Region "Sub New..."
    Public Sub New()
        InitializeComponent()
        ' The resize this raises makes OnResize set the width to 2 in the default Vertical
        ' orientation. Dock Right then stretches the height.
        Me.Height = 2
        Me.Dock = DockStyle.Right
    End Sub
#End Region

#Region "Orientation Property..."
    Public Property Orientation() As RightBevelOrientation
        Get
            Return __Direction
        End Get
        Set(ByVal NewDirection As RightBevelOrientation)
            ' The old long side carries over. For example, a 2x58 vertical bar set to Horizontal
            ' becomes 58 wide and 2 high.
            __Direction = NewDirection
            'Process Settings..
            If NewDirection = RightBevelOrientation.Horizontal Then
                Me.Width = Me.Height
                Me.Height = 2
            Else
                Me.Height = Me.Width
                Me.Width = 2
            End If
        End Set
    End Property
#End Region

#Region "Light Color Property..."
    Public Property LightColor() As Color
        Get
            Return __Color_FirstLine
        End Get
        Set(ByVal NewColor As Color)
            __Color_FirstLine = NewColor
        End Set
    End Property
#End Region

#Region "Highlight Color Property..."
    Public Property HighlightColor() As Color
        Get
            Return __Color_SecondLine
        End Get
        Set(ByVal NewColor As Color)
            __Color_SecondLine = NewColor
        End Set
    End Property
#End Region

#Region "Overloaded Methods..."
    ''' <summary>
    ''' Setting the thickness here raises Resize again only while the value changes, so this runs at
    ''' most one extra time.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        If Orientation = RightBevelOrientation.Horizontal Then
            Me.Height = 2
        Else
            Me.Width = 2
        End If
        'Repaint the Control..
        Me.Refresh()
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        Using lightPen As New Pen(LightColor), highlightPen As New Pen(HighlightColor)
            If Orientation = RightBevelOrientation.Horizontal Then
                e.Graphics.DrawLine(lightPen, 0, 0, Me.Width, 0) 'Draw The Light Line...
                e.Graphics.DrawLine(highlightPen, 0, 1, Me.Width, 1) 'Draw The Highlight Line...
            Else
                ' Vertical lines start at y = 1, leaving the top pixel row unpainted. Horizontal lines
                ' span from x = 0.
                e.Graphics.DrawLine(lightPen, 0, 1, 0, Me.Height) 'Draw The Light Line...
                e.Graphics.DrawLine(highlightPen, 1, 1, 1, Me.Height) 'Draw The Highlight Line...
            End If
        End Using
    End Sub
#End Region

End Class
