Imports System.Drawing.Drawing2D

Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

#Region "X/Y/Z charts: projection, box, walls and axes"

    ' The X/Y/Z drawers hand over points already scaled to the plot: x and z from 0 to r.Width, y
    ' from 0 to r.Height. The box they fill is turned about its centre by the Y angle (round the
    ' vertical), then the X angle (tilt towards the viewer) and the Z angle (in the picture), and
    ' projected straight on the picture. m_DrawGridXYZ_Start fits the turned box into r.

    Private m_XYZ_scale As Single = 1

    Private Sub m_XYZ_UpdateAngles()
        If m_XYZ_YAngle <> m_XYZ_YAngle_LastValue Then
            m_XYZ_cosYAngle = CSng(Math.Cos(m_XYZ_YAngle)) : m_XYZ_sinYAngle = CSng(Math.Sin(m_XYZ_YAngle))
            m_XYZ_YAngle_LastValue = m_XYZ_YAngle
        End If
        If m_XYZ_XAngle <> m_XYZ_XAngle_LastValue Then
            m_XYZ_cosXAngle = CSng(Math.Cos(m_XYZ_XAngle)) : m_XYZ_sinXAngle = CSng(Math.Sin(m_XYZ_XAngle))
            m_XYZ_XAngle_LastValue = m_XYZ_XAngle
        End If
        If m_XYZ_ZAngle <> m_XYZ_ZAngle_LastValue Then
            m_XYZ_cosZAngle = CSng(Math.Cos(m_XYZ_ZAngle)) : m_XYZ_sinZAngle = CSng(Math.Sin(m_XYZ_ZAngle))
            m_XYZ_ZAngle_LastValue = m_XYZ_ZAngle
        End If
    End Sub

    ''' <summary>
    ''' The point turned about the centre of the box: x to the right and y up in the picture, z the
    ''' depth (larger is further away). Faces whose normal (the drawers' cross product) has a
    ''' negative z face the viewer.
    ''' </summary>
    Friend Function m_transformVector(ByVal z As Single, ByVal y As Single, ByVal x As Single) As vector
        m_XYZ_UpdateAngles()
        Dim w As Single = m_rectChart.Width, h As Single = m_rectChart.Height
        Dim cx As Single = x - w / 2, cy As Single = y - h / 2, cz As Single = z - w / 2
        ' Round the vertical axis.
        Dim x1 As Single = cx * m_XYZ_cosYAngle - cz * m_XYZ_sinYAngle
        Dim z1 As Single = cx * m_XYZ_sinYAngle + cz * m_XYZ_cosYAngle
        ' Tilted: the far side rises, so the box is seen from above.
        Dim y2 As Single = cy * m_XYZ_cosXAngle + z1 * m_XYZ_sinXAngle
        Dim z2 As Single = -cy * m_XYZ_sinXAngle + z1 * m_XYZ_cosXAngle
        ' Turned in the picture.
        Return New vector(x1 * m_XYZ_cosZAngle - y2 * m_XYZ_sinZAngle, x1 * m_XYZ_sinZAngle + y2 * m_XYZ_cosZAngle, z2)
    End Function

    ''' <summary>Where the point (x, y, z) of the box lands in the picture.</summary>
    Friend Function m_transformToXY(ByVal r As Rectangle, ByVal z As Single, ByVal y As Single, ByVal x As Single) As PointF
        Dim v As vector = m_transformVector(z, y, x)
        If Not m_XYZ_applyScale Then Return New PointF(v.x, -v.y)
        Return New PointF(r.Left + r.Width / 2.0! + (v.x - (m_XYZ_minX + m_XYZ_maxX) / 2) * m_XYZ_scale, _
                          r.Top + r.Height / 2.0! + (-v.y - (m_XYZ_minY + m_XYZ_maxY) / 2) * m_XYZ_scale)
    End Function

    ''' <summary>The value on one axis at step i of n, as its label reads.</summary>
    Private Function m_XYZ_Label(ByVal axis As Integer, ByVal i As Integer, ByVal n As Integer) As String
        Select Case axis
            Case 0 : Return (m_dblSeriesMinX + i * m_dblSeriesRangeX / n).ToString(m_XAxisNumericFormat)
            Case 1 : Return (m_dblSeriesMinY + i * m_dblSeriesRangeY / n).ToString(m_YAxisNumericFormat)
            Case Else : Return (m_dblSeriesMinZ + i * m_dblSeriesRangeZ / n).ToString(m_ZAxisNumericFormat)
        End Select
    End Function

    Private Function m_XYZ_Dividers(ByVal axis As Integer) As Integer
        Dim n As Long = If(axis = 0, m_lngNumDividersX, If(axis = 1, m_lngNumDividersY, m_lngNumDividersZ))
        Return CInt(If(n > 0, n, 5))
    End Function

    ''' <summary>
    ''' A corner of the box by the sides it lies on (0 or 1 per axis), in the drawers' coordinates:
    ''' x side 0 is the smallest X, drawn at r.Width unless the X axis is reversed.
    ''' </summary>
    Private Function m_XYZ_Corner(ByVal r As Rectangle, ByVal sx As Single, ByVal sy As Single, ByVal sz As Single) As PointF
        Dim x As Single = sx * r.Width
        If Not m_XAxisReverse Then x = r.Width - x
        Return m_transformToXY(r, sz * r.Width, sy * r.Height, x)
    End Function

    Private Function m_XYZ_Depth(ByVal r As Rectangle, ByVal sx As Single, ByVal sy As Single, ByVal sz As Single) As Single
        Dim x As Single = sx * r.Width
        If Not m_XAxisReverse Then x = r.Width - x
        Return m_transformVector(sz * r.Width, sy * r.Height, x).z
    End Function

    ''' <summary>
    ''' Fits the turned box into r, leaving room for the axis values and titles; when blnDraw, also
    ''' draws the three walls behind the data with their dividers, and the axes with values and
    ''' titles.
    ''' </summary>
    Private Sub m_DrawGridXYZ_Start(ByVal r As Rectangle, ByVal blnBack As Boolean, ByVal blnDraw As Boolean)
        m_rectChart = r
        m_XYZ_applyScale = False
        m_XYZ_minX = Single.MaxValue : m_XYZ_minY = Single.MaxValue
        m_XYZ_maxX = Single.MinValue : m_XYZ_maxY = Single.MinValue
        For c As Integer = 0 To 7
            Dim p As PointF = m_XYZ_Corner(r, c And 1, (c >> 1) And 1, (c >> 2) And 1)
            m_XYZ_minX = Math.Min(m_XYZ_minX, p.X) : m_XYZ_maxX = Math.Max(m_XYZ_maxX, p.X)
            m_XYZ_minY = Math.Min(m_XYZ_minY, p.Y) : m_XYZ_maxY = Math.Max(m_XYZ_maxY, p.Y)
        Next
        Dim sngMargin As Single = 0
        For axis As Integer = 0 To 2
            sngMargin = Math.Max(sngMargin, _g.MeasureString(m_XYZ_Label(axis, m_XYZ_Dividers(axis), m_XYZ_Dividers(axis)), m_XAxisValuesFont).Width)
        Next
        ' The values and titles take at most a quarter of the plot on each side.
        sngMargin = Math.Min(sngMargin + _g.MeasureString("A", m_XAxisTitleFont).Height + 15, Math.Min(r.Width, r.Height) / 4.0!)
        m_XYZ_scale = Math.Max(Math.Min((r.Width - 2 * sngMargin) / Math.Max(m_XYZ_maxX - m_XYZ_minX, 1), (r.Height - 2 * sngMargin) / Math.Max(m_XYZ_maxY - m_XYZ_minY, 1)), 0.05!)
        m_XYZ_applyScale = True
        If Not blnDraw Then Exit Sub

        ' The walls behind the data: of each pair of opposite sides, the one further away.
        Dim bx As Integer = If(m_XYZ_Depth(r, 0, 0.5!, 0.5!) > m_XYZ_Depth(r, 1, 0.5!, 0.5!), 0, 1)
        Dim by As Integer = If(m_XYZ_Depth(r, 0.5!, 0, 0.5!) > m_XYZ_Depth(r, 0.5!, 1, 0.5!), 0, 1)
        Dim bz As Integer = If(m_XYZ_Depth(r, 0.5!, 0.5!, 0) > m_XYZ_Depth(r, 0.5!, 0.5!, 1), 0, 1)
        If Not m_blnCompositeMode Then
            m_XYZ_Wall(r, 0, bx, m_blnShowDividersY, m_blnShowDividersZ)
            m_XYZ_Wall(r, 1, by, m_blnShowDividersX, m_blnShowDividersZ)
            m_XYZ_Wall(r, 2, bz, m_blnShowDividersX, m_blnShowDividersY)
        End If

        ' The axes run along the floor edges in front (X and Z) and up the edge between the back
        ' walls' front corners (Y).
        If m_blnXAxis Then m_XYZ_Axis(r, 0, New Single() {0, by, 1 - bz}, m_XAxisColor, m_XAxisValuesFont, m_XAxisTitle, m_XAxisTitleFont)
        If m_blnYAxis Then m_XYZ_Axis(r, 1, New Single() {1 - bx, 0, bz}, m_YAxisColor, m_YAxisValuesFont, m_YAxisTitle, m_YAxisTitleFont)
        If m_blnZAxis Then m_XYZ_Axis(r, 2, New Single() {1 - bx, by, 0}, m_ZAxisColor, m_ZAxisValuesFont, m_ZAxisTitle, m_ZAxisTitleFont)

        ' Zoomed, the data reach past the narrowed scales: they are cut at the outline of the
        ' box, which the three back walls cover, until m_DrawGridXYZ_Box.
        If m_ZoomEnabled Then
            Dim outline As New GraphicsPath(FillMode.Winding)
            Dim sides() As Integer = {bx, by, bz}
            For axis As Integer = 0 To 2
                outline.AddPolygon({m_XYZ_WallPoint(r, axis, sides(axis), 0, 0), m_XYZ_WallPoint(r, axis, sides(axis), 1, 0), m_XYZ_WallPoint(r, axis, sides(axis), 1, 1), m_XYZ_WallPoint(r, axis, sides(axis), 0, 1)})
            Next
            _g.g.SetClip(outline)
        End If
    End Sub

    ''' <summary>
    ''' The point of the side s of the box across the given axis that lies u along the first of the
    ''' other two axes and v along the second.
    ''' </summary>
    Private Function m_XYZ_WallPoint(ByVal r As Rectangle, ByVal axis As Integer, ByVal s As Integer, ByVal u As Single, ByVal v As Single) As PointF
        Dim c(2) As Single
        c(axis) = s : c(If(axis = 0, 1, 0)) = u : c(If(axis = 2, 1, 2)) = v
        Return m_XYZ_Corner(r, c(0), c(1), c(2))
    End Function

    ''' <summary>The side s of the box across the given axis, filled and divided along the other two.</summary>
    Private Sub m_XYZ_Wall(ByVal r As Rectangle, ByVal axis As Integer, ByVal s As Integer, ByVal blnDividersU As Boolean, ByVal blnDividersV As Boolean)
        Dim pt = Function(u As Single, v As Single) m_XYZ_WallPoint(r, axis, s, u, v)
        Dim au As Integer = If(axis = 0, 1, 0), av As Integer = If(axis = 2, 1, 2)
        m_FillWall(pt(0, 1), pt(1, 1), pt(1, 0), pt(0, 0), m_XYZ_Dividers(au))
        Dim pen As New Pen(m_YAxisColor)
        _g.DrawPolygon(pen, {pt(0, 1), pt(1, 1), pt(1, 0), pt(0, 0)})
        Dim penDivider As Pen = CType(m_GridLineStyle.Clone(), Pen)
        penDivider.DashStyle = DashStyle.Dot
        If blnDividersU Then
            For i As Integer = 1 To m_XYZ_Dividers(au) - 1
                Dim u As Single = CSng(i / m_XYZ_Dividers(au))
                _g.DrawLine(penDivider, pt(u, 0), pt(u, 1))
            Next
        End If
        If blnDividersV Then
            For i As Integer = 1 To m_XYZ_Dividers(av) - 1
                Dim v As Single = CSng(i / m_XYZ_Dividers(av))
                _g.DrawLine(penDivider, pt(0, v), pt(1, v))
            Next
        End If
    End Sub

    ''' <summary>
    ''' One axis along the box edge through the corner 'at' (its own coordinate is ignored): the
    ''' line, a tick and value at each divider, and the title beyond the values, all set outwards
    ''' from the centre of the box.
    ''' </summary>
    Private Sub m_XYZ_Axis(ByVal r As Rectangle, ByVal axis As Integer, ByVal at() As Single, ByVal color As Color, ByVal font As Font, ByVal title As String, ByVal titleFont As Font)
        Dim n As Integer = m_XYZ_Dividers(axis)
        Dim pt = Function(t As Single) As PointF
                     Dim c() As Single = CType(at.Clone(), Single())
                     c(axis) = t
                     Return m_XYZ_Corner(r, c(0), c(1), c(2))
                 End Function
        Dim centre As PointF = m_XYZ_Corner(r, 0.5!, 0.5!, 0.5!)
        Dim middle As PointF = pt(0.5!)
        Dim dx As Single = middle.X - centre.X, dy As Single = middle.Y - centre.Y
        Dim d As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
        If d < 1 Then dx = 0 : dy = 1 : d = 1
        dx /= d : dy /= d
        Dim pen As New Pen(color)
        Dim brush As New SolidBrush(color)
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center : sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap
        _g.DrawLine(pen, pt(0), pt(1))
        ' Values that would overlap along the axis are thinned out: only every intStep-th is written.
        Dim ax As Single = pt(1).X - pt(0).X, ay As Single = pt(1).Y - pt(0).Y
        Dim sngLength As Single = CSng(Math.Sqrt(ax * ax + ay * ay))
        Dim szLast As SizeF = _g.MeasureString(m_XYZ_Label(axis, n, n), font)
        Dim sngAlong As Single = (Math.Abs(ax) * szLast.Width + Math.Abs(ay) * szLast.Height) / Math.Max(sngLength, 1)
        Dim intStep As Integer = Math.Max(1, CInt(Math.Ceiling((sngAlong + 4) / Math.Max(sngLength / n, 1))))
        Dim sngWidest As Single = 0
        For i As Integer = 0 To n
            Dim p As PointF = pt(CSng(i / n))
            _g.DrawLine(pen, p.X, p.Y, p.X + dx * 5, p.Y + dy * 5)
            If i Mod intStep <> 0 Then Continue For
            Dim text As String = m_XYZ_Label(axis, i, n)
            Dim sz As SizeF = _g.MeasureString(text, font)
            sngWidest = Math.Max(sngWidest, Math.Abs(dx) * sz.Width + Math.Abs(dy) * sz.Height)
            ' The label's centre is set off by half its extent along the outward direction.
            Dim off As Single = 8 + (Math.Abs(dx) * sz.Width + Math.Abs(dy) * sz.Height) / 2
            _g.DrawString(text, font, brush, New RectangleF(p.X + dx * off - sz.Width / 2 - 2, p.Y + dy * off - sz.Height / 2, sz.Width + 4, sz.Height), sf)
        Next
        If title <> "" Then
            Dim sz As SizeF = _g.MeasureString(title, titleFont)
            Dim off As Single = 12 + sngWidest + (Math.Abs(dx) * sz.Width + Math.Abs(dy) * sz.Height) / 2
            _g.DrawString(title, titleFont, brush, New RectangleF(middle.X + dx * off - sz.Width / 2 - 2, middle.Y + dy * off - sz.Height / 2, sz.Width + 4, sz.Height), sf)
        End If
    End Sub

    ''' <summary>
    ''' Ends the cut of zoomed data and closes the box over the data: with boxed walls, its edges.
    ''' </summary>
    Private Sub m_DrawGridXYZ_Box(ByVal r As Rectangle, ByVal blnDraw As Boolean)
        If Not blnDraw Then Exit Sub
        If m_ZoomEnabled Then _g.g.ResetClip()
        If m_WallsStyle <> STYLEWALLS.STYLEWALLS_BOXED Or m_blnCompositeMode Then Exit Sub
        Dim pen As New Pen(m_YAxisColor)
        For c As Integer = 0 To 7
            For axis As Integer = 0 To 2
                If (c >> axis And 1) = 0 Then
                    Dim c2 As Integer = c Or (1 << axis)
                    _g.DrawLine(pen, m_XYZ_Corner(r, c And 1, (c >> 1) And 1, (c >> 2) And 1), m_XYZ_Corner(r, c2 And 1, (c2 >> 1) And 1, (c2 >> 2) And 1))
                End If
            Next
        Next
    End Sub

#End Region

#Region "Zoom"

    ''' <summary>
    ''' Narrows the fixed scales to the zoomed window: each axis the zoom mode names keeps
    ''' 1 / ZoomFactor of its range about its centre, moved against the offsets (points of the
    ''' plot, as the mouse drags them). m_RefreshGraph puts the full scales back after drawing.
    ''' </summary>
    Private Sub m_ZoomApply()
        Dim f As Single = Math.Max(m_ZoomFactor, 0.001!)
        Dim w As Single = Math.Max(m_rectChart.Width, 1), h As Single = Math.Max(m_rectChart.Height, 1)
        If m_ZoomMode = ZOOM_MODE.BOTH_AXIS Or m_ZoomMode = ZOOM_MODE.XAXIS_ONLY Then
            m_ZoomNarrow(m_XAxisScaleMinimumNumeric, m_XAxisScaleMaximumNumeric, f, m_ZoomOffsetX / w)
            Dim lngMin As Long = m_XAxisScaleMinimumDateTime.Ticks, lngRange As Long = m_XAxisScaleMaximumDateTime.Ticks - lngMin
            If lngRange > 0 Then
                Dim lngNew As Long = CLng(lngRange / f)
                lngMin = Math.Max(CLng(lngMin + (lngRange - lngNew) / 2 - m_ZoomOffsetX / w * lngNew), 0)
                m_XAxisScaleMinimumDateTime = New DateTime(lngMin)
                m_XAxisScaleMaximumDateTime = New DateTime(Math.Min(lngMin + lngNew, DateTime.MaxValue.Ticks))
            End If
        End If
        If m_ZoomMode = ZOOM_MODE.BOTH_AXIS Or m_ZoomMode = ZOOM_MODE.YAXIS_ONLY Then
            m_ZoomNarrow(m_YAxisScaleMinimum, m_YAxisScaleMaximum, f, m_ZoomOffsetY / h)
        End If
        If m_ZoomMode = ZOOM_MODE.BOTH_AXIS Or m_ZoomMode = ZOOM_MODE.ZAXIS_ONLY Then
            m_ZoomNarrow(m_ZAxisScaleMinimumNumeric, m_ZAxisScaleMaximumNumeric, f, m_ZoomOffsetZ / w)
        End If
        m_DoCalc()
    End Sub

    Private Shared Sub m_ZoomNarrow(ByRef sngMin As Single, ByRef sngMax As Single, ByVal f As Single, ByVal sngShift As Single)
        Dim sngRange As Single = (sngMax - sngMin) / f
        sngMin = (sngMin + sngMax) / 2 - sngRange / 2 - sngShift * sngRange
        sngMax = sngMin + sngRange
    End Sub

#End Region

End Class
