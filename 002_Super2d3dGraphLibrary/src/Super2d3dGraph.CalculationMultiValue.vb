' Computes, before the chart is drawn, the minimum, maximum, span, per-series absolute totals and
' zero offset of the data in m_arrSeries, and stores every result in shared fields of the partial
' class. m_DoCalcMulti treats each point as a list of Y values, while m_DoCalcMulti2d treats each
' point as an X, Y and optional Z tuple. Both seed their extremes from the first value of the
' first series, scan every series, and then let the axis scale mode override the bounds. They then
' turn a zero span into 1 and derive the middle offset. They must run after m_arrSeries is filled
' and before drawing reads these fields.
#Region "Imports"

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Collections
Imports System.Security.Permissions

#End Region

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    '###############################################################################################################################################

    #Region "Private member variables"
#Region "Undocumented functionality"
    'Datos de las series de datos internos
    'Scroll del eje Y del grid
    'Scroll del eje X del grid
#End Region
    #End Region

    '###############################################################################################################################################

    #Region "Methods publicly exposed"
    #End Region

    '###############################################################################################################################################

    #Region "Private support procedures"

    #Region "Private support procedures - internal routines"

    '------------------------------------------------------------------------------------------------------------------------------------------------------------
    'Desc: Realiza cálculos de un array con valores multidimensionales previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.
    '------------------------------------------------------------------------------------------------------------------------------------------------------------
    <Description("Realiza cálculos de un array con valores multidimensionales previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.")> _
    Private Sub m_DoCalcMulti()
        Dim iIndexInternal As Integer
        Dim iIndexPoint As Integer

        'Para saber si ha habido violación de precisión numérica, coger un valor,
        'y en todo el array si es un número o no
        If Not IsNumeric(m_arrSeries(0)(0)(0)) Then Exit Sub

        ' Seeding from a real data value keeps all-positive or all-negative data from being
        ' stretched toward zero, as a seed of 0 would do.
        m_dblSeriesMaxY = CType(m_arrSeries(0)(0)(0), Double)
        m_dblSeriesMinY = CType(m_arrSeries(0)(0)(0), Double)

        ' ReDim gives one total per series and clears earlier totals, so each call starts its sums
        ' from zero.
        ReDim m_dblSeriesRangeSumY(UBound(m_arrSeries))

        For iIndexInternal = 0 To UBound(m_arrSeries)
            ' Each element of a series is itself an array of Y values, so the inner loop visits
            ' every value of every point.
            For Each oLocalValue In m_arrSeries(iIndexInternal)
                For iIndexPoint = 0 To UBound(oLocalValue)
                    If oLocalValue(iIndexPoint) > m_dblSeriesMaxY Then m_dblSeriesMaxY = CType(oLocalValue(iIndexPoint), Double)
                    If oLocalValue(iIndexPoint) < m_dblSeriesMinY Then m_dblSeriesMinY = CType(oLocalValue(iIndexPoint), Double)
                    ' The total is the sum of absolute values. For example, points {2, -3} and {4}
                    ' give 9 for that series.
                    m_dblSeriesRangeSumY(iIndexInternal) += Math.Abs(oLocalValue(iIndexPoint))
                Next iIndexPoint
            Next oLocalValue
        Next iIndexInternal

        'Esto debe ir al final...
        If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
            ' Fixed scale replaces the scanned bounds with the configured ones, so it has to come
            ' after the scan or the loop would overwrite it.
            m_dblSeriesMinY = m_YAxisScaleMinimum
            m_dblSeriesMaxY = m_YAxisScaleMaximum
        End If

        m_dblSeriesRangeY = Math.Abs(m_dblSeriesMaxY - m_dblSeriesMinY)

        ' A span of 1 stands in for 0 when all values are equal or the fixed bounds match, so
        ' dividing by the span is never a division by zero.
        If m_dblSeriesRangeY = 0 Then
            m_dblSeriesRangeY = 1
        End If

        ' A positive product means both bounds share a sign, so the offset is 0. For example, min
        ' -5 and max 20 give a product of -100, so the offset is 5 and the span is 25. Min 0 and
        ' max 10 give a product of 0, so the offset is Abs(0), which is 0.
        If m_dblSeriesMaxY * m_dblSeriesMinY > 0 Then
            m_dblSeriesMiddleY = 0
        Else
            m_dblSeriesMiddleY = Math.Abs(m_dblSeriesMinY)
        End If

    End Sub

    '------------------------------------------------------------------------------------------------------------------------------------------------------------
    'Desc: Realiza cálculos de un array con valores multidimensionales que especifican coordenadas X e Y previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.
    '------------------------------------------------------------------------------------------------------------------------------------------------------------
    <Description("Realiza cálculos de un array con valores multidimensionales que especifican coordenadas X e Y previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.")> _
    Private Sub m_DoCalcMulti2d()
        Dim iIndexInternal As Integer

        ' Any exception during the scan, such as a point with fewer than two elements, ends the
        ' calculation silently and leaves the fields as far as they were updated.
        Try

            ' This is cleared to one slot per series before the numeric check, so it is reset even
            ' when the method exits early.
            ReDim m_arrSeriesAcum(UBound(m_arrSeries))

            'Para saber si ha habido violación de precisión numérica, coger un valor,
            'y en todo el array si es un número o no
            If Not IsNumeric(m_arrSeries(0)(0)(0)) Then Exit Sub

            ' Index 0 of a point is its X value and index 1 is its Y value, so the X and Y
            ' extremes are seeded separately from the first point.
            m_dblSeriesMaxX = CType(m_arrSeries(0)(0)(0), Double)
            m_dblSeriesMinX = CType(m_arrSeries(0)(0)(0), Double)
            m_dblSeriesMaxY = CType(m_arrSeries(0)(0)(1), Double)
            m_dblSeriesMinY = CType(m_arrSeries(0)(0)(1), Double)

            ' Both total arrays are rebuilt per call, with one entry per series, and hold the
            ' absolute sums of X and Y separately.
            ReDim m_dblSeriesRangeSumX(UBound(m_arrSeries))
            ReDim m_dblSeriesRangeSumY(UBound(m_arrSeries))

            For iIndexInternal = 0 To UBound(m_arrSeries)
                For Each oLocalValue In m_arrSeries(iIndexInternal)
                    'Eje X
                    If oLocalValue(0) > m_dblSeriesMaxX Then m_dblSeriesMaxX = CType(oLocalValue(0), Double)
                    If oLocalValue(0) < m_dblSeriesMinX Then m_dblSeriesMinX = CType(oLocalValue(0), Double)
                    m_dblSeriesRangeSumX(iIndexInternal) += Math.Abs(oLocalValue(0))
                    'Eje Y
                    If oLocalValue(1) > m_dblSeriesMaxY Then m_dblSeriesMaxY = CType(oLocalValue(1), Double)
                    If oLocalValue(1) < m_dblSeriesMinY Then m_dblSeriesMinY = CType(oLocalValue(1), Double)
                    m_dblSeriesRangeSumY(iIndexInternal) += Math.Abs(oLocalValue(1))
                Next oLocalValue
            Next iIndexInternal

            'Esto debe ir al final...
            If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
                m_dblSeriesMinY = m_YAxisScaleMinimum
                m_dblSeriesMaxY = m_YAxisScaleMaximum
            ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
                ' Min-zero mode pins the minimum to 0 and keeps the scanned maximum. For example,
                ' data from -4 to 9 then gives a span of 9 and an offset of 0.
                m_dblSeriesMinY = 0
                m_dblSeriesMaxY = m_dblSeriesMaxY

            End If

            ' The X axis uses the numeric form of its fixed bounds and follows the same override
            ' order as Y.
            If m_XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
                m_dblSeriesMinX = m_XAxisScaleMinimumNumeric
                m_dblSeriesMaxX = m_XAxisScaleMaximumNumeric
            ElseIf m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
                m_dblSeriesMinX = 0
                m_dblSeriesMaxX = m_dblSeriesMaxX
            End If

            m_dblSeriesRangeX = Math.Abs(m_dblSeriesMaxX - m_dblSeriesMinX)

            If m_dblSeriesRangeX = 0 Then
                m_dblSeriesRangeX = 1
            End If

            ' The X offset uses the same rule as Y. For example, X from -2 to 6 gives an offset of
            ' 2 and a span of 8.
            If m_dblSeriesMaxX * m_dblSeriesMinX > 0 Then
                m_dblSeriesMiddleX = 0
            Else
                m_dblSeriesMiddleX = Math.Abs(m_dblSeriesMinX)
            End If

            m_dblSeriesRangeY = Math.Abs(m_dblSeriesMaxY - m_dblSeriesMinY)

            If m_dblSeriesRangeY = 0 Then
                m_dblSeriesRangeY = 1
            End If

            If m_dblSeriesMaxY * m_dblSeriesMinY > 0 Then
                m_dblSeriesMiddleY = 0
            Else
                m_dblSeriesMiddleY = Math.Abs(m_dblSeriesMinY)
            End If

            'Calculate Z Axis data.
            If UBound(m_arrSeries(0)(0)) >= 2 Then
                ' Z is computed only when the first point has a third element, and every scanned
                ' point is then read at index 2.
                m_dblSeriesMaxZ = CType(m_arrSeries(0)(0)(2), Double)
                m_dblSeriesMinZ = CType(m_arrSeries(0)(0)(2), Double)
                For iIndexInternal = 0 To UBound(m_arrSeries)
                    For Each oLocalValue In m_arrSeries(iIndexInternal)
                        If oLocalValue(2) > m_dblSeriesMaxZ Then m_dblSeriesMaxZ = CType(oLocalValue(2), Double)
                        If oLocalValue(2) < m_dblSeriesMinZ Then m_dblSeriesMinZ = CType(oLocalValue(2), Double)
                    Next oLocalValue
                Next iIndexInternal
                ' The Z span and offset follow the X and Y rules. No scale mode overrides Z, so
                ' its bounds always come from the data.
                m_dblSeriesRangeZ = Math.Abs(m_dblSeriesMaxZ - m_dblSeriesMinZ)
                If m_dblSeriesRangeZ = 0 Then
                    m_dblSeriesRangeZ = 1
                End If
                If m_dblSeriesMaxZ * m_dblSeriesMinZ > 0 Then
                    m_dblSeriesMiddleZ = 0
                Else
                    m_dblSeriesMiddleZ = Math.Abs(m_dblSeriesMinZ)
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

#End Region

End Class
