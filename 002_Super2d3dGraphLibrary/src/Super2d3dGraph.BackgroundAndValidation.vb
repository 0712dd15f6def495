' Handles the chart's background, front layer, horizontal calculation lines, style checks and
' validation of the per-series and per-item arrays. RefreshChart first gives every chart after the
' first the geometry of the first chart, then validates the zoom settings and redraws. The drawing
' routines work on the full control area and switch on m_BackStyle, m_CalculationStyle or
' m_lngStyle. ValidateParameters pads each style array so later drawing code can index any series
' or item without a bounds check. Colours must be filled before the brushes, pens and gauge styles
' that are built from them.
Option Explicit On

Imports System.ComponentModel
Imports System.Collections
Imports System.Drawing.Drawing2D

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable

#Region "Variables"
#End Region

#Region "Refresh chart"
    ''' <summary>
    ''' Redraws every chart in m_Charts, which is indexed from 1. Charts 2 and later take their
    ''' margins, legend alignment, size and resolution from chart 1, so all of them share one
    ''' layout. Each chart's left Y-axis width is reset to 0 before the redraw.
    ''' </summary>
    Public Sub RefreshChart()
        Dim lngIndice As Integer
        m_blnCompositing = False
        For lngIndice = 1 To m_Charts.Count
            m_Charts.Item(lngIndice).YAxisCurrentWidth(STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT) = 0
            ' Chart 1 is the source of the shared layout, so it is left as it is. A chart added
            ' with different margins or size is overwritten here on every refresh.
            If lngIndice > 1 Then
                m_Charts.Item(lngIndice).MarginLeft = m_Charts.Item(1).MarginLeft
                m_Charts.Item(lngIndice).MarginRight = m_Charts.Item(1).MarginRight
                m_Charts.Item(lngIndice).MarginTop = m_Charts.Item(1).MarginTop
                m_Charts.Item(lngIndice).MarginBottom = m_Charts.Item(1).MarginBottom
                m_Charts.Item(lngIndice).LegendAlignment = m_Charts.Item(1).LegendAlignment
                m_Charts.Item(lngIndice).Width = m_Charts.Item(1).Width
                m_Charts.Item(lngIndice).height = m_Charts.Item(1).height
                m_Charts.Item(lngIndice).Resolution = m_Charts.Item(1).Resolution
            End If
        Next
        ' The zoom and scale settings are checked only after the layout has been copied, and only
        ' then does the graph redraw.
        ValidateZoomScaleParameters()
        m_RefreshGraph(True)
    End Sub
#End Region

#Region "Background"
    ''' <summary>
    ''' Paints the background over the whole control, using whichever m_BackStyle is set. The
    ''' rectangle is one pixel smaller than the control in each direction: a 200×100 control gives a
    ''' 199×99 area. A control 1 pixel wide or high gives a zero size, so nothing is drawn.
    ''' </summary>
    Private Sub m_DrawBackground()
        Dim lngColor1, lngColor2 As Color
        Dim r As System.Drawing.Rectangle
        r = New System.Drawing.Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        If r.Width > 0 And r.Height > 0 Then
            Select Case m_BackStyle
                Case STYLEBACKGROUND.STYLEBACKGROUND_IMAGE
                    ' With the image style but no image assigned, the background is left
                    ' untouched.
                    If Not m_BackgroundImage Is Nothing Then
                        _g.g.DrawImage(m_BackgroundImage, r)
                    End If
                Case STYLEBACKGROUND.STYLEBACKGROUND_SOLID
                    ' The area is cleared to white before the fill. A back colour with partial
                    ' alpha therefore blends over white rather than over the previous frame.
                    _g.Clear(Color.White)
                    _g.FillRectangle(New SolidBrush(m_BackColor), r)
                Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT
                    ' In a vertical gradient the start colour is at the top, so this style runs
                    ' from a darker shade at the top to a lighter one at the bottom. Both ends are
                    ' forced to alpha 255, so they are opaque whatever the alpha of m_BackColor.
                    lngColor1 = ControlPaint.Dark(m_BackColor, 0.01)
                    lngColor2 = ControlPaint.Light(m_BackColor, 0.01)
                    lngColor1 = Color.FromArgb(255, lngColor1.R, lngColor1.G, lngColor1.B)
                    lngColor2 = Color.FromArgb(255, lngColor2.R, lngColor2.G, lngColor2.B)
                    _g.FillRectangle(New LinearGradientBrush(r, lngColor1, lngColor2, LinearGradientMode.Vertical), r)
                Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_INVERTED
                    ' Same as the plain gradient with the two shades swapped: light at the top,
                    ' dark at the bottom.
                    lngColor2 = ControlPaint.Dark(m_BackColor, 0.01)
                    lngColor1 = ControlPaint.Light(m_BackColor, 0.01)
                    lngColor1 = Color.FromArgb(255, lngColor1.R, lngColor1.G, lngColor1.B)
                    lngColor2 = Color.FromArgb(255, lngColor2.R, lngColor2.G, lngColor2.B)
                    _g.FillRectangle(New LinearGradientBrush(r, lngColor1, lngColor2, LinearGradientMode.Vertical), r)
                Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR
                    ' SetSigmaBellShape(0.5) puts the brush's end colour at the vertical centre
                    ' and fades to the start colour at the top and bottom edges. Here that gives
                    ' light edges and a dark middle.
                    lngColor2 = ControlPaint.Dark(m_BackColor, 0.01)
                    lngColor1 = ControlPaint.Light(m_BackColor, 0.01)
                    lngColor1 = Color.FromArgb(255, lngColor1.R, lngColor1.G, lngColor1.B)
                    lngColor2 = Color.FromArgb(255, lngColor2.R, lngColor2.G, lngColor2.B)
                    Dim objBrush As New System.Drawing.Drawing2D.LinearGradientBrush(r, lngColor1, lngColor2, LinearGradientMode.Vertical)
                    objBrush.SetSigmaBellShape(0.5)
                    _g.FillRectangle(objBrush, r)
                Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR_INVERTED
                    lngColor2 = ControlPaint.Dark(m_BackColor, 0.01)
                    lngColor1 = ControlPaint.Light(m_BackColor, 0.01)
                    lngColor1 = Color.FromArgb(255, lngColor1.R, lngColor1.G, lngColor1.B)
                    lngColor2 = Color.FromArgb(255, lngColor2.R, lngColor2.G, lngColor2.B)
                    ' The brush takes the colours in the opposite order to the tubular case, so
                    ' the dark shade is at the edges and the light shade is in the middle.
                    Dim objBrush1 As New System.Drawing.Drawing2D.LinearGradientBrush(r, lngColor2, lngColor1, LinearGradientMode.Vertical)
                    objBrush1.SetSigmaBellShape(0.5)
                    _g.FillRectangle(objBrush1, r)
                Case STYLEBACKGROUND.STYLEBACKGROUND_TRANSPARENT
                    ' Nothing is painted for this style. Instead the control is hidden and shown
                    ' again.
                    Me.Visible = False
                    Me.Visible = True
            End Select
        End If
    End Sub
