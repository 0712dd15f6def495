' Draws the plot bodies of several chart styles for this control: a 3D line chart, 2D cylinder
' bars, picture bars, 3D cylinders from the Acum series, and rounded bars. It also picks which
' average or spline calculation line to draw over the chart. Each method turns a value into a
' pixel height measured from a baseline at the series "middle" value, so bars go up for values
' above it and down for values below it. The methods draw through the shared `_g` graphics object.
' For value captions and hot-spot zones, they add `ValueCaption` objects to `m_vcc` instead of
' drawing them. The 3D methods call `m_DrawGrid3d_Start` before their series and
' `m_DrawGrid3d_End` and `m_DrawGrid3d_Box` after, so those grid calls frame the bars and lines.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ''' <summary>
    ''' Draws each series as a 3D ribbon of segments, one segment between each pair of neighbouring
    ''' points, using `Line3dRenderer`. Series are placed one behind another across the slant depth.
    ''' </summary>
    Private Sub m_DrawLineGraph3d(ByVal r As Rectangle)
        Dim lngColor1 As Color, lngColor2 As Color, lngColorD1 As Color, lngColorD2 As Color
        Dim objItem As Object
        Dim lngWidthValue As Long

        Dim xStringFormat As New StringFormat
        Dim lngY As Long, lngY0 As Long
        Dim lngHeight As Long
        Dim lngMaxWidth As Integer
        Dim lngX As Long
        Dim lngWidth As Single
        Dim rNextPos As RectangleF
        Dim lngLastSeries As Long
        Dim lngSeries As Long
        Dim lngCount As Integer
        Dim sngSeparationXstep As Single
        Dim sngSeparationYstep As Single

        lngMaxWidth = m_intValuesMaxWidth()

        ' If there are no x positions, nothing is drawn and no grid is started.
        If m_lngNumX = 0 Then
            Exit Sub
        End If

        ' This is the highest series index, so there are lngLastSeries + 1 series.
        lngLastSeries = UBound(m_arrSeries)

        ' Width of each bar
        lngWidthValue = CLng((r.Width - m_sngSlantX) / Math.Max(m_lngNumX - 1, 1))

        ' The grid is started before any series so that the lines are painted over the grid floor
        ' and back walls.
        m_DrawGrid3d_Start(r, lngWidthValue, False)

        ' Pen to draw the line
        xStringFormat.Alignment = StringAlignment.Center
        xStringFormat.LineAlignment = StringAlignment.Center
        xStringFormat.FormatFlags = StringFormatFlags.NoWrap


        ' These steps give each series an equal slice of the 3D depth, so the ribbon renderer
        ' knows how far each segment extends back. For example, a slant of 30 with 3 series gives
        ' a step of 10.
        sngSeparationXstep = m_sngSlantX / (lngLastSeries + 1)
        sngSeparationYstep = m_sngSlantY / (lngLastSeries + 1)


        ' Series are painted from the last one to series 0, so the nearer series, which has a
        ' lower index, is painted over the ones behind it.
        For lngSeries = lngLastSeries To 0 Step -1


            ' The start x is shifted back into the depth by one slice per series, counted from the
            ' front. With 2 series and a slant of 20, series 1 starts 10 px right of the left edge
            ' and series 0 starts at the left edge.
            lngX = r.Left
            lngX = CLng(lngX + m_sngSlantX)
            lngX = CLng(lngX - ((lngLastSeries - lngSeries + 1) * (m_sngSlantX) / (lngLastSeries + 1)))
            ' The baseline is where the middle value sits inside the plot height once the slant is
            ' taken off. It is then pushed down one depth slice per series, so the front series
            ' sits lowest.
            lngY = CLng(r.Bottom - m_sngSlantY - m_dblSeriesMiddleY / m_dblSeriesRangeY * (r.Height - m_sngSlantY))
            lngY = CLng(lngY + ((lngLastSeries - lngSeries + 1) * (m_sngSlantY) / (lngLastSeries + 1)))

            ' -1 marks that this series has no earlier point yet, so the first point gets a stub
            ' rectangle instead of a segment.
            lngY0 = -1

            ' The count is 1-based here. The color ramp and the caption get lngCount - 1.
            lngCount = 1

            ' For each item in the list
            For Each objItem In m_arrSeries(CInt(lngSeries))
                Try
                    If Not objItem Is Nothing Then
                        m_CalculateColorRampFromItem(lngSeries, lngCount - 1, lngColor1, lngColorD1, lngColor2, lngColorD2, False, 0.2!)
                        ' This is the pixel height of the value above the middle baseline, or
                        ' below it when negative. For example, with min 0, range 100, middle 0 and
                        ' a usable height of 200, a value of 25 gives 50.
                        lngHeight = CLng(((objItem - m_dblSeriesMinY) / m_dblSeriesRangeY * (r.Height - m_sngSlantY)) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * (r.Height - m_sngSlantY)))
                        ' A segment runs from the previous x position, one width back, to the
                        ' current one. Its top is at the previous height and its height is the
                        ' difference between the two points, which is negative when the line
                        ' rises. Its Bottom therefore lands on the current point's y.
                        If lngY0 <> -1 Then
                            rNextPos = New RectangleF(lngX - lngWidthValue, lngY - lngY0, lngWidthValue, lngY0 - lngHeight)
                            Dim lineRenderer As New Line3dRenderer(_g, rNextPos, sngSeparationXstep, sngSeparationYstep, r, lngColor1, lngColorD1)

                        Else
                            ' The first point has nothing to join to, so a 1 px rectangle ending
                            ' at the current x only anchors its caption position.
                            rNextPos = New RectangleF(lngX - lngWidthValue, lngY - lngHeight, lngWidthValue, 1)
                        End If
                        If m_blnShowValues Or m_blnHotSpots Then
                            Dim singleY As Single, singleY2 As Single
                            Dim vcc As ValueCaption

                            singleY = rNextPos.Bottom
                            ' On a rising point, or the first one, the caption goes 15 px above
                            ' the point. Otherwise it goes below, past the slant depth, so it does
                            ' not sit on the ribbon.
                            If lngHeight > lngY0 Then
                                singleY2 = rNextPos.Bottom - 15
                            Else
                                singleY2 = rNextPos.Bottom + (m_sngSlantY) + 15
                            End If
                            ' Captions are kept inside the plot area: one that would fall outside
                            ' is pulled back 25 px inside the nearer edge.
                            If singleY2 < r.Top Then
                                singleY2 = r.Top + 25
                            ElseIf singleY2 > r.Bottom Then
                                singleY2 = r.Bottom - 25
                            End If

                            ' The caption text is anchored at the current point, `rNextPos.Right`
                            ' and `singleY`, with the text itself placed at `singleY2`.
                            vcc = New ValueCaption(lngSeries, lngCount - 1, rNextPos.Right, singleY2, CStr(objItem), rNextPos.Right, singleY)
                            m_vcc.AddCaption(vcc)


                        End If
                        ' The current height becomes the start of the next segment. Items that are
                        ' Nothing do not update it, but they still advance x.
                        lngY0 = lngHeight
                    End If

                    ' x advances once per item, including Nothing items, so every series keeps the
                    ' same x spacing.
                    lngX = lngX + lngWidthValue
                    lngCount = lngCount + 1
                Catch ex As Exception
                End Try
            Next

        Next

        ' The grid front and the box are drawn after all series, on top of them.
        m_DrawGrid3d_End(r)
        m_DrawGrid3d_Box(r)

    End Sub
    ''' <summary>
    ''' Draws flat 2D bars shaded by a horizontal bell-shaped gradient, which gives a cylinder look.
    ''' It can draw an optional shadow pass first, and it records value captions and rectangular
    ''' hot-spot zones.
    ''' </summary>
    Private Sub m_DrawCylinderGraph(ByVal r As Rectangle)
        Dim lngColor1 As Color, lngColor2 As Color, lngColorD1 As Color, lngColorD2 As Color
        Dim sngWidth As Single

        Dim objItem As Object

        Dim lngIndex As Long
        Dim lngValue As Long
        Dim lngY As Long
        Dim lngX As Single
        Dim lngWidth As Single
        Dim rNextPos As Rectangle

        Dim xStringFormat As New StringFormat

        Dim lngLastSeries As Long
        Dim lngCount As Integer

        ' With no x positions there is nothing to lay out, and this also avoids a division by zero
        ' on the next lines.
        If m_lngNumX = 0 Then
            Exit Sub
        End If

        lngLastSeries = UBound(m_arrSeries)

        ' Each x position gets an equal slot of the plot width, for example 400 px over 4
        ' positions gives 100 px. The series bars share that slot side by side.
        lngWidth = CSng(r.Width / m_lngNumX)

        ' Width of each bar
        sngWidth = m_sngCalcThickness(lngWidth / (lngLastSeries + 1))

        ' Middle point
        lngY = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        xStringFormat.Alignment = StringAlignment.Center
        xStringFormat.LineAlignment = StringAlignment.Center
        xStringFormat.FormatFlags = StringFormatFlags.NoWrap

        ' Shadows are drawn for every bar before any bar is filled, so no shadow can paint over a
        ' neighbouring bar.
        If m_blnShadow Then
            ' Each value
            For lngIndex = 0 To lngLastSeries
                ' Series i starts i bar widths into the slot, after a margin of one eighth of the
                ' slot. With a 100 px slot, series 0 starts 12.5 px from the left.
                lngX = r.Left + (sngWidth * lngIndex) + (lngWidth * 0.125)
                lngCount = 0

                ' For each item in the list
                For Each objItem In m_arrSeries(CInt(lngIndex))
                    Try
                        If Not objItem Is Nothing Then

                            m_CalculateColorRampFromItem(lngIndex, lngCount, lngColor1, lngColorD1, lngColor2, lngColorD2, True, 0.2!)

                            ' This is the bar height in pixels measured from the middle baseline
                            ' `lngY`. A negative result means the value is below the middle and
                            ' the bar hangs down from the baseline.
                            lngValue = CLng(((objItem - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

                            ' A negative bar starts at the baseline and extends downward. The
                            ' shadow gets its two colours in reverse order from a positive bar.
                            If lngValue < 0 Then
                                rNextPos = New Rectangle(CInt(lngX), lngY, CInt(sngWidth), CInt(-lngValue))
                                m_DrawRectShadow(rNextPos, lngColor1, lngColorD1)
                            Else
                                ' A zero height is raised to 1 px so the bar and its outline still
                                ' show.
                                If lngValue = 0 Then
                                    lngValue = 1
                                End If
                                rNextPos = New Rectangle(CInt(lngX), CInt(lngY - lngValue), CInt(sngWidth), CInt(lngValue))
                                m_DrawRectShadow(rNextPos, lngColorD1, lngColor1)
                            End If
                        End If

                        lngCount = lngCount + 1
                        lngX = lngX + lngWidth
                    Catch ex As Exception
                    End Try
                Next

            Next
        End If

        For lngIndex = 0 To lngLastSeries
            lngX = r.Left + (sngWidth * lngIndex) + (lngWidth * 0.125)
            lngCount = 0
            ' For each item in the list
            For Each objItem In m_arrSeries(CInt(lngIndex))
                Try
                    If Not objItem Is Nothing Then

                        m_CalculateColorRampFromItem(lngIndex, lngCount, lngColor1, lngColorD1, lngColor2, lngColorD2, True, 0.2!)
                        lngValue = CLng(((objItem - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

                        If lngValue < 0 Then
                            rNextPos = New Rectangle(CInt(lngX), lngY, CInt(sngWidth), CInt(-lngValue))

                            ' `SetSigmaBellShape(0.5)` puts the lighter colour in the centre of
                            ' the bar and fades to the dark colour at both sides, which gives the
                            ' rounded cylinder look.
                            Dim brushRectangle As New LinearGradientBrush(rNextPos, lngColorD1, lngColor1, LinearGradientMode.Horizontal)
                            brushRectangle.SetSigmaBellShape(0.5!)

                            _g.FillRectangle(brushRectangle, rNextPos)
                        Else
                            If lngValue = 0 Then
                                lngValue = 1
                            End If
                            rNextPos = New Rectangle(CInt(lngX), CInt(lngY - lngValue), CInt(sngWidth), CInt(lngValue))

                            Dim brushRectangle As New LinearGradientBrush(rNextPos, lngColorD1, lngColor1, LinearGradientMode.Horizontal)
                            brushRectangle.SetSigmaBellShape(0.5!)

                            _g.FillRectangle(brushRectangle, rNextPos)

                        End If
                        ' The outline is drawn after the fill so it stays visible on both the
                        ' upward and downward bars.
                        _g.DrawRectangle(New Pen(Color.Black), rNextPos)

                        If m_blnShowValues Or m_blnHotSpots Then
                            Dim vcc As ValueCaption

                            If lngValue < 0 Then
                                ' For a downward bar, `Top - lngValue` is its bottom edge, so the
                                ' caption text goes 10 px below the bar end. Upward bars get it 10
                                ' px above the top.
                                vcc = New ValueCaption(lngIndex, lngCount, rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - lngValue + 10, CStr(objItem), rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - lngValue)

                            Else
                                vcc = New ValueCaption(lngIndex, lngCount, rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - 10, CStr(objItem), rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top)

                            End If
                            ' The bar rectangle becomes the hot-spot zone for this caption.
                            vcc.AddZoneRectangle(rNextPos)
                            m_vcc.AddCaption(vcc)

                        End If
                    End If
                    lngCount = lngCount + 1
                    lngX = lngX + lngWidth
                Catch ex As Exception
                End Try
            Next
        Next

    End Sub
    ''' <summary>
    ''' Uses the same side-by-side bar layout as the 2D bars, but each bar is filled by stretching
    ''' the series picture into it. There is no gradient and no shadow pass.
    ''' </summary>
    Private Sub m_DrawPictureGraph(ByVal r As Rectangle)
        Dim lngColor1 As Color, lngColor2 As Color, lngColorD1 As Color, lngColorD2 As Color
        Dim sngWidth As Single

        Dim objItem As Object

        Dim lngIndex As Long
        Dim lngValue As Long
        Dim lngY As Long
        Dim lngX As Single
        Dim lngWidth As Single
        Dim rNextPos As Rectangle

        Dim xStringFormat As New StringFormat

        Dim lngLastSeries As Long
        Dim lngCount As Integer


        If m_lngNumX = 0 Then
            Exit Sub
        End If

        lngLastSeries = UBound(m_arrSeries)

        ' The bars fill three quarters of each slot, split evenly between the series. For example,
        ' a 100 px slot with 2 series gives bars of 37.5 px. With the one-eighth margin on each
        ' side, the bars are centred in the slot.
        lngWidth = CSng(r.Width / m_lngNumX)

        ' Width of each bar
        sngWidth = CSng(lngWidth * (0.75 / (lngLastSeries + 1)))

        ' Middle point
        lngY = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        xStringFormat.Alignment = StringAlignment.Center
        xStringFormat.LineAlignment = StringAlignment.Center
        xStringFormat.FormatFlags = StringFormatFlags.NoWrap


        ' For each item in the list
        For lngIndex = 0 To lngLastSeries
            ' Series i is offset by i bar widths after the one-eighth slot margin, so the series
            ' bars of one x position sit next to each other.
            lngX = r.Left + (sngWidth * lngIndex) + (lngWidth * 0.125)
            lngCount = 0

            For Each objItem In m_arrSeries(CInt(lngIndex))
                Try
                    If Not objItem Is Nothing Then

                        m_CalculateColorRampFromItem(lngIndex, lngCount, lngColor1, lngColorD1, lngColor2, lngColorD2, True, 0.2!)

                        lngValue = CLng((((objItem - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

                        If lngValue < 0 Then
                            rNextPos = New Rectangle(CInt(lngX), lngY, CInt(sngWidth), CInt(-lngValue))
                        Else
                            If lngValue = 0 Then
                                lngValue = 1
                            End If
                            rNextPos = New Rectangle(CInt(lngX), CInt(lngY - lngValue), CInt(sngWidth), CInt(lngValue))
                        End If

                        ' A series without a picture draws no bar, but its caption and hot-spot
                        ' zone are still recorded.
                        If Not m_arrSeriesPictures(CInt(lngIndex)) Is Nothing Then
                            _g.g.DrawImage(m_arrSeriesPictures(CInt(lngIndex)), rNextPos)
                        End If

                        If m_blnShowValues Or m_blnHotSpots Then
                            Dim vcc As ValueCaption

                            If lngValue < 0 Then
                                ' For a downward bar the caption text is placed 10 px below its
                                ' bottom edge, for an upward bar 10 px above its top.
                                vcc = New ValueCaption(lngIndex, lngCount, rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - lngValue + 10, CStr(objItem), rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - lngValue)

                            Else
                                vcc = New ValueCaption(lngIndex, lngCount, rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - 10, CStr(objItem), rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top)

                            End If
                            vcc.AddZoneRectangle(rNextPos)

                            m_vcc.AddCaption(vcc)
                        End If
                    End If
                    lngCount = lngCount + 1
                    lngX = lngX + lngWidth
                Catch ex As Exception
                End Try
            Next

        Next
    End Sub
    ''' <summary>
    ''' Draws 3D cylinders from the Acum series and their Acum min, range and middle values. Series
    ''' are placed back to front across the slant depth, and the grid is drawn between the negative
    ''' and positive bars.
    ''' </summary>
    Private Sub m_DrawCylinderGraph3D(ByVal r As Rectangle)
        Dim lngColor1 As Color, lngColor2 As Color, lngColorD1 As Color, lngColorD2 As Color
        Dim sngWidth As Single
        Dim sngHeight As Single

        Dim objItem As Object

        Dim lngIndex As Integer
        Dim lngValue As Long
        Dim lngY As Long
        Dim lngX As Long
        Dim lngWidthValue As Long
        Dim rNextPos As RectangleF

        Dim xStringFormat As New StringFormat

        Dim intLastSeries As Integer
        Dim lngCount As Integer
        Dim lngStep As Integer

        If m_lngNumX = 0 Then
            Exit Sub
        End If

        intLastSeries = UBound(m_arrSeries)

        ' Width of each bar
        lngWidthValue = CLng((r.Width - m_sngSlantX) / m_lngNumX)
        ' The cylinder thickness comes from the horizontal slant. Each series gets an equal share
        ' of the vertical slant as its depth height.
        sngWidth = m_sngCalcThickness(m_sngSlantX)
        sngHeight = m_sngSlantY / (intLastSeries + 1)

        m_DrawGrid3d_Start(r, lngWidthValue, True)

        xStringFormat.Alignment = StringAlignment.Center
        xStringFormat.FormatFlags = StringFormatFlags.NoWrap


        ' There are two passes. Pass 0 draws only bars below the middle baseline, then the grid
        ' floor is finished, and pass 1 draws the rest. This way the downward cylinders sit behind
        ' the floor and the upward ones in front of it.
        For lngStep = 0 To 1
            For lngIndex = intLastSeries To 0 Step -1
                lngX = r.Left
                lngX = CLng(lngX + m_sngSlantX)
                lngX = CLng(lngX - ((intLastSeries - lngIndex + 1) * (m_sngSlantX) / (intLastSeries + 1)))
                ' This uses the same depth offsets as the 3D line chart: each series moves back by
                ' one slant slice, and the front series, index 0, sits lowest.
                lngY = CLng(r.Bottom - m_sngSlantY - m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum * (r.Height - m_sngSlantY))
                lngY = CLng(lngY + ((intLastSeries - lngIndex + 1) * (m_sngSlantY) / (intLastSeries + 1)))

                lngCount = 0

                ' For each item in the list
                For Each objItem In m_arrSeriesAcum(lngIndex)
                    Try
                        If Not objItem Is Nothing Then

                            m_CalculateColorRampFromItem(lngIndex, lngCount, lngColor1, lngColorD1, lngColor2, lngColorD2, False, 0.2!)
                            ' The height is measured from the Acum middle baseline inside the plot
                            ' height once the slant is taken off.
                            lngValue = CLng(((objItem - m_dblSeriesMinYAcum) / m_dblSeriesRangeYAcum * (r.Height - m_sngSlantY)) - (m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum * (r.Height - m_sngSlantY)))

                            ' Zero is raised to 1 before the pass test, so zero values are drawn
                            ' in pass 1 with the upward bars.
                            If lngValue = 0 Then
                                lngValue = 1
                            End If

                            ' Each item is drawn in exactly one of the two passes, depending on
                            ' its sign. In the other pass it only advances x.
                            If (lngValue < 0 And lngStep = 0) Or (lngValue >= 0 And lngStep > 0) Then
                                If lngValue < 0 Then
                                    rNextPos = New RectangleF(lngX, lngY, lngWidthValue, CSng(-lngValue))
                                    ' The cylinder is coloured with the series colour from
                                    ' `m_arrSeriesColor`, not with the ramp colours computed
                                    ' above.
                                    Dim cyl As New Cylinder3dRenderer(_g, rNextPos, sngWidth, sngHeight, m_arrSeriesColor(lngIndex))

                                Else
                                    rNextPos = New RectangleF(lngX, CSng(lngY - lngValue), lngWidthValue, CSng(lngValue))
                                    Dim cyl As New Cylinder3dRenderer(_g, rNextPos, sngWidth, sngHeight, m_arrSeriesColor(lngIndex))

                                End If

                                If m_blnShowValues Or m_blnHotSpots Then
                                    If lngValue < 0 Then
                                        ' These captions carry the value as a Single and add no
                                        ' hot-spot zone, unlike the 2D bar methods.
                                        m_vcc.AddCaption(New ValueCaption(lngIndex, lngCount, rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - lngValue + 10, CSng(objItem)))

                                    Else
                                        m_vcc.AddCaption(New ValueCaption(lngIndex, lngCount, rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - 10, CSng(objItem)))

                                    End If
                                End If

                            End If
                        End If
                        ' x advances for every item, including Nothing items and items of the
                        ' other pass, so both passes place the same item in the same place.
                        lngX = lngX + lngWidthValue

                    Catch ex As Exception
                    End Try
                    ' The count advances even when the body throws, so the colour and caption
                    ' index stays tied to the item's position in the list.
                    lngCount = lngCount + 1
                Next

            Next
            ' The grid end is drawn once, between the two passes.
            If lngStep = 0 Then
                m_DrawGrid3d_End(r)
            End If
        Next

        m_DrawGrid3d_Box(r)

    End Sub
    ''' <summary>
    ''' Draws 2D bars as rounded rectangles with the bell-shaped gradient fill and a black outline.
    ''' It can draw a rectangular shadow pass first, and the rounded outline path is used as the
    ''' hot-spot zone.
    ''' </summary>
    Private Sub m_DrawRoundedBarGraph(ByVal r As Rectangle)
        Dim lngColor1 As Color, lngColor2 As Color, lngColorD1 As Color, lngColorD2 As Color
        Dim sngWidth As Single

        Dim objItem As Object

        Dim lngIndex As Long
        Dim lngValue As Long
        Dim lngY As Long
        Dim lngX As Single
        Dim lngWidth As Single
        Dim rNextPos As Rectangle
        Dim rb As RoundedRectangle

        Dim xStringFormat As New StringFormat

        Dim lngLastSeries As Long
        Dim lngCount As Integer

        If m_lngNumX = 0 Then
            Exit Sub
        End If

        lngLastSeries = UBound(m_arrSeries)

        lngWidth = CSng(r.Width / m_lngNumX)

        ' Width of each bar
        sngWidth = CSng(lngWidth * (0.75 / (lngLastSeries + 1)))

        ' Middle point
        lngY = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        xStringFormat.Alignment = StringAlignment.Center
        xStringFormat.LineAlignment = StringAlignment.Center
        xStringFormat.FormatFlags = StringFormatFlags.NoWrap

        ' This shadow pass is the same as the one for the 2D cylinder bars. It draws plain
        ' rectangles, not rounded ones, before any bar is filled.
        If m_blnShadow Then
            ' Each value
            For lngIndex = 0 To lngLastSeries
                lngX = r.Left + (sngWidth * lngIndex) + (lngWidth * 0.125)
                lngCount = 0

                ' For each item in the list
                For Each objItem In m_arrSeries(CInt(lngIndex))
                    Try
                        If Not objItem Is Nothing Then

                            m_CalculateColorRampFromItem(lngIndex, lngCount, lngColor1, lngColorD1, lngColor2, lngColorD2, True, 0.2!)
                            lngValue = CLng(((objItem - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

                            If lngValue < 0 Then
                                rNextPos = New Rectangle(CInt(lngX), lngY, CInt(sngWidth), CInt(-lngValue))
                                m_DrawRectShadow(rNextPos, lngColor1, lngColorD1)

                            Else
                                If lngValue = 0 Then
                                    lngValue = 1
                                End If
                                rNextPos = New Rectangle(CInt(lngX), CInt(lngY - lngValue), CInt(sngWidth), CInt(lngValue))
                                m_DrawRectShadow(rNextPos, lngColorD1, lngColor1)

                            End If
                        End If

                        lngCount = lngCount + 1
                        lngX = lngX + lngWidth
                    Catch ex As Exception
                    End Try
                Next

            Next
        End If

        For lngIndex = 0 To lngLastSeries
            lngX = r.Left + (sngWidth * lngIndex) + (lngWidth * 0.125)
            lngCount = 0

            ' For each item in the list
            For Each objItem In m_arrSeries(CInt(lngIndex))
                Try
                    If Not objItem Is Nothing Then

                        m_CalculateColorRampFromItem(lngIndex, lngCount, lngColor1, lngColorD1, lngColor2, lngColorD2, True, 0.2!)
                        lngValue = CLng((((objItem - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

                        If lngValue < 0 Then
                            rNextPos = New Rectangle(CInt(lngX), lngY, CInt(sngWidth), CInt(-lngValue))

                            Dim bshRectangle As New LinearGradientBrush(rNextPos, lngColorD1, lngColor1, LinearGradientMode.Horizontal)
                            bshRectangle.SetSigmaBellShape(0.5!)

                            ' 0.7 is the rounding value passed to `RoundedRectangle`. The same
                            ' object is kept in `rb` so its path can serve as the hot-spot zone
                            ' below.
                            rb = New RoundedRectangle(_g, rNextPos, 0.7F)
                            rb.Render(Color.Black, bshRectangle)
                        Else
                            If lngValue = 0 Then
                                lngValue = 1
                            End If
                            rNextPos = New Rectangle(CInt(lngX), CInt(lngY - lngValue), CInt(sngWidth), CInt(lngValue))

                            Dim bshRectangle As New LinearGradientBrush(rNextPos, lngColorD1, lngColor1, LinearGradientMode.Horizontal)
                            bshRectangle.SetSigmaBellShape(0.5!)

                            rb = New RoundedRectangle(_g, rNextPos, 0.7F)
                            rb.Render(Color.Black, bshRectangle)

                        End If

                        If m_blnShowValues Or m_blnHotSpots Then
                            Dim vcc As ValueCaption

                            If lngValue < 0 Then
                                vcc = New ValueCaption(lngIndex, lngCount, rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - lngValue + 10, CStr(objItem), rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - lngValue)

                            Else
                                vcc = New ValueCaption(lngIndex, lngCount, rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top - 10, CStr(objItem), rNextPos.Left + (rNextPos.Width / 2.0!), rNextPos.Top)

                            End If
                            ' The hot-spot uses the rounded path instead of the bounding
                            ' rectangle, so clicks on the cut-off corners do not count.
                            vcc.AddZonePath(rb.PATH)
                            m_vcc.AddCaption(vcc)
                        End If
                    End If
                    lngCount = lngCount + 1
                    lngX = lngX + lngWidth
                Catch ex As Exception
                End Try
            Next

        Next

    End Sub
    ''' <summary>
    ''' Chooses which calculation overlay routine to call, based on the chart style family and
    ''' `m_CalculationStyle`. Calculation styles not listed for a family draw nothing.
    ''' </summary>
    Private Sub m_DrawCalculationVertical(ByVal r As Rectangle)


        ' The date-time scatter styles only support the plain average and the average spline.
        If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Then
            Select Case m_CalculationStyle
                Case CALCULATION.CALCULATION_AVERAGE_SPLINE
                    m_DrawCalculationAverageSplineScatterDateTime(r)

                Case CALCULATION.CALCULATION_AVERAGE
                    m_DrawCalculationAverageScatterDateTime(r)

            End Select

        ElseIf m_lngStyle = STYLE2D3D.STYLE2D_XY Or m_lngStyle = STYLE2D3D.STYLE2D_BUBBLE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Then
            ' The XY, bubble and XY spline styles use the 2D routines, again only for the average
            ' and the average spline.
            Select Case m_CalculationStyle
                Case CALCULATION.CALCULATION_AVERAGE_SPLINE
                    m_DrawCalculationAverageSpline2D(r)

                Case CALCULATION.CALCULATION_AVERAGE
                    m_DrawCalculationAverage2D(r)

            End Select
        Else
            ' All other styles use the vertical routines. Pareto and top line share the line
            ' routine, and top spline shares the spline routine.
            Select Case m_CalculationStyle
                Case CALCULATION.CALCULATION_AVERAGE, CALCULATION.CALCULATION_PARETO, CALCULATION.CALCULATION_TOP_LINE
                    m_DrawCalculationAverageVertical(r)

                Case CALCULATION.CALCULATION_AVERAGE_SPLINE, CALCULATION.CALCULATION_TOP_SPLINE
                    m_DrawCalculationAverageSplineVertical(r)


            End Select

        End If

    End Sub
End Class
