Imports System.Drawing.Drawing2D

Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

#Region "Horizontal charts: layout and dispatch"

    ''' <summary>
    ''' Draws the horizontal bar and tornado charts: takes the axis titles, the item labels on the
    ''' left and the values under the plot off r, then the chart (which draws its own grid and
    ''' labels), the additional calculation and the value captions.
    ''' </summary>
    Private Sub m_RefreshGraphHorizontal(ByVal r As Rectangle)
        m_vcc = New ValueCaptionRenderer(_g, True, m_dblShowValuesMin, m_dblShowValuesMax)
        If m_blnCompositeMode Then
            r = m_rectChart
        Else
            r = m_LayoutAxesHorizontal(r)
        End If
        m_rectChart = r

        If m_lngStyle = STYLE2D3D.STYLE2D_TORNADO Then
            m_DrawTornadoGraph(r)
        Else
            m_DrawHorizontalBarGraph(r)
            If m_CalculationStyle <> CALCULATION.CALCULATION_NONE Then m_DrawCalculationHorizontal(r)
        End If

        If m_blnShowValues Then m_vcc.Render(True, r, m_ItemsSelected, Me)
        m_vcc.HighlightSelection(Me)
        _g.g.ResetClip()
    End Sub

    ''' <summary>
    ''' Called by the horizontal drawers between their grid and axis values and their bars: the grid
    ''' background image over the walls and, zoomed, the cut of the bars and their values at the
    ''' plot, which m_RefreshGraphHorizontal ends.
    ''' </summary>
    Private Sub m_DrawHorizontalPlot(ByVal r As Rectangle)
        m_DrawGridBackgroundImage(r)
        If m_ZoomEnabled Then _g.g.SetClip(r)
    End Sub

    Private Function m_LayoutAxesHorizontal(ByVal r As Rectangle) As Rectangle
        Dim szText As SizeF
        ' The items run down the left side, with their title turned beside them.
        If m_XAxisTitle <> "" Then
            szText = _g.MeasureString(m_XAxisTitle, m_XAxisTitleFont)
            _g.TranslateTransform(r.Left, r.Top + r.Height / 2.0! + szText.Width / 2)
            _g.RotateTransform(-90)
            _g.DrawString(m_XAxisTitle, m_XAxisTitleFont, New SolidBrush(m_XAxisColor), 0, 0)
            _g.ResetTransform()
            r = Rectangle.FromLTRB(CInt(r.Left + szText.Height + 10), r.Top, r.Right, r.Bottom)
        End If
        ' The values run along the bottom, with their title under them.
        If m_YAxisTitle <> "" Then
            Dim sfTitle As New StringFormat
            sfTitle.Alignment = StringAlignment.Center
            szText = _g.MeasureString(m_YAxisTitle, m_YAxisTitleFont)
            _g.DrawString(m_YAxisTitle, m_YAxisTitleFont, New SolidBrush(m_YAxisColor), New RectangleF(r.Left, r.Bottom - szText.Height, r.Width, szText.Height), sfTitle)
            r = Rectangle.FromLTRB(r.Left, r.Top, r.Right, CInt(r.Bottom - szText.Height - 5))
        End If
        Dim sngValues As Single = m_YAxisTickLength + 10
        If m_lngNumDividersY > 0 Then
            Dim sz As SizeF = _g.MeasureString(CSng(m_dblSeriesMinY).ToString(m_YAxisNumericFormat) & "0", m_YAxisValuesFont)
            sngValues += If(m_blnYAxisLabelsRotated, sz.Width / 1.4142! + sz.Height, sz.Height)
        End If
        ' The drawers set the item labels left of the plot: upright, turned 45 degrees (at most
        ' XAxisHeight long) or turned 90 degrees (one line high).
        Dim sngLabels As Single = 10
        If m_blnXAxis Then
            For i As Integer = 0 To CInt(Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1))
                szText = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont)
                If m_blnXAxisLabelsRotated90 Then
                    sngLabels = Math.Max(sngLabels, szText.Width + 20)
                ElseIf m_blnXAxisLabelsRotated Then
                    sngLabels = Math.Max(sngLabels, Math.Min(m_intXAxisHeight, szText.Width + 10) / 1.4142! + 10)
                Else
                    sngLabels = Math.Max(sngLabels, szText.Height + 15)
                End If
            Next
        End If
        ' Room on the right for the captions beside the longest bars.
        Return Rectangle.FromLTRB(CInt(r.Left + sngLabels), r.Top + 10, r.Right - 30, CInt(r.Bottom - sngValues))
    End Function

    ''' <summary>The calculation as a spline through the centres of the horizontal bar rows.</summary>
    Private Sub m_DrawCalculationAverageSplineHorizontal(ByVal r As Rectangle)
        If m_lngNumX = 0 Or m_arrCalculation Is Nothing Then Exit Sub
        Dim sngGap As Single = CSng(r.Height / m_lngNumX)
        Dim sngBase As Single = CSng(r.Left + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width)
        Dim points As New List(Of PointF)
        For i As Integer = 0 To UBound(m_arrCalculation)
            If m_arrCalculation(i) = Double.MinValue Then Continue For
            points.Add(New PointF(CSng(sngBase + (m_arrCalculation(i) - m_dblSeriesMinY - m_dblSeriesMiddleY) / m_dblSeriesRangeY * r.Width), r.Top + sngGap * (i + 0.5!)))
        Next
        If points.Count > 1 Then m_DrawOpenLine(m_CalculationLineStyle, points.ToArray(), True)
    End Sub

#End Region

#Region "Radar"

    ''' <summary>
    ''' The radar: one spoke per item clockwise from the top, rings at the Y dividers with their
    ''' values up the first spoke, and each series as a closed line through its values (filled
    ''' lightly), with its points and captions.
    ''' </summary>
    Private Sub m_DrawRadarGraph(ByVal r As Rectangle)
        m_vcc = New ValueCaptionRenderer(_g, False, m_dblShowValuesMin, m_dblShowValuesMax)
        m_rectChart = r
        If m_arrSeries Is Nothing Or m_lngNumX = 0 Then Exit Sub
        Dim n As Integer = CInt(m_lngNumX)
        Dim sngLabel As Single = 0
        If m_blnXAxis Then
            For i As Integer = 0 To Math.Min(UBound(m_arrItemsLegend), n - 1)
                sngLabel = Math.Max(sngLabel, _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Width)
            Next
        End If
        Dim sngLine As Single = _g.MeasureString("A", m_XAxisValuesFont).Height
        Dim sngRadius As Single = Math.Max(Math.Min(r.Width / 2.0! - sngLabel - 10, r.Height / 2.0! - sngLine - 10), 10)
        Dim centre As New PointF(r.Left + r.Width / 2.0!, r.Top + r.Height / 2.0!)
        Dim spoke = Function(i As Integer, sngShare As Single) As PointF
                        Dim a As Double = -Math.PI / 2 + 2 * Math.PI * i / n
                        Return New PointF(CSng(centre.X + Math.Cos(a) * sngRadius * sngShare), CSng(centre.Y + Math.Sin(a) * sngRadius * sngShare))
                    End Function
        Dim ring = Function(sngShare As Single) As PointF()
                       Dim pts(n - 1) As PointF
                       For i As Integer = 0 To n - 1
                           pts(i) = spoke(i, sngShare)
                       Next
                       Return pts
                   End Function

        ' Rings from the outside in, in alternate wall colours.
        Dim intRings As Integer = CInt(Math.Max(m_lngNumDividersY, 1))
        If m_WallsBackStyle <> STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT And n > 2 Then
            For k As Integer = intRings To 1 Step -1
                Dim c As Color = If(k Mod 2 = 0 Or m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID, m_WallsBackColorPrincipal, m_WallsBackColorSecondary)
                _g.FillPolygon(New SolidBrush(c), ring(CSng(k / intRings)))
            Next
        End If
        Dim penDivider As Pen = CType(m_GridLineStyle.Clone(), Pen)
        penDivider.DashStyle = DashStyle.Dot
        For k As Integer = 1 To intRings
            If n > 2 And (m_blnShowDividersY Or k = intRings) Then _g.DrawPolygon(If(k = intRings, m_GridLineStyle, penDivider), ring(CSng(k / intRings)))
        Next
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center : sf.LineAlignment = StringAlignment.Center
        For i As Integer = 0 To n - 1
            If m_blnShowDividersX Then _g.DrawLine(m_GridLineStyle, centre, spoke(i, 1))
            If m_blnXAxis And i <= UBound(m_arrItemsLegend) Then
                Dim p As PointF = spoke(i, 1)
                Dim sz As SizeF = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont)
                ' Set off outwards by half the label, so it clears the outer ring.
                Dim ux As Single = (p.X - centre.X) / sngRadius, uy As Single = (p.Y - centre.Y) / sngRadius
                Dim q As New PointF(p.X + ux * (sz.Width / 2 + 5), p.Y + uy * (sz.Height / 2 + 5))
                _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), New RectangleF(q.X - sz.Width / 2 - 2, q.Y - sz.Height / 2, sz.Width + 4, sz.Height), sf)
            End If
        Next
        If m_blnYAxis Then
            sf.Alignment = StringAlignment.Far
            ' Values closer than a line apart are thinned out.
            Dim intStep As Integer = Math.Max(1, CInt(Math.Ceiling(_g.MeasureString("0", m_YAxisValuesFont).Height / (sngRadius / intRings))))
            For k As Integer = 0 To intRings Step intStep
                Dim p As PointF = spoke(0, CSng(k / intRings))
                Dim text As String = (m_dblSeriesMinY + k * m_dblSeriesRangeY / intRings).ToString(m_YAxisNumericFormat)
                Dim sz As SizeF = _g.MeasureString(text, m_YAxisValuesFont)
                _g.DrawString(text, m_YAxisValuesFont, New SolidBrush(m_YAxisColor), New RectangleF(p.X - sz.Width - 6, p.Y - sz.Height / 2, sz.Width + 4, sz.Height), sf)
            Next
        End If

        For s As Integer = 0 To UBound(m_arrSeries)
            Dim points As New List(Of PointF), items As New List(Of Integer)
            For i As Integer = 0 To Math.Min(m_arrSeries(s).Count, n) - 1
                If m_arrSeries(s)(i) Is Nothing Then Continue For
                points.Add(spoke(i, CSng(Math.Max(CDbl(m_arrSeries(s)(i)) - m_dblSeriesMinY, 0) / m_dblSeriesRangeY)))
                items.Add(i)
            Next
            If points.Count > 2 Then
                _g.FillPolygon(New SolidBrush(Color.FromArgb(64, m_arrSeriesColor(s))), points.ToArray())
                _g.DrawPolygon(m_arrSeriesLineStyle(s), points.ToArray())
            ElseIf points.Count = 2 Then
                _g.DrawLine(m_arrSeriesLineStyle(s), points(0), points(1))
            End If
            If m_blnShowPoints Then points.ForEach(Sub(p) m_DrawPoint(p, s))
            m_AddPointCaptions(s, points, items, m_arrSeries(s))
        Next

        If m_blnShowValues Then m_vcc.Render(False, r, m_ItemsSelected, Me)
        m_vcc.HighlightSelection(Me)
    End Sub

#End Region

End Class