#End Region

#Region "Front layer"
    ''' <summary>
    ''' When m_FrontLayerShow is set, fills the whole control area over everything drawn before it
    ''' with m_FrontLayerColor. A colour with partial alpha lets the chart show through underneath.
    ''' </summary>
    Private Sub m_DrawFrontLayer()
        Dim r As System.Drawing.Rectangle

        If m_FrontLayerShow Then
            r = New System.Drawing.Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
            _g.FillRectangle(New SolidBrush(m_FrontLayerColor), r)
        End If
    End Sub
#End Region

#Region "Calculation"
    ''' <summary>
    ''' Draws the calculation line for horizontal bar charts, one point per category row, joining
    ''' each valid point to the last one drawn. lngX1 is the pixel x of the series' middle value,
    ''' and each lngX2 is an offset from it. Example: r.Left 50, width 400, min 0, range 100, middle
    ''' 0 gives lngX1 = 50. A calculated value of 25 then gives lngX2 = 100, which is plotted at x =
    ''' 150.
    ''' </summary>
    Private Sub m_DrawCalculationAverageHorizontal(ByVal r As Rectangle)
        Dim lngSerieX As Integer
        Dim lngX1, lngX2, lngPrevX2 As Long
        Dim lngNumValues As Integer
        Dim sngItemPosition As Single
        Dim dblGap As Single

        ' With no categories there are no rows to place points on.
        If m_lngNumX = 0 Then Exit Sub

        lngNumValues = UBound(m_arrSeries)

        lngX1 = r.Left + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width
        ' Row spacing is set only for the horizontal bar style. Example: height 300 with 3
        ' categories gives a gap of 100, and the first point sits 50 below r.Top, in the middle of
        ' the first bar. For other styles both values stay 0.
        If m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
            dblGap = r.Height / m_lngNumX
            sngItemPosition = r.Top + dblGap / 2
        End If
        ' -1 means no point has been placed yet, so the first valid value only sets the start and
        ' draws nothing.
        lngPrevX2 = -1
        For lngSerieX = 0 To UBound(m_arrCalculation)
            Try
                ' Entries equal to Double.MinValue count as missing and draw nothing, but the row
                ' position still moves on.
                If m_arrCalculation(lngSerieX) > Double.MinValue Then
                    lngX2 = (m_arrCalculation(lngSerieX) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Width - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width
                    If lngPrevX2 <> -1 Then
                        _g.DrawLine(m_CalculationLineStyle, CSng(lngX1 + lngPrevX2), sngItemPosition - dblGap, CSng(lngX1 + lngX2), sngItemPosition)
                    End If
                    lngPrevX2 = lngX2
                End If
                sngItemPosition = sngItemPosition + dblGap

            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Picks the horizontal drawing routine for the calculation style. Average, Pareto and top line
    ''' share the straight-line routine, and the two spline styles share the spline routine. Any
    ''' other style draws nothing here.
    ''' </summary>
    Private Sub m_DrawCalculationHorizontal(ByVal r As Rectangle)
        Select Case m_CalculationStyle
            Case CALCULATION.CALCULATION_AVERAGE, CALCULATION.CALCULATION_PARETO, CALCULATION.CALCULATION_TOP_LINE
                m_DrawCalculationAverageHorizontal(r)
            Case CALCULATION.CALCULATION_AVERAGE_SPLINE, CALCULATION.CALCULATION_TOP_SPLINE
                m_DrawCalculationAverageSplineHorizontal(r)
        End Select
    End Sub
