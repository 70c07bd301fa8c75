' Draws a two-pixel separator as two one-pixel strokes: BackgroundColor at offset 0 and LineColor
' at offset 1, along the width when horizontal or down the height when vertical. The colour
' setters invalidate so the strokes repaint, and the orientation setter swaps width and height,
' keeping the longer side as the line's length. OnResize then forces the thin side back to 2 after
' every size change and repaints at once. Every extra colour and style property, and the three Set
' methods, forward to BackgroundColor, LineColor or Orientation, so all of them share the same
' three fields.
#Region "Imports"

Imports System.ComponentModel, System.Windows.Forms, System.Drawing, System.Drawing.Design

#End Region ' Imports

#Region "DividerLine"

''' <summary>
''' A simple horizontal "Rule" similar to the VB6 LABEL in HR mode.
''' </summary>
<Designer(GetType(ControlDesignerWithActions))> _
Partial Friend NotInheritable Class DividerLine

    ''' <summary>
    ''' Both colours start as Black, so a new line draws both strokes the same until one of them is
    ''' changed.
    ''' </summary>
    Private m_LineColor As Drawing.Color = Color.Black
    Private m_BackgroundColor As Drawing.Color = Color.Black
    ''' <summary>
    ''' Orientation, OnResize and OnPaintBackground all read this stored orientation; its Horizontal
    ''' default matches the 2-pixel height set in the constructor.
    ''' </summary>
    Private horizontal_increment As SeparatorStyle = SeparatorStyle.Horizontal

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
        ' Changing Height raises OnResize, which for the default Horizontal orientation also holds
        ' Height at 2, so the control starts 2 pixels thick whatever size it was given.
        Me.Height = 2
    End Sub   ' New

    ''' <summary>
    ''' Horizontal lies along the width. The other horizontal names keep that layout; only Vertical
    ''' stands on its end.
    ''' </summary>
    Public Enum SeparatorStyle
        Horizontal = 0
        Vertical = 1
        ''' <summary>
        ''' Because these names equal Horizontal (0), every "= SeparatorStyle.Horizontal" test below
        ''' is true for them as well; any other stored value, including Vertical, takes the vertical
        ''' branch.
        ''' </summary>
        HorizontalBottomOnly = Horizontal
        NoTransparent = Horizontal
    End Enum

    ''' <summary>Colour of the first stroke (offset 0).</summary>
    Public Property BackgroundColor() As Color
        Get
            Return m_BackgroundColor
        End Get
        Set(ByVal value As Color)
            m_BackgroundColor = value
            ' Invalidate only queues a repaint, so the new colour shows at the next paint.
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Colour of the second stroke (offset 1).</summary>
    Public Property LineColor() As Color
        Get
            Return m_LineColor
        End Get
        Set(ByVal value As Color)
            m_LineColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The old length carries over: a 2x80 vertical line set to Horizontal becomes 80 wide, 2 high.
    ''' </summary>
    Public Property Orientation() As SeparatorStyle
        Get
            Return horizontal_increment
        End Get
        Set(ByVal value As SeparatorStyle)
            ' The length is taken before any size changes; for example, a 120x2 horizontal line
            ' set to Vertical gets a length of 120 and ends 2 wide and 120 high.
            Dim length As Integer = Math.Max(Me.Width, Me.Height)
            ' The field is stored before resizing because each Width or Height assignment raises
            ' OnResize, which sets the thin side from the stored value; with the old Vertical
            ' still stored, setting Width to 80 would be cut back to 2.
            horizontal_increment = value
            If value = SeparatorStyle.Horizontal Then
                Me.Width = length
                Me.Height = 2
            Else
                Me.Height = length
                Me.Width = 2
            End If
        End Set
    End Property

    ' Other names the designers and callers use for the same three properties.
    Public Property StartColor() As Color
        Get
            ' Like the other colour names down to Add_BottomLeft, this goes through the
            ' BackgroundColor setter, so assigning it also invalidates the control.
            Return BackgroundColor
        End Get
        Set(ByVal value As Color)
            BackgroundColor = value
        End Set
    End Property
    Public Property Color_End() As Color
        Get
            ' Color_End reads and writes BackgroundColor, the offset-0 stroke, while Color_Start
            ' further down is tied to LineColor.
            Return BackgroundColor
        End Get
        Set(ByVal value As Color)
            BackgroundColor = value
        End Set
    End Property
    Public Property BackColor1() As Color
        Get
            Return BackgroundColor
        End Get
        Set(ByVal value As Color)
            BackgroundColor = value
        End Set
    End Property
    Public Property BackColor2() As Color
        Get
            Return BackgroundColor
        End Get
        Set(ByVal value As Color)
            BackgroundColor = value
        End Set
    End Property
    Public Property VerticalGradientBottom() As Color
        Get
            Return BackgroundColor
        End Get
        Set(ByVal value As Color)
            BackgroundColor = value
        End Set
    End Property
    Public Property LineBackColor() As Color
        Get
            Return BackgroundColor
        End Get
        Set(ByVal value As Color)
            BackgroundColor = value
        End Set
    End Property
    Public Property Add_BottomLeft() As Color
        Get
            Return BackgroundColor
        End Get
        Set(ByVal value As Color)
            BackgroundColor = value
        End Set
    End Property
    Public Property EndColor() As Color
        Get
            ' EndColor and the names after it, through Add_TopRight, all share LineColor, the
            ' offset-1 stroke.
            Return LineColor
        End Get
        Set(ByVal value As Color)
            LineColor = value
        End Set
    End Property
    Public Property Color_Start() As Color
        Get
            Return LineColor
        End Get
        Set(ByVal value As Color)
            LineColor = value
        End Set
    End Property
    Public Property BackColor3() As Color
        Get
            Return LineColor
        End Get
        Set(ByVal value As Color)
            LineColor = value
        End Set
    End Property
    Public Property VerticalGradientTop() As Color
        Get
            Return LineColor
        End Get
        Set(ByVal value As Color)
            LineColor = value
        End Set
    End Property
    Public Property LineForeColor() As Color
        Get
            Return LineColor
        End Get
        Set(ByVal value As Color)
            LineColor = value
        End Set
    End Property
    Public Property Add_TopRight() As Color
        Get
            Return LineColor
        End Get
        Set(ByVal value As Color)
            LineColor = value
        End Set
    End Property
    Public Property LayoutIncrement() As SeparatorStyle
        Get
            ' LayoutIncrement, Style, LineStyle and Opacity all run through the Orientation
            ' setter, so each one resizes the control in the same way.
            Return Orientation
        End Get
        Set(ByVal value As SeparatorStyle)
            Orientation = value
        End Set
    End Property
    Public Property Style() As SeparatorStyle
        Get
            Return Orientation
        End Get
        Set(ByVal value As SeparatorStyle)
            Orientation = value
        End Set
    End Property
    Public Property LineStyle() As SeparatorStyle
        Get
            Return Orientation
        End Get
        Set(ByVal value As SeparatorStyle)
            Orientation = value
        End Set
    End Property
    Public Property Opacity() As SeparatorStyle
        Get
            Return Orientation
        End Get
        Set(ByVal value As SeparatorStyle)
            Orientation = value
        End Set
    End Property
    ''' <summary>
    ''' SetColorA, SetColorB and SetSeparatorStyle are method forms of BackgroundColor, LineColor
    ''' and Orientation.
    ''' </summary>
    Public Sub SetColorA(ByVal value As Color)
        BackgroundColor = value
    End Sub
    Public Sub SetColorB(ByVal value As Color)
        LineColor = value
    End Sub
    Public Sub SetSeparatorStyle(ByVal value As SeparatorStyle)
        Orientation = value
    End Sub

