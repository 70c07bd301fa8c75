#Region "Imports"

Imports System.ComponentModel, System.Windows.Forms, System.Drawing, System.Drawing.Design

#End Region ' Imports

#Region "DividerLine"

''' <summary>
''' A simple horizontal "Rule" similar to the VB6 LABEL in HR mode.
''' </summary>
<Designer(GetType(ControlDesignerWithActions))> _
Partial Friend NotInheritable Class DividerLine

    Private m_LineColor As Drawing.Color = Color.Black
    Private m_BackgroundColor As Drawing.Color = Color.Black
    Private horizontal_increment As SeparatorStyle = SeparatorStyle.Horizontal

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
        ' The thickness is fixed at 2 pixels: offset 0 is painted in BackgroundColor and offset 1
        ' in LineColor.
        Me.Height = 2
    End Sub   ' New

#Region "OnResize"

    ''' <summary>
    ''' Only the length can be resized. The cross-axis size is forced back to 2 for either
    ''' orientation, and the whole control is then repainted.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        If Me.LayoutIncrement = SeparatorStyle.Horizontal Then
            Me.Height = 2
        Else
            Me.Width = 2
        End If
        Me.Refresh()
    End Sub ' OnResize

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)

        MyBase.OnPaintBackground(e)
        ' The background stroke is drawn first so the line stroke lies beside it, not under it.
        ' Width or Height is used as the end point, which is one past the last pixel.
        If Me.LayoutIncrement = SeparatorStyle.Horizontal Then
            Using p As New Pen(Me.BackgroundColor)
                Try
                    e.Graphics.DrawLine(p, 0, 0, Me.Width, 0)
                Catch

                End Try
            End Using

            Using p As New Pen(Me.LineColor)
                Try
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
