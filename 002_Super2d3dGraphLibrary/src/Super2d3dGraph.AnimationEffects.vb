' Animates the chart by rewriting the live series data frame by frame and redrawing after each
' frame. m_AnimateOne first snapshots every point of m_arrSeries into new lists, and for
' plain-value styles m_arrSeriesAcum as well. Tuple points are copied into fresh arrays, so later
' writes cannot reach the snapshot. Each frame sets every point to a baseline plus a fraction of
' the distance to its snapshot value, either for all points together (rise) or point by point
' along the X axis (wave), then refreshes the graph and pumps window messages. Afterwards the
' snapshot lists become the series again and m_blnAnimating is cleared. Indexing into Object-typed
' list entries relies on late binding under Option Strict Off.
#Region "Imports"

Option Explicit On 
Option Strict Off

Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text


Imports System.Collections
Imports System.Math


Imports System

Imports System.Drawing.Printing

#End Region

Partial Public Class Super2d3dGraph
	Inherits UserControl
	Implements ICloneable

#Region "Animation Effects"
	''' <summary>
	''' intStart, intEnd and intStep are percentages on the TOTAL_STEPPED scale of 100, so 0 to 100
	''' step 5 draws 21 frames from baseline to full value. Pass blnRedrawRestored as False to skip
	''' the final redraw of the restored data.
	''' </summary>
	Private Sub m_AnimateOne(ByVal intStart As Single, _
		ByVal intEnd As Single, ByVal style As STYLEANIMATION, _
		ByVal intStep As Single, Optional ByVal blnRedrawRestored As Boolean = True)
		Dim i As Single
		Dim j As Integer
		Dim k As Integer
		Dim sweepPosition As Single
		Dim pointPercent As Integer
		Dim sweptPoint As Integer
		Dim totalKnotValues() As ArrayList
		Dim totalKnotValuesAcum() As ArrayList
		Dim ex As Exception

		' Divisor that turns a frame value i into a fraction; at i = 100 each point equals its
		' snapshot value.
		Const TOTAL_STEPPED As Integer = 100

		m_caption = Nothing

		' The flag stays True through every frame and is cleared only after the snapshot has been
		' restored.
		m_blnAnimating = True

		' Both snapshot arrays are filled using the same index j, so m_arrSeriesAcum must hold at
		' least as many series as m_arrSeries.
		ReDim totalKnotValues(UBound(m_arrSeries))
		ReDim totalKnotValuesAcum(UBound(m_arrSeriesAcum))

		For j = 0 To UBound(m_arrSeries)
			totalKnotValues(j) = New ArrayList
			totalKnotValuesAcum(j) = New ArrayList
			For k = 0 To m_arrSeries(j).Count - 1
				' The snapshot shape follows the chart style: two components for XY and high-low,
				' three for bubble, high-low-close and spline deviation, four for candlestick, a
				' three-item Object array whose first two items are dates for Gantt, and the value
				' as is for gauge.
				Select Case m_lngStyle
					Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_HIGHLOW
						totalKnotValues(j).Add(New Double() { _
							m_arrSeries(j)(k)(0), _
							m_arrSeries(j)(k)(1)})
					Case STYLE2D3D.STYLE2D_CANDLESTICK
						totalKnotValues(j).Add(New Double() { _
							m_arrSeries(j)(k)(0), _
							m_arrSeries(j)(k)(1), _
							m_arrSeries(j)(k)(2), _
							m_arrSeries(j)(k)(3)})
					Case STYLE2D3D.STYLE2D_GANTT
						totalKnotValues(j).Add(New Object() { _
							m_arrSeries(j)(k)(0), _
							m_arrSeries(j)(k)(1), _
							m_arrSeries(j)(k)(2)})
					Case STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
						totalKnotValues(j).Add(New Double() { _
							m_arrSeries(j)(k)(0), _
							m_arrSeries(j)(k)(1), _
							m_arrSeries(j)(k)(2)})
					Case STYLE2D3D.STYLE2D_GAUGE
						totalKnotValues(j).Add(m_arrSeries(j)(k))
					Case Else
						' Styles numbered at or above STYLE2D_RIBBON hold X, Y, Z triples. Lower
						' styles hold single values, and only in that case is the accumulated
						' series captured too.
						If m_lngStyle >= STYLE2D3D.STYLE2D_RIBBON Then
							totalKnotValues(j).Add(New Double() { _
								m_arrSeries(j)(k)(0), _
								m_arrSeries(j)(k)(1), _
								m_arrSeries(j)(k)(2)})
						Else
							totalKnotValues(j).Add(m_arrSeries(j)(k))
							totalKnotValuesAcum(j).Add(m_arrSeriesAcum(j)(k))
						End If
				End Select
			Next
		Next

		' Any exception from a frame ends the animation without a report, and the restore below
		' still runs.
		Try
			Select Case style
				Case STYLEANIMATION.STYLEANIMATION_RISE
					' Rise moves every point together. A value becomes baseline + i * (target -
					' baseline) / 100, so with baseline 10, target 50 and i = 25 it is 20.
					For i = intStart To intEnd Step intStep
						For j = 0 To m_arrSeries.Length - 1
							For k = 0 To m_arrSeries(j).Count - 1
								Select Case m_lngStyle
									Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE
										' A fresh array for each frame keeps the writes below away
										' from the snapshot arrays in totalKnotValues.
										m_arrSeries(j)(k) = New Double() { _
											totalKnotValues(j)(k)(0), _
											totalKnotValues(j)(k)(1) _
										}
										' XY points start at the series middle point and spread
										' outward to their own positions.
										m_arrSeries(j)(k)(0) = m_dblSeriesMiddleX + (i * (totalKnotValues(j)(k)(0) - m_dblSeriesMiddleX)) / TOTAL_STEPPED
										m_arrSeries(j)(k)(1) = m_dblSeriesMiddleY + (i * (totalKnotValues(j)(k)(1) - m_dblSeriesMiddleY)) / TOTAL_STEPPED
									Case STYLE2D3D.STYLE2D_HIGHLOW
										m_arrSeries(j)(k) = New Double() { _
											totalKnotValues(j)(k)(0), _
											totalKnotValues(j)(k)(1) _
										}
										' Both values of a high-low point rise from the series
										' minimum Y.
										m_arrSeries(j)(k)(0) = m_dblSeriesMinY + (i * (totalKnotValues(j)(k)(0) - m_dblSeriesMinY)) / TOTAL_STEPPED
										m_arrSeries(j)(k)(1) = m_dblSeriesMinY + (i * (totalKnotValues(j)(k)(1) - m_dblSeriesMinY)) / TOTAL_STEPPED
									Case STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
										m_arrSeries(j)(k) = New Double() { _
											totalKnotValues(j)(k)(0), _
											totalKnotValues(j)(k)(1), _
											totalKnotValues(j)(k)(2) _
										}
										' Only the third component moves, and it starts at the
										' first component's value. With component 0 at 3 and
										' component 2 at 8, at i = 50 it is 3 + 50 * 5 / 100 =
										' 5.5.
										m_arrSeries(j)(k)(2) = totalKnotValues(j)(k)(0) + (i * (totalKnotValues(j)(k)(2) - totalKnotValues(j)(k)(0))) / TOTAL_STEPPED
									Case STYLE2D3D.STYLE2D_CANDLESTICK
										m_arrSeries(j)(k) = New Double() { _
											totalKnotValues(j)(k)(0), _
											totalKnotValues(j)(k)(1), _
											totalKnotValues(j)(k)(2), _
											totalKnotValues(j)(k)(3) _
										}
										' Only the fourth value moves, growing from the third.
										m_arrSeries(j)(k)(3) = totalKnotValues(j)(k)(2) + (i * (totalKnotValues(j)(k)(3) - totalKnotValues(j)(k)(2))) / TOTAL_STEPPED
									Case STYLE2D3D.STYLE2D_GANTT
										m_arrSeries(j)(k) = New Object() { _
											totalKnotValues(j)(k)(0), _
											totalKnotValues(j)(k)(1), _
											totalKnotValues(j)(k)(2) _
										}
										' Start and end dates grow from m_XAxisMinDateTime by
										' interpolating Ticks. At i = 50, a date ten days after
										' the axis minimum is drawn five days after it. The third
										' item scales up from zero.
										m_arrSeries(j)(k)(0) = New DateTime(CLng(m_XAxisMinDateTime.Ticks + (CDate(totalKnotValues(j)(k)(0)).Ticks - m_XAxisMinDateTime.Ticks) * (CDbl(i) / TOTAL_STEPPED)))
										m_arrSeries(j)(k)(1) = New DateTime(CLng(m_XAxisMinDateTime.Ticks + (CDate(totalKnotValues(j)(k)(1)).Ticks - m_XAxisMinDateTime.Ticks) * (CDbl(i) / TOTAL_STEPPED)))
										m_arrSeries(j)(k)(2) = (i * totalKnotValues(j)(k)(2)) / TOTAL_STEPPED
									Case STYLE2D3D.STYLE2D_GAUGE
										' Each gauge rises from its own scale minimum,
										' GaugesScaleMinimum(j).
										m_arrSeries(j)(k) = GaugesScaleMinimum(j) + (i * (totalKnotValues(j)(k) - GaugesScaleMinimum(j))) / TOTAL_STEPPED
									Case Else
										' Ribbon and later styles move X, Y and Z, each from the
										' series minimum on its own axis.
										If (m_lngStyle >= STYLE2D3D.STYLE2D_RIBBON) Then
											m_arrSeries(j)(k) = New Double() { _
												totalKnotValues(j)(k)(0), _
												totalKnotValues(j)(k)(1), _
												totalKnotValues(j)(k)(2) _
											}
											m_arrSeries(j)(k)(0) = m_dblSeriesMinX + (i * (totalKnotValues(j)(k)(0) - m_dblSeriesMinX)) / TOTAL_STEPPED
											m_arrSeries(j)(k)(1) = m_dblSeriesMinY + (i * (totalKnotValues(j)(k)(1) - m_dblSeriesMinY)) / TOTAL_STEPPED
											m_arrSeries(j)(k)(2) = m_dblSeriesMinZ + (i * (totalKnotValues(j)(k)(2) - m_dblSeriesMinZ)) / TOTAL_STEPPED
										Else
											' Missing points (Nothing) stay missing in every
											' frame.
											If Not totalKnotValues(j)(k) Is Nothing Then
												' Values grow from the series minimum when it is
												' non-negative. Otherwise they grow from zero, so
												' negative values move from zero down to their
												' targets.
												If m_dblSeriesMinY >= 0 Then
													m_arrSeries(j)(k) = m_dblSeriesMinY + (i * (totalKnotValues(j)(k) - m_dblSeriesMinY)) / TOTAL_STEPPED
													m_arrSeriesAcum(j)(k) = m_dblSeriesMinYAcum + (i * (totalKnotValuesAcum(j)(k) - m_dblSeriesMinYAcum)) / TOTAL_STEPPED
												Else
													m_arrSeries(j)(k) = (i * (totalKnotValues(j)(k))) / TOTAL_STEPPED
													m_arrSeriesAcum(j)(k) = (i * (totalKnotValuesAcum(j)(k))) / TOTAL_STEPPED
												End If
											Else
												m_arrSeries(j)(k) = Nothing
												m_arrSeriesAcum(j)(k) = Nothing
											End If
										End If

								End Select

							Next
						Next
						' For these seven bar-like styles, m_DoCalcAdditional runs again on each
						' frame's values before drawing.
						If (m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or _
							m_lngStyle = Super2d3dGraphLibrary.STYLE2D3D.STYLE2D_PYRAMID Or _
							m_lngStyle = Super2d3dGraphLibrary.STYLE2D3D.STYLE2D_CYLINDER Or _
							m_lngStyle = Super2d3dGraphLibrary.STYLE2D3D.STYLE2D_ROUNDED_BAR Or _
							m_lngStyle = Super2d3dGraphLibrary.STYLE2D3D.STYLE2D_HORIZONTAL_BAR) Then
							m_DoCalcAdditional()
						End If

						m_RefreshGraph(True)
						' DoEvents lets the form repaint and handle input between frames, because
						' the loop runs on the calling thread.
						Application.DoEvents()
					Next
				Case STYLEANIMATION.STYLEANIMATION_WAVE
					For i = intStart To intEnd Step intStep
						' Wave progress is measured in points, not in value. For example, with
						' m_lngNumX = 10 and i = 35, sweepPosition = 3.5 and sweptPoint = 3. Points 0
						' to 2 are at 100 percent, point 3 is at 50 percent, and later points
						' are at 0.
						sweepPosition = (m_lngNumX * i) / TOTAL_STEPPED
						sweptPoint = Floor(sweepPosition)
						' The outer loop walks points and the inner loop walks series. The point
						' count comes from the first series, so every series needs at least that
						' many points.
						For j = 0 To m_arrSeries(0).Count - 1
							If j > sweptPoint Then
								pointPercent = 0
							Else
								If j < sweptPoint Then
									pointPercent = TOTAL_STEPPED
								Else
									' Assigning to the Integer pointPercent rounds the fractional
									' part, so a sweep position of 3.5 gives 50 for point 3.
									pointPercent = (sweepPosition - sweptPoint) * TOTAL_STEPPED
								End If
							End If
							For k = 0 To m_arrSeries.Length - 1
								Select Case m_lngStyle
									Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE
										m_arrSeries(k)(j) = New Double() { _
											totalKnotValues(k)(j)(0), _
											totalKnotValues(k)(j)(1) _
										}
										m_arrSeries(k)(j)(0) = m_dblSeriesMiddleX + (pointPercent * (totalKnotValues(k)(j)(0) - m_dblSeriesMiddleX)) / TOTAL_STEPPED
										m_arrSeries(k)(j)(1) = m_dblSeriesMiddleY + (pointPercent * (totalKnotValues(k)(j)(1) - m_dblSeriesMiddleY)) / TOTAL_STEPPED
									Case STYLE2D3D.STYLE2D_HIGHLOW
										m_arrSeries(k)(j) = New Double() { _
											totalKnotValues(k)(j)(0), _
											totalKnotValues(k)(j)(1) _
										}
										m_arrSeries(k)(j)(0) = m_dblSeriesMinY + (pointPercent * (totalKnotValues(k)(j)(0) - m_dblSeriesMinY)) / TOTAL_STEPPED
										m_arrSeries(k)(j)(1) = m_dblSeriesMinY + (pointPercent * (totalKnotValues(k)(j)(1) - m_dblSeriesMinY)) / TOTAL_STEPPED
									Case STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
										m_arrSeries(k)(j) = New Double() { _
											totalKnotValues(k)(j)(0), _
											totalKnotValues(k)(j)(1), _
											totalKnotValues(k)(j)(2) _
										}
										m_arrSeries(k)(j)(2) = totalKnotValues(k)(j)(0) + (pointPercent * (totalKnotValues(k)(j)(2) - totalKnotValues(k)(j)(0))) / TOTAL_STEPPED
									Case STYLE2D3D.STYLE2D_CANDLESTICK
										m_arrSeries(k)(j) = New Double() { _
											totalKnotValues(k)(j)(0), _
											totalKnotValues(k)(j)(1), _
											totalKnotValues(k)(j)(2), _
											totalKnotValues(k)(j)(3) _
										}
										m_arrSeries(k)(j)(3) = totalKnotValues(k)(j)(2) + (pointPercent * (totalKnotValues(k)(j)(3) - totalKnotValues(k)(j)(2))) / TOTAL_STEPPED
									Case STYLE2D3D.STYLE2D_GANTT
										m_arrSeries(k)(j) = New Object() { _
											totalKnotValues(k)(j)(0), _
											totalKnotValues(k)(j)(1), _
											totalKnotValues(k)(j)(2) _
										}
										m_arrSeries(k)(j)(0) = New DateTime(CLng(m_XAxisMinDateTime.Ticks + (CDate(totalKnotValues(k)(j)(0)).Ticks - m_XAxisMinDateTime.Ticks) * (pointPercent / TOTAL_STEPPED)))
										m_arrSeries(k)(j)(1) = New DateTime(CLng(m_XAxisMinDateTime.Ticks + (CDate(totalKnotValues(k)(j)(1)).Ticks - m_XAxisMinDateTime.Ticks) * (pointPercent / TOTAL_STEPPED)))
										m_arrSeries(k)(j)(2) = (pointPercent * totalKnotValues(k)(j)(2)) / TOTAL_STEPPED
									Case STYLE2D3D.STYLE2D_GAUGE
										' Unlike in rise, a gauge in wave grows from zero rather
										' than from its scale minimum.
										m_arrSeries(k)(j) = (pointPercent * totalKnotValues(k)(j)) / TOTAL_STEPPED
									Case Else
										If (m_lngStyle >= STYLE2D3D.STYLE2D_RIBBON) Then
											m_arrSeries(k)(j) = New Double() { _
												totalKnotValues(k)(j)(0), _
												totalKnotValues(k)(j)(1), _
												totalKnotValues(k)(j)(2) _
											}
											m_arrSeries(k)(j)(0) = m_dblSeriesMinX + (pointPercent * (totalKnotValues(k)(j)(0) - m_dblSeriesMinX)) / TOTAL_STEPPED
											m_arrSeries(k)(j)(1) = m_dblSeriesMinY + (pointPercent * (totalKnotValues(k)(j)(1) - m_dblSeriesMinY)) / TOTAL_STEPPED
											m_arrSeries(k)(j)(2) = m_dblSeriesMinZ + (pointPercent * (totalKnotValues(k)(j)(2) - m_dblSeriesMinZ)) / TOTAL_STEPPED
										Else
											If Not totalKnotValues(k)(j) Is Nothing Then
												If m_dblSeriesMinY >= 0 Then
													m_arrSeries(k)(j) = m_dblSeriesMinY + (pointPercent * (totalKnotValues(k)(j) - m_dblSeriesMinY)) / TOTAL_STEPPED
													m_arrSeriesAcum(k)(j) = m_dblSeriesMinYAcum + (pointPercent * (totalKnotValuesAcum(k)(j) - m_dblSeriesMinYAcum)) / TOTAL_STEPPED
												Else
													m_arrSeries(k)(j) = (pointPercent * (totalKnotValues(k)(j))) / TOTAL_STEPPED
													m_arrSeriesAcum(k)(j) = (pointPercent * (totalKnotValuesAcum(k)(j))) / TOTAL_STEPPED
												End If
											Else
												m_arrSeries(k)(j) = Nothing
												m_arrSeriesAcum(k)(j) = Nothing
											End If
										End If

								End Select

							Next
						Next
						If (m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or _
							m_lngStyle = Super2d3dGraphLibrary.STYLE2D3D.STYLE2D_PYRAMID Or _
							m_lngStyle = Super2d3dGraphLibrary.STYLE2D3D.STYLE2D_CYLINDER Or _
							m_lngStyle = Super2d3dGraphLibrary.STYLE2D3D.STYLE2D_ROUNDED_BAR Or _
							m_lngStyle = Super2d3dGraphLibrary.STYLE2D3D.STYLE2D_HORIZONTAL_BAR) Then
							m_DoCalcAdditional()
						End If


						m_RefreshGraph(True)
						Application.DoEvents()
					Next
			End Select
		Catch ex
		End Try

		' The snapshot lists replace the series, so the data ends exactly at its targets even when
		' the last frame stopped short of 100 or a frame threw.
		m_arrSeries = totalKnotValues
		m_arrSeriesAcum = totalKnotValuesAcum
		' The flag is cleared before the last refresh, so the final drawing is a normal one.
		' Without that refresh the image keeps the last frame drawn (the GIF export takes it).
		m_blnAnimating = False
		If blnRedrawRestored Then m_RefreshGraph(True)

	End Sub
#End Region

End Class
