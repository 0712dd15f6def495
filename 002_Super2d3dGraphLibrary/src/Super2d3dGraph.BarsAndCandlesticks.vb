' Draws three kinds of series graph into a given rectangle on the control's graphics surface _g:
' grouped bars, candlesticks and high-low-close marks. All three read the same shared state: the
' series array m_arrSeries, the slot count m_lngNumX, the Y scale fields m_dblSeriesMinY,
' m_dblSeriesRangeY and m_dblSeriesMiddleY, and the per-series colors and border pens. Each one
' splits the width into m_lngNumX equal slots and places the series side by side inside a slot.
' Heights are measured up from a baseline L, which sits m_dblSeriesMiddleY/m_dblSeriesRangeY of
' the height above the bottom. When shadows are on, the bar and candlestick drawers run a shadow
' pass before the main pass, so the bodies paint over their shadows. When values or hot spots are
' on, each drawn item also registers a ValueCaption in m_vcc.
#Region "Imports"

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles
Imports System.Runtime.InteropServices

#End Region

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

#Region "Private members"

#Region "BarGraph specific members"

#End Region

#End Region

#Region "Private methods"

    ''   ====================================================================================================== 
    '' Bar Graphs are very popular and can be very simple... I originally planned for
    '' this to be a complex drawer that took care of 3d effects,various 3d lines, event sort of curve
    '' but took out the 3d effects because this should be 2D...
    ''   ======================================================================================================
    Private Sub m_DrawBarGraph(ByVal r As Rectangle)
        Dim X As Long
        Dim Y As Long
        Dim c As Long
        Dim Top1 As Long
        Dim top2 As Long
        Dim w As Long
        Dim L As Long
        Dim h As Long
        Dim oVal As Object
        Dim iMax As Long
        Dim iMin As Long
        Dim f As Single
        Dim sTitle2 As String
        Dim X2 As Single
        Dim rect1 As Rectangle
        Dim l1 As Single
        Dim bc As Color
        Dim bc1 As Color
        Dim tc As Color
        Dim tc1 As Color
        Dim c1 As Color
        Dim sf As New StringFormat()
        Dim seriesDelta As Single
        Dim gc As Single
        ' Half the series gap goes before the first series in a slot. The other half is left after
        ' the last series, because the bar width below fills only the slot minus the whole gap.
        gc = m_sngSeriesGap / 2.0!
        ' With no X slots there is nothing to lay out, and the slot width below would divide by
        ' zero.
        If m_lngNumX = 0 Then
            Exit Sub
        End If

        ' iMax is the highest series index, so iMax + 1 bars share each slot. For example, a
        ' 400-pixel rectangle with 4 slots gives X2 = 100. With a gap of 0.2 and two series, each
        ' bar is CLng(100 * 0.8 / 2) = 40 wide, at offsets 10 and 50 in the slot, which leaves 10
        ' pixels free at each side.
        iMax = UBound(m_arrSeries)

        'legacy code used to be 1/x...
        X2 = r.Width / m_lngNumX

        'Make calculations easier ans try for effects
        w = CLng(X2 * ((1 - m_sngSeriesGap) / (iMax + 1)))
        ' Many series in a narrow slot can round the width down to zero; one pixel keeps each bar
        ' visible.
        If w < 1 Then
            w = 1
        End If
        ' A bar's top lands at L - h, which works out to r.Bottom minus (value - m_dblSeriesMinY)
        ' / m_dblSeriesRangeY of the height. The range therefore must not be zero.
        L = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        ' All shadows are drawn first, in a separate pass, so no bar's shadow can paint over a
        ' neighbouring bar.
        If (m_blnShadow) Then


            For c = 0 To iMax
                X = 0
                ' X is the item's slot within the series. It advances even for Nothing items, so a
                ' missing value leaves an empty slot instead of shifting later bars left.
                For Each oVal In m_arrSeries(c)
                    Try
                        If Not oVal Is Nothing Then

                            ' Here only bc1 and tc1 from the ramp are used, for the shadow; the
                            ' main pass uses bc and tc for the bar itself.
                            m_CalculateColorRampFromItem(c, X, bc, tc, bc1, tc1, True, 0.2!)

                            ' The left edge is the rectangle's left, plus one bar width per
                            ' earlier series, plus half the gap, plus one slot per earlier item.
                            ' In the example above, series 1, item 2 starts at r.Left + 40 + 10 +
                            ' 200.
                            seriesDelta = r.Left + w * c + X2 * gc + X * X2
                            ' h is the signed bar height in pixels from L. With a minimum of 0, a
                            ' range of 100, a middle of 0 and a height of 200, a value of 50 gives
                            ' h = 100 and a value of -25 gives h = -50.
                            h = CLng((oVal - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                            'Draw the bar
                            If h < 0 Then
                                ' A negative height hangs the bar down from L, so the rectangle
                                ' starts at L with height -h. The shadow colors are passed in the
                                ' opposite order to upward bars.
                                rect1 = New Rectangle(CInt(seriesDelta), L, w, -h)
                                m_DrawRectShadow(rect1, tc1, bc1) '<---- attempt at 3d shadowing
                            Else
                                ' A zero value would give an empty rectangle; one pixel keeps a
                                ' visible marker and a nonempty caption zone.
                                If h = 0 Then h = 1
                                rect1 = New Rectangle(CInt(seriesDelta), L - h, w, h)
                                m_DrawRectShadow(rect1, bc1, tc1) '<---- attempt at 3d shadowing
                            End If
                        End If
                    Catch ex As Exception
                        'sorry
                    End Try
                    ' This is incremented outside the Try, so an item that throws still uses up
                    ' its slot.
                    X = X + 1
                Next
            Next
        End If


        ' The main pass fills, borders and captions each bar with the same geometry as the shadow
        ' pass, so each bar covers its own shadow.
        For c = 0 To iMax
            X = 0
            For Each oVal In m_arrSeries(c)
                Try

                    If Not oVal Is Nothing Then

                        m_CalculateColorRampFromItem(c, X, bc, tc, bc1, tc1, True, 0.2!)

                        seriesDelta = r.Left + w * c + X2 * gc + X * X2
                        h = CLng((oVal - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                        'Draw the bar
                        If h < 0 Then
                            rect1 = New Rectangle(CInt(seriesDelta), L, w, -h)
                            ' The gradient runs tc to bc from top to bottom here, and bc to tc on
                            ' upward bars, so the tc end always sits on the baseline.
                            _g.FillRectangle(New LinearGradientBrush(rect1, tc, bc, LinearGradientMode.Vertical), rect1)
                        Else
                            If h = 0 Then h = 1
                            rect1 = New Rectangle(CInt(seriesDelta), L - h, w, h)
                            ' When custom fill styles are set, they replace the gradient for
                            ' upward bars only; downward bars always get the gradient. A series
                            ' with no entry in m_arrSeriesFillStyle gets no fill, only the border
                            ' drawn next.
                            If Me.m_blnSeriesFillStyleSet Then
                                'Yeah found this by self very cool..

                                If IsArray(m_arrSeriesFillStyle) Then
                                    If UBound(m_arrSeriesFillStyle) >= c Then
                                        _g.FillRectangle(m_arrSeriesFillStyle(c), rect1)
                                    End If
                                End If
                            Else
                                _g.FillRectangle(New LinearGradientBrush(rect1, bc, tc, LinearGradientMode.Vertical), rect1)
                            End If
                        End If
                        ' The per-series border pen is drawn after the fill so the outline stays
                        ' on top.
                        _g.DrawRectangle(m_arrSeriesBorderStyle(c), rect1)
                        If m_blnShowValues Or m_blnHotSpots Then
                            Dim vc As ValueCaption
                            'bar items dont always show values using normal translation
                            If h < 0 Then
                                ' For a downward bar, L - h is its bottom edge, so the text goes
                                ' 10 pixels below it. The last two arguments are the bar's centre
                                ' at that edge.
                                vc = New ValueCaption(c, X, rect1.Left + rect1.Width / 2, L - h + 10, oVal, rect1.Left + rect1.Width / 2, L - h)
                            Else
                                ' For an upward bar, the text goes 10 pixels above the top edge,
                                ' with the second point at the top edge itself.
                                vc = New ValueCaption(c, X, rect1.Left + rect1.Width / 2, rect1.Top - 10, oVal, rect1.Left + rect1.Width / 2, rect1.Top)
                            End If
                            ' The whole bar rectangle is registered as the caption's zone.
                            vc.AddZoneRectangle(rect1)
                            Me.m_vcc.AddCaption(vc)

                        End If
                    End If
                Catch ex As Exception
                    'sorry
                End Try
                X = X + 1
            Next
        Next

    End Sub


    '''''''''  ====================================================================================================== 
    ' Our candlestick graph draws Open - close below the high low... But also has
    ' a real neat black line from high to low...
    '''''''''   ======================================================================================================
    Private Sub m_DrawCandleStick(ByVal r As Rectangle)
        Dim X As Long
        Dim c As Long
        Dim Top1 As Long
        Dim top2 As Long
        Dim w As Single
        Dim L As Long
        Dim h As Long
        Dim oVal As Object
        Dim iMax As Long
        Dim iMin As Long
        Dim f As Single
        Dim sTitle2 As String
        Dim X2 As Single
        Dim rect1 As Rectangle
        Dim l1 As Single
        Dim bc As Color
        Dim bc1 As Color
        Dim tc As Color
        Dim tc1 As Color
        Dim sf As New StringFormat()
        Dim seriesDelta As Single
        Dim sngHigh As Single
        Dim sngLow As Single
        Dim sngOpen As Single
        Dim sngClose As Single

        If m_lngNumX = 0 Then
            Exit Sub
        End If
        iMax = UBound(m_arrSeries)

        ' Candles share 75% of a slot evenly among the series, at least one pixel each, and the
        ' 0.125 slot offset below centres that block. With X2 = 100 and two series, each body is
        ' 37.5 wide, the series start at 12.5 and 50, and 12.5 is left on the right.
        X2 = r.Width / m_lngNumX
        'Make calculations easier ans try for effects
        w = CSng(Math.Max(X2 * (0.75 / (iMax + 1)), 1))
        L = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
        sf.Alignment = StringAlignment.Center

        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        ' The shadow pass repeats the main pass's body geometry, so each shadow lies under its
        ' candle; wicks get no shadow.
        If (m_blnShadow) Then


            ' seriesDelta is reset for each series, then stepped by one slot per item instead of
            ' being computed from an index.
            For c = 0 To iMax
                'both put on nice presentation.
                seriesDelta = r.Left + w * c + X2 * 0.125

                For Each oVal In m_arrSeries(c)
                    Try
                        ' Each item must be an array read as high, low, open and close at indexes
                        ' 0 to 3. The first non-array item ends the whole method, so later series,
                        ' and in this pass the entire main pass, are not drawn.
                        If Not IsArray(oVal) Then

                            Exit Sub
                        End If

                        ' A rise (close above open) lightens the series color by 0.2, and a fall
                        ' or no change darkens it, so up and down candles differ in shade.
                        If oVal(3) > oVal(2) Then
                            m_CalculateColorRampFromColor(System.Windows.Forms.ControlPaint.Light(Me.m_arrSeriesColor(c), 0.2!), bc, tc, bc1, tc1, True)
                        Else
                            m_CalculateColorRampFromColor(System.Windows.Forms.ControlPaint.Dark(Me.m_arrSeriesColor(c), 0.2!), bc, tc, bc1, tc1, True)
                        End If

                        ' Each price becomes a signed pixel height above L, the same way as bar
                        ' heights.
                        sngHigh = (oVal(0) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                        sngLow = (oVal(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                        sngOpen = (oVal(2) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                        sngClose = (oVal(3) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                        'Draw the bar
                        If sngOpen > sngClose Then
                            ' When open is higher, the body top is at L - sngOpen. For example,
                            ' open at 120 and close at 80 pixels gives a body 40 pixels tall
                            ' starting at L - 120.
                            rect1 = New Rectangle(CInt(seriesDelta), L - sngOpen, CInt(w), CInt(sngOpen - sngClose))
                        Else
                            'this happens when there is no change in price
                            If sngOpen = sngClose Then sngClose = sngClose + 1
                            ' Otherwise the close is the top. An unchanged price is lifted by one
                            ' pixel, so the body is at least one pixel tall.
                            rect1 = New Rectangle(CInt(seriesDelta), L - sngClose, CInt(w), CInt(sngClose - sngOpen))
                        End If
                        m_DrawRectShadow(rect1, bc, tc)

                        ' Moves to this series' position in the next slot.
                        seriesDelta = seriesDelta + X2
                    Catch ex As Exception
                        ' The failing item is skipped and drawing goes on.
                    End Try

                Next
            Next


        End If

        For c = 0 To iMax
            'both put on nice presentation.
            seriesDelta = r.Left + w * c + X2 * 0.125

            ' X is the item index passed to ValueCaption; seriesDelta carries the pixel position
            ' separately.
            X = 0
            For Each oVal In m_arrSeries(c)
                Try
                    If Not IsArray(oVal) Then

                        Exit Sub
                    End If

                    If oVal(3) > oVal(2) Then
                        m_CalculateColorRampFromColor(System.Windows.Forms.ControlPaint.Light(Me.m_arrSeriesColor(c), 0.2!), bc, tc, bc1, tc1, True)
                    Else
                        m_CalculateColorRampFromColor(System.Windows.Forms.ControlPaint.Dark(Me.m_arrSeriesColor(c), 0.2!), bc, tc, bc1, tc1, True)
                    End If

                    sngHigh = (oVal(0) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    sngLow = (oVal(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    sngOpen = (oVal(2) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    sngClose = (oVal(3) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    'Draw the bar
                    If sngOpen > sngClose Then
                        rect1 = New Rectangle(CInt(seriesDelta), L - sngOpen, CInt(w), CInt(sngOpen - sngClose))
                    Else
                        'this happens when there is no change in price
                        If sngOpen = sngClose Then sngClose = sngClose + 1

                        rect1 = New Rectangle(CInt(seriesDelta), L - sngClose, CInt(w), CInt(sngClose - sngOpen))
                    End If
                    ' The black two-pixel wick runs from low to high through the body's centre. It
                    ' is drawn first, so the body then covers the part between open and close.
                    _g.DrawLine(New Pen(Color.Black, 2!), CSng(rect1.Left + rect1.Width / 2), L - sngLow, CSng(rect1.Left + rect1.Width / 2), L - sngHigh)
                    ' Unlike bars, candles always get the gradient; per-series fill styles are not
                    ' used.
                    _g.FillRectangle(New LinearGradientBrush(rect1, tc, bc, LinearGradientMode.Vertical), rect1)
                    _g.DrawRectangle(m_arrSeriesBorderStyle(c), rect1)
                    If m_blnShowValues Or m_blnHotSpots Then
                        Dim vc As ValueCaption
                        Dim X3 As Single
                        Dim Y3 As Single
                        ' The INSIDE style centres the caption in the body. The value shown is
                        ' close minus open, so it is negative for a fall.
                        If m_ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE Then
                            X3 = rect1.Left + rect1.Width / 2
                            Y3 = rect1.Top + rect1.Height / 2
                            vc = New ValueCaption(c, X, X3, Y3, oVal(3) - oVal(2))
                        Else
                            ' For a fall, the caption goes 10 pixels below the low end of the
                            ' wick.
                            If oVal(3) < oVal(2) Then
                                X3 = rect1.Left + rect1.Width / 2
                                Y3 = L - sngLow + 10
                                vc = New ValueCaption(c, X, X3, Y3, oVal(3) - oVal(2), rect1.Left + rect1.Width / 2, L - sngOpen)
                            Else
                                X3 = rect1.Left + rect1.Width / 2
                                Y3 = L - sngClose - 10
                                ' For a rise or no change, the caption goes 10 pixels above the
                                ' body top, which is the close level. Both outside cases point
                                ' back to the open level.
                                vc = New ValueCaption(c, X, X3, Y3, oVal(3) - oVal(2), rect1.Left + rect1.Width / 2, L - sngOpen)
                            End If
                        End If
                        ' Only the body rectangle becomes the caption's zone; the wick lies
                        ' outside it.
                        vc.AddZoneRectangle(rect1)
                        Me.m_vcc.AddCaption(vc)

                    End If
                    X = X + 1
                    seriesDelta = seriesDelta + X2
                Catch ex As Exception
                    ' The failing item is skipped and drawing goes on.
                End Try

            Next
        Next

    End Sub


    ''' ====================================================================================================== 
    ''' Our high-low-close graph draws a line in the series color from the first value
    ''' to the second value, with a short tick to the right at the third value...
    ''' ======================================================================================================
    Private Sub m_DrawHighLowClose(ByVal r As Rectangle)
        Dim X As Integer
        Dim c As Long
        Dim Top1 As Long
        Dim top2 As Long
        Dim w As Single
        Dim L As Long
        Dim h As Long
        Dim oVal As Object
        Dim iMax As Long
        Dim iMin As Long
        Dim f As Single
        Dim sTitle2 As String
        Dim X2 As Single
        Dim rect1 As Rectangle
        Dim l1 As Single
        Dim bc As Color
        Dim bc1 As Color
        Dim tc As Color
        Dim tc1 As Color
        Dim sf As New StringFormat()
        Dim seriesDelta As Single
        Dim lngLow As Long
        Dim lngHigh As Long
        Dim lngClose As Long

        If m_lngNumX = 0 Then
            Exit Sub
        End If

        iMax = UBound(m_arrSeries)
        ' As with candlesticks, the marks share 75% of a slot among the series and start 0.125 of
        ' a slot in. Here, though, w has no one-pixel minimum.
        X2 = r.Width / m_lngNumX
        'Make calculations easier ans try for effects
        w = CSng((X2 * (0.75 / (iMax + 1))))
        L = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
        sf.Alignment = StringAlignment.Center

        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap


        ' There is no shadow pass and no body rectangle: each item is just two strokes in the
        ' series color.
        For c = 0 To iMax
            'both put on nice presentation.
            seriesDelta = r.Left + w * c + X2 * 0.125

            X = 0
            For Each oVal In m_arrSeries(c)
                Try
                    ' Items must be arrays with high, low and close at indexes 0 to 2. A non-array
                    ' item ends the method for all remaining series.
                    If Not IsArray(oVal) Then

                        Exit Sub
                    End If

                    ' These heights are stored as Long, so each is rounded to whole pixels, unlike
                    ' the Single heights of the candlesticks.
                    lngHigh = (oVal(0) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    lngLow = (oVal(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    lngClose = (oVal(2) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    'Draw the bar

                    _g.DrawLine(New Pen(m_arrSeriesColor(c), 2!), seriesDelta + w / 2, L - lngHigh, seriesDelta + w / 2, L - lngLow)
                    ' The stroke above is a vertical line through the mark's centre from high to
                    ' low. This tick runs right from the centre to seriesDelta + w/1.5, a length
                    ' of w/6, which is about 6 pixels for w = 37.5.
                    _g.DrawLine(New Pen(m_arrSeriesColor(c), 2!), seriesDelta + w / 2, L - lngClose, CSng(seriesDelta + w / 1.5), L - lngClose)

                    If m_blnShowValues Or m_blnHotSpots Then
                        ' The caption sits 10 pixels below the high end of the line, shows the
                        ' close value and points at the close tick. No zone rectangle is
                        ' registered for these captions.
                        m_vcc.AddCaption(New ValueCaption(c, X, seriesDelta + w / 2, L - lngHigh + 10, oVal(2), seriesDelta + w / 2, L - lngClose))
                    End If
                    X = X + 1
                    seriesDelta = seriesDelta + X2
                Catch ex As Exception
                    ' The failing item is skipped and drawing goes on.
                End Try

            Next
        Next


    End Sub

#End Region

End Class
