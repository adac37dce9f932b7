' Implements a Windows Forms label that draws text, an optional side image, a background image or
' colour gradient, a border and a glass highlight into an off-screen bitmap, then copies that
' bitmap to the screen. Most property setters store their value and call RenderLabel. RenderLabel
' measures the text with the shared Graphics g, works out the rotated text box, the control size
' or alignment offsets and the text and image origins, then forces a repaint. The Paint handler
' calls PaintImage, which rebuilds the bitmap from those stored results, so RenderLabel must have
' run before a paint. See-through drawing comes from the WS_EX_TRANSPARENT style, an empty
' background paint and invalidating the parent area under the control.
<System.ComponentModel.DesignerAttribute(GetType(RalsaVex.MenuCustomizer))> _
Public Partial Class RealLabel
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    ''' <summary>
    ''' None is -1, so the bdrType field's default of 0 means FixedSingle. PaintImage has its own
    ''' drawer for Inset3D, Outset3D and Rounded, and any other value except None gets the plain
    ''' rectangle.
    ''' </summary>
    Public Enum BorderType
        None = -1
        FixedSingle = 0
        Rounded = 1
        Inset3D = 2
        Outset3D = 3
    End Enum

    Public Enum ImgAnchor
        ToEdge = 0
        ToText = 1
    End Enum

    ''' <summary>
    ''' Bit flags tested with And: 1 is top left, 2 top right, 4 bottom left and 8 bottom right.
    ''' Each combined member is the sum of its corners, e.g. TopLeft_TopRight is 1 + 2 = 3.
    ''' </summary>
    Public Enum CornerCurveMode
        None = &H0
        TopLeft = &H1
        TopRight = &H2
        TopLeft_TopRight = &H3
        BottomLeft = &H4
        TopLeft_BottomLeft = &H5
        TopRight_BottomLeft = &H6
        TopLeft_TopRight_BottomLeft = &H7
        BottomRight = &H8
        BottomRight_TopLeft = &H9
        BottomRight_TopRight = &HA
        BottomRight_TopLeft_TopRight = &HB
        BottomRight_BottomLeft = &HC
        BottomRight_TopLeft_BottomLeft = &HD
        BottomRight_TopRight_BottomLeft = &HE
        All = &HF
    End Enum

    ''' <summary>
    ''' The values 0 to 4 equal the DashStyle members Solid, Dash, Dot, DashDot and DashDotDot,
    ''' which is why BorderStyle can be assigned straight to Pen.DashStyle.
    ''' </summary>
    Public Enum BorderStyles
        Solid = 0
        Dash = 1
        Dot = 2
        DashDot = 3
        DashDotDot = 4
    End Enum

    ''' <summary>
    ''' Starts as the Graphics of a one pixel bitmap for measuring. PaintImage replaces it with the
    ''' Graphics of each new bitmap.
    ''' </summary>
    Private g As Drawing.Graphics
    Private backClr, bdrClr, foreClr As Drawing.Color
    Private txtFont As Drawing.Font
    Private txtQuality As Drawing.Text.TextRenderingHint
    ''' <summary>
    ''' Origin of the text in unrotated coordinates, set by RenderLabel and read by PaintImage and
    ''' TextRectangle.
    ''' </summary>
    Private txtX, txtY As Integer
    Private txtAngle As Integer
    Private img As Drawing.Image
    Private imgX, imgY As Integer
    ''' <summary>
    ''' Only Width and Height are read: the size of the box that holds the rotated text-and-image
    ''' block.
    ''' </summary>
    Private txtRect As New Drawing.Rectangle
    Private backImg As Drawing.Image
    Private sText As String
    Private bdrType, bdrStyle, bdrWidth As Integer
    ''' <summary>
    ''' Colours and positions pair up by index. The background gradient is drawn only while grClr
    ''' and grPos have the same length.
    ''' </summary>
    Private grClr(), txtgrClr() As Drawing.Color
    Private grPos(), txtgrPos() As Single
    Private bGlass As Boolean
    ''' <summary>
    ''' -1 marks "not set yet"; the first ShowGlassEffect = True replaces it.
    ''' </summary>
    Private iExtrude As Integer
    Private heightGlass As Integer
    Private glassClr() As Drawing.Color
    Private glassPos() As Single
    Private curve As Integer
    Private txtgrAngle As Integer
    Private grAngle As Integer
    Private gImg As Drawing.Bitmap
    Private lgbGlass As Drawing.Drawing2D.LinearGradientBrush
    Private txtLB As Drawing.Drawing2D.LinearGradientBrush
    Private backLB As Drawing.Drawing2D.LinearGradientBrush
    ''' <summary>
    ''' Shared by every gradient brush. The paint code overwrites its Colors and Positions before
    ''' each use, and RenderLabel creates a fresh one, so it exists before any paint.
    ''' </summary>
    Private Cblend As Drawing.Drawing2D.ColorBlend
    ''' <summary>
    ''' Text size measured by RenderLabel, widened by the image width and raised to the image height
    ''' when an image is shown.
    ''' </summary>
    Private strSize As Drawing.SizeF
    Private imgAnc As ImgAnchor
    ''' <summary>
    ''' Half of strSize. The rotation centre is (halfW + shiftH, halfH + shiftV).
    ''' </summary>
    Private halfW, halfH As Double
    ''' <summary>
    ''' Offsets that move the unrotated block so that, after rotation about its centre, it lands
    ''' inside txtRect.
    ''' </summary>
    Private shiftH, shiftV, angleRad As Double
    Private Rtext As Drawing.Rectangle
    Private autoSz As Boolean
    Private txtAlign As Drawing.ContentAlignment
    ''' <summary>
    ''' Translation applied after rotation to place txtRect inside the control. Both values are 0
    ''' when auto-sizing.
    ''' </summary>
    Private alignX, alignY As Double
    Private imgShow As Boolean
    Private tileBackImg As Boolean
    Private drawQual As Drawing.Drawing2D.SmoothingMode
    Private useGrad As Boolean
    Private expFormat As Drawing.Imaging.ImageFormat
    Private expQuality As Integer
    Private getLicense As Boolean
    Private license As System.ComponentModel.License
    Private _curveMode As CornerCurveMode

#End Region

#Region "Constructor"

    Public Sub New()

        InitializeComponent()

        ' g must exist before Font is assigned, because the Font setter runs RenderLabel, which
        ' measures text with g. It draws on a one pixel bitmap, so no window is created before the
        ' label has a parent, and the text starts as the Text setter would leave Nothing.
        gImg = New Drawing.Bitmap(1, 1)
        g = Drawing.Graphics.FromImage(gImg)
        sText = " "
        Font = New Drawing.Font("Arial", 10, Drawing.FontStyle.Regular, _
            Drawing.GraphicsUnit.Point)
        backClr = SystemColors.Control
        useGrad = False
        autoSz = True
        bdrClr = SystemColors.ControlText
        bdrWidth = 1
        bdrType = BorderType.None
        bdrStyle = BorderStyles.Solid
        imgShow = True
        txtAlign = Drawing.ContentAlignment.TopLeft
        txtRect.X = 1
        txtRect.Y = 1
        grClr = New Drawing.Color() {SystemColors.Control, SystemColors.Control}
        ' The RenderLabel pass started by this setter sees the final border settings. The earlier
        ' pass from Font ran with field defaults, where bdrType 0 is FixedSingle and bdrWidth is
        ' 0. With grClr holding two copies of Control, the gradient paints a solid Control
        ' background.
        ShowGradient = True
        grPos = New Single() {0, 1}
        txtgrClr = New Drawing.Color() {Drawing.Color.Black, Drawing.Color.Black}
        txtgrPos = New Single() {0, 1}
        glassClr = New Drawing.Color() {Drawing.Color.White, Drawing.Color.White}
        glassPos = New Single() {0, 1}
        bGlass = False
        ' -1 sentinels that ShowGlassEffect replaces with the control height and an extrusion of
        ' 4.
        heightGlass = -1
        iExtrude = -1
        expFormat = Drawing.Imaging.ImageFormat.Jpeg
        expQuality = 80
        tileBackImg = True


        ' UpdateStyles then applies this style to the existing window.
        SetDefaultControlStyles()
        Me.UpdateStyles()

    End Sub

#End Region

#Region "Methods"

    'Convert the control to an image
    Public Function ConvertToImage() As Drawing.Image

        ' Rebuilds gImg at the current size, so the export matches the latest property values even
        ' if no paint has happened since they changed.
        PaintImage()
        Dim buff As New System.IO.MemoryStream
        Dim codec As Drawing.Imaging.ImageCodecInfo = GetImageCodec(expFormat)
        ' When no installed encoder matches the export format, Nothing is returned before anything
        ' is encoded.
        If codec Is Nothing Then Return Nothing
        ' The quality value is passed for every format, not only JPEG.
        Dim enc As New Drawing.Imaging.EncoderParameter(Drawing.Imaging.Encoder.Quality, expQuality)
        Dim encs As New Drawing.Imaging.EncoderParameters
        encs.Param(0) = enc
        gImg.Save(buff, codec, encs)
        ' Save leaves the stream at its end, so it is rewound before decoding. A Bitmap built from
        ' a stream needs that stream to stay open for the bitmap's lifetime, so buff must not be
        ' disposed while the returned image is in use.
        buff.Position = 0
        Return New Drawing.Bitmap(buff)

    End Function

    'Draw a three-dimensional inset border
    Private Sub DrawBorder3DInset(ByVal g As Drawing.Graphics, ByVal r As Rectangle)
        ' Treats r.Width - 1 and r.Height - 1 as the right and bottom coordinates, which holds
        ' because callers pass ClientRectangle at origin 0. The two-pixel frame is dark on the top
        ' and left and light on the bottom and right, so the face looks sunken.
        g.DrawLine(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Y)
        g.DrawLine(SystemPens.ControlDark, r.X, r.Y, r.X, r.Height - 1)
        g.DrawLine(SystemPens.ControlDarkDark, r.X + 1, r.Y + 1, r.Width - 1, r.Y + 1)
        g.DrawLine(SystemPens.ControlDarkDark, r.X + 1, r.Y + 1, r.X + 1, r.Height - 1)
        g.DrawLine(SystemPens.ControlLight, r.X + 1, r.Height - 2, r.Width - 2, r.Height - 2)
        g.DrawLine(SystemPens.ControlLight, r.Width - 2, r.Y + 1, r.Width - 2, r.Height - 2)
        g.DrawLine(SystemPens.ControlLightLight, r.X, r.Height - 1, r.Width - 1, r.Height - 1)
        g.DrawLine(SystemPens.ControlLightLight, r.Width - 1, r.Y, r.Width - 1, r.Height - 1)
    End Sub

    'Draw a three-dimensional outset border
    Private Sub DrawBorder3DOutset(ByVal g As Drawing.Graphics, ByVal r As Rectangle)
        ' Same geometry as the inset border with light and dark swapped, so the face looks raised.
        g.DrawLine(SystemPens.ControlLight, r.X, r.Y, r.Width - 1, r.Y)
        g.DrawLine(SystemPens.ControlLight, r.X, r.Y, r.X, r.Height - 1)
        g.DrawLine(SystemPens.ControlLightLight, r.X + 1, r.Y + 1, r.Width - 1, r.Y + 1)
        g.DrawLine(SystemPens.ControlLightLight, r.X + 1, r.Y + 1, r.X + 1, r.Height - 1)
        g.DrawLine(SystemPens.ControlDark, r.X + 1, r.Height - 2, r.Width - 2, r.Height - 2)
        g.DrawLine(SystemPens.ControlDark, r.Width - 2, r.Y + 1, r.Width - 2, r.Height - 2)
        g.DrawLine(SystemPens.ControlDarkDark, r.X, r.Height - 1, r.Width - 1, r.Height - 1)
        g.DrawLine(SystemPens.ControlDarkDark, r.Width - 1, r.Y, r.Width - 1, r.Height - 1)
    End Sub

    'Draw a rounded border
    Private Sub DrawBorderRounded(ByVal g As Drawing.Graphics, ByVal r As Rectangle)

        Dim path As New Drawing2D.GraphicsPath
        Dim rect As Rectangle = Me.ClientRectangle
        ' Thicker pens pull the right and bottom edges inward by bdrWidth - 1. For example, width
        ' 100 and bdrWidth 3 give x1 = 100 - 1 - 2 = 97.
        Dim borderThickness As Integer = bdrWidth - 1

        Dim bp As New Drawing.Pen(bdrClr, bdrWidth)
        Dim x1 As Integer = rect.Width - 1 - borderThickness
        Dim y1 As Integer = rect.Height - 1 - borderThickness
        ' Each corner is tested against its own flag bit. A rounded corner gets diameter curve *
        ' 2, so CornerCurve 8 gives 16 pixels. Any other corner gets diameter 1, which is almost
        ' square.
        Dim cornerDiameter As Integer = 1

        If (_curveMode And CornerCurveMode.TopRight) <> 0 Then
            cornerDiameter = curve * 2
        Else
            cornerDiameter = 1
        End If
        ' Arcs are added clockwise from the top right. GraphicsPath joins each arc's end to the
        ' next arc's start with a straight line, and those lines form the four edges.
        path.AddArc(x1 - cornerDiameter, borderThickness, cornerDiameter, cornerDiameter, 270, 90)

        If (_curveMode And CornerCurveMode.BottomRight) <> 0 Then
            cornerDiameter = curve * 2
        Else
            cornerDiameter = 1
        End If
        path.AddArc(x1 - cornerDiameter, y1 - cornerDiameter, cornerDiameter, cornerDiameter, 0, 90)

        If (_curveMode And CornerCurveMode.BottomLeft) <> 0 Then
            cornerDiameter = curve * 2
        Else
            cornerDiameter = 1
        End If
        path.AddArc(borderThickness, y1 - cornerDiameter, cornerDiameter, cornerDiameter, 90, 90)

        If (_curveMode And CornerCurveMode.TopLeft) <> 0 Then
            cornerDiameter = curve * 2
        Else
            cornerDiameter = 1
        End If
        path.AddArc(borderThickness, borderThickness, cornerDiameter, cornerDiameter, 180, 90)

        ' The gradient is filled here along the curved path because PaintImage skips its
        ' rectangular fill for rounded borders, which keeps the colour inside the curves.
        If grClr IsNot Nothing AndAlso useGrad = True AndAlso grClr.Length = grPos.Length Then
            Cblend.Colors = grClr
            Cblend.Positions = grPos
            ' The two placeholder colours are overridden by InterpolationColors.
            backLB = New Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
            Drawing.Color.White, Drawing.Color.Blue, grAngle)
            backLB.InterpolationColors = Cblend
            g.FillPath(backLB, path)
        End If

        ' Adds the last edge, from the end of the top-left arc back to the start of the top-right
        ' arc, before the outline is stroked.
        path.CloseFigure()
        bp.DashStyle = BorderStyle
        g.DrawPath(bp, path)

    End Sub

    Private Sub DrawGlassEffect(ByRef g As Drawing.Graphics)

        Dim p As New Drawing2D.GraphicsPath
        p.StartFigure()

        ' Rectangle band from the top down to heightGlass / 2 - iExtrude, then the lower half of
        ' an ellipse iExtrude tall that bulges below it. With heightGlass 40 and iExtrude 4, the
        ' band covers y -1 to 15 and the ellipse box spans y 13 to 17. Starting at -1 and widening
        ' by 1 pushes the fill past the left and top edges.
        Dim r As New Drawing.Rectangle(-1, -1, Me.Width + 1, CInt(heightGlass / 2) - iExtrude)
        p.AddRectangle(r)
        p.AddArc(-1, CInt(heightGlass / 2 - CInt(iExtrude + iExtrude / 2)) - 1, Me.Width + 1, iExtrude, 0, 180)
        p.CloseFigure()

        ' Brush bounds match the path height and run at 90 degrees, so the first glass colour sits
        ' at the top and the last at the bottom edge of the shape.
        r = New Drawing.Rectangle(0, 0, Me.Width, CInt(p.GetBounds.Height))
        lgbGlass = New Drawing.Drawing2D.LinearGradientBrush(r, _
            Drawing.Color.White, Drawing.Color.White, 90)
        ' InterpolationColors needs Colors and Positions of equal length, with positions starting
        ' at 0 and ending at 1.
        Dim blend As New Drawing.Drawing2D.ColorBlend(glassClr.Length)
        blend.Colors = glassClr
        blend.Positions = glassPos
        lgbGlass.InterpolationColors = blend

        g.FillPath(lgbGlass, p)

    End Sub

    ''' <summary>
    ''' Matches on the encoder's description text against the format's name, ignoring case. For
    ''' example, ImageFormat.Jpeg gives "Jpeg" and the JPEG encoder's description is "JPEG". The
    ''' first match wins, and Nothing comes back when none matches.
    ''' </summary>
    Private Function GetImageCodec(ByVal imgFormat As Drawing.Imaging.ImageFormat) As Drawing.Imaging.ImageCodecInfo
        Dim encs() As Drawing.Imaging.ImageCodecInfo = _
            Drawing.Imaging.ImageCodecInfo.GetImageEncoders
        For x As Integer = 0 To encs.Length - 1
            If encs(x).FormatDescription.ToUpper = imgFormat.ToString.ToUpper Then
                Return encs(x)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Invalidates the parent over this control's bounds (in parent coordinates), including child
    ''' controls. The parent background and siblings then repaint before this control draws over
    ''' them. Without a parent it does nothing.
    ''' </summary>
    Public Sub InvalidateEx()
        If Not Me.Parent Is Nothing Then
            Dim rc As New Drawing.Rectangle(Me.Location, Me.Size)
            Me.Parent.Invalidate(rc, True)
        End If
    End Sub

    ''' <summary>
    ''' Nothing is erased. Pixels that PaintImage leaves untouched stay transparent in gImg, so
    ''' whatever the parent painted shows through.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Renders the whole control into a new bitmap each time, disposing the previous bitmap and its
    ''' Graphics, and leaves g pointing at the new bitmap's Graphics, which RenderLabel then
    ''' measures with. The layers go background image, background gradient, border, image and text,
    ''' then glass, so each one covers the one before.
    ''' </summary>
    Private Sub PaintImage()

        'Set the bitmap and graphic canvas
        g.Dispose()
        ' The old bitmap and its Graphics are disposed before being replaced. A new Bitmap(width,
        ' height) is 32-bit ARGB and starts fully transparent, and it needs both sizes to be at
        ' least 1 or its constructor throws.
        gImg.Dispose()
        gImg = New Drawing.Bitmap(Me.Width, Me.Height)
        g = Drawing.Graphics.FromImage(gImg)
        ' Settings do not carry over to a new Graphics, so the text hint and smoothing are set
        ' again on each rebuild.
        g.TextRenderingHint = txtQuality
        g.SmoothingMode = drawQual

        If Not backImg Is Nothing Then
            g.DrawImage(backImg, 0, 0)
            If tileBackImg = True Then
                'tile the background image
                Dim i As Integer
                ' Works out the number of horizontal copies and rounds fractions up. Width 100
                ' with a 30-pixel image gives 3.33, which becomes 4, so extra copies go at x 30,
                ' 60, 90 and 120 after the one at 0.
                Dim wTiles As Single = Me.Width / backImg.Width
                If wTiles > 0 Then
                    If wTiles > Convert.ToInt32(wTiles) Then
                        wTiles = Convert.ToInt32(wTiles) + 1
                    End If
                    For i = 1 To CInt(wTiles)
                        g.DrawImage(backImg, i * backImg.Width, 0)
                    Next
                End If
                ' Each further row j starts at column 0 and reuses wTiles, because the first row
                ' was drawn above.
                Dim hTile As Single = Me.Height / backImg.Height
                If hTile > 0 Then
                    If hTile > Convert.ToInt32(hTile) Then
                        hTile = Convert.ToInt32(hTile) + 1
                    End If
                    For j As Integer = 1 To CInt(hTile)
                        For i = 0 To CInt(wTiles)
                            g.DrawImage(backImg, i * backImg.Width, j * backImg.Height)
                        Next
                    Next
                End If
            End If
        End If

        ' Skipped for rounded borders, whose drawer fills its own path, and whenever the colour
        ' and position counts differ.
        If grClr IsNot Nothing AndAlso useGrad = True AndAlso Not Border = BorderType.Rounded AndAlso grClr.Length = grPos.Length Then
            backLB = New Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
            Drawing.Color.White, Drawing.Color.Blue, grAngle)
            Cblend.Colors = grClr
            Cblend.Positions = grPos
            backLB.InterpolationColors = Cblend
            g.FillRectangle(backLB, Me.ClientRectangle)
        End If

        'Draw Border
        If Border <> BorderType.None Then
            If Border = BorderType.Inset3D Then
                DrawBorder3DInset(g, Me.ClientRectangle)
            ElseIf Border = BorderType.Outset3D Then
                DrawBorder3DOutset(g, Me.ClientRectangle)
            ElseIf Border = BorderType.Rounded Then
                DrawBorderRounded(g, Me.ClientRectangle)
            Else
                ' The pen is centred on the rectangle edge, so it is inset by half the width.
                ' bdrWidth 4 gives inset 2 and a rectangle (W - 4) by (H - 4), and the stroke then
                ' spans exactly 0 to W. The Double inset is rounded when converted to Integer.
                Dim inset As Double = bdrWidth / 2
                Dim r As New Drawing.Rectangle(inset, inset, Me.Width - bdrWidth, Me.Height - bdrWidth)
                Dim p As New Drawing.Pen(bdrClr)
                p.DashStyle = BorderStyle
                p.Width = bdrWidth
                g.DrawRectangle(p, r)
            End If
        End If

        'Rotate image and text
        Dim m As New Drawing2D.Matrix
        ' Translate and RotateAt both prepend, so a point is first rotated about c and then
        ' shifted by the alignment offsets.
        m.Translate(CType(alignX, Single), CType(alignY, Single))
        Dim c As New Drawing.PointF(CType(halfW + shiftH, Single), CType(halfH + shiftV, Single))
        m.RotateAt(txtAngle, c)
        g.Transform = m
        ' The image is drawn under the same transform, so it rotates with the text. And evaluates
        ' both operands, unlike AndAlso.
        If Not img Is Nothing And imgShow = True Then g.DrawImage(img, imgX, imgY)

        'Draw Text
        Rtext = New Drawing.Rectangle(txtX, txtY, strSize.Width, strSize.Height)
        txtLB = New Drawing.Drawing2D.LinearGradientBrush(Rtext, _
            Drawing.Color.White, Drawing.Color.Blue, txtgrAngle)
        Cblend.Colors = txtgrClr
        Cblend.Positions = txtgrPos
        txtLB.InterpolationColors = Cblend
        g.DrawString(sText, txtFont, txtLB, txtX, txtY)

        'Draw Glass Effect
        If bGlass = True And Not Border = BorderType.Rounded Then
            ' Matrix methods prepend by default, so the step added last acts first: the translation
            ' is undone before the rotation, the result is the identity, and the glass is drawn
            ' unrotated at the top whatever the alignment.
            c = New Drawing.PointF(CType(halfW + shiftH, Single), CType(halfH + shiftV, Single))
            m.RotateAt(-txtAngle, c)
            m.Translate(-alignX, -alignY)
            g.Transform = m
            DrawGlassEffect(g)
        End If

    End Sub

    ''' <summary>
    ''' Any layout pass, including one caused by resizing, recomputes the geometry.
    ''' </summary>
    Private Sub RealLabel_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        RenderLabel()
    End Sub

    ''' <summary>
    ''' Moving repaints the parent under the new bounds so the background behind the control is
    ''' fresh.
    ''' </summary>
    Private Sub RealLabel_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        InvalidateEx()
    End Sub

    ''' <summary>
    ''' The bitmap is rebuilt from scratch on every paint, then copied at 0,0.
    ''' </summary>
    Private Sub RealLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        PaintImage()
        'write gImg to screen
        e.Graphics.DrawImage(gImg, 0, 0)
    End Sub

    Private Sub RealLabel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        InvalidateEx()
    End Sub

    ''' <summary>
    ''' Works out all the layout state that PaintImage reads: strSize, the rotation centre, txtRect,
    ''' the alignment offsets and the text and image origins. It runs from nearly every setter and
    ''' from Layout. Changing Width or Height here raises Resize and Layout, and Layout runs this
    ''' method again; that second pass computes the same size.
    ''' </summary>
    Private Sub RenderLabel()
        Dim conSize As New Drawing.SizeF
        g.TextRenderingHint = txtQuality
        ' g is the bitmap Graphics from the last PaintImage, or the one-pixel one before the first
        ' paint. The result depends on txtQuality, which is set just above.
        strSize = g.MeasureString(sText, txtFont)
        conSize = strSize
        If Not img Is Nothing And imgShow = True Then
            strSize.Width += img.Width
            If img.Height > conSize.Height Then strSize.Height = img.Height
        End If
        halfW = strSize.Width / 2
        halfH = strSize.Height / 2
        angleRad = txtAngle * (Math.PI / 180)
        ' Angle 0 with a 60 by 20 block: halfW 30, halfH 10, shiftV 0, shiftH 20, so txtRect is 60
        ' by 20. Angle 90: shiftV 20 and shiftH about 0, so txtRect is 20 by 60.
        shiftV = Math.Abs((halfW - halfH) * Math.Sin(angleRad))
        shiftH = Math.Abs((halfW - halfH) * Math.Cos(angleRad))
        ' Both dimensions use strSize.Height as the base, plus twice the shift along that axis.
        txtRect.Width = shiftH * 2 + strSize.Height
        txtRect.Height = shiftV * 2 + strSize.Height
        ' Final horizontal offset. At 90 degrees it becomes 0 - 30 + 10 = -20, so the unrotated
        ' block sits at x -20 to 40 and y 20 to 40 with centre (10, 30). Turning it 90 degrees
        ' about that centre gives x 0 to 20 and y 0 to 60, which is exactly txtRect.
        shiftH -= halfW
        shiftH += halfH
        ' Moves the content clear of the border. The auto-size branch below adds the matching
        ' space on both sides.
        If Not Border = BorderType.None Then
            shiftH += BorderWidth
            shiftV += BorderWidth
        End If
        ' When auto-sizing, the control is resized to fit the content and the alignment offsets
        ' are 0.
        If autoSz Then
            alignX = 0 : alignY = 0
            'Set control size
            Me.Width = txtRect.Width
            Me.Height = txtRect.Height
            If Not Border = BorderType.None Then
                Me.Width += BorderWidth * 2
                Me.Height += BorderWidth * 2
            End If
        Else
            ' Offsets centre or push txtRect inside a fixed-size control. With MiddleCenter, a 200
            ' by 50 control and a 60 by 20 txtRect, alignX = 100 - 30 = 70 and alignY = 25 - 10 =
            ' 15.
            Select Case txtAlign
                Case Drawing.ContentAlignment.TopLeft
                    alignX = 0 : alignY = 0
                Case Drawing.ContentAlignment.BottomCenter
                    alignX = Me.Width / 2 - txtRect.Width / 2
                    alignY = Me.Height - txtRect.Height
                Case Drawing.ContentAlignment.BottomLeft
                    alignX = 0
                    alignY = Me.Height - txtRect.Height
                Case Drawing.ContentAlignment.BottomRight
                    alignX = Me.Width - txtRect.Width
                    alignY = Me.Height - txtRect.Height
                    ' For right-aligned cases with BorderWidth above 1, the text moves further
                    ' left by twice the border width and the vertical offset is adjusted as well.
                    If BorderWidth > 1 Then
                        alignX = alignX - bdrWidth * 2
                        alignY = alignY - (BorderWidth / 2)
                    End If
                Case Drawing.ContentAlignment.MiddleCenter
                    alignX = Me.Width / 2 - txtRect.Width / 2
                    alignY = (Me.Height / 2) - (txtRect.Height / 2)
                Case Drawing.ContentAlignment.MiddleLeft
                    alignX = 0
                    alignY = Me.Height / 2 - txtRect.Height / 2
                Case Drawing.ContentAlignment.MiddleRight
                    alignX = Me.Width - txtRect.Width
                    alignY = Me.Height / 2 - txtRect.Height / 2
                    If BorderWidth > 1 Then
                        alignX = alignX - bdrWidth * 2
                        alignY = alignY - (BorderWidth / 2)
                    End If
                Case Drawing.ContentAlignment.TopCenter
                    alignX = Me.Width / 2 - txtRect.Width / 2
                    alignY = 0
                Case Drawing.ContentAlignment.TopRight
                    alignX = Me.Width - txtRect.Width
                    alignY = 0
                    If BorderWidth > 1 Then
                        alignX = alignX - bdrWidth * 2
                        alignY = BorderWidth / 4
                    End If
                Case Else
                    alignX = 0
                    alignY = 0
            End Select
        End If

        'Position text and image (unrotated text origin is top left)
        If Not img Is Nothing And imgShow = True Then
            ' The image goes at the block origin and the text starts right after it, centred
            ' vertically on the image. A 32-pixel image with 20-pixel text gives txtY = shiftV +
            ' 16 - 10.
            imgX = CType(shiftH, Integer)
            imgY = CType(shiftV, Integer)
            txtX = CType(shiftH + img.Width, Integer)
            txtY = CType(shiftV + (img.Height / 2) - (conSize.Height / 2), Integer)
        Else
            txtX = CType(shiftH, Integer)
            txtY = CType(shiftV, Integer)
        End If

        ' Gives PaintImage and DrawBorderRounded a blend to fill in. No paint can happen before
        ' the first RenderLabel has created it.
        Cblend = New Drawing.Drawing2D.ColorBlend
        ' Refresh repaints at once through PaintImage. InvalidateEx then has the parent redraw the
        ' area under the control.
        Me.Refresh()
        InvalidateEx()

    End Sub

    Private Sub SetDefaultControlStyles()

        SetStyle(ControlStyles.SupportsTransparentBackColor, True)

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' While on, every RenderLabel pass overwrites Width and Height, so manual sizing is replaced.
    ''' While off, TextAlignment positions the content.
    ''' </summary>
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Description("Forces the control to auto-size to the text size")> _
    Public Property AutoSizeControl() As Boolean
        Get
            Return autoSz
        End Get
        Set(ByVal value As Boolean)
            autoSz = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <System.ComponentModel.Description("The solid background color (also see BackGroundGradient property)")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return backClr
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The solid colour is painted through the gradient path, as a two-stop gradient of the
            ' same colour at positions 0 and 1 with ShowGradient on. Only the base class property
            ' is set besides that, because the background is never erased.
            backClr = value
            MyBase.BackColor = value
            GradColors = New Drawing.Color() {value, value}
            GradPos = "0,1"
            ShowGradient = True
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.Description("Edit the background color gradient")> _
    <System.ComponentModel.Editor(GetType(RalsaVex.PropertyEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BackGroundGradient() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Forwards to GradAngle, which stores the angle in degrees and re-renders.
    ''' </summary>
    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Edit the angle of the background color gradient")> _
    <System.ComponentModel.Editor(GetType(RalsaVex.PropertyEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BackgroundGradientAngle() As Integer
        Get
            Return GradAngle
        End Get
        Set(ByVal value As Integer)
            GradAngle = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the last brush a paint built for the background gradient. It is Nothing until one
    ''' has been painted.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property BackGroundGradientBrush() As Drawing.Drawing2D.LinearGradientBrush
        Get
            Return backLB
        End Get
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description("The Background Image for this control")> _
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return backImg
        End Get
        Set(ByVal value As System.Drawing.Image)
            backImg = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Tile the background image to fit the control")> _
    Public Property BackgroundTile() As Boolean
        Get
            Return tileBackImg
        End Get
        Set(ByVal value As Boolean)
            tileBackImg = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("The type of border to draw around the control")> _
    Public Property Border() As BorderType
        Get
            Return bdrType
        End Get
        Set(ByVal value As BorderType)
            bdrType = value
            If value = BorderType.Rounded And CornerCurve < 1 Then
                CornerCurve = 8
            End If
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("The border color")> _
    Public Property BorderColor() As System.Drawing.Color
        Get
            Return bdrClr
        End Get
        Set(ByVal value As System.Drawing.Color)
            bdrClr = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("The line style to use when rendering the border")> _
    Public Shadows Property BorderStyle() As BorderStyles
        Get
            Return bdrStyle
        End Get
        Set(ByVal value As BorderStyles)
            bdrStyle = value
            If value = BorderStyles.Dash And CornerCurve < 1 Then
                CornerCurve = 8
            End If
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("The width of the border")> _
    Public Property BorderWidth() As Integer
        Get
            Return bdrWidth
        End Get
        Set(ByVal value As Integer)
            If value >= 1 Then
                bdrWidth = value
                RenderLabel()
            End If
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("The amount of curve on Rounded borders")> _
    Public Property CornerCurve() As Integer
        Get
            Return curve
        End Get
        Set(ByVal value As Integer)
            curve = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Editor(GetType(RalsaVex.PropertyEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.Description("Set which corners should be rounded")> _
    Public Property CornerCurveType() As CornerCurveMode
        Get
            Return _curveMode
        End Get
        Set(ByVal value As CornerCurveMode)
            _curveMode = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.BrowsableAttribute(False)> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
     Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' With this style, Windows paints the windows beneath this control first. Together
            ' with the empty background paint, that lets them show through.
            cp.ExStyle = cp.ExStyle Or 32
            'WS_EX_TRANSPARENT = 32
            Return cp
        End Get
    End Property

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Description("Image format to use when exporting the control as an image")> _
    Public Property ExportImageFormat() As Drawing.Imaging.ImageFormat
        Get
            Return expFormat
        End Get
        Set(ByVal value As Drawing.Imaging.ImageFormat)
            expFormat = value
        End Set
    End Property

    <ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Description("Image quality (for JPEG only) when exporting the control as an image")> _
    Public Property ExportImageQuality() As Integer
        Get
            Return expQuality
        End Get
        Set(ByVal value As Integer)
            ' Values outside 0 to 100 throw and leave the previous quality in place.
            If value < 0 Or value > 100 Then Throw New System.Exception("ExportImageQuality must be between 0 and 100. You entered " & Convert.ToString(value))
            expQuality = value
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description("The text font")> _
    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return txtFont
        End Get
        Set(ByVal value As System.Drawing.Font)
            txtFont = value
            MyBase.Font = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <System.ComponentModel.Description("The solid background color (also see BackGroundGradient property)")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return foreClr
        End Get
        Set(ByVal value As System.Drawing.Color)
            foreClr = value
            MyBase.ForeColor = value
            TextGradColors = New Drawing.Color() {value, value}
            TextGradPos = "0,1"
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.Description("Edit the Glass Effect color gradient")> _
    <System.ComponentModel.Editor(GetType(RalsaVex.PropertyEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property GlassColor() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)

        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Height of the glass effect.")> _
    Public Property GlassEffectHeight() As Integer
        Get
            Return heightGlass
        End Get
        Set(ByVal value As Integer)
            If value <= -1 Then Exit Property
            heightGlass = value
            If heightGlass Mod 2 = 1 Then
                heightGlass += 1
            End If
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Extrusion size of the glass effect.")> _
    Public Property GlassExtrusion() As Integer
        Get
            Return iExtrude
        End Get
        Set(ByVal value As Integer)
            If value <= 0 Then Exit Property
            iExtrude = value
            If iExtrude Mod 2 = 1 Then
                iExtrude += 1
            End If
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property GlassGradColors() As System.Drawing.Color()
        Get
            Return glassClr
        End Get
        Set(ByVal value As System.Drawing.Color())
            glassClr = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property GlassGradPos() As String
        Get
            Dim tempStr As String = String.Empty
            For i As Integer = 0 To glassPos.Length - 1
                tempStr += Convert.ToString(glassPos(i)) + ","
            Next
            Return Mid(tempStr, 1, tempStr.Length - 1)
        End Get
        Set(ByVal value As String)
            Dim arrayVals() As String = value.Split(","c)
            ReDim glassPos(arrayVals.Length - 1)
            For i As Integer = 0 To arrayVals.Length - 1
                glassPos(i) = Convert.ToSingle(arrayVals(i))
            Next
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property GotLicense() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            getLicense = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property GradAngle() As Integer
        Get
            Return grAngle
        End Get
        Set(ByVal value As Integer)
            grAngle = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Public Property GradColors() As System.Drawing.Color()
        Get
            Return grClr
        End Get
        Set(ByVal value As System.Drawing.Color())
            grClr = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Public Property GradPos() As String
        Get
            Dim tempStr As String = String.Empty
            For i As Integer = 0 To grPos.Length - 1
                tempStr += Convert.ToString(grPos(i)) + ","
            Next
            Return Mid(tempStr, 1, tempStr.Length - 1)
        End Get
        Set(ByVal value As String)
            Dim arrayVals() As String = value.Split(","c)
            ReDim grPos(arrayVals.Length - 1)
            For i As Integer = 0 To arrayVals.Length - 1
                grPos(i) = Convert.ToSingle(arrayVals(i))
            Next
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("An image to display alongside the text")> _
    Public Property Image() As System.Drawing.Image
        Get
            Return img
        End Get
        Set(ByVal value As System.Drawing.Image)
            img = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property ImageAnchor() As ImgAnchor
        Get
            Return imgAnc
        End Get
        Set(ByVal value As ImgAnchor)
            imgAnc = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("The quality to use when rendering the entire control.")> _
    Public Property RenderQuality() As Drawing.Drawing2D.SmoothingMode
        Get
            Return drawQual
        End Get
        Set(ByVal value As Drawing.Drawing2D.SmoothingMode)
            If value = Drawing.Drawing2D.SmoothingMode.Invalid Then
                drawQual = Drawing.Drawing2D.SmoothingMode.Default
            Else
                drawQual = value
            End If
            RenderLabel()
        End Set
    End Property

    <ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <ComponentModel.Browsable(False)> _
    Public Property SetTextAngle() As Integer
        Get
            Return txtAngle
        End Get
        Set(ByVal value As Integer)
            txtAngle = value
            If txtAngle = 0 Then
                TextQuality = Drawing.Text.TextRenderingHint.SystemDefault
            Else
                TextQuality = Drawing.Text.TextRenderingHint.AntiAlias
            End If
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Show/hide the glass effect.")> _
    Public Property ShowGlassEffect() As Boolean
        Get
            Return bGlass
        End Get
        Set(ByVal value As Boolean)
            bGlass = value
            If bGlass = True Then
                If heightGlass = -1 Then heightGlass = Me.Height
                If iExtrude = -1 Then iExtrude = 4
            End If
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Show/hide the background gradient")> _
    Public Property ShowGradient() As Boolean
        Get
            Return useGrad
        End Get
        Set(ByVal value As Boolean)
            useGrad = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Show/hide the displayed image")> _
    Public Property ShowImage() As Boolean
        Get
            Return imgShow
        End Get
        Set(ByVal value As Boolean)
            imgShow = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return sText
        End Get
        Set(ByVal value As String)
            If value = "" Or value Is Nothing Then value = " "
            sText = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Alignment of the text relative to the size of the control")> _
    Public Property TextAlignment() As Drawing.ContentAlignment
        Get
            Return txtAlign
        End Get
        Set(ByVal value As Drawing.ContentAlignment)
            txtAlign = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Edit the angle of the text")> _
    <System.ComponentModel.Editor(GetType(RalsaVex.PropertyEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TextAngle() As Integer
        Get
            Return SetTextAngle
        End Get
        Set(ByVal value As Integer)
            SetTextAngle = value
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.Description("Edit the text color gradient")> _
    <System.ComponentModel.Editor(GetType(RalsaVex.PropertyEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TextColor() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)

        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property TextGradAngle() As Integer
        Get
            Return txtgrAngle
        End Get
        Set(ByVal value As Integer)
            txtgrAngle = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property TextGradColors() As System.Drawing.Color()
        Get
            Return txtgrClr
        End Get
        Set(ByVal value As System.Drawing.Color())
            txtgrClr = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Edit the angle of the text color gradient")> _
    <System.ComponentModel.Editor(GetType(RalsaVex.PropertyEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TextGradientAngle() As Integer
        Get
            Return TextGradAngle
        End Get
        Set(ByVal value As Integer)
            TextGradAngle = value
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property TextGradientBrush() As Drawing.Drawing2D.LinearGradientBrush
        Get
            Return txtLB
        End Get
    End Property

    <ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property TextGradPos() As String
        Get
            Dim tempStr As String = String.Empty
            For i As Integer = 0 To txtgrPos.Length - 1
                tempStr += Convert.ToString(txtgrPos(i)) + ","
            Next
            Return Mid(tempStr, 1, tempStr.Length - 1)
        End Get
        Set(ByVal value As String)
            Dim arrayVals() As String = value.Split(","c)
            ReDim txtgrPos(arrayVals.Length - 1)
            For i As Integer = 0 To arrayVals.Length - 1
                txtgrPos(i) = Convert.ToSingle(arrayVals(i))
            Next
        End Set
    End Property

    <ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("The quality to use when rendering the text. Used in conjunction with the TextAngle property.")> _
    Public Property TextQuality() As Drawing.Text.TextRenderingHint
        Get
            Return txtQuality
        End Get
        Set(ByVal value As Drawing.Text.TextRenderingHint)
            txtQuality = value
            RenderLabel()
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property TextRectangle() As Drawing.Rectangle
        Get
            If strSize.Width < 1 Or strSize.Height < 1 Then Return Nothing
            Return New Drawing.Rectangle(txtX, txtY, strSize.Width, strSize.Height)
        End Get
    End Property

#End Region

End Class
