''' <summary>
''' Shows a message box on top of other windows, owned by an invisible helper form.
''' </summary>
Public NotInheritable Class MyMsgBox
    ''' <summary>
    ''' No instances are made; use the shared Show methods.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Shows a simple message box.
    ''' </summary>
    ''' <param name="message">The Message to display</param>
    ''' <returns>The <see cref="DialogResult">DialogResult</see> from the message box.</returns>
    Public Shared Function Show(ByVal message As String) As DialogResult
        Return Show(message, Nothing, MessageBoxButtons.OK)
    End Function

    ''' <summary>
    ''' Shows a message box with a given text and buttons.
    ''' </summary>
    ''' <param name="message">The Message to display</param>
    ''' <param name="buttons">The <see cref="MessageBoxButtons">buttons</see> to display in the dialog.</param>
    ''' <returns>The <see cref="DialogResult">DialogResult</see> from the message box.</returns>
    Public Shared Function Show(ByVal message As String, ByVal buttons As MessageBoxButtons) As DialogResult
        Return Show(message, "", buttons)
    End Function

    ''' <summary>
    ''' Shows a message box with a given text; the title is always the fixed error title.
    ''' </summary>
    ''' <param name="message">The Message to display</param>
    ''' <param name="title">Not used; a fixed title is displayed</param>
    ''' <param name="buttons">The <see cref="MessageBoxButtons">buttons</see> to display in the dialog.</param>
    ''' <returns>The <see cref="DialogResult">DialogResult</see> from the message box.</returns>
    Public Shared Function Show(ByVal message As String, ByVal title As String, ByVal buttons As MessageBoxButtons) As DialogResult
        ' Each call makes its own 1 by 1 owner form, shows it and sets it topmost, so the box it
        ' owns opens above other windows. The form is disposed once the box closes.
        Dim screen As Rectangle
        Dim formOwner As New Form
        ' make invisible owner form
        formOwner.Size = New Size(1, 1)
        formOwner.StartPosition = FormStartPosition.Manual
        screen = SystemInformation.VirtualScreen
        formOwner.Location = New Point(screen.Bottom + 10, screen.Right + 10)
        formOwner.Show()
        formOwner.Focus()
        formOwner.BringToFront()
        formOwner.TopMost = True

        ' The title argument is always replaced, so every overload shows the same fixed title.
        title = "torroTec Db Error"

        ' Blocks until the user closes the box, then returns the button pressed.
        Dim result As DialogResult = MessageBox.Show(formOwner, message, title, buttons)
        formOwner.Dispose()
        Return result

    End Function
End Class
