' Draws three kinds of chart into a given plot rectangle on the control's graphics surface: bubble
' charts from (X, Y, Z) items, stacked bar charts, and line charts with optional point symbols.
' Stacked bars are scaled either per column against that column's sum or against one fixed
' maximum. Each routine exits at once when m_lngNumX is zero, reads the series array and the
' precomputed min, range, middle and sum fields, and maps values linearly into pixels. When values
' or hot spots are on, each drawn item also adds a ValueCaption with a hit zone to m_vcc. An
' exception on a single item is caught and only that item is skipped.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

#Region " Windows Form Designer generated code "

#End Region

#Region "Draw graphs"

#Region "Bubble Graph"

    ''' <summary>
    ''' Draws each array item of every series as a circle. Its centre comes from elements 0 and 1,
    ''' and its size comes from the absolute value of element 2, scaled by m_BubbleMaxRadius over
    ''' the Z range.
    ''' </summary>
    Private Sub m_DrawBubbleGraph(ByVal r As Rectangle)
        Dim BeginningColor As Color
        Dim EndColor As Color
        Dim BeginningColorShadow As Color
        Dim EndColorShadow As Color

        Dim i As Integer
        Dim x As Long
        Dim y As Long
        Dim w As Single
        Dim intNumSerie As Integer
        Dim sngBarWidth As Single
        Dim sglCenterBarX As Single
        Dim sglCenterBarY As Single
        Dim sngCalcDiameter As Single
        Dim sngTextWidth As Single
        Dim rectE As Rectangle
        Dim rectEShadow As Rectangle
        Dim vco As ValueCaption
        Dim brh As PathGradientBrush
        Dim brhShadow As PathGradientBrush
        Dim ph As GraphicsPath
        Dim phShadow As GraphicsPath
        Dim strformat As New StringFormat

        'If no numX don't do anything!
        If m_lngNumX = 0 Then Exit Sub
        ' Pixel width of the largest Z value as formatted text. A bubble wider than this gets its
        ' caption inside; a smaller one gets it above.
        sngTextWidth = _g.MeasureString(m_dblSeriesMaxZ.ToString("N"), m_ValuesFont).Width
        intNumSerie = UBound(m_arrSeries)
        sngBarWidth = CSng(r.Width / m_lngNumX)
        w = CSng(sngBarWidth * (0.75 / (intNumSerie + 1)))
        ' x and y are the pixel position of the middle X and Y values. The centre formulas below
        ' subtract that same offset again, so the net result is r.Left + (X - minX) / rangeX *
        ' width and r.Bottom - (Y - minY) / rangeY * height.
        x = CLng(r.Left + m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width)
        y = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        'Value to text alignment
        strformat.Alignment = StringAlignment.Far
        strformat.Alignment = StringAlignment.Center
        strformat.LineAlignment = StringAlignment.Center
        strformat.FormatFlags = StringFormatFlags.NoWrap

        ' for each series
        For i = 0 To intNumSerie
            ' col is the item's index within its series, passed to the colour ramp and to the
            ' caption.
            Dim col As Integer = 0
            Dim rad As Single
            ' ----------------------------------------------------------
            ' This section refers to the symbols of points ( X , Y ) graph
            ' ----------------------------------------------------------

            ' for each col of serie
            For Each o As Object In m_arrSeries(i)
                Try
                    ' An item that is not an array ends the whole drawing, not only the current
                    ' series.
                    If Not IsArray(o) Then
                        Exit Sub
                    End If

                    ' Get colors
                    m_CalculateColorRampFromItem(i, col, BeginningColor, EndColor, BeginningColorShadow, EndColorShadow, True, 0.2F)

                    ' Get coordinates
                    ' Here the coordinates X and Y of the points ( X , Y ) are got 
                    sglCenterBarX = CSng(((o(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width) - (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width) + x)
                    ' Example: with r.Left 10, width 200, minX 0, rangeX 100 and X 25, the centre
                    ' lands at 10 + 25 / 100 * 200 = 60. Y is measured up from r.Bottom because
                    ' screen Y grows downward.
                    sglCenterBarY = CSng(y - (((o(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)))

                    ' Draw bubble, but first calculate radius
                    sngCalcDiameter = CSng((m_BubbleMaxRadius * Math.Abs(o(2))) / m_dblSeriesRangeZ)
                    ' Example: with m_BubbleMaxRadius 40, |Z| 5 and Z range 10, the diameter is 40
                    ' * 5 / 10 = 20 pixels. Anything under one pixel is raised to 3 so tiny values
                    ' stay visible.
                    If sngCalcDiameter < 1 Then sngCalcDiameter = 3
                    ' The square is centred on the point, with CInt rounding each side to whole
                    ' pixels.
                    rectE = New Rectangle(CInt(sglCenterBarX - (sngCalcDiameter / 2)), CInt(sglCenterBarY - (sngCalcDiameter / 2)), CInt(sngCalcDiameter), CInt(sngCalcDiameter))

                    ' Fill Symbol background
                    If (o(2) > 0) Then
                        ' Only positive Z gets the gradient fill and optional shadow. Zero and
                        ' negative values are filled white, so the sign shows while the size still
                        ' uses the absolute value.
                        If m_blnShadow Then
                            ' Draw shadow
                            phShadow = New GraphicsPath
                            ' The shadow is a copy of the bubble's rectangle moved 5 pixels right
                            ' and down. It is drawn first so the bubble covers most of it.
                            rectEShadow = Rectangle.FromLTRB(rectE.X, rectE.Y, rectE.Right, rectE.Bottom)
                            rectEShadow.Offset(5, 5)
                            phShadow.AddEllipse(rectEShadow)
                            brhShadow = New PathGradientBrush(phShadow)
                            brhShadow.SurroundColors = New Color() {BeginningColorShadow}
                            brhShadow.CenterColor = EndColorShadow
                            _g.FillBubble(brhShadow, rectEShadow)
                            ' A new path and brush are made for each shape, so each pair is
                            ' disposed right after its fill.
                            brhShadow.Dispose()
                            phShadow.Dispose()
                        End If
                        ph = New GraphicsPath
                        ph.AddEllipse(rectE)
                        ' Draw symbol
                        brh = New PathGradientBrush(ph)
                        ' Moving the gradient centre a quarter diameter up and left puts EndColor
                        ' off centre as a highlight, with BeginningColor at the rim.
                        brh.CenterPoint = New PointF(sglCenterBarX - (sngCalcDiameter / 4), sglCenterBarY - (sngCalcDiameter / 4))
                        brh.SurroundColors = New Color() {BeginningColor}
                        brh.CenterColor = EndColor
                        _g.FillBubble(brh, rectE)
                        brh.Dispose()
                        ph.Dispose()
                    Else
                        Using sb As New SolidBrush(Color.White)
                            _g.FillBubble(sb, rectE)
                        End Using
                    End If

                    ' Every bubble gets a faint outline (black at alpha 32), white ones included.
                    Using pn As New Pen(Color.FromArgb(32, 0, 0, 0))
                        _g.DrawEllipse(pn, rectE)
                    End Using

                    ' Add value or captions de la serie
                    If m_blnShowValues Or m_blnHotSpots Then
                        ' If the bubble is wider than the widest value text, the numeric caption
                        ' sits at the centre. Otherwise a string caption goes 15 pixels above the
                        ' top edge, anchored back to the centre.
                        If (sngCalcDiameter > sngTextWidth) Then
                            vco = New ValueCaption(i, col, sglCenterBarX, sglCenterBarY, CSng(o(2)))
                        Else
                            rad = sglCenterBarY - 15 - (sngCalcDiameter / 2)
                            vco = New ValueCaption(i, col, sglCenterBarX, rad, CStr(o(2)), sglCenterBarX, sglCenterBarY)
                        End If
                        ' The hit zone is the bubble's own rectangle, so hot spots match the drawn
                        ' circle.
                        vco.AddZoneCircle(rectE)
                        m_vcc.AddCaption(vco)
                    End If

                Catch

                End Try
                ' col is advanced outside the Try, so items after a failing one keep their index.
                col += 1
            Next o
        Next i
    End Sub

#End Region

#Region "Draw Accumulate Graph"

    ''' <summary>
    ''' Draws one stacked bar per column. Each series' segment is |value| / m_arrSeriesSum(j) times
    ''' the plot height, and series 0 ends on top of the stack.
    ''' </summary>
    Private Sub m_DrawAcumGraph(ByVal r As Rectangle)
        Dim BeginningColor As Color
        Dim EndColor As Color
        Dim BeginningColorShadow As Color
        Dim EndColorShadow As Color

        Dim i, j As Integer
        Dim x As Single
        Dim cant As Double
        Dim rect As Rectangle
        Dim rectShadow As Rectangle
        Dim br As Brush
        Dim vco As ValueCaption
        Dim intNumSerie As Integer
        Dim sngBarWidth As Single
        Dim arrAcum() As Double
        Dim arrAcumShadow() As Double
        Dim sngBarThickness As Single
        Dim strformat As New StringFormat

        'If no numX don't do anything!
        If m_lngNumX = 0 Then Exit Sub
        intNumSerie = UBound(m_arrSeries)
        sngBarWidth = CSng(r.Width / m_lngNumX)
        ' Bar thickness is derived from the slot width, and each bar is centred in its slot.
        sngBarThickness = m_sngCalcThickness(sngBarWidth)

        strformat.Alignment = StringAlignment.Center
        strformat.LineAlignment = StringAlignment.Center

        ' arrAcum holds, per column, the pixel height of the part of the stack not yet drawn. The
        ' first pass fills it, and the drawing passes consume it from the top down.
        ReDim arrAcum(CInt(m_lngNumX))
        'For each serie
        For i = 0 To intNumSerie
            j = -1
            For Each o As Object In m_arrSeries(i)
                Try
                    ' j is advanced first inside the Try, so a failing item still uses up its
                    ' column.
                    j += 1
                    If (m_arrSeriesSum(j) <> 0) Then
                        cant = (Math.Abs(o) / m_arrSeriesSum(j)) * r.Height
                        ' A negative column sum would give a negative height, so the result is
                        ' clamped to zero.
                        If cant <= 0 Then
                            cant = 0
                        End If
                    Else
                        cant = 0
                    End If
                    ' Example: height 400, column sum 200, series 0 value 50 and series 1 value
                    ' 150 give 100 and 300 pixels, so arrAcum(j) becomes 400.
                    arrAcum(j) += cant
                Catch

                End Try
            Next o
        Next i

        If m_blnShadow Then
            ' The shadow pass works on a clone, so the main pass still starts from the full stack
            ' heights.
            arrAcumShadow = DirectCast(arrAcum.Clone, Double())
            'For each serie
            For i = 0 To intNumSerie
                ' x restarts for each series at the left edge of the bar in the first slot and
                ' moves one slot per item.
                x = r.Left + (sngBarWidth / 2) - (sngBarThickness / 2)
                j = -1
                For Each o As Object In m_arrSeries(i)
                    Try
                        j += 1
                        ' Get colors
                        m_CalculateColorRampFromItem(i, j, BeginningColor, EndColor, BeginningColorShadow, EndColorShadow, True, 0.2F)
                        If m_arrSeriesSum(j) <> 0 Then
                            cant = (Math.Abs(o) / m_arrSeriesSum(j)) * r.Height
                            If cant <= 0 Then
                                cant = 0
                            End If
                        Else
                            cant = 0
                        End If

                        ' Segments rounding to zero pixels are not drawn but are still subtracted
                        ' below, so later series stay aligned.
                        If CInt(cant) > 0 Then
                            ' The segment top is r.Bottom minus the remaining height, and
                            ' subtracting cant afterwards puts the next series directly beneath.
                            ' In the example, series 0 spans Bottom-400 to Bottom-300 and series 1
                            ' spans Bottom-300 to Bottom.
                            rectShadow = New Rectangle(CInt(x), CInt(r.Bottom - arrAcumShadow(j)), CInt(sngBarThickness), CInt(CSng(cant)))
                            ' The Shadow is drawn here
                            m_DrawRectShadow(rectShadow, BeginningColorShadow, EndColorShadow)
                        End If
                        arrAcumShadow(j) -= cant
                        x += sngBarWidth
                    Catch

                    End Try
                Next o
            Next i
        End If

        ' For each serie
        For i = 0 To intNumSerie
            x = r.Left + sngBarWidth / 2 - sngBarThickness / 2
            j = -1
            For Each o As Object In m_arrSeries(i)
                Try
                    j += 1
                    ' Get colors
                    m_CalculateColorRampFromItem(i, j, BeginningColor, EndColor, BeginningColorShadow, EndColorShadow, True, 0.2F)
                    If (m_arrSeriesSum(j) <> 0) Then
                        cant = (Math.Abs(o) / m_arrSeriesSum(j)) * r.Height
                        If cant <= 0 Then
                            cant = 0
                        End If
                    Else
                        cant = 0
                    End If

                    If CInt(cant) > 0 Then
                        rect = New Rectangle(CInt(x), CInt(r.Bottom - arrAcum(j)), CInt(sngBarThickness), CInt(CSng(cant)))
                        br = New LinearGradientBrush(rect, BeginningColor, EndColor, LinearGradientMode.Vertical)
                        _g.FillRectangle(br, rect)
                        ' The outline uses the pen stored for this series.
                        _g.DrawRectangle(m_arrSeriesBorderStyle(i), rect)
                        br.Dispose()

                        ' Add value or captions de la serie
                        If m_blnShowValues Or m_blnHotSpots Then
                            ' The caption sits at the vertical middle of its segment and shows the
                            ' absolute value, passed through Single.
                            vco = New ValueCaption(i, j, CInt(x + (sngBarThickness / 2)), CInt(r.Bottom - arrAcum(j) + (cant / 2)), CDbl(Math.Abs(CSng(o))))
                            vco.AddZoneRectangle(rect)
                            m_vcc.AddCaption(vco)
                        End If
                    End If
                    arrAcum(j) -= cant
                    x += sngBarWidth
                Catch

                End Try
            Next o
        Next i
    End Sub

#End Region

#Region "Draw Accumulate Fixed Graph"

    ''' <summary>
    ''' Uses the same stacked layout, but every segment is scaled against the single value
    ''' m_dblSeriesMaxYAcum. Column heights therefore differ with their totals instead of each
    ''' column being scaled to its own sum.
    ''' </summary>
    Private Sub m_DrawAcumFixedGraph(ByVal r As Rectangle)
        Dim BeginningColor As Color
        Dim EndColor As Color
        Dim BeginningColorShadow As Color
        Dim EndColorShadow As Color

        Dim i, j As Integer
        Dim x As Single
        Dim cant As Double
        Dim rect As Rectangle
        Dim rectShadow As Rectangle
        Dim br As Brush
        Dim vco As ValueCaption
        Dim intNumSerie As Integer
        Dim sngBarWidth As Single
        Dim arrAcum() As Double
        Dim arrAcumShadow() As Double
        Dim sngBarThickness As Single
        Dim strformat As New StringFormat

        'If no numX don't do anything!
        If m_lngNumX = 0 Then Exit Sub
        intNumSerie = UBound(m_arrSeries)
        sngBarWidth = CSng(r.Width / m_lngNumX)
        sngBarThickness = m_sngCalcThickness(sngBarWidth)

        strformat.Alignment = StringAlignment.Center
        strformat.LineAlignment = StringAlignment.Center

        ReDim arrAcum(CInt(m_lngNumX))
        ' For each serie
        For i = 0 To intNumSerie
            j = -1
            For Each o As Object In m_arrSeries(i)
                Try
                    j += 1
                    ' Example: with m_dblSeriesMaxYAcum 500 and height 400, a value of 250 adds
                    ' 250 / 500 * 400 = 200 pixels. A zero maximum leaves every column empty.
                    If (m_dblSeriesMaxYAcum <> 0) Then
                        cant = (Math.Abs(o) / m_dblSeriesMaxYAcum) * r.Height
                        If cant > 0 Then
                            arrAcum(j) += cant
                        End If
                    End If
                Catch

                End Try
            Next o
        Next i

        If m_blnShadow Then
            arrAcumShadow = DirectCast(arrAcum.Clone, Double())

            'For each serie
            For i = 0 To intNumSerie
                x = r.Left + (sngBarWidth / 2) - (sngBarThickness / 2)
                j = -1
                For Each o As Object In m_arrSeries(i)
                    Try
                        j += 1
                        ' Get colors
                        m_CalculateColorRampFromItem(i, j, BeginningColor, EndColor, BeginningColorShadow, EndColorShadow, True, 0.2F)
                        If m_dblSeriesMaxYAcum <> 0 Then
                            cant = (Math.Abs(o) / m_dblSeriesMaxYAcum) * r.Height
                            If cant > 0 Then
                                ' The shadow pass draws any positive height, even one that rounds
                                ' to zero pixels, and lowers its running top only for those
                                ' segments.
                                rectShadow = New Rectangle(CInt(x), CInt(r.Bottom - arrAcumShadow(j)), CInt(sngBarThickness), CInt(cant))
                                ' The Shadow is drawn here
                                m_DrawRectShadow(rectShadow, BeginningColorShadow, EndColorShadow)
                                arrAcumShadow(j) -= cant
                            End If
                        End If
                        ' x advances once per item whether or not a shadow was drawn, keeping each
                        ' shadow in its column.
                        x += sngBarWidth
                    Catch

                    End Try
                Next o
            Next i
        End If

        ' For each serie
        For i = 0 To intNumSerie
            x = r.Left + (sngBarWidth / 2) - (sngBarThickness / 2)
            j = -1
            For Each o As Object In m_arrSeries(i)
                Try
                    j += 1
                    ' Get colors
                    m_CalculateColorRampFromItem(i, j, BeginningColor, EndColor, BeginningColorShadow, EndColorShadow, True, 0.2F)
                    If (m_dblSeriesMaxYAcum <> 0) Then
                        cant = (Math.Abs(o) / m_dblSeriesMaxYAcum) * r.Height
                        ' As in the share graph, the running top is lowered for every segment,
                        ' drawn or not.
                        If CInt(cant) > 0 Then
                            rect = New Rectangle(CInt(x), CInt(r.Bottom - arrAcum(j)), CInt(sngBarThickness), CInt(cant))
                            br = New LinearGradientBrush(rect, BeginningColor, EndColor, LinearGradientMode.Vertical)
                            _g.FillRectangle(br, rect)
                            _g.DrawRectangle(m_arrSeriesBorderStyle(i), rect)
                            br.Dispose()
                            ' Add value or captions de la serie
                            If m_blnShowValues Or m_blnHotSpots Then
                                vco = New ValueCaption(i, j, CInt(x + (sngBarThickness / 2)), CInt(r.Bottom - arrAcum(j) + (cant / 2)), CDbl(Math.Abs(CSng(o))))
                                vco.AddZoneRectangle(rect)
                                m_vcc.AddCaption(vco)
                            End If
                        End If
                        arrAcum(j) -= cant
                    End If
                    x += sngBarWidth
                Catch

                End Try
            Next o
        Next i
    End Sub

