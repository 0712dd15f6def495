Option Strict Off

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl

#Region "Variables"

#Region "Graph variables"

    'Formatting static parameters
    'Internal use

    'Public effect parameters

    'Formatting parameters

#End Region

#Region "Graph-specific variables"
    ' Gauge graph
    ' Gantt graph
#End Region

#End Region


    '*****************************Histogram and Gauge parameters*****************************

    ' Gauge graph

    Private f As Object


    Private Sub m_RefreshGraphGauge(ByRef r As Rectangle)
        m_rectChart = r
        If Not m_arrSeries Is Nothing Then
            'Redefining the range of the gauge graph
            m_vcc = New ValueCaptionRenderer(_g, False, m_dblShowValuesMin, m_dblShowValuesMax)
            If Not m_GridBackgroundImage Is Nothing Then
                If m_GridBackgroundImageTransparency > 0 Then
                    ' The matrix scales only alpha. A value of 40 keeps 60% of each pixel's alpha,
                    ' so larger values draw the image more transparent.
                    Dim ptsArray()() As Single = {New Single() {1, 0, 0, 0, 0}, _
                    New Single() {0, 1, 0, 0, 0}, _
                    New Single() {0, 0, 1, 0, 0}, _
                    New Single() {0, 0, 0, 1 - m_GridBackgroundImageTransparency / 100, 0}, _
                  New Single() {0, 0, 0, 0, 1}}
                    Dim clrMatrix As New ColorMatrix(ptsArray)
                    Dim imgAttributes As New ImageAttributes
                    imgAttributes.SetColorMatrix(clrMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)

                    _g.g.DrawImage(m_GridBackgroundImage, r, 0, 0, m_GridBackgroundImage.Width, m_GridBackgroundImage.Height, GraphicsUnit.Pixel, imgAttributes)
                Else '( and with image parameter scaled to area being sized)
                    _g.g.DrawImage(m_GridBackgroundImage, r)
                End If
            End If
            Dim intCellsAcross, intCellsDown As Integer
            Dim x1, y1 As Integer
            Dim newRect As Rectangle
            'We determine how many rows and lines the gauge has to be splitted in
            Select Case m_arrSeries.Length
                Case 1
                    intCellsDown = 1
                    intCellsAcross = 1
                Case 2
                    intCellsDown = 1
                    intCellsAcross = 2
                Case 3, 4
                    intCellsDown = 2
                    intCellsAcross = 2
                Case 5, 6
                    intCellsDown = 2
                    intCellsAcross = 3
                Case 7, 8, 9
                    intCellsDown = 3
                    intCellsAcross = 3
                Case Else
                    intCellsDown = 3
                    intCellsAcross = 4
            End Select
            ' x1 is the width and y1 the height of one cell. With 5 series that gives 3 across by
            ' 2 down, and the sixth cell stays empty.
            x1 = CType(CDbl(r.Width) / CDbl(intCellsAcross), Integer)
            y1 = CType(CDbl(r.Height) / CDbl(intCellsDown), Integer)
            Dim gaugeIndex As Integer = 0
            ' The grid never has more than 3 x 4 = 12 cells, so only the first twelve series get a
            ' gauge.
            For i As Integer = 0 To intCellsDown - 1
                For j As Integer = 0 To intCellsAcross - 1
                    If gaugeIndex < m_arrSeries.Length Then
                        ' Each cell is inset by m_GaugeMarginFactor of its size on every side. A
                        ' 300 px wide cell with factor 0.1 starts 30 px in and is 240 px wide.
                        newRect = New Rectangle(r.Left + j * x1 + x1 * m_GaugeMarginFactor, r.Top + i * y1 + y1 * m_GaugeMarginFactor, x1 * (1 - m_GaugeMarginFactor * 2), y1 * (1 - m_GaugeMarginFactor * 2))
                        m_DrawGaugeGraph(newRect, gaugeIndex)
                        gaugeIndex += 1
                    End If
                Next
            Next
            ' This runs after all gauges, so the highlight is drawn over them.
            m_vcc.HighlightSelection(Me)
        End If
    End Sub

    Private Sub m_DrawGaugeGraph(ByVal r As Rectangle, ByVal seriesIndex As Integer)
        'First, we handle the different vars necessary to the function
        Dim bkColor, ctrColor, shwColor, lghtColor As Color
        Dim path As Drawing2D.GraphicsPath
        Dim bckBrush As Drawing2D.PathGradientBrush

        Try
            Dim caption As String
            Dim captionH As Integer
            If Not m_GaugeTitles Is Nothing Then
                If UBound(m_GaugeTitles) >= seriesIndex Then
                    caption = m_GaugeTitles(seriesIndex)
                    captionH = CType(_g.MeasureString(caption, m_GaugeTitlesFont).Height, Integer)
                    Dim sf As New StringFormat
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                    Dim captionRect As New Rectangle(r.Left, r.Top, r.Width, captionH)
                    _g.DrawString(caption, m_GaugeTitlesFont, New SolidBrush(Color.Black), captionRect, sf)
                    ' The title's height plus 5 px comes off the top, leaving the rest for the
                    ' dial.
                    r = New Rectangle(r.X, r.Y + captionH + 5, r.Width, r.Height - captionH - 5)
                End If
            End If

            ' The rectangle is squared on its shorter side and centred along the longer one, so
            ' the ellipses are circles. A 200 x 120 area becomes 120 x 120, starting 40 px in.
            If r.Width > r.Height Then
                r = New Rectangle(r.Left + r.Width / 2 - r.Height / 2, r.Top, r.Height, r.Height)
            Else
                r = New Rectangle(r.Left, r.Top + r.Height / 2 - r.Width / 2, r.Width, r.Width)
            End If
            'We determine a range of colors from a base color
            m_CalculateColorRampFromColor(m_GaugeBackStyle(seriesIndex).Color, bkColor, ctrColor, shwColor, lghtColor, True)
            'We draw a shadow
            If m_blnShadow Then
                ' The shadow is offset 5 px down and right and drawn before the dial, so the dial
                ' covers all but its edge.
                Dim newShadowRect As Rectangle = System.Drawing.Rectangle.FromLTRB(r.Left + 5, r.Top + 5, r.Right + 5, r.Bottom + 5)
                _g.FillEllipse(New SolidBrush(shwColor), newShadowRect)
            End If

            path = New Drawing2D.GraphicsPath
            path.AddEllipse(r)
            bckBrush = New Drawing2D.PathGradientBrush(path)
            With bckBrush
                ' Moving the gradient centre to a quarter of the width and height places the
                ' centre colour toward the upper left.
                .CenterPoint = New PointF(CType(r.Left + r.Width / 4, Single), CType(r.Top + r.Height / 4, Single))
                .SurroundColors = New Color() {bkColor}
                .CenterColor = ctrColor            ' Give the color 
            End With
            _g.FillBubble(bckBrush, r)

            'We draw an ellipse around
            _g.DrawEllipse(m_GaugeBorderStyle(seriesIndex), r)

            'We draw range colors
            Dim startAngle, rangeAngle, startVal, endVal As Single
            If Not m_GaugeRangeColors Is Nothing Then
                If UBound(m_GaugeRangeColors) >= seriesIndex Then
                    ' GDI+ angles run clockwise from the positive x axis with y pointing down, so
                    ' 135 degrees is lower left and a 270 degree sweep ends at lower right. Bands
                    ' are laid end to end in list order from this start: only |end - start| sets
                    ' each width, not where startVal falls on the scale. With a range of 100, a
                    ' band from 0 to 25 spans 67.5 degrees.
                    startAngle = 3 * 45 'Start angle of the gauge, in degrees
                    Dim masterEllipsisW As Integer = CType(m_GaugeCentralCircleRadius(seriesIndex) * r.Width, Integer)
                    Dim masterEllipsisH As Integer = CType(m_GaugeCentralCircleRadius(seriesIndex) * r.Height, Integer)
                    Dim rangeColor As Color
                    For i As Integer = 1 To m_GaugeRangeColors(seriesIndex).Count
                        ' Each range entry is indexed as (0) start value, (1) end value, (2)
                        ' colour.
                        startVal = m_GaugeRangeColors(seriesIndex)(i - 1)(0)
                        endVal = m_GaugeRangeColors(seriesIndex)(i - 1)(1)
                        rangeColor = m_GaugeRangeColors(seriesIndex)(i - 1)(2)
                        rangeAngle = System.Math.Abs(endVal - startVal) * 270 / m_GaugesRange(seriesIndex)
                        Dim newRect, key As Rectangle
                        newRect = r
                        ' Each band's outer arc sits on a rectangle shrunk by 2.5% per side,
                        ' inside the border. Its inner arc is swept back along the central circle,
                        ' so the path closes as a ring segment. r is restored afterwards for the
                        ' next band.
                        r = New Rectangle(r.X + r.Width * 0.025, r.Y + r.Height * 0.025, r.Width * 0.95, r.Height * 0.95)
                        path = New Drawing2D.GraphicsPath
                        path.AddArc(r, startAngle, rangeAngle)
                        key = New Rectangle(r.Left + r.Width / 2 - masterEllipsisW / 2, r.Top + r.Height / 2 - masterEllipsisH / 2, masterEllipsisW, masterEllipsisH)
                        path.AddArc(key, startAngle + rangeAngle, -rangeAngle)
                        path.CloseFigure()
                        _g.FillPath(New SolidBrush(rangeColor), path)
                        r = newRect
                        startAngle += rangeAngle
                    Next

                End If
            End If
            'We draw the dividers
            Dim tickAngleStart As Single
            Dim tickAngleDivisions As Single
            ' Needles and their hot spots are drawn inside this block too, so a gauge with fewer
            ' than two dividers shows only its dial, colour bands and central circle.
            If m_GaugesDividersCount(seriesIndex) > 1 Then
                'Start angle of the gauge, in radians
                tickAngleStart = 3 * Math.PI / 4
                ' The 270 degree sweep is split into one gap fewer than the divider count. Five
                ' dividers sit 67.5 degrees apart.
                tickAngleDivisions = (3 / 2 * Math.PI) / (m_GaugesDividersCount(seriesIndex) - 1)
                For iRange As Integer = 0 To m_GaugesDividersCount(seriesIndex) - 1
                    Dim xx1, yy1, xx2, yy2 As Integer
                    Dim tickValue As Single
                    Dim lineText As String

                    xx1 = CType(r.Left + r.Width / 2 + Math.Cos(tickAngleStart) * (r.Width / 2) * 0.8, Integer)
                    yy1 = CType(r.Top + r.Height / 2 + Math.Sin(tickAngleStart) * (r.Height / 2) * 0.8, Integer)

                    ' The last label is m_GaugesMin + m_GaugesRange, so m_GaugesRange is the span
                    ' of the scale, not its maximum. With min 0, range 100 and 5 dividers the
                    ' labels read 0, 25, 50, 75, 100.
                    tickValue = m_GaugesMin(seriesIndex) + m_GaugesRange(seriesIndex) * iRange / (m_GaugesDividersCount(seriesIndex) - 1)
                    lineText = tickValue.ToString(m_GaugesNumericFormat(seriesIndex))
                    Dim textSize As SizeF
                    textSize = _g.MeasureString(lineText, m_YAxisValuesFont)
                    ' Labels on the right or lower half shift left or up by their own size, so the
                    ' text grows toward the centre rather than over the ticks.
                    If xx1 > r.Left + r.Width / 2 Then
                        xx1 -= textSize.Width
                    End If

                    If yy1 > r.Top + r.Height / 2 Then
                        yy1 -= textSize.Height
                    End If
                    _g.DrawString(lineText, m_YAxisValuesFont, New SolidBrush(m_YAxisColor), xx1, yy1)

                    ' Big ticks run from 81% to 95% of the radius. Small ticks sit halfway between
                    ' dividers and are skipped after the last one.
                    xx1 = CType(r.Left + r.Width / 2 + Math.Cos(tickAngleStart) * (r.Width / 2) * 0.81, Integer)
                    yy1 = CType(r.Top + r.Height / 2 + Math.Sin(tickAngleStart) * (r.Height / 2) * 0.81, Integer)
                    xx2 = CType(r.Left + r.Width / 2 + Math.Cos(tickAngleStart) * (r.Width / 2) * 0.95, Integer)
                    yy2 = CType(r.Top + r.Height / 2 + Math.Sin(tickAngleStart) * (r.Height / 2) * 0.95, Integer)
                    _g.DrawLine(m_GaugeBigTickStyle(seriesIndex), xx1, yy1, xx2, yy2)

                    If iRange < m_GaugesDividersCount(seriesIndex) - 1 Then
                        xx1 = CType(r.Left + r.Width / 2 + Math.Cos(tickAngleStart + tickAngleDivisions / 2) * (r.Width / 2) * 0.85, Integer)
                        yy1 = CType(r.Top + r.Height / 2 + Math.Sin(tickAngleStart + tickAngleDivisions / 2) * (r.Height / 2) * 0.85, Integer)
                        xx2 = CType(r.Left + r.Width / 2 + Math.Cos(tickAngleStart + tickAngleDivisions / 2) * (r.Width / 2) * 0.95, Integer)
                        yy2 = CType(r.Top + r.Height / 2 + Math.Sin(tickAngleStart + tickAngleDivisions / 2) * (r.Height / 2) * 0.95, Integer)
                        _g.DrawLine(m_GaugeSmallTickStyle(seriesIndex), xx1, yy1, xx2, yy2)
                    End If
                    tickAngleStart += tickAngleDivisions
                Next

                Dim gsData As IEnumerator = m_arrSeries(seriesIndex).GetEnumerator
                ' The pen is cloned so that recolouring it for the 1 px offset needle shadow
                ' leaves the shared style unchanged.
                Dim gsNeedleStyle As Pen = m_GaugeNeedleStyle(seriesIndex).Clone
                Dim gsItemIndex As Integer = -1
                'We create a shadow effect on the needle
                gsNeedleStyle.Color = m_GaugeBackStyle(seriesIndex).Color

                While gsData.MoveNext
                    Dim xx1, yy1, xx2, yy2 As Integer
                    Dim needleAngle As Single
                    gsItemIndex += 1
                    ' Same mapping as the ticks. With min 0 and range 100, a value of 50 gives
                    ' 3π/4 + 3π/4 = 3π/2, so the needle points straight up. Values outside
                    ' min..min+range are not clamped and point past the scale ends.
                    needleAngle = 3 * Math.PI / 4 + (gsData.Current - m_GaugesMin(seriesIndex)) * (3 / 2 * Math.PI) / (m_GaugesRange(seriesIndex))

                    xx1 = CType(r.Left + r.Width / 2 + Math.Cos(needleAngle) * (r.Width / 2) * m_GaugeCentralCircleRadius(seriesIndex), Integer)
                    yy1 = CType(r.Top + r.Height / 2 + Math.Sin(needleAngle) * (r.Height / 2) * m_GaugeCentralCircleRadius(seriesIndex), Integer)
                    xx2 = CType(r.Left + r.Width / 2 + Math.Cos(needleAngle) * (r.Width / 2) * 0.8, Integer)
                    yy2 = CType(r.Top + r.Height / 2 + Math.Sin(needleAngle) * (r.Height / 2) * 0.8, Integer)
                    _g.DrawLine(gsNeedleStyle, xx1 + 1, yy1 + 1, xx2 + 1, yy2 + 1)
                    _g.DrawLine(m_GaugeNeedleStyle(seriesIndex), xx1, yy1, xx2, yy2)
                    'We declare the hotspots
                    If m_blnHotSpots Then
                        ' The caption is anchored at the needle tip.
                        m_vcc.AddCaption(New ValueCaption(seriesIndex, gsItemIndex, xx2, yy2, gsData.Current))
                    End If

                End While
            End If

            'Central ellipsis
            Dim centralEllipsisRect As New Rectangle(CType(r.Left + r.Width / 2 - r.Width * m_GaugeCentralCircleRadius(seriesIndex) / 2, Integer), CType(r.Top + r.Height / 2 - r.Height * m_GaugeCentralCircleRadius(seriesIndex) / 2, Integer), CType(r.Width * m_GaugeCentralCircleRadius(seriesIndex), Integer), CType(r.Height * m_GaugeCentralCircleRadius(seriesIndex), Integer))
            Dim path2 As Drawing2D.GraphicsPath
            Dim ctrBckBrush As Drawing2D.PathGradientBrush
            m_CalculateColorRampFromColor(m_GaugeCentralCircleBackStyle(seriesIndex).Color, bkColor, ctrColor, shwColor, lghtColor, True)
            path2 = New Drawing2D.GraphicsPath
            path2.AddEllipse(centralEllipsisRect)
            ctrBckBrush = New Drawing2D.PathGradientBrush(path2)
            With ctrBckBrush
                .CenterPoint = New PointF(CType(centralEllipsisRect.Left + centralEllipsisRect.Width / 4, Single), CType(centralEllipsisRect.Top + centralEllipsisRect.Height / 4, Single))
                .SurroundColors = New Color() {bkColor}
                .CenterColor = ctrColor            ' Give the color 
            End With
            _g.FillBubble(ctrBckBrush, centralEllipsisRect)
            _g.DrawEllipse(m_GaugeCentralCircleBorderStyle(seriesIndex), centralEllipsisRect)

        Catch ex As Exception
            ' We probably have made a zoom so the drawing could just not be in the rectangle
        End Try
    End Sub

