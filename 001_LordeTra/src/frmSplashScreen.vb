''' <summary>
''' Splash form whose background is a bitmap resource stretched to the form's width and height.
''' OnPaint is overridden with an empty body, so only that background is drawn and the Paint event
''' is not raised. Clicking anywhere on the form closes it.
''' </summary>
Public Class frmSplashScreen

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeSplash()

    End Sub

    Private Sub InitializeSplash()

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = pevent.Graphics

        g.DrawImage(Global.LordeTra.ImageResources.GetBitmapResource10(), New Rectangle(0, 0, Me.Width, Me.Height))
    End Sub
    Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Click
        Me.Close()
    End Sub
    Private Sub Button2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub Button3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.Close()
    End Sub

End Class