#End Region

#Region "Style 2d/3d checks"
    ''' <summary>
    ''' True only for the 2D and 3D pie and doughnut styles.
    ''' </summary>
    Protected Function m_blnIsPie() As Boolean
        m_blnIsPie = m_lngStyle = STYLE2D3D.STYLE2D_PIE Or
            m_lngStyle = STYLE2D3D.STYLE2D_DOUGHNUT Or
            m_lngStyle = STYLE2D3D.STYLE3D_PIE Or
            m_lngStyle = STYLE2D3D.STYLE3D_DOUGHNUT
    End Function
    ''' <summary>
    ''' Groups the point and line-based styles. Besides the listed values, it includes every style
    ''' whose enum value is at or above STYLE3D_XYZ_SCATTER, so any style added after that value is
    ''' included too.
    ''' </summary>
    Protected Function m_blnIsDotty() As Boolean
        m_blnIsDotty = m_lngStyle = STYLE2D3D.STYLE2D_STACKED_AREA Or
        m_lngStyle = STYLE2D3D.STYLE2D_LINE Or
        m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Or
        m_lngStyle = STYLE2D3D.STYLE2D_POINT Or
        m_lngStyle = STYLE2D3D.STYLE2D_SPLINE Or
        m_lngStyle = STYLE2D3D.STYLE2D_SPLINE_AREA Or
        m_lngStyle = STYLE2D3D.STYLE2D_XY Or
        m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or
        m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE Or
        m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or
        m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Or
        m_lngStyle >= STYLE2D3D.STYLE3D_XYZ_SCATTER Or
        m_lngStyle = STYLE2D3D.STYLE2D_GAUGE Or
        m_lngStyle = STYLE2D3D.STYLE3D_STACKED_AREA Or
        m_lngStyle = STYLE2D3D.STYLE3D_SPLINE Or
        m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_AREA Or
        m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA Or
        m_lngStyle = STYLE2D3D.STYLE2D_RADAR
    End Function
