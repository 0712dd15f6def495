' Draws a 3D surface for the control in one of two ways, in both cases scaling each (x, y, z)
' point into the rectangle r, projecting it, then drawing the pieces from a depth-ordered list.
' m_DrawXYZSurfaceQuads joins neighbouring series into four-cornered cells, shaded by height, and
' uses m_XYZ_Rows first to split a single series into rows of equal Z. m_DrawXYZSurfaceTriangle
' reads series 0 three points at a time as separate triangles. Both call m_DrawGridXYZ_Start twice
' before any surface and m_DrawGridXYZ_Box last, and share the series min/range fields,
' m_XAxisReverse, the _g graphics and the m_vcc caption collection.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices.RuntimeHelpers


Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable


#Region "Member Attributes"

    ' Surface Properties

    Private m_objState As Object
#End Region

#Region "Public Properties - Data Series Data"

#End Region

#Region "Private Methods'"


    ''' <summary>
    ''' Each cell takes two consecutive points from series i and the matching two from series i + 1,
    ''' so series must be in step point by point.
    ''' </summary>
    Private Sub m_DrawXYZSurfaceQuads(ByVal r As System.Drawing.Rectangle)

        If m_lngNumX = 0 Then Exit Sub


        m_DrawGridXYZ_Start(r, False, False)
        m_DrawGridXYZ_Start(r, False, True)

        Dim i As Integer



        ' draw the Value
        Dim enumSeries0, enumSeries1 As System.Collections.IEnumerator

        Dim oXYZ0, oXYZ1, oXYZ00, oXYZ01 As System.Drawing.PointF
        Dim valx0, valy0, valz0 As Single
        Dim valx1, valy1, valz1 As Single
        Dim colorLight, colorDark As System.Drawing.Color
        Dim alpha As Integer 'alpha transperancy base color
        Dim v0, v1, v00, v10 As vector

        Dim hsbColorStart As HsbColorUtil
        Dim hsbColorEnd As HsbColorUtil
        Dim clr As Color
        Dim hsb0, hsb1, hsb11 As Single
        Dim hsbLast0, hsbLast1 As Single

        Dim sbr As System.Drawing.SolidBrush
        Dim lgbr As LinearGradientBrush

        v0 = Nothing
        v00 = Nothing
        v1 = Nothing
        v10 = Nothing
        hsbColorStart = Nothing
        hsbColorEnd = Nothing

        ' Picks the end colours for height shading; if the brush is not of the type its case
        ' expects, colorLight, colorDark and alpha stay at their defaults.
        Select Case m_SurfaceGradientType
            Case SURFACE_GRADIENT_TYPE.ONE_COLOR

                If TypeOf m_SurfaceBrushStyle Is System.Drawing.SolidBrush Then
                    sbr = CType(m_SurfaceBrushStyle, System.Drawing.SolidBrush)
                    colorLight = System.Windows.Forms.ControlPaint.Light(sbr.Color)
                    colorDark = System.Windows.Forms.ControlPaint.Dark(sbr.Color)
                    alpha = sbr.Color.A
                End If
            Case SURFACE_GRADIENT_TYPE.TWO_COLORS_LINEAR_GRADIENT
                If TypeOf m_SurfaceBrushStyle Is LinearGradientBrush Then
                    lgbr = CType(m_SurfaceBrushStyle, LinearGradientBrush)
                    colorDark = lgbr.LinearColors(0)
                    colorLight = lgbr.LinearColors(1)
                    alpha = colorDark.A
                End If


            Case SURFACE_GRADIENT_TYPE.TWO_COLORS_HUE_GRADIENT
                hsbColorStart = m_SurfaceGradientHueStart
                hsbColorEnd = m_SurfaceGradientHueEnd
        End Select


        ' Points added one by one into one series are joined as rows of one Z each.
        Dim arrSeries() As ArrayList = m_arrSeries
        ' A single series is regrouped into one series per Z; if m_XYZ_Rows keeps it whole, the
        ' pair loop below runs zero times and only the grid and box are drawn.
        If UBound(arrSeries) = 0 Then arrSeries = m_XYZ_Rows(arrSeries(0))

        Dim nCount2 As Integer = 0
        Dim nQuad As Integer = -1
        ' Room for one cell per point of every series, for example 3 series with m_lngNumX of 10
        ' give slots 0 to 29; nQuad is the last slot used.
        Dim nQuadMax As Integer = (UBound(arrSeries) + 1) * m_lngNumX - 1
        Dim arrQuads(nQuadMax) As quad


        Dim vc0, vc1 As ValueCaption

        Dim j As Integer
        For i = 0 To UBound(arrSeries) - 1

            nCount2 = 0
            enumSeries0 = arrSeries(i).GetEnumerator
            enumSeries1 = arrSeries(i + 1).GetEnumerator
            hsbLast0 = hsbLast1 = Single.MinValue
            ' And calls MoveNext on both enumerators each pass, so the walk stops with the shorter
            ' series and the rest of the longer one is not joined.
            While enumSeries0.MoveNext And enumSeries1.MoveNext

                Try
                    ' A non-array item leaves the whole method at once, before any cell is sorted
                    ' or drawn and before the box is drawn.
                    If IsArray(enumSeries0.Current) = False Then Exit Sub

                    valx0 = enumSeries0.Current(0)
                    valy0 = enumSeries0.Current(1)
                    valz0 = enumSeries0.Current(2)

                    valx1 = enumSeries1.Current(0)
                    valy1 = enumSeries1.Current(1)
                    valz1 = enumSeries1.Current(2)

                    ' series i
                    Dim u0x, u0y, u0z As Single
                    ' The two Middle terms cancel, leaving (value - min) / range scaled to the
                    ' width: minX 0, rangeX 10, width 200 and x 2 give 40, which becomes 160 when
                    ' the axis is not reversed.
                    u0x = (valx0 - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width + m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width
                    u0y = (valy0 - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    ' Depth is scaled to r.Width as well, not to a height.
                    u0z = (valz0 - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width - m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width + m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width
                    If m_XAxisReverse = False Then u0x = r.Width - u0x
                    ' The projection calls take the coordinates in the order z, y, x.
                    oXYZ0 = m_transformToXY(r, u0z, u0y, u0x)
                    v0 = m_transformVector(u0z, u0y, u0x)

                    ' series i + 1
                    Dim u1x, u1y, u1z As Single
                    u1x = (valx1 - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width + m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width
                    u1y = (valy1 - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    u1z = (valz1 - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width - m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width + m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width
                    If m_XAxisReverse = False Then u1x = r.Width - u1x
                    oXYZ1 = m_transformToXY(r, u1z, u1y, u1x)
                    v1 = m_transformVector(u1z, u1y, u1x)

                    ' Height as a fraction of the Y range, for example y 30 with minY 10 and
                    ' rangeY 40 gives 0.5; the cell shade comes from these fractions.
                    hsb0 = (valy0 - m_dblSeriesMinY) / m_dblSeriesRangeY
                    hsb1 = (valy1 - m_dblSeriesMinY) / m_dblSeriesRangeY
                    If hsbLast0 <> Single.MinValue Then
                        ' Averages the heights of this column and the previous one, e.g. 0.2, 0.4,
                        ' 0.6 and 0.8 give 0.5.
                        hsb11 = (hsb0 + hsb1 + hsbLast0 + hsbLast1) / 4
                    Else
                        hsb11 = (hsb0 + hsb1) / 2
                    End If
                    hsbLast0 = hsb0
                    hsbLast1 = hsb1

                    ' The first column of a pair only records corners; cells start from the second
                    ' column, joining each column to the one before.
                    If nCount2 > 0 Then

                        If m_SurfaceWireOnly = False Then

                            If m_SurfaceGradientType = SURFACE_GRADIENT_TYPE.TWO_COLORS_HUE_GRADIENT Then
                                Dim hue, lum, sat As Double
                                ' Each HSB part moves linearly from start to end: start hue 0, end
                                ' hue 240 and hsb11 0.25 give hue 60, then hue is held within 0 to
                                ' 360.
                                hue = hsb11 * (hsbColorEnd.Hue - hsbColorStart.Hue) + hsbColorStart.Hue
                                lum = hsb11 * (hsbColorEnd.Luminance - hsbColorStart.Luminance) + hsbColorStart.Luminance
                                sat = hsb11 * (hsbColorEnd.Saturation - hsbColorStart.Saturation) + hsbColorStart.Saturation
                                If hue < 0 Then hue = 0 Else If hue > 360 Then hue = 360
                                Dim clru As New HsbColorUtil(hue, lum, sat)
                                clr = clru.Color

                            Else
                                ' The brightness limits are percentages, so a minimum of 20 holds
                                ' the fraction at no less than 0.2.
                                If hsb11 < m_SurfaceBrushMinBrightness / 100 Then
                                    hsb11 = m_SurfaceBrushMinBrightness / 100
                                Else
                                    If hsb11 > m_SurfaceBrushMaxBrightness / 100 Then hsb11 = m_SurfaceBrushMaxBrightness / 100
                                End If

                                ' colorLight --> colorDark
                                Dim r_ As Integer = hsb11 * (CInt(colorLight.R) - colorDark.R) + colorDark.R
                                Dim g_ As Integer = hsb11 * (CInt(colorLight.G) - colorDark.G) + colorDark.G
                                Dim b_ As Integer = hsb11 * (CInt(colorLight.B) - colorDark.B) + colorDark.B

                                ' Each channel runs from the dark colour at 0 to the light colour
                                ' at 1, e.g. dark R 40 and light R 200 at 0.5 give 120; values
                                ' above 255 are capped.
                                clr = System.Drawing.Color.FromArgb(alpha, Math.Min(r_, 255), Math.Min(g_, 255), Math.Min(b_, 255))
                            End If
                        End If

                        ' normale
                        Dim vn As vector
                        Dim vd0, vd1 As vector

                        vd0 = v10 - v1
                        vd1 = v0 - v1

                        ' The z part of this product decides whether the cell is kept in wire-only
                        ' mode.
                        vn = vd0 * vd1

                        ' Filled surfaces keep every cell; wire-only surfaces keep just the cells
                        ' whose vn.z is negative.
                        If vn.z < 0 Or m_SurfaceWireOnly = False Then
                            nQuad += 1
                            arrQuads(nQuad) = Nothing
                            ' Corners run previous and current point of series i + 1, then current
                            ' and previous of series i, so they go round the cell in order.
                            arrQuads(nQuad).p0 = oXYZ01 : arrQuads(nQuad).p1 = oXYZ1
                            arrQuads(nQuad).p2 = oXYZ0 : arrQuads(nQuad).p3 = oXYZ00
                            ' Mean depth of the four corners is the value the sort below works on.
                            arrQuads(nQuad).z = (v00.z + v0.z + v10.z + v1.z) / 4
                            arrQuads(nQuad).color = clr
                            ' Caption text is x:y:z of the series i point in m_strValuesFormat,
                            ' placed 15 pixels above that point.
                            arrQuads(nQuad).vc = New ValueCaption(i, nCount2, oXYZ0.X, oXYZ0.Y - 15, valx0.ToString(m_strValuesFormat) & ":" & valy0.ToString(m_strValuesFormat) & ":" & valz0.ToString(m_strValuesFormat), 0, oXYZ0.X, oXYZ0.Y, 0, 0)
                        End If

                        ' On the last pair the series i + 1 points never become the series i side
                        ' of a cell, so their captions go straight into m_vcc.
                        If i = UBound(arrSeries) - 1 Then
                            vc0 = New ValueCaption(i + 1, nCount2, oXYZ1.X, oXYZ1.Y - 15, valx1.ToString(m_strValuesFormat) & ":" & valy1.ToString(m_strValuesFormat) & ":" & valz1.ToString(m_strValuesFormat), 0, oXYZ1.X, oXYZ1.Y, 0, 0)
                            m_vcc.AddCaption(vc0)
                        End If
                    Else
                        ' First-column captions are added directly, whether or not values or hot
                        ' spots are on, unlike captions of cells.
                        vc1 = New ValueCaption(i, nCount2, oXYZ0.X, oXYZ0.Y - 15, valx0.ToString(m_strValuesFormat) & ":" & valy0.ToString(m_strValuesFormat) & ":" & valz0.ToString(m_strValuesFormat), 0, oXYZ0.X, oXYZ0.Y, 0, 0)
                        m_vcc.AddCaption(vc1)

                        If i = UBound(arrSeries) - 1 Then
                            vc1 = New ValueCaption(i + 1, nCount2, oXYZ1.X, oXYZ1.Y - 15, valx1.ToString(m_strValuesFormat) & ":" & valy1.ToString(m_strValuesFormat) & ":" & valz1.ToString(m_strValuesFormat), 0, oXYZ1.X, oXYZ1.Y, 0, 0)
                            m_vcc.AddCaption(vc1)
                        End If
                    End If


                    ' The current corners and vectors become the previous ones for the next cell.
                    oXYZ00 = oXYZ0
                    oXYZ01 = oXYZ1
                    v00 = v0
                    v10 = v1

                    nCount2 += 1

                Catch ex As Exception
                    ' On an exception the previous corners and nCount2 are not updated, so the
                    ' next quad joins to the last point that succeeded.
                    ' The failing item is skipped and drawing goes on.
                End Try

            End While
        Next

        Dim qc As New SurfaceQuadComparerClass
        ' Only the slots filled so far are sorted; with no cells the count is 0 and nothing moves.
        Array.Sort(arrQuads, 0, nQuad + 1, qc)

        For j = 0 To nQuad
            ' Slots with no caption were never filled and are skipped.
            If arrQuads(j).vc IsNot Nothing Then
                If m_SurfaceWireOnly = False Then _g.FillPolygon(New System.Drawing.SolidBrush(arrQuads(j).color), {arrQuads(j).p0, arrQuads(j).p1, arrQuads(j).p2, arrQuads(j).p3})
                ' The outline uses the first series line style and is left out when its colour is
                ' Transparent.
                If SeriesLineStyle(0).Color <> System.Drawing.Color.Transparent Then _g.DrawPolygon(SeriesLineStyle(0), {arrQuads(j).p0, arrQuads(j).p1, arrQuads(j).p2, arrQuads(j).p3})
                ' Cell captions are added in drawing order.
                If m_blnShowValues Or m_blnHotSpots Then m_vcc.AddCaption(arrQuads(j).vc)
            End If
        Next

        ' The box is drawn last so it lies over the surface.
        m_DrawGridXYZ_Box(r, True)

    End Sub

    ''' <summary>
    ''' Lays the (x, y, z) points of one series into one series per Z, by ascending Z and X, as the
    ''' surface joins neighbouring series; a series holding anything else is kept as it is.
    ''' </summary>
    Private Function m_XYZ_Rows(ByVal serie As ArrayList) As ArrayList()
        Dim rows As New List(Of ArrayList)
        ' Any item that is not an array of at least three values keeps the series whole, as a
        ' one-element result.
        If serie.Cast(Of Object).Any(Function(o) Not IsArray(o) OrElse UBound(o) < 2) Then Return {serie}
        ' Sorting by Z first and X second puts each row together, in ascending X inside the row.
        For Each p As Object In serie.Cast(Of Object).OrderBy(Function(o) CDbl(o(2))).ThenBy(Function(o) CDbl(o(0)))
            ' A new row starts whenever Z differs exactly from that of the last row's first point:
            ' (1,5,0), (0,3,0), (0,2,1) give rows [(0,3,0), (1,5,0)] and [(0,2,1)]; an empty
            ' series gives no rows.
            If rows.Count = 0 OrElse CDbl(rows(rows.Count - 1)(0)(2)) <> CDbl(p(2)) Then rows.Add(New ArrayList)
            rows(rows.Count - 1).Add(p)
        Next
        Return rows.ToArray()
    End Function

    ''' <summary>
    ''' Draws series 0 as separate triangles made of three consecutive points each; triangles share
    ''' no corners.
    ''' </summary>
    Private Sub m_DrawXYZSurfaceTriangle(ByVal r As System.Drawing.Rectangle)
        If m_lngNumX = 0 Then Exit Sub

        m_DrawGridXYZ_Start(r, False, False)
        m_DrawGridXYZ_Start(r, False, True)

        ' draw the Value
        Dim enumSeries As System.Collections.IEnumerator

        Dim val0 As Single
        Dim oXYZ0, oXYZ1, oXYZ2 As System.Drawing.PointF
        Dim valx0, valy0, valz0 As Single
        Dim color As System.Drawing.Color
        Dim v0, v1, v2 As vector

        Dim sbr As System.Drawing.SolidBrush
        ' The brush must be a SolidBrush, as CType fails for any other brush type.
        sbr = CType(m_SurfaceBrushStyle, System.Drawing.SolidBrush)
        color = sbr.Color

        Dim tmp As tri
        Dim nCount As Integer = 0

        Dim nSize As Integer = m_arrSeries(0).Count
        ' Triangles fill slots 1 to nCount, and slot 0 stays unused; one slot per point leaves
        ' enough room for every possible triangle.
        Dim arrTriangles(nSize) As tri
        Dim nPoint As Integer = 0

        enumSeries = m_arrSeries(0).GetEnumerator
        v0 = Nothing
        v1 = Nothing
        v2 = Nothing

        ' Each pass reads one triangle; a series ending part way through a triangle ends the loop,
        ' and that partial triangle is not drawn.
        While enumSeries.MoveNext

            Try
                ' Only the first point of each triple is checked; a non-array there leaves before
                ' anything is drawn.
                If IsArray(enumSeries.Current) = False Then Exit Sub
                valx0 = (enumSeries.Current(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width + m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width
                valy0 = (enumSeries.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                valz0 = (enumSeries.Current(2) - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width - m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width + m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width
                If m_XAxisReverse = False Then valx0 = r.Width - valx0

                oXYZ0 = m_transformToXY(r, valz0, valy0, valx0)
                v0 = m_transformVector(valz0, valy0, valx0)

                If enumSeries.MoveNext = False Then Exit While
                valx0 = (enumSeries.Current(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width + m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width
                valy0 = (enumSeries.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                valz0 = (enumSeries.Current(2) - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width - m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width + m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width
                If m_XAxisReverse = False Then valx0 = r.Width - valx0
                oXYZ1 = m_transformToXY(r, valz0, valy0, valx0)
                v1 = m_transformVector(valz0, valy0, valx0)


                If enumSeries.MoveNext = False Then Exit While
                valx0 = (enumSeries.Current(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width + m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width
                valy0 = (enumSeries.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                valz0 = (enumSeries.Current(2) - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width - m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width + m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width
                If m_XAxisReverse = False Then valx0 = r.Width - valx0
                oXYZ2 = m_transformToXY(r, valz0, valy0, valx0)
                v2 = m_transformVector(valz0, valy0, valx0)

                Dim clr As System.Drawing.Color
                ' The shade uses the Y of the third point as a percentage of the range, held
                ' between the brightness limits.
                val0 = (enumSeries.Current(1) - m_dblSeriesMinY) * 100 / m_dblSeriesRangeY
                If val0 < m_SurfaceBrushMinBrightness Then
                    val0 = m_SurfaceBrushMinBrightness
                ElseIf val0 > m_SurfaceBrushMaxBrightness Then
                    val0 = m_SurfaceBrushMaxBrightness
                End If

                ' Each channel is scaled by that percentage: R 200 at 60 gives 120; a channel
                ' pushed past 255 makes FromArgb throw, and the catch drops that triangle.
                Dim r_ As Integer = color.R * val0 / 100
                Dim g_ As Integer = color.G * val0 / 100
                Dim b_ As Integer = color.B * val0 / 100
                clr = System.Drawing.Color.FromArgb(color.A, r_, g_, b_)

                Dim v10, v00 As vector
                v10 = v2 - v0
                v00 = v1 - v0

                Dim vn As vector
                vn = v10 * v00

                ' Triangles whose vn.z is not negative are left out, in filled and wire-only modes
                ' alike.
                If vn.z < 0 Then
                    nCount += 1
                    arrTriangles(nCount) = Nothing
                    arrTriangles(nCount).p0 = oXYZ0 : arrTriangles(nCount).p1 = oXYZ1 : arrTriangles(nCount).p2 = oXYZ2
                    arrTriangles(nCount).z = (v0.z + v1.z + v2.z) / 3
                    arrTriangles(nCount).color = clr
                    ' The caption shows the third point's values but sits above the first point.
                    arrTriangles(nCount).vc = New ValueCaption(0, nPoint, oXYZ0.X, oXYZ0.Y - 15, CDbl(enumSeries.Current(0)).ToString(m_strValuesFormat) & ":" & CDbl(enumSeries.Current(1)).ToString(m_strValuesFormat) & ":" & CDbl(enumSeries.Current(2)).ToString(m_strValuesFormat), 0, oXYZ0.X, oXYZ0.Y, 0, 0)
                End If

                ' nPoint counts every triangle read, including ones left out, so caption indexes
                ' follow the position in the series.
                nPoint += 1

            Catch ex As Exception
                ' The failing item is skipped and drawing goes on.
            End Try

        End While

        Dim j, k As Integer
        ' Exchange sort that puts larger z first, so they are drawn first and smaller z ends up on
        ' top.
        For j = 1 To nCount - 1
            For k = j + 1 To nCount
                If arrTriangles(j).z < arrTriangles(k).z Then
                    tmp = arrTriangles(j)
                    arrTriangles(j) = arrTriangles(k)
                    arrTriangles(k) = tmp
                End If
            Next
        Next

        For j = 1 To nCount

            If m_SurfaceWireOnly = False Then _g.FillPolygon(New System.Drawing.SolidBrush(arrTriangles(j).color), {arrTriangles(j).p0, arrTriangles(j).p1, arrTriangles(j).p2})
            ' Outlines are always drawn with the first series line style, with no Transparent
            ' check.
            _g.DrawPolygon(m_arrSeriesLineStyle(0), {arrTriangles(j).p0, arrTriangles(j).p1, arrTriangles(j).p2})

            If m_blnShowValues Or m_blnHotSpots Then m_vcc.AddCaption(arrTriangles(j).vc)
        Next

        m_DrawGridXYZ_Box(r, True)

    End Sub



#End Region

End Class
