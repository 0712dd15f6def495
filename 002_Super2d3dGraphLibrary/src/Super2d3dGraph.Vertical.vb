Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

#Region "Vertical charts: layout, axes and dispatch"

    ''' <summary>
    ''' Draws every vertical chart (bars, lines, areas, pies, X/Y...): lays out the axes, draws the
    ''' 2D grid (3D drawers draw their own walls), then the chart of the current style, the
    ''' additional calculation and the value captions.
    ''' </summary>
    Private Sub m_RefreshGraphVertical(ByVal r As Rectangle)
        ' A new caption collector for this pass. The drawers below add captions to m_vcc as they
        ' draw, and it renders them only after every series and the calculation line are drawn, so
        ' the values sit on top of the shapes.
        m_vcc = New ValueCaptionRenderer(_g, False, m_dblShowValuesMin, m_dblShowValuesMax)
        ' Pies skip the axes and the grid and use the whole rectangle they are given.
        If Not m_blnIsPie() Then
            ' In composite mode the plot rectangle left in m_rectChart by an earlier layout is
            ' reused as it stands, so a chart drawn over another one uses the same plot area.
            If m_blnCompositeMode Then
                r = m_rectChart
            Else
                r = m_LayoutAxesVertical(r)
            End If
            ' The plot rectangle is stored here, where the next composite pass reads it.
            m_rectChart = r
            ' The 3D styles get no 2D grid here. m_DrawAreaGraph3D, for example, draws its own box
            ' through m_DrawGrid3d_Start.
            If Not m_blnIs3dVertical() Then
                m_DrawGrid2d(r)
                ' Zoomed, the series and their values reach past the narrowed scales: they are cut at
                ' the plot.
                If m_ZoomEnabled Then _g.g.SetClip(r)
            End If
        Else
            m_rectChart = r
        End If

        ' A style with no Case below draws no series. It still gets the calculation line, the
        ' captions and the selection highlight.
        Select Case m_lngStyle
            Case STYLE2D3D.STYLE2D_BAR : m_DrawBarGraph(r)
            Case STYLE2D3D.STYLE2D_ACUM : m_DrawAcumGraph(r)
            Case STYLE2D3D.STYLE2D_ACUM_FIXED : m_DrawAcumFixedGraph(r)
            Case STYLE2D3D.STYLE2D_LINE : m_DrawLineGraph(r)
            Case STYLE2D3D.STYLE2D_POINT : m_DrawPointGraph(r)
            Case STYLE2D3D.STYLE2D_PIE : m_DrawPieGraph(r)
            Case STYLE2D3D.STYLE2D_STACKED_AREA : m_DrawStackedAreaGraph(r, False)
            Case STYLE2D3D.STYLE2D_SPLINE_AREA : m_DrawStackedAreaGraph(r, True)
            Case STYLE2D3D.STYLE2D_SPLINE : m_DrawSplineGraph(r)
            Case STYLE2D3D.STYLE2D_CANDLESTICK : m_DrawCandleStick(r)
            Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE : m_DrawHighLowClose(r)
            Case STYLE2D3D.STYLE2D_HIGHLOW : m_DrawHighLow(r)
            Case STYLE2D3D.STYLE2D_XY : m_DrawScatterGraph(r)
            Case STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV : m_DrawScatterLineGraph(r)
            Case STYLE2D3D.STYLE2D_BUBBLE : m_DrawBubbleGraph(r)
            Case STYLE2D3D.STYLE2D_PYRAMID : m_DrawPyramidGraph(r)
            Case STYLE2D3D.STYLE2D_PICTURES : m_DrawPictureGraph(r)
            Case STYLE2D3D.STYLE2D_DOUGHNUT : m_DrawDoughnutGraph(r)
            Case STYLE2D3D.STYLE2D_CYLINDER : m_DrawCylinderGraph(r)
            Case STYLE2D3D.STYLE2D_ROUNDED_BAR : m_DrawRoundedBarGraph(r)
            Case STYLE2D3D.STYLE2D_XY_LINE_DATETIME : m_DrawLineDateTimeGraph(r)
            Case STYLE2D3D.STYLE2D_XY_DATETIME : m_DrawScatterDateTimeGraph(r)
            Case STYLE2D3D.STYLE3D_ACUM_BAR : m_DrawBarGraph3D(r)
            Case STYLE2D3D.STYLE3D_LINE : m_DrawLineGraph3d(r)
            Case STYLE2D3D.STYLE3D_COLUMN : m_DrawColumnGraph3D(r)
            Case STYLE2D3D.STYLE3D_PIE : m_DrawPieGraph3d(r)
            Case STYLE2D3D.STYLE3D_DOUGHNUT : m_DrawDoughnutGraph3d(r)
            Case STYLE2D3D.STYLE3D_CYLINDER : m_DrawCylinderGraph3D(r)
            Case STYLE2D3D.STYLE3D_STACKED_BAR : m_DrawStackedBarGraph3D(r)
            Case STYLE2D3D.STYLE3D_STACKED_COLUMN : m_DrawStackedColumnGraph3D(r)
            Case STYLE2D3D.STYLE3D_STACKED_AREA : m_DrawAreaGraph3D(r, False, True, True)
            Case STYLE2D3D.STYLE3D_SPLINE : m_DrawAreaGraph3D(r, True, False, False)
            Case STYLE2D3D.STYLE3D_SPLINE_AREA : m_DrawAreaGraph3D(r, True, False, True)
            Case STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA : m_DrawAreaGraph3D(r, True, True, True)
        End Select

        ' Pies never get an additional calculation, because it needs the Y scale of the axes.
        If m_CalculationStyle <> CALCULATION.CALCULATION_NONE And Not m_blnIsPie() Then m_DrawCalculationVertical(r)

        If m_blnShowValues Then
            ' The first argument is False only for the five line-like styles: 2D line, point, 2D
            ' spline, 3D line and 3D spline. It is True for every other style.
            Me.m_vcc.Render(Not (m_lngStyle = STYLE2D3D.STYLE2D_LINE) And Not (m_lngStyle = STYLE2D3D.STYLE2D_POINT) And Not (m_lngStyle = STYLE2D3D.STYLE2D_SPLINE) And Not (m_lngStyle = STYLE2D3D.STYLE3D_LINE) And Not (m_lngStyle = STYLE2D3D.STYLE3D_SPLINE), r, Me.m_ItemsSelected, Me)
        End If
        ' The selection is highlighted even when values are not shown.
        Me.m_vcc.HighlightSelection(Me)
        ' This ends the zoom clip set above. It is harmless when no clip was set, so it runs every
        ' time.
        _g.g.ResetClip()
    End Sub

    ''' <summary>
    ''' True for the ten 3D styles that draw their own box. STYLE3D_PIE and STYLE3D_DOUGHNUT are not
    ''' in the list.
    ''' </summary>
    Private Function m_blnIs3dVertical() As Boolean
        Select Case m_lngStyle
            Case STYLE2D3D.STYLE3D_ACUM_BAR, STYLE2D3D.STYLE3D_LINE, STYLE2D3D.STYLE3D_COLUMN, STYLE2D3D.STYLE3D_CYLINDER, _
                 STYLE2D3D.STYLE3D_STACKED_BAR, STYLE2D3D.STYLE3D_STACKED_COLUMN, STYLE2D3D.STYLE3D_STACKED_AREA, _
                 STYLE2D3D.STYLE3D_SPLINE, STYLE2D3D.STYLE3D_SPLINE_AREA, STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The value range the Y axis shows for the current style: stacked styles show their totals,
    ''' the proportional stack (STYLE2D_ACUM) shows percentages.
    ''' </summary>
    Private Sub m_VerticalScale(ByRef dblMin As Double, ByRef dblRange As Double)
        ' Each style is mapped to the range its values are drawn against. For example,
        ' STYLE2D_ACUM always gets min 0 and range 100, whatever the data is.
        Select Case m_lngStyle
            Case STYLE2D3D.STYLE2D_ACUM
                dblMin = 0 : dblRange = 100
            ' These stacked styles start at 0 and reach the largest running total.
            Case STYLE2D3D.STYLE2D_ACUM_FIXED, STYLE2D3D.STYLE3D_STACKED_BAR, STYLE2D3D.STYLE3D_STACKED_COLUMN
                dblMin = 0 : dblRange = m_dblSeriesMaxYAcum
            Case STYLE2D3D.STYLE3D_ACUM_BAR, STYLE2D3D.STYLE3D_CYLINDER, STYLE2D3D.STYLE2D_STACKED_AREA, STYLE2D3D.STYLE2D_SPLINE_AREA, _
                 STYLE2D3D.STYLE3D_STACKED_AREA, STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA
                dblMin = m_dblSeriesMinYAcum : dblRange = m_dblSeriesRangeYAcum
            Case Else
                dblMin = m_dblSeriesMinY : dblRange = m_dblSeriesRangeY
        End Select
        ' Many callers divide by dblRange, so a flat series gets a range of 1 instead of 0. If
        ' every value is 5, the axis runs from 5 to 6 and the series lies on the bottom line.
        If dblRange = 0 Then dblRange = 1
    End Sub

    Private Function m_YAxisLabel(ByVal i As Integer) As String
        Dim dblMin, dblRange As Double
        m_VerticalScale(dblMin, dblRange)
        ' The label for divider i is spaced evenly over the range. With min -20, range 120 and 6
        ' dividers, i = 2 gives -20 + 2 × 20 = 20. A divider count of 0 or less is treated as 1.
        Dim dblValue As Double = dblMin + i * dblRange / Math.Max(m_lngNumDividersY, 1)
        ' Proportional stacks show whole percentages, for example "40%", and ignore the numeric
        ' format.
        If m_lngStyle = STYLE2D3D.STYLE2D_ACUM Then Return dblValue.ToString("0") & "%"
        Return dblValue.ToString(m_YAxisNumericFormat)
    End Function

    ''' <summary>How the X axis is read: item legends, numbers (X/Y styles) or dates.</summary>
    Private Function m_XAxisKind() As Integer
        ' The result is 0 for item legends, 1 for numeric X values and 2 for dates. m_XAxisLabels
        ' and m_DrawCalculationLine both branch on it.
        Select Case m_lngStyle
            Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV, STYLE2D3D.STYLE2D_BUBBLE
                Return 1
            Case STYLE2D3D.STYLE2D_XY_DATETIME, STYLE2D3D.STYLE2D_XY_LINE_DATETIME
                Return 2
        End Select
        Return 0
    End Function

    ''' <summary>The labels along the X axis and their positions as a share (0 to 1) of its width.</summary>
    Private Sub m_XAxisLabels(ByVal blnCentered As Boolean, ByRef labels As List(Of String), ByRef positions As List(Of Single))
        labels = New List(Of String) : positions = New List(Of Single)
        ' A divider count of 0 or less falls back to 10 divisions, which is 11 labels.
        Dim intDividers As Integer = CInt(If(m_lngNumDividersX > 0, m_lngNumDividersX, 10))
        Select Case m_XAxisKind()
            Case 1
                For i As Integer = 0 To intDividers
                    ' Numeric labels are evenly spaced. With min 0, range 50 and 10 dividers, the
                    ' labels are 0, 5, ..., 50 at positions 0, 0.1, ..., 1.
                    labels.Add((m_dblSeriesMinX + i * m_dblSeriesRangeX / intDividers).ToString(m_XAxisNumericFormat))
                    positions.Add(CSng(i / intDividers))
                Next
            Case 2
                ' The date span in ticks. Each label is the start date plus i/intDividers of this
                ' span, rounded to whole ticks by CLng.
                Dim lngTicks As Long = m_XAxisMaxDateTime.Ticks - m_XAxisMinDateTime.Ticks
                For i As Integer = 0 To intDividers
                    labels.Add(New DateTime(CLng(m_XAxisMinDateTime.Ticks + i * lngTicks / intDividers)).ToString(m_XAxisNumericFormat))
                    positions.Add(CSng(i / intDividers))
                Next
            Case Else
                ' Centered labels sit in the middle of m_lngNumX slots. Otherwise they sit on the
                ' slot edges, with one gap fewer. With 4 items, centered labels fall at 0.125,
                ' 0.375, 0.625 and 0.875, and edge labels at 0, 1/3, 2/3 and 1. A single edge
                ' label falls at 0.
                Dim intSlots As Long = If(blnCentered, m_lngNumX, Math.Max(m_lngNumX - 1, 1))
                For i As Integer = 0 To CInt(m_lngNumX - 1)
                    ' Items beyond the end of the legend array are labelled by their 1-based
                    ' number.
                    labels.Add(If(i <= UBound(m_arrItemsLegend), m_arrItemsLegend(i), CStr(i + 1)))
                    positions.Add(CSng((i + If(blnCentered, 0.5, 0)) / intSlots))
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Takes the axis titles, the Y axis values and the X axis labels off r and returns the plot
    ''' rectangle, drawing the titles.
    ''' </summary>
    Private Function m_LayoutAxesVertical(ByVal r As Rectangle) As Rectangle
        Dim szText As SizeF
        Dim rectYAxisTitle As Rectangle
        Dim intTitleWidth As Integer
        ' The Y title is drawn turned by 90 degrees, so its strip is as wide as the text is high.
        ' The plot also gives up a further 10 px gap.
        If m_YAxisTitle <> "" Then
            szText = _g.MeasureString(m_YAxisTitle, m_YAxisTitleFont)
            intTitleWidth = CInt(szText.Height)
            If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT Then
                rectYAxisTitle = New Rectangle(r.Left, r.Top, intTitleWidth, r.Height)
                r = New Rectangle(r.Left + intTitleWidth + 10, r.Top, r.Width - intTitleWidth - 10, r.Height)
            Else
                ' When the axis is on the right, the title strip sits at the right edge and r
                ' gives up the same width plus 10 px on that side.
                rectYAxisTitle = New Rectangle(r.Right - intTitleWidth, r.Top, intTitleWidth, r.Height)
                r = New Rectangle(r.Left, r.Top, r.Width - intTitleWidth - 10, r.Height)
            End If
        End If

        ' The Y axis is as wide as its widest value label.
        Dim intWidth As Integer = 0
        If m_blnYAxis Then
            ' Every label from 0 to the divider count is measured, with 10 px of padding, so the
            ' widest one sets the axis width.
            For i As Integer = 0 To CInt(Math.Max(m_lngNumDividersY, 1))
                intWidth = Math.Max(intWidth, CInt(_g.MeasureString(m_YAxisLabel(i), m_YAxisValuesFont).Width) + 10)
            Next
        End If
        m_YAxisCurrentWidth = intWidth
        ' With one chart or none, the side widths come from this axis alone. With more than one
        ' chart in m_Charts, the values already in m_YAxisLeftWidth and m_YAxisRightWidth are used
        ' as they are.
        If m_Charts.Count <= 1 Then
            m_YAxisLeftWidth = If(m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT, intWidth, 0)
            m_YAxisRightWidth = If(m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT, 0, intWidth)
        End If
        ' The plot is inset by the axis width and the tick length on each side, by 10 px at the
        ' top and by 10 px more on the right. For example, with r from 0 to 400, a left width of
        ' 40 and a tick of 5, the plot runs from 45 to 385.
        r = Rectangle.FromLTRB(r.Left + m_YAxisLeftWidth + m_YAxisTickLength, r.Top + 10, r.Right - m_YAxisRightWidth - m_YAxisTickLength - 10, r.Bottom)

        If m_XAxisTitle <> "" Then
            Dim sfTitle As New StringFormat
            sfTitle.Alignment = StringAlignment.Center
            szText = _g.MeasureString(m_XAxisTitle, m_XAxisTitleFont)
            ' The X title is drawn at the bottom of what remains, centred on the plot width. The
            ' plot then gives up the title height plus 10 px.
            _g.DrawString(m_XAxisTitle, m_XAxisTitleFont, New SolidBrush(m_XAxisColor), New RectangleF(r.Left, r.Bottom - szText.Height, r.Width, szText.Height), sfTitle)
            r = New Rectangle(r.Left, r.Top, r.Width, CInt(r.Height - szText.Height - 10))
        End If

        If m_blnXAxis Then
            Dim labels As List(Of String) = Nothing, positions As List(Of Single) = Nothing
            ' The same label texts are used whatever their positions, so centered labels are asked
            ' for here only to measure them.
            m_XAxisLabels(True, labels, positions)
            ' The label height starts at one line of text. A label turned 90 degrees needs its
            ' whole width, and one turned 45 degrees needs its width divided by √2. For example, a
            ' label 60 px wide at 45 degrees needs about 42.4 px.
            Dim sngHeight As Single = _g.MeasureString("A", m_XAxisValuesFont).Height
            For Each s As String In labels
                Dim sngWidth As Single = _g.MeasureString(s, m_XAxisValuesFont).Width
                If m_blnXAxisLabelsRotated90 Then
                    sngHeight = Math.Max(sngHeight, sngWidth)
                ElseIf m_blnXAxisLabelsRotated Then
                    sngHeight = Math.Max(sngHeight, CSng(sngWidth / 1.4142135623731))
                End If
            Next
            ' The room taken for labels is capped at m_intXAxisHeight. The tick length and 5 px
            ' are added to it.
            r = New Rectangle(r.Left, r.Top, r.Width, CInt(r.Height - Math.Min(m_intXAxisHeight, sngHeight) - m_XAxisTickLength - 5))
        End If

        ' The Y title is drawn last because its position depends on the final plot height.
        If m_YAxisTitle <> "" Then
            ' Turned to read bottom to top, centred on the plot height.
            szText = _g.MeasureString(m_YAxisTitle, m_YAxisTitleFont)
            ' The origin is placed half the text width below the middle of the plot. After turning
            ' by -90 degrees, the text runs upward from there, so it ends half its width above the
            ' middle. Its height extends right, into the title strip.
            _g.TranslateTransform(rectYAxisTitle.Left, r.Top + r.Height / 2 + szText.Width / 2)
            _g.RotateTransform(-90)
            _g.DrawString(m_YAxisTitle, m_YAxisTitleFont, New SolidBrush(m_YAxisColor), 0, 0)
            _g.ResetTransform()
        End If
        Return r
    End Function

    ''' <summary>
    ''' The image is stretched over r, on top of the wall fill and under the dividers.
    ''' </summary>
    Private Sub m_DrawGridBackgroundImage(ByVal r As Rectangle)
        If m_GridBackgroundImage Is Nothing Then Exit Sub
        ' Transparency is a percentage. Matrix33 scales the alpha of the image, so a value of 25
        ' draws the image at 0.75 opacity.
        If m_GridBackgroundImageTransparency > 0 Then
            Dim ia As New ImageAttributes
            Dim cm As New ColorMatrix
            cm.Matrix33 = 1 - m_GridBackgroundImageTransparency / 100
            ia.SetColorMatrix(cm, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
            _g.g.DrawImage(m_GridBackgroundImage, r, 0, 0, m_GridBackgroundImage.Width, m_GridBackgroundImage.Height, GraphicsUnit.Pixel, ia)
        Else
            _g.g.DrawImage(m_GridBackgroundImage, r)
        End If
    End Sub

    ''' <summary>
    ''' Fills a wall: solid, gradient, bands between the Y dividers or a chess pattern of bands and
    ''' items. The wall is the parallelogram with corners p0 (top left), p1 (top right), p2
    ''' (bottom right) and p3 (bottom left).
    ''' </summary>
    Private Sub m_FillWall(ByVal p0 As PointF, ByVal p1 As PointF, ByVal p2 As PointF, ByVal p3 As PointF, ByVal intColumns As Integer)
        ' The bounding box of the parallelogram is used for the gradient brushes. A gradient brush
        ' cannot be built on an empty rectangle, so a wall under 1 px wide or high is not drawn.
        Dim bounds As RectangleF = RectangleF.FromLTRB(Math.Min(p0.X, p3.X), Math.Min(p0.Y, p1.Y), Math.Max(p1.X, p2.X), Math.Max(p2.Y, p3.Y))
        If bounds.Width < 1 Or bounds.Height < 1 Then Exit Sub
        Select Case m_WallsBackStyle
            ' A transparent wall draws nothing.
            Case STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT
            Case STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID
                _g.FillPolygon(New SolidBrush(m_WallsBackColorPrincipal), {p0, p1, p2, p3})
            Case STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_GRADIENT
                _g.FillPolygon(New LinearGradientBrush(bounds, m_WallsBackColorPrincipal, m_WallsBackColorSecondary, LinearGradientMode.Vertical), {p0, p1, p2, p3})
            Case STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_GRADIENT_INVERTED
                _g.FillPolygon(New LinearGradientBrush(bounds, m_WallsBackColorSecondary, m_WallsBackColorPrincipal, LinearGradientMode.Vertical), {p0, p1, p2, p3})
            ' The remaining styles are the bands and the chess pattern. There is one row per Y
            ' divider. Only the chess pattern splits the rows into one column per item.
            Case Else
                Dim intRows As Integer = CInt(Math.Max(m_lngNumDividersY, 1))
                intColumns = If(m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_CHESS, Math.Max(intColumns, 1), 1)
                For i As Integer = 0 To intRows - 1
                    For j As Integer = 0 To intColumns - 1
                        Dim t0 As Single = CSng(i / intRows), t1 As Single = CSng((i + 1) / intRows)
                        Dim u0 As Single = CSng(j / intColumns), u1 As Single = CSng((j + 1) / intColumns)
                        ' The colours alternate by the parity of i + j, starting with the
                        ' principal colour at the bottom left. For example, with 4 dividers in
                        ' band style, rows 0 and 2 are principal and rows 1 and 3 are secondary.
                        Dim c As Color = If((i + j) Mod 2 = 0, m_WallsBackColorPrincipal, m_WallsBackColorSecondary)
                        ' Each cell's corners are found in wall coordinates, so the cells follow
                        ' the slant of a 3D side wall as well as a flat rectangle.
                        _g.FillPolygon(New SolidBrush(c), {m_WallPoint(p0, p1, p2, p3, u0, t1), m_WallPoint(p0, p1, p2, p3, u1, t1), m_WallPoint(p0, p1, p2, p3, u1, t0), m_WallPoint(p0, p1, p2, p3, u0, t0)})
                    Next
                Next
        End Select
    End Sub

    ''' <summary>The point u across and t up a wall (0, 0 is its bottom left corner).</summary>
    Private Shared Function m_WallPoint(ByVal p0 As PointF, ByVal p1 As PointF, ByVal p2 As PointF, ByVal p3 As PointF, ByVal u As Single, ByVal t As Single) As PointF
        ' The point is interpolated by u along the bottom edge (p3 to p2) and along the top edge
        ' (p0 to p1), then by t between those two points. For example, u = 0.5 and t = 0 gives the
        ' middle of the bottom edge.
        Dim bottom As New PointF(p3.X + (p2.X - p3.X) * u, p3.Y + (p2.Y - p3.Y) * u)
        Dim top As New PointF(p0.X + (p1.X - p0.X) * u, p0.Y + (p1.Y - p0.Y) * u)
        Return New PointF(bottom.X + (top.X - bottom.X) * t, bottom.Y + (top.Y - bottom.Y) * t)
    End Function

    ''' <summary>
    ''' The Y axis values beside a plot whose value range runs from yBottom up to yTop, at x (the
    ''' axis line).
    ''' </summary>
    Private Sub m_DrawYAxisValues(ByVal x As Single, ByVal yBottom As Single, ByVal yTop As Single)
        If Not m_blnYAxis Then Exit Sub
        Dim sf As New StringFormat
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap
        Dim blnLeft As Boolean = m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT
        ' Labels on a left axis are right-aligned against the ticks, and labels on a right axis
        ' are left-aligned.
        sf.Alignment = If(blnLeft, StringAlignment.Far, StringAlignment.Near)
        Dim pen As New Pen(m_YAxisColor)
        Dim intDividers As Integer = CInt(Math.Max(m_lngNumDividersY, 1))
        For i As Integer = 0 To intDividers
            ' Label 0 sits at yBottom and the last label at yTop. This matches m_YAxisLabel, which
            ' counts up from the minimum.
            Dim y As Single = yBottom - i * (yBottom - yTop) / intDividers
            Dim rectText As RectangleF
            If blnLeft Then
                _g.DrawLine(pen, x - m_YAxisTickLength, y, x, y)
                ' The label box is m_YAxisCurrentWidth wide, the width measured during layout. It
                ' is 20 px high, centred on the tick, and ends at the tick.
                rectText = New RectangleF(x - m_YAxisTickLength - m_YAxisCurrentWidth, y - 10, m_YAxisCurrentWidth - 2, 20)
            Else
                _g.DrawLine(pen, x, y, x + m_YAxisTickLength, y)
                rectText = New RectangleF(x + m_YAxisTickLength + 2, y - 10, m_YAxisCurrentWidth, 20)
            End If
            _g.DrawString(m_YAxisLabel(i), m_YAxisValuesFont, New SolidBrush(m_YAxisColor), rectText, sf)
        Next
    End Sub

    ''' <summary>The X axis labels under the axis line from xLeft to xRight at y.</summary>
    Private Sub m_DrawXAxisValues(ByVal xLeft As Single, ByVal xRight As Single, ByVal y As Single, ByVal blnCentered As Boolean)
        ' In composite mode no X labels are drawn, and neither are they when the X axis is hidden.
        If Not m_blnXAxis Or m_blnCompositeMode Then Exit Sub
        Dim labels As List(Of String) = Nothing, positions As List(Of Single) = Nothing
        m_XAxisLabels(blnCentered, labels, positions)
        Dim pen As New Pen(m_XAxisColor)
        Dim brush As New SolidBrush(m_XAxisColor)
        Dim sf As New StringFormat
        sf.FormatFlags = StringFormatFlags.NoWrap
        ' Horizontal labels that would overlap are thinned out: only every intStep-th is written.
        Dim intStep As Integer = 1
        ' Turned labels are not thinned. Otherwise the step is the widest label plus 4 px, divided
        ' by the gap between two neighbouring positions. For example, a widest label of 50 px over
        ' gaps of 40 px gives a step of ceil(54/40) = 2, so every second label is written.
        If Not (m_blnXAxisLabelsRotated Or m_blnXAxisLabelsRotated90) And labels.Count > 1 Then
            Dim sngWidest As Single = 0
            For Each s As String In labels
                sngWidest = Math.Max(sngWidest, _g.MeasureString(s, m_XAxisValuesFont).Width)
            Next
            Dim sngGap As Single = (xRight - xLeft) * Math.Abs(positions(1) - positions(0))
            If sngGap > 0 Then intStep = CInt(Math.Ceiling((sngWidest + 4) / sngGap))
        End If
        For i As Integer = 0 To labels.Count - 1
            Dim x As Single = xLeft + positions(i) * (xRight - xLeft)
            ' The tick is drawn before the step test, so items without a label still get their
            ' tick.
            _g.DrawLine(pen, x, y, x, y + m_XAxisTickLength)
            If i Mod Math.Max(intStep, 1) <> 0 Then Continue For
            Dim sz As SizeF = _g.MeasureString(labels(i), m_XAxisValuesFont)
            Dim yText As Single = y + m_XAxisTickLength + 2
            If m_blnXAxisLabelsRotated90 Then
                sf.Alignment = StringAlignment.Far
                ' For a 90-degree turn, the text is far-aligned in a box that ends at the origin.
                ' After turning by -90 degrees, it runs upward and ends just under the tick,
                ' centred on it.
                _g.TranslateTransform(x - sz.Height / 2, yText)
                _g.RotateTransform(-90)
                _g.DrawString(labels(i), m_XAxisValuesFont, brush, New RectangleF(-sz.Width, 0, sz.Width, sz.Height), sf)
                _g.ResetTransform()
            ElseIf m_blnXAxisLabelsRotated Then
                sf.Alignment = StringAlignment.Far
                ' For a 45-degree turn, the text ends at the tick point and slopes down to the
                ' left.
                _g.TranslateTransform(x, yText)
                _g.RotateTransform(-45)
                _g.DrawString(labels(i), m_XAxisValuesFont, brush, New RectangleF(-sz.Width, 0, sz.Width, sz.Height), sf)
                _g.ResetTransform()
            Else
                sf.Alignment = StringAlignment.Center
                ' Flat labels are centred under the tick in a box 4 px wider than the text.
                _g.DrawString(labels(i), m_XAxisValuesFont, brush, New RectangleF(x - sz.Width / 2 - 2, yText, sz.Width + 4, sz.Height), sf)
            End If
        Next
    End Sub

    ''' <summary>The plot area of 2D charts: walls background, dividers, axis lines and values.</summary>
    Private Sub m_DrawGrid2d(ByVal r As Rectangle)
        ' Only the date-time line style puts its item labels on the edges. For numeric and date
        ' axes, m_XAxisLabels ignores this flag.
        Dim blnCentered As Boolean = Not (m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME)
        If Not m_blnCompositeMode Then
            ' The wall is the plot rectangle itself. In chess style it has one column per item.
            m_FillWall(New PointF(r.Left, r.Top), New PointF(r.Right, r.Top), New PointF(r.Right, r.Bottom), New PointF(r.Left, r.Bottom), CInt(m_lngNumX))
            m_DrawGridBackgroundImage(r)
            Dim penDivider As New Pen(m_YAxisColor)
            penDivider.DashStyle = DashStyle.Dot
            Dim intDividers As Integer = CInt(Math.Max(m_lngNumDividersY, 1))
            If m_blnShowDividersY Then
                ' Dividers run from 1, because divider 0 would be the X axis line. The last
                ' divider lies on the top edge of the plot.
                For i As Integer = 1 To intDividers
                    _g.DrawLine(penDivider, r.Left, CSng(r.Bottom - i * r.Height / intDividers), r.Right, CSng(r.Bottom - i * r.Height / intDividers))
                Next
            End If
            If m_blnShowDividersX Then
                Dim labels As List(Of String) = Nothing, positions As List(Of Single) = Nothing
                m_XAxisLabels(blnCentered, labels, positions)
                penDivider.Color = m_XAxisColor
                ' Vertical dividers sit at the same positions as the X labels, so they follow the
                ' thinning of neither.
                For Each p As Single In positions
                    _g.DrawLine(penDivider, r.Left + p * r.Width, r.Top, r.Left + p * r.Width, r.Bottom)
                Next
            End If
            _g.DrawLine(New Pen(m_XAxisColor), r.Left, r.Bottom, r.Right, r.Bottom)
            m_DrawXAxisValues(r.Left, r.Right, r.Bottom, blnCentered)
        End If
        ' Even in composite mode, the Y axis line and its values are drawn at whichever side the
        ' axis is on.
        Dim sngAxisX As Single = If(m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT, r.Left, r.Right)
        _g.DrawLine(New Pen(m_YAxisColor), sngAxisX, r.Top, sngAxisX, r.Bottom)
        m_DrawYAxisValues(sngAxisX, r.Bottom, r.Top)
    End Sub

#End Region

#Region "3D grid"

    ''' <summary>
    ''' Walls, dividers and axis values of the 3D vertical charts. The front face of the box is r
    ''' less the slant on the right and top; the back wall is the front face moved SlantX right and
    ''' SlantY up. Item labels sit under slots sngWidth wide: in their middle under bars, columns and
    ''' cylinders, on their edges under the points of lines and areas. blnAccumulated is True from
    ''' the drawers of running totals, whose scale m_VerticalScale takes from the style.
    ''' </summary>
    Private Sub m_DrawGrid3d_Start(ByVal r As Rectangle, ByVal sngWidth As Single, ByVal blnAccumulated As Boolean)
        ' The geometry of the box. For example, with r from 0 to 400 across and 0 to 300 down, and
        ' slants of 20 and 10, the back wall runs from (20, 0) to (400, 290) and the front bottom
        ' edge from (0, 300) to (380, 300).
        Dim sx As Single = m_sngSlantX, sy As Single = m_sngSlantY
        Dim backTL As New PointF(r.Left + sx, r.Top), backTR As New PointF(r.Right, r.Top)
        Dim backBR As New PointF(r.Right, r.Bottom - sy), backBL As New PointF(r.Left + sx, r.Bottom - sy)
        Dim frontTL As New PointF(r.Left, r.Top + sy), frontBL As New PointF(r.Left, r.Bottom), frontBR As New PointF(r.Right - sx, r.Bottom)
        Dim pen As New Pen(m_YAxisColor)
        If Not m_blnCompositeMode And m_WallsStyle <> STYLEWALLS.STYLEWALLS_NOWALLS Then
            If m_WallsStyle = STYLEWALLS.STYLEWALLS_VISIBLE Then
                m_FillWall(backTL, backTR, backBR, backBL, CInt(m_lngNumX))
                ' The left side wall joins the front top-left corner to the back wall. It has a
                ' single column, so its chess cells follow the Y dividers only.
                m_FillWall(frontTL, backTL, backBL, frontBL, 1)
                ' The floor is filled with the secondary colour whatever the wall style is.
                _g.FillPolygon(New SolidBrush(m_WallsBackColorSecondary), {backBL, backBR, frontBR, frontBL})
            End If
            m_DrawGridBackgroundImage(r)
            _g.DrawPolygon(pen, {backTL, backTR, backBR, backBL})
            _g.DrawPolygon(pen, {frontTL, backTL, backBL, frontBL})
            _g.DrawPolygon(pen, {backBL, backBR, frontBR, frontBL})
            If m_blnShowDividersY Then
                Dim penDivider As New Pen(m_YAxisColor)
                penDivider.DashStyle = DashStyle.Dot
                Dim intDividers As Integer = CInt(Math.Max(m_lngNumDividersY, 1))
                ' Only the inner dividers are drawn, because the top and bottom already lie on
                ' wall edges. Each divider climbs the side wall from the front edge, sy lower, to
                ' the back corner, then crosses the back wall.
                For i As Integer = 1 To intDividers - 1
                    Dim y As Single = backBL.Y - i * (backBL.Y - r.Top) / intDividers
                    _g.DrawLine(penDivider, r.Left, y + sy, backBL.X, y)
                    _g.DrawLine(penDivider, backBL.X, y, r.Right, y)
                Next
            End If
        ElseIf Not m_blnCompositeMode Then
            m_DrawGridBackgroundImage(r)
        End If
        ' The front left edge and the bottom axis line are drawn in every case, including
        ' composite mode and no walls.
        _g.DrawLine(pen, frontTL, frontBL)
        _g.DrawLine(New Pen(m_XAxisColor), frontBL, frontBR)
        If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT Then
            ' A left axis is labelled along the front edge, from r.Bottom to r.Top + sy. A right
            ' axis is labelled along the back wall's right edge, raised by sy.
            m_DrawYAxisValues(r.Left, r.Bottom, r.Top + sy)
        Else
            m_DrawYAxisValues(r.Right, r.Bottom - sy, r.Top)
        End If
        ' The labels follow the slots of the front series.
        Dim blnCentered As Boolean = Array.IndexOf({STYLE2D3D.STYLE3D_LINE, STYLE2D3D.STYLE3D_STACKED_AREA, STYLE2D3D.STYLE3D_SPLINE, STYLE2D3D.STYLE3D_SPLINE_AREA, STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA}, m_lngStyle) < 0
        ' The labels span sngWidth times the slot count from r.Left. For the 3D areas, sngWidth is
        ' (r.Width - SlantX)/(NumX - 1) over NumX - 1 slots, so the labels reach exactly the front
        ' right corner.
        Dim sngSlots As Single = If(blnCentered, m_lngNumX, Math.Max(m_lngNumX - 1, 1))
        m_DrawXAxisValues(r.Left, r.Left + sngWidth * sngSlots, r.Bottom, blnCentered)
    End Sub

    ''' <summary>
    ''' The plane at the baseline (value 0, or the bottom when every value is above it), drawn
    ''' between the bars below it and those above it.
    ''' </summary>
    Private Sub m_DrawGrid3d_End(ByVal r As Rectangle)
        If m_WallsStyle = STYLEWALLS.STYLEWALLS_NOWALLS Then Exit Sub
        Dim dblMin, dblRange As Double
        m_VerticalScale(dblMin, dblRange)
        ' The plane sits at value 0 when the scale goes below 0, and at the bottom otherwise. For
        ' example, with min -50, range 200, a height of 300 and a SlantY of 10, it lies 50/200 ×
        ' 290 = 72.5 px above r.Bottom.
        Dim dblMiddle As Double = If(dblMin < 0, -dblMin, 0)
        Dim sx As Single = m_sngSlantX, sy As Single = m_sngSlantY
        Dim y As Single = CSng(r.Bottom - dblMiddle / dblRange * (r.Height - sy))
        Dim plane() As PointF = {New PointF(r.Left, y), New PointF(r.Left + sx, y - sy), New PointF(r.Right, y - sy), New PointF(r.Right - sx, y)}
        ' The plane is filled with alpha 64, so the series behind it still show through.
        _g.FillPolygon(New SolidBrush(Color.FromArgb(64, m_WallsBackColorSecondary)), plane)
        _g.DrawPolygon(New Pen(m_YAxisColor), plane)
    End Sub

    ''' <summary>
    ''' Closes the box over the chart: the front edges of a wire box, and the axis lines in front of
    ''' the bars.
    ''' </summary>
    Private Sub m_DrawGrid3d_Box(ByVal r As Rectangle)
        Dim sx As Single = m_sngSlantX, sy As Single = m_sngSlantY
        Dim pen As New Pen(m_YAxisColor)
        ' Only the boxed style draws the front face and the two right slant edges.
        If m_WallsStyle = STYLEWALLS.STYLEWALLS_BOXED Then
            _g.DrawPolygon(pen, {New PointF(r.Left, r.Top + sy), New PointF(r.Right - sx, r.Top + sy), New PointF(r.Right - sx, r.Bottom), New PointF(r.Left, r.Bottom)})
            _g.DrawLine(pen, r.Right - sx, r.Top + sy, r.Right, r.Top)
            _g.DrawLine(pen, r.Right - sx, r.Bottom, r.Right, r.Bottom - sy)
        End If
        ' The left axis edge and the bottom axis line are drawn again over the series that were
        ' drawn across them.
        _g.DrawLine(pen, r.Left, r.Top + sy, r.Left, r.Bottom)
        _g.DrawLine(New Pen(m_XAxisColor), r.Left, r.Bottom, r.Right - sx, r.Bottom)
    End Sub

#End Region

#Region "Drawers with no other home: areas, splines, pyramids, X/Y lines"

    ''' <summary>
    ''' The points of one series at the centres of the item slots, for values scaled from dblMin
    ''' over dblRange into r. Missing items are left out.
    ''' </summary>
    Private Function m_SlotPoints(ByVal r As Rectangle, ByVal serie As ArrayList, ByVal dblMin As Double, ByVal dblRange As Double, ByRef items As List(Of Integer)) As List(Of PointF)
        Dim points As New List(Of PointF)
        items = New List(Of Integer)
        ' X comes from the item index j, not from the point count, so a missing item leaves a gap
        ' in x while its neighbours are still joined. For example, 3 items over 300 px put item 1
        ' at r.Left + 150.
        Dim sngSlot As Single = CSng(r.Width / Math.Max(m_lngNumX, 1))
        For j As Integer = 0 To serie.Count - 1
            If serie(j) Is Nothing Then Continue For
            ' The value is scaled linearly. A value equal to dblMin lands on r.Bottom, and dblMin
            ' + dblRange lands on r.Top.
            points.Add(New PointF(r.Left + sngSlot * (j + 0.5!), CSng(r.Bottom - (CDbl(serie(j)) - dblMin) / dblRange * r.Height)))
            items.Add(j)
        Next
        Return points
    End Function

    ''' <summary>Adds the caption of each point, 15 points above it.</summary>
    Private Sub m_AddPointCaptions(ByVal s As Integer, ByVal points As List(Of PointF), ByVal items As List(Of Integer), ByVal serie As ArrayList)
        ' Captions are collected when values are shown or hot spots are on.
        If Not (m_blnShowValues Or m_blnHotSpots) Then Exit Sub
        For k As Integer = 0 To points.Count - 1
            ' The caption is placed 15 px above the point, and the point itself is passed as the
            ' caption's anchor.
            m_vcc.AddCaption(New ValueCaption(s, items(k), points(k).X, points(k).Y - 15, serie(items(k)), points(k).X, points(k).Y))
        Next
    End Sub

    Private Sub m_DrawSplineGraph(ByVal r As Rectangle)
        Dim items As List(Of Integer) = Nothing
        ' A series with a single point gets no line, only its point and caption.
        For s As Integer = 0 To UBound(m_arrSeries)
            Dim points As List(Of PointF) = m_SlotPoints(r, m_arrSeries(s), m_dblSeriesMinY, m_dblSeriesRangeY, items)
            If points.Count > 1 Then m_DrawOpenLine(m_arrSeriesLineStyle(s), points.ToArray(), True)
            If m_blnShowPoints Then points.ForEach(Sub(p) m_DrawPoint(p, s))
            m_AddPointCaptions(s, points, items, m_arrSeries(s))
        Next
    End Sub

    ''' <summary>
    ''' Stacked areas: each series is filled from its running total down to the one below it, the
    ''' last series first, with straight or spline edges.
    ''' </summary>
    Private Sub m_DrawStackedAreaGraph(ByVal r As Rectangle, ByVal blnSpline As Boolean)
        Dim items As List(Of Integer) = Nothing
        ' The fill base is the running-total middle value scaled onto r.
        Dim sngBase As Single = CSng(r.Bottom - m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum * r.Height)
        ' The last series is drawn first because its running total is the largest, so each earlier
        ' series is painted over the one behind it.
        For s As Integer = UBound(m_arrSeries) To 0 Step -1
            Dim points As List(Of PointF) = m_SlotPoints(r, m_arrSeriesAcum(s), m_dblSeriesMinYAcum, m_dblSeriesRangeYAcum, items)
            If points.Count < 2 Then Continue For
            Dim path As New GraphicsPath
            If blnSpline Then path.AddCurve(points.ToArray()) Else path.AddLines(points.ToArray())
            ' The path runs along the edge, back along the base from the last X to the first, and
            ' is closed.
            path.AddLine(points(points.Count - 1).X, sngBase, points(0).X, sngBase)
            path.CloseFigure()
            Dim c As Color = m_arrSeriesColor(s)
            _g.FillPath(New LinearGradientBrush(r, c, ControlPaint.Light(c, 0.5!), LinearGradientMode.Vertical), path)
            _g.DrawPath(m_arrSeriesLineStyle(s), path)
            ' The captions are placed on the running totals but show the series' own values.
            m_AddPointCaptions(s, points, items, m_arrSeries(s))
        Next
    End Sub

    ''' <summary>
    ''' X/Y points joined by lines or splines; with deviations ({x, y, dev}) a band from y - dev to
    ''' y + dev is filled under the curve.
    ''' </summary>
    Private Sub m_DrawScatterLineGraph(ByVal r As Rectangle)
        For s As Integer = 0 To UBound(m_arrSeries)
            Dim points As New List(Of PointF), upper As New List(Of PointF), lower As New List(Of PointF)
            For Each o As Object In m_arrSeries(s)
                ' Each item must be an array of {x, y}, or {x, y, dev}. Anything else is skipped.
                If Not IsArray(o) Then Continue For
                Dim x As Single = CSng(r.Left + (o(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width)
                points.Add(New PointF(x, CSng(r.Bottom - (o(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height)))
                If UBound(o) >= 2 Then
                    upper.Add(New PointF(x, CSng(r.Bottom - (o(1) + o(2) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height)))
                    ' The lower edge is built in reverse order, so the band path runs right along
                    ' the upper curve and back left along the lower curve.
                    lower.Insert(0, New PointF(x, CSng(r.Bottom - (o(1) - o(2) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height)))
                End If
            Next
            If points.Count < 2 Then Continue For
            ' The band is drawn only when every point of the series has a deviation.
            If m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV And upper.Count = points.Count Then
                Dim band As New GraphicsPath
                band.AddCurve(upper.ToArray())
                band.AddCurve(lower.ToArray())
                band.CloseFigure()
                _g.FillPath(New SolidBrush(Color.FromArgb(64, m_arrSeriesColor(s))), band)
            End If
            ' Only STYLE2D_XY_LINE is straight. The other styles are drawn as splines. Points are
            ' joined in the order they were given, not sorted by X.
            m_DrawOpenLine(m_arrSeriesLineStyle(s), points.ToArray(), m_lngStyle <> STYLE2D3D.STYLE2D_XY_LINE)
        Next
        ' m_DrawScatterGraph then draws over the lines.
        m_DrawScatterGraph(r)
    End Sub

    ''' <summary>Bars drawn as pyramids: a triangle from the baseline up to each value.</summary>
    Private Sub m_DrawPyramidGraph(ByVal r As Rectangle)
        Dim intLast As Integer = UBound(m_arrSeries)
        Dim sngSlot As Single = CSng(r.Width / Math.Max(m_lngNumX, 1))
        ' Each slot keeps m_sngSeriesGap as space, and the series share the rest side by side. For
        ' example, a slot of 100 with a gap of 0.2 and 2 series gives pyramids 40 wide, and series
        ' 1 of item 0 starts at r.Left + 10 + 40.
        Dim sngWidth As Single = Math.Max(sngSlot * (1 - m_sngSeriesGap) / (intLast + 1), 1)
        Dim sngBase As Single = CSng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
        Dim c1, c2, c3, c4 As Color
        For s As Integer = 0 To intLast
            For j As Integer = 0 To m_arrSeries(s).Count - 1
                Dim o As Object = m_arrSeries(s)(j)
                If o Is Nothing Then Continue For
                ' The colours are computed per item. The left half is a gradient from c1 to c2,
                ' and the right half is shaded with c3.
                m_CalculateColorRampFromItem(s, j, c1, c2, c3, c4, True, 0.2!)
                Dim x As Single = r.Left + j * sngSlot + sngSlot * m_sngSeriesGap / 2 + s * sngWidth
                Dim y As Single = CSng(r.Bottom - (CDbl(o) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height)
                Dim apex As New PointF(x + sngWidth / 2, y)
                Dim left As New PointF(x, sngBase), right As New PointF(x + sngWidth, sngBase)
                ' The box is padded by 1 px, so the gradient brush gets a valid rectangle even
                ' when the value sits on the baseline.
                Dim bounds As RectangleF = RectangleF.FromLTRB(x, Math.Min(y, sngBase) - 1, x + sngWidth + 1, Math.Max(y, sngBase) + 1)
                _g.FillPolygon(New LinearGradientBrush(bounds, c1, c2, LinearGradientMode.Horizontal), {left, apex, right})
                _g.FillPolygon(New SolidBrush(c3), {apex, right, New PointF(x + sngWidth / 2, sngBase)})
                _g.DrawPolygon(m_arrSeriesBorderStyle(s), {left, apex, right})
                If m_blnShowValues Or m_blnHotSpots Then
                    ' The caption goes above the apex for values above the baseline and below it
                    ' for values under the baseline. The triangle becomes its zone.
                    Dim vc As New ValueCaption(s, j, apex.X, If(y <= sngBase, y - 10, y + 10), o, apex.X, y)
                    vc.AddZonePolygon({left, apex, right})
                    m_vcc.AddCaption(vc)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 3D lines, splines and areas: each series in its own row of the depth, the last at the back,
    ''' as a band with its top edge, filled down to the baseline for areas. Stacked styles draw the
    ''' running totals.
    ''' </summary>
    Private Sub m_DrawAreaGraph3D(ByVal r As Rectangle, ByVal blnSpline As Boolean, ByVal blnStacked As Boolean, ByVal blnFilled As Boolean)
        Dim n As Integer = UBound(m_arrSeries)
        Dim sngWidth As Single = (r.Width - m_sngSlantX) / Math.Max(m_lngNumX - 1, 1)
        ' The depth is split into n + 1 rows, and each series gets one row of stepX by stepY.
        Dim stepX As Single = m_sngSlantX / (n + 1), stepY As Single = m_sngSlantY / (n + 1)
        Dim dblMin, dblRange As Double
        m_VerticalScale(dblMin, dblRange)
        Dim h As Single = r.Height - m_sngSlantY
        m_DrawGrid3d_Start(r, sngWidth, blnStacked)
        Dim c1, c2, c3, c4 As Color
        For s As Integer = n To 0 Step -1
            Dim data As ArrayList = If(blnStacked, m_arrSeriesAcum(s), m_arrSeries(s))
            ' Series s sits n - s + 1 rows back. For example, with a SlantX of 30 and 3 series,
            ' the last one starts at r.Left + 20 and series 0 at r.Left. Each band reaches one
            ' step further back, so the last series touches the back wall.
            Dim x0 As Single = r.Left + m_sngSlantX - (n - s + 1) * stepX
            ' The baseline of the row is value 0, or the bottom when min ≥ 0. It is lowered by the
            ' row's depth like the points.
            Dim yBase As Single = CSng(r.Bottom - m_sngSlantY + (n - s + 1) * stepY - If(dblMin < 0, -dblMin, 0) / dblRange * h)
            Dim points As New List(Of PointF), items As New List(Of Integer)
            For j As Integer = 0 To data.Count - 1
                If data(j) Is Nothing Then Continue For
                ' The points sit on the slot edges, from x0 to x0 + (NumX - 1) × sngWidth.
                points.Add(New PointF(x0 + j * sngWidth, CSng(r.Bottom - m_sngSlantY + (n - s + 1) * stepY - (CDbl(data(j)) - dblMin) / dblRange * h)))
                items.Add(j)
            Next
            If points.Count < 2 Then Continue For
            ' The ramp is taken from item 0, so each series gets one set of colours.
            m_CalculateColorRampFromItem(s, 0, c1, c2, c3, c4, False, 0.2!)
            ' The edge as a polyline: the spline flattened, or the points themselves.
            Dim edge As PointF() = points.ToArray()
            If blnSpline Then
                Dim curve As New GraphicsPath
                curve.AddCurve(edge)
                ' Flattening turns the curve into many short straight lines. The band and the
                ' front face can then be built from its points.
                curve.Flatten()
                edge = curve.PathPoints
            End If
            If blnFilled Then
                Dim front As New List(Of PointF)(edge)
                ' The front face closes the edge down to the row's baseline.
                front.Add(New PointF(edge(edge.Length - 1).X, yBase))
                front.Add(New PointF(edge(0).X, yBase))
                _g.FillPolygon(New SolidBrush(c1), front.ToArray())
                _g.DrawPolygon(New Pen(c3), front.ToArray())
            End If
            If blnSpline Then
                ' One band along the whole curve, so its many short pieces show no seams.
                Dim band As New List(Of PointF)(edge)
                For k As Integer = edge.Length - 1 To 0 Step -1
                    ' The top edge is added back in reverse, shifted one step back, to form a
                    ' ribbon.
                    band.Add(New PointF(edge(k).X + stepX, edge(k).Y - stepY))
                Next
                _g.FillPolygon(New SolidBrush(c2), band.ToArray())
                _g.DrawPolygon(New Pen(c3), band.ToArray())
            Else
                For k As Integer = 1 To edge.Length - 1
                    ' For straight edges, each segment from the previous point to the current one
                    ' is drawn by Line3dRenderer.
                    Dim seg As New Line3dRenderer(_g, RectangleF.FromLTRB(edge(k - 1).X, edge(k - 1).Y, edge(k).X, edge(k).Y), stepX, stepY, r, c2, c3)
                Next
            End If
            ' The captions sit on the drawn points and show the raw series values, even for
            ' stacked styles.
            m_AddPointCaptions(s, points, items, m_arrSeries(s))
        Next
        ' The baseline plane goes over the series, then the box front edges and the axes close the
        ' box.
        m_DrawGrid3d_End(r)
        m_DrawGrid3d_Box(r)
    End Sub

#End Region

#Region "Additional calculations over vertical charts"

    ''' <summary>
    ''' Draws m_arrCalculation (one value per point of series 0) as a line or spline: over the item
    ''' slots, or at the X of each point of series 0 for X/Y and date-time charts.
    ''' </summary>
    Private Sub m_DrawCalculationLine(ByVal r As Rectangle, ByVal blnSpline As Boolean)
        If m_arrCalculation Is Nothing Then Exit Sub
        Dim dblMin, dblRange As Double
        ' The same scale as the chart is used, so on stacked styles the calculation is drawn
        ' against the totals.
        m_VerticalScale(dblMin, dblRange)
        Dim points As New List(Of PointF)
        Dim intKind As Integer = m_XAxisKind()
        For i As Integer = 0 To UBound(m_arrCalculation)
            ' Double.MinValue marks an item with no calculated value, and that item is skipped.
            If m_arrCalculation(i) = Double.MinValue Then Continue For
            Dim x As Single
            Select Case intKind
                ' Index i of the calculation is matched to point i of series 0, and the X comes
                ' from that point.
                Case 1 : x = CSng(r.Left + (m_arrSeries(0)(i)(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width)
                ' A date's X is its share of the axis date span in ticks. The span is at least 1
                ' tick.
                Case 2 : x = CSng(r.Left + (CDate(m_arrSeries(0)(i)(0)).Ticks - m_XAxisMinDateTime.Ticks) / Math.Max(m_XAxisMaxDateTime.Ticks - m_XAxisMinDateTime.Ticks, 1) * r.Width)
                Case Else : x = CSng(r.Left + (i + 0.5) * r.Width / Math.Max(m_lngNumX, 1))
            End Select
            points.Add(New PointF(x, CSng(r.Bottom - (m_arrCalculation(i) - dblMin) / dblRange * r.Height)))
        Next
        If points.Count < 2 Then Exit Sub
        ' On X/Y and date axes, the points are sorted by X so the line does not run back on
        ' itself. Item slots are already in order.
        If intKind <> 0 Then points.Sort(Function(a, b) a.X.CompareTo(b.X))
        m_DrawOpenLine(m_CalculationLineStyle, points.ToArray(), blnSpline)
    End Sub

    Private Sub m_DrawOpenLine(ByVal pen As Pen, ByVal points() As PointF, ByVal blnSpline As Boolean)
        Dim path As New GraphicsPath
        ' AddCurve draws a cardinal spline through every point. Otherwise the points are joined by
        ' straight lines.
        If blnSpline Then path.AddCurve(points) Else path.AddLines(points)
        _g.DrawPath(pen, path)
    End Sub

    ''' <summary>
    ''' The average entry points only choose between straight and spline. m_DrawCalculationLine
    ''' picks the X placement from the style.
    ''' </summary>
    Private Sub m_DrawCalculationAverageVertical(ByVal r As Rectangle)
        m_DrawCalculationLine(r, False)
    End Sub

    Private Sub m_DrawCalculationAverageSplineVertical(ByVal r As Rectangle)
        m_DrawCalculationLine(r, True)
    End Sub

    Private Sub m_DrawCalculationAverage2D(ByVal r As Rectangle)
        m_DrawCalculationLine(r, False)
    End Sub

    Private Sub m_DrawCalculationAverageSpline2D(ByVal r As Rectangle)
        m_DrawCalculationLine(r, True)
    End Sub

    ''' <summary>
    ''' Date-time charts need no separate code, because m_XAxisKind sends them to the date branch.
    ''' </summary>
    Private Sub m_DrawCalculationAverageScatterDateTime(ByVal r As Rectangle)
        m_DrawCalculationLine(r, False)
    End Sub

    Private Sub m_DrawCalculationAverageSplineScatterDateTime(ByVal r As Rectangle)
        m_DrawCalculationLine(r, True)
    End Sub

#End Region

End Class
