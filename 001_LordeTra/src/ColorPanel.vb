Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel, System.Security.Permissions, System.Runtime.InteropServices

Partial Friend NotInheritable Class ColorPanel

    Private bmpBackground As Bitmap = Nothing

    Friend PrimaryColor As Color = Color.FromArgb(66, 77, 87)
    Friend SecondaryColor As Color = Color.FromArgb(88, 101, 115)

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

        ' SupportsTransparentBackColor must be set and applied before BackColor is set to
        ' Transparent below; setting Transparent on a control without this style throws
        ' ArgumentException.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.DoubleBuffered = True
        Me.UpdateStyles()
        Me.BackColor = Color.Transparent
    End Sub ' New

    Public NotInheritable Class StaticHolder
        Private Sub New()
        End Sub
    End Class

End Class ' ColorPanel
