Imports System.Windows.Forms
Imports LordeTra

''' <summary>
''' The splash window of the start (S1) and the shared pieces it rests on: the placeholder image
''' resources and the version text.
''' </summary>
Public Class SharedFormsTests

    <Fact>
    Public Sub SplashOpensWithItsImageAndVersion()
        Using splash As New frmSplash()
            splash.Show()
            Application.DoEvents()
            Assert.NotNull(splash.PictureBox1.Image)
            Assert.Equal(GetType(frmSplash).Assembly.GetName().Version.ToString(), splash.Version.Text)
            Assert.Equal(FormBorderStyle.None, splash.FormBorderStyle)
            splash.Close()
        End Using
    End Sub

End Class
