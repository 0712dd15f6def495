' Gathers the legend captions and color brushes, sizes the legend, draws it either as a column or
' as a single centered row, and measures the widest texts used to lay out the data table.
' m_DrawLegendGetCaptions fills the shared arrays m_arrLegendCaptions and m_arrLegendColors from
' every chart in m_Charts. m_intLegendMaxHeight calls it, while both drawing routines only read
' those arrays, so the arrays must be rebuilt before a legend is drawn. Every measurement and
' drawing call goes through the shared Graphics _g. Each width helper takes the largest value over
' m_Charts when it holds more than one chart, and otherwise measures this control alone.
#Region " Imports "

Imports System.Drawing.Drawing2D
Imports system.data
Imports System.ComponentModel

#End Region

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable

#Region " Variables "
    '========================================
    ' VARIABLES
    '========================================
#End Region

#Region " Drawing Legend "

    ''' <summary>
    ''' Builds one flat list of captions with a parallel list of fill brushes, chart by chart in
    ''' m_Charts order, so index k of one array always pairs with index k of the other. Pie charts
    ''' that show item legends add one entry per item. Other charts add one entry per series.
    ''' </summary>
    Private Sub m_DrawLegendGetCaptions()
        '/*******************************************************************************************
        '';DrawLegendGetCaptions
        '
        ' PURPOSE: Fills the arrays of captions & colors for the legend
        ' PARAMETERS: None
        ' RETURNS: None 
        ' EFFECTS: Fills m_arrLegendCaptions & m_arrLegendColors
        ' INTERNALS:
        '   CONSTS:
        '   VARS:
        '
        ' HISTORY:
        '   FEB-12-2005     Initial coding
        '
        '********************************************************************************************/
        Dim lngI As Integer, intJ As Integer
        ' intIndex is the last slot filled so far, so -1 means nothing has been added yet.
        Dim intIndex As Integer = -1
        ' Each rebuild starts from one-element arrays. If no chart contributes, that single slot
        ' stays Nothing, and callers still count it as one entry.
        ReDim m_arrLegendCaptions(0), m_arrLegendColors(0)

        ' m_Charts is indexed from 1 here.
        For intI = 1 To m_Charts.Count
            If m_Charts(intI).ShowLegend Then
                ' Both flags are evaluated with a non-short-circuit And.
                If m_Charts(intI).ShowItemsLegend And m_Charts(intI).IsPie Then
                    ' Never takes more captions than the first series has points. For example, 5
                    ' item captions with 3 points gives lngI = 2, so 3 entries are added.
                    lngI = Math.Min(UBound(m_Charts(intI).ItemsLegend), m_Charts(intI).series(0).count - 1)
                    ' The new upper bound is intIndex + lngI + 1, which leaves exactly room for
                    ' lngI + 1 more entries. From an empty list with lngI = 2 this gives indexes 0
                    ' to 2.
                    ReDim Preserve m_arrLegendCaptions(intIndex + lngI + 1)
                    ReDim Preserve m_arrLegendColors(intIndex + lngI + 1)
                    For intJ = 0 To lngI
                        intIndex = intIndex + 1
                        m_arrLegendCaptions(intIndex) = m_Charts(intI).ItemsLegend(intJ)
                        ' A brush is stored only while the item index is within seriescolor. Any
                        ' slot past that stays Nothing, and the drawing code then skips filling
                        ' its box.
                        If intJ <= UBound(m_Charts(intI).seriescolor) Then
                            m_arrLegendColors(intIndex) = m_Charts(intI).SeriesFillStyle(intJ)
                        End If
                    Next intJ
                ElseIf Not m_Charts(intI).Series Is Nothing And Not m_Charts(intI).SeriesLegend Is Nothing Then
                    ' Limits the entries to whichever is shorter, the series captions or the
                    ' series array itself.
                    lngI = Math.Min(UBound(m_Charts(intI).SeriesLegend), m_Charts(intI).Series.length - 1)
                    ReDim Preserve m_arrLegendCaptions(intIndex + lngI + 1)
                    ReDim Preserve m_arrLegendColors(intIndex + lngI + 1)
                    For intJ = 0 To lngI
                        intIndex = intIndex + 1
                        m_arrLegendCaptions(intIndex) = m_Charts(intI).SeriesLegend(intJ)
                        m_arrLegendColors(intIndex) = m_Charts(intI).SeriesFillStyle(intJ)
                    Next intJ
                End If
            End If
        Next intI
    End Sub

    ''' <summary>
    ''' Estimates the pixel height the vertical legend needs: 30 for the title, plus 1.2 legend
    ''' heights per entry. The 1.2 matches the row step of height plus height/5 used in
    ''' m_DrawLegendVertical.
    ''' </summary>
    Private Function m_intLegendMaxHeight() As Integer
        '/*******************************************************************************************
        '';m_intLegendMaxHeight
        '
        ' PURPOSE: Returns the possible height of the legend
        ' PARAMETERS: 
        ' RETURNS: height of legend
        ' EFFECTS: 
        ' INTERNALS:
        '   CONSTS:
        '   VARS:
        '
        ' HISTORY:
        '   Jun-08-2004     Initial coding
        '
        '********************************************************************************************/
        Dim intH As Integer = 0

        ' The 30 reserved here is the same offset m_DrawLegendVertical uses before its first row
        ' when a title exists.
        If m_strLegendCaption <> "" Then intH = intH + 30
        ' Rebuilding the arrays here is what refreshes the data both drawing routines later read.
        Call m_DrawLegendGetCaptions()
        Dim intC As Integer = m_arrLegendCaptions.Length
        ' For example, with a title, a legend height of 10 and 4 captions, this gives 30 + 10 *
        ' 1.2 * 4 = 78. The Double result is rounded when it is stored as Integer.
        m_intLegendMaxHeight = intH + m_intLegendHeight * 1.2 * intC

    End Function

    ''' <summary>
    ''' Draws an optional centered title, then one row per entry: a filled, outlined square followed
    ''' by its caption. Rows move down from the top of r.
    ''' </summary>
    Private Sub m_DrawLegendVertical(ByVal r As Rectangle)
        '/*******************************************************************************************
        '';m_DrawLegendVertical
        '
        ' PURPOSE: Draws legend vertically
        ' PARAMETERS: rectangle where the legend will be placed
        ' RETURNS: None
        ' EFFECTS: Draws on screen
        ' INTERNALS:
        '   CONSTS:
        '   VARS:
        '
        ' HISTORY:
        '   Jun/08/2004     Initial Coding
        '                   
        '*******************************************************************************************/
        If m_lngNumX = 0 Then Exit Sub

        Dim intI, lngY As Integer
        ' A legend height below 1 would produce empty symbol boxes and zero row steps, so nothing
        ' is drawn.
        If m_intLegendHeight < 1 Then Exit Sub 

        'Set appropriate format for the Captions
        Dim bl As New StringFormat
        bl.Alignment = StringAlignment.Center
        bl.LineAlignment = StringAlignment.Center
        bl.FormatFlags = StringFormatFlags.NoWrap

        ' The title uses a bold copy of the legend font. The copy is disposed once the rows are
        ' drawn.
        Dim boldfont As New Font(m_LegendFont, FontStyle.Bold)
        Dim r3 As SizeF = _g.MeasureString(m_strLegendCaption, boldfont)
        ' Adds 10 pixels of width and 6 of height as padding around the title inside its rounded
        ' box.
        r3.Width = r3.Width + 10 : r3.Height = r3.Height + 6
        ' The box is inset 10 pixels on each side and 5 from the top. It is used only to center
        ' the title horizontally.
        Dim r5 As RectangleF = New RectangleF(r.Left + 10, r.Top + 5, r.Width - 20, CSng(r.Height)) 'Bounding rectangle for the legend

        If m_strLegendCaption <> "" Then
            Dim r4 As New RoundedRectangle(_g, New RectangleF(r5.Left + r5.Width / 2 - r3.Width / 2, r5.Top - 3, r3.Width, r3.Height), 0.5)
            r4.Render(Color.Black, m_LegendBackColor)
            _g.DrawString(m_strLegendCaption, boldfont, New SolidBrush(m_LegendColor), r4.RECT, bl)
            ' Rows start 30 pixels below the top, which is the same space m_intLegendMaxHeight
            ' reserves for the title.
            lngY = r.Top + 30
        Else
            lngY = r.Top
        End If
        Dim p As New Pen(Color.Black)
        ' Row captions are drawn from the top-left corner of their box, unlike the centered title.
        bl.Alignment = StringAlignment.Near : bl.LineAlignment = StringAlignment.Near

        Try
            ' For stacked and accumulated styles the entries are listed in reverse, so the last
            ' series appears first.
            If m_lngStyle = STYLE2D3D.STYLE2D_STACKED_AREA Or m_lngStyle = STYLE2D3D.STYLE3D_ACUM_BAR Or _
      m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA Or m_lngStyle = STYLE2D3D.STYLE3D_STACKED_AREA Or _
      m_lngStyle = STYLE2D3D.STYLE3D_STACKED_BAR Or m_lngStyle = STYLE2D3D.STYLE3D_STACKED_COLUMN Then
                ' Walks the arrays from the last index down to 0. The loop body is otherwise
                ' identical to the forward loop below.
                For intI = UBound(m_arrLegendCaptions) To 0 Step -1
                    'draw legend symbol
                    Dim rectangle2 As New Drawing.Rectangle(r.Left + 5, lngY, m_intLegendHeight, m_intLegendHeight)
                    ' A slot with no brush still gets its black outline.
                    If Not m_arrLegendColors(intI) Is Nothing Then _g.FillRectangle(m_arrLegendColors(intI), rectangle2)
                    _g.DrawRectangle(p, rectangle2)
                    'draw legend
                    r5 = New RectangleF(r.Left + m_intLegendHeight + 10, lngY, r.Width, m_intLegendHeight + 10)
                    _g.DrawString(m_arrLegendCaptions(intI), m_LegendFont, New SolidBrush(m_LegendColor), r5, bl)
                    ' Each row step is the legend height plus one fifth of it. For example, a
                    ' height of 10 gives 12 pixels per row.
                    lngY = lngY + m_intLegendHeight + m_intLegendHeight / 5
                Next
            Else
                For intI = 0 To UBound(m_arrLegendCaptions)
                    'draw legend symbol
                    Dim rectangle2 As New Drawing.Rectangle(r.Left + 5, lngY, m_intLegendHeight, m_intLegendHeight)
                    If Not m_arrLegendColors(intI) Is Nothing Then _g.FillRectangle(m_arrLegendColors(intI), rectangle2)
                    _g.DrawRectangle(p, rectangle2)
                    'draw legend
                    r5 = New RectangleF(r.Left + m_intLegendHeight + 10, lngY, r.Width, m_intLegendHeight + 10)
                    _g.DrawString(m_arrLegendCaptions(intI), m_LegendFont, New SolidBrush(m_LegendColor), r5, bl)
                    lngY = lngY + m_intLegendHeight + m_intLegendHeight / 5
                Next
            End If
        Catch ex As Exception
            'Ignore generated error.
        End Try
        ' Any exception while drawing rows is swallowed, so the bold font is still disposed here.
        boldfont.Dispose()

    End Sub

    ''' <summary>
    ''' Lays the legend out as one horizontal strip centered in r. The optional title comes first,
    ''' then the entries. Every entry gets the same width, taken from the widest caption, so the
    ''' entries line up evenly.
    ''' </summary>
    Private Sub m_DrawLegendHorizontal(ByVal r As Rectangle)
        '/*******************************************************************************************
        ';DrawLegendHorizontal
        '
        ' PURPOSE: Draws legend
        ' PARAMETERS: rectangle where the legend will be placed
        ' RETURNS: None
        ' EFFECTS: Draws on screen
        ' INTERNALS:
        '   CONSTS:
        '   VARS:
        '
        ' HISTORY:
        '  Jun-08-2004     Initial coding
        '  Jun-09-2004     Example "SetImage"
        '  Jun-10-2004     Changed all the rectangles list() to single rectangle vars
        '                  Works with 'accumulated' charts and legend colors.
        '                   
        '********************************************************************************************/
        Dim lngI, lngX As Integer, lngW As Integer
        ' A legend height below 1 means no legend is drawn.
        If m_intLegendHeight < 1 Then Exit Sub

        ' Every entry is sized to the widest caption across all charts, as measured by
        ' m_intLegendMaxWidth.
        lngW = m_intLegendMaxWidth()

        Dim boldfont As New Font(m_LegendFont, FontStyle.Bold)
        Dim rect3 As RectangleF
        ' When m_lngNumX is 0 nothing is drawn, although the bold font has already been created
        ' above.
        If m_lngNumX = 0 Then Exit Sub

        Dim r3 As SizeF
        Dim legendRectWidth As Integer

        r3 = New SizeF
        If m_strLegendCaption <> "" Then
            r3 = _g.MeasureString(m_strLegendCaption, boldfont)
            r3.Width = (r3.Width + 10) : r3.Height = (r3.Height + 6)
            ' Each entry takes the caption width + 20 + the legend height, and the title adds its
            ' own width + 20. For example, 3 entries with lngW = 60 and height 10 need 270, or 270
            ' + 20 + the title width with a title.
            legendRectWidth = r3.Width + 20 + m_arrLegendCaptions.Length * (lngW + 20 + m_intLegendHeight)
        Else
            ' Without a title, the total width is just the sum of the entries.
            legendRectWidth = m_arrLegendCaptions.Length * (lngW + 20 + m_intLegendHeight)
        End If

        'Set appropriate format for the Captions
        Dim bl As New StringFormat
        bl.Alignment = StringAlignment.Center
        bl.LineAlignment = StringAlignment.Center

        'bounding rectangle of legend
        rect3 = New RectangleF(r.Left + r.Width / 2 - legendRectWidth / 2, r.Top, legendRectWidth, r.Height)

        If m_strLegendCaption <> "" Then
            ' The title box starts at the left edge of the centered strip and is vertically
            ' centered in r.
            Dim r4 As New RoundedRectangle(_g, New RectangleF(CInt(rect3.Left), CInt(rect3.Top + rect3.Height / 2 - r3.Height / 2), _
                 CInt(r3.Width), CInt(r3.Height)), 0.5)
            r4.Render(Color.Black, m_LegendBackColor)
            _g.DrawString(m_strLegendCaption, boldfont, New SolidBrush(m_LegendColor), New RectangleF(CInt(rect3.Left), _
                 CInt(rect3.Top + rect3.Height / 2 - r3.Height / 2), _
                 CInt(r3.Width), CInt(r3.Height)), bl)
            ' The first entry starts 20 pixels to the right of the title box.
            lngX = rect3.Left + r3.Width + 20
        Else
            lngX = rect3.Left
        End If

        ' Captions are left-aligned and vertically centered. With NoClip, text longer than lngW
        ' may extend past its box.
        bl.Alignment = StringAlignment.Near : bl.LineAlignment = StringAlignment.Center : bl.FormatFlags = StringFormatFlags.NoClip

        Try
            For lngI = 0 To UBound(m_arrLegendCaptions)

                'draw legend symbol
                Dim rectangle2 As New Rectangle(lngX, rect3.Top + rect3.Height / 2 - m_intLegendHeight / 2, m_intLegendHeight, m_intLegendHeight)
                ' The symbol square is vertically centered in the strip. A slot with no brush is
                ' only outlined.
                If Not m_arrLegendColors(lngI) Is Nothing Then _g.FillRectangle(m_arrLegendColors(lngI), rectangle2)
                _g.DrawRectangle(Pens.Black, rectangle2)
                'draw legend
                rect3 = New RectangleF(lngX + m_intLegendHeight + 5, rect3.Top, lngW, CInt(rect3.Height))
                _g.DrawString(m_arrLegendCaptions(lngI), m_LegendFont, New SolidBrush(m_LegendColor), rect3, bl)

                ' Moves right by the fixed slot width, the same amount used to compute
                ' legendRectWidth.
                lngX = lngX + (lngW + 20 + m_intLegendHeight)

            Next lngI

        Catch ex As Exception
            'Ignore generated error.
        End Try

    End Sub

    ''' <summary>
    ''' Returns the widest legend caption of the given chart plus 1. The text is measured with this
    ''' control's legend font on _g, not with the other chart's font.
    ''' </summary>
    <Description("Calcula el ancho máximo de la leyenda para la gráfica indicada (composición)")> _
    Private Function m_intLegendMaxWidthOneChart(ByVal chart As Super2d3dGraph) As Integer
        '/*******************************************************************************************
        '';m_intLegendMaxWidthOneChart
        '
        ' PURPOSE: Returns the maximum width of the legend captions of one chart
        ' PARAMETERS: chart whose legend is measured
        ' RETURNS: width of legend
        ' EFFECTS: 
        ' INTERNALS:
        '   CONSTS:
        '   VARS:
        '
        ' HISTORY:
        '   Jun-08-2004     Initial coding
        '
        '********************************************************************************************/
        Dim lngI As Long, lngW, lngX As Long

        ' Item captions are measured only when the given chart has item legends enabled and is a
        ' pie; otherwise the given chart's series captions are measured.
        If chart.ShowItemsLegend And chart.IsPie Then
            For lngI = 0 To UBound(chart.ItemsLegend)
                ' The loop bound comes from ItemsLegend, while the text is read from
                ' m_arrItemsLegend.
                lngX = CLng(_g.MeasureString(chart.m_arrItemsLegend(lngI), m_LegendFont).Width)
                If lngX > lngW Then lngW = lngX
            Next lngI
        Else
            For lngI = 0 To UBound(chart.SeriesLegend)
                lngX = CLng(_g.MeasureString(chart.SeriesLegend(lngI), m_LegendFont).Width)
                If lngX > lngW Then lngW = lngX
            Next lngI
        End If
        ' lngW starts at 0, so the result is at least 1. The extra pixel is added only here, not
        ' in the data table widths.
        m_intLegendMaxWidthOneChart = lngW + 1

    End Function

    ''' <summary>
    ''' The function name itself serves as the running maximum, starting at 0.
    ''' </summary>
    Private Function m_intLegendMaxWidth() As Integer
        '/*******************************************************************************************
        '';m_intLegendMaxWidth
        '
        ' PURPOSE: Returns the maximum width of the legend captions of all charts
        ' PARAMETERS: 
        ' RETURNS: width of legend
        ' EFFECTS: 
        ' INTERNALS:
        '   CONSTS:
        '   VARS:
        '
        ' HISTORY:
        '   Jun-08-2004     Initial coding
        '
        '********************************************************************************************/

        Dim lngI As Integer
        Dim lngN As Integer

        ' With more than one chart in m_Charts, the widest caption among them is used. Otherwise
        ' only this control's own captions are measured.
        If m_Charts.Count > 1 Then
            For lngI = 1 To m_Charts.Count
                lngN = m_intLegendMaxWidthOneChart(m_Charts.Item(lngI))
                If lngN > m_intLegendMaxWidth Then m_intLegendMaxWidth = lngN
            Next lngI
        Else
            ' A single-chart composition falls through to this branch too, so the lone entry of
            ' m_Charts is not measured.
            m_intLegendMaxWidth = m_intLegendMaxWidthOneChart(Me)
        End If

    End Function

    ''' <summary>
    ''' Measures the largest Y value, as text produced by CStr, in the values font. The Single width
    ''' is converted to the Integer result on return.
    ''' </summary>
    Protected Function m_intValuesMaxWidth() As Integer
        '/*******************************************************************************************
        '';m_intValuesMaxWidth
        '
        ' PURPOSE: Width of the maximum Y value written with the values font
        ' PARAMETERS: 
        ' RETURNS: width of the value
        ' EFFECTS: none
        ' INTERNALS:
        '   CONSTS:
        '   VARS:
        '
        ' HISTORY:
        '   Jun-16-2004     Initial coding
        '
        '********************************************************************************************/
        Return _g.MeasureString(CStr(m_dblSeriesMaxY), m_ValuesFont).Width
    End Function