#Region "OnResize"

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        ' Setting the thin side below raises OnResize again; the nested call finds that side
        ' already at 2, so the size does not change and the recursion stops.
        MyBase.OnResize(e)
        ' Only the thin side is forced, so dragging changes just the length; for example, a
        ' horizontal line resized to 150x40 becomes 150x2.
        If Me.LayoutIncrement = SeparatorStyle.Horizontal Then
            Me.Height = 2
        Else
            Me.Width = 2
        End If
        ' Refresh paints at once rather than waiting, because the strokes are drawn from the new
        ' Width or Height.
        Me.Refresh()
    End Sub ' OnResize

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)

        ' The base call first fills the control with its BackColor; the two strokes below then
        ' cover rows 0 and 1 (or columns 0 and 1) with BackgroundColor and LineColor.
        MyBase.OnPaintBackground(e)
        If Me.LayoutIncrement = SeparatorStyle.Horizontal Then
            ' Each pen is disposed by its Using block, and each DrawLine has its own Try, so a
            ' failure on one stroke still lets the other one draw.
            Using p As New Pen(Me.BackgroundColor)
                Try
                    e.Graphics.DrawLine(p, 0, 0, Me.Width, 0)
                Catch

                End Try
            End Using

            Using p As New Pen(Me.LineColor)
                Try
                    ' Using Width as the end point runs the stroke to the right edge; an 80-wide
                    ' line draws from x=0 to x=80.
                    e.Graphics.DrawLine(p, 0, 1, Me.Width, 1)
                Catch

                End Try
            End Using
        Else
            Using p As New Pen(Me.BackgroundColor)
                Try
                    e.Graphics.DrawLine(p, 0, 0, 0, Me.Height)
                Catch

                End Try
            End Using

            Using p As New Pen(Me.LineColor)
                Try
                    e.Graphics.DrawLine(p, 1, 0, 1, Me.Height)
                Catch

                End Try
            End Using
        End If

    End Sub

#End Region ' OnResize

End Class ' DividerLine
#End Region ' DividerLine
