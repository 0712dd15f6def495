' Renders, onto the shared Graphics _g, three things: a table of plotted values under a chart, a
' fixed start/end/completion table for Gantt-style data, and a gradient shadow behind a rectangle.
' Both table routines work in the same order. They draw an optional caption box, split the
' remaining height of the target rectangle into equal rows, and centre the table horizontally with
' its left edge clamped to the margin. They then draw a brown offset shadow and a background fill,
' and draw the rows top to bottom by advancing a running Y coordinate. The value table works out
' its visible column range once, into the _CurrentValue fields, and every row uses that range.
' Option Strict Off allows late-bound indexing of array-valued points and implicit Single/Double
' to Integer conversions when building Rectangle values.
Option Strict Off

Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Math


Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable 'to clone grid code object

    'PROPRIETA'

    'Visualizzazione paziale dati

    ' this is deprecated, use AdditionalItemsRowValues of a Drawing2D3D object
    ' this is deprecated, use AdditionalItemsRowTitle of a Drawing2D3D object
#Region "Properties"

    ''' <summary>
    ''' Draws an optional header row of item labels, one row for each series of every chart in
    ''' m_Charts, and an optional extra row of supplied strings. Each column is one X index in the
    ''' visible range, and an optional left column holds legend keys and series names.
    ''' </summary>
    Private Sub m_DrawDataTable(r As Rectangle)

        ' Nothing is drawn when there are no X points.
        If m_lngNumX = 0 Then Exit Sub

        ' The start and last settings are 1-based, and 0 or less means unset. They become 0-based
        ' and are clamped to the first series' length. Example: start 3, last 10 and 6 points give
        ' a current start of 2 and a current last of min(5, 9) = 5, so 4 columns.
        If m_DataTableStartIndex > 0 Then
            m_DataTableStartIndex_CurrentValue = Math.Min(m_DataTableStartIndex - 1, m_arrSeries(0).Count - 1)
        Else
            m_DataTableStartIndex_CurrentValue = 0
        End If

        If m_DataTableLastIndex > 0 Then
            m_DataTableLastIndex_CurrentValue = Math.Min(m_arrSeries(0).Count - 1, m_DataTableLastIndex - 1)
            ' Keeps the range non-empty by never letting the last index fall below the start. With
            ' 6 points, start 5 and last 2 give start 4 and last max(1, 4) = 4, so one column.
            m_DataTableLastIndex_CurrentValue = Math.Max(m_DataTableLastIndex_CurrentValue, m_DataTableStartIndex_CurrentValue)
        Else
            ' An unset last index shows everything through the final point of the first series.
            m_DataTableLastIndex_CurrentValue = m_arrSeries(0).Count - 1
        End If

        ' The first series sets the range, so longer series in other charts are cut to the same
        ' columns.
        Dim numxvisible As Integer = m_DataTableLastIndex_CurrentValue - m_DataTableStartIndex_CurrentValue + 1

        Dim ChartThis As Super2d3dGraph
        Dim k As Integer
        Dim i As Long
        Dim lngTableItemsWidth As Long
        Dim intLegendKeyWidth As Long
        Dim CellWidth As Single, TableWidth As Single
        Dim CellHeight As Long
        Dim x0 As Single
        Dim sngTableLeft As Single
        Dim lngY0 As Long
        Dim rectInside As RectangleF
        Dim rr As RoundedRectangle
        Dim s As System.Drawing.StringFormat
        Dim pen1 As Pen
        Dim k2 As Integer
        Dim valor As Object
        Dim valorCell As Double
        Dim rectInside2, rectInside3 As Rectangle
        Dim rect_caption As RectangleF
        Dim aF As StringFormat
        Dim cf As Font
        Dim caption_size As SizeF
        Dim blnShowLegend As Boolean
        Dim strCell As String
        Dim rectLegend As Rectangle
        Dim rectInside1 As Rectangle
        Dim k3 As Integer

        ' The widest item label sets the value column width, and the widest legend text sets the
        ' legend column width.
        lngTableItemsWidth = m_intDataTableItemsMaxWidth()
        intLegendKeyWidth = m_intDatatableLegendMaxWidth()
        ' The header row of item labels appears only when labels exist and either item legends are
        ' on or the chart is a pie.
        blnShowLegend = m_arrItemsLegend.Length > 0 And (m_blnItemsLegend Or m_blnIsPie)

        s = New StringFormat()

        ' The caption sits in a bold rounded box, centred and padded 10 px wide and 6 px tall. The
        ' table then starts 30 px below r.Top instead of 10.
        If Trim(m_strDataTableCaption) <> "" Then
            'TESTO
            s.Alignment = StringAlignment.Center
            s.LineAlignment = StringAlignment.Center
            rect_caption = New RectangleF(r.Left, r.Top + 5, r.Width, r.Height)


            cf = New Font(m_DataTableFont, FontStyle.Bold)
            caption_size = _g.MeasureString(m_strDataTableCaption, cf)
            caption_size.Width = caption_size.Width + 10
            caption_size.Height = caption_size.Height + 6
            rr = New RoundedRectangle(_g, New RectangleF(rect_caption.Left + rect_caption.Width / 2 - caption_size.Width / 2, rect_caption.Top - 3, caption_size.Width, caption_size.Height), 0.5)
            rr.Render(Color.Black, m_DataTableBackColor)
            _g.DrawString(m_strDataTableCaption, cf, New SolidBrush(m_DataTableColor), rr.Rect, s)
            lngY0 = r.Top + 30
        Else
            lngY0 = r.Top + 10
        End If

        ' aF aligns value cells by m_ValuesAlignment. s is reused for left-aligned label text once
        ' the caption is drawn.
        aF = New StringFormat()
        aF.Alignment = m_ValuesAlignment
        aF.LineAlignment = StringAlignment.Center

        s.Alignment = StringAlignment.Near
        s.LineAlignment = StringAlignment.Center

        'Width of a cell
        CellWidth = (lngTableItemsWidth + 10)
        ' One row per series, plus one when the additional row has a title.
        k3 = m_intNumSeries()
        If m_DataTableAdditionalRowTitle <> "" Then
            k3 = k3 + 1
        End If
        ' The height left below the caption is split evenly among the rows, with one more for the
        ' header when shown. Example: 200 px, 3 series, a titled extra row and a header give 200 /
        ' 5 = 40 px. Assigning to Long rounds the quotient.
        If blnShowLegend Then
            'pixel for each cell
            CellHeight = (r.Height - (lngY0 - r.Top)) / (k3 + 1)
        Else
            'pixel for each cell
            CellHeight = (r.Height - (lngY0 - r.Top)) / k3
        End If

        ' Pie header cells hold a colour square of CellHeight - 10 before the label, so every
        ' column widens by that amount.
        If m_blnIsPie Then
            CellWidth += CellHeight - 10
        End If

        TableWidth = CellWidth * numxvisible
        ' The legend column is 15 px of padding, plus the widest legend text, plus a
        ' CellHeight-wide key square. Every row uses this same offset, so values line up under the
        ' header.
        If m_blnShowLegendInDatatable Then
            TableWidth += 15 + intLegendKeyWidth + CellHeight
        End If

        ' Centres the table in r. When the table is too wide, the left edge is clamped to the left
        ' margin and the overflow goes right.
        x0 = r.Left + r.Width / 2 - TableWidth / 2
        If x0 < m_intMarginLeft Then
            x0 = m_intMarginLeft
        End If
        ' Every later row and column resets x0 from sngTableLeft.
        sngTableLeft = x0


        'shadow
        rectInside2 = Rectangle.FromLTRB(x0 + 3, lngY0 + 3, x0 + TableWidth + 3, r.Bottom + 3)
        ' The shadow is offset 3 px in semi-transparent brown and drawn before the background, so
        ' only its offset edge shows. Shadow and background both reach r.Bottom whatever the row
        ' count.
        _g.FillRectangle(New SolidBrush(Color.FromArgb(100, Color.Brown)), rectInside2)

        rectInside3 = Rectangle.FromLTRB(x0, lngY0, x0 + TableWidth, r.Bottom)
        _g.FillRectangle(New SolidBrush(m_DataTableBackColor), rectInside3)

        x0 = sngTableLeft
        ' Draws a vertical divider at the left edge of each visible value column, after the legend
        ' column when there is one.
        If m_blnShowDividersX Then

            If m_blnShowLegendInDatatable Then
                x0 += 15 + intLegendKeyWidth + CellHeight
            End If

            pen1 = New Pen(Color.Black)
            For i = 1 To numxvisible
                _g.DrawLine(pen1, x0, lngY0, x0, r.Bottom)

                'next x
                x0 += CellWidth
            Next i

        End If

        If blnShowLegend Then

            x0 = sngTableLeft
            If m_blnShowLegendInDatatable Then
                x0 += 15 + intLegendKeyWidth + CellHeight
            End If

            rectLegend = New Rectangle(sngTableLeft, lngY0, TableWidth, CellHeight)
            _g.DrawRectangle(New Pen(Color.Black), rectLegend)

            ' i indexes m_arrItemsLegend from 0. Labels past either the visible range or the end
            ' of the label array are not drawn.
            For i = m_DataTableStartIndex_CurrentValue To Math.Min(UBound(m_arrItemsLegend), m_DataTableLastIndex_CurrentValue)

                ' Pie labels follow a key square filled with that slice's fill style and are
                ' shifted right by CellHeight. Other labels are centred in their cell.
                If m_blnIsPie Then
                    rectInside1 = New Rectangle(x0 + 5, lngY0 + 5, CellHeight - 10, CellHeight - 10)
                    If i <= UBound(m_arrSeriesColor) Then _g.FillRectangle(m_arrSeriesFillStyle(i), rectInside1)
                    _g.DrawRectangle(New Pen(Color.Black), rectInside1)
                    rectInside = New RectangleF(x0 + CellHeight, lngY0, CellWidth, CellHeight)
                Else
                    s.Alignment = StringAlignment.Center
                    rectInside = New RectangleF(x0, lngY0, CellWidth, CellHeight)
                End If
                _g.DrawString(m_arrItemsLegend(i), m_DataTableFont, New SolidBrush(m_DataTableColor), rectInside, s)

                'next x
                x0 += CellWidth
            Next i
            ' Moves below the header and restores Near alignment for the series names.
            lngY0 += CellHeight
            s.Alignment = StringAlignment.Near
        End If

        ' m_Charts is indexed from 1. Each chart adds one row per element of its Series array, in
        ' order.
        For k = 1 To m_Charts.Count

            ChartThis = m_Charts.Item(k)

            For k2 = 0 To UBound(ChartThis.Series)
                rectLegend = New Rectangle(sngTableLeft, lngY0, TableWidth, CellHeight)
                _g.DrawRectangle(New Pen(Color.Black), rectLegend)
                ' With the legend column, each row gets a key square in the series fill with a 2
                ' px border in the series colour. The series name is drawn only when SeriesLegend
                ' has an entry at that index. Values then start after the legend column.
                If m_blnShowLegendInDatatable Then
                    rectInside1 = New Rectangle(sngTableLeft + 5, lngY0 + 5, CellHeight - 10, CellHeight - 10)
                    _g.FillRectangle(ChartThis.SeriesFillStyle(k2), rectInside1)
                    _g.DrawRectangle(New Pen(ChartThis.SeriesColor(k2), 2), rectInside1)
                    'TESTO
                    rectInside = New RectangleF(rectInside1.Left + CellHeight, lngY0, r.Width, CellHeight)
                    If k2 < ChartThis.SeriesLegend.Length Then
                        _g.DrawString(ChartThis.SeriesLegend(k2), m_DataTableFont, New SolidBrush(m_DataTableColor), rectInside, s)
                    End If
                    x0 = sngTableLeft + 15 + intLegendKeyWidth + CellHeight
                Else
                    x0 = sngTableLeft
                End If
                ' Cells past a series' length stay empty, but x0 still advances after each cell,
                ' so the following columns stay aligned.
                For i = m_DataTableStartIndex_CurrentValue To m_DataTableLastIndex_CurrentValue
                    If i < ChartThis.Series(k2).Count Then
                        valor = ChartThis.Series(k2).Item(i)
                        If Not valor Is Nothing Then
                            ' An array point is reduced to one number by chart style. Candlestick
                            ' shows element 3 minus element 2, high-low-close shows element 2,
                            ' high-low shows element 1 minus element 0, and other styles show the
                            ' last element. Example: a candlestick point {10, 14, 9, 12} shows 12
                            ' - 9 = 3. CSng narrows the value before it is stored as Double.
                            If IsArray(valor) Then
                                Select Case ChartThis.Style
                                    Case STYLE2D3D.STYLE2D_CANDLESTICK
                                        valorCell = CSng(valor(3) - valor(2))
                                    Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE
                                        valorCell = CSng(valor(2))
                                    Case STYLE2D3D.STYLE2D_HIGHLOW
                                        valorCell = CSng(valor(1) - valor(0))
                                    Case Else
                                        valorCell = CSng(valor(UBound(valor)))
                                End Select
                            Else
                                valorCell = CDbl(valor)
                            End If

                            rectInside = New RectangleF(x0, lngY0, CellWidth, CellHeight)
                            ' The formatted text is what gets drawn and compared visually, while
                            ' the highlight tests below use the unformatted Double.
                            strCell = valorCell.ToString(m_strValuesFormat)
                            ' A value at or above the chart's SeriesMaxY gets a yellow fill, bold
                            ' blue text and a 2 px border. Otherwise, a value at or below
                            ' SeriesMinY gets a red fill and bold yellow text. The highest test
                            ' runs first, so a value meeting both, as in a flat series, gets the
                            ' highest style.
                            If (valorCell >= ChartThis.SeriesMaxY) And ChartThis.MarkHighest Then
                                rectInside1 = New Rectangle(rectInside.Left, rectInside.Top, rectInside.Width, rectInside.Height)
                                _g.FillRectangle(New SolidBrush(Color.Yellow), rectInside)

                                Dim cf2 As Font
                                ' A bold font is made for each highlighted cell and disposed right
                                ' after drawing.
                                cf2 = New Font(m_DataTableFont, FontStyle.Bold)
                                _g.DrawString(strCell, cf2, New SolidBrush(Color.Blue), rectInside, aF)
                                cf2.Dispose()
                                _g.DrawRectangle(New Pen(Color.Black, 2), rectInside1)

                            ElseIf (valorCell <= ChartThis.SeriesMinY) And ChartThis.MarkLowest Then
                                rectInside1 = New Rectangle(rectInside.Left, rectInside.Top, rectInside.Width, rectInside.Height)
                                _g.FillRectangle(New SolidBrush(Color.Red), rectInside)
                                Dim cf2 As Font
                                cf2 = New Font(m_DataTableFont, FontStyle.Bold)
                                _g.DrawString(strCell, cf2, New SolidBrush(Color.Yellow), rectInside, aF)
                                cf2.Dispose()
                                _g.DrawRectangle(New Pen(Color.Black, 2), rectInside1)

                            Else
                                _g.DrawString(strCell, m_DataTableFont, New SolidBrush(m_DataTableColor), rectInside, aF)
                            End If

                        End If
                    End If
                    x0 += CellWidth
                Next i
                ' Each series row moves the running Y down by one row height.
                lngY0 += CellHeight
            Next k2
        Next k
        ' The extra row puts its title where the series names go, with no key square. Its values
        ' share the value columns' layout.
        If m_DataTableAdditionalRowTitle <> "" Then

            x0 = sngTableLeft
            rectLegend = New Rectangle(x0, lngY0, TableWidth, CellHeight)
            _g.DrawRectangle(New Pen(Color.Black), rectLegend)

            If m_blnShowLegendInDatatable Then
                rectInside1 = New Rectangle(x0 + 5, lngY0 + 5, CellHeight - 10, CellHeight - 10)

                rectInside = New RectangleF(rectInside1.Left + CellHeight, lngY0, r.Width, CellHeight)

                _g.DrawString(m_DataTableAdditionalRowTitle, m_DataTableFont, New SolidBrush(m_DataTableColor), rectInside, s)
                x0 = sngTableLeft + 15 + intLegendKeyWidth + CellHeight
            Else
                x0 = sngTableLeft
            End If

            ' Values are drawn only when the string array is set and no animation is running. i
            ' maps straight into the array from 0, and entries past its end leave blank cells.
            If m_DataTableAdditionalRowValues IsNot Nothing And m_blnAnimating = False Then
                For i = m_DataTableStartIndex_CurrentValue To m_DataTableLastIndex_CurrentValue
                    If i < m_DataTableAdditionalRowValues.Length Then
                        strCell = m_DataTableAdditionalRowValues(i)
                        rectInside = New RectangleF(x0, lngY0, CellWidth, CellHeight)
                        _g.DrawString(strCell, m_DataTableFont, New SolidBrush(m_DataTableColor), rectInside, aF)
                    End If
                    x0 += CellWidth
                Next i

                lngY0 += CellHeight
            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws a header row of Start, End and Completed, then one row per item label. Each row reads
    ''' m_arrSeries(0)(j - 1) as an array: elements 0 and 1 are dates and element 2 is a completion
    ''' fraction.
    ''' </summary>
    Private Sub m_DrawDataTableGantt(r As Rectangle)

        If m_lngNumX = 0 Then Exit Sub

        Dim s As StringFormat

        Dim dd As String() = New String(2) {"Start", "End", "Completed"}

        Dim i As Long
        Dim j As Long
        Dim lngDeltaX As Long
        Dim intLegendKeyWidth As Long
        Dim TableWidth As Single
        Dim CellHeight As Long
        Dim x0 As Single
        Dim lngY0 As Single
        Dim rectInside As Rectangle
        Dim rectCell As RectangleF
        Dim rr As RoundedRectangle
        Dim rect_caption As System.Drawing.RectangleF
        Dim font_cptitle As System.Drawing.Font
        Dim caption_size As System.Drawing.SizeF
        Dim pen1 As Pen
        Dim k2 As Integer
        Dim aF As StringFormat
        Dim strValue As String
        Dim y1 As Single
        Dim sngTableLeft As Single


        ' The first column holds item names, so its width comes from the widest item label.
        intLegendKeyWidth = m_intDataTableItemsMaxWidth

        lngY0 = r.Top

        s = New StringFormat()

        Try
            If Trim(m_strDataTableCaption) <> "" Then
                'TESTO
                s.Alignment = StringAlignment.Center
                s.LineAlignment = StringAlignment.Center
                rect_caption = New RectangleF(r.Left, r.Top + 5, r.Width, r.Height)


                font_cptitle = New Font(m_DataTableFont, FontStyle.Bold)
                caption_size = _g.MeasureString(m_strDataTableCaption, font_cptitle)
                caption_size.Width = caption_size.Width + 10
                caption_size.Height = caption_size.Height + 6
                rr = New RoundedRectangle(_g, New RectangleF(rect_caption.Left + rect_caption.Width / 2 - caption_size.Width / 2, rect_caption.Top - 3, caption_size.Width, caption_size.Height), 0.5)
                rr.Render(Color.Black, m_DataTableBackColor)
                _g.DrawString(m_strDataTableCaption, font_cptitle, New SolidBrush(m_DataTableColor), rr.Rect, s)
                lngY0 += 30
            Else
                lngY0 += 10
            End If

            aF = New StringFormat()
            aF.Alignment = m_ValuesAlignment
            aF.LineAlignment = StringAlignment.Center

            s.Alignment = StringAlignment.Center
            s.LineAlignment = StringAlignment.Center

            ' Columns are a fixed 100 px. Rows are the item count plus a header. Example: 4 items
            ' in 250 px give 50 px rows and a width of 300 + 15 + label width + 50.
            lngDeltaX = 100
            k2 = m_arrItemsLegend.Length ' numero righe
            'pixel per ogni cella
            CellHeight = (r.Height - (lngY0 - r.Top)) / (k2 + 1)
            'lunghezza totale della tabella
            TableWidth = lngDeltaX * 3
            ' deve contenere il testo legenda + valori
            TableWidth += 15 + intLegendKeyWidth + CellHeight

            x0 = r.Left + r.Width / 2 - TableWidth / 2

            If x0 < m_intMarginLeft Then
                x0 = m_intMarginLeft
            End If

            sngTableLeft = x0

            ' Unlike the value table, the shadow and background cover exactly the header plus the
            ' item rows.
            rectInside = Rectangle.FromLTRB(x0 + 3, lngY0 + 3, x0 + TableWidth + 3, lngY0 + CellHeight * (k2 + 1) + 3)
            _g.FillRectangle(New SolidBrush(Color.FromArgb(100, Color.Brown)), rectInside)


            rectInside = Rectangle.FromLTRB(x0, lngY0, x0 + TableWidth, lngY0 + CellHeight * (k2 + 1))
            'Disegna la tabella
            _g.FillRectangle(New SolidBrush(m_DataTableBackColor), rectInside)

            ' seleziona x = 0
            x0 = sngTableLeft

            If m_blnShowDividersX Then
                x0 += 15 + intLegendKeyWidth + CellHeight
                pen1 = New Pen(Color.Black)
                ' Draws one divider at the left of each of the Start, End and Completed columns.
                For i = 1 To 3 ' start, end, completed
                    _g.DrawLine(pen1, x0, lngY0, x0, lngY0 + CellHeight * (k2 + 1))
                    'next x
                    x0 += lngDeltaX
                Next i
            End If

            ' The value columns here always start after the name column.
            x0 = sngTableLeft
            ' precedenza colonna items se non è pie
            x0 += 15 + intLegendKeyWidth + CellHeight

            rectInside = New Rectangle(sngTableLeft, lngY0, TableWidth, CellHeight)
            _g.DrawRectangle(New Pen(Color.Black), rectInside)


            ' per ogni cella del data range
            For i = 0 To dd.Length - 1
                rectCell = New RectangleF(x0, lngY0, lngDeltaX, CellHeight)
                _g.DrawString(dd(i), m_DataTableFont, New SolidBrush(m_DataTableColor), rectCell, s)
                'next x
                x0 += lngDeltaX
            Next i

            s.Alignment = StringAlignment.Near
            ' y1 keeps the header's top. Row j's top is y1 + j * CellHeight, so row 1 sits
            ' directly under the header.
            y1 = lngY0

            ' per ogni cella dell'items
            For j = 1 To m_arrItemsLegend.Length ' la prima è sempre il nome riga
                lngY0 = y1 + j * CellHeight
                ' Row borders are drawn 1 px lower than the row's text area.
                rectInside = New Rectangle(sngTableLeft, lngY0 + 1, TableWidth, CellHeight)
                _g.DrawRectangle(New Pen(Color.Black), rectInside)

                ' disegna il nome
                rectCell = New RectangleF(rectInside.Left + 5, lngY0, r.Width, CellHeight)
                _g.DrawString(m_arrItemsLegend(j - 1), m_DataTableFont, New SolidBrush(m_DataTableColor), rectCell, s)
                x0 = sngTableLeft + 15 + intLegendKeyWidth + CellHeight

                rectCell = New RectangleF(x0, lngY0, lngDeltaX, CellHeight)
                ' "d" gives the current culture's short date pattern.
                strValue = CDate(m_arrSeries(0)(j - 1)(0)).ToString("d")
                _g.DrawString(strValue, m_DataTableFont, New SolidBrush(m_DataTableColor), rectCell, aF)

                x0 += lngDeltaX

                rectCell = New RectangleF(x0, lngY0, lngDeltaX, CellHeight)
                strValue = (CDate(m_arrSeries(0)(j - 1)(1))).ToString("d")
                _g.DrawString(strValue, m_DataTableFont, New SolidBrush(m_DataTableColor), rectCell, aF)
                x0 += lngDeltaX

                rectCell = New RectangleF(x0, lngY0, lngDeltaX, CellHeight)
                ' "p0" multiplies by 100 and shows no decimals, so 0.456 becomes 46 with the
                ' culture's percent sign.
                strValue = (CSng(m_arrSeries(0)(j - 1)(2))).ToString("p0")
                _g.DrawString(strValue, m_DataTableFont, New SolidBrush(m_DataTableColor), rectCell, aF)

            Next j
        Catch ex As Exception
            ' manca la prima serie oppure c'è qualche errore nella formattazione

        End Try
    End Sub


    ''' <summary>
    ''' The shadow is r0 moved right by m_intShadowOffset and up by 0.8 times that offset, with
    ''' coordinates rounded to integers for Rectangle.
    ''' </summary>
    Protected Sub m_DrawRectShadow(r0 As System.Drawing.RectangleF, c1 As Color, c2 As Color)
        Dim rectRect As Rectangle, alpha As Integer
        Dim path As System.Drawing.Drawing2D.GraphicsPath, pthGrBrush As System.Drawing.Drawing2D.PathGradientBrush
        Dim cb As System.Drawing.Drawing2D.ColorBlend


        'cambiare qui le ombre
        rectRect = New Rectangle(r0.Left + m_intShadowOffset, r0.Top - m_intShadowOffset * 0.8, r0.Width, r0.Height)

        ' Without coloured shadows, both gradient ends are dim gray.
        If Not m_blnColoredShadows Then
            c1 = Color.DimGray
            c2 = c1
        End If

        ' Opacity drops by 4 for each pixel of offset from 128. An offset of 5 gives 108, and 32
        ' or more gives 0, an invisible shadow.
        alpha = Max(128 - m_intShadowOffset * 4, 0)

        c1 = Drawing.Color.FromArgb(alpha, c1.R, c1.G, c1.B)
        c2 = Drawing.Color.FromArgb(alpha, c2.R, c2.G, c2.B)

        ' Path gradient positions run from the boundary (0) to the centre (1). The shadow is
        ' transparent at its edge, reaches c1 20% of the way in and c2 at the centre. The brush
        ' and path are disposed after filling.
        If m_blnShadowSmooth Then
            path = New System.Drawing.Drawing2D.GraphicsPath()
            path.AddRectangle(rectRect)
            pthGrBrush = New System.Drawing.Drawing2D.PathGradientBrush(path)
            cb = New System.Drawing.Drawing2D.ColorBlend(3)
            cb.Colors = {Color.Transparent, c1, c2}
            cb.Positions = {0.0F, 0.2F, 1.0F}
            pthGrBrush.InterpolationColors = cb
            pthGrBrush.WrapMode = Drawing.Drawing2D.WrapMode.Clamp

            _g.FillBlurredPath(pthGrBrush, path)
            pthGrBrush.Dispose()
            path.Dispose()
        Else
            ' Without smoothing, the shadow is a plain vertical gradient from c1 at the top to c2
            ' at the bottom.
            _g.FillRectangle(New Drawing.Drawing2D.LinearGradientBrush(rectRect, c1, c2, Drawing.Drawing2D.LinearGradientMode.Vertical), rectRect)

        End If
    End Sub


#End Region

End Class
