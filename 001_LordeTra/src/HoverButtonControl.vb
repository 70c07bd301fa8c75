' A user control that wraps an inner button, cmd_UserControl, shows a stored bitmap as that
' button's background and brightens the bitmap while the pointer is over the button. Entering the
' button saves a copy of the bitmap in _normalImage, then redraws the bitmap in place through a
' color matrix. Leaving copies the saved pixels back, so a leave restores only what an earlier
' enter saved. Many alias members share the one bitmap reference, and it reaches the inner button
' only when OnPaint or OnParentBackgroundImageChanged assigns it.
Imports System.Drawing.Imaging

<System.ComponentModel.Designer(GetType(ControlActionDesigner))> _
Friend NotInheritable Class HoverButtonControl

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Every image alias below reads or replaces this reference, and the hover handlers draw into
    ''' it directly, so hovering changes the caller's own bitmap object.
    ''' </summary>
    Private _BackGroundControl As Drawing.Bitmap = ImageResources.GetBitmapResource105()
    ' The bitmap as it was before the pointer entered; leaving draws it back.
    Private _normalImage As Drawing.Bitmap

#Region "Constants"

    Friend BaseColor As System.Drawing.Color = System.Drawing.Color.FromArgb(71, 83, 93)

#End Region
#Region "Properties"

    Public Function BackGroundControl() As System.Drawing.Bitmap
        Return _BackGroundControl
    End Function

    ''' <summary>
    ''' This overload replaces the bitmap, and the one without arguments reads it. Replacing does
    ''' not repaint; the inner button picks up the new bitmap on the next OnPaint.
    ''' </summary>
    Public Sub BackGroundControl(ByVal controlImage As System.Drawing.Bitmap)

        _BackGroundControl = controlImage

    End Sub


    ' The names the callers use for the image (BackGroundControl), the inner button
    ' (cmd_UserControl) and its tooltip (ToolTipcmd).
    Public Property ButtonImage() As System.Drawing.Bitmap
        Get
            Return _BackGroundControl
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            BackGroundControl(value)
        End Set
    End Property
    Public Property Image() As System.Drawing.Bitmap
        Get
            Return _BackGroundControl
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            BackGroundControl(value)
        End Set
    End Property
    Public Property SourceImage() As System.Drawing.Bitmap
        Get
            Return _BackGroundControl
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            BackGroundControl(value)
        End Set
    End Property
    Public Property DisplayImage() As System.Drawing.Bitmap
        Get
            Return _BackGroundControl
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            BackGroundControl(value)
        End Set
    End Property
    Public Property Image_Set() As System.Drawing.Bitmap
        Get
            Return _BackGroundControl
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            BackGroundControl(value)
        End Set
    End Property
    Public Sub SetImage(ByVal controlImage As System.Drawing.Bitmap)
        BackGroundControl(controlImage)
    End Sub
    Public Sub SetButtonImage(ByVal controlImage As System.Drawing.Bitmap)
        BackGroundControl(controlImage)
    End Sub
    Public Function InnerButton() As System.Windows.Forms.Button
        Return cmd_UserControl
    End Function
    Public Function Button() As System.Windows.Forms.Button
        Return cmd_UserControl
    End Function
    Public Function btn_Button() As System.Windows.Forms.Button
        Return cmd_UserControl
    End Function
    Public Function GetButton() As System.Windows.Forms.Button
        Return cmd_UserControl
    End Function
    Public Function Get_Button() As System.Windows.Forms.Button
        Return cmd_UserControl
    End Function
    Public Function ctl_ImageButton1() As System.Windows.Forms.Button
        Return cmd_UserControl
    End Function
    Public Function ListCell_Item() As System.Windows.Forms.Button
        Return cmd_UserControl
    End Function
    Public Function btn_Item() As System.Windows.Forms.Button
        Return cmd_UserControl
    End Function
    Public Function btn_1() As System.Windows.Forms.Button
        Return cmd_UserControl
    End Function
    Public Function ControlToInterface() As System.Windows.Forms.Button
        Return cmd_UserControl
    End Function
    ''' <summary>
    ''' ToolTipcmd has a Handles clause, so it is a WithEvents field, and assigning a new tooltip
    ''' moves ToolTip1_Popup from the old tooltip to the new one.
    ''' </summary>
    Public Property ToolTip() As System.Windows.Forms.ToolTip
        Get
            Return ToolTipcmd
        End Get
        Set(ByVal value As System.Windows.Forms.ToolTip)
            ToolTipcmd = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Lets other code in the assembly raise this control's MouseLeave by hand; its handlers
    ''' receive Nothing as their EventArgs.
    ''' </summary>
    Friend Sub cmd_userControlButtoon_MouseLeave()
        Me.OnMouseLeave(Nothing)
    End Sub
    Friend Sub cmd_userControlButtoon_Mouseenter()
        Me.OnMouseEnter(Nothing)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)

    End Sub
    Private Sub cmd_userControlButtoon_Mouseenter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_UserControl.MouseEnter

        ' Each enter overwrites _normalImage with a copy of the bitmap as it is now. Any exception
        ' is swallowed here, so a failed highlight never leaves the event.
        Try

            ' The shift is drawn into the stored bitmap itself, after a copy of it is kept for the
            ' leave.
            _normalImage = New Bitmap(Me.BackGroundControl)
            ' The Graphics writes into the same bitmap it reads from as bm, so the brightened
            ' result replaces the stored pixels. Using disposes the Graphics even when drawing
            ' fails.
            Using g As Graphics = Graphics.FromImage(Me.BackGroundControl)
            Dim bm As Bitmap = Me.BackGroundControl

            ' A bitmap's pixel bounds start at 0,0 and match its size, so a 32 by 32 bitmap gives
            ' the rectangle 0, 0, 32, 32.
            Dim rect As Rectangle = Rectangle.Round(bm.GetBounds(GraphicsUnit.Pixel))

            ' build color matrix
            Dim delta As Single = 0.1
            ' The last row adds delta to red, green and blue, so 0.1 lifts each channel by about
            ' 25 of 255 (100 becomes about 125). Results clamp at 255, so a channel at 250 ends at
            ' 255.
            Dim cm As ColorMatrix = New ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0}, _
                                                                    New Single() {0, 1, 0, 0, 0}, _
                                                                    New Single() {0, 0, 1, 0, 0}, _
                                                                    New Single() {0, 0, 0, 1, 0}, _
                                                                    New Single() {delta, delta, delta, 0, 1}})
            ' build attributes' colorMapping list
            Dim ia As ImageAttributes = New ImageAttributes()

            Try

                ' ColorAdjustType.Bitmap applies the matrix to bitmaps drawn with these
                ' attributes, which is how the DrawImage below uses them.
                ia.SetColorMatrix(cm, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
                ' Pure black is the whole key range, so only pixels of exactly that color are
                ' treated as transparent during this draw.
                ia.SetColorKey(Color.Black, Color.Black)

                ' now draw image
                g.DrawImage(bm, rect, 0, 0, bm.Width, bm.Height, GraphicsUnit.Pixel, ia)

                ' Repaints the inner button at once instead of waiting for the next paint message.
                cmd_UserControl.Refresh()
            Catch ex As Exception

            Finally
                ' release image attributes
                ia.Dispose()
                ia = Nothing

            End Try
            End Using

        Catch ex As Exception

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' If no enter has saved _normalImage, DrawImage receives Nothing and throws, and the catch
    ''' leaves the bitmap untouched.
    ''' </summary>
    Private Sub cmd_userControlButtoon_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_UserControl.MouseLeave
        ' These attributes carry no settings, so the saved copy is drawn without any color change.
        Dim ia As ImageAttributes = New ImageAttributes

        Try

            Using g As Graphics = Graphics.FromImage(Me.BackGroundControl)
            Dim bm As Bitmap = Me.BackGroundControl

            Dim rect As Rectangle = New Rectangle(0, 0, bm.Width, bm.Height)

            ' The copy kept on enter replaces the brightened pixels, so the image is as it was.
            g.CompositingMode = Drawing2D.CompositingMode.SourceCopy
            ' SourceCopy writes the saved pixels, alpha included, instead of blending them over
            ' the brightened ones. With blending, partly transparent pixels would keep some of the
            ' brightening.
            g.DrawImage(_normalImage, rect, 0, 0, bm.Width, bm.Height, GraphicsUnit.Pixel, ia)

            cmd_UserControl.BackColor = Color.Transparent

            cmd_UserControl.Refresh()
            End Using

        Catch ex As Exception

        Finally
            ' release image attributes
            ia.Dispose()
            ia = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Forwards the inner button's Click through OnClick, so subscribers to this control's Click
    ''' are notified, with the inner button's EventArgs.
    ''' </summary>
    Friend Sub testclick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_UserControl.Click
        MyBase.OnClick(e)
    End Sub
    Protected Overloads Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
    End Sub
    Protected Overrides Sub OnParentBackgroundImageChanged(ByVal e As System.EventArgs)
        MyBase.OnParentBackgroundImageChanged(e)
        ' Reassigns the stored bitmap here, so an image set through any alias appears once the
        ' parent's background image changes.
        cmd_UserControl.BackgroundImage = _BackGroundControl
    End Sub


    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' Reassigning on every paint keeps the inner button showing whatever _BackGroundControl
        ' holds now.
        cmd_UserControl.BackgroundImage = _BackGroundControl
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTipcmd.Popup
    End Sub

End Class