#End Region

#Region " Drawing DataTable "

    ''' <summary>
    ''' The data table column width for one chart is the widest of three texts in the data table
    ''' font: its item captions (when they apply), its maximum Y and its minimum Y, both formatted
    ''' with m_strValuesFormat.
    ''' </summary>
    <Description("Calcula el ancho máximo de los items en el datatable (composición)")> _
    Private Function m_intDatatableItemsMaxWidthOneChart(ByVal chart As Super2d3dGraph) As Integer
        Dim lngI As Long, lngW, lngX As Long
        Dim size1 As SizeF

        ' Whether item captions are measured is decided by this control's own flags and style, not
        ' the given chart's, so the same choice applies to every chart.
        If m_blnItemsLegend Or m_blnIsPie() Or m_lngStyle = STYLE2D3D.STYLE2D_GANTT Then
            'Check legend width
            For lngI = 0 To UBound(chart.ItemsLegend)
                size1 = _g.MeasureString(chart.m_arrItemsLegend(lngI), Me.m_DataTableFont)
                lngX = CLng(size1.Width)
                If lngX > lngW Then lngW = lngX
            Next lngI
        End If

        'Check width of series values
        lngI = System.Math.Max(CSng(lngW), _g.MeasureString(chart.SeriesMaxY.ToString(Me.m_strValuesFormat), Me.m_DataTableFont).Width)
        ' The minimum is measured separately, since a formatted negative value can be wider than
        ' the maximum.
        size1 = _g.MeasureString(chart.SeriesMinY.ToString(Me.m_strValuesFormat), Me.m_DataTableFont)
        ' The Long held in lngI is the wider of the captions and the maximum value. The final
        ' result is the larger of that and the minimum's width.
        m_intDatatableItemsMaxWidthOneChart = CInt(System.Math.Max(CSng(lngI), size1.Width))

    End Function

    ''' <summary>
    ''' Takes the widest data table cell over the charts, then widens it for any extra row values.
    ''' </summary>
    Private Function m_intDataTableItemsMaxWidth() As Integer
        Dim lngI As Integer
        Dim lngN As Integer
        Dim lngW As Integer

        ' This follows the same single-or-many choice as m_intLegendMaxWidth.
        If m_Charts.Count > 1 Then
            For lngI = 1 To m_Charts.Count
                lngN = m_intDatatableItemsMaxWidthOneChart(m_Charts.Item(lngI))
                If lngN > m_intDataTableItemsMaxWidth Then m_intDataTableItemsMaxWidth = lngN
            Next lngI
        Else
            m_intDataTableItemsMaxWidth = m_intDatatableItemsMaxWidthOneChart(Me)
        End If

        'Check width of DataTable additional rows
        If Not m_DataTableAdditionalRowValues Is Nothing Then
            ' The loop runs from 1 to Length and reads index lngI - 1 to cover the zero-based
            ' array.
            For lngI = 1 To m_DataTableAdditionalRowValues.Length
                lngW = CInt(_g.MeasureString(m_DataTableAdditionalRowValues(lngI - 1), m_DataTableFont).Width)
                If lngW > m_intDataTableItemsMaxWidth Then m_intDataTableItemsMaxWidth = lngW
            Next lngI
        End If

    End Function

    ''' <summary>
    ''' Returns the widest series caption of the given chart, measured in the data table font, with
    ''' no extra pixel added.
    ''' </summary>
    <Description("Calcula el ancho máximo de la leyenda para la gráfica indicada (composición)")> _
    Private Function m_intDatatableLegendMaxWidthOneChart(ByVal chart As Super2d3dGraph) As Integer
        Dim lngI As Long, lngW, lngX As Long

        For lngI = 0 To UBound(chart.SeriesLegend)
            lngX = CLng(_g.MeasureString(chart.SeriesLegend(lngI), m_DataTableFont).Width)
            If lngX > lngW Then lngW = lngX
        Next lngI
        ' If every caption is empty this returns 0.
        Return lngW

    End Function

    ''' <summary>
    ''' Returns the width of the data table's caption column: the widest series caption over the
    ''' charts, or the extra row title if that is wider.
    ''' </summary>
    Private Function m_intDatatableLegendMaxWidth() As Integer
        Dim lngI As Integer
        Dim lngN As Integer
        Dim lngW As Integer

        ' This uses the same rule as the other width helpers: the maximum over m_Charts when there
        ' is more than one chart, otherwise this control.
        If m_Charts.Count > 1 Then
            For lngI = 1 To m_Charts.Count
                lngN = m_intDatatableLegendMaxWidthOneChart(m_Charts.Item(lngI))
                If lngN > m_intDatatableLegendMaxWidth Then m_intDatatableLegendMaxWidth = lngN
            Next lngI
        Else
            m_intDatatableLegendMaxWidth = m_intDatatableLegendMaxWidthOneChart(Me)
        End If

        'Add width of DataTable additional row title
        If Me.m_DataTableAdditionalRowTitle <> "" Then
            ' The extra row title sits in the same caption column, so it can widen it.
            lngW = CInt(_g.MeasureString(m_DataTableAdditionalRowTitle, m_DataTableFont).Width)
            If lngW > m_intDatatableLegendMaxWidth Then m_intDatatableLegendMaxWidth = lngW
        End If

    End Function

#End Region

End Class
