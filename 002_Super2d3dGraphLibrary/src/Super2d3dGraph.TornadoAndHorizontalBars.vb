Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Partial Public Class Super2d3dGraph

    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    'Data sets

    'Scaling data adjustments
    '------------------------------

    '----------------------------------------------------------------------------------------------------
    '	Tornado: Draws a graph that uses the first 3 series in a values tornado from the center.
    '----------------------------------------------------------------------------------------------------
    Private Sub m_DrawTornadoGraph(ByVal r As Rectangle)

        Dim objItem As Object
        Dim sngItemValue As Single
        Dim sngThickness As Double
        Dim intSerieX As Long
        Dim intNumItems As Integer

        Dim lngX As Long
        Dim lngI As Long

        Dim lngXAxisX As Long
        Dim dblXAxisTick As Double
        Dim sngCurrentX As Double
        Dim penYAxisTicks As Pen
        Dim lngYAxisX As Long
        Dim dblYAxisValue As Double
        Dim rectElement As Rectangle
        Dim rectLabelValue As RectangleF
        Dim vcCaption As ValueCaption
        Dim colorStart As Color, colorEnd As Color
        Dim ColorStartDark As Color, colorEndDark As Color

        Dim dblBarLength As Double
        Dim rectLabelMeasure As SizeF
        Dim intZoneWidth As Integer
        Dim intZoneHeight As Integer

        Dim sngValue As Single
        Dim sfAxisX As New StringFormat

        ' With no categories nothing is drawn. This also keeps the row height below from becoming
        ' infinite.
        If m_lngNumX = 0 Then
            Exit Sub
        End If

        'Only draw the first 3 Series
        intSerieX = Math.Min(UBound(m_arrSeries), 2)

        ' Height of one category row. 300 px over 6 categories gives 50 px.
        dblXAxisTick = r.Height / m_lngNumX

        sngThickness = Me.m_sngCalcThickness(dblXAxisTick)

        ' The tornado origin is m_dblSeriesMiddleY shifted by half the range. With a middle of 0,
        ' a range of 100 and r spanning 40 to 440, it lands at 40 + 0.5 * 400 = 240, the centre. A
        ' zero range makes this CLng throw before anything is drawn.
        lngXAxisX = CLng(r.Left + (m_dblSeriesMiddleY + m_dblSeriesRangeY / 2) / m_dblSeriesRangeY * r.Width)

        'Set the value mark format (horizontal)
        If m_blnYAxisLabelsRotated Then
            sfAxisX.Alignment = StringAlignment.Far
        Else
            sfAxisX.Alignment = StringAlignment.Center
        End If

        penYAxisTicks = New Pen(m_YAxisColor)
        penYAxisTicks.DashStyle = DashStyle.Dot

        'draws the background stripes for values Y
        If m_lngNumDividersY > 0 Then
            For lngX = 0 To m_lngNumDividersY
                ' With N dividers the loop runs N + 1 times, so both edges get a line, a tick and
                ' a label. The stripe test below skips the last pass, whose band would start at
                ' r.Right.
                lngYAxisX = CLng(r.Left + (lngX * r.Width) / m_lngNumDividersY)
                'Only background stripes if set in the structure and if only is not the last number of divisions Y (avoid the last stripe of closing border).
                If Not (m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT) And (lngX < (m_lngNumDividersY)) Then
                    If lngX Mod 2 = 0 Then 'pair, follow the order
                        colorStart = m_WallsBackColorPrincipal
                    Else 'odd invert
                        colorStart = m_WallsBackColorSecondary
                    End If
                    If m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS Then
                        _g.FillRectangle(New SolidBrush(colorStart), Rectangle.FromLTRB(CInt(lngYAxisX), r.Top, CInt(r.Left + ((lngX + 1) * r.Width) / m_lngNumDividersY), r.Bottom))
                    Else
                        ' Checkered walls cut each divider column into one cell per row, shifted
                        ' up by an eighth of a row (6.25 px when rows are 50 px). The colour flips
                        ' after every cell. Even columns start on the principal colour and odd
                        ' ones on the secondary, so neighbouring cells always differ.
                        For lngI = 0 To m_lngNumX - 1
                            sngCurrentX = (r.Top + lngI * dblXAxisTick) - dblXAxisTick * 0.125
                            _g.FillRectangle(New SolidBrush(colorStart), Rectangle.FromLTRB(CInt(lngYAxisX), CInt(sngCurrentX), CInt(r.Left + ((lngX + 1) * r.Width) / m_lngNumDividersY), CInt(r.Top + (lngI + 1) * dblXAxisTick - dblXAxisTick * 0.125)))
                            If (lngI + lngX) Mod 2 = 0 Then
                                colorStart = m_WallsBackColorSecondary
                            Else
                                colorStart = m_WallsBackColorPrincipal
                            End If
                        Next lngI
                    End If
                End If
                'vertical divisions
                _g.DrawLine(m_GridLineStyle, lngYAxisX, r.Top, lngYAxisX, r.Bottom)
                'vertical ticks
                _g.DrawLine(penYAxisTicks, lngYAxisX, r.Bottom, lngYAxisX, r.Bottom + m_YAxisTickLength)
                'vertical text
                dblYAxisValue = Math.Abs((lngX * m_dblSeriesMaxY * 2) / m_lngNumDividersY - m_dblSeriesMaxY)
                ' The labels mirror around the centre. With m_dblSeriesMaxY 100 and 4 dividers,
                ' dblYAxisValue runs 100, 50, 0, 50, 100, so both sides read as magnitudes.
                sngValue = CSng(dblYAxisValue)
                If m_blnYAxisLabelsRotated Then
                    'Y numbers
                    rectLabelMeasure = _g.MeasureString(sngValue.ToString(m_YAxisNumericFormat), m_YAxisValuesFont)
                    ' 1.4142 approximates the square root of 2. After the -45 degree turn, the
                    ' label's far end lies Width / 1.4142 right of and above its origin. Starting
                    ' the origin that far left and down puts the end of the text under the tick,
                    ' 10 px below r.Bottom. A 56 px label starts about 40 px left of the tick.
                    rectLabelValue = New RectangleF(CSng(lngYAxisX - rectLabelMeasure.Width / 1.4142), CSng(r.Bottom + 10 + rectLabelMeasure.Width / 1.4142), rectLabelMeasure.Width, rectLabelMeasure.Height)
                    ' Translate first, then rotate, so the turn happens about the label's own
                    ' origin rather than the control's corner.
                    _g.TranslateTransform(rectLabelValue.Left, rectLabelValue.Top)
                    _g.RotateTransform(-45)
                    rectLabelValue = New RectangleF(0, 0, rectLabelValue.Width, rectLabelValue.Height)
                Else
                    rectLabelValue = New RectangleF(CSng(lngYAxisX - ((r.Width / m_lngNumDividersY) / 2)), r.Bottom + 10, CSng(r.Width / m_lngNumDividersY), 20)
                End If
                Using brushLabel As New SolidBrush(m_YAxisColor)
                    _g.DrawString(sngValue.ToString(m_YAxisNumericFormat), m_YAxisValuesFont, brushLabel, rectLabelValue, sfAxisX)
                End Using
                ' Reset after every label, rotated or not, so the next label and the bars start
                ' from an untransformed origin.
                _g.ResetTransform()
            Next lngX
        End If

        penYAxisTicks.Dispose()

        ' The Y-label pass may have left Far alignment, so the row labels start again from
        ' centred.
        sfAxisX.Alignment = StringAlignment.Center

        'the horizontal bars
        'draws the background stripes for the horizontal values
        If m_blnShowDividersX Then
            For lngX = 1 To m_lngNumX - 1 'don't paint the bands of the beginning and first (plinth) neither the ends and last (cornice)
                sngCurrentX = r.Top + lngX * dblXAxisTick
                'draw the grid in the background
                _g.DrawLine(m_GridLineStyle, r.Left, sngCurrentX, r.Right, sngCurrentX)
            Next lngX
        End If
        'write the values of the X axis (X Axis)
        If m_blnXAxis Then
            sfAxisX.FormatFlags = StringFormatFlags.NoClip
            If m_blnXAxisLabelsRotated90 Then
                'Rotate the text of the dimension 90°
                sfAxisX.Alignment = StringAlignment.Far
                ' The loop stops at whichever is shorter, the legend or the category count. Extra
                ' names are dropped, and rows without a name stay unlabelled.
                For lngX = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                    rectLabelMeasure = _g.MeasureString(m_arrItemsLegend(lngX), m_XAxisValuesFont)
                    intZoneWidth = CInt(rectLabelMeasure.Width + 10)
                    rectLabelMeasure = _g.MeasureString(m_arrItemsLegend(lngX), m_XAxisValuesFont)
                    intZoneHeight = CInt(rectLabelMeasure.Height)
                    ' No transform is applied in this branch. The Far-aligned box ends 10 px left
                    ' of r.Left and is centred vertically on the row.
                    rectLabelValue = New RectangleF(CSng(r.Left - intZoneWidth - 10), CSng(r.Top + lngX * dblXAxisTick + dblXAxisTick / 2 - intZoneHeight / 2), intZoneWidth, intZoneHeight)
                    _g.DrawString(m_arrItemsLegend(lngX), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectLabelValue, sfAxisX)
                Next lngX
            Else
                If m_blnXAxisLabelsRotated Then
                    'affirm the alignment of the text X axis to the right (far)
                    sfAxisX.Alignment = StringAlignment.Far
                    For lngX = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                        rectLabelMeasure = _g.MeasureString(m_arrItemsLegend(lngX), m_XAxisValuesFont)
                        intZoneWidth = CInt(rectLabelMeasure.Width + 10)
                        ' The cap keeps a long name from starting further out than
                        ' m_intXAxisHeight allows.
                        intZoneWidth = Math.Min(m_intXAxisHeight, intZoneWidth)
                        rectLabelMeasure = _g.MeasureString(m_arrItemsLegend(lngX), m_XAxisValuesFont)
                        intZoneHeight = CInt(rectLabelMeasure.Height)
                        ' The rotation is applied first and the translation appended, so the text
                        ' turns about its own origin and is then moved. The origin sits Width /
                        ' 1.4142 left of r.Left and above the row centre, so the Far-aligned end
                        ' of the +45 degree label meets the row centre at r.Left.
                        rectLabelValue = New RectangleF(CSng(r.Left - intZoneWidth / 1.4142), CSng(r.Top + lngX * dblXAxisTick + dblXAxisTick / 2 - intZoneWidth / 1.4142), intZoneWidth, intZoneHeight)
                        _g.RotateTransform(45)
                        _g.TranslateTransform(rectLabelValue.Left, rectLabelValue.Top, MatrixOrder.Append)
                        rectLabelValue = New RectangleF(0, 0, rectLabelValue.Width, rectLabelValue.Height)
                        _g.DrawString(m_arrItemsLegend(lngX), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectLabelValue, sfAxisX)
                        _g.ResetTransform()
                    Next lngX
                Else
                    sfAxisX.Alignment = StringAlignment.Center
                    For lngX = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                        ' The box is drawn after a 90 degree turn. Its width dblXAxisTick runs
                        ' down along the row, and its 250 px height extends leftwards from r.Left
                        ' - 10. It starts an eighth of a row above the row top, the same offset as
                        ' the checkered cells.
                        rectLabelValue = New RectangleF(CSng(r.Left - 10), CSng(r.Top + (lngX * dblXAxisTick) - dblXAxisTick * 0.125), CSng(dblXAxisTick), 250)
                        _g.RotateTransform(90)
                        _g.TranslateTransform(rectLabelValue.Left, rectLabelValue.Top, MatrixOrder.Append)
                        rectLabelValue = New RectangleF(0, 0, rectLabelValue.Width, rectLabelValue.Height)
                        _g.DrawString(m_arrItemsLegend(lngX), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectLabelValue, sfAxisX)
                        _g.ResetTransform()
                    Next lngX
                End If
            End If
        End If
        m_DrawHorizontalPlot(r)
        'the graph bars 
        sfAxisX.LineAlignment = StringAlignment.Center
        sfAxisX.FormatFlags = StringFormatFlags.NoWrap
        'Paint the shadows then the series 0 to 2
        If m_blnShadow Then ' Draw the shadows of the bars
            ' Shadows for every series are painted in their own pass before any bar, so no shadow
            ' lands on top of another series' bar.
            For lngX = 0 To intSerieX
                sngCurrentX = r.Top + dblXAxisTick * 0.5 - sngThickness / 2
                intNumItems = 0
                'se calcula el punto donde se originan las barras con respecto a
                'su serie
                For Each objItem In m_arrSeries(lngX)
                    Try
                        If Not (objItem Is Nothing) Then

                            'this line alone can slow down the dimension tornado chart up to 30 times
                            sngItemValue = CSng(Math.Abs(objItem))

                            'Only applicable to the value of the first series in a tornado chart display:
                            If lngX = 0 Then sngItemValue = -sngItemValue

                            'Calculates and asigns the color to be used by the gradient painters down below.
                            m_CalculateColorRampFromItem(lngX, intNumItems, colorEnd, colorEndDark, colorStart, ColorStartDark, True, 0.2F)

                            'Calculates the width to be drawn.
                            dblBarLength = sngItemValue / m_dblSeriesMaxY * (r.Width / 2)
                            ' The bar length is signed, with m_dblSeriesMaxY spanning
                            ' half the width. With a maximum of 100 and r.Width 400, a series 0
                            ' value of 50 becomes -100 px. Math.Abs drops the data's own sign, so
                            ' only the series index decides the side.
                            If dblBarLength < 0 Then
                                'Generates the rectangle for bars from rigth to left.
                                rectElement = New Rectangle(CInt(lngXAxisX + dblBarLength), CInt(sngCurrentX), -dblBarLength, sngThickness)
                                m_DrawRectShadow(rectElement, colorEnd, colorEndDark)
                            Else
                                'Generates the rectangle AND paints the bars from left to rigth.
                                If dblBarLength = 0 Then dblBarLength = 1
                                rectElement = New Rectangle(lngXAxisX, sngCurrentX, dblBarLength, sngThickness)
                                m_DrawRectShadow(rectElement, colorEndDark, colorEnd)
                            End If
                        End If

                    Catch ex As System.Exception
                    Finally
                        intNumItems = intNumItems + 1
                        sngCurrentX = sngCurrentX + dblXAxisTick
                    End Try
                Next

            Next lngX
        End If

        'se efectua el ciclo para imprimir las series de datos
        For lngX = 0 To intSerieX

            ' All tornado series share one row centre, so bars overlap rather than stack. Series 1
            ' and 2 both extend right, and the later one is painted over the earlier.
            sngCurrentX = r.Top + dblXAxisTick * 0.5 - sngThickness / 2
            intNumItems = 0
            'se calcula el punto donde se originan las barras con respecto a
            'su serie
            For Each objItem In m_arrSeries(lngX)
                ' Any exception for one item, such as a non-numeric value reaching Math.Abs or a
                ' size too large for CInt, is swallowed and the loop goes on to the next item.
                Try
                    If Not (objItem Is Nothing) Then

                        'this line alone can slow down the dimension tornado chart up to 30 times
                        sngItemValue = CSng(Math.Abs(objItem))

                        'Only applicable to the value of the first series in a tornado chart display:
                        If lngX = 0 Then sngItemValue = -sngItemValue

                        'calculate and asign the color to be used by the gradient painters down below
                        m_CalculateColorRampFromItem(lngX, intNumItems, colorEnd, colorEndDark, colorStart, ColorStartDark, True, 0.2F)

                        'Calculate the width to be drawn
                        dblBarLength = sngItemValue / m_dblSeriesMaxY * (r.Width / 2)

                        If dblBarLength < 0 Then
                            'Generate the rectangle for bars from rigth to left
                            rectElement = New Rectangle(CInt(lngXAxisX + dblBarLength), CInt(sngCurrentX), -dblBarLength, sngThickness)
                            ' The dark colour always sits at the outer tip: at the left end of
                            ' left-pointing bars and at the right end of right-pointing ones. The
                            ' shadow calls swap their colours the same way.
                            Using brushBar As New LinearGradientBrush(rectElement, colorEndDark, colorEnd, LinearGradientMode.Horizontal)
                                _g.FillRectangle(brushBar, rectElement)
                            End Using
                        Else
                            'Generate the rectangle AND paint the bars from left to rigth
                            If dblBarLength = 0 Then dblBarLength = 1
                            ' A zero value is widened to 1 px so the bar, its border and its hover
                            ' zone still exist.
                            rectElement = New Rectangle(lngXAxisX, sngCurrentX, dblBarLength, sngThickness)
                            Using brushBar As New LinearGradientBrush(rectElement, colorEnd, colorEndDark, LinearGradientMode.Horizontal)
                                _g.FillRectangle(brushBar, rectElement)
                            End Using
                        End If

                        _g.DrawRectangle(Me.m_arrSeriesBorderStyle(lngX), rectElement)
                        ' Either flag records the same caption, and the bar rectangle becomes its
                        ' hover zone.
                        If m_blnShowValues Or m_blnHotSpots Then
                            If dblBarLength < 0 Then
                                ' The caption text is the raw item, so series 0 shows its original
                                ' value, not the negated length. It sits 10 px left of a
                                ' left-pointing bar or 25 px right of a right-pointing one.
                                vcCaption = New ValueCaption(lngX, intNumItems, rectElement.Left - 10, CSng(rectElement.Top + rectElement.Height / 2), CType(objItem, String), rectElement.Left - dblBarLength, CSng(rectElement.Top + rectElement.Height / 2))
                            Else
                                vcCaption = New ValueCaption(lngX, intNumItems, rectElement.Right + 25, CSng(rectElement.Top + rectElement.Height / 2), CType(objItem, String), rectElement.Right, CSng(rectElement.Top + rectElement.Height / 2))
                            End If
                            'Add the area for "hot" caption
                            vcCaption.AddZoneRectangle(rectElement)
                            'Add the caption to our dialog box for drawing later
                            m_vcc.AddCaption(vcCaption)
                        End If

                    End If

                Catch ex As System.Exception
                Finally
                    ' An item that throws still advances here, so later items keep their own rows
                    ' and indices. A Nothing item also advances and leaves its row empty.
                    intNumItems = intNumItems + 1
                    sngCurrentX = sngCurrentX + dblXAxisTick
                End Try
            Next

        Next lngX

    End Sub

    '----------------------------------------------------------------------------------------------------
    '	HorizontalBars: Efecua un graph de barras horizontales
    '----------------------------------------------------------------------------------------------------
    Private Sub m_DrawHorizontalBarGraph(ByVal r As Rectangle)

        Dim objItem As Object
        Dim sngItemValue As Double
        Dim dblThickness As Double
        Dim intSerieX As Long
        Dim intNumItems As Integer

        Dim lngX As Long
        Dim lngI As Long

        Dim lngXAxisX As Long
        Dim dblXAxisTick As Double
        Dim sngCurrentX As Double
        Dim penYAxisTicks As Pen
        Dim lngYAxisX As Long
        Dim dblYAxisValue As Double
        Dim rectElement As Rectangle
        Dim rectLabelValue As RectangleF
        Dim vcCaption As ValueCaption
        Dim colorStart As Color, colorEnd As Color
        Dim ColorStartDark As Color, colorEndDark As Color

        Dim rectLabelMeasure As SizeF
        Dim intZoneWidth As Integer
        Dim intZoneHeight As Integer

        Dim sngValue As Single
        Dim sfAxisX As New StringFormat

        ' Same guard: with no categories the row height would be infinite.
        If m_lngNumX = 0 Then
            Exit Sub
        End If

        intSerieX = UBound(m_arrSeries)

        dblXAxisTick = r.Height / m_lngNumX

        ' Each series gets an equal share of three quarters of the row. With 60 px rows and 3
        ' series, each bar is 15 px thick.
        dblThickness = dblXAxisTick * (0.75 / (intSerieX + 1))
        'find the origin of the bars
        lngXAxisX = CLng(r.Left + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width)

        'Set the value mark format
        If m_blnYAxisLabelsRotated Then
            'Tick's values rotated, alineate to the rigth
            sfAxisX.Alignment = StringAlignment.Far
        Else
            'Tick's values in horizontal
            sfAxisX.Alignment = StringAlignment.Center
        End If

        penYAxisTicks = New Pen(m_YAxisColor)
        penYAxisTicks.DashStyle = DashStyle.Dot

        'draws the background stripes for values X
        If m_lngNumDividersY > 0 Then
            For lngX = 0 To m_lngNumDividersY
                lngYAxisX = CLng(r.Left + (lngX * r.Width) / m_lngNumDividersY)
                'they only background stripes if set in the structure and if only is not the last number of divisions Y (avoid the last stripe of closing border).
                If Not (m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT) Then
                    ' The last divider gets no stripe, because its band would start at r.Right.
                    If (lngX < (m_lngNumDividersY)) Then
                        If lngX Mod 2 = 0 Then 'if it is pair, follow the order
                            colorStart = m_WallsBackColorPrincipal
                        Else 'if it is odd, invert the order
                            colorStart = m_WallsBackColorSecondary
                        End If

                        If m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS Then
                            _g.FillRectangle(New SolidBrush(colorStart), Rectangle.FromLTRB(CInt(lngYAxisX), r.Top, CInt(r.Left + ((lngX + 1) * r.Width) / m_lngNumDividersY), r.Bottom))
                        Else
                            For lngI = 0 To m_lngNumX - 1
                                sngCurrentX = (r.Top + lngI * dblXAxisTick) - dblXAxisTick * 0.125
                                _g.FillRectangle(New SolidBrush(colorStart), Rectangle.FromLTRB(CInt(lngYAxisX), CInt(sngCurrentX), CInt(r.Left + ((lngX + 1) * r.Width) / m_lngNumDividersY), CInt(r.Top + (lngI + 1) * dblXAxisTick - dblXAxisTick * 0.125)))
                                If (lngI + lngX) Mod 2 = 0 Then
                                    colorStart = m_WallsBackColorSecondary
                                Else
                                    colorStart = m_WallsBackColorPrincipal
                                End If
                            Next lngI
                        End If
                    End If
                End If
                'vertical divisions                
                _g.DrawLine(m_GridLineStyle, lngYAxisX, r.Top, lngYAxisX, r.Bottom)
                'vertical ticks
                _g.DrawLine(penYAxisTicks, lngYAxisX, r.Bottom, lngYAxisX, r.Bottom + m_YAxisTickLength)
                'vertical texts
                dblYAxisValue = lngX * m_dblSeriesRangeY / m_lngNumDividersY + m_dblSeriesMinY
                ' Labels step evenly from m_dblSeriesMinY across the range. Min 0, Range 100 and 4
                ' dividers give 0, 25, 50, 75, 100.
                sngValue = CSng(dblYAxisValue)
                If m_blnYAxisLabelsRotated Then
                    'Y numbers
                    rectLabelMeasure = _g.MeasureString(sngValue.ToString(m_YAxisNumericFormat), m_YAxisValuesFont)
                    rectLabelValue = New RectangleF(CSng(lngYAxisX - (rectLabelMeasure.Width / 1.4142)), CSng(r.Bottom + 10 + (rectLabelMeasure.Width / 1.4142)), rectLabelMeasure.Width, rectLabelMeasure.Height)
                    _g.TranslateTransform(rectLabelValue.Left, rectLabelValue.Top)
                    _g.RotateTransform(-45)
                    rectLabelValue = New RectangleF(0, 0, rectLabelValue.Width, rectLabelValue.Height)
                Else
                    'Horizontal numbers
                    rectLabelValue = New RectangleF(CSng(lngYAxisX - ((r.Width / m_lngNumDividersY) / 2)), r.Bottom + 10, CSng(r.Width / m_lngNumDividersY), 20)
                End If
                _g.DrawString(sngValue.ToString(m_YAxisNumericFormat), m_YAxisValuesFont, New SolidBrush(m_YAxisColor), rectLabelValue, sfAxisX)
                ' Reset after every label, rotated or not, so nothing drawn later inherits a
                ' rotation.
                _g.ResetTransform()
            Next lngX
        End If

        'affirm the alignment of the text X axis centered
        sfAxisX.Alignment = StringAlignment.Center

        'the horizontal bars
        'draws the color stripes in the background for the horizontal values
        If m_blnShowDividersX Then
            For lngX = 1 To m_lngNumX - 1 'don't paint the bands of the beginning and first (plinth) neither the ends and last (cornice)
                sngCurrentX = r.Top + lngX * dblXAxisTick
                'draw the grid in the background
                _g.DrawLine(m_GridLineStyle, r.Left, sngCurrentX, r.Right, sngCurrentX)
            Next lngX
        End If
        'write the values of the X axis (X Axis)
        If m_blnXAxis Then
            sfAxisX.FormatFlags = StringFormatFlags.NoClip
            If m_blnXAxisLabelsRotated90 Then
                'Rotate the text of the dimension 90°
                sfAxisX.Alignment = StringAlignment.Far
                For lngX = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                    rectLabelMeasure = _g.MeasureString(m_arrItemsLegend(lngX), m_XAxisValuesFont)
                    intZoneWidth = CInt(rectLabelMeasure.Width + 10)
                    rectLabelMeasure = _g.MeasureString(m_arrItemsLegend(lngX), m_XAxisValuesFont)
                    intZoneHeight = CInt(rectLabelMeasure.Height)
                    rectLabelValue = New RectangleF(CSng(r.Left - intZoneWidth - 10), CSng((r.Top + lngX * dblXAxisTick + dblXAxisTick / 2) - (intZoneHeight / 2)), intZoneWidth, intZoneHeight)
                    _g.DrawString(m_arrItemsLegend(lngX), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectLabelValue, sfAxisX)
                Next lngX
            Else
                If m_blnXAxisLabelsRotated Then
                    'affirm the alignment of the text X axis to the right (far)
                    sfAxisX.Alignment = StringAlignment.Far
                    For lngX = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                        rectLabelMeasure = _g.MeasureString(m_arrItemsLegend(lngX), m_XAxisValuesFont)
                        intZoneWidth = CInt(rectLabelMeasure.Width + 10)
                        intZoneWidth = Math.Min(m_intXAxisHeight, intZoneWidth)
                        rectLabelMeasure = _g.MeasureString(m_arrItemsLegend(lngX), m_XAxisValuesFont)
                        intZoneHeight = CInt(rectLabelMeasure.Height)
                        ' Same 45 degree placement: the Far-aligned end of the label meets the row
                        ' centre at r.Left, and its width is capped by m_intXAxisHeight.
                        rectLabelValue = New RectangleF(CSng(r.Left - intZoneWidth / 1.4142), CSng(((r.Top + lngX * dblXAxisTick) + dblXAxisTick / 2) - intZoneWidth / 1.4142), intZoneWidth, intZoneHeight)
                        _g.RotateTransform(45)
                        _g.TranslateTransform(rectLabelValue.Left, rectLabelValue.Top, MatrixOrder.Append)
                        rectLabelValue = New RectangleF(0, 0, rectLabelValue.Width, rectLabelValue.Height)
                        _g.DrawString(m_arrItemsLegend(lngX), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectLabelValue, sfAxisX)
                        _g.ResetTransform()
                    Next lngX
                Else
                    sfAxisX.Alignment = StringAlignment.Center
                    'Horizontal Labels
                    For lngX = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                        rectLabelValue = New RectangleF(CSng(r.Left - 10), CSng(r.Top + (lngX * dblXAxisTick) - dblXAxisTick * 0.125), CSng(dblXAxisTick), 250)
                        _g.RotateTransform(90)
                        _g.TranslateTransform(rectLabelValue.Left, rectLabelValue.Top, MatrixOrder.Append)
                        rectLabelValue = New RectangleF(0, 0, rectLabelValue.Width, rectLabelValue.Height)
                        _g.DrawString(m_arrItemsLegend(lngX), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectLabelValue, sfAxisX)
                        _g.ResetTransform()
                    Next lngX
                End If
            End If
        End If
        m_DrawHorizontalPlot(r)
        'the graph bars
        sfAxisX.LineAlignment = StringAlignment.Center
        sfAxisX.FormatFlags = StringFormatFlags.NoWrap
        'start painting the shadows, then the chart on the top
        If m_blnShadow Then ' Draw the shadows of the bars
            For lngX = 0 To intSerieX
                ' Shadows use exactly the positions the bars use below.
                sngCurrentX = r.Top + dblXAxisTick * 0.125 + dblThickness * lngX
                intNumItems = 0
                'se calcula el punto donde se originan las barras con respecto a
                'su serie
                For Each objItem In m_arrSeries(lngX)
                    Try
                        If Not (objItem Is Nothing) Then
                            m_CalculateColorRampFromItem(lngX, intNumItems, colorEnd, colorEndDark, colorStart, ColorStartDark, True, 0.2F)

                            'partial charts
                            sngItemValue = (((objItem - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Width - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width))

                            'calulate the size to be drawn
                            If sngItemValue < 0 Then
                                'Generate the rectangle for bars from rigth to left.
                                rectElement = New Rectangle(CInt(lngXAxisX + sngItemValue), CInt(sngCurrentX), -sngItemValue, dblThickness)
                                m_DrawRectShadow(rectElement, colorEnd, colorEndDark)
                            Else
                                'Generate the rectangle AND paint the bars from left to rigth.
                                If sngItemValue = 0 Then
                                    sngItemValue = 1
                                End If
                                rectElement = New Rectangle(lngXAxisX, CInt(sngCurrentX), sngItemValue, dblThickness)
                                m_DrawRectShadow(rectElement, colorEndDark, colorEnd)
                            End If

                        End If

                    Catch ex As System.Exception
                    Finally
                        intNumItems = intNumItems + 1
                        sngCurrentX = sngCurrentX + dblXAxisTick
                    End Try
                Next objItem

            Next lngX
        End If
        For lngX = 0 To intSerieX
            ' Bars start an eighth of a row below the row top, and each series sits one thickness
            ' lower, so the group fills the middle 75% of the row. With 60 px rows and 15 px bars,
            ' series 1 starts 7.5 + 15 = 22.5 px into its row.
            sngCurrentX = r.Top + dblXAxisTick * 0.125 + dblThickness * lngX
            intNumItems = 0
            'se calcula el punto donde se originan las barras con respecto a
            'su serie
            For Each objItem In m_arrSeries(lngX)
                Try
                    If Not (objItem Is Nothing) Then
                        ' The length computed next is measured from the origin r.Left +
                        ' m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width, so the bar's far end
                        ' lands where the value falls on the scale from m_dblSeriesMinY to Min +
                        ' Range. With Min -50, Range 150, Middle 50 and width 300, the origin is
                        ' 100 px in. A value of 25 gives 150 - 100 = 50 px to the right, and -20
                        ' gives 60 - 100 = -40 px, drawn leftwards.
                        m_CalculateColorRampFromItem(lngX, intNumItems, colorEnd, colorEndDark, colorStart, ColorStartDark, True, 0.2F)

                        'partial charts
                        sngItemValue = (((objItem - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Width - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width))


                        'calulate the size to be drawn
                        If sngItemValue < 0 Then
                            'Generate the rectangle for bars from rigth to left.
                            rectElement = New Rectangle(CInt(lngXAxisX + sngItemValue), CInt(sngCurrentX), -sngItemValue, dblThickness)
                            Using brushBar As New LinearGradientBrush(rectElement, colorEndDark, colorEnd, LinearGradientMode.Horizontal)
                                _g.FillRectangle(brushBar, rectElement)
                            End Using
                        Else
                            'Generate the rectangle AND paint the bars from left to rigth.
                            If sngItemValue = 0 Then
                                sngItemValue = 1
                            End If
                            ' A zero value was widened to 1 px above, so the bar, its border and
                            ' its hover zone still exist.
                            rectElement = New Rectangle(lngXAxisX, CInt(sngCurrentX), sngItemValue, dblThickness)
                            Using brushBar As New LinearGradientBrush(rectElement, colorEnd, colorEndDark, LinearGradientMode.Horizontal)
                                _g.FillRectangle(brushBar, rectElement)
                            End Using
                        End If

                        _g.DrawRectangle(Me.m_arrSeriesBorderStyle(lngX), rectElement)
                        If m_blnShowValues Or m_blnHotSpots Then
                            If sngItemValue < 0 Then
                                vcCaption = New ValueCaption(lngX, intNumItems, rectElement.Left - 10, CSng(rectElement.Top + rectElement.Height / 2), CType(objItem, String), rectElement.Left - sngItemValue, CSng(rectElement.Top + rectElement.Height / 2))
                            Else
                                vcCaption = New ValueCaption(lngX, intNumItems, rectElement.Right + 25, CSng(rectElement.Top + rectElement.Height / 2), CType(objItem, String), rectElement.Right, CSng(rectElement.Top + rectElement.Height / 2))
                            End If
                            'Add the area for "hot" caption
                            vcCaption.AddZoneRectangle(rectElement)
                            'Add the caption to our dialog box for drawing later
                            m_vcc.AddCaption(vcCaption)
                        End If
                    End If

                Catch ex As System.Exception
                Finally
                    intNumItems = intNumItems + 1
                    sngCurrentX = sngCurrentX + dblXAxisTick
                End Try
            Next
        Next lngX

    End Sub

End Class
