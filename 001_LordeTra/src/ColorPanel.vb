Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel, System.Security.Permissions, System.Runtime.InteropServices

Partial Friend NotInheritable Class ColorPanel

    Private bmpBackground As Bitmap = Nothing

    ''' <summary>
    ''' DrawCaption is Shared, so it never reads this field; its text brush repeats the same ARGB
    ''' literal, so changing PrimaryColor does not recolour captions.
    ''' </summary>
    Friend PrimaryColor As Color = Color.FromArgb(66, 77, 87)
    Friend SecondaryColor As Color = Color.FromArgb(88, 101, 115)

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

        ' SupportsTransparentBackColor must be set and applied before BackColor is set to
        ' Transparent below; setting Transparent on a control without this style throws
        ' ArgumentException.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' AllPaintingInWmPaint with UserPaint makes the control do all its own drawing in the
        ' paint message, skipping a separate background erase; DoubleBuffered then draws
        ' off-screen to avoid flicker.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.DoubleBuffered = True
        ' UpdateStyles pushes the style bits set above to the window before BackColor is assigned.
        Me.UpdateStyles()
        Me.BackColor = Color.Transparent
    End Sub ' New

    ''' <summary>
    ''' Paints a panel's caption in its top band: the text in bold Tahoma of the given pixel size, in
    ''' the panel colour over a soft drop shadow, cut with an ellipsis at the given width.
    ''' </summary>
    Friend Shared Sub DrawCaption(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        ' The band keeps a 4-pixel margin on each side, so a width of 8 or less would give it zero
        ' or negative width. For example, width 100 gives a band 92 wide.
        If String.IsNullOrEmpty(text) OrElse width <= 8 Then Return
        ' The band height is twice the font's pixel size. Size 12 gives a band 24 pixels tall from
        ' y=4, which leaves room for descenders and the shadow offset.
        Dim band As New RectangleF(4, 4, width - 8, size * 2)
        ' Font, format and brushes are created and disposed on every call, so no GDI objects
        ' outlive the paint.
        Using f As New Font(FontNames.Tahoma, size, FontStyle.Bold, GraphicsUnit.Pixel), _
              fmt As New StringFormat(StringFormatFlags.NoWrap), _
              shadow As New SolidBrush(Color.FromArgb(60, Color.Black)), _
              brush As New SolidBrush(Color.FromArgb(66, 77, 87))
            ' With NoWrap, the text stays on one line and is cut at a character with an ellipsis
            ' once it is wider than the band.
            fmt.Trimming = StringTrimming.EllipsisCharacter
            ' The hint is set on the caller's Graphics and stays in effect for anything it draws
            ' afterwards in the same paint.
            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            ' The shadow goes down first, 1 pixel right and down, in black at alpha 60 of 255. The
            ' main text then covers it except along the offset edge, so swapping these two calls
            ' would hide the text.
            e.Graphics.DrawString(text, f, shadow, New RectangleF(band.X + 1, band.Y + 1, band.Width, band.Height), fmt)
            e.Graphics.DrawString(text, f, brush, band, fmt)
        End Using
    End Sub

    ''' <summary>
    ''' Each of the following Shared methods forwards its four arguments unchanged to DrawCaption
    ''' and adds no behaviour of its own.
    ''' </summary>
    Friend Shared Sub DrawShadow(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub DropShadow(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub Draw_alpha(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub TitleBar(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub writeline(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub Decorate_AgainstForm_NoBorder(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub CreateHatchBrushFileInfoBackground(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub DS_PaintBG(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub DrawHeading(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub FillBackground(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub DrawLinearGradient(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub
    Friend Shared Sub PaintCaption(ByVal e As PaintEventArgs, ByVal text As String, ByVal width As Integer, ByVal size As Integer)
        DrawCaption(e, text, width, size)
    End Sub

    ''' <summary>
    ''' The private constructor blocks instantiation from outside the class, and it declares no
    ''' members.
    ''' </summary>
    Public NotInheritable Class StaticHolder
        Private Sub New()
        End Sub
    End Class

End Class ' ColorPanel
