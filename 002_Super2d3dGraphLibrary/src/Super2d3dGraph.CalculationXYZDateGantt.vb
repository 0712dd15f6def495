' Scans the series array before drawing to find axis extents for three data layouts: numeric X/Y/Z
' points, date-stamped Y values, and Gantt items with start and end dates. Each routine visits
' every point of every series in m_arrSeries and seeds its extremes from the first point of the
' first series. The axis scale modes then either replace the found extremes with configured limits
' or pin the minimum to zero. Results go into shared class fields such as min, max, range, middle,
' per-series absolute sums and date bounds. An exception ends a routine, and any fields already
' set keep their new values.
#Region "Imports"
Imports System
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
#End Region

Partial Public Class Super2d3dGraph
	Inherits System.Windows.Forms.UserControl
	Implements ICloneable

	''' <summary>
	''' Each point is an indexable item with X at 0, Y at 1 and Z at 2. If the first X is not
	''' numeric, the routine exits after only resizing m_arrSeriesAcum.
	''' </summary>
	<Description("Realiza cálculos de un array con valores multidimensionales que especifican coordenadas X e Y previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.")>
	Private Sub m_DoCalcMultiXYZ()
		Try
			ReDim m_arrSeriesAcum(UBound(m_arrSeries))

			' Only the very first X value is checked; later items are compared with late-bound
			' operators.
			If Not IsNumeric(m_arrSeries(0)(0)(0)) Then
				Exit Sub
			End If

			m_lngNumZ = m_arrSeries.Length
			' The X count comes from series 0 only.
			m_lngNumX = m_arrSeries(0).Count

			m_dblSeriesMaxX = m_arrSeries(0)(0)(0)
			m_dblSeriesMinX = m_arrSeries(0)(0)(0)
			m_dblSeriesMaxY = m_arrSeries(0)(0)(1)
			m_dblSeriesMinY = m_arrSeries(0)(0)(1)
			m_dblSeriesMaxZ = m_arrSeries(0)(0)(2)
			m_dblSeriesMinZ = m_arrSeries(0)(0)(2)

			ReDim m_dblSeriesRangeSumX(UBound(m_arrSeries))
			ReDim m_dblSeriesRangeSumY(UBound(m_arrSeries))
			ReDim m_dblSeriesRangeSumZ(UBound(m_arrSeries))

			For j As Integer = 0 To UBound(m_arrSeries)
				For Each arrData As Object In m_arrSeries(j)
					If arrData(0) > m_dblSeriesMaxX Then
						m_dblSeriesMaxX = arrData(0)
					End If
					If arrData(0) < m_dblSeriesMinX Then
						m_dblSeriesMinX = arrData(0)
					End If
					' Sums of absolute values are kept per series, so X values -2 and 3 give 5 for
					' that series.
					m_dblSeriesRangeSumX(j) += Abs(CDbl(arrData(0)))
					If arrData(1) > m_dblSeriesMaxY Then
						m_dblSeriesMaxY = arrData(1)
					End If
					If arrData(1) < m_dblSeriesMinY Then
						m_dblSeriesMinY = arrData(1)
					End If
					m_dblSeriesRangeSumY(j) += Abs(CDbl(arrData(1)))
					If arrData(2) > m_dblSeriesMaxZ Then
						m_dblSeriesMaxZ = arrData(2)
					End If
					If arrData(2) < m_dblSeriesMinZ Then
						m_dblSeriesMinZ = arrData(2)
					End If
					m_dblSeriesRangeSumZ(j) += Abs(CDbl(arrData(2)))
				Next
			Next

			' Fixed mode discards the scanned extremes. Min-zero mode keeps the scanned maximum
			' and sets the minimum to 0.
			If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
				m_dblSeriesMinY = m_YAxisScaleMinimum
				m_dblSeriesMaxY = m_YAxisScaleMaximum
			ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
				m_dblSeriesMinY = 0
				m_dblSeriesMaxY = m_dblSeriesMaxY
			End If

			If m_XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
				m_dblSeriesMinX = m_XAxisScaleMinimumNumeric
				m_dblSeriesMaxX = m_XAxisScaleMaximumNumeric
			ElseIf m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
				m_dblSeriesMinX = 0
				m_dblSeriesMaxX = m_dblSeriesMaxX
			End If

			If m_ZAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
				m_dblSeriesMinZ = m_ZAxisScaleMinimumNumeric
				m_dblSeriesMaxZ = m_ZAxisScaleMaximumNumeric
			ElseIf m_ZAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
				m_dblSeriesMinZ = 0
				m_dblSeriesMaxZ = m_dblSeriesMaxZ
			End If

			' A zero range becomes 1. For example, when every X is 4, max and min are both 4 and
			' the range is stored as 1 instead of 0.
			m_dblSeriesRangeX = Abs(m_dblSeriesMaxX - m_dblSeriesMinX)
			If m_dblSeriesRangeX = 0 Then
				m_dblSeriesRangeX = 1
			End If

			' The product is positive only when both extremes are nonzero and have the same sign,
			' giving a middle of 0. Otherwise the middle is the distance from the minimum to zero:
			' min -10 and max 30 give -300, so the middle is 10, while min 0 and max 5 give 0, so
			' the middle is 0.
			If (m_dblSeriesMaxX * m_dblSeriesMinX) > 0 Then
				'-No se cruza el eje horizontal
				m_dblSeriesMiddleX = 0
			Else
				'-Se cruza el eje horizontal
				m_dblSeriesMiddleX = Abs(m_dblSeriesMinX)
			End If

			m_dblSeriesRangeY = Abs(m_dblSeriesMaxY - m_dblSeriesMinY)
			If m_dblSeriesRangeY = 0 Then
				m_dblSeriesRangeY = 1
			End If

			If (m_dblSeriesMaxY * m_dblSeriesMinY) > 0 Then
				'-No se cruza el eje horizontal
				m_dblSeriesMiddleY = 0
			Else
				'-Se cruza el eje horizontal
				m_dblSeriesMiddleY = Abs(m_dblSeriesMinY)
			End If

			m_dblSeriesRangeZ = Abs(m_dblSeriesMaxZ - m_dblSeriesMinZ)
			If m_dblSeriesRangeZ = 0 Then
				m_dblSeriesRangeZ = 1
			End If

			If (m_dblSeriesMaxZ * m_dblSeriesMinZ) > 0 Then
				'-No se cruza el eje horizontal
				m_dblSeriesMiddleZ = 0
			Else
				'-Se cruza el eje horizontal
				m_dblSeriesMiddleZ = Abs(m_dblSeriesMinZ)
			End If


		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' X is a date at index 0 and Y is numeric at index 1. Unlike the XYZ routine, this one does
	''' not resize m_arrSeriesAcum or set the counts.
	''' </summary>
	<Description("Realiza cálculos de un array con valores multidimensionales que especifican coordenadas X e Y previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.")>
	Private Sub m_DoCalcMulti2dDateTime()
		Try
			If Not IsDate(m_arrSeries(0)(0)(0)) Then
				Exit Sub
			End If

			Dim dEarliest As DateTime = m_arrSeries(0)(0)(0)
			Dim dLatest As DateTime = dEarliest
			m_dblSeriesMaxY = m_arrSeries(0)(0)(1)
			m_dblSeriesMinY = m_dblSeriesMaxY

			ReDim m_dblSeriesRangeSumY(UBound(m_arrSeries))
			For j As Integer = 0 To UBound(m_arrSeries)
				For Each arrData As Object In m_arrSeries(j)
					If arrData(0) < dEarliest Then
						dEarliest = arrData(0)
					End If
					If arrData(0) > dLatest Then
						dLatest = arrData(0)
					End If
					If arrData(1) > m_dblSeriesMaxY Then
						m_dblSeriesMaxY = arrData(1)
					End If
					If arrData(1) < m_dblSeriesMinY Then
						m_dblSeriesMinY = arrData(1)
					End If
					m_dblSeriesRangeSumY(j) += Abs(arrData(1))
				Next
			Next

			' Both automatic modes take the scanned date span, so min-zero behaves like automatic
			' for dates. Any other mode uses the configured date limits.
			If m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC Or m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
				m_XAxisMinDateTime = dEarliest
				m_XAxisMaxDateTime = dLatest
			Else
				m_XAxisMinDateTime = m_XAxisScaleMinimumDateTime
				m_XAxisMaxDateTime = m_XAxisScaleMaximumDateTime
			End If

			' Fixed mode replaces the Y extents here. Min-zero mode sets the minimum to zero.
			If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
				m_dblSeriesMinY = m_YAxisScaleMinimum
				m_dblSeriesMaxY = m_YAxisScaleMaximum
			ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
				m_dblSeriesMinY = 0
			End If

			m_dblSeriesRangeY = Abs(m_dblSeriesMaxY - m_dblSeriesMinY)
			If m_dblSeriesRangeY = 0 Then
				m_dblSeriesRangeY = 1
			End If

			If (m_dblSeriesMaxY * m_dblSeriesMinY) > 0 Then
				'-No se cruza el eje horizontal
				m_dblSeriesMiddleY = 0
			Else
				'-Se cruza el eje horizontal
				m_dblSeriesMiddleY = Abs(m_dblSeriesMinY)
			End If

		Catch ex As Exception
			' On failure, pending window messages are processed and the routine returns.
			Application.DoEvents()
		End Try
	End Sub

	''' <summary>
	''' Each item's start date is at index 0 and its end date at the second-to-last index, so items
	''' may carry extra trailing elements. For example, a four-element item has its end read from
	''' index 2. The latest date is seeded from index 1 of the first item.
	''' </summary>
	Private Sub m_DoCalcGantt()
		ReDim m_arrSeriesAcum(UBound(m_arrSeries))
		Try
			Dim dEarliest As DateTime = m_arrSeries(0)(0)(0)
			Dim dLatest As DateTime = m_arrSeries(0)(0)(1)

			For j As Integer = 0 To UBound(m_arrSeries)
				For Each arrData As Object In m_arrSeries(j)
					If arrData(0) < dEarliest Then
						dEarliest = arrData(0)
					End If
					If arrData(UBound(arrData) - 1) > dLatest Then
						dLatest = arrData(UBound(arrData) - 1)
					End If
				Next
			Next

			If m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC Or m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
				m_XAxisMinDateTime = dEarliest
				m_XAxisMaxDateTime = dLatest
			Else
				m_XAxisMinDateTime = m_XAxisScaleMinimumDateTime
				m_XAxisMaxDateTime = m_XAxisScaleMaximumDateTime
			End If

			' Only fixed mode changes the Y extents here, and range and middle are not recomputed.
			If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
				m_dblSeriesMinY = m_YAxisScaleMinimum
				m_dblSeriesMaxY = m_YAxisScaleMaximum
			End If

		Catch

		End Try

	End Sub

End Class