#End Region

#Region "Methods"
    ''' <summary>
    ''' Makes each style and label array at least as long as the current series or item count,
    ''' filling new slots with defaults. Entries already present are kept, and no array is ever
    ''' shortened. Any exception ends the method silently, and arrays padded before the failure stay
    ''' padded.
    ''' </summary>
    <Description("Verifica que se han proporcionado todos los valores adecuados")>
    Public Sub ValidateParameters()
        Dim lngIndice As Integer
        Dim lngItemCount, lngSeriesCount As Integer
        Dim lngColorCount As Integer
        Dim objPen As Pen
        Dim sngRandomType As Single

        Try
            If Not IsArray(m_arrSeries) Then
                lngSeriesCount = 0
                lngItemCount = 0
            Else
                ' The item count comes from the first series only. An empty series array makes
                ' m_arrSeries(0) throw, and the catch then ends the method with nothing padded.
                lngSeriesCount = m_arrSeries.Length
                lngItemCount = m_arrSeries(0).Count
            End If
            ' Gantt, pie and doughnut charts colour each item, while the other styles colour each
            ' series. This count sizes the colour, fill and line arrays.
            If m_lngStyle = STYLE2D3D.STYLE2D_GANTT Or
                m_lngStyle = STYLE2D3D.STYLE2D_DOUGHNUT Or
                m_lngStyle = STYLE2D3D.STYLE2D_PIE Or
                m_lngStyle = STYLE2D3D.STYLE3D_DOUGHNUT Or
                m_lngStyle = STYLE2D3D.STYLE3D_PIE Then
                lngColorCount = lngItemCount
            Else
                lngColorCount = lngSeriesCount
            End If

            If Not IsArray(m_arrItemsLegend) Then
                lngIndice = 0
            Else
                lngIndice = m_arrItemsLegend.Length()
            End If
            ' New item legends are numbered from 1. Example: 3 items and a legend with one entry
            ' becomes the existing entry, "Item 2" and "Item 3".
            If lngIndice < lngItemCount Then
                ReDim Preserve m_arrItemsLegend(lngItemCount - 1)
                Do While lngIndice < lngItemCount
                    m_arrItemsLegend(lngIndice) = "Item " & CStr(lngIndice + 1)
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_arrItemsHighlight) Then
                lngIndice = 0
            Else
                lngIndice = m_arrItemsHighlight.Length()
            End If
            If lngIndice < lngItemCount Then
                ReDim Preserve m_arrItemsHighlight(lngItemCount - 1)
                Do While lngIndice < lngItemCount
                    m_arrItemsHighlight(lngIndice) = ""
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_arrSeriesBorderStyle) Then
                lngIndice = 0
            Else
                lngIndice = m_arrSeriesBorderStyle.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_arrSeriesBorderStyle(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    m_arrSeriesBorderStyle(lngIndice) = New Pen(Color.Black, 1)
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_arrSeriesColor) Then
                lngIndice = 0
            Else
                lngIndice = m_arrSeriesColor.Length()
            End If
            ' The colours must be filled before the fill brushes, which are built from them index
            ' by index.
            If lngIndice < lngColorCount Then
                ReDim Preserve m_arrSeriesColor(lngColorCount - 1)
                Do While lngIndice < lngColorCount
                    If m_lngStyle = STYLE2D3D.STYLE2D_GANTT Then
                        ' For Gantt charts every new slot copies the first colour, so all bars
                        ' share it. Other styles get a random opaque colour.
                        m_arrSeriesColor(lngIndice) = m_arrSeriesColor(0)
                    Else
                        m_arrSeriesColor(lngIndice) = Color.FromArgb(255, Rnd() * 255, Rnd() * 255, Rnd() * 255)
                    End If
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_arrSeriesFillStyle) Then
                lngIndice = 0
            Else
                lngIndice = m_arrSeriesFillStyle.Length()
            End If
            If lngIndice < lngColorCount Then
                ReDim Preserve m_arrSeriesFillStyle(lngColorCount - 1)
                Do While lngIndice < lngColorCount
                    m_arrSeriesFillStyle(lngIndice) = New SolidBrush(m_arrSeriesColor(lngIndice))
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_arrSeriesLineStyle) Then
                lngIndice = 0
            Else
                lngIndice = m_arrSeriesLineStyle.Length()
            End If
            If lngIndice < lngColorCount Then
                ReDim Preserve m_arrSeriesLineStyle(lngColorCount - 1)
                Do While lngIndice < lngColorCount
                    ' When a default line pen is set, each new slot holds that same Pen instance,
                    ' so a change to it affects all of those series. Otherwise each slot gets a
                    ' pen with a random colour and a dash style picked from Int(Rnd() * 4).
                    If Not m_SeriesLineStyleDefault Is Nothing Then
                        objPen = m_SeriesLineStyleDefault
                    Else
                        objPen = New Pen(Color.FromArgb(255, Rnd() * 255, Rnd() * 255, Rnd() * 255))
                        sngRandomType = Int(Rnd() * 4)
                        If sngRandomType = 0 Then
                            objPen.DashStyle = Drawing2D.DashStyle.Dash
                        ElseIf sngRandomType = 1 Then
                            objPen.DashStyle = Drawing2D.DashStyle.Dot
                        ElseIf sngRandomType = 2 Then
                            objPen.DashStyle = Drawing2D.DashStyle.DashDotDot
                        ElseIf sngRandomType = 3 Then
                            objPen.DashStyle = Drawing2D.DashStyle.DashDot
                        ElseIf sngRandomType = 4 Then
                            objPen.DashStyle = Drawing2D.DashStyle.Dash
                        End If
                    End If
                    m_arrSeriesLineStyle(lngIndice) = objPen
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_arrSeriesLegend) Then
                lngIndice = 0
            Else
                lngIndice = m_arrSeriesLegend.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_arrSeriesLegend(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    ' Series legends are numbered from 0: "Legend 0", "Legend 1", and so on. Item
                    ' legends are numbered from 1.
                    m_arrSeriesLegend(lngIndice) = "Legend " & CStr(lngIndice)
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_arrSeriesPictures) Then
                lngIndice = 0
            Else
                lngIndice = m_arrSeriesPictures.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_arrSeriesPictures(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    m_arrSeriesPictures(lngIndice) = New System.Drawing.Bitmap(10, 10)
                    lngIndice = lngIndice + 1
                Loop
            End If

            ' Keeps the X-axis format in step with the axis kind. Date-time and Gantt styles, and
            ' the fixed date-time scale, turn the numeric formats "N" and "0" into "d". All other
            ' styles turn "d" back into "N". Any other format string is left alone.
            If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or
                m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Or
                m_lngStyle = STYLE2D3D.STYLE2D_GANTT Or
                m_XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED_DATETIME Then
                If m_XAxisNumericFormat = "N" Or m_XAxisNumericFormat = "0" Then
                    m_XAxisNumericFormat = "d"
                End If
            Else
                If m_XAxisNumericFormat = "d" Then
                    m_XAxisNumericFormat = "N"
                End If
            End If

            ' Every gauge brush and pen below is coloured by series index from m_arrSeriesColor,
            ' so the colours must already be filled.
            If Not IsArray(m_GaugeBackStyle) Then
                lngIndice = 0
            Else
                lngIndice = m_GaugeBackStyle.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_GaugeBackStyle(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    m_GaugeBackStyle(lngIndice) = New SolidBrush(m_arrSeriesColor(lngIndice))
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_GaugeBigTickStyle) Then
                lngIndice = 0
            Else
                lngIndice = m_GaugeBigTickStyle.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_GaugeBigTickStyle(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    m_GaugeBigTickStyle(lngIndice) = New Pen(m_arrSeriesColor(lngIndice), 5)
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_GaugeSmallTickStyle) Then
                lngIndice = 0
            Else
                lngIndice = m_GaugeSmallTickStyle.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_GaugeSmallTickStyle(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    m_GaugeSmallTickStyle(lngIndice) = New Pen(m_arrSeriesColor(lngIndice), 1)
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_GaugeBorderStyle) Then
                lngIndice = 0
            Else
                lngIndice = m_GaugeBorderStyle.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_GaugeBorderStyle(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    m_GaugeBorderStyle(lngIndice) = New Pen(m_arrSeriesColor(lngIndice), 3)
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_GaugeCentralCircleBackStyle) Then
                lngIndice = 0
            Else
                lngIndice = m_GaugeCentralCircleBackStyle.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_GaugeCentralCircleBackStyle(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    m_GaugeCentralCircleBackStyle(lngIndice) = New SolidBrush(m_arrSeriesColor(lngIndice))
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_GaugeCentralCircleBorderStyle) Then
                lngIndice = 0
            Else
                lngIndice = m_GaugeCentralCircleBorderStyle.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_GaugeCentralCircleBorderStyle(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    m_GaugeCentralCircleBorderStyle(lngIndice) = New Pen(m_arrSeriesColor(lngIndice))
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_GaugeCentralCircleRadius) Then
                lngIndice = 0
            Else
                lngIndice = m_GaugeCentralCircleRadius.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_GaugeCentralCircleRadius(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    ' New gauge slots get a central circle radius of 0.25.
                    m_GaugeCentralCircleRadius(lngIndice) = 0.25
                    lngIndice = lngIndice + 1
                Loop
            End If

            If Not IsArray(m_GaugeNeedleStyle) Then
                lngIndice = 0
            Else
                lngIndice = m_GaugeNeedleStyle.Length()
            End If
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_GaugeNeedleStyle(lngSeriesCount - 1)
                Do While lngIndice < lngSeriesCount
                    m_GaugeNeedleStyle(lngIndice) = New Pen(Color.Blue, 4)
                    lngIndice = lngIndice + 1
                Loop
            End If

            ' An unset date (for example the default date, year 1) is replaced with the current
            ' date and time.
            If Year(m_GanttTodayDate) <= 1900 Then
                m_GanttTodayDate = Now()
            End If

            If Not IsArray(m_HotSpotToolTips) Then
                lngIndice = 0
            Else
                lngIndice = m_HotSpotToolTips.Length()
            End If
            ' Only the outer array is grown here. The loop below creates a missing list for any
            ' slot and pads each list with "$$" until it has one entry per value in its series.
            ' With no series the loop does not run.
            If lngIndice < lngSeriesCount Then
                ReDim Preserve m_HotSpotToolTips(lngSeriesCount - 1)
            End If
            For lngIndice = 1 To lngSeriesCount
                If m_HotSpotToolTips(lngIndice - 1) Is Nothing Then
                    m_HotSpotToolTips(lngIndice - 1) = New ArrayList
                End If
                Do While m_HotSpotToolTips(lngIndice - 1).Count < m_arrSeries(lngIndice - 1).Count
                    m_HotSpotToolTips(lngIndice - 1).Add("$$")
                Loop
            Next


            ' An unset caption array becomes a single empty caption.
            If Not IsArray(m_ValuesCaptions) Then
                ReDim m_ValuesCaptions(0)
                m_ValuesCaptions(0) = ""
            End If

            ' Marks the item legends as supplied by the caller when the item count is at least the
            ' legend length minus 1 and the first entry is not the generated "Item 1". Otherwise
            ' the flag stays False.
            m_blnItemsLegendSet = False
            If IsArray(m_arrItemsLegend) Then
                If m_arrItemsLegend.Length > 0 Then
                    m_blnItemsLegendSet = lngItemCount >= (m_arrItemsLegend.Length - 1) And
                                            m_arrItemsLegend(0) <> "Item 1"
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
