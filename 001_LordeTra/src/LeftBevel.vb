''' <summary>
''' Paints a two-pixel bevel that is docked to the left by default, with a dark shadow line beside a
''' light one. It starts as Vertical, so the Height = 2 in the constructor raises OnResize, which
''' forces the width to 2 instead. The left dock then sets the height. The Orientation setter swaps
''' width and height, and OnResize keeps the thin side at 2 pixels on every resize before repainting
''' at once.
''' </summary>
<System.ComponentModel.Designer(GetType(LeftBevelDesigner))> _
Public NotInheritable Class LeftBevel
    Inherits System.Windows.Forms.UserControl

#Region "Class Level Variables..."
    Public Enum LeftBevelOrientation As Integer
        Horizontal
        Vertical
    End Enum
    Private __Color_FirstLine As Color = SystemColors.ControlDark
    Private __Color_SecondLine As Color = SystemColors.ControlLight
    Private __MyAlignment As LeftBevelOrientation = LeftBevelOrientation.Vertical
#End Region

#Region "Sub New..."
    Public Sub New()
        InitializeComponent()
        Me.Height = 2
        Me.Dock = DockStyle.Left
    End Sub
#End Region

#Region "Orientation Property..."
    Public Property Orientation() As LeftBevelOrientation
        Get
            Return __MyAlignment
        End Get
        Set(ByVal NewAlignment As LeftBevelOrientation)
            __MyAlignment = NewAlignment
            'Process Settings..
            If NewAlignment = LeftBevelOrientation.Horizontal Then
                ' The old long side becomes the new length. A vertical bar 2 wide and 300 high,
                ' switched to Horizontal, becomes 300 wide and 2 high.
                Me.Width = Me.Height
                Me.Height = 2
            Else
                Me.Height = Me.Width
                Me.Width = 2
            End If
        End Set
    End Property
#End Region

#Region "Shadow Color Property..."
    Public Property ShadowColor() As Color
        Get
            Return __Color_FirstLine
        End Get
        Set(ByVal NewColor As Color)
            __Color_FirstLine = NewColor
        End Set
    End Property
#End Region

#Region "Light Color Property..."
    Public Property LightColor() As Color
        Get
            Return __Color_SecondLine
        End Get
        Set(ByVal NewColor As Color)
            __Color_SecondLine = NewColor
        End Set
    End Property
#End Region

#Region "Overloaded Methods..."
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Only the thin side is reset, so docking still controls the long side.
        If Orientation = LeftBevelOrientation.Horizontal Then
            Me.Height = 2
        Else
            Me.Width = 2
        End If
        'Repaint the Control..
        Me.Refresh()
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        Using ShadowPen As New Pen(ShadowColor), LightPen As New Pen(LightColor)
        If Orientation = LeftBevelOrientation.Horizontal Then
            ' The shadow goes on row 0 or column 0 and the light line next to it, so the darker
            ' edge is the outer one.
            e.Graphics.DrawLine(ShadowPen, 0, 0, Me.Width, 0) 'Draw The Shadow Line...
            e.Graphics.DrawLine(LightPen, 0, 1, Me.Width, 1) 'Draw The Light Line...
        Else
            ' Vertical lines begin at y = 1, so the top pixel row shows only the background
            ' painted by the base call.
            e.Graphics.DrawLine(ShadowPen, 0, 1, 0, Me.Height) 'Draw The Shadow Line...
            e.Graphics.DrawLine(LightPen, 1, 1, 1, Me.Height) 'Draw The Light Line...
        End If
        End Using
    End Sub
#End Region

End Class
