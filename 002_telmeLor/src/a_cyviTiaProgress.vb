' Holds optional WinForms progress controls that callers assign: a bar, a host form, a group box
' and a label. It can also reset those controls. Each Clear method acts only when both
' ProgressForm and its matching control are set. It then calls Application.DoEvents so pending
' window messages, including the repaint, are processed before the caller continues. Every member
' reports failures through cyviTiaException instead of throwing them.
Option Explicit On
Imports System.Windows.Forms
Public Class a_cyviTiaProgress

    ''' <summary>
    ''' All four controls start as Nothing. While ProgressForm is Nothing, every Clear method does
    ''' nothing, even if its own control is set.
    ''' </summary>
    Protected a_ProgressBar As ProgressBar = Nothing
    Protected a_ProgressForm As Form = Nothing
    Protected a_ProgressGroupBox As GroupBox = Nothing
    Protected a_ProgressLabel As Label = Nothing
    Private cyviTia As CyviTia

    ''' <summary>
    ''' The parent is kept so the Clear methods can write through cyviTia.Progress.
    ''' </summary>
    Friend Sub New(ByVal Parent As CyviTia)
        Try
            cyviTia = Parent
        Catch excep As Exception
            cyviTiaException(excep, "")
        End Try
    End Sub

    Public Property ProgressBar() As ProgressBar
        Get
            Try
                ProgressBar = a_ProgressBar
            Catch excep As Exception
                cyviTiaException(excep, "")
            End Try
        End Get
        Set(ByVal value As ProgressBar)
            Try
                a_ProgressBar = value
            Catch excep As Exception
                cyviTiaException(excep, "")
            End Try
        End Set
    End Property

    Public Property ProgressForm() As Form
        Get
            Try
                ProgressForm = a_ProgressForm
            Catch excep As Exception
                cyviTiaException(excep, "")
            End Try
        End Get
        Set(ByVal value As Form)
            Try
                a_ProgressForm = value
            Catch excep As Exception
                cyviTiaException(excep, "")
            End Try
        End Set
    End Property

    Public Property ProgressGroupBox() As GroupBox
        Get
            Try
                ProgressGroupBox = a_ProgressGroupBox
            Catch excep As Exception
                cyviTiaException(excep, "")
            End Try
        End Get
        Set(ByVal value As GroupBox)
            Try
                a_ProgressGroupBox = value
            Catch excep As Exception
                cyviTiaException(excep, "")
            End Try
        End Set
    End Property

    Public Property ProgressLabel() As Label
        Get
            Try
                ProgressLabel = a_ProgressLabel
            Catch excep As Exception
                cyviTiaException(excep, "")
            End Try
        End Get
        Set(ByVal value As Label)
            Try
                a_ProgressLabel = value
            Catch excep As Exception
                cyviTiaException(excep, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Setting Value to 0 throws ArgumentOutOfRangeException if the bar's Minimum is above 0. That
    ''' exception is caught and reported below, and the bar is left as it was.
    ''' </summary>
    Public Sub ClearProgressBar()
        Try
            ' And, not AndAlso, evaluates both sides. Here that only means reading two properties.
            If (ProgressForm Is Nothing) = False And (ProgressBar Is Nothing) = False Then
                ' The checks read this instance's properties, but the write goes through
                ' cyviTia.Progress.
                cyviTia.Progress.ProgressBar.Value = 0
                ' Without this call, the reset may not be painted until the caller's work returns
                ' control to the message loop.
                Application.DoEvents()
            End If
        Catch excep As Exception
            cyviTiaException(excep, "")
        End Try
    End Sub
    Public Sub ClearProgressLabel()
        Try
            If (ProgressForm Is Nothing) = False And (ProgressLabel Is Nothing) = False Then
                ' The label text is set to the empty string, not hidden, so the control keeps its
                ' place in the layout.
                cyviTia.Progress.ProgressLabel.Text = ""
                Application.DoEvents()
            End If
        Catch excep As Exception
            cyviTiaException(excep, "")
        End Try
    End Sub
    Public Sub ClearProgressGroupBox()
        Try
            If (ProgressForm Is Nothing) = False And (ProgressGroupBox Is Nothing) = False Then
                ' This clears only the group box caption. The controls inside the group box are
                ' left as they are.
                cyviTia.Progress.ProgressGroupBox.Text = ""
                Application.DoEvents()
            End If
        Catch excep As Exception
            cyviTiaException(excep, "")
        End Try
    End Sub

End Class
