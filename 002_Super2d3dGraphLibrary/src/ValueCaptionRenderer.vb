''' <summary>
''' Collects value captions (labels for chart data points) whose numbers fall inside a fixed range,
''' tracks the highest and lowest accepted value, and draws the labels on a CustomGraphics surface
''' in one of several placement styles. Captions are added one at a time with AddCaption before
''' Render, HighlightSelection, HitTest or GetByItemIndex walk the same collection. With smart
''' placement, Render first runs up to 50 passes that push overlapping labels apart, then restores
''' the pass layout with the fewest overlaps before drawing. The private collision and safe-move
''' helpers serve only that placement loop.
''' </summary>
<System.ComponentModel.Description("Esta clase proporciona funcionalidad para la colección de etiquetas y su renderizado según parámetros de estilo establecidos.")>
Public Class ValueCaptionRenderer
    ''' <summary>
    ''' A VB Collection, so every index loop in this class runs from 1 to Count.
    ''' </summary>
    Private m_colVC As New Collection
    ''' <summary>
    ''' Centered both ways, so every DrawString call centers the text inside the rectangle it is
    ''' given.
    ''' </summary>
    Private m_sf As New StringFormat
    Private m_locStyle As STYLECAPTIONLOCATION
    ''' <summary>
    ''' Seeded with extreme Single values so that the first accepted caption sets both m_dblMax and
    ''' m_dblMin; Render compares against these for MarkHighest and MarkLowest.
    ''' </summary>
    Private m_dblMax As Double = Single.MinValue
    Private m_dblMin As Double = Single.MaxValue
    Private m_blnHorizontalChart As Boolean = False
    Private _g As CustomGraphics
    ''' <summary>
    ''' Inclusive value window for AddCaption; the constructor always overwrites these defaults.
    ''' </summary>
    Private m_dblMinValue As Double = Double.MinValue
    Private m_dblMaxValue As Double = Double.MaxValue



    Public Sub New(ByVal g As CustomGraphics, ByVal blnHorizontalChart As Boolean, ByVal minValue As Double, ByVal maxValue As Double)
        m_blnHorizontalChart = blnHorizontalChart
        m_dblMinValue = minValue
        m_dblMaxValue = maxValue
        _g = g
        m_sf.Alignment = StringAlignment.Center
        m_sf.LineAlignment = StringAlignment.Center
    End Sub

    ''' <summary>
    ''' Captions outside the window are dropped and do not affect max or min; with a window of 0 to
    ''' 100, a value of 100 is kept and -1 is discarded.
    ''' </summary>
    Public Sub AddCaption(ByVal vc As ValueCaption)

        ' Create VC only if Value is within the Min/Max Range
        ' (m_dblMinValue To m_dblMaxValue)
        If vc.ValueNumeric >= m_dblMinValue And _
           vc.ValueNumeric <= m_dblMaxValue Then
            m_colVC.Add(vc)

            If vc.ValueNumeric > m_dblMax Then m_dblMax = vc.ValueNumeric
            If vc.ValueNumeric < m_dblMin Then m_dblMin = vc.ValueNumeric
        End If

    End Sub

    ''' <summary>
    ''' Returns 0 when the two labels do not overlap, otherwise a distance large enough to separate
    ''' them plus 5 px; yDisp shifts only vc1 vertically, so a move can be tested before it is made.
    ''' Measured sizes are cached in each caption, and widths are padded by 10 %. Example: both
    ''' heights 20, vc1.Y 100 and vc2.Y 105 give rect1 90..110 and rect2 95..115, so the two gaps
    ''' are 15 and 25, and the result is 25 + 5 = 30.
    ''' </summary>
    Private Function m_intCollide(ByRef vc1 As ValueCaption, ByRef vc2 As ValueCaption, ByRef strValueFormat As String, ByRef fnt As Font, ByRef yDisp As Integer) As Integer
        Dim intW1, intW2, intH1, intH2, r As Integer
        Dim rect1, rect2 As RectangleF
        If vc1.Size = Nothing Then vc1.Size = _g.MeasureString(vc1(strValueFormat), fnt)
        intW1 = vc1.Size.Width * 1.1 : intH1 = vc1.Size.Height
        rect1 = New Rectangle(vc1.X - intW1 / 2, vc1.Y - intH1 / 2 + yDisp, intW1, intH1)
        If vc2.Size = Nothing Then vc2.Size = _g.MeasureString(vc2(strValueFormat), fnt)
        intW2 = vc2.Size.Width * 1.1 : intH2 = vc2.Size.Height
        rect2 = New RectangleF(vc2.X - intW2 / 2, vc2.Y - intH2 / 2, intW2, intH2)
        If rect2.IntersectsWith(rect1) Then
            intH1 = Math.Abs(rect1.Bottom - rect2.Top)
            intW1 = Math.Abs(rect2.Bottom - rect1.Top)
            If intW1 > intH1 Then intH1 = intW1
            r = intH1 + 5
        Else
            r = 0
        End If
        Return r
    End Function

    ''' <summary>
    ''' Reports whether the caption at vcIndex, shifted by yDisp, clears every other caption; the
    ''' Integer from m_intCollide is read as a Boolean, so any nonzero distance counts as a
    ''' collision and ends the scan.
    ''' </summary>
    Private Function m_blnSafeMove(ByRef vcIndex As Integer, ByRef strValueFormat As String, ByRef fnt As Font, ByRef yDisp As Integer) As Boolean
        Dim i As Integer
        For i = 1 To m_colVC.Count
            If i <> vcIndex Then
                If m_intCollide(m_colVC.Item(vcIndex), m_colVC.Item(i), strValueFormat, fnt, yDisp) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Hands out the live collection itself, so callers see and can change the same captions this
    ''' class renders.
    ''' </summary>
    Public ReadOnly Property ValueCaptions() As Object
        Get
            Return m_colVC
        End Get
    End Property

    ''' <summary>
    ''' Pairs each selected item with captions by series and item index; captions with a bar
    ''' rectangle get their outline path drawn, point captions get a filled disc with a black
    ''' border. With PointSize 8 the disc is 10 x 10 and starts 5 px left of and above the hotspot.
    ''' </summary>
    Public Sub HighlightSelection(ByVal chart As Super2d3dGraph)
        Dim vc, itm As ValueCaption
        For Each itm In chart.ItemsSelected
            For Each vc In m_colVC
                If itm.seriesIndex = vc.seriesIndex And itm.itemIndex = vc.itemIndex Then
                    ' A nonzero width converts to True, marking an area (bar) caption.
                    If vc.RECT.Width Then
                        _g.DrawPath(chart.HotSpotOutlineStyle, vc.PATH)
                    Else
                        Using brHot As New SolidBrush(chart.HotSpotOutlineStyle.Color)
                            _g.FillEllipse(brHot, _
                                New Rectangle(vc.X_HotSpot - chart.PointSize / 2 - 1, _
                                              vc.Y_HotSpot - chart.PointSize / 2 - 1, _
                                              chart.PointSize + 2, chart.PointSize + 2))
                        End Using
                        Using pnHot As New Pen(Color.Black)
                            _g.DrawEllipse(pnHot, _
                                New Rectangle(vc.X_HotSpot - chart.PointSize / 2 - 1, _
                                            vc.Y_HotSpot - chart.PointSize / 2 - 1, _
                                            chart.PointSize + 2, chart.PointSize + 2))
                        End Using
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Optionally runs the smart placement loop, then draws every caption with non-empty text in
    ''' the chart's location style, colors and caption style.
    ''' </summary>
    Public Sub Render(ByVal blnShowDisplacementLine As Boolean, ByVal rectChart As Rectangle, ByVal itemsSelected As ArrayList, ByRef chart As Super2d3dGraph)
        Dim i, j, r As Integer
        Dim vc, vc2 As ValueCaption
        Dim rectF As RectangleF
        Dim s As SizeF
        Dim intTimes As Integer
        Dim strValue As String
        Dim f As Font
        Dim intMinOverlapCount As Integer = Integer.MaxValue
        Dim intOverlaps As Integer
        Dim colCalc As Collection
        Dim w, h As Single
        Dim blnHorizontalTextToggle As Boolean
        Dim blnOverlapFound As Boolean
        Dim px As Single = 0
        Dim c1, c2 As Color
        Dim rndSq As RoundedRectangle
        Dim rFshadow As RectangleF
        ' Dashed pen for the lines that join a displaced label to its data point.
        Dim pnHotSpot As New Pen(Color.Black)
        pnHotSpot.DashStyle = Drawing2D.DashStyle.Dash

        ' Pie charts cannot place values inside bars, so the chart's own setting is switched to
        ' smart placement, and the change stays on the chart after this call.
        If chart.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE And chart.IsPie Then
            chart.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
        End If


        If chart.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT Then
            intTimes = 0
            f = New Font(chart.ValuesFont, FontStyle.Regular)
            ' Height of one text line, used as the bottom margin that labels may not enter.
            h = _g.MeasureString("0", f).Height
            Do
                intOverlaps = 0
                colCalc = New Collection
                blnOverlapFound = False
                intTimes += 1
                For i = 1 To m_colVC.Count
                    ' Snapshot of each position at the start of the pass; the best pass is chosen
                    ' from these snapshots, not from the moved positions.
                    m_colVC.Item(i).X_OLD = m_colVC.Item(i).X
                    m_colVC.Item(i).Y_OLD = m_colVC.Item(i).Y
                Next

                ' Each pair is compared once with j > i, so the outer loop stops one short of the
                ' end.
                For i = 1 To m_colVC.Count - 1
                    vc = m_colVC.Item(i)
                    strValue = vc.Item(chart.ValuesFormat)
                    ' An optional caption template per collection index, where "$$" is replaced by
                    ' the formatted value; an empty result means the label is skipped.
                    If chart.ValuesCaptions.Length > i Then
                        strValue = chart.ValuesCaptions(i).Replace("$$", strValue)
                    End If
                    If Not strValue = "" Then

                        ' Above the plot the label is sent downward; too close to the bottom it is
                        ' clamped up and sent upward.
                        If vc.Y < rectChart.Top Then
                            vc.sngYDisplacementDirection = 1
                        ElseIf vc.Y > rectChart.Bottom - h Then
                            ' Example: Bottom 400, h 14 and PointSize 6 put the label at Y 375.
                            vc.Y = rectChart.Bottom - h - chart.PointSize - 5
                            vc.sngYDisplacementDirection = -1
                        End If

                        For j = i + 1 To m_colVC.Count
                            vc2 = m_colVC.Item(j)
                            r = m_intCollide(vc, vc2, chart.ValuesFormat, f, 0)
                            If r <> 0 Then
                                intOverlaps = intOverlaps + 1
                                blnOverlapFound = True

                                ' Tries in order: move vc down if its direction is down and the
                                ' move is clear, move vc2 up if its direction is up and clear,
                                ' otherwise force vc to move. Both operands of And are evaluated,
                                ' so the safe-move check runs even when the direction test fails.
                                If vc.sngYDisplacementDirection > 0 And m_blnSafeMove(i, chart.ValuesFormat, f, r) Then
                                    vc.MoveTo(vc.X, vc.Y + r)
                                    vc.ShowDisplacementLine = True
                                    ' After any move, X is clamped to the plot area and the
                                    ' vertical direction is re-evaluated against the top and
                                    ' bottom bounds.
                                    If vc.X < rectChart.Left Then
                                        vc.X = rectChart.Left
                                    ElseIf vc.X > rectChart.Right Then
                                        vc.X = rectChart.Right
                                    End If
                                    If vc.Y < rectChart.Top Then
                                        vc.sngYDisplacementDirection = 1
                                    ElseIf vc.Y > rectChart.Bottom - h Then
                                        vc.Y = rectChart.Bottom - h - chart.PointSize - 5
                                        vc.sngYDisplacementDirection = -1
                                    End If
                                ElseIf m_colVC(j).sngYDisplacementDirection < 0 And m_blnSafeMove(j, chart.ValuesFormat, f, -r) Then
                                    m_colVC(j).MoveTo(m_colVC(j).x, m_colVC(j).Y - r)
                                    m_colVC(j).ShowDisplacementLine = True
                                    If m_colVC(j).X < rectChart.Left Then
                                        m_colVC(j).X = rectChart.Left
                                    ElseIf m_colVC(j).X > rectChart.Right Then
                                        m_colVC(j).X = rectChart.Right
                                    End If
                                    If m_colVC(j).Y < rectChart.Top Then
                                        m_colVC(j).sngYDisplacementDirection = 1
                                    ElseIf m_colVC(j).Y > rectChart.Bottom - h Then
                                        m_colVC(j).Y = rectChart.Bottom - h - chart.PointSize - 5
                                        m_colVC(j).sngYDisplacementDirection = -1
                                    End If
                                Else
                                    ' Rnd returns values in [0, 1), so the horizontal nudge is
                                    ' under 10 px in the label's X direction and 0 when that
                                    ' direction is zero.
                                    px = 0
                                    If vc.sngXDisplacementDirection > 0 Then
                                        px = Rnd() * 10
                                    ElseIf vc.sngXDisplacementDirection < 0 Then
                                        px = -(Rnd() * 10)
                                    End If
                                    ' A zero or negative vertical direction moves the label up.
                                    If vc.sngYDisplacementDirection > 0 Then
                                        vc.MoveTo(vc.X + px, vc.Y + r)
                                    Else
                                        vc.MoveTo(vc.X + px, vc.Y - r)
                                    End If
                                    vc.ShowDisplacementLine = True
                                    If vc.X < rectChart.Left Then
                                        vc.X = rectChart.Left
                                    ElseIf vc.X > rectChart.Right Then
                                        vc.X = rectChart.Right
                                    End If
                                    If vc.Y < rectChart.Top Then
                                        vc.sngYDisplacementDirection = 1
                                    ElseIf vc.Y > rectChart.Bottom - h Then
                                        vc.Y = rectChart.Bottom - h - chart.PointSize - 5
                                        vc.sngYDisplacementDirection = -1
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' Strictly fewer overlaps replaces the record; the first pass always does, because
                ' the minimum starts at Integer.MaxValue.
                If intOverlaps < intMinOverlapCount Then
                    intMinOverlapCount = intOverlaps
                    For j = 1 To m_colVC.Count
                        m_colVC.Item(j).X_BestSoFar = m_colVC.Item(j).X_Old
                        m_colVC.Item(j).Y_BestSoFar = m_colVC.Item(j).Y_Old
                    Next
                End If
            Loop While blnOverlapFound And intTimes < 50
            ' Restores the recorded snapshot. A pass that finds no overlap records positions that
            ' were not moved, so an overlap-free layout survives.
            For j = 1 To m_colVC.Count
                m_colVC.Item(j).X = m_colVC.Item(j).X_BestSoFar
                m_colVC.Item(j).Y = m_colVC.Item(j).Y_BestSoFar
            Next
            ' Disposes the measuring font; each caption below gets its own font.
            f.Dispose()

        End If

        For i = 1 To m_colVC.Count
            vc = m_colVC.Item(i)
            strValue = vc.Item(chart.ValuesFormat)
            If chart.ValuesCaptions.Length > i Then
                strValue = chart.ValuesCaptions(i).Replace("$$", strValue)
            End If
            If Not strValue = "" Then
                Select Case chart.ValuesLocationStyle
                    Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
                        ' Italic text drawn inside the bar. On vertical charts the text is
                        ' rotated, so the measured width w runs vertically. Example for a positive
                        ' bar with Top 100 and Bottom 120 and w 40: 100 + 5 + 40 exceeds 120, so
                        ' the label moves above the bar, to Top 100 - 5 - 40 = 55.
                        f = New Font(chart.ValuesFont, FontStyle.Italic)
                        s = _g.MeasureString(strValue, f)
                        w = s.Width : h = s.Height
                        If Not m_blnHorizontalChart Then
                            If vc.ValueNumeric >= 0 Then
                                If vc.RECT.Top + 5 + w > vc.RECT.Bottom Then
                                    rectF = New RectangleF(vc.X - h / 2, vc.RECT.Top - 5 - w, w, h)
                                Else
                                    rectF = New RectangleF(vc.X - h / 2, vc.RECT.Top + 5, w, h)
                                End If
                            Else
                                If vc.RECT.Bottom - 5 - w < vc.RECT.Top Then
                                    rectF = New RectangleF(vc.X - h / 2, vc.RECT.Bottom + 5, w, h)
                                Else
                                    rectF = New RectangleF(vc.X - h / 2, vc.RECT.Bottom - 5 - w, w, h)
                                End If
                            End If
                            ' Tells the end of the loop to call ResetTransform after this caption
                            ' is drawn.
                            blnHorizontalTextToggle = True
                        Else
                            ' On horizontal bars the label sits 5 px inside the end the value
                            ' grows toward and moves outside that end when it does not fit.
                            If vc.ValueNumeric >= 0 Then
                                If vc.RECT.Right - 5 - w < vc.RECT.Left Then
                                    rectF = New RectangleF(vc.RECT.Right + 5, vc.Y - h / 2, w, h)
                                Else
                                    rectF = New RectangleF(vc.RECT.Right - 5 - w, vc.Y - h / 2, w, h)
                                End If

                            Else
                                If vc.RECT.Left + 5 + w > vc.RECT.Right Then
                                    rectF = New RectangleF(vc.RECT.Left - 5 - w, vc.Y - h / 2, w, h)
                                Else
                                    rectF = New RectangleF(vc.RECT.Left + 5, vc.Y - h / 2, w, h)
                                End If
                            End If

                        End If
                    Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
                        ' The exact comparison with m_dblMax or m_dblMin selects a bold font when
                        ' marking is enabled.
                        If chart.MarkHighest And vc.ValueNumeric = m_dblMax Then
                            f = New Font(chart.ValuesFont, FontStyle.Bold)
                        ElseIf chart.MarkLowest And vc.ValueNumeric = m_dblMin Then
                            f = New Font(chart.ValuesFont, FontStyle.Bold)
                        Else
                            f = New Font(chart.ValuesFont, FontStyle.Regular)
                        End If
                        s = _g.MeasureString(strValue, f)
                        w = s.Width * 1.1 : h = s.Height
                        ' The label's bottom edge rests on (X, Y), so the text sits above its
                        ' anchor.
                        rectF = New RectangleF(vc.X - w / 2, vc.Y - h, w, h)
                        ' The leader line is drawn only for displacements over 15, and only when
                        ' the caller or the placement loop requests it.
                        If vc.Displacement > 15 And (blnShowDisplacementLine Or vc.ShowDisplacementLine) Then
                            _g.DrawLine(pnHotSpot, vc.X_HotSpot, vc.Y_HotSpot, vc.X, vc.Y)
                        End If
                    Case Else

                        If chart.MarkHighest And vc.ValueNumeric = m_dblMax Then
                            f = New Font(chart.ValuesFont, FontStyle.Bold)
                        ElseIf chart.MarkLowest And vc.ValueNumeric = m_dblMin Then
                            f = New Font(chart.ValuesFont, FontStyle.Bold)
                        Else
                            f = New Font(chart.ValuesFont, FontStyle.Regular)
                        End If
                        s = _g.MeasureString(strValue, f)
                        w = s.Width * 1.1 : h = s.Height
                        ' In any other style the label is centered on its anchor.
                        rectF = New RectangleF(vc.X - w / 2, vc.Y - h / 2, w, h)

                End Select

                ' c1 is the background or shadow color and c2 the text color; highest wins when
                ' one value is both highest and lowest.
                If chart.MarkHighest And vc.ValueNumeric = m_dblMax Then
                    c1 = Color.Yellow : c2 = Color.Blue
                ElseIf chart.MarkLowest And vc.ValueNumeric = m_dblMin Then
                    c1 = Color.Red : c2 = Color.Yellow
                Else
                    c1 = Color.FromArgb(chart.ValuesBackColor.A, _
                     chart.ValuesBackColor.R, chart.ValuesBackColor.G, _
                     chart.ValuesBackColor.B)
                    c2 = Color.FromArgb(chart.ValuesColor.A, _
                    chart.ValuesColor.R, chart.ValuesColor.G, _
                    chart.ValuesColor.B)
                End If

                If chart.ValuesStyle = STYLECAPTION.STYLECAPTION_ROUNDED_SQUARE Then
                    If Not m_blnHorizontalChart And chart.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE Then
                        ' Rotated captions swap width and height so the rounded box covers the
                        ' upright footprint of the text.
                        rndSq = New RoundedRectangle(_g, New RectangleF(rectF.Left, rectF.Top, rectF.Height, rectF.Width), 0.5)
                    Else
                        rndSq = New RoundedRectangle(_g, rectF, 0.5)
                    End If
                    rndSq.Render(c2, c1)
                End If
                If Not m_blnHorizontalChart And chart.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE Then
                    ' Translating to the box's top-left and rotating -90 maps local (x, y) to
                    ' screen (y, -x) relative to that corner, so text runs bottom to top.
                    _g.TranslateTransform(rectF.Left, rectF.Top)
                    _g.RotateTransform(-90)
                    If m_blnHorizontalChart Then
                        rectF = New RectangleF(0, 0, rectF.Width, rectF.Height)
                    Else
                        ' Local x from -Width to 0 becomes screen rows from Top + Width up to Top,
                        ' and y from 1 to 1 + h becomes columns just right of Left, matching the
                        ' box built above.
                        rectF = New RectangleF(-rectF.Width, +1, rectF.Width, rectF.Height)
                    End If
                End If

                ' The shadow is drawn 1 px down and right in the background color before the main
                ' text covers it.
                If chart.ValuesStyle = STYLECAPTION.STYLECAPTION_SHADOWED Then
                    rFshadow = New RectangleF(rectF.Left + 1, rectF.Top + 1, rectF.Width, rectF.Height)
                    Using brShadow As New SolidBrush(c1)
                        _g.DrawString(strValue, f, brShadow, rFshadow, m_sf)
                    End Using

                End If
                Using brText As New SolidBrush(c2)
                    _g.DrawString(strValue, f, brText, rectF, m_sf)
                End Using
                ' Each caption's font is created inside the loop and released here.
                f.Dispose()

                ' Undoes the translate and rotate so the next caption draws in plain coordinates.
                If blnHorizontalTextToggle Then _g.ResetTransform()

            End If
        Next

    End Sub

    ''' <summary>
    ''' The first caption in collection order wins. Area captions hit through Contains; point
    ''' captions with zero-width RECT hit when the distance to the hotspot is strictly below
    ''' precision. Example: hotspot (10, 10) and click (13, 14) are 5 apart, so precision 5 misses
    ''' and 6 hits.
    ''' </summary>
    Public Function HitTest(ByVal x As Integer, ByVal y As Integer, ByVal precision As Integer) As ValueCaption
        Dim vc As ValueCaption
        For Each vc In m_colVC
            If vc.Contains(x, y) Then
                Return vc
            ElseIf vc.RECT.Width = 0 Then
                'no area hotspot (i.e. all symbols, except bars)
                If Math.Sqrt((vc.X_HotSpot - x) ^ 2 + (vc.Y_HotSpot - y) ^ 2) < precision Then
                    Return vc
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search returning the first caption with matching series and item index, or Nothing.
    ''' </summary>
    Public Function GetByItemIndex(ByVal seriesIndex As Integer, _
                                    ByVal itemIndex As Integer) As ValueCaption
        Dim vc As ValueCaption
        For Each vc In m_colVC
            If vc.itemIndex = itemIndex And vc.seriesIndex = seriesIndex Then Return vc
        Next
        Return Nothing
    End Function
End Class
