' Wraps a GDI+ Graphics so that each drawing call paints on it and, while svgMode is on, also
' records an equivalent element in an SVG object whose markup svgText returns. Prepare must run
' before any drawing or svgText, because it supplies the Graphics and creates the SVG recorder.
' Rotation and translation always go to the Graphics, but for SVG they are only stored as one
' angle and one offset and applied around text elements; other shapes are recorded in
' untransformed coordinates. Measuring and Clear use the Graphics alone.
Imports System.Drawing.Imaging
Imports System.Drawing.Bitmap
Imports System.Drawing.Drawing2D


Public Class CustomGraphics
    ''' <summary>
    ''' Off by default, so drawing reaches only the Graphics until a caller enables recording.
    ''' </summary>
    Private _svgMode As Boolean = False
    Private _g As Graphics
    Private _svg As SVG
    ''' <summary>
    ''' These four fields hold the last rotation and translation seen in svgMode, for use around SVG
    ''' text only.
    ''' </summary>
    Private _transform As Boolean = False
    Private _angle, _dx, _dy As Single



    ''' <summary>
    ''' Creating a new SVG here drops anything recorded since the previous Prepare, and the
    ''' transform state is cleared to match.
    ''' </summary>
    Public Sub Prepare(ByVal g As Graphics, ByVal width As Integer, ByVal height As Integer)
        _g = g
        _svg = New SVG(width, height)
        _transform = False
        _angle = 0
        _dx = 0
        _dy = 0
    End Sub


    Public Property Graphics() As Graphics
        Get
            Return _g
        End Get
        Set(ByVal value As Graphics)
            _g = value
        End Set
    End Property
    Public Property svgMode() As Boolean
        Get
            Return _svgMode
        End Get
        Set(ByVal value As Boolean)
            _svgMode = value
        End Set
    End Property
    ''' <summary>
    ''' Returns markup only for calls made while svgMode was on since the last Prepare; scaleToFit
    ''' is passed straight to the recorder.
    ''' </summary>
    Public ReadOnly Property svgText(ByVal scaleToFit As Boolean) As String
        Get
            Return _svg.GetXml(scaleToFit)
        End Get
    End Property

    Public Sub FillRectangle(ByVal brush As Brush, ByVal r As RectangleF)
        ' CInt rounds half to even, so a rectangle from 10.5 to 50.5 becomes 10 to 50 for both the
        ' SVG and the Graphics.
        FillRectangle(brush, Rectangle.FromLTRB(CInt(r.Left), CInt(r.Top), CInt(r.Right), CInt(r.Bottom)))
    End Sub
    Public Sub FillRectangle(ByVal brush As Brush, ByVal r As Rectangle)
        If _svgMode Then _svg.FillRectangle(Nothing, brush, r)
        _g.FillRectangle(brush, r)
    End Sub
    Public Sub DrawString(ByVal text As String, ByVal font As Font, ByVal brush As SolidBrush, ByVal x As Integer, ByVal y As Integer)
        ' A default StringFormat is made for the call and disposed as soon as the text is drawn.
        Using sf As New StringFormat()
            DrawString(text, font, brush, x, y, sf)
        End Using
    End Sub
    Public Sub DrawString(ByVal text As String, ByVal font As Font, ByVal brush As SolidBrush, ByVal rf As RectangleF, ByVal sf As StringFormat)
        If _svgMode Then
            ' The stored transform wraps only this one text element and is reset straight after,
            ' so the next SVG element is not rotated or moved.
            If _transform Then
                _svg.TransformApply(_angle, _dx, _dy)
                _svg.DrawText(text, font, brush.Color, rf, sf)
                _svg.TransformReset()
            Else
                _svg.DrawText(text, font, brush.Color, rf, sf)
            End If
        End If
        _g.DrawString(text, font, brush, rf, sf)
    End Sub
    Public Sub DrawString(ByVal text As String, ByVal font As Font, ByVal brush As SolidBrush, ByVal x As Integer, ByVal y As Integer, ByVal sf As StringFormat)
        If _svgMode Then
            If _transform Then
                _svg.TransformApply(_angle, _dx, _dy)
                _svg.DrawText(text, font, brush.Color, x, y, sf)
                _svg.TransformReset()
            Else
                _svg.DrawText(text, font, brush.Color, x, y, sf)
            End If
        End If
        _g.DrawString(text, font, brush, CSng(x), CSng(y), sf)
    End Sub
    Public Sub DrawLine(ByVal pen As Pen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        ' The SVG line gets rounded integer ends while the Graphics keeps the exact Single values,
        ' so 10.6 becomes 11 only in the SVG.
        If _svgMode Then _svg.DrawLine(pen, CInt(x1), CInt(y1), CInt(x2), CInt(y2))
        _g.DrawLine(pen, x1, y1, x2, y2)
    End Sub
    Public Sub DrawLine(ByVal pen As Pen, ByVal p1 As PointF, ByVal p2 As PointF)
        If _svgMode Then _svg.DrawLine(pen, CInt(p1.X), CInt(p1.Y), CInt(p2.X), CInt(p2.Y))
        _g.DrawLine(pen, p1, p2)
    End Sub
    Public Sub DrawRectangle(ByVal pen As Pen, ByVal r As Rectangle)
        If _svgMode Then _svg.DrawRectangle(pen, r)
        _g.DrawRectangle(pen, r)
    End Sub
    Public Sub FillBlurredPath(ByVal brush As PathGradientBrush, ByVal path As GraphicsPath)
        If _svgMode Then
            ' SVG has no copy of the path shape here; it receives a blurred rectangle covering the
            ' path's bounding box.
            Dim r As RectangleF = path.GetBounds()
            _svg.DrawRectangleBlurred(brush, Rectangle.FromLTRB(CInt(r.Left), CInt(r.Top), CInt(r.Right), CInt(r.Bottom)))
        End If
        _g.FillPath(brush, path)
    End Sub
    Public Sub DrawPath(ByVal pen As Pen, ByVal path As GraphicsPath)
        If _svgMode Then _svg.DrawPath(pen, path)
        _g.DrawPath(pen, path)
    End Sub
    Public Sub FillPath(ByVal brush As Brush, ByVal path As GraphicsPath)
        If _svgMode Then _svg.FillPath(brush, path)
        _g.FillPath(brush, path)
    End Sub
    Public Sub FillPie(ByVal brush As Brush, ByVal rect As Rectangle, ByVal startAngle As Single, ByVal sweepAngle As Single)
        If _svgMode Then _svg.FillPie(brush, rect, startAngle, sweepAngle)
        _g.FillPie(brush, rect, startAngle, sweepAngle)
    End Sub
    Public Sub FillPolygon(ByVal brush As Brush, ByVal points() As PointF)
        If _svgMode Then _svg.FillPolygon(brush, points)
        _g.FillPolygon(brush, points)
    End Sub
    Public Sub DrawPie(ByVal pen As Pen, ByVal rect As Rectangle, ByVal startAngle As Single, ByVal sweepAngle As Single)
        If _svgMode Then _svg.DrawPie(pen, rect, startAngle, sweepAngle)
        _g.DrawPie(pen, rect, startAngle, sweepAngle)
    End Sub
    Public Sub DrawPolygon(ByVal pen As Pen, ByVal points() As PointF)
        If _svgMode Then _svg.DrawPolygon(pen, points)
        _g.DrawPolygon(pen, points)
    End Sub
    ''' <summary>
    ''' The angle is stored only in svgMode; a rotation made before svgMode is turned on never
    ''' reaches the SVG text.
    ''' </summary>
    Public Sub RotateTransform(ByVal angle As Single)
        If _svgMode Then
            _angle = angle
            _transform = True
        End If
        _g.RotateTransform(angle)
    End Sub
    Public Sub TranslateTransform(ByVal dx As Single, ByVal dy As Single, ByVal order As MatrixOrder)
        If _svgMode Then
            ' Each call replaces the stored offset instead of adding to it, and order affects only
            ' the Graphics.
            _dx = dx
            _dy = dy
            _transform = True
        End If
        _g.TranslateTransform(dx, dy, order)
    End Sub
    Public Sub TranslateTransform(ByVal dx As Single, ByVal dy As Single)
        If _svgMode Then
            _dx = dx
            _dy = dy
            _transform = True
        End If
        _g.TranslateTransform(dx, dy)
    End Sub
    ''' <summary>
    ''' The flag, the stored angle and the stored offset are all cleared. A later RotateTransform on
    ''' its own is recorded without any offset stored before this reset.
    ''' </summary>
    Public Sub ResetTransform()
        ' This runs whether or not svgMode is on.
        _transform = False
        _angle = 0
        _dx = 0
        _dy = 0
        _g.ResetTransform()
    End Sub
    ''' <summary>
    ''' Returns the same object as Graphics; anything drawn straight through it is painted but never
    ''' recorded in the SVG.
    ''' </summary>
    Public ReadOnly Property g() As Graphics
        Get
            Return _g
        End Get
    End Property
    Public Sub DrawCurve(ByVal pen As Pen, ByVal points() As Point)
        If _svgMode Then _svg.DrawCurve(pen, points)
        _g.DrawCurve(pen, points)
    End Sub
    ''' <summary>
    ''' Measuring needs only the Graphics, so svgMode has no effect here.
    ''' </summary>
    Public Function MeasureString(ByVal text As String, ByVal font As Font) As SizeF
        Return _g.MeasureString(text, font)
    End Function
    Public Function MeasureString(ByVal text As String, ByVal font As Font, ByVal sizef As SizeF, ByVal sf As StringFormat) As SizeF
        Return _g.MeasureString(text, font, sizef, sf)
    End Function

    ''' <summary>
    ''' A brush that is neither a PathGradientBrush nor a SolidBrush is painted but produces no SVG
    ''' element.
    ''' </summary>
    Public Sub FillBubble(ByVal bs As Brush, ByVal r As Rectangle)
        ' A plain brush is recorded as a plain ellipse.
        If _svgMode AndAlso TypeOf bs Is PathGradientBrush Then _svg.FillBubble(CType(bs, PathGradientBrush), r)
        If _svgMode AndAlso TypeOf bs Is SolidBrush Then _svg.FillEllipse(CType(bs, SolidBrush).Color, r)
        _g.FillEllipse(bs, r)
    End Sub
    Public Sub FillEllipse(ByVal bs As SolidBrush, ByVal r As Rectangle)
        If _svgMode Then _svg.FillEllipse(bs.Color, r)
        _g.FillEllipse(bs, r)
    End Sub
    Public Sub FillEllipse(ByVal bs As SolidBrush, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        ' Width and height are turned into right and bottom, so left 5 and width 20 give right 25.
        FillEllipse(bs, Rectangle.FromLTRB(left, top, left + width, top + height))
    End Sub
    Public Sub FillEllipse(ByVal bs As PathGradientBrush, ByVal r As RectangleF)
        ' The SVG ellipse is flat, filled with only the brush's center color, while the Graphics
        ' paints the full gradient.
        If _svgMode Then _svg.FillEllipse(bs.CenterColor, Rectangle.FromLTRB(CInt(r.Left), CInt(r.Top), CInt(r.Right), CInt(r.Bottom)))
        _g.FillEllipse(bs, r)
    End Sub
    Public Sub DrawEllipse(ByVal pen As Pen, ByVal r As Rectangle)
        If _svgMode Then _svg.DrawEllipse(pen, r)
        _g.DrawEllipse(pen, r)
    End Sub


    Public Sub FillRoundedRectangle(ByVal borderColor As Color, ByVal backColor As Color, ByVal p As GraphicsPath)
        ' The SVG receives a rounded rectangle from the path's bounds, while the Graphics fills
        ' and outlines the path itself.
        If _svgMode Then _svg.DrawRectangleRounded(borderColor, backColor, p.GetBounds())
        ' The brush and pen are created from the two colors and disposed here, so the caller owns
        ' no drawing objects.
        Using backBrush As New SolidBrush(backColor), borderPen As New Pen(borderColor)
            _g.FillPath(backBrush, p)
            _g.DrawPath(borderPen, p)
        End Using
    End Sub
    Public Sub FillHorizontalRoundedRectangle(ByVal pen As Pen, ByVal brush As LinearGradientBrush, ByVal p As GraphicsPath)
        ' Unlike the colour-based version, the pen and brush belong to the caller and are not
        ' disposed here.
        If _svgMode Then _svg.DrawRectangleRounded(pen, brush, p.GetBounds())

        _g.FillPath(brush, p)
        _g.DrawPath(pen, p)
    End Sub
    Public Sub Clear(ByVal color As Color)
        ' Only the bitmap is cleared; nothing is recorded in or removed from the SVG.
        _g.Clear(color)
    End Sub


End Class
