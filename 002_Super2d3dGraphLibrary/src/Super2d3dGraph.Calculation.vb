' Prepares the numbers the drawing code reads and stores them in fields of the control: the point
' count, Y extremes, ranges, zero-line offsets, per-point absolute sums, stacked running totals
' and an optional overlay line. m_DoCalc is the entry point. It finds the longest series, sends
' gauges to m_DoCalcGauge and multi-valued points to a routine chosen by style, and handles plain
' numeric series itself. Apart from gauges and the early exits, every path ends in
' m_DoCalcAdditional. That call must come after the Y minimum and range are set, because the
' Pareto overlay scales into them.
Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable






    ''' <summary>
    ''' Leaves every field unchanged when no series array is set or all series are empty; otherwise
    ''' it rewrites the point count and, on the plain numeric path, all Y extremes and stacked
    ''' totals.
    ''' </summary>
    <System.ComponentModel.Description("Realiza cálculos previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.")> _
    Private Sub m_DoCalc()
        Dim i As Long
        Dim MyEnumerator As IEnumerator
        Dim dblValueTemp As Double
        Dim dblStackTotals() As Double

        Dim x As Long


        If IsArray(m_arrSeries) = False Then Exit Sub

        ' The point count is the length of the longest series, so series of unequal length are
        ' allowed; for example, counts 4, 7 and 5 give m_lngNumX = 7.
        m_lngNumX = m_arrSeries(0).Count
        For y As Long = 1 To UBound(m_arrSeries)
            If m_arrSeries(y).Count > m_lngNumX Then m_lngNumX = m_arrSeries(y).Count
        Next
        If m_lngNumX = 0 Then
            Exit Sub
        End If


        ' Gauges get per-series scales and skip the overlay calculation.
        If m_lngStyle = STYLE2D3D.STYLE2D_GAUGE Then
            m_DoCalcGauge()
            Exit Sub
        End If

        ' The first point of series 0 decides the path for all series: an array there means
        ' multi-valued points. Date-time styles, or a first point that passes IsDate, take the
        ' date path before any other style is checked.
        If IsArray(m_arrSeries(0)(0)) = True Then
            If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or _
                    m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Or _
                    IsDate(m_arrSeries(0)(0)) = True Then
                m_DoCalcMulti2dDateTime()
            ElseIf m_lngStyle = STYLE2D3D.STYLE2D_GANTT Then
                m_DoCalcGantt()
            ElseIf m_lngStyle = STYLE2D3D.STYLE2D_XY Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE Or _
                m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or _
                m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Or _
                m_lngStyle = STYLE2D3D.STYLE2D_BUBBLE Then
                m_DoCalcMulti2d()
            ElseIf m_lngStyle >= STYLE3D.STYLE3D_AREA Then
                m_DoCalcMultiXYZ()
            Else
                m_DoCalcMulti()
            End If
            ' The overlay follows the new points too.
            m_DoCalcAdditional()
            Exit Sub
        End If

        ' Extremes are seeded from the first point of series 0 rather than from 0, so an
        ' all-positive data set keeps a positive minimum.
        m_dblSeriesMaxY = m_arrSeries(0)(0)
        m_dblSeriesMinY = m_arrSeries(0)(0)
        ReDim m_dblSeriesRangeSumY(0 To UBound(m_arrSeries))

        For y As Long = 0 To UBound(m_arrSeries)
            MyEnumerator = m_arrSeries(y).GetEnumerator()
            Do While (MyEnumerator.MoveNext())
                dblValueTemp = MyEnumerator.Current

                ' In fixed mode the final minimum and maximum are replaced by the scale settings
                ' after the loop, so the adjusted value here only feeds the per-series absolute
                ' sums; in min-zero mode values above the scale maximum are capped at it.
                Select Case m_YAxisScaleMode
                    Case SCALEMODE.SCALEMODE_FIXED
                        If dblValueTemp < m_YAxisScaleMinimum Then
                            dblValueTemp = m_YAxisScaleMinimum
                        ElseIf dblValueTemp > m_YAxisScaleMinimum Then
                            dblValueTemp = dblValueTemp - m_YAxisScaleMinimum
                        End If
                        If dblValueTemp > m_YAxisScaleMaximum Then dblValueTemp = m_YAxisScaleMaximum
                    Case SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO
                        If dblValueTemp > m_YAxisScaleMaximum Then dblValueTemp = m_YAxisScaleMaximum

                End Select
                If dblValueTemp > m_dblSeriesMaxY Then m_dblSeriesMaxY = dblValueTemp
                If dblValueTemp < m_dblSeriesMinY Then m_dblSeriesMinY = dblValueTemp

                ' m_dblSeriesRangeSumY(y) is the sum of absolute values of series y after the
                ' scale adjustment; for example, 3, -2 and 5 give 10.
                m_dblSeriesRangeSumY(y) += Math.Abs(dblValueTemp)
            Loop
        Next

        If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
            m_dblSeriesMinY = m_YAxisScaleMinimum
            m_dblSeriesMaxY = m_YAxisScaleMaximum
        ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
            m_dblSeriesMinY = 0
            m_dblSeriesMaxY = m_dblSeriesMaxY
        End If

        ' A flat data set would give a range of 0, so it is set to 1 instead; for example, all
        ' values 5 give range 1.
        m_dblSeriesRangeY = Math.Abs(m_dblSeriesMaxY - m_dblSeriesMinY)
        If m_dblSeriesRangeY = 0 Then m_dblSeriesRangeY = 1
        ' The middle is the distance from the minimum up to zero when the data crosses or touches
        ' zero, and 0 when both ends share a sign: min -20 and max 80 give 20, min 10 and max 50
        ' give 0, and min 0 gives 0.
        If m_dblSeriesMaxY * m_dblSeriesMinY > 0 Then m_dblSeriesMiddleY = 0 Else m_dblSeriesMiddleY = Math.Abs(m_dblSeriesMinY)

        'PROCESAMOS el acumulado
        ReDim m_arrSeriesSum(0 To m_lngNumX - 1)
        ' m_arrSeriesSum(x) adds the absolute values of point x over all series. Series 0 assigns
        ' and later series add, and slots that series 0 does not reach start at zero from the
        ' ReDim; for example, point values 3 and -4 give 7.
        For y As Long = 0 To UBound(m_arrSeries)
            x = 0
            MyEnumerator = m_arrSeries(y).GetEnumerator()
            Do While (MyEnumerator.MoveNext())

                If x > UBound(m_arrSeriesSum) Then
                    ReDim Preserve m_arrSeriesSum(0 To x)
                    m_lngNumX = x
                End If
                If y = 0 Then
                    m_arrSeriesSum(x) = Math.Abs(MyEnumerator.Current)
                Else
                    m_arrSeriesSum(x) += Math.Abs(MyEnumerator.Current)
                End If
                x += 1
            Loop
        Next

        'Ahora el acumulado
        m_dblSeriesMaxYAcum = m_arrSeries(0)(0)
        m_dblSeriesMinYAcum = m_arrSeries(0)(0)
        ' Stacked totals keep signs, unlike the sums above. dblStackTotals(x) is the running total
        ' of point x over series 0 to y, and m_arrSeriesAcum(y) receives it, so series 0 of [3,
        ' -2] and series 1 of [4, 5] give [3, -2] and [7, 3].
        ReDim dblStackTotals(0 To m_lngNumX - 1)
        ReDim m_arrSeriesAcum(0 To UBound(m_arrSeries))

        For y As Long = 0 To UBound(m_arrSeries)
            x = 0
            MyEnumerator = m_arrSeries(y).GetEnumerator()

            m_arrSeriesAcum(y) = New ArrayList()
            Do While (MyEnumerator.MoveNext())

                If x > UBound(dblStackTotals) Then ReDim Preserve dblStackTotals(0 To x)

                If y = 0 Then
                    dblStackTotals(x) = MyEnumerator.Current
                Else
                    dblStackTotals(x) += MyEnumerator.Current
                End If
                m_arrSeriesAcum(y).Add(dblStackTotals(x))

                ' Every partial total is checked, not only the top of the stack, so a negative
                ' intermediate total can set the minimum.
                If dblStackTotals(x) < m_dblSeriesMinYAcum Then m_dblSeriesMinYAcum = dblStackTotals(x)
                If dblStackTotals(x) > m_dblSeriesMaxYAcum Then m_dblSeriesMaxYAcum = dblStackTotals(x)
                x += 1
            Loop
        Next
        ' Same scale rules as for the unstacked values: fixed mode replaces both ends with the
        ' scale settings, and min-zero mode forces the minimum to 0.
        If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
            m_dblSeriesMinYAcum = m_YAxisScaleMinimum
            m_dblSeriesMaxYAcum = m_YAxisScaleMaximum
        ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
            m_dblSeriesMinYAcum = 0
            m_dblSeriesMaxYAcum = m_dblSeriesMaxYAcum
        End If

        ' Range and middle follow the same rules as the unstacked ones, with a range of 0 replaced
        ' by 1.
        m_dblSeriesRangeYAcum = Math.Abs(m_dblSeriesMaxYAcum - m_dblSeriesMinYAcum)
        If m_dblSeriesRangeYAcum = 0 Then m_dblSeriesRangeYAcum = 1
        If m_dblSeriesMaxYAcum * m_dblSeriesMinYAcum > 0 Then m_dblSeriesMiddleYAcum = 0 Else m_dblSeriesMiddleYAcum = Math.Abs(m_dblSeriesMinYAcum)


        'Calculos suplementarios
        m_DoCalcAdditional()


    End Sub


    ''' <summary>
    ''' Computes each series' own minimum, maximum and range from the per-gauge scale arrays,
    ''' filling those arrays with Y-axis defaults where they are unset or too short.
    ''' </summary>
    Private Sub m_DoCalcGauge()
        Dim MyEnumerator As IEnumerator
        Dim y As Long
        Dim dblValueTemp As Double

        ReDim m_arrSeriesAcum(0 To UBound(m_arrSeries))

        ReDim m_GaugesMax(0 To UBound(m_arrSeries))
        ReDim m_GaugesMin(0 To UBound(m_arrSeries))
        ReDim m_GaugesRange(0 To UBound(m_arrSeries))

        ' Any exception in this block is swallowed by the empty Catch, so gauges not yet reached
        ' keep the zeros left by the ReDim calls above.
        Try

            ' An unset setting array is created with a single Y-axis default. When an array is
            ' shorter than the series count, every entry is rewritten with the Y-axis default, so
            ' values already set for individual gauges are replaced.
            If IsArray(m_GaugesScaleMode) = False Then
                ReDim m_GaugesScaleMode(0 To 0)
                m_GaugesScaleMode(0) = m_YAxisScaleMode
            End If
            If UBound(m_GaugesScaleMode) < UBound(m_arrSeries) Then
                ReDim m_GaugesScaleMode(0 To UBound(m_arrSeries))
                For y = 0 To UBound(m_arrSeries)
                    m_GaugesScaleMode(y) = m_YAxisScaleMode
                Next
            End If
            If IsArray(m_GaugesScaleMinimum) = False Then
                ReDim m_GaugesScaleMinimum(0 To 0)
                m_GaugesScaleMinimum(0) = m_YAxisScaleMinimum
            End If
            If UBound(m_GaugesScaleMinimum) < UBound(m_arrSeries) Then
                ReDim Preserve m_GaugesScaleMinimum(0 To UBound(m_arrSeries))
                For y = 0 To UBound(m_arrSeries)
                    m_GaugesScaleMinimum(y) = m_YAxisScaleMinimum
                Next
            End If
            If IsArray(m_GaugesScaleMaximum) = False Then
                ReDim m_GaugesScaleMaximum(0 To 0)
                m_GaugesScaleMaximum(0) = m_YAxisScaleMaximum
            End If
            If UBound(m_GaugesScaleMaximum) < UBound(m_arrSeries) Then
                ReDim m_GaugesScaleMaximum(0 To UBound(m_arrSeries))
                For y = 0 To UBound(m_arrSeries)
                    m_GaugesScaleMaximum(y) = m_YAxisScaleMaximum
                Next
            End If
            If IsArray(m_GaugesDividersCount) = False Then
                ReDim m_GaugesDividersCount(0 To 0)
                m_GaugesDividersCount(0) = m_lngNumDividersY
            End If
            If UBound(m_GaugesDividersCount) < UBound(m_arrSeries) Then
                ReDim m_GaugesDividersCount(0 To UBound(m_arrSeries))
                For y = 0 To UBound(m_arrSeries)
                    m_GaugesDividersCount(y) = m_lngNumDividersY
                Next
            End If
            If IsArray(m_GaugesNumericFormat) = False Then
                ReDim m_GaugesNumericFormat(0 To 0)
                m_GaugesNumericFormat(0) = YAxisNumericFormat
            End If
            If UBound(m_GaugesNumericFormat) < UBound(m_arrSeries) Then
                ReDim m_GaugesNumericFormat(0 To UBound(m_arrSeries))
                For y = 0 To UBound(m_arrSeries)
                    m_GaugesNumericFormat(y) = YAxisNumericFormat
                Next
            End If

            For y = 0 To UBound(m_arrSeries)

                m_GaugesMax(y) = m_arrSeries(y)(0)
                m_GaugesMin(y) = m_arrSeries(y)(0)

                MyEnumerator = m_arrSeries(y).GetEnumerator()
                Do While (MyEnumerator.MoveNext())
                    dblValueTemp = MyEnumerator.Current

                    Select Case m_GaugesScaleMode(y)
                        Case SCALEMODE.SCALEMODE_FIXED
                            If dblValueTemp < m_GaugesMin(y) Then
                                dblValueTemp = m_GaugesMin(y)
                            ElseIf dblValueTemp > m_GaugesMin(y) Then
                                dblValueTemp = dblValueTemp - m_GaugesMin(y)
                            End If
                            If dblValueTemp > m_GaugesMax(y) Then dblValueTemp = m_GaugesMax(y)
                        Case SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO
                            If dblValueTemp > m_GaugesScaleMaximum(y) Then dblValueTemp = m_GaugesScaleMaximum(y)

                    End Select

                    If dblValueTemp > m_GaugesMax(y) Then m_GaugesMax(y) = dblValueTemp
                    If dblValueTemp < m_GaugesMin(y) Then m_GaugesMin(y) = dblValueTemp

                Loop

                ' After the scan, fixed mode takes both ends from the gauge's scale settings and
                ' min-zero mode sets the minimum to 0; for example, values 12 to 40 in min-zero
                ' mode, with a scale maximum of at least 40, give min 0, max 40 and range 40.
                If m_GaugesScaleMode(y) = SCALEMODE.SCALEMODE_FIXED Then
                    m_GaugesMin(y) = m_GaugesScaleMinimum(y)
                    m_GaugesMax(y) = m_GaugesScaleMaximum(y)
                ElseIf m_GaugesScaleMode(y) = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
                    m_GaugesMin(y) = 0
                    m_GaugesMax(y) = m_GaugesMax(y)
                End If

                m_GaugesRange(y) = Math.Abs(m_GaugesMax(y) - m_GaugesMin(y))
                If m_GaugesRange(y) = 0 Then m_GaugesRange(y) = 1
                ' m_dblSeriesRangeY is overwritten for each gauge, so after the loop it holds the
                ' last gauge's range.
                m_dblSeriesRangeY = m_GaugesRange(y)

            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Fills m_arrCalculation with one overlay value per point of series 0, according to
    ''' m_CalculationStyle. Points with no value in any series hold Double.MinValue, and any other
    ''' style leaves the freshly sized array unfilled.
    ''' </summary>
    Private Sub m_DoCalcAdditional()
        Dim i As Integer
        Dim s As Integer
        Dim dblTmp As Double
        Dim dblTmp2 As Double
        Dim dblPointValues() As Double

        Dim j As Integer
        Dim intPointCount As Integer
        Dim intSeriesCount As Integer

        If IsArray(m_arrSeries) = False Then Exit Sub


        ' The point count comes from series 0 alone, so every other series is indexed up to that
        ' count.
        intPointCount = m_arrSeries(0).Count
        intSeriesCount = m_arrSeries.Length

        ReDim m_arrCalculation(0 To intPointCount - 1)
        ReDim dblPointValues(0 To intPointCount - 1)


        Select Case m_CalculationStyle
            Case CALCULATION.CALCULATION_TOP_LINE, CALCULATION.CALCULATION_TOP_SPLINE
                For i = 1 To intPointCount
                    ' Double.MinValue means no series has given a value yet. The first present
                    ' series sets it, and after that the largest absolute value wins.
                    dblTmp = Double.MinValue
                    ' For multi-valued points the last element of each point array is the value
                    ' used, and whether points are arrays is judged from series 0 only.
                    If IsArray(m_arrSeries(0)(i - 1)) = True Then
                        'Es un array
                        For s = 1 To intSeriesCount
                            If m_arrSeries(s - 1)(i - 1)(UBound(m_arrSeries(s - 1)(i - 1))) IsNot Nothing Then
                                ' The largest magnitude wins but its sign is kept: values 3, -7
                                ' and 5 give -7, and Nothing entries are skipped.
                                If dblTmp = Double.MinValue Or Math.Abs(dblTmp) < Math.Abs(m_arrSeries(s - 1)(i - 1)(UBound(m_arrSeries(s - 1)(i - 1)))) Then
                                    dblTmp = m_arrSeries(s - 1)(i - 1)(UBound(m_arrSeries(s - 1)(i - 1)))
                                End If
                            End If
                        Next
                    Else

                        For s = 1 To intSeriesCount
                            If m_arrSeries(s - 1)(i - 1) IsNot Nothing Then
                                If dblTmp = Double.MinValue Or Math.Abs(dblTmp) < Math.Abs(m_arrSeries(s - 1)(i - 1)) Then
                                    dblTmp = m_arrSeries(s - 1)(i - 1)
                                End If
                            End If
                        Next
                    End If
                    dblPointValues(i - 1) = dblTmp
                Next
                For i = 1 To intPointCount
                    m_arrCalculation(i - 1) = dblPointValues(i - 1)
                Next


            Case CALCULATION.CALCULATION_AVERAGE, CALCULATION.CALCULATION_AVERAGE_SPLINE
                For i = 1 To intPointCount
                    ' dblTmp2 stays at Double.MinValue until a present value is found; it then
                    ' restarts from 0 and accumulates.
                    dblTmp2 = Double.MinValue
                    If IsArray(m_arrSeries(0)(i - 1)) = True Then
                        'Es un array
                        For s = 1 To intSeriesCount
                            ' Series s-1 contributes only when its count is at least its own
                            ' one-based position s.
                            If m_arrSeries(s - 1).Count >= s Then
                                If m_arrSeries(s - 1)(i - 1)(UBound(m_arrSeries(s - 1)(i - 1))) IsNot Nothing Then
                                    If dblTmp2 = Double.MinValue Then dblTmp2 = 0
                                    dblTmp2 += m_arrSeries(s - 1)(i - 1)(UBound(m_arrSeries(s - 1)(i - 1)))
                                End If
                            End If
                        Next

                    Else

                        For s = 1 To intSeriesCount
                            If m_arrSeries(s - 1)(i - 1) IsNot Nothing Then
                                If dblTmp2 = Double.MinValue Then dblTmp2 = 0
                                dblTmp2 = dblTmp2 + m_arrSeries(s - 1)(i - 1)
                            End If
                        Next
                    End If
                    If dblTmp2 = Double.MinValue Then
                        dblPointValues(i - 1) = Double.MinValue
                    Else
                        ' The sum is divided by the total series count, not by how many series had
                        ' a value: with 2 series holding 6 and Nothing, the average is 3.
                        dblPointValues(i - 1) = dblTmp2 / intSeriesCount
                    End If
                Next
                ' The end points keep their raw averages; with a single point, both lines write
                ' index 0.
                m_arrCalculation(0) = dblPointValues(0)
                m_arrCalculation(intPointCount - 1) = dblPointValues(intPointCount - 1)
                ' Each interior point averages a run of present values that starts at its left
                ' neighbour: the left neighbour, then the point itself, then the right neighbour,
                ' stopping at the first missing one. Averages 2, 4 and 9 give 5 in the middle. If
                ' the left neighbour is missing, the result is Double.MinValue even when the point
                ' itself has a value.
                For i = 2 To intPointCount - 1
                    j = 0
                    m_arrCalculation(i - 1) = 0
                    If dblPointValues(i - 2) > Double.MinValue Then
                        m_arrCalculation(i - 1) += dblPointValues(i - 2)
                        j += 1
                        If dblPointValues(i - 1) > Double.MinValue Then
                            m_arrCalculation(i - 1) += dblPointValues(i - 1)
                            j += 1
                            If dblPointValues(i) > Double.MinValue Then
                                m_arrCalculation(i - 1) += dblPointValues(i)
                                j += 1
                            End If
                        End If
                    End If
                    If j > 0 Then
                        m_arrCalculation(i - 1) = m_arrCalculation(i - 1) / j
                    Else
                        m_arrCalculation(i - 1) = Double.MinValue
                    End If
                Next




            ' dblTmp is the running total of per-point averages, carried across all points.
            Case CALCULATION.CALCULATION_PARETO
                dblTmp = 0
                For i = 1 To intPointCount
                    dblTmp2 = Double.MinValue

                    If IsArray(m_arrSeries(0)(i - 1)) = True Then
                        'Es un array
                        For s = 1 To intSeriesCount
                            If m_arrSeries(s - 1)(i - 1)(UBound(m_arrSeries(s - 1)(i - 1))) IsNot Nothing Then
                                If dblTmp2 = Double.MinValue Then dblTmp2 = 0
                                dblTmp2 += m_arrSeries(s - 1)(i - 1)(UBound(m_arrSeries(s - 1)(i - 1)))
                            End If
                        Next

                    Else
                        For s = 1 To intSeriesCount
                            If m_arrSeries(s - 1)(i - 1) IsNot Nothing Then
                                If dblTmp2 = Double.MinValue Then dblTmp2 = 0
                                dblTmp2 = dblTmp2 + m_arrSeries(s - 1)(i - 1)
                            End If
                        Next
                    End If
                    ' Missing points add nothing to the running total and keep the Double.MinValue
                    ' marker.
                    If dblTmp2 > Double.MinValue Then
                        dblTmp2 = dblTmp2 / intSeriesCount 'Average
                        dblTmp = dblTmp + dblTmp2
                        dblPointValues(i - 1) = dblTmp
                    Else
                        dblPointValues(i - 1) = Double.MinValue
                    End If
                Next
                For i = 1 To intPointCount
                    If dblPointValues(i - 1) > Double.MinValue Then
                        ' Each cumulative value is scaled into the current Y range, with dblTmp
                        ' (now the grand total) as the divisor, so the last present point lands on
                        ' the maximum. Averages 5, 3 and 2 with minimum 0 and range 20 give 10, 16
                        ' and 20. This reads m_dblSeriesMinY and m_dblSeriesRangeY, so both must
                        ' already be set when it runs.
                        m_arrCalculation(i - 1) = m_dblSeriesMinY + m_dblSeriesRangeY * dblPointValues(i - 1) / dblTmp
                    Else
                        m_arrCalculation(i - 1) = dblPointValues(i - 1)
                    End If
                Next


        End Select
    End Sub

End Class
