''' <summary>
''' Shows a message box owned by a tiny, topmost, temporary form so the box comes to the front. The
''' shorter overloads pass an empty title, and the one-argument overload also chooses OK buttons.
''' Every call ends in the three-argument version, which disposes the owner form afterwards.
''' </summary>
Public NotInheritable Class MessageDialog

    Private Sub New()

    End Sub

    Public Shared Function ShowMessage(ByVal msg As String) As DialogResult
        Return MessageDialog.ShowMessage(msg, Nothing, MessageBoxButtons.OK)
    End Function

    Public Shared Function ShowMessage(ByVal msg As String, ByVal buttons As MessageBoxButtons) As DialogResult
        Return MessageDialog.ShowMessage(msg, String.Empty, buttons)
    End Function

    Public Shared Function ShowMessage(ByVal msg As String, ByVal title As String, ByVal buttons As MessageBoxButtons) As DialogResult

        Dim form As Form
        Dim srn As Rectangle
        Dim mbr As DialogResult
        Dim ex, innerExceptions As Exception

        Try
            form = New Form
            Try

                With form
                    .Size = New System.Drawing.Size(1, 1)
                    .StartPosition = FormStartPosition.Manual
                    srn = SystemInformation.VirtualScreen
                    .Location = New Point(srn.Bottom + 10, srn.Right + 10)
                    .Show()
                    .Focus()
                    .BringToFront()
                    .TopMost = True
                    ' Nothing from the one-argument overload and String.Empty from the
                    ' two-argument one both fall back to the configuration file name.
                    If String.IsNullOrEmpty(title) Then title = AppSettings.ConfigFileName
                    mbr = MessageBox.Show(form, msg, title, buttons)
                    Return mbr
                End With

            Catch ex
                'do nothing
            Finally
                ' Runs even after the Return, so the owner form is disposed once the box closes;
                ' when an exception is swallowed the function yields DialogResult.None.
                form.Dispose()
                form = Nothing
            End Try
        Catch innerExceptions
        End Try

    End Function

End Class