#End Region

#Region "Draw Lines Graph"

    ''' <summary>
    ''' Draws each series as a polyline across the columns, with optional symbols at each non-null
    ''' point. Heights are mapped through the Y minimum and range, like the bubble Y axis.
    ''' </summary>
    Private Sub m_DrawLineGraph(ByVal r As Rectangle)
        Dim sglPrev As Single
        Dim lngTextHeight As Integer
        Dim i, j As Long
        Dim lngHeight As Long
        Dim y As Long
        Dim x As Single
        Dim lngPrevHeight As Long
        Dim vco As ValueCaption
        Dim intNumSerie As Long
        Dim sngPointWidth As Single
        Dim strformat As New StringFormat

        'If no numX don't do anything!
        If m_lngNumX = 0 Then Exit Sub
        intNumSerie = UBound(m_arrSeries)
        ' Height of one line of caption text, used to push captions clear of the point.
        lngTextHeight = CInt(_g.MeasureString("0", m_ValuesFont).Height)

        ' With a single column sngPointWidth stays 0, so the only point sits at r.Left instead of
        ' mid-slot.
        If m_lngNumX > 1 Then
            sngPointWidth = CSng(r.Width / m_lngNumX)
        End If

        ' Pixel row of the middle Y value. Point heights are measured relative to it.
        y = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        ' For each serie
        For i = 0 To intNumSerie
            x = r.Left + sngPointWidth / 2
            sglPrev = x
            ' Long.MinValue marks that there is no previous point, so the first non-null point
            ' draws no segment.
            lngPrevHeight = Long.MinValue
            j = 0
            ' for each col of serie
            For Each o As Object In m_arrSeries(i)
                Try
                    ' Null items draw nothing, but j still advances below, so the gap keeps its
                    ' column. The next point connects back to the last non-null one because
                    ' lngPrevHeight and sglPrev are kept.
                    If o IsNot Nothing Then
                        ' x comes from the column index. For example, a 300-pixel width with 3
                        ' columns puts points at r.Left + 50, 150 and 250.
                        x = CSng(r.Left + sngPointWidth / 2 + j * (r.Width / m_lngNumX))
                        ' lngHeight is the point's height in pixels above the middle baseline y.
                        ' y - lngHeight therefore equals r.Bottom - (value - min) / range * height.
                        lngHeight = CLng(((o - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                        If (lngPrevHeight <> Long.MinValue) Then
                            _g.DrawLine(m_arrSeriesLineStyle(i), sglPrev, CSng(y - lngPrevHeight), x, CSng(y - lngHeight))
                        End If
                        sglPrev = x

                        ' ----------------------------------------------------------------
                        '  This section refers to the values on the top of a point graph

                        ' Add value or captions de la serie
                        If m_blnShowValues Or m_blnHotSpots Then
                            ' A rising point gets its caption above, offset by m_PointSize, half
                            ' the text height and 5 pixels. This includes the first point, since
                            ' Long.MinValue is below any height. A falling or level point gets its
                            ' caption below, keeping text off the incoming line.
                            If (lngPrevHeight < lngHeight) Then
                                vco = New ValueCaption(i, j, x, CSng(y - lngHeight - m_PointSize - (lngTextHeight / 2) - 5), CStr(o), x, CSng(y - lngHeight))
                            Else
                                vco = New ValueCaption(i, j, x, CSng(y - lngHeight + m_PointSize + (lngTextHeight / 2) + 5), CStr(o), x, CSng(y - lngHeight))
                            End If
                            m_vcc.AddCaption(vco)
                        End If

                        lngPrevHeight = lngHeight
                    End If
                    j += 1

                Catch

                End Try
            Next o
        Next
        ' ----------------------------------------------------------
        ' This section refers to the symbols of points ( X , Y ) graph
        ' ----------------------------------------------------------
        If m_blnShowPoints Then
            ' for each point X, Y each serie
            For i = 0 To intNumSerie
                ' Symbols are drawn in a second pass so they sit over every line. x advances for
                ' null items too, so symbols keep their columns.
                x = r.Left + sngPointWidth / 2
                For Each o As Object In m_arrSeries(i)
                    Try
                        If o IsNot Nothing Then
                            lngHeight = CLng(((o - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                            m_DrawPoint(x, CSng(y - lngHeight), i)
                        End If
                        x += sngPointWidth
                    Catch

                    End Try
                Next o
            Next i
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Overload that takes a PointF and forwards its coordinates to the X, Y version.
    ''' </summary>
    Private Sub m_DrawPoint(ByVal p As PointF, ByVal serie As Integer)
        m_DrawPoint(p.X, p.Y, serie)
    End Sub

#End Region

End Class
