' Draws the point graph, the pie graph and the radar graph's background, all through the shared _g
' surface, with series values from m_arrSeries and scaling values (m_dblSeriesMinY,
' m_dblSeriesRangeY, m_dblSeriesMiddleY, m_dblSeriesRangeSumY) that must already hold current
' values when these methods run. m_DrawPointGraph walks every series and calls m_DrawPoint once
' per value to place a marker. m_DrawPieGraph uses only series 0 and paints in two passes: an
' optional translucent shadow, then the slices with their borders. When values or hot spots are
' on, both graphs add a ValueCaption per item to m_vcc. m_RefreshGraphRadar paints the optional
' background image before handing off to m_DrawRadarGraph, so the radar is drawn on top of the
' image.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Drawing.Text

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable

    ''' <summary>
    ''' Draws one marker centred on (posx, posy) for series serie; shape, size and colour each use
    ''' the global default unless a per-series array has an entry at that index.
    ''' </summary>
    Private Sub m_DrawPoint(ByVal posx As Single, ByVal posy As Single, ByVal serie As Integer)
        ' selecting the style, size and color for the current point

        Dim seriestylePoint As STYLEPOINT
        ' The per-series style overrides m_PointStyle only when the array exists and is long
        ' enough, so a short array leaves later series on the default.
        seriestylePoint = m_PointStyle
        If Not m_SeriesPointStyle Is Nothing Then
            If UBound(m_SeriesPointStyle) >= serie Then
                seriestylePoint = m_SeriesPointStyle(serie)
            End If
        End If

        ' A dot is always 1 pixel; other styles take m_PointSize or the per-series size, by the
        ' same fallback rule used for the style.
        Dim d As Single
        Dim clr As Color = Nothing
        If seriestylePoint = STYLEPOINT.STYLEPOINT_DOT Then
            d = 1
        Else

            d = m_PointSize

            If Not m_SeriesPointSize Is Nothing Then
                If UBound(m_SeriesPointSize) >= serie Then
                    d = m_SeriesPointSize(serie)
                End If
            End If

        End If

        ' There is no Nothing check here, so m_arrSeriesColor must be assigned; when serie is past
        ' its end, clr stays Nothing, the empty Color.
        If UBound(m_arrSeriesColor) >= serie Then
            clr = m_arrSeriesColor(serie)
        End If


        ' Centres a d-by-d box on the point, e.g. posx=10, posy=20, d=6 gives Rectangle(7, 17, 6,
        ' 6); CInt rounds, so odd sizes can sit half a pixel off centre.
        Dim rect As New Rectangle(CInt(posx - (d / 2.0!)), CInt(posy - (d / 2.0!)), CInt(d), CInt(d))

        Select Case seriestylePoint
            Case STYLEPOINT.STYLEPOINT_RECTANGLE
                _g.FillRectangle(New SolidBrush(clr), rect)
                _g.DrawRectangle(New Pen(clr), rect)
            Case STYLEPOINT.STYLEPOINT_CIRCLE
                _g.FillEllipse(New SolidBrush(clr), rect)
                _g.DrawEllipse(New Pen(clr), rect)
            Case STYLEPOINT.STYLEPOINT_TRIANGLE
                Dim arrPoints As PointF()
                ' Apex at top centre and base along the bottom edge, inside the same d-by-d box
                ' used by the other shapes.
                arrPoints = {New PointF(posx, posy - (d / 2.0!)), _
                                New PointF(posx + (d / 2.0!), posy + (d / 2.0!)), _
                                New PointF(posx - (d / 2.0!), posy + (d / 2.0!))}
                _g.FillPolygon(New SolidBrush(clr), arrPoints)
                _g.DrawPolygon(New Pen(clr), arrPoints)
            ' Only an outline is drawn, because d is 1 for this style.
            Case STYLEPOINT.STYLEPOINT_DOT
                _g.DrawRectangle(New Pen(clr), rect)

        End Select


    End Sub
    ''' <summary>
    ''' Plots every value of every series as a marker, spacing items evenly across r and scaling
    ''' values vertically into r's height.
    ''' </summary>
    Private Sub m_DrawPointGraph(ByVal r As Rectangle)
        Dim dark As Color
        Dim light As Color

        Dim i As Integer
        Dim dval As Long
        Dim dzerolevel As Long
        Dim serieCount As Integer 'number of series in the graph
        Dim serieindex As Integer
        Dim itemstep As Single 'the distance between two consecutive items in the chart
        Dim posx As Single

        '  ==========================================================
        ' set the format options using a StringFormat object
        Dim drawFormat As New StringFormat

        If m_lngNumX = 0 Then Return

        serieCount = UBound(m_arrSeries)
        ' itemstep is set only for more than one item; with exactly one item it stays 0 and every
        ' point sits on r.Left.
        If m_lngNumX > 1 Then
            itemstep = CSng(r.Width / CDbl(m_lngNumX))
        End If

        ' dzerolevel is the pixel row of m_dblSeriesMiddleY. Subtracting dval cancels the middle
        ' terms, so a point lands at r.Bottom - (value - min) / range * height: with min=0,
        ' range=50, height=100, bottom=200 and value 25, y is 150.
        dzerolevel = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
        For serieindex = 0 To serieCount

            ' every series starts at the left of the chart, in the middle of the first item
            posx = r.Left + itemstep / 2

            ' m_arrSeriesColor is indexed here without a range check and outside the Try, so it
            ' needs an entry for each series.
            dark = System.Windows.Forms.ControlPaint.Dark(m_arrSeriesColor(serieindex), 0.2!)
            light = System.Windows.Forms.ControlPaint.Light(m_arrSeriesColor(serieindex), 0.2!)


            i = 0
            ' get an enumerator
            Dim AEnum As IEnumerator = m_arrSeries(serieindex).GetEnumerator()
            ' Current is late-bound, so each value must convert to a number for the arithmetic
            ' below.
            Do While AEnum.MoveNext()

                Try
                    ' The two terms are rounded together by a single CLng, so the pixel row can
                    ' differ by one from rounding each term on its own.
                    dval = CLng((AEnum.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

                    m_DrawPoint(posx, CSng(dzerolevel - dval), serieindex)

                    If (m_blnShowValues Or m_blnHotSpots) Then
                        ' The caption is anchored 15 pixels above the marker, and the marker
                        ' position itself is also passed in.
                        m_vcc.AddCaption(New ValueCaption(serieindex, i, posx, dzerolevel - dval - CLng(15), AEnum.Current, posx, dzerolevel - dval))

                    End If

                    ' These increments sit inside the Try, so a value that throws takes no slot
                    ' and the next value is drawn at its x position.
                    i = i + 1
                    ' increment the horizontal position by the step 
                    posx = posx + itemstep
                Catch ex As Exception

                End Try
            Loop
        Next 'serie
    End Sub
    ''' <summary>
    ''' Draws series 0 as a pie in a square centred in r. Slices run clockwise from 12 o'clock,
    ''' highlighted items are pulled outward, and a caption with a percentage is queued for each
    ''' slice.
    ''' </summary>
    Private Sub m_DrawPieGraph(ByVal r As Rectangle)

        Dim dark As Color
        Dim light As Color
        Dim darkTR As Color
        Dim lightTR As Color

        Dim rectItem As Rectangle 'the position of the actual item around which to draw the pie
        Dim rectShadow As Rectangle
        Dim x As Long

        '  ==========================================================
        ' set the format options using a StringFormat object
        Dim drawFormat As New StringFormat
        Dim legWidth, posX, posY As Single
        Dim angleSweep, sliceWidth As Single
        Dim valueForPie As String
        Dim penToUse As Pen
        Dim angleCur As Single

        If m_lngNumX = 0 Then Return

        drawFormat.Alignment = StringAlignment.Center
        drawFormat.LineAlignment = StringAlignment.Center
        ' The pie is a square with side min(width, height) centred in r, e.g. r=(0,0,300,200)
        ' gives (50,0,200,200).
        If r.Width > r.Height Then
            rectItem = New Rectangle(CInt(r.Left + r.Width / 2 - r.Height / 2), r.Top, r.Height, r.Height)
        Else
            rectItem = New Rectangle(r.Left, CInt(r.Top + r.Height / 2 - r.Width / 2), r.Width, r.Width)
        End If


        ' x ends at the first non-empty highlight index, or at UBound+1 if every entry is empty;
        ' the test below relies on this.
        For x = 0 To UBound(m_arrItemsHighlight)
            If m_arrItemsHighlight(x) <> "" Then Exit For
        Next



        If x <= UBound(m_arrItemsHighlight) Then
            ' Shrinks the square by 10% so exploded slices, offset by 10% of the diameter, stay
            ' inside r: 200 becomes (60,10,180,180).
            x = CLng(rectItem.Width * 0.1)
            rectItem = New Rectangle(CInt(rectItem.Left + x / 2), CInt(rectItem.Top + x / 2), CInt(rectItem.Width - x), CInt(rectItem.Height - x))
        End If

        ' The shadow is the same ellipse shifted 5 pixels right and 5 pixels up.
        Dim rectShadowOffset As New Rectangle(rectItem.Left + 5, rectItem.Top - 5, rectItem.Width, rectItem.Height)

        legWidth = 0
        ' legWidth is the widest label, measured with a " (99%)" placeholder. It decides whether
        ' inside captions fit and how far smart-placed captions sit from the pie.
        For x = 0 To UBound(m_arrItemsLegend)
            valueForPie = m_arrItemsLegend(x)
            If valueForPie <> "" Then
                valueForPie = valueForPie & " (99%)"
            Else
                valueForPie = "99%"
            End If
            posX = _g.MeasureString(valueForPie, m_ValuesFont).Width
            If posX > legWidth Then legWidth = posX
        Next

        ' With no legend entries, or only ones that measure zero, a sample label's width is used
        ' instead.
        If legWidth = 0 Then
            legWidth = _g.MeasureString("Item 9 100%", m_ValuesFont).Width
        End If
        ' GDI+ angles run clockwise from the positive x axis, so -90 starts the first slice at the
        ' top.
        angleCur = -90
        If m_blnShadow Then
            x = 0
            ' get an enumerator
            Dim AEnum As IEnumerator = m_arrSeries(0).GetEnumerator()
            Do While AEnum.MoveNext()
                Try

                    ' Past the end of the colour array, dark, light and their translucent copies
                    ' keep the previous slice's colours.
                    If x <= UBound(m_arrSeriesColor) Then

                        If m_blnSolidColor Then
                            dark = m_arrSeriesColor(x)
                            light = dark

                        Else
                            dark = ControlPaint.Dark(m_arrSeriesColor(x), 0.2!)
                            light = ControlPaint.Light(m_arrSeriesColor(x), 0.2!)
                        End If


                        darkTR = Color.FromArgb(100, dark.R, dark.G, dark.B)
                        lightTR = Color.FromArgb(100, light.R, light.G, light.B)

                    End If

                    ' Each slice is proportional to its absolute value, e.g. with
                    ' m_dblSeriesRangeSumY(0)=100 a value of 25 or -25 sweeps 90 degrees.
                    angleSweep = CSng(Abs(AEnum.Current) * 360.0! / m_dblSeriesRangeSumY(0))
                    rectShadow = rectShadowOffset
                    If UBound(m_arrItemsHighlight) >= x Then
                        If m_arrItemsHighlight(x) <> "" Then
                            ' Moves the slice outward along its bisector by 10% of the size: a
                            ' slice from -90 sweeping 90 has its bisector at -45, so a 180-pixel
                            ' pie shifts by (+13, -13), up and right.
                            Dim ang As Single = CSng((angleCur + angleSweep / 2) * PI / 180)
                            rectShadow.Offset(CInt(Cos(ang) * rectShadow.Width * 0.1), CInt(Sin(ang) * rectShadow.Height * 0.1))
                        End If

                    End If
                    ' The shadow uses alpha 100 copies of the colours, so it shows as translucent.
                    _g.FillPie(New LinearGradientBrush(rectShadow, darkTR, lightTR, LinearGradientMode.Vertical), rectShadow, angleCur, angleSweep)

                    angleCur = angleCur + angleSweep
                    x = x + 1
                Catch ex As Exception

                End Try
            Loop
        End If

        x = 0
        'end shadow
        ' get an enumerator
        Dim AEnum2 As IEnumerator = m_arrSeries(0).GetEnumerator()
        ' The main pass restarts at the top and uses rectShadow as each slice's own, possibly
        ' exploded, rectangle.
        angleCur = -90
        Do While AEnum2.MoveNext()
            Try
                rectShadow = rectItem
                angleSweep = CSng(Abs(AEnum2.Current) * 360.0! / m_dblSeriesRangeSumY(0))

                If UBound(m_arrItemsHighlight) >= x Then
                    If m_arrItemsHighlight(x) <> "" Then
                        Dim ang As Single = CSng((angleCur + angleSweep / 2) * PI / 180)
                        rectShadow.Offset(CInt(Cos(ang) * rectItem.Width * 0.1), CInt(Sin(ang) * rectShadow.Height * 0.1))
                    End If

                End If

                ' With fill styles set, slices without a matching brush entry get no fill but
                ' still get a border.
                If m_blnSeriesFillStyleSet Then
                    If IsArray(m_arrSeriesFillStyle) Then
                        If UBound(m_arrSeriesFillStyle) >= x Then
                            _g.FillPie(m_arrSeriesFillStyle(x), rectShadow, angleCur, angleSweep)
                        End If
                    End If

                Else
                    If x <= UBound(m_arrSeriesColor) Then

                        If m_blnSolidColor Then
                            dark = m_arrSeriesColor(x)
                            light = dark

                        Else
                            dark = ControlPaint.Dark(m_arrSeriesColor(x), 0.2!)
                            light = ControlPaint.Light(m_arrSeriesColor(x), 0.2!)
                        End If


                        darkTR = Color.FromArgb(100, dark.R, dark.G, dark.B)
                        lightTR = Color.FromArgb(100, light.R, light.G, light.B)

                    End If

                    ' Unlike the shadow, slices use the opaque colours.
                    _g.FillPie(New LinearGradientBrush(rectShadow, dark, light, LinearGradientMode.Vertical), rectShadow, angleCur, angleSweep)

                End If

                ' A transparent m_PieBorderStyle means "use the slice colour". darkTR is only
                ' assigned in the colour branches, so after a fill-style slice it keeps its last
                ' value.
                If m_PieBorderStyle.Color <> Color.Transparent Then
                    penToUse = m_PieBorderStyle
                Else
                    penToUse = New Pen(darkTR)
                End If

                ' When m_PieBorderStyle is chosen, this sets LineJoin on that shared pen itself.
                penToUse.LineJoin = LineJoin.Bevel
                _g.DrawPie(penToUse, rectShadow, angleCur, angleSweep)


                If m_blnShowValues Or m_blnHotSpots Then

                    If UBound(m_arrItemsLegend) >= x Then
                        valueForPie = m_arrItemsLegend(x)
                    Else
                        valueForPie = "Item " & CStr(x + 1)
                    End If

                    ' CInt uses banker's rounding, so 12.5% shows as 12 and 13.5% as 14; the shown
                    ' percentages may not add up to 100.
                    Dim ipercentage As Integer = CInt((Abs(AEnum2.Current) * 100) / m_dblSeriesRangeSumY(0))

                    If valueForPie <> "" Then
                        valueForPie = valueForPie & " (" & ipercentage.ToString("0") & " %)"
                    Else
                        valueForPie = ipercentage.ToString("0") & " %"
                    End If

                    ' sliceWidth is the horizontal gap between the x positions of the slice's two
                    ' edge endpoints on the unexploded rim, e.g. -90 to 0 on a 180-pixel pie gives
                    ' |90 - 0| = 90.
                    posX = CSng((Cos(angleCur * PI / 180) * (rectItem.Width / 2)))
                    sliceWidth = CSng((Cos((angleCur + angleSweep) * PI / 180) * (rectItem.Width / 2)))
                    sliceWidth = Abs(Max(sliceWidth, posX) - Min(sliceWidth, posX))

                    ' posX and posY now hold the offset from the centre to the rim point on the
                    ' bisector of the possibly exploded slice.
                    posX = CSng(Cos((angleCur + angleSweep / 2) * PI / 180) * (rectShadow.Width / 2))
                    posY = CSng(Sin((angleCur + angleSweep / 2) * PI / 180) * (rectShadow.Height / 2))

                    Dim VC As ValueCaption = Nothing
                    Select Case m_ValuesLocationStyle
                        Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
                            ' A caption goes inside, at 70% of the radius, only if the slice is
                            ' wider than legWidth. Otherwise it is placed on the rim, with the
                            ' second point at 90%.
                            If sliceWidth > legWidth Then
                                VC = New ValueCaption(0, x, CSng(posX * 0.7 + rectShadow.Left + rectShadow.Width / 2), CSng(posY * 0.7 + rectShadow.Top + rectShadow.Height / 2), _
                                        valueForPie, angleSweep, CSng(posX * 0.7 + rectShadow.Left + rectShadow.Width / 2), CSng(posY * 0.7 + rectShadow.Top + rectShadow.Height / 2), 0, 0)
                            Else
                                VC = New ValueCaption(0, x, CSng(posX + rectShadow.Left + rectShadow.Width / 2), CSng(posY + rectShadow.Top + rectShadow.Height / 2), _
                                       valueForPie, angleSweep, CSng(posX * 0.9 + rectShadow.Left + rectShadow.Width / 2), CSng(posY * 0.9 + rectShadow.Top + rectShadow.Height / 2), 0, 0)
                            End If
                        Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
                            VC = New ValueCaption(0, x, CSng(posX + rectShadow.Left + rectShadow.Width / 2), CSng(posY + rectShadow.Top + rectShadow.Height / 2), _
                                    valueForPie, angleSweep)

                        Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
                            ' Captions for slices on the right half go to the right of the pie,
                            ' centred 5 + legWidth/2 pixels past its edge, and the rest go to the
                            ' left; the last argument is 1 or -1 to match.
                            If posX > 0 Then
                                VC = New ValueCaption(0, x, rectShadow.Right + 5 + legWidth / 2, CSng(posY * 0.9 + rectShadow.Top + rectShadow.Height / 2), _
                                        valueForPie, angleSweep, CSng(posX * 0.9 + rectShadow.Left + rectShadow.Width / 2), CSng(posY * 0.9 + rectShadow.Top + rectShadow.Height / 2), 0, 1)
                            Else
                                VC = New ValueCaption(0, x, rectShadow.Left - 5 - legWidth / 2, CSng(posY * 0.9 + rectShadow.Top + rectShadow.Height / 2), _
                                                                                valueForPie, angleSweep, CSng(posX * 0.9 + rectShadow.Left + rectShadow.Width / 2), CSng(posY * 0.9 + rectShadow.Top + rectShadow.Height / 2), 0, -1)
                            End If

                    End Select
                    ' Each caption is given the slice's rectangle and angles along with its text.
                    VC.AddZonePie(rectShadow, angleCur, angleSweep)
                    m_vcc.AddCaption(VC)
                End If
                angleCur = angleCur + angleSweep
                x = x + 1
            Catch ex As Exception

            End Try
        Loop
    End Sub
    ''' <summary>
    ''' Paints the optional grid background image stretched into r, faded by
    ''' m_GridBackgroundImageTransparency if set, then draws the radar on top.
    ''' </summary>
    Private Sub m_RefreshGraphRadar(ByRef r As Rectangle)
        ' method to paint the radar graph
        If Not m_GridBackgroundImage Is Nothing Then

            'GridBackgroundImageTransparency
            If m_GridBackgroundImageTransparency > 0 Then
                Dim matTransparency As ColorMatrix
                Dim iaTransparency As ImageAttributes

                ' Only the alpha row is scaled. Because "/" is floating division, 40 gives 0.6, so
                ' the value acts as a transparency percentage.
                Dim l_expColorMatrix As Single()() = {New Single() {1, 0, 0, 0, 0}, _
                                   New Single() {0, 1, 0, 0, 0}, _
                                   New Single() {0, 0, 1, 0, 0}, _
                                   New Single() {0, 0, 0, 1 - m_GridBackgroundImageTransparency / 100, 0}, _
                                   New Single() {0, 0, 0, 0, 1}}
                matTransparency = New ColorMatrix(l_expColorMatrix)
                iaTransparency = New ImageAttributes
                iaTransparency.SetColorMatrix(matTransparency, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
                ' The source rectangle covers the whole image in pixels, so the image is stretched
                ' into r just as in the untinted branch.
                _g.g.DrawImage(m_GridBackgroundImage, r, 0, 0, m_GridBackgroundImage.Width, m_GridBackgroundImage.Height, GraphicsUnit.Pixel, iaTransparency)
            Else
                _g.g.DrawImage(m_GridBackgroundImage, r)
            End If
        End If
        ' Called last so the radar is drawn over the background image.
        m_DrawRadarGraph(r)
    End Sub

End Class
