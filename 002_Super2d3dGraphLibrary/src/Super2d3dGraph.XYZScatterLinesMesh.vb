' Paints the three-dimensional XYZ chart styles of the control: scatter points, polylines and a
' wireframe mesh, drawn over an optional background image faded through a color matrix.
' m_RefreshGraphXYZ draws the background, picks a draw routine by m_lngStyle, and then renders and
' highlights the captions those routines add to a fresh ValueCaptionRenderer. Each draw routine
' runs its worker twice, first with blnDraw False and then True. Every worker scales each (x, y,
' z) item of m_arrSeries into the rectangle, projects it through m_transformToXY, and brackets the
' work between m_DrawGridXYZ_Start and m_DrawGridXYZ_Box.
Option Strict Off
Option Explicit On

Imports System.Collections
Imports System.Drawing.Imaging

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable


    ' Variables


#Region "protected methods"

    ''' <summary>
    ''' A new renderer is built on each call, before the dispatch below, because the draw routines
    ''' add their captions to it and it is rendered and asked to highlight the selection at the end.
    ''' </summary>
    Friend Sub m_RefreshGraphXYZ(ByRef r As Rectangle)
        m_vcc = New ValueCaptionRenderer(_g, False, m_dblShowValuesMin, m_dblShowValuesMax)
        m_rectChart = r

        ' With no series, neither the background nor any series is drawn, but the caption render
        ' and highlight at the end still run.
        If Not (m_arrSeries Is Nothing) Then

            If Not m_GridBackgroundImage Is Nothing Then
                If m_GridBackgroundImageTransparency > 0 Then

                    Dim objColorMatrix As ColorMatrix
                    Dim objImageAttributes As ImageAttributes
                    Dim ptsArray()() As Single

                    ' Row four, column four of the matrix scales each pixel's alpha by
                    ' 1 - m_GridBackgroundImageTransparency / 100. For example, 40 multiplies alpha by
                    ' 0.6, and 100 makes it clear. A value of 0 or below skips the matrix and
                    ' draws the image as it is.
                    ptsArray = New Single(4)() {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, New Single() {0, 0, 0, CType(1 - m_GridBackgroundImageTransparency / 100, Single), 0}, New Single() {0, 0, 0, 0, 1}}


                    objColorMatrix = New ColorMatrix(ptsArray)
                    objImageAttributes = New System.Drawing.Imaging.ImageAttributes()
                    objImageAttributes.SetColorMatrix(objColorMatrix, Drawing.Imaging.ColorMatrixFlag.Default, Drawing.Imaging.ColorAdjustType.Bitmap)

                    ' The source rectangle is the whole image in pixels, stretched to fill r with
                    ' the faded alpha applied; the attributes are disposed right after this call,
                    ' their only use.
                    _g.g.DrawImage(m_GridBackgroundImage, r, 0, 0, m_GridBackgroundImage.Width, m_GridBackgroundImage.Height, GraphicsUnit.Pixel, objImageAttributes)
                    objImageAttributes.Dispose()


                Else
                    ' At zero or negative transparency the image is stretched into r with no
                    ' attributes.
                    _g.g.DrawImage(m_GridBackgroundImage, r)
                End If
            End If


            ' A style outside these five draws no series here, yet the caption render and
            ' highlight below still run.
            Select Case m_lngStyle
                Case STYLE2D3D.STYLE3D_XYZ_SCATTER
                    m_DrawXYZScatter(r)
                Case STYLE2D3D.STYLE3D_XYZ_LINE
                    m_DrawXYZLines(r)
                Case STYLE2D3D.STYLE3D_XYZ_MESH
                    m_DrawXYZMesh(r)
                Case STYLE2D3D.STYLE3D_XYZ_SURFACE
                    m_DrawXYZSurfaceQuads(r)
                Case STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE
                    m_DrawXYZSurfaceTriangle(r)
            End Select
        End If

        If m_blnShowValues Then
            ' The first argument is False only for the seven listed line, point and spline styles,
            ' so for each of the five XYZ styles dispatched above it is True.
            m_vcc.Render(Not (m_lngStyle = STYLE2D3D.STYLE2D_LINE) And Not (m_lngStyle = STYLE2D3D.STYLE2D_POINT) And Not (m_lngStyle = STYLE2D3D.STYLE2D_SPLINE) And Not (m_lngStyle = STYLE2D3D.STYLE3D_LINE) And Not (m_lngStyle = STYLE2D3D.STYLE3D_SPLINE) And Not (m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_AREA) And Not (m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA), r, m_ItemsSelected, Me)
        End If

        m_vcc.HighlightSelection(Me)

    End Sub

    Private Sub m_DrawXYZScatter(ByVal r As Rectangle)

        ' An X count of zero skips both passes, including their grid start and box calls.
        If m_lngNumX = 0 Then Exit Sub
        ' The first pass calls the same worker with blnDraw False, so the grid helpers receive
        ' False and no point or caption is produced; only the second pass draws.
        m_DrawOrNotXYZScatter(r, False)
        m_DrawOrNotXYZScatter(r, True)

    End Sub

    Private Sub m_DrawXYZMesh(ByVal r As Rectangle)

        If m_lngNumX = 0 Then Exit Sub
        m_DrawOrNotXYZMesh(r, False)
        m_DrawOrNotXYZMesh(r, True)

    End Sub

    Private Sub m_DrawXYZLines(ByVal r As Rectangle)


        If m_lngNumX = 0 Then Exit Sub
        m_DrawOrNotXYZLines(r, False)
        m_DrawOrNotXYZLines(r, True)

    End Sub


    Private Sub m_DrawOrNotXYZScatter(ByVal r As Rectangle, ByVal blnDraw As Boolean)

        Dim ptfCurrent As PointF
        Dim fltX, fltY, fltZ As Single
        Dim enumSerie As IEnumerator
        Dim intSerie, intItem As Integer ' Serie  value index

        ' The pass flag reaches the grid start before any series is handled; the matching box call
        ' at the end runs only if no item makes the method exit early.
        m_DrawGridXYZ_Start(r, False, blnDraw)
        For intSerie = 0 To UBound(m_arrSeries)
            intItem = 0
            enumSerie = m_arrSeries(intSerie).GetEnumerator

            While enumSerie.MoveNext
                Try

                    ' A non-array item leaves the whole method at once, so later series and the
                    ' closing box call are skipped for this pass.
                    If Not IsArray(enumSerie.Current) Then
                        Exit Sub
                    End If

                    ' The middle terms cancel, leaving (value - min) / range * width. For example,
                    ' min 0, range 10, value 5 and width 200 give 100; Y scales by the height and
                    ' Z also by the width.
                    fltX = (((enumSerie.Current(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width)) + (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width))
                    fltY = (((enumSerie.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)) + (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                    fltZ = (((enumSerie.Current(2) - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width - (m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width)) + (m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width))

                    ' Unless the axis is reversed, X is mirrored across the width: 50 in a width
                    ' of 200 becomes 150.
                    If Not m_XAxisReverse Then fltX = r.Width - fltX


                    ' The arguments go in Z, Y, X order, so the scaled Z fills the first
                    ' coordinate of the projection.
                    ptfCurrent = Me.m_transformToXY(r, fltZ, fltY, fltX)

                    If blnDraw Then
                        m_DrawPoint(ptfCurrent, intSerie)
                        If m_blnShowValues Or m_blnHotSpots Then
                            ' The caption sits 15 pixels above the point and reads x:y:z in
                            ' m_strValuesFormat, while the later X and Y arguments pass the
                            ' unshifted point.
                            m_vcc.AddCaption(New ValueCaption(intSerie, intItem, ptfCurrent.X, ptfCurrent.Y - 15, CDbl(enumSerie.Current(0)).ToString(m_strValuesFormat) & ":" & CDbl(enumSerie.Current(1)).ToString(m_strValuesFormat) & ":" & CDbl(enumSerie.Current(2)).ToString(m_strValuesFormat), 0, ptfCurrent.X, ptfCurrent.Y, 0, 0))
                        End If
                    End If

                    ' The count sits inside the Try, so an item that throws is skipped silently
                    ' and does not advance the caption index.
                    intItem += 1

                Catch ex As Exception

                End Try
            End While

        Next

        m_DrawGridXYZ_Box(r, blnDraw)

    End Sub


    Private Sub m_DrawOrNotXYZLines(ByVal r As Rectangle, ByVal blnDraw As Boolean)

        Dim ptfCurrent, ptfLast As PointF
        Dim fltX, fltY, fltZ As Single
        Dim enumSerie As IEnumerator
        Dim intSerie, intItem As Integer ' Serie  value index

        m_DrawGridXYZ_Start(r, False, blnDraw)
        For intSerie = 0 To UBound(m_arrSeries)
            intItem = 0
            enumSerie = m_arrSeries(intSerie).GetEnumerator

            While enumSerie.MoveNext
                Try

                    If Not IsArray(enumSerie.Current) Then
                        Exit Sub
                    End If

                    fltX = (((CDbl(enumSerie.Current(0)) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width)) + (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width))
                    fltY = (((CDbl(enumSerie.Current(1)) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)) + (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                    fltZ = (((CDbl(enumSerie.Current(2)) - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width - (m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width)) + (m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width))

                    If Not Me.m_XAxisReverse Then fltX = r.Width - fltX

                    ptfCurrent = Me.m_transformToXY(r, fltZ, fltY, fltX)

                    If blnDraw Then
                        ' The first item only sets the start point; each later item draws a
                        ' segment from the previous point in the series' line style.
                        If intItem > 0 Then
                            _g.DrawLine(SeriesLineStyle(intSerie), ptfLast.X, ptfLast.Y, ptfCurrent.X, ptfCurrent.Y)
                        End If
                        If m_blnShowValues Or m_blnHotSpots Then
                            m_vcc.AddCaption(New ValueCaption(intSerie, intItem, ptfCurrent.X, ptfCurrent.Y - 15, CDbl(enumSerie.Current(0)).ToString(m_strValuesFormat) & ":" & CDbl(enumSerie.Current(1)).ToString(m_strValuesFormat) & ":" & CDbl(enumSerie.Current(2)).ToString(m_strValuesFormat), 0, ptfCurrent.X, ptfCurrent.Y, 0, 0))
                        End If
                        ' ptfLast is kept only in the drawing pass, and an item that throws leaves
                        ' it unchanged, so the next segment starts from the last point that
                        ' converted.
                        ptfLast = ptfCurrent
                    End If

                    intItem += 1

                Catch ex As Exception

                End Try
            End While

        Next

        m_DrawGridXYZ_Box(r, blnDraw)

    End Sub


    Private Sub m_DrawOrNotXYZMesh(ByVal r As Rectangle, ByVal blnDraw As Boolean)

        Dim ptfCurrent1, ptfCurrent2, ptfLast1, ptfLast2 As PointF
        Dim fltX1, fltY1, fltZ1, fltX2, fltY2, fltZ2 As Single
        Dim enumSerie1, enumSerie2 As IEnumerator
        Dim intSerie, intItem As Integer ' Serie and value index
        m_DrawGridXYZ_Start(r, False, blnDraw)
        ' Each series is paired with the next, so with a single series this loop runs zero times
        ' and only the grid calls happen.
        For intSerie = 0 To UBound(m_arrSeries) - 1
            intItem = 0
            enumSerie1 = m_arrSeries(intSerie).GetEnumerator
            enumSerie2 = m_arrSeries(intSerie + 1).GetEnumerator
            ' And evaluates both MoveNext calls, so the two enumerators advance together and the
            ' pair stops at the end of the shorter series.
            While enumSerie1.MoveNext And enumSerie2.MoveNext
                Try

                    ' Only the first series' item is checked here; a failure on the second series'
                    ' item is caught below and skips that pair.
                    If Not IsArray(enumSerie1.Current) Then
                        Exit Sub
                    End If

                    fltX1 = (((enumSerie1.Current(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width)) + (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width))
                    fltY1 = (((enumSerie1.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)) + (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                    fltZ1 = (((enumSerie1.Current(2) - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width - (m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width)) + (m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width))

                    If Not m_XAxisReverse Then fltX1 = r.Width - fltX1

                    ptfCurrent1 = Me.m_transformToXY(r, fltZ1, fltY1, fltX1)

                    fltX2 = (((enumSerie2.Current(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width)) + (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width))
                    fltY2 = (((enumSerie2.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)) + (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                    fltZ2 = (((enumSerie2.Current(2) - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width - (m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width)) + (m_dblSeriesMiddleZ / m_dblSeriesRangeZ * r.Width))

                    If Not m_XAxisReverse Then fltX2 = r.Width - fltX2

                    ptfCurrent2 = Me.m_transformToXY(r, fltZ2, fltY2, fltX2)

                    If blnDraw Then
                        If intItem > 0 Then
                            ' The rung between the two item-0 points is drawn once, at item 1,
                            ' because item 0 had no previous points to join.
                            If intItem = 1 Then
                                _g.DrawLine(SeriesLineStyle(intSerie), ptfLast1.X, ptfLast1.Y, ptfLast2.X, ptfLast2.Y)
                            End If
                            ' Each step draws the second series' edge and the rung at the current
                            ' item, all in the lower series' line style.
                            _g.DrawLine(SeriesLineStyle(intSerie), ptfLast2.X, ptfLast2.Y, ptfCurrent2.X, ptfCurrent2.Y)
                            _g.DrawLine(SeriesLineStyle(intSerie), ptfCurrent2.X, ptfCurrent2.Y, ptfCurrent1.X, ptfCurrent1.Y)
                            ' The first series' own edge is drawn only for the first pair, since
                            ' each later pair's first series was already drawn as the second
                            ' series of the pair before; with three series, pairs (0,1) and (1,2)
                            ' draw the edges of series 0, 1 and 2 once each.
                            If intSerie = 0 Then
                                _g.DrawLine(SeriesLineStyle(intSerie), ptfCurrent1.X, ptfCurrent1.Y, ptfLast1.X, ptfLast1.Y)
                            End If
                        End If

                        If m_blnShowValues Or m_blnHotSpots Then
                            m_vcc.AddCaption(New ValueCaption(intSerie, intItem, ptfCurrent1.X, ptfCurrent1.Y - 15, CDbl(enumSerie1.Current(0)).ToString(m_strValuesFormat) & ":" & CDbl(enumSerie1.Current(1)).ToString(m_strValuesFormat) & ":" & CDbl(enumSerie1.Current(2)).ToString(m_strValuesFormat), 0, ptfCurrent1.X, ptfCurrent1.Y, 0, 0))
                            ' Second-series captions are added only on the last pair, so each
                            ' series is captioned once: with three series, series 0 and 1 get
                            ' captions as first series of their pairs and series 2 gets them here.
                            If intSerie = UBound(m_arrSeries) - 1 Then
                                m_vcc.AddCaption(New ValueCaption(intSerie + 1, intItem, ptfCurrent2.X, ptfCurrent2.Y - 15, CDbl(enumSerie2.Current(0)).ToString(m_strValuesFormat) & ":" & CDbl(enumSerie2.Current(1)).ToString(m_strValuesFormat) & ":" & CDbl(enumSerie2.Current(2)).ToString(m_strValuesFormat), 0, ptfCurrent2.X, ptfCurrent2.Y, 0, 0))
                            End If
                        End If
                        ' The previous points are saved only in the drawing pass, which is the
                        ' only pass that reads them.
                        ptfLast1 = ptfCurrent1
                        ptfLast2 = ptfCurrent2
                    End If

                    intItem += 1

                Catch ex As Exception

                End Try
            End While

        Next

        ' Reached only when no non-array item ended the method early.
        m_DrawGridXYZ_Box(r, blnDraw)

    End Sub
#End Region

End Class
