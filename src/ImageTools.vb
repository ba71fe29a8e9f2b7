' Shared helpers for System.Drawing. They load image files into thumbnails or high-quality scaled
' bitmaps, compute sizes and rectangles that fit or fill a target area, and draw translucent
' lines, arrows, images, drop shadows and grids onto a Graphics the caller supplies.
' GetProportionalSize is the sizing step behind all three loaders, and CreateRoundedRectangle
' supplies the polygon for the rounded shadow style. No state is kept between calls. Each drawing
' method disposes only the pens, brushes and attributes it creates, so the caller still owns the
' Graphics, any Image it passes in and every Image returned.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D


Public Class ImageTools

    Public Overloads Shared Function GetThumbnail(ByVal filename As String, ByVal maxsize As Integer) As Image
        ' Only these extensions, compared after lower-casing, are loaded. For any other file the
        ' loop ends without a match and the function returns Nothing, so callers must check the
        ' result.
        Dim imgExt() As String = New String() {".jpg", ".png", ".gif", ".tif", ".bmp", ".jpeg"}
        Dim extCount As Integer
        For extCount = 0 To UBound(imgExt)
            If Path.GetExtension(filename).ToLower = imgExt(extCount) Then
                ' Image.FromFile keeps the file open until the image is disposed, so the source is
                ' disposed as soon as the thumbnail exists; the thumbnail itself is independent of
                ' it.
                Dim objImage As Image = Image.FromFile(filename)
                Dim thumbSize As Size = GetProportionalSize(objImage.Size, maxsize)
                Dim objThumbnail As Image
                ' Nothing is passed for the abort callback and its data, which GetThumbnailImage
                ' requires as arguments.
                objThumbnail = objImage.GetThumbnailImage(thumbSize.Width, thumbSize.Height, Nothing, Nothing)
                objImage.Dispose()
                Return objThumbnail
            End If
        Next
    End Function

    'Returns a resized Bitmap.
    Public Overloads Shared Function GetScaledImage(ByVal filename As String, ByVal maxsize As Integer) As Image
        ' Same extension rule as GetThumbnail, but the pixels are redrawn into a fresh Bitmap with
        ' HighQualityBicubic interpolation instead of going through GetThumbnailImage.
        Dim imgExt() As String = New String() {".jpg", ".png", ".gif", ".tif", ".bmp", ".jpeg"}
        Dim extCount As Integer
        For extCount = 0 To UBound(imgExt)
            If Path.GetExtension(filename).ToLower = imgExt(extCount) Then
                Dim objImage As Image = Image.FromFile(filename)
                Dim newSize As Size = GetProportionalSize(objImage.Size, maxsize)
                Dim objThumbnail As New Bitmap(newSize.Width, newSize.Height)
                Dim objGraphics As Graphics = Graphics.FromImage(objThumbnail)
                objGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
                objGraphics.DrawImage(objImage, 0, 0, newSize.Width, newSize.Height)
                objGraphics.Dispose()
                objImage.Dispose()
                Return objThumbnail
            End If
        Next
    End Function

    ''' <summary>
    ''' Same redraw as the file overload for an image already in memory. Nothing yields Nothing, and
    ''' mySource is left undisposed for the caller.
    ''' </summary>
    Public Overloads Shared Function GetScaledImage(ByVal mySource As Image, ByVal maxsize As Integer) As Image
        If mySource Is Nothing Then
            Return Nothing
        End If
        Dim newSize As Size = GetProportionalSize(mySource.Size, maxsize)
        Dim objThumbnail As New Bitmap(newSize.Width, newSize.Height)
        Dim objGraphics As Graphics = Graphics.FromImage(objThumbnail)
        objGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
        objGraphics.DrawImage(mySource, 0, 0, newSize.Width, newSize.Height)
        objGraphics.Dispose()
        Return objThumbnail
    End Function

    ''' <summary>
    ''' Sets the longer side to maxSize and scales the other side by the same ratio, enlarging as
    ''' well as shrinking. For example, 800x600 with maxSize 200 gives 200 by 600/800*200 = 150,
    ''' 600x800 gives 150x200, and 50x50 gives 200x200. The Double results are rounded when stored
    ''' into the Integer Size fields.
    ''' </summary>
    Public Shared Function GetProportionalSize(ByVal originalSize As Size, ByVal maxSize As Integer) As Size
        Dim returnSize As Size
        If originalSize.Width > originalSize.Height Then
            'Landscape
            returnSize.Width = maxSize
            returnSize.Height = (originalSize.Height / originalSize.Width) * maxSize
        ElseIf originalSize.Width < originalSize.Height Then
            'Portrait
            returnSize.Height = maxSize
            returnSize.Width = (originalSize.Width / originalSize.Height) * maxSize
        Else
            'Square
            returnSize.Width = maxSize
            returnSize.Height = maxSize
        End If
        Return returnSize
    End Function

    ''' <summary>
    ''' Scales the image to the panel width inside the border, rescales that result to the panel
    ''' height inside the border, then centres it. The second step decides the final size, so the
    ''' height always ends at panel height minus twice the border. Example: image 200x400, panel
    ''' 300x300, border 10. The first ratio, 280/200 = 1.4, gives 280x560; the second, 280/560 =
    ''' 0.5, gives 140x280.
    ''' </summary>
    Public Shared Function GetAutoFitRectangle(ByVal imagesize As Size, ByVal panelsize As Size, _
               ByVal imageborder As Integer) As Rectangle
        Dim imageRect As New Rectangle(0, 0, imagesize.Width, imagesize.Height)
        Dim ratio As Single
        ratio = (panelsize.Width - (imageborder * 2)) / imageRect.Width
        imageRect.Width *= ratio
        imageRect.Height *= ratio
        ratio = (panelsize.Height - (imageborder * 2)) / imageRect.Height
        imageRect.Height *= ratio
        imageRect.Width *= ratio
        ' X and Y start at 0, so these lines just set the centring offsets. In the example, X =
        ' (300-140)/2 = 80 and Y = (300-280)/2 = 10.
        imageRect.X += (panelsize.Width - imageRect.Width) / 2
        imageRect.Y += (panelsize.Height - imageRect.Height) / 2
        Return imageRect
    End Function

    ''' <summary>
    ''' Returns a centred rectangle that covers the whole panel at the image's aspect ratio, so the
    ''' overflowing side extends past the panel with a negative offset. Each ratio is image size
    ''' over panel size, and the side with the smaller ratio is matched to the panel exactly.
    ''' </summary>
    Public Shared Function GetFillRectangle(ByVal imagesize As Size, _
     ByVal panelsize As Size) As Rectangle
        Dim imageRect As New Rectangle

        Dim ratioHeight As Single = imagesize.Height / panelsize.Height
        Dim ratioWidth As Single = imagesize.Width / panelsize.Width
        ' Example: a 400x800 image in a 200x200 panel gives ratioHeight 4 and ratioWidth 2. The
        ' width becomes 200 and the height 800/2 = 400, and Y = (200-400)/2 = -100.
        If ratioHeight > ratioWidth Then
            imageRect.Height = imagesize.Height / ratioWidth
            imageRect.Width = panelsize.Width
        Else
            imageRect.Height = panelsize.Height
            imageRect.Width = imagesize.Width / ratioHeight
        End If
        imageRect.X += (panelsize.Width - imageRect.Width) / 2
        imageRect.Y += (panelsize.Height - imageRect.Height) / 2
        Return imageRect
    End Function

    ''' <summary>
    ''' Returns 32 points for use as a polygon, eight per corner, going clockwise from the left edge
    ''' just below the top-left corner. Each corner bends through fixed fractions of the corner
    ''' size, and the straight sides are the gaps between consecutive corners. The corner size is
    ''' roundingPercentage times each side, rounded to whole pixels. Example: a 100x50 rect at 0.1
    ''' gives a 10x5 corner, so pts(0) = (X, Y+5), pts(7) = (X+10, Y) and pts(8) = (X+90, Y).
    ''' </summary>
    Public Shared Function CreateRoundedRectangle(ByVal rect As Rectangle, ByVal roundingPercentage As Double) As PointF()
        Dim pts(0 To 31) As PointF
        Dim elipseSize As Size = New Size(CType(rect.Width * roundingPercentage, Integer), CType(rect.Height * roundingPercentage, Integer))
        pts(0) = New PointF(rect.X, rect.Y + elipseSize.Height)
        pts(1) = New PointF(rect.X + elipseSize.Width * 0.075, rect.Y + elipseSize.Height * 0.8)
        pts(2) = New PointF(rect.X + elipseSize.Width * 0.15, rect.Y + elipseSize.Height * 0.6)
        pts(3) = New PointF(rect.X + elipseSize.Width * 0.3, rect.Y + elipseSize.Height * 0.4)
        pts(4) = New PointF(rect.X + elipseSize.Width * 0.4, rect.Y + elipseSize.Height * 0.3)
        pts(5) = New PointF(rect.X + elipseSize.Width * 0.6, rect.Y + elipseSize.Height * 0.15)
        pts(6) = New PointF(rect.X + elipseSize.Width * 0.8, rect.Y + elipseSize.Height * 0.075)
        pts(7) = New PointF(rect.X + elipseSize.Width, rect.Y)

        ' Top-right corner: the top-left fractions mirrored across the width, running from the top
        ' edge down to the right edge.
        pts(8) = New PointF(rect.X + rect.Width - elipseSize.Width, rect.Y)
        pts(9) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.8, rect.Y + elipseSize.Height * 0.075)
        pts(10) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.6, rect.Y + elipseSize.Height * 0.15)
        pts(11) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.4, rect.Y + elipseSize.Height * 0.3)
        pts(12) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.3, rect.Y + elipseSize.Height * 0.4)
        pts(13) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.15, rect.Y + elipseSize.Height * 0.6)
        pts(14) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.075, rect.Y + elipseSize.Height * 0.8)
        pts(15) = New PointF(rect.X + rect.Width, rect.Y + elipseSize.Height)

        ' Bottom-right corner, running from the right edge to the bottom edge.
        pts(16) = New PointF(rect.X + rect.Width, rect.Y + rect.Height - elipseSize.Height)
        pts(17) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.075, rect.Y + rect.Height - elipseSize.Height * 0.8)
        pts(18) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.15, rect.Y + rect.Height - elipseSize.Height * 0.6)
        pts(19) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.3, rect.Y + rect.Height - elipseSize.Height * 0.4)
        pts(20) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.4, rect.Y + rect.Height - elipseSize.Height * 0.3)
        pts(21) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.6, rect.Y + rect.Height - elipseSize.Height * 0.15)
        pts(22) = New PointF(rect.X + rect.Width - elipseSize.Width * 0.8, rect.Y + rect.Height - elipseSize.Height * 0.075)
        pts(23) = New PointF(rect.X + rect.Width - elipseSize.Width, rect.Y + rect.Height)

        ' Bottom-left corner, running back up to the left edge. The segment from pts(31) to pts(0)
        ' forms the left side when the polygon closes.
        pts(24) = New PointF(rect.X + elipseSize.Width, rect.Y + rect.Height)
        pts(25) = New PointF(rect.X + elipseSize.Width * 0.8, rect.Y + rect.Height - elipseSize.Height * 0.075)
        pts(26) = New PointF(rect.X + elipseSize.Width * 0.6, rect.Y + rect.Height - elipseSize.Height * 0.15)
        pts(27) = New PointF(rect.X + elipseSize.Width * 0.4, rect.Y + rect.Height - elipseSize.Height * 0.3)
        pts(28) = New PointF(rect.X + elipseSize.Width * 0.3, rect.Y + rect.Height - elipseSize.Height * 0.4)
        pts(29) = New PointF(rect.X + elipseSize.Width * 0.15, rect.Y + rect.Height - elipseSize.Height * 0.6)
        pts(30) = New PointF(rect.X + elipseSize.Width * 0.075, rect.Y + rect.Height - elipseSize.Height * 0.8)
        pts(31) = New PointF(rect.X, rect.Y + rect.Height - elipseSize.Height)
        Return pts
    End Function

    Public Shared Sub DrawLine(ByVal grf As Graphics, ByVal lineColor As Color, _
               ByVal lineWidth As Integer, ByVal startPoint As Point, ByVal endPoint As Point, _
               ByVal transparency As Double)
        ' transparency acts as opacity. It is scaled to an alpha of 0 to 255 and clamped, so 1 is
        ' opaque, 0 is invisible, and 0.5 gives 127.5, which is rounded to 128.
        Dim t As Integer = transparency * 255
        If t < 0 Then
            t = 0
        ElseIf t > 255 Then
            t = 255
        End If
        Using linePen As New Pen(Color.FromArgb(t, lineColor), lineWidth)
            grf.DrawLine(linePen, startPoint, endPoint)
        End Using
    End Sub

    Public Enum AnimateStyle
        Slide
        Fade
        Arrow
        Line
        SlideArrow
    End Enum

    ''' <summary>
    ''' Fills a triangle inside the box at arrowLocation of size arrowSize, with the tip pointing in
    ''' arrowdirection and the flat base on the opposite side. Alpha comes from transparency exactly
    ''' as in DrawLine.
    ''' </summary>
    Public Shared Sub FillArrow(ByVal grf As Graphics, ByVal arrowColor As Color, _
              ByVal arrowLocation As Point, ByVal arrowSize As Size, _
              ByVal transparency As Double, ByVal arrowdirection As Direction)
        'Drawing an Arrow is really only drawing a triangle
        Dim arrowPoints As Point() = New Point(2) {}
        Select Case arrowdirection
            Case Direction.Down
                arrowPoints(0) = New Point(arrowLocation.X, arrowLocation.Y)
                arrowPoints(1) = New Point(arrowLocation.X + arrowSize.Width, arrowLocation.Y)
                ' Halved sizes are Double and are rounded into Point coordinates. Example:
                ' location (10,10) and size 20x10 pointing Down give (10,10), (30,10) and the tip
                ' (20,20).
                arrowPoints(2) = New Point(arrowLocation.X + arrowSize.Width / 2, _
                    arrowLocation.Y + arrowSize.Height)
            Case Direction.Up
                arrowPoints(0) = New Point(arrowLocation.X + arrowSize.Width / 2, arrowLocation.Y)
                arrowPoints(1) = New Point(arrowLocation.X, arrowLocation.Y + arrowSize.Height)
                arrowPoints(2) = New Point(arrowLocation.X + arrowSize.Width, _
                    arrowLocation.Y + arrowSize.Height)
            Case Direction.Right
                arrowPoints(0) = New Point(arrowLocation.X, arrowLocation.Y)
                arrowPoints(1) = New Point(arrowLocation.X + arrowSize.Width, _
                                arrowLocation.Y + arrowSize.Height / 2)
                arrowPoints(2) = New Point(arrowLocation.X, arrowLocation.Y + arrowSize.Height)
            Case Direction.Left
                arrowPoints(0) = New Point(arrowLocation.X + arrowSize.Width, arrowLocation.Y)
                arrowPoints(1) = New Point(arrowLocation.X + arrowSize.Width, _
                                arrowLocation.Y + arrowSize.Height)
                arrowPoints(2) = New Point(arrowLocation.X, _
                                arrowLocation.Y + arrowSize.Height / 2)
        End Select
        Dim t As Integer = transparency * 255
        If t < 0 Then
            t = 0
        ElseIf t > 255 Then
            t = 255
        End If
        Using arrowBrush As New SolidBrush(Color.FromArgb(t, arrowColor))
            grf.FillPolygon(arrowBrush, arrowPoints)
        End Using
    End Sub

    ''' <summary>
    ''' The colour, fade and style fields match DrawDropShadow's parameters of the same kind. Offset
    ''' has no counterpart there.
    ''' </summary>
    Public Structure ShadowInfo
        Dim Offset As Integer
        Dim InnerColor As Color
        Dim OuterColor As Color
        Dim Fade As Double
        Dim Style As ShadowStyle
    End Structure

    ''' <summary>
    ''' Tip direction used by FillArrow.
    ''' </summary>
    Public Enum Direction
        Up
        Down
        Left
        Right
    End Enum

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Below an opacity of 1 the image is drawn through a ColorMatrix that is the identity except
    ''' for Matrix33, which multiplies each pixel's alpha by opacity; 0.5, for example, halves it.
    ''' The full source image is mapped onto rect in both branches.
    ''' </summary>
    Public Shared Sub DrawImageTransparent(ByVal grf As Graphics, ByVal img As Image, ByVal rect As Rectangle, ByVal opacity As Single)
        If opacity < 1 Then
            Dim matrix As Imaging.ColorMatrix
            Dim imgAttribs As New Imaging.ImageAttributes
            matrix = New ColorMatrix
            matrix.Matrix33 = opacity
            imgAttribs.SetColorMatrix(matrix)
            grf.DrawImage(img, rect, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, imgAttribs)
            imgAttribs.Dispose()
        Else
            grf.DrawImage(img, rect)
        End If
    End Sub

    ''' <summary>
    ''' Paints a shadow at shadowLocation of size shadowSize. HardSquare uses only shadowInnerColor.
    ''' Both soft styles blend from shadowInnerColor at the centre to shadowOuterColor at the path
    ''' edge.
    ''' </summary>
    Public Shared Sub DrawDropShadow(ByVal grf As Graphics, ByVal shadowInnerColor As Color, _
              ByVal shadowOuterColor As Color, ByVal shadowLocation As Point, _
              ByVal shadowSize As Size, ByVal shadowFade As Single, ByVal dropStyle As ShadowStyle)
        Dim ShadowRect As Rectangle
        Dim roundedRect As Drawing2D.GraphicsPath
        Dim shadowBrush As Drawing2D.PathGradientBrush
        Select Case dropStyle
            Case ShadowStyle.SoftSquare
                ShadowRect = New System.Drawing.Rectangle(shadowLocation, shadowSize)
                roundedRect = New Drawing2D.GraphicsPath
                roundedRect.AddRectangle(ShadowRect)
                shadowBrush = New Drawing2D.PathGradientBrush(roundedRect)
                shadowBrush.CenterColor = shadowInnerColor
                shadowBrush.SurroundColors = New Color() {shadowOuterColor}
                ' FocusScales sets the centred fraction of the shape that stays solid centre
                ' colour before the blend begins. A shadowFade of 0.5 keeps the inner half of each
                ' dimension solid.
                shadowBrush.FocusScales = New PointF(shadowFade, shadowFade)
                grf.FillRectangle(shadowBrush, ShadowRect)
                shadowBrush.Dispose()
                roundedRect.Dispose()
            Case ShadowStyle.HardSquare
                Dim ShadowRectHard = New System.Drawing.Rectangle(shadowLocation, shadowSize)
                Using hardBrush As New SolidBrush(shadowInnerColor)
                    grf.FillRectangle(hardBrush, ShadowRectHard)
                End Using
            Case ShadowStyle.SoftRounded
                Dim rect As New Rectangle(shadowLocation, shadowSize)
                ' Corners are 2 percent of the width and height.
                Dim roundedRectPoints() As PointF = CreateRoundedRectangle(rect, 0.02)
                Dim roundedRectPath As New Drawing2D.GraphicsPath()
                roundedRectPath.AddPolygon(roundedRectPoints)
                shadowBrush = New Drawing2D.PathGradientBrush(roundedRectPath)
                shadowBrush.CenterColor = shadowInnerColor
                shadowBrush.SurroundColors = New Color() {shadowOuterColor}
                ' The horizontal focus is cut to 80 percent of the vertical one, which narrows the
                ' solid centre relative to its height.
                shadowBrush.FocusScales = New PointF(shadowFade * 0.8, shadowFade)
                grf.FillRectangle(shadowBrush, rect)
                shadowBrush.Dispose()
                roundedRectPath.Dispose()
        End Select
    End Sub

    Public Enum ShadowStyle
        SoftSquare
        HardSquare
        SoftRounded
    End Enum

    ''' <summary>
    ''' Draws vertical lines, then horizontal lines, every gridSpacing pixels from gridLocation,
    ''' each spanning the full grid. The loop bounds are inclusive, so width 100 with spacing 30
    ''' gives lines at offsets 0, 30, 60 and 90. The far edge gets a line only when the size is a
    ''' multiple of the spacing. gridSpacing must be greater than zero.
    ''' </summary>
    Public Shared Sub DrawGrid(ByVal grf As Graphics, ByVal gridPen As Pen, _
               ByVal gridLocation As Point, ByVal gridSize As Size, _
               ByVal gridSpacing As Integer)
        Dim i As Integer
        For i = 0 To Math.Floor(gridSize.Width / gridSpacing)
            grf.DrawLine(gridPen, gridLocation.X + (i * gridSpacing), gridLocation.Y, _
                       gridLocation.X + (i * gridSpacing), (gridLocation.Y + gridSize.Height))
        Next
        For i = 0 To Math.Floor(gridSize.Height / gridSpacing)
            grf.DrawLine(gridPen, gridLocation.X, gridLocation.Y + (i * gridSpacing), _
                 gridLocation.X + gridSize.Width, gridLocation.Y + (i * gridSpacing))
        Next
    End Sub


End Class
