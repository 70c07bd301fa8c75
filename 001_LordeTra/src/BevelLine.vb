''' <summary>
''' Draws a thin beveled divider: a dark 1-pixel line next to a light 1-pixel line, running either
''' across the control's width or down its height. The stored orientation drives both sizing and
''' painting. OnResize pins the thin side to 2 pixels after every size change and then repaints.
''' OnPaintBackground draws the dark line at offset 0 and the light line at offset 1. The
''' constructor sets a height of 2 and docks the control to the top, so a new instance starts as a
''' full-width horizontal rule.
''' </summary>
<System.ComponentModel.Designer(GetType(BevelLineDesigner))> _
Public Class BevelLine

    Public Enum Orientation2
        Horizontal = 0
        Vertical = 1
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Set the height of the control.
        Me.Height = 2
        Me.Dock = DockStyle.Top

    End Sub

    ''' <summary>
    ''' The default colors give a sunken look, with the darker line on top or on the left.
    ''' </summary>
    Private _LeftColor As Color = SystemColors.ControlDarkDark

    Private _RightColor As Color = SystemColors.ControlLight

    Private _Style As Orientation2 = Orientation2.Horizontal

    Public Function GetDarkColor() As Color
        Return _LeftColor
    End Function
    Public Sub SetDarkColor(ByVal Value As Color)
        _LeftColor = Value
    End Sub

    Public Function GetLightColor() As Color
        Return _RightColor
    End Function
    Public Sub SetLightColor(ByVal Value As Color)
        _RightColor = Value
    End Sub

    Public Function GetOrientation() As Orientation2
        Return _Style
    End Function
    Public Sub SetOrientation(ByVal Value As Orientation2)
        _Style = Value
        If Value = Orientation2.Horizontal Then
            Me.Width = Me.Height
            Me.Height = 2
        Else
            Me.Height = Me.Width
            Me.Width = 2
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)

        'Set the width/height of the control.
        If GetOrientation() = Orientation2.Horizontal Then
            Me.Height = 2
        Else
            Me.Width = 2
        End If
        Refresh()
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)

        If GetOrientation() = Orientation2.Horizontal Then

            'create the 1 pixel lines
            Using darkPen As New Pen(GetDarkColor()), lightPen As New Pen(GetLightColor())
                With e.Graphics
                    ' The Width and Height properties are read at paint time, so each line spans
                    ' the whole control.
                    .DrawLine(darkPen, 0, 0, Width, 0)
                    .DrawLine(lightPen, 0, 1, Width, 1)
                End With
            End Using

        Else

            'create the 1 pixel lines
            Using darkPen As New Pen(GetDarkColor()), lightPen As New Pen(GetLightColor())
                With e.Graphics
                    .DrawLine(darkPen, 0, 0, 0, Height)
                    .DrawLine(lightPen, 1, 0, 1, Height)
                End With
            End Using

        End If
    End Sub

End Class
