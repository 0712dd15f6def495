Imports System.Drawing.Drawing2D

''' <summary>
''' Draws a 3D bar on construction: the front face rect with a c1 to c2 gradient, and the top and
''' side faces going offX right and offY up into the depth.
''' </summary>
Public Class Rectangle3dRenderer
    Public Sub New(ByVal g As CustomGraphics, ByVal rect As RectangleF, ByVal offX As Single, ByVal offY As Single, ByVal plot As Rectangle, ByVal c1 As Color, ByVal c2 As Color)
        If rect.Width <= 0 Or rect.Height <= 0 Then Exit Sub
        Dim pen As New Pen(ControlPaint.Dark(c1, 0.2!))
        Dim top() As PointF = {New PointF(rect.Left, rect.Top), New PointF(rect.Left + offX, rect.Top - offY), New PointF(rect.Right + offX, rect.Top - offY), New PointF(rect.Right, rect.Top)}
        Dim side() As PointF = {New PointF(rect.Right, rect.Top), New PointF(rect.Right + offX, rect.Top - offY), New PointF(rect.Right + offX, rect.Bottom - offY), New PointF(rect.Right, rect.Bottom)}
        g.FillPolygon(New SolidBrush(ControlPaint.Dark(c1, 0.1!)), side)
        g.DrawPolygon(pen, side)
        g.FillPolygon(New SolidBrush(c2), top)
        g.DrawPolygon(pen, top)
        g.FillRectangle(New LinearGradientBrush(rect, c1, c2, LinearGradientMode.Horizontal), rect)
        g.DrawRectangle(pen, Rectangle.Round(rect))
    End Sub
End Class

''' <summary>
''' Draws one segment of a 3D line on construction: a band from the segment's top-left corner to
''' its bottom-right corner, stepX right and stepY up into the depth, filled with c1 and edged
''' with c2.
''' </summary>
Public Class Line3dRenderer
    Public Sub New(ByVal g As CustomGraphics, ByVal seg As RectangleF, ByVal stepX As Single, ByVal stepY As Single, ByVal plot As Rectangle, ByVal c1 As Color, ByVal c2 As Color)
        Dim band() As PointF = {New PointF(seg.Left, seg.Top), New PointF(seg.Left + stepX, seg.Top - stepY), New PointF(seg.Right + stepX, seg.Bottom - stepY), New PointF(seg.Right, seg.Bottom)}
        g.FillPolygon(New SolidBrush(c1), band)
        g.DrawPolygon(New Pen(c2), band)
    End Sub
End Class

''' <summary>
''' Draws a 3D cylinder on construction, centred in rect (the bar's slot and height), width wide
''' with ellipses height high for its ends.
''' </summary>
Public Class Cylinder3dRenderer
    Public Sub New(ByVal g As CustomGraphics, ByVal rect As RectangleF, ByVal width As Single, ByVal height As Single, ByVal c As Color)
        Dim w As Single = Math.Max(Math.Min(width, rect.Width), 1)
        Dim h As Single = Math.Max(height, 2)
        Dim x As Single = rect.Left + (rect.Width - w) / 2
        Dim body As New RectangleF(x, rect.Top, w, Math.Max(rect.Height, 1))
        Dim pen As New Pen(ControlPaint.Dark(c, 0.2!))
        Dim path As New GraphicsPath
        path.AddArc(x, body.Bottom - h / 2, w, h, 0, 180)
        path.AddLine(x, body.Bottom, x, body.Top)
        path.AddArc(x, body.Top - h / 2, w, h, 180, -180)
        path.CloseFigure()
        Dim brush As New LinearGradientBrush(New RectangleF(x - 1, body.Top, w + 2, body.Height), ControlPaint.Dark(c, 0.2!), ControlPaint.Light(c, 0.5!), LinearGradientMode.Horizontal)
        brush.SetSigmaBellShape(0.4!)
        g.FillPath(brush, path)
        g.DrawPath(pen, path)
        Dim topEllipse As New GraphicsPath
        topEllipse.AddEllipse(x, body.Top - h / 2, w, h)
        g.FillPath(New SolidBrush(ControlPaint.Light(c, 0.3!)), topEllipse)
        g.DrawPath(pen, topEllipse)
    End Sub
End Class
