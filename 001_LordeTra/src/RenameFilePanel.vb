' Hosts the rename editor, which is a text box with Rename and Cancel buttons plus painted
' captions built from the selected-item count and the renamer's NumberFormat. Enter in the box and
' the Rename button share HandleRenameKey. It either rejects blank text with a tooltip or passes
' the text to the current ItemRenamer. Escape and Cancel hide the editor through that same
' renamer. SetParentForm must run first, because the handlers reach the main form through
' MainForm. Each handler catches and drops its own exceptions.
#Region "Imports..."
#End Region

Friend NotInheritable Class RenameFilePanel
    Inherits System.Windows.Forms.UserControl

#Region "Class Level Variables..."
    Private MainForm As LordeTra.frmMain
#End Region

#Region "Declarations..."
    ''' <summary>
    ''' When this is Nothing, the paint handler shows zero items and an empty description, and the
    ''' rename and cancel paths end in their Catch blocks.
    ''' </summary>
    Friend _resultsView As ItemRenamer 'Current Object To Rename...
#End Region

#Region "Sub New..."
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

#Region "Procedures..."
    Friend Sub SetParentForm(ByVal Owner As LordeTra.frmMain)
        MainForm = Owner
        Me.Parent = MainForm
    End Sub
#End Region

#Region "Overloaded Methods..."
    Private Sub Paint_Control(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DropShadow.Paint
        Try
            Dim br As Brush = New SolidBrush(Color.FromArgb(237, 240, 247))
            Dim FStyle As Font = New Font(FontNames.Tahoma, 8, FontStyle.Regular)
            Try
                'Paint Caption Drop Shadow..
                ColorPanel.DrawCaption(e, AppSettings.ResourceText37, Me.Width, 14)

                'Draw the Text
                Try
                    'Draw Left Top Text (Number of Items Selected)...
                    Dim BrushType As Brush = Brushes.Black
                    Dim StringSize As SizeF = e.Graphics.MeasureString(AppSettings.ResourceText51, FStyle)
                    ' The text is centred on the measured width of the format template
                    ' ResourceText51, then moved 8 pixels left. With Width 200 and a 120-pixel
                    ' template, xLoc = (200 - 120) / 2 - 8 = 32.
                    Dim xLoc As Integer = CInt((Me.Width - StringSize.Width) / 2 - 8)
                    Dim yLoc As Integer = BottomSeparator.Location.Y + 6
                    If _resultsView Is Nothing Then
                        ' Without a renamer, the only format argument is the literal text "0:
                        ' items", built from the shared colon and space characters.
                        e.Graphics.DrawString(String.Format(AppSettings.ResourceText51, "0" & FontNames.CharVariables.Colon.ToString & _
                                               FontNames.CharVariables.Space.ToString & "items"), FStyle, BrushType, xLoc, yLoc)
                    Else
                        ' Argument 0 is the number of items selected in the main form's left list,
                        ' and argument 1 is the renamer's NumberFormat.
                        e.Graphics.DrawString(String.Format(AppSettings.ResourceText51, MainForm.LeftListView.SelectedItems.Count.ToString(), _resultsView.NumberFormat), FStyle, BrushType, xLoc, yLoc)
                    End If
                    '--> Draw Left Bottom Text (Selected Item Description) <--
                    StringSize = e.Graphics.MeasureString(AppSettings.ResourceText52, FStyle)
                    xLoc = CInt((Me.Width - StringSize.Width) / 2 - 8)
                    yLoc = BottomSeparator.Location.Y + 28
                    If _resultsView Is Nothing Then
                        e.Graphics.DrawString(String.Format(AppSettings.ResourceText52, ""), FStyle, BrushType, xLoc, yLoc)
                    Else
                        e.Graphics.DrawString(String.Format(AppSettings.ResourceText52, _resultsView.NumberFormat), FStyle, BrushType, xLoc, yLoc)
                    End If
                Catch Ex As Exception
                Finally
                    ' The first font is released here, so a new one is created below for the
                    ' title. The outer Finally then disposes that second font and the brush.
                    FStyle.Dispose() : FStyle = Nothing
                End Try

                'Draw Rename Title...
                FStyle = New Font(FontNames.Tahoma, 8, FontStyle.Regular)
                Dim TitleSize As SizeF = e.Graphics.MeasureString(AppSettings.ResourceText50, FStyle)
                Dim titleX As Integer = CInt((Me.Width - TitleSize.Width) / 2)
                ' The title is centred without the 8-pixel shift and sits 20 pixels above
                ' TopButtonsSeparator.
                Dim titleY As Integer = TopButtonsSeparator.Location.Y - 20
                e.Graphics.DrawString(AppSettings.ResourceText50, FStyle, br, titleX, titleY)
            Catch Ex As Exception
            Finally
                FStyle.Dispose() : FStyle = Nothing
                br.Dispose() : br = Nothing
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub __KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RenameTextBox.KeyDown
        Try : HandleRenameKey(e) : Catch Ex As Exception : End Try
    End Sub

    Private Sub __KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RenameTextBox.KeyPress
        Try
            ' Marking Return handled keeps the character out of the text box, because the Enter
            ' key is already acted on in KeyDown.
            If e.KeyChar = ChrW(Keys.Return) Then e.Handled = True
            MainForm.Browser.ShowListKeyPressHint(e, RenameTextBox)
        Catch Ex As Exception
        End Try
    End Sub

    Private Sub __TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RenameTextBox.TextChanged
        Try : MainForm.Browser.RestoreTypedText(RenameTextBox) : Catch Ex As Exception : End Try
    End Sub

    Private Sub HandleRenameKey(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Select Case e.KeyCode
                Case Keys.Escape
                    _resultsView.HideRenameEditor() : MainForm.ToolTipHelper.Active = False
                Case Keys.Enter
                    ' Because of the trim, text made only of spaces counts as blank, and the box
                    ' is then cleared so those spaces do not stay.
                    If MainForm.Session.RenameTextBox.Text.Trim = String.Empty Then
                        MainForm.ToolTipHelper.Active = True
                        ' The tooltip is anchored 24 pixels below BottomSeparator, in the
                        ' coordinates of FilePanelState.
                        Dim ToolTipPoint As New Point(MainForm.Session.BottomSeparator.Location.X, MainForm.Session.BottomSeparator.Location.Y + 24)
                        MainForm.ToolTipHelper.Show(String.Empty, MainForm.FilePanelState, ToolTipPoint)
                        MainForm.ToolTipHelper.Show(AppSettings.ResourceText83, MainForm.FilePanelState, ToolTipPoint)
                        MainForm.Browser.EnableHighlightMode()
                        MainForm.Session.RenameTextBox.Text = String.Empty
                    Else
                        ' Only the selected items are renamed.
                        _resultsView.DispatchRename(MainForm.Session.RenameTextBox.Text, AppSettings.RenameScope.OnlySelected) '--> Continue With The Rename Operation <--
                    End If
                Case Else
                    ' A tooltip left showing by a blank Enter is hidden as soon as any other key
                    ' is pressed.
                    MainForm.ToolTipHelper.Active = False
            End Select
        Catch Ex As Exception
        End Try
    End Sub
#End Region

#Region "Rename Commands..."

    Private Sub __Rename(ByVal sender As Object, ByVal e As System.EventArgs) Handles RenameButton.Click
        Try
            ' The click applies the same blank check that Enter applies.
            HandleRenameKey(New System.Windows.Forms.KeyEventArgs(Keys.Enter)) '--> Continue With The Rename Operation <--
        Catch Ex As Exception
        End Try
    End Sub

    Private Sub __CmdCancel(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Try
            _resultsView.HideRenameEditor()
        Catch Ex As Exception
        End Try
    End Sub
#End Region

#Region "Other Names"

    ' Other files name this panel's parts their own way. The panel has one text box, which the
    ' title, address and note names all mean.

    Friend Property Renamer() As ItemRenamer
        Get
            Return _resultsView
        End Get
        Set(ByVal value As ItemRenamer)
            _resultsView = value
        End Set
    End Property
    ''' <summary>
    ''' Each of these read-only names returns the same RenameTextBox instance, so a change made
    ''' through one is seen through all of them.
    ''' </summary>
    Friend ReadOnly Property _gtbReplaceThis() As TextBox
        Get
            Return RenameTextBox
        End Get
    End Property

    Friend ReadOnly Property TitleTextBox() As TextBox
        Get
            Return RenameTextBox
        End Get
    End Property

    Friend ReadOnly Property UrlTextBox() As TextBox
        Get
            Return RenameTextBox
        End Get
    End Property

    Friend ReadOnly Property NoteTextBox() As TextBox
        Get
            Return RenameTextBox
        End Get
    End Property

    ''' <summary>
    ''' Returns CancelButton itself, so handlers attached elsewhere through this name act on the
    ''' same button.
    ''' </summary>
    Friend ReadOnly Property _btnCancel() As HoverButtonControl
        Get
            Return CancelButton
        End Get
    End Property

#End Region
End Class
