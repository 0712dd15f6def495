Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports Super2d3dGraphLibrary.MatrixListSearch

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable

#Region " Main Variables "
#End Region

#Region " Calculation methods "


    ''' <summary>
    ''' Draw High Low Graph
    ''' </summary>
    ''' <param name="r">rectangle of the graph</param>
    Private Sub m_DrawHighLow(ByVal r As Rectangle)
        Dim leftColorStart, rightColorStart As Color
        Dim rightColorEnd, leftColorEnd As Color
        Dim sngRectWidth, sngThisX, sngBaseY, sngPointY1, sngPointY2, sngHighGap As Single

        Dim r2 As Rectangle
        Dim x As Long
        Dim lngNumY As Long
        Dim objData As Object
        Dim lngListIndex As Integer
        Dim objCaption As ValueCaption

        Dim sngSeriesOffset As Single
        Dim sf As System.Drawing.StringFormat
        sf = New StringFormat

        'if there is not data then exit
        If m_lngNumX = 0 Then Exit Sub

        lngNumY = UBound(m_arrSeries) ' If more series
        'get the sngSeriesWidth and then set the rectangle width back to reflect the true area where data is held
        sngSeriesOffset = CSng(r.Width / m_lngNumX)
        ' Each slot gets 75% of its width shared among the series. For example, a width of 400
        ' with 4 points gives a slot of 100, and 2 series (UBound 1) give bars 37.5 wide.
        sngRectWidth = CSng(sngSeriesOffset * (0.75 / (lngNumY + 1)))
        'we now need to find the y coordinate to draw the high bar from
        sngBaseY = CSng(r.Bottom - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

        'draw the lows first
        For x = 0 To lngNumY
            ' The 12.5% left margin plus the 75% of bars leaves a 12.5% gap on the right of each
            ' slot. Series sit side by side inside the slot, ordered by series index.
            sngThisX = CSng(r.Left + sngRectWidth * x + sngSeriesOffset * 0.125)

            lngListIndex = 0

            For Each objData In m_arrSeries(CInt(x))
                Try
                    ' A non-array item ends the whole drawing, not just this series. Items after
                    ' it and later series are not drawn.
                    If Not IsArray(objData) Then Exit Sub
                    m_CalculateColorRampFromItem(x, lngListIndex, leftColorEnd, leftColorStart, rightColorStart, rightColorEnd, True, 0.2)
                    sngPointY1 = CSng(((objData(0) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                    sngPointY2 = CSng(((objData(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

                    If sngPointY1 < sngPointY2 Then
                        sngHighGap = sngPointY2 - sngPointY1
                    Else
                        sngHighGap = sngPointY1 - sngPointY2
                        ' After this, sngPointY2 is always the higher of the two values, so it
                        ' gives the top edge of the bar whichever order the pair arrives in.
                        sngPointY2 = sngPointY1
                    End If

                    ' so long as there is rounding then draw a line
                    If sngHighGap < 1 Then sngHighGap = 1

                    'now draw this rectangle after calculating it
                    r2 = New Rectangle(CInt(sngThisX + sngRectWidth / 2 - m_sngCalcThickness(sngRectWidth) / 2), CInt(sngBaseY - sngPointY2), CInt(m_sngCalcThickness(sngRectWidth)), CInt(sngHighGap))
                    Using br As New Drawing2D.LinearGradientBrush(r2, leftColorEnd, leftColorStart, LinearGradientMode.Vertical)
                        _g.FillRectangle(br, r2)
                    End Using
                    m_DrawRectShadow(r2, rightColorStart, rightColorEnd)

                Catch ex As Exception
                Finally
                    'increment X
                    lngListIndex = lngListIndex + 1
                    sngThisX = sngThisX + sngSeriesOffset
                End Try
            Next objData
            'endwhile
        Next x 'end highs and lows

        'Then we need to draw the High Boxes
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap
        sf.Alignment = StringAlignment.Center
        'do this for the nummeric caption
        For x = 0 To lngNumY
            'get the x coordinates
            sngThisX = CSng(r.Left + sngRectWidth * x + sngSeriesOffset * 0.125)

            lngListIndex = 0

            For Each objData In m_arrSeries(CInt(x))
                Try
                    If Not IsArray(objData) Then Exit Sub
                    m_CalculateColorRampFromItem(x, lngListIndex, leftColorEnd, leftColorStart, rightColorStart, rightColorEnd, True, 0.2)
                    sngPointY1 = CSng(((objData(0) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                    sngPointY2 = CSng(((objData(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

                    If sngPointY1 < sngPointY2 Then
                        sngHighGap = sngPointY2 - sngPointY1
                    Else
                        sngHighGap = sngPointY1 - sngPointY2
                        sngPointY2 = sngPointY1
                    End If

                    ' so long as there is rounding then draw a line
                    If sngHighGap < 1 Then sngHighGap = 1

                    'now draw this rectangle after calculating it
                    r2 = New Rectangle(CInt(sngThisX + sngRectWidth _
                                        / 2 - m_sngCalcThickness(sngRectWidth) / 2),
                                        CInt(sngBaseY - sngPointY2),
                                        CInt(m_sngCalcThickness(sngRectWidth)),
                                        CInt(sngHighGap))
                    _g.FillRectangle(New Drawing2D.LinearGradientBrush(r2, leftColorEnd,
                                                                         leftColorStart, LinearGradientMode.Vertical), r2)

                    _g.DrawRectangle(m_arrSeriesBorderStyle(CInt(x)), r2)
                    'do this if draw numbers are required
                    If m_blnShowValues Or m_blnHotSpots Then
                        ' The caption shows "value0 / value1" and sits 10 pixels above the top of
                        ' the bar. The bar rectangle becomes its hot spot zone.
                        objCaption = New ValueCaption(x, lngListIndex, sngThisX + sngRectWidth / 2, sngBaseY - sngPointY2 - 10, ((Val(objData(0))).ToString(m_strValuesFormat) & " / " & (Val(objData(1))).ToString(m_strValuesFormat)), 0, sngThisX + sngRectWidth / 2, sngBaseY - sngPointY2, 0, 0)
                        objCaption.AddZoneRectangle(r2)
                        m_vcc.AddCaption(objCaption)
                    End If
                Catch ex As Exception
                Finally
                    'increment X
                    lngListIndex = lngListIndex + 1
                    sngThisX = sngThisX + sngSeriesOffset
                End Try
            Next objData
        Next x 'end
    End Sub


    ''' <summary>
    ''' Draw Scatter graph
    ''' </summary>
    ''' <param name="r">rectangle of the graph</param>
    Private Sub m_DrawScatterGraph(ByVal r As Rectangle)

        Dim lngNumY As Integer
        Dim objData As Object
        Dim intIndex1, intIndex2 As Integer
        Dim lngMiddleX As Long, lngMiddleY As Long
        Dim sngThisX, sngThisY As Single

        'if there is not data then exit
        If m_lngNumX = 0 Then Exit Sub

        lngNumY = UBound(m_arrSeries) ' If more series

        lngMiddleX = CLng(r.Left + (m_dblSeriesMiddleX / m_dblSeriesRangeX) * r.Width)
        lngMiddleY = CLng(r.Bottom - (m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height)
        'when scatering set the points, but since a line does not look like a continual line but 
        'instead just another scatter set add in the line later to allow hotspots.

        For intIndex1 = 0 To lngNumY ' For each series.
            intIndex2 = 0

            For Each objData In m_arrSeries(intIndex1) ' Go thru the stack
                Try
                    If Not IsArray(objData) Then Exit Sub
                    ' Here the middle terms cancel as well, so X is r.Left plus the value's share
                    ' of the range. For example, with min 0, range 10 and width 200, an X of 5
                    ' lands 100 pixels right of r.Left.
                    sngThisX = CSng((((objData(0) - m_dblSeriesMinX) / m_dblSeriesRangeX) * r.Width) - (m_dblSeriesMiddleX / m_dblSeriesRangeX) * r.Width + lngMiddleX)
                    sngThisY = CSng(lngMiddleY - ((((objData(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))

                    m_DrawPoint(sngThisX, sngThisY, intIndex1)

                    'make a hotspot here but only if value captions are required
                    If m_blnShowValues Or m_blnHotSpots Then
                        ' The caption sits 15 pixels above the point and reads "x:y" in the values
                        ' format.
                        m_vcc.AddCaption(New ValueCaption(intIndex1, intIndex2, sngThisX, sngThisY - 15, (CDbl(objData(0)).ToString(m_strValuesFormat) & ":" & CDbl(objData(1)).ToString(m_strValuesFormat)), 0, sngThisX, sngThisY, 0, 0))
                    End If
                    intIndex2 = intIndex2 + 1
                Catch ex As Exception
                End Try
            Next objData
        Next

    End Sub

    Private Sub m_DrawScatterDateTimeGraph(ByVal r As Rectangle)


        Dim lngNumY As Integer
        Dim objData As Object
        Dim intIndex1, intIndex2 As Integer
        Dim lngMiddleY As Long
        Dim sngThisX, sngThisY As Single

        Dim lngRangeX As Long
        lngRangeX = m_XAxisMaxDateTime.Ticks - m_XAxisMinDateTime.Ticks

        'if there is not data then exit
        If m_lngNumX = 0 Then Exit Sub

        lngNumY = UBound(m_arrSeries) ' If more series

        lngMiddleY = CLng(r.Bottom - (m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height)
        'when scatering set the points, but since a line does not look like a continual line but 
        'instead just another scatter set add in the line later to allow hotspots.

        For intIndex1 = 0 To lngNumY ' For each series.
            intIndex2 = 0
            For Each objData In m_arrSeries(intIndex1) ' Go thru the stack
                Try
                    If Not IsArray(objData) Then Exit Sub
                    ' An item with no value is not plotted, but the index below still advances.
                    ' This keeps caption indices equal to positions in the list.
                    If objData(1) IsNot Nothing Then
                        ' Element 0 is used as a DateTime, and X is its share of the axis tick
                        ' range. For example, a date halfway between the axis minimum and maximum
                        ' lands at r.Left + r.Width / 2.
                        sngThisX = CSng(((objData(0).Ticks - m_XAxisMinDateTime.Ticks) / lngRangeX) * r.Width + r.Left)
                        sngThisY = CSng(lngMiddleY - ((((objData(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))

                        m_DrawPoint(sngThisX, sngThisY, intIndex1)

                        'make a hotspot here but only if value captions are required
                        If m_blnShowValues Or m_blnHotSpots Then
                            Dim caption As New ValueCaption(intIndex1, intIndex2, sngThisX, sngThisY - 15, CStr(objData(1)), sngThisX, sngThisY)
                            ' The caption text set in the constructor is replaced by "date:value"
                            ' using the hot spot formats.
                            caption.Caption = CDate(objData(0)).ToString(m_HotSpotDateTimeFormat) & ":" & (CDbl(objData(1)).ToString(m_HotSpotNumericFormat))
                            m_vcc.AddCaption(caption)
                        End If
                    End If
                    intIndex2 = intIndex2 + 1
                Catch ex As Exception
                End Try
            Next objData
        Next

    End Sub

    Private Sub m_DrawLineDateTimeGraph(ByVal r As Rectangle)
        Dim lngNumY As Long
        Dim objData As Object
        Dim intIndex1 As Long

        Dim lngMiddleY As Integer
        Dim sngThisX, sngPastY, sngCurrentY, sngPastX As Single
        Dim sf As New StringFormat()

        Dim lngRangeX As Long
        lngRangeX = m_XAxisMaxDateTime.Ticks - m_XAxisMinDateTime.Ticks

        'if there is not data then exit
        If m_lngNumX = 0 Then Exit Sub

        lngNumY = UBound(m_arrSeries) ' If more series
        lngMiddleY = CInt(r.Bottom - (m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height)

        ' Draw lines
        'do this for the nummeric caption
        For intIndex1 = 0 To lngNumY ' For each series.
            ' -1 marks "no previous point". The first point of a run draws a zero-length line onto
            ' itself.
            sngPastY = -1
            Dim k As Integer = 0
            For Each objData In m_arrSeries(intIndex1) ' Go thru the stack
                Try
                    If IsArray(objData) Then
                        If objData(1) IsNot Nothing Then
                            sngThisX = CSng(((objData(0).Ticks - m_XAxisMinDateTime.Ticks) / lngRangeX) * r.Width + r.Left)
                            sngCurrentY = CSng(lngMiddleY - ((((objData(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                            If sngPastY = -1 Then
                                sngPastY = sngCurrentY
                                sngPastX = sngThisX
                            End If
                            ' Each segment uses the series colour with the dash style and width
                            ' taken from the series line style pen.
                            Dim myPen As New Pen(m_arrSeriesColor(intIndex1))
                            myPen.DashStyle = m_arrSeriesLineStyle(intIndex1).DashStyle
                            myPen.Width = m_arrSeriesLineStyle(intIndex1).Width
                            ' Draw the line
                            _g.DrawLine(myPen, sngPastX, sngPastY, sngThisX, sngCurrentY)
                            myPen.Dispose()
                            ' Screen Y grows downwards, so a rising point has the smaller Y.
                            Dim blnRising As Boolean = sngCurrentY < sngPastY
                            sngPastX = sngThisX
                            sngPastY = sngCurrentY

                            If m_blnShowValues Or m_blnHotSpots Then
                                Dim v As ValueCaption
                                ' As in the line graph, a rising point gets its caption above
                                ' and a falling or level one below.
                                If blnRising Then
                                    v = New ValueCaption(intIndex1, k, sngThisX, sngCurrentY - 10, CStr(objData(1)), sngThisX, sngCurrentY)
                                Else
                                    v = New ValueCaption(intIndex1, k, sngThisX, sngCurrentY + 15, CStr(objData(1)), sngThisX, sngCurrentY)
                                End If
                                v.Caption = CDate(objData(0)).ToString(m_HotSpotDateTimeFormat) & ":" & (CDbl(objData(1)).ToString(m_HotSpotNumericFormat))
                                m_vcc.AddCaption(v)
                            End If
                        Else
                            ' An item with no value resets the marker, so the line breaks here and
                            ' the next value starts a new run instead of bridging the gap.
                            sngPastY = -1
                        End If
                    End If
                    ' k counts every item, including ones without a value, so caption indices
                    ' match list positions.
                    k = k + 1
                Catch ex As Exception
                End Try
            Next objData

            ' Draw points
        Next
        ' Points are drawn in a separate pass after all lines, so markers sit on top of every
        ' series' lines. Any item that cannot be mapped is skipped by the Catch.
        If m_blnShowPoints Then
            For intIndex1 = 0 To lngNumY ' For each series.
                For Each objData In m_arrSeries(intIndex1) ' Go thru the stack
                    Try
                        sngThisX = CSng((((objData(0).Ticks - m_XAxisMinDateTime.Ticks) / lngRangeX) * r.Width) + r.Left)
                        sngCurrentY = CSng(lngMiddleY - ((((objData(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                        If objData(1) IsNot Nothing Then m_DrawPoint(sngThisX, sngCurrentY, intIndex1)
                    Catch ex As Exception
                    End Try
                Next objData
            Next
        End If

    End Sub

#End Region

End Class
