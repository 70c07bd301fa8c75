Public NotInheritable Class AboutBox

    Private LordeTra_main As LordeTra.frmMain

    Public Sub New()

        ' This call is necessary for the Windows Form Designer.
        InitializeComponent()

    End Sub

    Friend Sub SetOwnerForm(ByVal main As LordeTra.frmMain)
        '---get the importation from the main_form...
        LordeTra_main = main

        '---set the OK button as the CANCEL button for this 2 dialog windows...
        LordeTra_main.CancelButton = Me.OkButton.Get_Button()
        '---this is where u decide if you want a down-up style of image?
        Me.DouScoopPictureBox.BackgroundImage = ImageResources.GetBitmapResource175()

        Me.CopyrightLabel.Text = My.Resources.Resources.Language_AboutBox_Title1
    End Sub

    Private Sub about_box_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            Call ColorPanel.Draw_alpha(e, My.Resources.Resources.GradientDropDownTitleText_ + AppSettings.ConfigFileName, MyBase.Width, 14)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DouScoopPictureBox.Click

    End Sub

    Private Sub about_box_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.VersionLabel.Text = My.Resources.Resources.AboutBox_text_version + AppSettings.GetVersionString()

            ' A non-empty ResourceText121 gives the full four-part registration text; otherwise
            ' the shorter text appears only when ResourceText128 is set and ResourceText123 is
            ' empty, and the label is left unchanged in every other case.
            If AppSettings.ResourceText121 <> String.Empty Then
                Me.LicenseLabel.Text = My.Resources.Resources.AboutBox_text_registered_to1 + AppSettings.ResourceText124 + My.Resources.Resources.AboutBox_text_registered_to2 + AppSettings.ResourceText121 + My.Resources.Resources.AboutBox_text_registered_to3 + AppSettings.ResourceText123 + My.Resources.Resources.AboutBox_text_registered_to4 + AppSettings.ResourceText122
            Else
                If AppSettings.ResourceText128 <> String.Empty And AppSettings.ResourceText123 = String.Empty Then
                    Me.LicenseLabel.Text = My.Resources.Resources.AboutBox_text_registered_to5 + AppSettings.ResourceText128
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lnk_LordeTra_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LordeTraLink.LinkClicked
        System.Diagnostics.Process.Start(FormStatePersistence.DecodeText(AppSettings.ResourceText97))
    End Sub

    Private Sub about_box_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cmd_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        '---EXIT the ABOUT_BOX----------------
        Try
            ' The dialog is hidden rather than closed, so the same instance can be shown again;
            ' the main form's buttons set in SetOwnerForm are undone here.
            Me.Visible = False
            LordeTra_main.CancelButton = Nothing
            LordeTra_main.AcceptButton = Nothing
            LordeTra_main.Browser.FocusWebBrowser()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub about_box_Paint_1(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles AboutPanel.Paint

    End Sub

End Class
