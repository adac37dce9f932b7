''' <summary>
''' Checks RealLabel's sizing and painting by showing labels through OnAForm, rendering them with
''' Drawn and finding pixels with Ink, Dark and Near instead of comparing whole images. Each test
''' changes one property at a time and draws again, so every assertion sees the latest setting on
''' top of the earlier ones. The checks rely on fixed label sizes, bounding boxes and per-channel
''' tolerances, not on exact glyph shapes.
''' </summary>
Public Class RealLabelTests
    <Fact>
    Public Sub ShowsOnAFormAndDisposes()
        Dim untitled As New RalsaVex.RealLabel
        Dim f As Form = Shown(untitled)
        Assert.True(untitled.Visible)
        Assert.True(untitled.Width > 0)
        f.Dispose()
        ' A label on a form that was never shown must dispose without having been painted.
        Dim unpainted As New Form
        unpainted.Controls.Add(New RalsaVex.RealLabel)
        unpainted.Dispose()
    End Sub

    <Fact>
    Public Sub AutoSizesToTheTextAndAlignsItInAFixedSize()
        Dim lbl As New RalsaVex.RealLabel
        lbl.Text = "Hi"
        Shown(lbl)
        Dim shortWidth As Integer = lbl.Width
        lbl.Text = "Hi there, a longer line"
        Assert.True(lbl.Width > shortWidth * 4)
        ' Some pixel with nonzero alpha lies in the first and last columns, so the paint covers
        ' the whole auto-sized width.
        Assert.Equal(lbl.Width, Ink(Drawn(lbl), Function(c) c.A > 0).Width)

        lbl.AutoSizeControl = False
        lbl.Size = New Size(300, 60)
        lbl.TextAlignment = ContentAlignment.MiddleCenter
        Dim text As Rectangle = Ink(Drawn(lbl), AddressOf Dark)
        ' Left plus Right minus 300 is twice the ink's offset from centre. For example, Left 100
        ' and Right 196 give -4, inside ±12, so the ink is centred within 6 px.
        Assert.InRange(text.Left + text.Right - 300, -12, 12)
        Assert.InRange(text.Top + text.Bottom - 60, -8, 8)
        lbl.TextAlignment = ContentAlignment.BottomLeft
        text = Ink(Drawn(lbl), AddressOf Dark)
        Assert.InRange(text.Left, 0, 4)
        ' BottomLeft puts the ink within 4 px of the left edge and ends it in the bottom 10 rows
        ' of the 60.
        Assert.InRange(text.Bottom, 50, 60)
    End Sub

    <Fact>
    Public Sub FillsTheBackgroundWithAColourAGradientOrTiles()
        Dim lbl As RalsaVex.RealLabel = FixedLabel(100, 40)
        lbl.BackColor = Color.Red
        Assert.True(Near(Color.Red, Drawn(lbl).GetPixel(90, 35)))
        lbl.GradColors = New Color() {Color.Red, Color.Blue}
        ' With two colours, the fill runs from red at the left edge to blue at the right.
        Assert.True(Near(Color.Red, Drawn(lbl).GetPixel(1, 35)))
        Assert.True(Near(Color.Blue, Drawn(lbl).GetPixel(98, 35)))
        lbl.GradColors = Nothing
        ' Clearing GradColors stops the blue end from being painted.
        Assert.False(Near(Color.Blue, Drawn(lbl).GetPixel(98, 35)))
        lbl.Border = RalsaVex.RealLabel.BorderType.Rounded
        ' Switching to a Rounded border does not bring the cleared gradient back.
        Assert.False(Near(Color.Blue, Drawn(lbl).GetPixel(98, 35)))
        lbl.Border = RalsaVex.RealLabel.BorderType.None

        Dim tile As New Bitmap(10, 10)
        Graphics.FromImage(tile).Clear(Color.Lime)
        ' The gradient is turned off so the background image shows. The 10 px tile repeats out to
        ' (95, 35).
        lbl.ShowGradient = False
        lbl.BackgroundImage = tile
        Assert.True(Near(Color.Lime, Drawn(lbl).GetPixel(95, 35)))
        lbl.BackgroundTile = False
        ' Untiled, the image is drawn once at the top left, so (5, 5) is lime and (95, 35) is not.
        Assert.True(Near(Color.Lime, Drawn(lbl).GetPixel(5, 5)))
        Assert.False(Near(Color.Lime, Drawn(lbl).GetPixel(95, 35)))
    End Sub

    <Fact>
    Public Sub DrawsTheTextInItsColourGradientAndAngle()
        Dim lbl As New RalsaVex.RealLabel
        lbl.Font = New Font("Arial", 20, FontStyle.Bold)
        lbl.Text = "WWWWWW"
        lbl.BackColor = Color.White
        Shown(lbl)
        lbl.ForeColor = Color.Green
        Dim text As Rectangle = Ink(Drawn(lbl), Function(c) Near(Color.Green, c))
        Assert.True(text.Width > lbl.Width / 2)

        lbl.TextGradColors = New Color() {Color.Red, Color.Blue}
        Dim bmp As Bitmap = Drawn(lbl)
        Dim red As Rectangle = Ink(bmp, Function(c) c.R > 200 And c.B < 60)
        Dim blue As Rectangle = Ink(bmp, Function(c) c.B > 200 And c.R < 60)
        ' The text gradient runs from red on the left to blue on the right, so the two ink boxes
        ' do not overlap.
        Assert.True(red.Right < blue.Left)

        Dim wide As Size = lbl.Size
        lbl.TextAngle = 90
        ' At 90 degrees the auto-sized label's height takes the width it had when the text was
        ' level.
        Assert.Equal(wide.Width, lbl.Height, 2)
        text = Ink(Drawn(lbl), Function(c) c.GetSaturation() > 0.5)
        Assert.True(text.Height > text.Width * 2)
    End Sub

    <Fact>
    Public Sub DrawsEachBorderType()
        Dim lbl As RalsaVex.RealLabel = FixedLabel(100, 40)
        lbl.BackColor = Color.White
        lbl.BorderColor = Color.Black
        lbl.BorderWidth = 3
        lbl.Border = RalsaVex.RealLabel.BorderType.FixedSingle
        Dim bmp As Bitmap = Drawn(lbl)
        ' A 3 px border covers pixels 0 to 2 from each edge, so x = 1, x = 98 and y = 38 are dark
        ' and x = 4 is inside it.
        Assert.True(Dark(bmp.GetPixel(1, 20)) And Dark(bmp.GetPixel(98, 20)) And Dark(bmp.GetPixel(50, 38)))
        Assert.False(Dark(bmp.GetPixel(4, 20)))
        lbl.BorderStyle = RalsaVex.RealLabel.BorderStyles.Dash
        Dim gaps As Integer = 0
        bmp = Drawn(lbl)
        For x As Integer = 2 To 97
            If Not Dark(bmp.GetPixel(x, 1)) Then gaps += 1
        Next
        ' Of the 96 pixels checked along the top edge, a dash pattern leaves between 10 and 70 of
        ' them light; a solid line would leave none.
        Assert.InRange(gaps, 10, 70)

        lbl.BorderStyle = RalsaVex.RealLabel.BorderStyles.Solid
        lbl.Border = RalsaVex.RealLabel.BorderType.Rounded
        lbl.CornerCurveType = RalsaVex.RealLabel.CornerCurveMode.TopLeft Or RalsaVex.RealLabel.CornerCurveMode.BottomRight
        bmp = Drawn(lbl)
        ' A curved corner leaves its outer pixel neither border nor fill. The two uncurved corners
        ' keep dark border pixels.
        Assert.False(Dark(bmp.GetPixel(1, 1)) Or Near(Color.White, bmp.GetPixel(1, 1)))
        Assert.False(Dark(bmp.GetPixel(97, 37)) Or Near(Color.White, bmp.GetPixel(97, 37)))
        Assert.True(Dark(bmp.GetPixel(97, 2)) And Dark(bmp.GetPixel(2, 37)))

        lbl.Border = RalsaVex.RealLabel.BorderType.Inset3D
        bmp = Drawn(lbl)
        ' Inset3D draws a dark top edge and a light bottom edge in system colours; Outset3D swaps
        ' them.
        Assert.Equal(SystemColors.ControlDark.ToArgb, bmp.GetPixel(20, 0).ToArgb)
        Assert.Equal(SystemColors.ControlLightLight.ToArgb, bmp.GetPixel(20, 39).ToArgb)
        lbl.Border = RalsaVex.RealLabel.BorderType.Outset3D
        bmp = Drawn(lbl)
        Assert.Equal(SystemColors.ControlLight.ToArgb, bmp.GetPixel(20, 0).ToArgb)
        Assert.Equal(SystemColors.ControlDarkDark.ToArgb, bmp.GetPixel(20, 39).ToArgb)
    End Sub

    <Fact>
    Public Sub DrawsAnImageBesideTheText()
        Dim lbl As New RalsaVex.RealLabel
        lbl.Text = "Text"
        Shown(lbl)
        Dim textOnly As Integer = lbl.Width
        Dim icon As New Bitmap(24, 24)
        Graphics.FromImage(icon).Clear(Color.Magenta)
        lbl.Image = icon
        ' The 24 px image widens the auto-sized label by exactly its width, with the image at the
        ' top left and the text after it.
        Assert.Equal(textOnly + 24, lbl.Width)
        Assert.Equal(New Rectangle(0, 0, 24, 24), Ink(Drawn(lbl), Function(c) Near(Color.Magenta, c)))
        Assert.True(Ink(Drawn(lbl), AddressOf Dark).Left >= 24)
        lbl.ShowImage = False
        Assert.Equal(textOnly, lbl.Width)
    End Sub

    <Fact>
    Public Sub DrawsTheGlassBandOverTheTop()
        Dim lbl As RalsaVex.RealLabel = FixedLabel(120, 60)
        lbl.BackColor = Color.Black
        lbl.GlassGradColors = New Color() {Color.White, Color.White}
        lbl.ShowGlassEffect = True
        Dim glass As Rectangle = Ink(Drawn(lbl), Function(c) Near(Color.White, c))
        ' White glass over a black fill covers the full 120 px width and the top 28 of the 60
        ' rows.
        Assert.Equal(New Rectangle(0, 0, 120, 28), glass)
        ' Turned and centred text leaves the band where it was.
        lbl.TextAlignment = ContentAlignment.MiddleCenter
        lbl.TextAngle = 90
        Assert.Equal(glass, Ink(Drawn(lbl), Function(c) Near(Color.White, c)))
    End Sub

    <Fact>
    Public Sub ExportsItselfAsAnImage()
        Dim lbl As RalsaVex.RealLabel = FixedLabel(50, 30)
        lbl.BackColor = Color.Red
        lbl.ExportImageFormat = Imaging.ImageFormat.Png
        Dim png As Bitmap = lbl.ConvertToImage()
        Assert.Equal(Imaging.ImageFormat.Png, png.RawFormat)
        ' PNG is lossless, so the exact colour survives. JPEG at quality 90 is lossy and is only
        ' checked with Near.
        Assert.Equal(Color.Red.ToArgb, png.GetPixel(45, 25).ToArgb)
        lbl.ExportImageFormat = Imaging.ImageFormat.Jpeg
        lbl.ExportImageQuality = 90
        Dim jpeg As Bitmap = lbl.ConvertToImage()
        Assert.Equal(Imaging.ImageFormat.Jpeg, jpeg.RawFormat)
        Assert.Equal(New Size(50, 30), jpeg.Size)
        Assert.True(Near(Color.Red, jpeg.GetPixel(45, 25)))
        lbl.ExportImageFormat = Imaging.ImageFormat.Icon
        ' The Icon format yields Nothing instead of an image, and a quality above 100 throws.
        Assert.Null(lbl.ConvertToImage())
        Assert.ThrowsAny(Of Exception)(Sub() lbl.ExportImageQuality = 101)
    End Sub
End Class