#Region "Gantt related stuff"

    Private Sub m_DrawGanttGraph(ByVal r As Rectangle)
        Dim clrTop, clrBottom, clrTopShadow, clrBottomShadow As Color
        Dim valueA, xx1 As Single
        Dim seriesPos, ganttItemPos As Integer
        Dim t As Single
        Dim ganttTicks As Long = m_XAxisMaxDateTime.Ticks - m_XAxisMinDateTime.Ticks

        If m_lngNumX = 0 Then Exit Sub

        Dim seriesCount As Integer = UBound(m_arrSeries)
        Dim ganttItemCount As Long = m_arrItemsLegend.Length
        ' Each item of every series gets its own row, and seriesPos keeps counting across series.
        ' m_arrItemsLegend therefore needs one entry per item over all series. With 200 px and 4
        ' items, rows are 50 px high and bars are 40 px high, with a 5 px margin above and below.
        Dim ganttHeight As Single = r.Height / ganttItemCount
        Dim ganttShadowDepth As Single = ganttHeight * 0.1

        seriesPos = 0
        For i As Integer = 0 To seriesCount
            ganttItemPos = 0
            For Each data As Object In m_arrSeries(i)
                Try
                    ' A non-array item ends the whole drawing, including the remaining series and
                    ' the today marker, not just this item.
                    If Not IsArray(data) Then Exit Sub
                    ' Each item is a flat array of triples: start date, end date, progress
                    ' fraction.
                    For j As Integer = 0 To UBound(data) Step 3
                        Me.m_CalculateColorRampFromItem(i, ganttItemPos, clrTop, clrBottom, clrTopShadow, clrBottomShadow, True, 0.2F)
                        ' xx1 is the top of this item's row; every item of every series has its own
                        ' row.
                        xx1 = r.Top + seriesPos * ganttHeight
                        'We calculate positions coherent with the beginning and end time
                        valueA = CType((data(j).Ticks - m_XAxisMinDateTime.Ticks) / ganttTicks * r.Width + r.Left, Single) 'save value to variable for speed
                        t = CType((data(j + 1).Ticks - m_XAxisMinDateTime.Ticks) / ganttTicks * r.Width + r.Left, Single) 'save value to variable for speed

                        'If end time is the same time as start of next segment or last segment of track, 
                        'then adjust end time by 1
                        'NOTE: If this isn't done, the rectangle disappears, as the width = 0 as 
                        '      start time = end time
                        If t <= valueA Then
                            t = valueA + 1
                        ElseIf t < valueA + 1 Then
                            t = t + 1
                        End If

                        'Draw the new rectangle based on calculated values
                        Dim rect As New Rectangle(CType(valueA, Integer), CType(xx1 + ganttShadowDepth, Integer), CType(t - valueA, Integer), CType(ganttHeight - ganttShadowDepth * 2, Integer))
                        'Draw Shadow, if needed
                        'NOTE: If this isn't done, then if shadow is on, then all the shadows are drawn first giving the appearance
                        '      that the shadow overlays the others. By doing this, it allows the other rectangles to mask the shadow of others
                        Me.m_DrawRectShadow(rect, clrTopShadow, clrBottomShadow)
                    Next
                Catch ex As Exception
                    'On error, skip this item
                Finally
                    ganttItemPos += 1
                    seriesPos += 1
                End Try
            Next
        Next

        ' Second pass. Every shadow is already drawn, so bars and progress lines cover the shadows
        ' of neighbouring rows.
        seriesPos = 0
        For i As Integer = 0 To seriesCount
            ganttItemPos = 0
            For Each data As Object In m_arrSeries(i)
                Try
                    If Not IsArray(data) Then Exit Sub
                    For j As Integer = 0 To UBound(data) Step 3
                        Me.m_CalculateColorRampFromItem(i, ganttItemPos, clrTop, clrBottom, clrTopShadow, clrBottomShadow, True, 0.2F)
                        xx1 = r.Top + seriesPos * ganttHeight
                        valueA = CType((data(j).Ticks - m_XAxisMinDateTime.Ticks) / ganttTicks * r.Width + r.Left, Single) 'save value to variable for speed
                        t = CType((data(j + 1).Ticks - m_XAxisMinDateTime.Ticks) / ganttTicks * r.Width + r.Left, Single) 'save value to variable for speed
                        'If end time is the same time as start of next segment or last segment of track, 
                        'then adjust end time by 1
                        'NOTE: If this isn't done, the rectangle disappears, as the width = 0 as 
                        '      start time = end time
                        If t <= valueA Then
                            t = valueA + 1
                        ElseIf t < valueA + 1 Then
                            t = t + 1
                        End If

                        Dim rect As New Rectangle(CType(valueA, Integer), CType(xx1 + ganttShadowDepth, Integer), CType(t - valueA, Integer), CType(ganttHeight - ganttShadowDepth * 2, Integer))
                        _g.FillRectangle(New LinearGradientBrush(rect, clrTop, clrBottom, LinearGradientMode.Horizontal), rect)
                        'Draw Rectangle Outline, if needed
                        _g.DrawRectangle(Me.m_arrSeriesBorderStyle(i), rect)

                        ' Progress is capped at 1 and only values above 0 draw. On a 120 px bar,
                        ' 0.25 gives a 30 px black line centred in the bar, 2 × ganttShadowDepth
                        ' thick.
                        Dim utilizationProgress As Single = Math.Min(data(j + 2), 1)
                        'Draw the utilization line
                        If utilizationProgress > 0 Then
                            Dim progressWidth As Single = (t - valueA) * utilizationProgress
                            Dim rectProgress As New Rectangle(CType(valueA, Integer), CType(xx1 + ganttHeight / 2 - ganttShadowDepth, Integer), CType(progressWidth, Integer), CType(ganttShadowDepth * 2, Integer))
                            _g.FillRectangle(New SolidBrush(Color.Black), rectProgress)
                        End If

                        'We handle hot spots : fortunately, time complexity isn't too hard :-)
                        If m_blnShowValues Or m_blnHotSpots Then
                            Dim cap1 As New ValueCaption(i, ganttItemPos, (valueA + t) / 2, xx1 + ganttHeight / 2, utilizationProgress.ToString(Me.m_strValuesFormat))
                            cap1.AddZoneRectangle(rect)
                            m_vcc.AddCaption(cap1)
                        End If

                        'Update the label under the graph with the data point info
                        If Not Me.m_caption Is Nothing Then
                            ' Only a bar containing the caption's point rewrites its text. When
                            ' bars overlap there, the last one drawn wins.
                            If rect.Contains(Me.m_caption.X, Me.m_caption.Y) Then
                                ' The row label is indexed by seriesPos, which is the row, not the
                                ' series. The start date always uses the short date pattern, while
                                ' the end date uses m_HotSpotDateTimeFormat.
                                Me.m_caption.Caption = Me.m_arrItemsLegend(seriesPos) & ": " & CDate(data(j)).ToString("d") & "-" & CDate(data(j + 1)).ToString(Me.m_HotSpotDateTimeFormat) _
                                                        & " (" & utilizationProgress.ToString("p0") & ")"
                            End If
                        End If

                    Next
                Catch ex As Exception
                    'On error, skip this item
                Finally
                    ganttItemPos += 1
                    seriesPos += 1
                End Try

            Next
        Next

        ' The marker uses the same date-to-x mapping as the bars and is drawn only when today lies
        ' within the axis.
        If m_GanttTodayDate >= m_XAxisMinDateTime And m_GanttTodayDate <= m_XAxisMaxDateTime Then
            xx1 = CType((m_GanttTodayDate.Ticks - m_XAxisMinDateTime.Ticks) / ganttTicks * r.Width + r.Left, Single)

            'If it is a surface, fill the area before today with the surface brush
            If m_blnSurface Then
                ' This is filled after the bars, so it lies over them from the left edge up to
                ' today.
                _g.FillRectangle(m_SurfaceBrushStyle, New RectangleF(CType(r.Left, Single), CType(r.Top, Single), xx1 - r.Left, CType(r.Height, Single)))
            End If
            _g.DrawLine(New Pen(Color.Black, 2), xx1, CType(r.Top, Single), xx1, CType(r.Bottom, Single))

            'Define/add Today anchor
            Dim TAformat As New StringFormat
            TAformat.FormatFlags = StringFormatFlags.DirectionVertical
            Dim TAsize As SizeF = _g.MeasureString(m_GanttTodayLabel, m_YAxisTitleFont)
            ' The label box sits left of the today line, offset by the text height plus 10 px.
            Dim rectLabel As New RectangleF(xx1 - TAsize.Height - 10, CType(r.Top, Single), TAsize.Width + 10, TAsize.Height + 10)

            ' Text laid out with DirectionVertical reads top to bottom. Turning it 180 degrees
            ' about the label box makes it read bottom to top. The second translation puts the
            ' rotated box back in place, which is why width and height are swapped below.
            _g.TranslateTransform(rectLabel.Left, rectLabel.Top)
            _g.RotateTransform(180) 'Rotate VBox around its center
            _g.TranslateTransform(-rectLabel.Height, -rectLabel.Width)
            rectLabel = New RectangleF(0, 0, rectLabel.Height, rectLabel.Width)
            _g.DrawString(m_GanttTodayLabel, Me.m_YAxisTitleFont, New SolidBrush(Me.m_YAxisColor), rectLabel, TAformat)

            'Rotates text by reseting transformation matrix, translate x,y, rotate text the rotate degree, then reset back
            _g.ResetTransform()
        End If

    End Sub


#End Region

End Class
