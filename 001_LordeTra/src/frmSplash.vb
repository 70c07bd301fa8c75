Partial Public NotInheritable Class frmSplash

    Public Sub New()

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Replaces the image set by the designer. This must come after InitializeComponent,
        ' because PictureBox1 does not exist before that call.
        Me.PictureBox1.Image = ImageResources.GetBitmapResource175()

        ' Add any initialization after the InitializeComponent() call.

        Me.Copyright.Text = ""

    End Sub

    Private Sub frmSplash_Load(ByVal e As Object, ByVal m As System.EventArgs) Handles MyBase.Load

        Try

            Me.Version.Text = "" + AppSettings.GetVersionString()

            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None

            Me.BackColor = Color.Maroon

            Me.Refresh()

            ' After this, every pixel painted in maroon becomes see-through. Only areas that
            ' controls paint in other colours stay visible.
            Me.TransparencyKey = Color.Maroon

        Catch ex As Exception


        End Try

    End Sub

    Private Sub paintme(ByVal e As Object, ByVal m As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel1.Paint

    End Sub

End Class
