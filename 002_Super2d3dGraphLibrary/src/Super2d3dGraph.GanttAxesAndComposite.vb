' Lays out and draws the Gantt chart frame, and composes several charts onto one bitmap.
' m_RefreshGraphGantt shrinks the rectangle r step by step as it reserves room for the Y axis
' title, the Y axis labels, the X axis title and the X axis date labels. It then draws the wall
' background, the series rows and their labels, the X dividers and the interpolated date labels,
' and records the remaining plot area in m_rectChart. Last it draws the bars and the value
' captions. m_RefreshComposite gives every chart the same Y axis widths, force-refreshes this
' control and then draws each other chart onto this control's Image using this control's
' m_rectChart.
#Region "Imports"
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
#End Region


Partial Public Class Super2d3dGraph
	Inherits UserControl
	Implements ICloneable



	'****************************************************************************************************
	'MEMBERS AND LOCAL VARIABLES

#Region "Members and local variables, shared"

#End Region

#Region "Private graph drawing functions: Gantt Graph"

	'****************************************************************************************************
	'PRIVATE GRAPH DRAWING FUNCTIONS: GANTT GRAPH

	Private Sub m_RefreshGraphGantt(ByVal r As Rectangle)


		'Dibuja los elementos comunes del gráfico de gantt (ejes, etiquetas, ejes, cabeceras, etc...)

		Dim intNumDividersX As Integer
		Dim lngNumX As Single
		Dim intAnchoYAxis, i, intAltoXAxisItems As Integer
		Dim lngNumSeries As Integer = m_arrItemsLegend.Length
		' A new caption renderer is built on every refresh, so captions from earlier draws are
		' dropped; it is used at the end for Render and HighlightSelection.
		m_vcc = New ValueCaptionRenderer(_g, True, m_dblShowValuesMin, m_dblShowValuesMax)
		Dim intLargoYAxisTitle, intAltoXAxisTitle, intAnchoYAxisTitle As Integer
		Dim pen As Pen
		Dim sngX As Single
		Dim rectText As RectangleF
		Dim rectYAxisTitle As Rectangle
		Dim sngAnchoDivision, sngOffsetX As Single
		Dim sfXAxisTitle As StringFormat
		Dim lngAnchoLabel90, lngAnchoLabel45 As Long
		Dim sfYAxisTitle As StringFormat
		Dim colBand As Color
		Dim j As Integer
		Dim sngY As Single
		Dim sfYAxisItems As StringFormat
		Dim rectBand, rectCell As Rectangle
		Dim lngRangoTicks, lngMinTicks As Long
		Dim sfXAxisItems As StringFormat
		Dim szLabel As SizeF
		Dim dtmLabel As DateTime
		Dim intAltoLabel, intAnchoLabel, intAltoLabel45, intAnchoLabel45 As Integer
		Dim sngAnchoLabel As Single
		Dim penBorder As Pen
		Dim cmTransparency As ColorMatrix
		Dim iaTransparency As ImageAttributes
		Dim arrMatrix()() As Single
		Dim YAxisScale As STYLECAPTIONLOCATION
		Dim szText As SizeF

		' The title strip is the measured text height plus 10 px. For example, a 14 px title moves
		' r.Left right by 24 and cuts 24 from the width. On the left side rectYAxisTitle copies
		' all of r, but only its Left is used later.
		If m_YAxisTitle <> "" Then
			szText = _g.MeasureString(m_YAxisTitle, m_YAxisTitleFont)
			intAnchoYAxisTitle = CInt(szText.Height)
			If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT Then
				rectYAxisTitle = New Rectangle(r.Left, r.Top, r.Width, r.Height)
				r = New Rectangle(r.Left + intAnchoYAxisTitle + 10, r.Top, r.Width - intAnchoYAxisTitle - 10, r.Height)
			Else
				rectYAxisTitle = New Rectangle(r.Right - intAnchoYAxisTitle, r.Top, intAnchoYAxisTitle, r.Height)
				r = New Rectangle(r.Left, r.Top, r.Width - intAnchoYAxisTitle - 10, r.Height)
			End If
		End If

		' Both branches shrink r the same way, by the left and right widths; only
		' m_YAxisCurrentWidth, which sizes the label boxes below, differs between them.
		intAnchoYAxis = m_intDataTableItemsMaxWidth()
		m_YAxisLeftWidth = intAnchoYAxis
		If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT And lngNumSeries > 0 Then
			m_YAxisCurrentWidth = m_YAxisLeftWidth
			r = New Rectangle(r.Left + m_YAxisLeftWidth, r.Top, r.Width - m_YAxisLeftWidth - m_YAxisRightWidth, r.Height)
		Else
			m_YAxisCurrentWidth = m_YAxisRightWidth
			r = New Rectangle(r.Left + m_YAxisLeftWidth, r.Top, r.Width - m_YAxisLeftWidth - m_YAxisRightWidth, r.Height)
		End If

		' The title is drawn only outside composite mode, but its height plus 20 px is reserved
		' either way, so the plot area keeps the same height in both modes.
		If m_XAxisTitle <> "" Then
			sfXAxisTitle = New StringFormat
			sfXAxisTitle.Alignment = StringAlignment.Center
			sfXAxisTitle.LineAlignment = StringAlignment.Near
			szText = _g.MeasureString(m_XAxisTitle, m_XAxisTitleFont)
			intAltoXAxisTitle = CInt(szText.Height)
			If Not m_blnCompositeMode Then
				rectText = New RectangleF(r.Left, r.Bottom - intAltoXAxisTitle - 10, r.Width, intAltoXAxisTitle)
				_g.DrawString(m_XAxisTitle, m_XAxisTitleFont, New SolidBrush(m_XAxisColor), rectText, sfXAxisTitle)
			End If
			r = New Rectangle(r.Left, r.Top, r.Width, r.Height - intAltoXAxisTitle - 20)
		End If

		' The label band starts at the text height of the first legend item. Rotated labels use
		' the width of the formatted maximum date instead: the full width at 90 degrees, or
		' width/√2 at 45 degrees (for example 80 px becomes 57 px). The band is capped at
		' m_intXAxisHeight and then removed from r together with 20 px of spacing.
		intAltoXAxisItems = 0
		If m_blnXAxis And UBound(m_arrItemsLegend, 1) >= 0 Then
			szText = _g.MeasureString(m_arrItemsLegend(0), m_XAxisValuesFont)
			intAltoXAxisItems = CInt(szText.Height)
			If m_blnXAxisLabelsRotated90 Then
				szText = _g.MeasureString(m_XAxisMaxDateTime.ToString(m_XAxisNumericFormat), m_XAxisValuesFont)
				lngAnchoLabel90 = CLng(szText.Width)
				If lngAnchoLabel90 > intAltoXAxisItems Then intAltoXAxisItems = CInt(lngAnchoLabel90)
			ElseIf m_blnXAxisLabelsRotated Then
				szText = _g.MeasureString(m_XAxisMaxDateTime.ToString(m_XAxisNumericFormat), m_XAxisValuesFont)
				lngAnchoLabel45 = CLng(szText.Width / 1.4142135623731)
				If lngAnchoLabel45 > intAltoXAxisItems Then intAltoXAxisItems = CInt(lngAnchoLabel45)
			End If
			intAltoXAxisItems = Math.Min(m_intXAxisHeight, intAltoXAxisItems)
			r = New Rectangle(r.Left, r.Top, r.Width, r.Height - intAltoXAxisItems - 20)
		End If

		' The title box is centred vertically on r. The 180 degree rotation plus the
		' back-translation, combined with DirectionVertical, draws the text reading upwards.
		' ResetTransform clears the rotation so later drawing is not rotated.
		If m_YAxisTitle <> "" Then
			sfYAxisTitle = New StringFormat
			sfYAxisTitle.FormatFlags = StringFormatFlags.DirectionVertical
			szText = _g.MeasureString(m_YAxisTitle, m_YAxisTitleFont)
			intLargoYAxisTitle = CInt(szText.Width + 10)
			rectText = New RectangleF(rectYAxisTitle.Left, r.Top + r.Height / 2 - intLargoYAxisTitle / 2, intLargoYAxisTitle, intAnchoYAxisTitle)
			_g.TranslateTransform(rectText.Left, rectText.Top)
			_g.RotateTransform(180)
			_g.TranslateTransform(-rectText.Height, -rectText.Width)
			rectText = New RectangleF(0, 0, rectText.Height, rectText.Width)
			_g.DrawString(m_YAxisTitle, m_YAxisTitleFont, New SolidBrush(m_YAxisColor), rectText, sfYAxisTitle)
			_g.ResetTransform()
		End If

		' Each series gets one row, and all rows share the height of r. Background rows are
		' counted from the bottom, and sngAnchoDivision here splits the width into m_lngNumX
		' columns for the cell style.
		If lngNumSeries > 0 Then
			sfYAxisItems = New StringFormat
			pen = New Pen(m_YAxisColor)
			pen.DashStyle = DashStyle.Dot
			sngAnchoDivision = r.Width / m_lngNumX
			If m_WallsBackStyle <> STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT Then
				If m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_GRADIENT Then
					_g.FillRectangle(New LinearGradientBrush(r, m_WallsBackColorPrincipal, m_WallsBackColorSecondary, LinearGradientMode.Vertical), r)
				ElseIf m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_GRADIENT_INVERTED Then
					_g.FillRectangle(New LinearGradientBrush(r, m_WallsBackColorSecondary, m_WallsBackColorPrincipal, LinearGradientMode.Vertical), r)
				Else
					' Row i spans from r.Bottom-(i+1)*h/n up to r.Bottom-i*h/n. For example, with
					' n=4 and h=200, row 0 covers the bottom 50 px. The row colours alternate and
					' start with the principal colour at the bottom.
					For i = 0 To lngNumSeries - 1
						sngY = r.Bottom - i * r.Height / lngNumSeries
						If i < lngNumSeries Then
							If i Mod 2 = 0 Then
								colBand = m_WallsBackColorPrincipal
							Else
								colBand = m_WallsBackColorSecondary
							End If
							If m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS Then
								rectBand = Rectangle.FromLTRB(r.Left, CInt(r.Bottom - (i + 1) * r.Height / lngNumSeries), r.Right, CInt(sngY))
								Using brBand As New SolidBrush(colBand)
									_g.FillRectangle(brBand, rectBand)
								End Using
							Else
								' Cell style: after each cell is filled, the colour for the next
								' cell is chosen from the parity of j+i. Row 0 runs principal,
								' secondary, principal…, and row 1 runs secondary, principal…,
								' giving a checkerboard.
								For j = 0 To m_lngNumX - 1
									sngX = r.Left + j * sngAnchoDivision
									rectCell = Rectangle.FromLTRB(CInt(sngX), CInt(r.Bottom - (i + 1) * r.Height / lngNumSeries), CInt(r.Left + (j + 1) * sngAnchoDivision), CInt(sngY))
									Using brCell As New SolidBrush(colBand)
										_g.FillRectangle(brCell, rectCell)
									End Using
									If (j + i) Mod 2 = 0 Then
										colBand = m_WallsBackColorSecondary
									Else
										colBand = m_WallsBackColorPrincipal
									End If
								Next
							End If
						End If
					Next
				End If
			End If

			' Labels are aligned toward the axis: right-aligned when the axis is on the left.
			' NoWrap keeps each item on one line.
			If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT Then
				sfYAxisItems.Alignment = StringAlignment.Far
			Else
				sfYAxisItems.Alignment = StringAlignment.Near
			End If
			sfYAxisItems.FormatFlags = StringFormatFlags.NoWrap
			' The loop runs n+1 times so that both the top and bottom edges get a line. Those two
			' lines are always drawn; the inner dividers are drawn only when m_blnShowDividersY is
			' set.
			For i = 0 To lngNumSeries
				sngY = r.Top + i * r.Height / lngNumSeries
				If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT Then
					If m_blnShowDividersY Or i = 0 Or i = lngNumSeries Then
						_g.DrawLine(pen, r.Left - m_YAxisTickLength, sngY, r.Right, sngY)
					End If
					rectText = New RectangleF(r.Left - m_YAxisCurrentWidth - m_YAxisTickLength, sngY - 10, m_YAxisCurrentWidth, 20)
				Else
					If m_blnShowDividersY Or i = 0 Or i = lngNumSeries Then
						_g.DrawLine(pen, r.Left, sngY, r.Right + m_YAxisTickLength, sngY)
					End If
					rectText = New RectangleF(r.Right + 5, sngY - 10, m_YAxisCurrentWidth - 10, 20)
				End If
				' Only the n rows get labels. Each 20 px label box, centred on the divider, is
				' shifted down by half a row so it sits in the middle of row i counted from the
				' top.
				If i < lngNumSeries Then
					rectText.Offset(0, r.Height / (2 * lngNumSeries))
					' A rotated label is moved to its box's top plus 35 px, turned -45 degrees and
					' drawn at the origin; the transform is reset after each label.
					If m_blnYAxisLabelsRotated Then
						_g.TranslateTransform(rectText.Left, rectText.Top + 35)
						_g.RotateTransform(-45)
						rectText = New RectangleF(0, 0, rectText.Width, rectText.Height)
					End If
					_g.DrawString(m_arrItemsLegend(i), m_YAxisValuesFont, New SolidBrush(m_YAxisColor), rectText, sfYAxisItems)
					_g.ResetTransform()
				End If
			Next
		End If

		' When m_lngNumDividersX is zero, the axis falls back to 10 divisions. The divider spacing
		' is r.Width/divisions, so a 500 px width gives 50 px steps.
		pen = New Pen(m_XAxisColor)
		If m_lngNumDividersX <> 0 Then
			intNumDividersX = CInt(m_lngNumDividersX)
			lngNumX = m_lngNumX / m_lngNumDividersX
		Else
			intNumDividersX = 10
			lngNumX = 1
		End If
		sngAnchoDivision = r.Width / intNumDividersX
		' Only the inner positions 1 to n-1 get marks: a 4 px stub always, dotted full-height
		' lines when m_blnShowDividersX is set, and solid ticks of m_XAxisTickLength when that is
		' positive.
		For i = 1 To intNumDividersX - 1
			sngX = r.Left + i * sngAnchoDivision
			_g.DrawLine(pen, sngX, r.Bottom, sngX, r.Bottom + 4)
		Next
		If m_blnShowDividersX Then
			pen.DashStyle = DashStyle.Dot
			For i = 1 To intNumDividersX - 1
				sngX = r.Left + i * sngAnchoDivision
				_g.DrawLine(pen, sngX, r.Top, sngX, r.Bottom)
			Next
		End If
		If m_XAxisTickLength > 0 Then
			pen.DashStyle = DashStyle.Solid
			For i = 1 To intNumDividersX - 1
				sngX = r.Left + i * sngAnchoDivision
				_g.DrawLine(pen, sngX, r.Bottom + 1, sngX, r.Bottom + m_XAxisTickLength)
			Next
		End If

		' Each label i shows min + i*range/n, computed in ticks. For example, with 0:00 to 10:00
		' and 10 divisions, label 3 shows 3:00. Labels run from 0 to n inclusive, so both ends of
		' the axis get a date.
		If m_blnXAxis Then
			sfXAxisItems = New StringFormat
			sfXAxisItems.FormatFlags = StringFormatFlags.NoClip
			sfXAxisItems.Alignment = StringAlignment.Far
			lngMinTicks = m_XAxisMinDateTime.Ticks
			lngRangoTicks = m_XAxisMaxDateTime.Ticks - lngMinTicks
			i = 0
			' The text is rotated 270 degrees first and the translate is appended, so the offset
			' is applied in page space. The text then reads bottom to top with its far-aligned end
			' near the axis; the width is capped at m_intXAxisHeight.
			If m_blnXAxisLabelsRotated90 Then
				For i = 0 To intNumDividersX
					dtmLabel = New DateTime(CLng(lngMinTicks + i * lngRangoTicks / intNumDividersX))
					szLabel = _g.MeasureString(dtmLabel.ToString(XAxisNumericFormat), m_XAxisValuesFont)
					intAnchoLabel = CInt(szLabel.Width + 10)
					intAltoLabel = CInt(szLabel.Height)
					intAnchoLabel = Math.Min(m_intXAxisHeight, intAnchoLabel)
					rectText = New RectangleF(r.Left + i * sngAnchoDivision + sngOffsetX / 2, r.Bottom + 10, intAnchoLabel, intAltoLabel)
					_g.RotateTransform(270)
					_g.TranslateTransform(rectText.Left - intAltoLabel / 2, rectText.Top + intAnchoLabel, MatrixOrder.Append)
					rectText = New RectangleF(0, 0, rectText.Width, rectText.Height)
					_g.DrawString(dtmLabel.ToString(XAxisNumericFormat), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectText, sfXAxisItems)
					_g.ResetTransform()
				Next
			ElseIf m_blnXAxisLabelsRotated Then
				' The box is moved left and down by width/√2 so that, after the -45 degree turn,
				' the far-aligned end of the text lands under its division. The extra 100 px of
				' height keeps the text from being cut off.
				For i = 0 To intNumDividersX
					dtmLabel = New DateTime(CLng(lngMinTicks + i * lngRangoTicks / intNumDividersX))
					szLabel = _g.MeasureString(dtmLabel.ToString(XAxisNumericFormat), m_XAxisValuesFont)
					intAnchoLabel45 = CInt(szLabel.Width + 10)
					intAltoLabel45 = CInt(szLabel.Height + 100)
					rectText = New RectangleF(r.Left + i * sngAnchoDivision + sngOffsetX / 2 - intAnchoLabel45 / 1.4142, r.Bottom + 10 + intAnchoLabel45 / 1.4142, intAnchoLabel45, intAltoLabel45)
					_g.RotateTransform(-45)
					_g.TranslateTransform(rectText.Left, rectText.Top, MatrixOrder.Append)
					rectText = New RectangleF(0, 0, rectText.Width, rectText.Height)
					_g.DrawString(dtmLabel.ToString(XAxisNumericFormat), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectText, sfXAxisItems)
					_g.ResetTransform()
				Next
			Else
				' Without rotation only every second division is labelled, centred on its
				' position. For example, with 10 divisions the labels fall at 0, 2, … 10. Each box
				' is at least as wide as its measured text and 250 px tall.
				sfXAxisItems.Alignment = StringAlignment.Center
				i = 0
				For i = 0 To intNumDividersX Step 2
					dtmLabel = New DateTime(CLng(lngMinTicks + i * lngRangoTicks / intNumDividersX))
					sngAnchoLabel = Math.Max(sngOffsetX, _g.MeasureString(dtmLabel.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width)
					rectText = New RectangleF(r.Left + i * sngAnchoDivision + sngOffsetX / 2 - sngAnchoLabel / 2, r.Bottom + 10, sngAnchoLabel, 250)
					_g.DrawString(dtmLabel.ToString(m_XAxisNumericFormat), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectText, sfXAxisItems)
				Next
			End If
		End If

		' m_RefreshComposite reads this inner rectangle after forcing a refresh and hands it to
		' the other charts as ChartInnerRectangle.
		m_rectChart = r

		' Bars and the background image are drawn only when series data exists. The image is
		' stretched to fill r, then vertical border lines are drawn on both sides before the bars.
		If m_arrSeries IsNot Nothing Then
			If m_GridBackgroundImage IsNot Nothing Then
				' Alpha is scaled by 1 - value / 100. For example, 30 draws the image at 70%
				' opacity. A value of 0 or less draws the image unchanged.
				If m_GridBackgroundImageTransparency > 0 Then
					arrMatrix = New Single()() { _
						New Single() {1, 0, 0, 0, 0}, _
						New Single() {0, 1, 0, 0, 0}, _
						New Single() {0, 0, 1, 0, 0}, _
						New Single() {0, 0, 0, 1 - m_GridBackgroundImageTransparency / 100, 0}, _
						New Single() {0, 0, 0, 0, 1}}
					cmTransparency = New ColorMatrix(arrMatrix)
					iaTransparency = New ImageAttributes
					iaTransparency.SetColorMatrix(cmTransparency, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
					' The source rectangle is the whole image in pixels, so the image is scaled
					' into r with the alpha-adjusting attributes applied.
					_g.g.DrawImage(m_GridBackgroundImage, r, 0, 0, m_GridBackgroundImage.Width, m_GridBackgroundImage.Height, GraphicsUnit.Pixel, iaTransparency)
				Else
					_g.g.DrawImage(m_GridBackgroundImage, r)
				End If
			End If
			penBorder = New Pen(m_YAxisColor)
			_g.DrawLine(penBorder, r.Left, r.Top, r.Left, r.Bottom)
			_g.DrawLine(penBorder, r.Right, r.Top, r.Right, r.Bottom)

			'Dibuja la gráfica
			m_DrawGanttGraph(r)
		End If

		' For pie charts an inside caption location is switched to smart placement. Render's first
		' argument is False only for the line, point, spline, 3D line and 3D spline styles. The
		' selection highlight is drawn even when values are hidden.
		If m_blnShowValues Then
			YAxisScale = Me.m_ValuesLocationStyle
			If m_lngStyle = STYLE2D3D.STYLE2D_PIE And YAxisScale = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE Then YAxisScale = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
			Me.m_vcc.Render(Not (m_lngStyle = STYLE2D3D.STYLE2D_LINE) And Not (m_lngStyle = STYLE2D3D.STYLE2D_POINT) And Not (m_lngStyle = STYLE2D3D.STYLE2D_SPLINE) And Not (m_lngStyle = STYLE2D3D.STYLE3D_LINE) And Not (m_lngStyle = STYLE2D3D.STYLE3D_SPLINE), r, Me.m_ItemsSelected, Me)
		End If

		Me.m_vcc.HighlightSelection(Me)

	End Sub


#End Region

#Region "Private graph functions: GENERAL"

	'****************************************************************************************************
	'PRIVATE GRAPH FUNCTIONS: GENERAL

	<Description("Gestiona todo el dibujado de cada una de las gráficas y compone el bitmap final")> _
	Private Sub m_RefreshComposite()
		' m_Charts is read from index 1 up to Count. Validation and the second loop start at 2,
		' but the width pass includes entry 1.
		Dim intYAxisLeftWidth, intYAxisRightWidth, intYAxisCurrentWidth, intNumCharts As Integer
		Dim s As Super2d3dGraph

		'**  Comprueba la validez de los parámetros de todos los gráficos. Cada gráfico
		'**  validará sus propios parámetros que coincidan en nombre con lso del control que lo contiene.
		intNumCharts = m_Charts.Count
		For i As Integer = 2 To intNumCharts
			m_Charts(i).ValidateParameters()
		Next

		'**  Obtiene los anchos mínimos de los ejes 
		'** Con respecto al primer gráfico definido, en los dos ejes y (derecho e izquierdo) 
		'** Para que los gráficos sean compatibles y todos tengan , una vez calculado el ancho, los mismos valores se lo asignamos a 
		'** todos los otros gráficos . Sólo tenemos en cuenta el eje y
		For i As Integer = 1 To m_Charts.Count
			intYAxisCurrentWidth = m_Charts.Item(i).YAxisCurrentWidth(STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT)
			intYAxisLeftWidth = Math.Max(intYAxisCurrentWidth, intYAxisLeftWidth)
			intYAxisCurrentWidth = m_Charts.Item(i).YAxisCurrentWidth(STYLEYAXISLOCATION.STYLEYAXISLOCATION_RIGHT)
			intYAxisRightWidth = Math.Max(intYAxisCurrentWidth, intYAxisRightWidth)
		Next
		m_YAxisLeftWidth = intYAxisLeftWidth
		m_YAxisRightWidth = intYAxisRightWidth

		' The forced refresh runs even when auto refresh is off, and it sets m_rectChart from the
		' shared widths before the other charts use it.
		Me.m_RefreshGraph(True)
		'**  Calcula anchos mínimo iniciales para los dos posibles ejes y (derecho e izquierdo) en el primer gráfico,
		'** Los cuales usará el resto de gráficas (en el código que hay a continuación), al menos en su eje y, independientemente
		'** de que en gráficos posteriores, aunque definiendo el mismo eje estos gráficos tengan una extensión en este eje
		intNumCharts = m_Charts.Count
		For i As Integer = 2 To intNumCharts
			' Autorefresh is switched off before the other settings are applied. Each chart then
			' receives this chart's inner rectangle and zoom values, and RefreshChart draws it
			' directly onto this control's Image, so all the layers stack on one bitmap.
			s = m_Charts.Item(i)
			'**  14.1.4.8: Usa la instrucción RefreshChart en lugar de llamar a su gestor orientado a Grid
			'llamada a particularizar en las clases que se hereden de la clase principal
			m_Charts.Item(i).Autorefresh = False
			m_Charts.Item(i).CompositeMode = True
			m_Charts.Item(i).ChartInnerRectangle = Me.m_rectChart
			s.m_ZoomEnabled = m_ZoomEnabled
			s.m_ZoomFactor = m_ZoomFactor
			s.m_ZoomOffsetX = m_ZoomOffsetX
			s.m_ZoomOffsetY = m_ZoomOffsetY
			s.m_ZoomOffsetZ = m_ZoomOffsetZ
			m_Charts.Item(i).RefreshChart(Me.Image)
		Next

		' Repaints the control so the composed bitmap is shown.
		Invalidate()

	End Sub


	''' <summary>
	''' Draws onto the caller's bitmap through the Bitmap overload, which skips the auto-refresh
	''' check and the surface allocation in the parameterless path.
	''' </summary>
	Public Sub RefreshChart(ByVal canvas As Bitmap)

		m_RefreshGraph(canvas)

	End Sub

	''' <summary>
	''' Returns at once unless auto refresh is on or blnForce is set. Otherwise it allocates a new
	''' ARGB surface and draws into it.
	''' </summary>
	<Description("Refresco del gráfico; esta función llama a las demás")> _
	Private Sub m_RefreshGraph(Optional ByVal blnForce As Boolean = False)

		If Not (m_blnAutoRefresh Or blnForce) Then Exit Sub

		Try
			Dim lngWidth, lngHeight As Integer
			' Each side is at least the two margins plus 60 px. Pixel size is scaled by
			' m_lngResolution/72, so a 400 px wide control at 144 gives an 800 px bitmap, and
			' SetResolution stores the matching DPI.
			lngWidth = Math.Max(Me.Width, m_intMarginLeft + m_intMarginRight + 60)
			lngHeight = Math.Max(Me.Height, m_intMarginTop + m_intMarginBottom + 60)
			m_surface = New Bitmap(CInt(lngWidth * m_lngResolution / 72), CInt(lngHeight * m_lngResolution / 72), PixelFormat.Format32bppArgb)
			m_surface.SetResolution(m_lngResolution, m_lngResolution)
			' Only ApplicationException is caught and ignored here; any other exception propagates
			' to the caller.
			m_RefreshGraph(m_surface)
		Catch ex As ApplicationException
		End Try

	End Sub

#End Region

End Class
