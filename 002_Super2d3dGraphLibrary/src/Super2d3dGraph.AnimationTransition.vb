' Animates the chart from its current data to a target data set by overwriting the live series
' arrays with interpolated values and redrawing after each step. m_AnimateTo first copies the
' current values into per-style snapshot arrays, then runs one of two schemes: a rise, where every
' point moves by the same percentage per frame, or a wave, where a cursor sweeps across the X
' positions so that points behind it are finished, the point under it is part done and the points
' ahead are untouched. After each frame it recomputes through m_DoCalc (plus m_DoCalcAdditional
' for bar-like styles), repaints and pumps messages. It ends by assigning the target to Series,
' clearing the animating flag and redrawing once more.
Option Explicit On

Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.ComponentModel.Design
Imports System.Resources

Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Binary
Imports System
Imports System.Math
Imports Super2d3dGraphLibrary.Super2d3dGraph

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

#Region " Animation "
    '--------------------------------- Methods ---------------------------------
    '--- Private

    '''<exclude />
    Private Sub m_AnimateTo(ByVal style As STYLEANIMATION, ByVal intStep As Single, ByVal targetSeriesData() As ArrayList)
        m_caption = Nothing

        ' The flag stays True for every frame. Exceptions thrown while frames are drawn are caught
        ' below, so the flag is still reset after the loop.
        m_blnAnimating = True

        Dim i, j As Integer
        ' base has one slot per series. baseAcum is sized from m_arrSeriesAcum but filled in the
        ' same loop over m_arrSeries, so m_arrSeriesAcum needs at least as many series.
        Dim base() As ArrayList = New ArrayList(UBound(m_arrSeries)) {}
        Dim baseAcum() As ArrayList = New ArrayList(UBound(m_arrSeriesAcum)) {}

        ' SE toma como punto de partida los valores actuales
        For i = 0 To UBound(m_arrSeries)
            base(i) = New ArrayList
            baseAcum(i) = New ArrayList
            For j = 0 To m_arrSeries(i).Count - 1
                ' Values are copied into new arrays so later writes to m_arrSeries leave the start
                ' point intact. The number of components copied for each style (two, three or
                ' four) matches what the interpolation below reads.
                Select Case m_lngStyle
                    Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_HIGHLOW
                        base(i).Add(New Double() {CDbl(m_arrSeries(i).Item(j)(0)), CDbl(m_arrSeries(i).Item(j)(1))})
                    Case STYLE2D3D.STYLE2D_XY_SPLINE_DEV, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_HIGHLOWCLOSE
                        base(i).Add(New Double() {CDbl(m_arrSeries(i).Item(j)(0)), CDbl(m_arrSeries(i).Item(j)(1)), CDbl(m_arrSeries(i).Item(j)(2))})
                    Case STYLE2D3D.STYLE2D_CANDLESTICK
                        base(i).Add(New Double() {CDbl(m_arrSeries(i).Item(j)(0)), CDbl(m_arrSeries(i).Item(j)(1)), CDbl(m_arrSeries(i).Item(j)(2)), CDbl(m_arrSeries(i).Item(j)(3))})
                    Case STYLE2D3D.STYLE2D_GANTT
                        ' Gantt entries keep their first two items as they are, because those are
                        ' read as dates and interpolated by ticks below.
                        base(i).Add(New Object() {m_arrSeries(i).Item(j)(0), m_arrSeries(i).Item(j)(1), m_arrSeries(i).Item(j)(2)})
                    Case STYLE2D3D.STYLE2D_GAUGE
                        base(i).Add(m_arrSeries(i).Item(j))
                    Case Else
                        ' Styles numbered at or above STYLE3D_XYZ_SCATTER are treated as
                        ' three-component points here and in both animation loops.
                        If m_lngStyle >= STYLE2D3D.STYLE3D_XYZ_SCATTER Then
                            base(i).Add(New Double() {CDbl(m_arrSeries(i).Item(j)(0)), CDbl(m_arrSeries(i).Item(j)(1)), CDbl(m_arrSeries(i).Item(j)(2))})
                        Else
                            ' The remaining styles hold one value per point plus an accumulated
                            ' value. Only this branch fills baseAcum.
                            base(i).Add(m_arrSeries(i).Item(j))
                            baseAcum(i).Add(m_arrSeriesAcum(i).Item(j))
                        End If
                End Select
            Next j
        Next i

        Try
            Select Case style
                Case STYLEANIMATION.STYLEANIMATION_RISE
                    ' k is the percent of the way to the target. With intStep 25 the frames fall
                    ' at 0, 25, 50, 75 and 100. If the step does not divide 100, the last frame
                    ' stops short, and the Series assignment at the end supplies the exact target.
                    For k As Single = 0 To 100 Step intStep
                        For i = 0 To m_arrSeries.Length - 1
                            For j = 0 To m_arrSeries(i).Count - 1
                                Select Case m_lngStyle
                                    Case STYLE2D3D.STYLE2D_XY_SPLINE_DEV, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_HIGHLOWCLOSE
                                        ' Each component is base + (target - base) * k / 100. For
                                        ' example, base 10, target 30 and k 25 give 15.
                                        m_arrSeries(i).Item(j) = New Double() {base(i)(j)(0) + ((targetSeriesData(i)(j)(0) - base(i)(j)(0)) * k / 100), base(i)(j)(1) + ((targetSeriesData(i)(j)(1) - base(i)(j)(1)) * k / 100), base(i)(j)(2) + ((targetSeriesData(i)(j)(2) - base(i)(j)(2)) * k / 100)}
                                    Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_HIGHLOW
                                        m_arrSeries(i).Item(j) = New Double() {base(i)(j)(0) + ((targetSeriesData(i)(j)(0) - base(i)(j)(0)) * k / 100), base(i)(j)(1) + ((targetSeriesData(i)(j)(1) - base(i)(j)(1)) * k / 100)}
                                    Case STYLE2D3D.STYLE2D_CANDLESTICK
                                        m_arrSeries(i).Item(j) = New Double() {base(i)(j)(0) + ((targetSeriesData(i)(j)(0) - base(i)(j)(0)) * k / 100), base(i)(j)(1) + ((targetSeriesData(i)(j)(1) - base(i)(j)(1)) * k / 100), base(i)(j)(2) + ((targetSeriesData(i)(j)(2) - base(i)(j)(2)) * k / 100), base(i)(j)(3) + ((targetSeriesData(i)(j)(3) - base(i)(j)(3)) * k / 100)}
                                    Case STYLE2D3D.STYLE2D_GANTT
                                        ' Dates are interpolated on their Ticks and rebuilt as
                                        ' Date values. The third item is interpolated as a number.
                                        m_arrSeries(i).Item(j) = New Object() {New Date(CDate(base(i)(j)(0)).Ticks + (CDate(targetSeriesData(i)(j)(0)).Ticks - CDate(base(i)(j)(0)).Ticks) * k / 100), New Date(CDate(base(i)(j)(1)).Ticks + (CDate(targetSeriesData(i)(j)(1)).Ticks - CDate(base(i)(j)(1)).Ticks) * k / 100), base(i)(j)(2) + ((targetSeriesData(i)(j)(2) - base(i)(j)(2)) * k / 100)}
                                    Case Else
                                        If m_lngStyle >= STYLE2D3D.STYLE3D_XYZ_SCATTER Then
                                            m_arrSeries(i).Item(j) = New Double() {base(i)(j)(0) + ((targetSeriesData(i)(j)(0) - base(i)(j)(0)) * k / 100), base(i)(j)(1) + ((targetSeriesData(i)(j)(1) - base(i)(j)(1)) * k / 100), base(i)(j)(2) + ((targetSeriesData(i)(j)(2) - base(i)(j)(2)) * k / 100)}
                                        Else
                                            ' A point that is Nothing at the start stays Nothing
                                            ' in every frame instead of being interpolated.
                                            If Not base(i)(j) Is Nothing Then
                                                m_arrSeries(i).Item(j) = base(i)(j) + (((targetSeriesData(i)(j) - base(i)(j)) * k) / 100)
                                                ' The accumulated value moves from its own start
                                                ' value by the same fraction k, toward the same
                                                ' target entry.
                                                m_arrSeriesAcum(i).Item(j) = baseAcum(i)(j) + (((targetSeriesData(i)(j) - baseAcum(i)(j)) * k) / 100)
                                            Else
                                                m_arrSeries(i).Item(j) = Nothing
                                                m_arrSeriesAcum(i).Item(j) = Nothing
                                            End If
                                        End If
                                End Select
                            Next j
                        Next i
                        ' Derived values are recomputed on every frame so the drawing reflects the
                        ' interpolated data. The bar-like styles listed next also need
                        ' m_DoCalcAdditional.
                        m_DoCalc()
                        If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
                            m_DoCalcAdditional()
                        End If
                        m_RefreshGraph(True)
                        ' DoEvents lets the repaint reach the screen between frames. It also lets
                        ' other queued events run while the animation is still in progress.
                        Application.DoEvents()
                    Next k
                Case STYLEANIMATION.STYLEANIMATION_WAVE
                    ' pointPercent is an Integer, so the share of the point under the cursor is
                    ' rounded to whole percents.
                    Dim cursor As Single, sweepPosition As Single, index As Integer, pointPercent As Integer
                    ' cursor plays the role of k in the rise animation, but it moves a sweep line
                    ' across the points instead of moving every point at once.
                    For cursor = 0 To 100 Step intStep
                        ' With m_lngNumX 10 and cursor 35, sweepPosition is 3.5 and index is 3. Points
                        ' 0 to 2 are at 100 percent, point 3 at 50 and points 4 and up at 0.
                        sweepPosition = m_lngNumX * cursor / 100
                        index = Floor(sweepPosition)
                        ' The outer loop runs over point indexes, using the count of series 0, and
                        ' the inner loop runs over series. All series therefore share the same
                        ' percentage at a given X, and each series needs at least as many points
                        ' as series 0.
                        For i = 0 To m_arrSeries(0).Count - 1
                            If i > index Then
                                pointPercent = 0
                            ElseIf i < index Then
                                pointPercent = 100
                            Else
                                ' CInt rounds to the nearest whole percent. A sweepPosition of 3.5
                                ' with index 3 gives 50.
                                pointPercent = CInt(((sweepPosition - index) * 100.0))
                            End If
                            For j = 0 To m_arrSeries.Length - 1
                                Select Case m_lngStyle
                                    Case STYLE2D3D.STYLE2D_XY_SPLINE_DEV, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_HIGHLOWCLOSE
                                        m_arrSeries(j).Item(i) = New Double() {base(j)(i)(0) + ((targetSeriesData(j)(i)(0) - base(j)(i)(0)) * pointPercent / 100), base(j)(i)(1) + ((targetSeriesData(j)(i)(1) - base(j)(i)(1)) * pointPercent / 100), base(j)(i)(2) + ((targetSeriesData(j)(i)(2) - base(j)(i)(2)) * pointPercent / 100)}
                                    Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_HIGHLOW
                                        m_arrSeries(j).Item(i) = New Double() {base(j)(i)(0) + ((targetSeriesData(j)(i)(0) - base(j)(i)(0)) * pointPercent / 100), base(j)(i)(1) + ((targetSeriesData(j)(i)(1) - base(j)(i)(1)) * pointPercent / 100)}
                                    Case STYLE2D3D.STYLE2D_CANDLESTICK
                                        m_arrSeries(j).Item(i) = New Double() {base(j)(i)(0) + ((targetSeriesData(j)(i)(0) - base(j)(i)(0)) * pointPercent / 100), base(j)(i)(1) + ((targetSeriesData(j)(i)(1) - base(j)(i)(1)) * pointPercent / 100), base(j)(i)(2) + ((targetSeriesData(j)(i)(2) - base(j)(i)(2)) * pointPercent / 100), base(j)(i)(3) + ((targetSeriesData(j)(i)(3) - base(j)(i)(3)) * pointPercent / 100)}
                                    Case STYLE2D3D.STYLE2D_GANTT
                                        m_arrSeries(j).Item(i) = New Object() {New Date(CDate(base(j)(i)(0)).Ticks + (CDate(targetSeriesData(j)(i)(0)).Ticks - CDate(base(j)(i)(0)).Ticks) * pointPercent / 100), New Date(CDate(base(j)(i)(1)).Ticks + (CDate(targetSeriesData(j)(i)(1)).Ticks - CDate(base(j)(i)(1)).Ticks) * pointPercent / 100), base(j)(i)(2) + ((targetSeriesData(j)(i)(2) - base(j)(i)(2)) * pointPercent / 100)}
                                    Case Else
                                        If m_lngStyle >= STYLE2D3D.STYLE3D_XYZ_SCATTER Then
                                            m_arrSeries(j).Item(i) = New Double() {base(j)(i)(0) + ((targetSeriesData(j)(i)(0) - base(j)(i)(0)) * pointPercent / 100), base(j)(i)(1) + ((targetSeriesData(j)(i)(1) - base(j)(i)(1)) * pointPercent / 100), base(j)(i)(2) + ((targetSeriesData(j)(i)(2) - base(j)(i)(2)) * pointPercent / 100)}
                                        Else
                                            If Not base(j)(i) Is Nothing Then
                                                ' The formula is the same as in the rise animation,
                                                ' with pointPercent used in place of k. Points ahead
                                                ' of the cursor get 0, so they keep their base
                                                ' value.
                                                m_arrSeries(j).Item(i) = base(j)(i) + (((targetSeriesData(j)(i) - base(j)(i)) * pointPercent) / 100)
                                                m_arrSeriesAcum(j).Item(i) = baseAcum(j)(i) + (((targetSeriesData(j)(i) - baseAcum(j)(i)) * pointPercent) / 100)
                                            Else
                                                m_arrSeries(j).Item(i) = Nothing
                                                m_arrSeriesAcum(j).Item(i) = Nothing
                                            End If
                                        End If
                                End Select
                            Next j
                        Next i
                        ' As in the rise animation, the data is recomputed, extra calculations run
                        ' for bar-like styles, and the graph is repainted after every sweep step.
                        m_DoCalc()
                        If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
                            m_DoCalcAdditional()
                        End If
                        m_RefreshGraph(True)
                        Application.DoEvents()
                    Next cursor
            End Select
        Catch objexc As Exception

        End Try

        ' Assigning through Series leaves the data at the target, even if the frames stopped short
        ' because of step size or an exception.
        Series = targetSeriesData

        ' The flag is cleared before the last redraw, so the final paint happens in the
        ' non-animating state.
        m_blnAnimating = False

        Me.m_RefreshGraph(True)
    End Sub

#End Region

End Class
