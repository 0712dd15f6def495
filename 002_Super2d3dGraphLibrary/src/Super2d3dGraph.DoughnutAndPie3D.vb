' Draws the doughnut chart and the layered 3D pie chart onto the shared graphics object _g. Each
' value's slice gets an angle equal to its absolute value times 360 divided by
' m_dblSeriesRangeSumY for its series. When any m_arrItemsHighlight entry is non-empty, the chart
' is first shrunk by 10% so that highlighted slices, pushed 10% outward along their mid-angle,
' stay inside the area. While drawing, each method registers a ValueCaption with a hot zone in
' m_vcc for every captioned slice. Both methods return at once when m_lngNumX is 0.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Drawing.Printing

Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

#Region "00. Internal variables"

    'PIE

    'helper
    Private m_objStatic As Object
#End Region


#Region "3.7. Internals"

#Region "3.7.2. Draw Doughnut Graph"
    ''' <summary>
    ''' Draws the first series as a doughnut in the largest square centred in r. An optional
    ''' translucent shadow pass comes first, then one filled ring segment per value, each starting
    ''' where the previous one ended (0 degrees, clockwise).
    ''' </summary>
    Private Sub m_DrawDoughnutGraph(ByVal r As Rectangle)
        Dim clrBack1 As Color
        Dim clrBack2 As Color
        Dim clrCenter1 As Color
        Dim clrCenter2 As Color


        Dim sf As New StringFormat
        Dim rectbig As Rectangle
        Dim rectShadow As Rectangle
        Dim rectInner As Rectangle
        Dim rectOriginal As Rectangle
        Dim objT As Object
        Dim sEtiqueta As String

        If m_lngNumX = 0 Then Exit Sub
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        'First calculate the circle
        If r.Width > r.Height Then
            ' Centres a square on the shorter side. For example, r = (0,0,300,200) gives rectbig =
            ' (50,0,200,200).
            rectbig = New Rectangle(CInt(r.Left + r.Width / 2 - r.Height / 2), r.Top, r.Height, r.Height)
        Else
            rectbig = New Rectangle(r.Left, CInt(r.Top + r.Height / 2 - r.Width / 2), r.Width, r.Width)
        End If

        Dim intAjuste As Int64
        ' If no entry is non-empty, the loop leaves intAjuste at UBound + 1, so the test below
        ' fails.
        For intAjuste = 0 To UBound(m_arrItemsHighlight)
            If m_arrItemsHighlight(intAjuste) <> "" Then
                Exit For
            End If
        Next
        If intAjuste <= UBound(m_arrItemsHighlight) Then
            ' intAjuste is reused as the shrink amount. With a 200 px square it is 20, giving
            ' (60,10,180,180), which leaves room for the 10% outward push of highlighted slices.
            intAjuste = rectbig.Width * 0.1
            rectbig = New Rectangle(CInt(rectbig.Left + intAjuste / 2), CInt(rectbig.Top + intAjuste / 2), CInt(rectbig.Width - intAjuste), CInt(rectbig.Height - intAjuste))
        End If


        ' The shadow is the same circle moved 5 px right and 5 px up.
        rectShadow = New Rectangle(rectbig.Left + 5, rectbig.Top - 5, rectbig.Width, rectbig.Height)

        ' Width of the largest value plus " (100%)" in the values font, used as the caption width
        ' when choosing a label position.
        Dim lenCaption As Single = _g.MeasureString(m_dblSeriesMaxY.ToString(m_strValuesFormat) + " (100%)", m_ValuesFont).Width

        Dim iPie As Int64
        Dim sngStartAngle As Single
        Dim sngExtentAngle As Single
        If m_blnShadow Then
            iPie = 0
            ' The shadow pass uses the same angles and highlight offsets as the main pass, so each
            ' shadow segment lines up with its slice. sngStartAngle is still 0 here because it is
            ' a new local.
            For Each objT In m_arrSeries(0)
                Try
                    ' Items past the end of m_arrSeriesColor keep the colours of the previous
                    ' item.
                    If iPie <= UBound(m_arrSeriesColor) Then
                        If m_blnSolidColor Then
                            clrBack1 = m_arrSeriesColor(iPie)
                            clrBack2 = clrBack1
                        Else
                            clrBack1 = ControlPaint.Dark(m_arrSeriesColor(iPie), 0.2)
                            clrBack2 = ControlPaint.Light(m_arrSeriesColor(iPie), 0.2)
                        End If
                        ' Alpha 100 of 255 makes the shadow translucent.
                        clrCenter1 = Color.FromArgb(100, clrBack1.R, clrBack1.G, clrBack1.B)
                        clrCenter2 = Color.FromArgb(100, clrBack2.R, clrBack2.G, clrBack2.B)
                    End If
                    ' For values 1 and 3 with a sum of 4, the extents are 90 and 270 degrees.
                    sngExtentAngle = (Abs(objT) * 360.0F / m_dblSeriesRangeSumY(0))
                    rectOriginal = rectShadow
                    If UBound(m_arrItemsHighlight) >= iPie Then
                        If m_arrItemsHighlight(iPie) <> "" Then
                            'displace selected items
                            Dim blHalfAngle As Single = (sngStartAngle + sngExtentAngle / 2) * PI / 180
                            ' The mid-angle is converted to radians, and the rectangle moves 10%
                            ' of its size toward it. Because screen y grows downward, positive
                            ' angles run clockwise, the same way as the arcs.
                            rectShadow.Offset(CInt(Cos(blHalfAngle) * rectShadow.Width * 0.1), CInt(Sin(blHalfAngle) * rectShadow.Height * 0.1))
                        End If
                    End If
                    Dim gp As New GraphicsPath
                    gp.AddArc(rectShadow, sngStartAngle, sngExtentAngle)

                    'nested smallest circle
                    rectInner = New Rectangle(CInt(rectShadow.Left + rectShadow.Width / 2 - m_intHoleSize), CInt(rectShadow.Top + rectShadow.Height / 2 - m_intHoleSize), m_intHoleSize * 2, m_intHoleSize * 2)
                    ' The inner arc runs backward from the end angle. The outer arc, the inner arc
                    ' and CloseFigure then outline one ring segment.
                    gp.AddArc(rectInner, sngStartAngle + sngExtentAngle, -sngExtentAngle)
                    gp.CloseFigure()
                    _g.FillPath(New LinearGradientBrush(rectShadow, clrCenter1, clrCenter2, LinearGradientMode.Vertical), gp)
                    ' Restores the undisplaced rectangle so the next slice starts from the common
                    ' circle.
                    rectShadow = rectOriginal

                    'increment angle
                    sngStartAngle += sngExtentAngle

                    'increment item
                    iPie += 1
                Catch ex As Exception
                    ' The failing item is skipped and drawing goes on.
                End Try

            Next
        End If

        iPie = 0
        ' The shadow pass has advanced the angle by a full turn, so it must start again at 0 for
        ' the slices.
        sngStartAngle = 0
        For Each objT In m_arrSeries(0)
            Try
                If iPie <= UBound(m_arrSeriesColor) Then
                    If m_blnSolidColor Then
                        clrBack1 = m_arrSeriesColor(iPie)
                        clrBack2 = clrBack1
                    Else
                        clrBack1 = ControlPaint.Dark(m_arrSeriesColor(iPie), 0.2)
                        clrBack2 = ControlPaint.Light(m_arrSeriesColor(iPie), 0.2)
                    End If
                    clrCenter1 = Color.FromArgb(100, clrBack1.R, clrBack1.G, clrBack1.B)
                    clrCenter2 = Color.FromArgb(100, clrBack2.R, clrBack2.G, clrBack2.B)

                End If

                ' rectOriginal holds the undisplaced circle, which is put back after filling.
                rectOriginal = rectbig
                sngExtentAngle = (Abs(objT) * 360.0F / m_dblSeriesRangeSumY(0))

                ' Slices narrower than 1 degree are neither drawn nor captioned, but their angle
                ' is still added below so later slices keep their place.
                If sngExtentAngle >= 1 Then
                    If UBound(m_arrItemsHighlight) >= iPie Then
                        If m_arrItemsHighlight(iPie) <> "" Then
                            'displace selected items
                            Dim blHalfAngle As Single = (sngStartAngle + sngExtentAngle / 2) * PI / 180
                            rectbig.Offset(CInt(Cos(blHalfAngle) * rectbig.Width * 0.1), CInt(Sin(blHalfAngle) * rectbig.Height * 0.1))
                        End If
                    End If
                    Dim gp As New GraphicsPath
                    gp.AddArc(rectbig, sngStartAngle, sngExtentAngle)

                    'nested smallest circle
                    rectInner = New Rectangle(CInt(rectbig.Left + rectbig.Width / 2 - m_intHoleSize), CInt(rectbig.Top + rectbig.Height / 2 - m_intHoleSize), m_intHoleSize * 2, m_intHoleSize * 2)
                    gp.AddArc(rectInner, sngStartAngle + sngExtentAngle, -sngExtentAngle)

                    gp.CloseFigure()

                    _g.FillPath(New LinearGradientBrush(rectbig, clrBack1, clrBack2, LinearGradientMode.Vertical), gp)
                    ' The outline uses the translucent form of the first gradient colour.
                    Dim penBorder As New Pen(clrCenter1)
                    _g.DrawPath(penBorder, gp)
                    ' From here on, caption positions use the common circle, while the hot zone
                    ' path gp keeps the displaced shape.
                    rectbig = rectOriginal


                    If m_blnShowValues Or m_blnHotSpots Then
                        If UBound(m_arrItemsLegend) >= iPie Then
                            ' Items without a legend entry are named by their 1-based position,
                            ' such as "Item 3".
                            sEtiqueta = m_arrItemsLegend(iPie)
                        Else
                            sEtiqueta = "Item " & iPie + 1
                        End If
                        ' The percent comes from the angle: 90 degrees gives 25.
                        sEtiqueta = sEtiqueta & " (" & (sngExtentAngle * 100 / 360).ToString(m_strValuesFormat) & "%)"
                        ' desp is the horizontal distance between the start and end points of the
                        ' arc on the outer rim. For start 0, extent 90 and width 200, x = 100 and
                        ' the end gives about 0, so desp = 100. It is kept as Int32, so it is
                        ' rounded.
                        Dim x As Single = Cos(sngStartAngle * PI / 180) * (rectbig.Width / 2)
                        Dim desp As Int32 = Cos((sngStartAngle + sngExtentAngle) * PI / 180) * (rectbig.Width / 2)
                        desp = Abs(Math.Max(desp, x) - Math.Min(desp, x))
                        ' x and y are the offsets from the centre of the rim point at the slice's
                        ' mid-angle.
                        x = Cos((sngStartAngle + sngExtentAngle / 2) * PI / 180) * (rectbig.Width / 2)
                        Dim y As Single = Sin((sngStartAngle + sngExtentAngle / 2) * PI / 180) * (rectbig.Height / 2)
                        Dim zi As ValueCaption = Nothing
                        Select Case m_ValuesLocationStyle
                            Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
                                ' The caption goes inside at 70% of the radius only when the
                                ' slice's horizontal span is wider than the caption width.
                                ' Otherwise it goes on the rim, with the second point at 90%.
                                If desp > lenCaption Then
                                    zi = New ValueCaption(0, CType(iPie, Int32), CType(x * 0.7 + rectbig.Left + rectbig.Width / 2, Single), CType(y * 0.7 + rectbig.Top + rectbig.Height / 2, Single), sEtiqueta, sngExtentAngle, CType(x * 0.7 + rectbig.Left + rectbig.Width / 2, Single), CType(y * 0.7 + rectbig.Top + rectbig.Height / 2, Single), 0, 0)
                                Else
                                    zi = New ValueCaption(0, CType(iPie, Int32), CType(x + rectbig.Left + rectbig.Width / 2, Single), CType(y + rectbig.Top + rectbig.Height / 2, Single), sEtiqueta, sngExtentAngle, CType(x * 0.9 + rectbig.Left + rectbig.Width / 2, Single), CType(y * 0.9 + rectbig.Top + rectbig.Height / 2, Single), 0, 0)
                                End If

                            Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
                                zi = New ValueCaption(0, iPie, CType(x + rectbig.Left + rectbig.Width / 2, Single), CType(y + rectbig.Top + rectbig.Height / 2, Single), sEtiqueta, sngExtentAngle)

                            Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
                                ' Smart placement puts the caption one caption width beyond the
                                ' right or left edge of the circle, on the side of the mid-angle.
                                ' The final argument is 1 for the right and -1 for the left.
                                If x > 0 Then
                                    zi = New ValueCaption(0, CType(iPie, Int32), rectbig.Left + rectbig.Width + lenCaption, CType(y * 0.9 + rectbig.Top + rectbig.Height / 2, Single), sEtiqueta, sngExtentAngle, CType(x * 0.9 + rectbig.Left + rectbig.Width / 2, Single), CType(y * 0.9 + rectbig.Top + rectbig.Height / 2, Single), 0, 1)
                                Else
                                    zi = New ValueCaption(0, CType(iPie, Int32), rectbig.Left - lenCaption, CType(y * 0.9 + rectbig.Top + rectbig.Height / 2, Single), sEtiqueta, sngExtentAngle, CType(x * 0.9 + rectbig.Left + rectbig.Width / 2, Single), CType(y * 0.9 + rectbig.Top + rectbig.Height / 2, Single), 0, -1)
                                End If
                        End Select
                        ' The hot zone is the ring-segment path itself.
                        zi.AddZonePath(gp)
                        m_vcc.AddCaption(zi)
                    End If
                End If
                'increment angle
                sngStartAngle += sngExtentAngle

                'increment item
                iPie += 1


            Catch ex As Exception
                ' When an item throws, its angle and index increments are not reached, so the next
                ' item is drawn from the same start angle and colour index.
                Application.DoEvents()
            End Try

        Next
    End Sub
#End Region
#Region "3.7.3.3. Draw Score3d Pie graph"

    ''' <summary>
    ''' Draws every series as a concentric tilted pie, each one flatter and narrower than the one
    ''' before. Each pie is painted as a stack of slice layers, and the top face carries the borders
    ''' and captions.
    ''' </summary>
    Private Sub m_DrawPieGraph3d(ByVal r As Rectangle)
        Dim blnTapaSuperior As Boolean
        Dim clrBack1 As Color
        Dim clrBack2 As Color
        Dim clrCenter1 As Color
        Dim clrCenter2 As Color
        Dim sf As New StringFormat
        Dim gp As New GraphicsPath
        Dim MainIndex As Int64
        Dim intLayer As Int32
        Dim iOuter As Integer
        Dim sngStartAngle As Single
        Dim sngExtentAngle As Single
        Dim sngStartAngleOriginal As Single
        Dim rectanglebigOuter3d As Rectangle
        Dim rectOriginal As Rectangle
        Dim objT As Object

        Dim lenCaption As Single
        If m_lngNumX = 0 Then Exit Sub

        ' Any non-empty highlight entry sets blnTapaSuperior, which triggers the 10% shrink below.
        For MainIndex = 0 To UBound(m_arrItemsHighlight)
            If m_arrItemsHighlight(MainIndex) <> "" Then
                blnTapaSuperior = True
                Exit For
            End If
        Next
        ' Reserves m_intDepth pixels per series at the bottom for the layer stacks. For example,
        ' depth 10 and two series take 20 px off the height.
        r = New Rectangle(r.Left, r.Top, r.Width, r.Height - (m_intDepth * m_arrSeries.Length))
        If blnTapaSuperior Then
            ' MainIndex is reused as the shrink amount, 10% of the shorter side. It is reset to 0
            ' before use as the slice index.
            MainIndex = Min(r.Width, r.Height) * 0.1
            r = New Rectangle(CInt(r.Left + MainIndex / 2), CInt(r.Top + MainIndex / 2), CInt(r.Width - MainIndex), CInt(r.Height - MainIndex))
        End If
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        lenCaption = _g.MeasureString(m_dblSeriesMaxY.ToString(m_strValuesFormat) + " (100%)", m_ValuesFont).Width
        For iOuter = 0 To m_arrSeries.Length - 1
            'reduce the height according to x rotation, for the iOuter element
            rectanglebigOuter3d = New Rectangle(CInt(r.Left + r.Width / 2 - r.Height / 2 + m_sngSlantX * iOuter / 2), _
                                                    CInt(r.Top + m_sngSlantY / 2 - m_sngSlantY * iOuter / 2 + m_sngSlantX * iOuter / 2), _
                                                    CInt(r.Height - (m_sngSlantX * iOuter)), _
                                                    CInt(r.Height - m_sngSlantY - (m_intDepth * iOuter)))
            ' Layers are painted from the lowest offset (m_intDepth pixels down) up to offset
            ' 0, so each higher layer covers the one below and the top face is drawn last.
            ' Here intLayer is the layer offset in pixels, and MainIndex is the slice index.
            For intLayer = m_intDepth To 0 Step -1
                MainIndex = 0
                ' Slices start at 90 degrees, the bottom of the ellipse, and sweep with negative
                ' extents, so they run counter-clockwise on screen.
                sngStartAngle = 90
                For Each objT In m_arrSeries(iOuter)
                    Try
                        If MainIndex <= UBound(m_arrSeriesColor) Then
                            ' Only layers nearer the top than a quarter of SlantY get a
                            ' reduced ramp factor. It falls linearly to 0 at the top face. For
                            ' example, SlantY 40 and intLayer 5 give 0.2 - 0.2*5/10 = 0.1. With
                            ' SlantY 0 this branch is never taken, so the division is never
                            ' reached.
                            If intLayer < m_sngSlantY * 0.25 Then
                                'Calculate colors for the back (light), makes the pies more realistic.
                                m_CalculateColorRampFromItem(iOuter, MainIndex, clrBack1, clrCenter1, clrBack2, clrCenter2, False, 0.2 - 0.2 * (m_sngSlantY * 0.25 - intLayer) / (m_sngSlantY * 0.25))
                            Else
                                m_CalculateColorRampFromItem(iOuter, MainIndex, clrBack1, clrCenter1, clrBack2, clrCenter2, False, 0.2)
                            End If
                        End If
                        sngExtentAngle = (Abs(objT) * 360.0F / m_dblSeriesRangeSumY(iOuter))
                        sngStartAngleOriginal = sngStartAngle
                        gp.Reset()
                        gp.StartFigure()
                        rectOriginal = New Rectangle(rectanglebigOuter3d.Left, rectanglebigOuter3d.Top, rectanglebigOuter3d.Width, rectanglebigOuter3d.Height)

                        If UBound(m_arrItemsHighlight) >= MainIndex AndAlso m_arrItemsHighlight(MainIndex) <> "" Then
                            'displace selected items
                            Dim blHalfAngle As Single = (sngStartAngle - sngExtentAngle / 2) * PI / 180
                            rectOriginal.Offset(CInt(Cos(blHalfAngle) * rectOriginal.Width * 0.1), CInt(Sin(blHalfAngle) * rectOriginal.Height * 0.1))
                        End If
                        gp.AddArc(rectOriginal, sngStartAngleOriginal, -sngExtentAngle)
                        ' Each layer's ellipse is moved down by intLayer pixels and gets the same
                        ' highlight offset. The layers stacked together form the slice's side
                        ' wall.
                        rectOriginal = New Rectangle(rectanglebigOuter3d.Left, rectanglebigOuter3d.Top + intLayer, rectanglebigOuter3d.Width, rectanglebigOuter3d.Height)
                        If UBound(m_arrItemsHighlight) >= MainIndex AndAlso m_arrItemsHighlight(MainIndex) <> "" Then
                            'displace selected items
                            Dim blHalfAngle As Single = (sngStartAngle - sngExtentAngle / 2) * PI / 180
                            rectOriginal.Offset(CInt(Cos(blHalfAngle) * rectOriginal.Width * 0.1), CInt(Sin(blHalfAngle) * rectOriginal.Height * 0.1))
                        End If
                        ' Side layers use the second colour pair, and only the top face (intLayer
                        ' 0) uses the first.
                        If intLayer > 0 Then
                            _g.FillPie(New LinearGradientBrush(rectOriginal, clrBack2, clrCenter2, LinearGradientMode.Vertical), rectOriginal, sngStartAngleOriginal, -sngExtentAngle)
                        Else
                            _g.FillPie(New LinearGradientBrush(rectOriginal, clrBack1, clrCenter1, LinearGradientMode.Vertical), rectOriginal, sngStartAngleOriginal, -sngExtentAngle)
                        End If

                        ' Borders, captions and hot zones are made only for the top face, and only
                        ' when m_intDepth is not 0, since layer 0 would otherwise also be the
                        ' first layer. m_blnShowValues or m_blnHotSpots must also be set.
                        If intLayer <> m_intDepth AndAlso intLayer = 0 AndAlso (m_blnShowValues Or m_blnHotSpots) Then
                            If Not m_PieBorderStyle.Color = Color.Transparent Then
                                _g.DrawPie(m_PieBorderStyle, rectOriginal, sngStartAngleOriginal, -sngExtentAngle)
                            End If
                            ' desp is the horizontal span of the arc on the unshifted ellipse. It
                            ' decides between an inside and a rim caption, as in the doughnut.
                            Dim x As Single = Cos(sngStartAngle * PI / 180) * (rectanglebigOuter3d.Width / 2)
                            Dim desp As Single = Cos((sngStartAngle + sngExtentAngle) * PI / 180) * (rectanglebigOuter3d.Width / 2)
                            desp = Abs(Math.Max(desp, x) - Math.Min(desp, x))
                            ' The mid-angle is start - extent/2 because the sweep is negative. The
                            ' label point lies 10 px outside the ellipse rim, measured from the
                            ' centre of the displaced slice.
                            Dim coseno As Double = Cos((sngStartAngle - sngExtentAngle / 2) * PI / 180)
                            x = coseno * (rectOriginal.Width / 2 + 10)
                            Dim seno As Double = Sin((sngStartAngle - sngExtentAngle / 2) * PI / 180)
                            Dim y As Single = seno * (rectOriginal.Height / 2 + 10)

                            Dim Etiqueta As String
                            If UBound(m_arrItemsLegend) >= MainIndex Then
                                Etiqueta = m_arrItemsLegend(MainIndex)
                            Else
                                Etiqueta = "Item " & (MainIndex + 1).ToString
                            End If
                            ' Here the percent comes from the value, not the angle, and it is
                            ' rounded to a whole number.
                            Dim valor As Single = Abs(objT) / m_dblSeriesRangeSumY(iOuter) * 100
                            Etiqueta = Etiqueta & " (" & valor.ToString("0") & "%)"
                            Dim zi As ValueCaption = Nothing
                            Select Case m_ValuesLocationStyle
                                Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
                                    If desp > lenCaption Then
                                        zi = New ValueCaption(0, CType(MainIndex, Int32), CType(x * 0.7 + rectOriginal.Left + rectOriginal.Width / 2, Single), CType(y * 0.7 + rectOriginal.Top + rectOriginal.Height / 2, Single), Etiqueta, sngExtentAngle, CType(x * 0.7 + rectOriginal.Left + rectOriginal.Width / 2, Single), CType(y * 0.7 + rectOriginal.Top + rectOriginal.Height / 2, Single), 0, 0)
                                    Else
                                        zi = New ValueCaption(0, CType(MainIndex, Int32), CType(x + rectOriginal.Left + rectOriginal.Width / 2, Single), CType(y + rectOriginal.Top + rectOriginal.Height / 2, Single), Etiqueta, sngExtentAngle, CType(x * 0.9 + rectOriginal.Left + rectOriginal.Width / 2, Single), CType(y * 0.9 + rectOriginal.Top + rectOriginal.Height / 2, Single), 0, 0)
                                    End If

                                Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
                                    ' Unlike the other styles, the default style passes the
                                    ' mid-angle cosine and sine as the last two arguments.
                                    zi = New ValueCaption(0, MainIndex, CType(x * 0.9 + rectOriginal.Left + rectOriginal.Width / 2, Single), CType(y * 0.9 + rectOriginal.Top + rectOriginal.Height / 2, Single), Etiqueta, sngExtentAngle, CType(x * 0.9 + rectOriginal.Left + rectOriginal.Width / 2, Single), CType(y * 0.9 + rectOriginal.Top + rectOriginal.Height / 2, Single), coseno, seno)

                                Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
                                    If x > 0 Then
                                        ' The right or left caption sits one caption width beyond
                                        ' the ellipse, at 80% of the label height, with 1 or -1
                                        ' marking the side.
                                        zi = New ValueCaption(0, CType(MainIndex, Int32), rectOriginal.Left + rectOriginal.Width + lenCaption, CType(y * 0.8 + rectOriginal.Top + rectOriginal.Height / 2, Single), Etiqueta, sngExtentAngle, CType(x * 0.8 + rectOriginal.Left + rectOriginal.Width / 2, Single), CType(y * 0.8 + rectOriginal.Top + rectOriginal.Height / 2, Single), 0, 1)
                                    Else
                                        zi = New ValueCaption(0, CType(MainIndex, Int32), rectOriginal.Left - lenCaption, CType(y * 0.8 + rectOriginal.Top + rectOriginal.Height / 2, Single), Etiqueta, sngExtentAngle, CType(x * 0.8 + rectOriginal.Left + rectOriginal.Width / 2, Single), CType(y * 0.8 + rectOriginal.Top + rectOriginal.Height / 2, Single), 0, -1)
                                    End If
                            End Select
                            ' The hot zone is the top-face sector on the displaced ellipse, with
                            ' the same negative sweep as the fill.
                            zi.AddZonePie(rectOriginal, sngStartAngle, -sngExtentAngle)
                            m_vcc.AddCaption(zi)

                        End If
                        'increment angle
                        sngStartAngle -= sngExtentAngle

                        'increment item
                        MainIndex += 1
                    Catch
                    End Try
                Next
            Next
        Next
    End Sub
#End Region

#End Region

End Class
