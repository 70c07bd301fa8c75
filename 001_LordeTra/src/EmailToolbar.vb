' Provides a transparent, double-buffered toolbar for the mail list that switches the list's small
' icons between 14 and 30 pixels, using the main form given through SetMainForm.
Imports System.Windows.Forms
Imports System.Drawing
Public Class EmailToolbar
    Inherits UserControl
    Friend _mainForm As LordeTra.frmMain

    Sub New()


        Try

            InitializeComponent()
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
            Me.DoubleBuffered = True
            Me.UpdateStyles()
            Me.BackColor = Color.Transparent
            ' Gives the inner ToolStrip its own renderer, which the folder toolbar does not set.
            ts.Renderer = New CustomToolStripRenderer
        Catch ex As Exception

        End Try

    End Sub

    Public Sub SetMainForm(ByVal frm As LordeTra.frmMain)
        Me._mainForm = frm
    End Sub


    Private Sub EmailToolbar_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Try
            PaintHelper.DrawScene(e.Graphics, Me)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Doc_ExpandText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_Email_Size.Click
        Try
            ' The button's Checked state picks the size: checked gives the large setting,
            ' unchecked the small one.
            If ts_Email_Size.Checked Then
                ApplyIconSize(True)
            Else
                ApplyIconSize(False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Callable from outside the toolbar too; each call sets the button image and gives the mail
    ''' list a new, empty ImageList with only its ImageSize set, 14 by 14 for False and 30 by 30 for
    ''' True, so the list rows follow that size.
    ''' </summary>
    Friend Sub ApplyIconSize(ByVal Setting As Boolean)
        Try
            If Setting = False Then
                ts_Email_Size.Image = ImageResources.GetBitmapResource183()
                Dim ilSmall As ImageList = New ImageList
                ilSmall.ImageSize = New Size(14, 14)
                _mainForm.HeaderList.LVW_Mails.SmallImageList = ilSmall
            Else
                ts_Email_Size.Image = ImageResources.GetBitmapResource184()
                Dim ilSmall As ImageList = New ImageList
                ilSmall.ImageSize = New Size(30, 30)
                _mainForm.HeaderList.LVW_Mails.SmallImageList = ilSmall
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
