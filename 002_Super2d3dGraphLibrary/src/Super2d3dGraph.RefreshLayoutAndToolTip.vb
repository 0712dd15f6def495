Option Strict Off
Option Explicit On
Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Timers
Imports System.Collections

Partial Public Class Super2d3dGraph: Inherits System.Windows.Forms.UserControl
    Implements ICloneable
#Region "Private Variables"



#End Region

    ''' <summary>
    ''' Redraws the whole chart onto the bitmap. Layout is done in points: margins and the title are
    ''' taken off the chart area first, then the legend and data table, and what is left is the plot
    ''' rectangle.
    ''' </summary>
    <System.ComponentModel.Description("Refresco del gráfico; esta función llama a las demás")> _
    Private Sub m_RefreshGraph(ByRef m_surface As Bitmap)

        Dim xdateMax As DateTime
        Dim xdateMin As DateTime
        Dim xfloatMax As Single
        Dim xfloatMin As Single
        Dim yfloatMax As Single
        Dim yfloatMin As Single
        Dim zfloatMax As Single
        Dim zfloatMin As Single

        Dim intDataTableHeight As Integer
        Dim intLegENH As Integer
        Dim intLegENW As Integer

        'Have to do some error checking here as the user can change visible
        'from inside a BeginPaint event (common to draw under the chart),
        'so safer to simply do it all! Ignoring the error enables a BeginPaint-
        'drawn graphic that disappears under the chart with no loss of data.
        Dim grph As System.Drawing.Graphics

        ' Only ApplicationException is caught here; any other exception goes to the caller.
        Try
            Dim ImageWidthPoints As Integer
            Dim ImageHeightPoints As Integer
            ' Converts bitmap pixels to points using m_lngResolution as pixels per inch; for
            ' example, 960 px at 96 dpi gives 720 pt.
            ImageWidthPoints = CInt((m_surface.Width * 72) / Me.m_lngResolution)
            ImageHeightPoints = CInt((m_surface.Height * 72) / Me.m_lngResolution)

            grph = Graphics.FromImage(m_surface)
            grph.PageUnit = GraphicsUnit.Point
            grph.SmoothingMode = Me.m_Quality

            Select Case Me.m_Quality
                Case SmoothingMode.AntiAlias
                    'doesn't affect display
                    grph.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                Case SmoothingMode.HighQuality
                    'doesn't affect display
                    grph.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            End Select

            _g.Prepare(grph, ImageWidthPoints, ImageHeightPoints)


            ' The full axis limits are saved before m_ZoomApply narrows them.
            If m_ZoomEnabled Then
                xdateMax = m_XAxisScaleMaximumDateTime
                xdateMin = m_XAxisScaleMinimumDateTime
                xfloatMax = m_XAxisScaleMaximumNumeric
                xfloatMin = m_XAxisScaleMinimumNumeric
                yfloatMax = m_YAxisScaleMaximum
                yfloatMin = m_YAxisScaleMinimum
                zfloatMax = m_ZAxisScaleMaximumNumeric
                zfloatMin = m_ZAxisScaleMinimumNumeric
                m_ZoomApply()
            End If

            ' A chart drawn as part of a composite skips validation and its own background; the
            ' outer pass handles those.
            If Not (Me.m_blnCompositeMode) Then
                ValidateParameters()
                'to avoid using too much hd
                'only draw background behind chart area
                'this is done here as background applies only
                'to the chart - not to all the charts in a composite
                m_DrawBackground()
            End If

            'this event is handled by the user control
            'developer, to perform drawing above or below the chart
            RaiseEvent BeginPaint(_g)


            Dim rect As Rectangle = New Rectangle( _
              Me.m_intMarginLeft, Me.m_intMarginTop, _
              ImageWidthPoints - (Me.m_intMarginLeft + Me.m_intMarginRight), _
              (ImageHeightPoints - (Me.m_intMarginBottom + Me.m_intMarginTop)))

            ' The height of one legend row is taken from the height of a single "A" in the legend
            ' font.
            If Me.m_blnLegend Then
                m_intLegendHeight = CType(_g.MeasureString("A", Me.m_LegendFont).Height, Integer)
                intLegENH = m_intLegendMaxHeight()
            End If


            Dim szTitle As SizeF = _g.MeasureString(m_strTitle, m_TitleFont)
            Dim flTitleHeight As Long = CType(szTitle.Height, Long)
            'because don't want title height to influence the plot area
            Dim rectTitleArea As New RectangleF( _
                rect.Left, rect.Top, rect.Width, flTitleHeight + 5)
            Dim DrawFormat As New StringFormat()
            DrawFormat.Alignment() = StringAlignment.Center
            DrawFormat.LineAlignment() = StringAlignment.Center
            'Now deduct the actual area required for the chart from the inc titles rect
            If Not m_LicenseActivated Then
                If Not m_blnCompositeMode Then
                    _g.DrawString(m_strTitle & " (purchase at www.zalsazo.example)", m_TitleFont, _
                    New SolidBrush(m_TitleColor), rectTitleArea, DrawFormat)
                End If
            Else
                If Me.m_strTitle <> "" Then
                    If Not m_blnCompositeMode Then
                        _g.DrawString(m_strTitle, m_TitleFont, _
                        New SolidBrush(m_TitleColor), rectTitleArea, DrawFormat)
                    End If
                End If

            End If

            'now strip off one further 20pts below the title
            rect = Rectangle.FromLTRB(rect.Left, CType(rectTitleArea.Bottom + 20, Integer), rect.Right, rect.Bottom)

            ' m_blnCompositing guards against re-entry: m_RefreshComposite runs only on the outer
            ' pass, and while the flag is set no tooltip, border, watermark, AfterPaint or
            ' Invalidate happens.
            If ((Me.m_Charts.Count > 1) And Not (Me.m_blnCompositing)) Then
                'need to call this bit first to measure it all up...
                Me.m_blnCompositing = True
                Me.m_RefreshComposite()
                Me.m_blnCompositing = False

            ElseIf IsArray(Me.m_arrSeries) Then

                'ok now measure up the actual dataset legend if option selected
                If Me.m_blnLegend Then
                    'measure the longest legend
                    intLegENW = m_intLegendMaxWidth() + 35
                    'now deduct the actual area required for the chart from the inc legend rect
                    Select Case Me.m_LegendAlignment
                        ' Bottom corner legends take their width before the data table is
                        ' measured. The top, middle and centre alignments are handled after the
                        ' data table has been taken off.
                        Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_RIGHT
                            rect = New Rectangle(rect.Left, rect.Top, rect.Width - intLegENW, rect.Height)
                            'RectLeg is to the right of the rect chart
                            'intLegENW is the width of it
                        Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_LEFT
                            rect = New Rectangle(rect.Left + intLegENW, rect.Top, rect.Width - intLegENW, rect.Height)
                            'RectLeg is to the left of the rect chart
                            'intLegENW is the width of it
                    End Select
                End If

                'only reserve space if required by user
                If Me.m_blnDataTable Then

                    'developer has added a data table
                    'beneath your chart - it displays the series
                    'as per the legend...


                    'measure up the width/height of the labels and data
                    If Me.m_lngStyle = STYLE2D3D.STYLE2D_GANTT Then
                        ' Gantt tables get one row per item plus a header row. For example, 12 pt
                        ' text with 4 items gives (12+5)*5 = 85 pt, and 110 pt once the padding
                        ' below is added.
                        If Me.m_arrItemsLegend.Length > 0 Then
                            Dim intSize As Integer = CType(_g.MeasureString(m_arrItemsLegend(0), Me.m_DataTableFont).Height, Integer)
                            intDataTableHeight = (intSize + 5) * (Me.m_arrItemsLegend.Length + 1)
                        End If
                    Else
                        ' This needs m_arrSeriesLegend to have at least one entry. Rows are
                        ' counted across every chart in m_Charts, not just this one.
                        Dim intSize As Integer = CType(_g.MeasureString(m_arrSeriesLegend(0), Me.m_DataTableFont).Height, Integer)
                        intDataTableHeight = (intSize + 5) * m_intNumSeries()

                        If IsArray(m_arrItemsLegend) Then
                            ' An extra header row is added for pies, or when there are at least
                            ' two item labels (UBound > 0) and the item legend is on.
                            If m_blnIsPie Or (UBound(m_arrItemsLegend) > 0 And m_blnItemsLegend) Then
                                intDataTableHeight = (intSize + 5) * (m_intNumSeries() + 1)
                            End If
                        End If
                    End If

                    ' 25 pt of padding is added. The stored height lets other code place the
                    ' table, and the plot area is never made shorter than 30 pt.
                    intDataTableHeight += 25
                    Me.m_DataTableHeight = intDataTableHeight

                    'now deduct the area required for the chart from the inc labels
                    rect = New Rectangle(rect.Left, rect.Top, rect.Width, Math.Max(rect.Height - intDataTableHeight, 30))

                End If 'm_blnDataTable

                'ok sort out the legend for the new rectangle
                If Me.m_blnLegend Then
                    'now deduct the actual area required for the chart from the legend
                    Select Case Me.m_LegendAlignment
                        ' Top-centre moves the plot down by the legend height plus a 25 pt gap.
                        Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER
                            'move the graphic rectangle down m_intLegendHeight
                            rect = New Rectangle(rect.Left, rect.Top + Me.m_intLegendHeight + 25, rect.Width, rect.Height - Me.m_intLegendHeight - 25)
                        Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_CENTER
                            'RECTLEG is to the bottom of rect
                            'rectLeg takes all of the old rect originally passed to
                            'the GetLegend function (so has had legend area removed slight wasteful)
                            'Rect now becomes smaller (removing legend area) as its
                            'area is required by the graphic
                            rect = New Rectangle(rect.Left, rect.Top, rect.Width, rect.Height - intLegENH)
                        Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_RIGHT, STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT
                            rect = New Rectangle(rect.Left, rect.Top, rect.Width - intLegENW, rect.Height)
                            'RectLeg is to the right of the rect chart
                            'intLegENW is the width of it
                        Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_LEFT, STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_LEFT
                            rect = New Rectangle(rect.Left + intLegENW, rect.Top, rect.Width - intLegENW, rect.Height)
                            'RectLeg is to the left of the rect chart
                            'intLegENW is the width of it
                    End Select
                End If


                'now draw the actual bars
                '---------------------------------------------------

                If rect.Height > 30 And rect.Width > 80 And m_lngNumX > 0 Then
                    ' Charts are only drawn when the plot area is taller than 30 pt and wider than
                    ' 80 pt and there are X values. Otherwise only the frame and legend appear.
                    Select Case Me.m_lngStyle
                        Case STYLE2D3D.STYLE2D_HORIZONTAL_BAR, STYLE2D3D.STYLE2D_TORNADO
                            m_RefreshGraphHorizontal(rect)
                        Case STYLE2D3D.STYLE2D_GAUGE
                            m_RefreshGraphGauge(rect)
                        Case STYLE2D3D.STYLE2D_GANTT
                            m_RefreshGraphGantt(rect)
                        Case STYLE2D3D.STYLE2D_RADAR
                            m_RefreshGraphRadar(rect)
                        Case STYLE2D3D.STYLE3D_XYZ_SCATTER, STYLE2D3D.STYLE3D_XYZ_LINE, _
                            STYLE2D3D.STYLE3D_XYZ_MESH, STYLE2D3D.STYLE3D_XYZ_SURFACE, _
                            STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE
                            m_RefreshGraphXYZ(rect)
                        Case Else
                            m_RefreshGraphVertical(rect)

                    End Select
                End If

                'now draw the legend
                If Not m_blnCompositeMode Then
                    If Me.m_blnLegend And m_lngNumX > 0 Then
                        Dim rectLegend As Rectangle
                        'pass it the highest width
                        'first need to measure it up...
                        'calculate the top
                        Dim intLegTOP As Integer
                        ' The legend is centred vertically on the plot area but never starts above
                        ' 20 pt. For example, a plot at top 50 with height 300 and a legend of 100
                        ' gives a legend top of 50+150-50 = 150.
                        intLegTOP = CType( _
                          Math.Max(rect.Top + (rect.Height / 2) - (intLegENH / 2), 20), _
                          Integer)

                        Select Case Me.m_LegendAlignment
                            Case STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT
                                'RECTLEG is to the right of the chart
                                'rectLeg takes all of the old rect originally passed to
                                'the GetLegend function (so has had legend area removed slight wasteful)
                                'rect becomes smaller (removing legend area) as its area is required by the chart
                                rectLegend = New Rectangle(rect.Right, intLegTOP, intLegENW, intLegENH)
                                Me.m_DrawLegendVertical(rectLegend)
                            Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_RIGHT
                                'RECTLEG is to the bottom right of rect
                                'rectLeg takes a right segment
                                'rect takes the remainder
                                rectLegend = New Rectangle(rect.Right, rect.Bottom, intLegENW, intLegENH)
                                Me.m_DrawLegendVertical(rectLegend)
                            Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_LEFT
                                'RectLeg takes a bottom left segment
                                'rect takes the remainder
                                rectLegend = New Rectangle(rect.Left - intLegENW, rect.Bottom, intLegENW, intLegENH)
                                Me.m_DrawLegendVertical(rectLegend)
                            Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_CENTER
                                ' Horizontal legends span the full image width starting at x = 0,
                                ' not just the plot width.
                                rectLegend = New Rectangle(0, rect.Bottom, ImageWidthPoints, intLegENH)
                                Me.m_DrawLegendHorizontal(rectLegend)
                            Case STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_LEFT
                                'RECTLEG is to the left of the chart
                                rectLegend = New Rectangle(rect.Left - intLegENW, intLegTOP, intLegENW, intLegENH)
                                Me.m_DrawLegendVertical(rectLegend)
                            Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_LEFT
                                'RectLeg takes a top left segment
                                rectLegend = New Rectangle(rect.Left - intLegENW, rect.Top, intLegENW, intLegENH)
                                Me.m_DrawLegendVertical(rectLegend)
                            Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_RIGHT
                                'rectLeg takes a top right segment
                                rectLegend = New Rectangle(rect.Right, rect.Top, intLegENW, intLegENH)
                                Me.m_DrawLegendVertical(rectLegend)
                            Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER
                                ' Builds the legend rectangle across the full image width, at y = 40.
                                rectLegend = New Rectangle(0, 40, ImageWidthPoints, intLegENH)
                                Me.m_DrawLegendHorizontal(rectLegend)
                        End Select
                    End If ' m_blnLegend And m_lngNumX > 0

                    If Me.m_blnDataTable And m_lngNumX > 0 Then
                        'draw the actual table
                        If Me.m_lngStyle = STYLE2D3D.STYLE2D_GANTT Then
                            ' The data table is placed from the bottom of the image, not from the
                            ' plot rectangle, so it lands in the space taken off earlier.
                            m_DrawDataTableGantt(New Rectangle(rect.Left, ImageHeightPoints - intDataTableHeight - 10, rect.Width - 20, intDataTableHeight - 10))
                        Else
                            m_DrawDataTable(New Rectangle(rect.Left, ImageHeightPoints - intDataTableHeight - 10, rect.Width - 20, intDataTableHeight))
                        End If
                    End If

                End If  'm_blncompositemode

                'even if the chart is only a composite, may be the user
                'has clicked on each chart for their tooltip
            Else
                'set the value caption null when there is no data
                m_vcc = Nothing
            End If


            ' Tooltips are drawn only on the outer pass, so a composite shows a single tooltip on
            ' top of all its charts.
            If Not Me.m_blnCompositing Then
                m_RefreshGraphShowToolTip(rect)
            End If


            With _g
                '3. draw the final border
                If Not (Me.m_blnCompositing) Then
                    ' The 5 pt border is drawn last so nothing drawn earlier can cover it.
                    .DrawRectangle(New Pen(New SolidBrush(Me.m_BorderColor), 5), New Rectangle(0, 0, ImageWidthPoints, ImageHeightPoints))

                    If Not m_LicenseActivated Then
                        ' Rnd returns a value in [0,1), so the watermark's left edge falls in the
                        ' left three quarters of the plot area. Its top is at least 25 pt below
                        ' the plot top, and its position changes on every refresh.
                        Dim PostoX As Integer = CType(Int(Rnd() * rect.Width * 0.75) + (rect.Left), Integer)
                        Dim PostoY As Integer = CType(Int(Rnd() * (rect.Height)) + (rect.Top + 25), Integer)
                        ' The white box is 4 pt larger than the red one on each side (105+8 = 113,
                        ' 30+8 = 38), which gives a frame.
                        _g.FillRectangle(New SolidBrush(Color.White), New RectangleF(PostoX - 4, PostoY - 4, 113, 38))
                        _g.FillRectangle(New SolidBrush(Color.Red), New RectangleF(PostoX, PostoY, 105, 30))
                        _g.DrawString("Trial Edition", New Font("Verdana", 12, FontStyle.Bold, GraphicsUnit.Point), New SolidBrush(Color.White), PostoX + 4, PostoY + 4)
                        _g.DrawString("www.zalsazo.example", New Font("Verdana", 8, FontStyle.Regular, GraphicsUnit.Point), New SolidBrush(Color.Yellow), PostoX + 4, PostoY + 18)
                    End If
                    
                    'this event is handled by the user control
                    'developer, to perform drawing above or below the chart
                    RaiseEvent AfterPaint(_g)

                    'if not a composite, draw a little tag at the bottom right
                    If Not Me.m_blnCompositeMode Then
                        m_DrawFrontLayer()
                    End If

                    ' Invalidate makes the control repaint from the updated bitmap.
                    Me.Invalidate()
                End If

            End With

        Catch ex As ApplicationException
            'ignore it - user changed visible property inside a beginpaint event
        End Try

        ' The saved limits are put back so zooming never changes the stored scale, and m_DoCalc
        ' then recomputes from the full limits.
        If Me.m_ZoomEnabled Then
            m_XAxisScaleMaximumDateTime = xdateMax
            m_XAxisScaleMinimumDateTime = xdateMin
            m_XAxisScaleMaximumNumeric = xfloatMax
            m_XAxisScaleMinimumNumeric = xfloatMin
            m_YAxisScaleMaximum = yfloatMax
            m_YAxisScaleMinimum = yfloatMin
            m_ZAxisScaleMaximumNumeric = zfloatMax
            m_ZAxisScaleMinimumNumeric = zfloatMin
            m_DoCalc()
        End If
    End Sub

    Private Sub m_RefreshGraphShowToolTip(ByVal r As Rectangle)

        ' With no caption there is no hotspot under the pointer, so nothing is drawn.
        If m_caption Is Nothing Then
            Exit Sub
        End If

        'need to know how big our font is,
        'how wide and high the text is
        'and how wide the tooltip is
        Try
            ' Any exception from here to the end is swallowed, so a failed tooltip never stops the
            ' refresh.
            If m_HotSpotOutlineEnabled Then
                ' Under Option Strict Off a non-zero width counts as True. Shapes with an area get
                ' their outline path drawn; point hotspots get a ring instead.
                If m_caption.RECT.Width Then
                    _g.DrawPath(m_HotSpotOutlineStyle, m_caption.PATH)
                Else
                    If m_blnIsDotty() Then
                        ' The ring is 2 pt wider than the point and centred on the hotspot. For
                        ' example, a point size of 6 gives an 8 pt circle starting at X-4.
                        _g.FillEllipse(New SolidBrush(m_HotSpotOutlineStyle.Color), New Rectangle(m_caption.X_HotSpot - m_PointSize / 2 - 1, _
                            m_caption.Y_HotSpot - m_PointSize / 2 - 1, m_PointSize + 2, m_PointSize + 2))

                        _g.DrawEllipse(New Pen(Color.Black), New Rectangle(m_caption.X_HotSpot - m_PointSize / 2 - 1, _
                            m_caption.Y_HotSpot - m_PointSize / 2 - 1, m_PointSize + 2, m_PointSize + 2))
                    End If
                End If
            End If

            Dim TipFORM As String
            ' The default tooltip text is the caption's value formatted with
            ' m_HotSpotNumericFormat.
            TipFORM = m_caption(m_HotSpotNumericFormat) 'default


            Dim TempTip As String
            ' Custom tips are indexed by series and then by item. An index out of range raises an
            ' error, which is swallowed, and then no tooltip is drawn.
            TempTip = CType(m_HotSpotToolTips(m_caption.seriesIndex)(m_caption.itemIndex), String)

            ' A custom tip containing "$$" has the formatted value put in its place; for example,
            ' "Sales: $$" becomes "Sales: 1,200". A tip without "$$" replaces the value
            ' completely.
            If TempTip <> "" Then

                If TempTip.IndexOf("$$") >= 0 Then
                    TipFORM = TempTip.Replace("$$", TipFORM)
                Else
                    TipFORM = TempTip
                End If

            End If

            Dim tipFont As New Font(Me.m_ValuesFont, FontStyle.Italic Or FontStyle.Bold)
            Dim sz As SizeF
            sz = _g.MeasureString(TipFORM, tipFont)
            Dim intTEX As Integer
            intTEX = CType(sz.Width, Integer)

            Dim intTEY As Integer
            intTEY = CType(sz.Height, Integer)

            Dim pts() As PointF

            ' The crosshair reaches one tick length past the plot on both sides and 5 pt below it;
            ' pies have no crosshair.
            If m_HotSpotCross And Not (m_blnIsPie) Then
                'only for points and bars
                _g.DrawLine(m_HotSpotCrossLineStyle, _
                    r.Left - m_YAxisTickLength, m_caption.Y_HotSpot - 1, _
                    r.Right + m_YAxisTickLength, m_caption.Y_HotSpot - 1)
                _g.DrawLine(m_HotSpotCrossLineStyle, _
                    m_caption.X_HotSpot, r.Top, _
                    m_caption.X_HotSpot, r.Bottom + 5)
            End If

            ' The balloon flips to the left of the hotspot when drawing it on the right would pass
            ' r.Right and there is room to the left.
            Dim pths As New GraphicsPath()

            'draw it to the left
            If m_caption.X_HotSpot + intTEX + 25 > (r.Right) And m_caption.X_HotSpot - intTEX >= 0 Then

                'draw the tooltip/caption to the left

                ReDim pts(6)
                ' Points 0 to 3 form the text box and points 4 to 6 form the pointer, whose tip
                ' (point 5) touches the hotspot. The text starts 5 pt inside the far edge.
                pts(0) = New PointF(m_caption.X_HotSpot - 15, m_caption.Y_HotSpot - 11)
                pts(1) = New PointF(m_caption.X_HotSpot - intTEX - 25, m_caption.Y_HotSpot - 11)
                pts(2) = New PointF(m_caption.X_HotSpot - intTEX - 25, m_caption.Y_HotSpot + intTEY - 5)
                pts(3) = New PointF(m_caption.X_HotSpot - 15, m_caption.Y_HotSpot + intTEY - 5)
                pts(4) = New PointF(m_caption.X_HotSpot - 15, m_caption.Y_HotSpot + 4)
                pts(5) = New PointF(m_caption.X_HotSpot, m_caption.Y_HotSpot - 1)
                pts(6) = New PointF(m_caption.X_HotSpot - 15, m_caption.Y_HotSpot - 6)

                pths.AddPolygon(pts)
                ' The shadow is the same shape offset by (3,3) at alpha 64 (about 25%).
                ' ResetTransform clears the whole transform, not just this offset.
                _g.TranslateTransform(3, 3)
                _g.FillPath(New SolidBrush(Color.FromArgb(64, 0, 0, 0)), pths)
                _g.ResetTransform()

                _g.FillPolygon(New SolidBrush(Me.m_HotSpotBackColor), pts)

                _g.DrawPolygon(New Pen(Me.m_BorderColor), pts)

                _g.DrawString(TipFORM, tipFont, New SolidBrush(Me.m_HotSpotColor), _
                    m_caption.X_HotSpot - intTEX - 20, m_caption.Y_HotSpot - 8)

                ' Returns here so the right-hand balloon below is not drawn as well.
                Exit Sub


            End If


            'draw it to the right
            'draw the tooltip/caption
            ReDim pts(6)
            ' This mirrors the left balloon: the box runs from X+20 to X+intTEX+30 and the pointer
            ' tip is at X+5.
            pts(0) = New PointF(m_caption.X_HotSpot + 20, m_caption.Y_HotSpot - 11)
            pts(1) = New PointF(m_caption.X_HotSpot + intTEX + 30, m_caption.Y_HotSpot - 11)
            pts(2) = New PointF(m_caption.X_HotSpot + intTEX + 30, m_caption.Y_HotSpot + intTEY - 5)
            pts(3) = New PointF(m_caption.X_HotSpot + 20, m_caption.Y_HotSpot + intTEY - 5)
            pts(4) = New PointF(m_caption.X_HotSpot + 20, m_caption.Y_HotSpot + 4)
            pts(5) = New PointF(m_caption.X_HotSpot + 5, m_caption.Y_HotSpot - 1)
            pts(6) = New PointF(m_caption.X_HotSpot + 20, m_caption.Y_HotSpot - 6)

            pths.AddPolygon(pts)
            _g.TranslateTransform(3, 3)
            _g.FillPath(New SolidBrush(Color.FromArgb(64, 0, 0, 0)), pths)
            _g.ResetTransform()

            _g.FillPolygon(New SolidBrush(Me.m_HotSpotBackColor), pts)

            _g.DrawPolygon(New Pen(Me.m_BorderColor), pts)

            _g.DrawString(TipFORM, tipFont, New SolidBrush(Me.m_HotSpotColor), m_caption.X_HotSpot + 25, m_caption.Y_HotSpot - 8)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Adds up the series of every chart in m_Charts, a 1-based Collection, so composites count all
    ''' of their rows.
    ''' </summary>
    Private Function m_intNumSeries() As Integer
        Dim intTotal As Integer = 0
        For i As Integer = 1 To m_Charts.Count
            intTotal = intTotal + m_Charts(i).Series.Length
        Next
        Return intTotal
    End Function

    Public ReadOnly Property IsPie() As Boolean
        Get
            ' True for the 2D and 3D pie and doughnut styles only.
            Return m_lngStyle = STYLE2D3D.STYLE2D_DOUGHNUT Or m_lngStyle = STYLE2D3D.STYLE2D_PIE Or _
                m_lngStyle = STYLE2D3D.STYLE3D_DOUGHNUT Or m_lngStyle = STYLE2D3D.STYLE3D_PIE
        End Get
    End Property

End Class
