Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' The helpers are shared across both parts of this partial class. Draw, Values, GreenPixels, Field
''' and Captions are defined here, and CountPixels, IsGreen, IsBlue and Entry in the other part.
''' </summary>
Public Class ChartTests
    ''' <summary>
    ''' Every test series is drawn in this colour, and IsGreen is tuned to accept it.
    ''' </summary>
    Friend Shared ReadOnly Green As Color = Color.FromArgb(0, 150, 0)

    ''' <summary>A chart of one series in plain green, solid colours, no captions, drawn once.</summary>
    Private Shared Function Draw(ByVal style As STYLE2D3D, ByVal serie As ArrayList, Optional ByVal series As Integer = 1) As Super2d3dGraph
        Dim chart As New Super2d3dGraph
        ' With AutoRefresh off, the property sets below do not redraw, so the chart is drawn once
        ' by the RefreshChart at the end.
        chart.AutoRefresh = False
        chart.Style = style
        chart.ShowSolidColors = True
        chart.ShowLegend = False
        chart.Calculation = CALCULATION.CALCULATION_NONE
        chart.WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT
        ' Every series slot holds the same ArrayList instance, so with series = 2 both series have
        ' identical values and the same colour.
        Dim data(series - 1) As ArrayList
        Dim colours(series - 1) As Color
        For i As Integer = 0 To series - 1
            data(i) = serie : colours(i) = Green
        Next
        chart.Series = data
        chart.SeriesColor = colours
        chart.SetAllSeriesLineStyle(New Pen(Green, 3))
        ' Four item labels cover the longest value list passed to this helper.
        chart.ItemsLegend = New String() {"A", "B", "C", "D"}
        chart.RefreshChart()
        Return chart
    End Function

    Friend Shared Function GreenPixels(ByVal chart As Super2d3dGraph) As Integer
        Return CountPixels(chart.Image, AddressOf IsGreen)
    End Function

    ''' <summary>
    ''' Items are taken as Object, so a test can leave a gap with Nothing among the numbers.
    ''' </summary>
    Private Shared Function Values(ParamArray items() As Object) As ArrayList
        Return New ArrayList(items)
    End Function

    <Theory>
    <InlineData(STYLE2D3D.STYLE2D_BAR)>
    <InlineData(STYLE2D3D.STYLE2D_ACUM_FIXED)>
    <InlineData(STYLE2D3D.STYLE2D_LINE)>
    <InlineData(STYLE2D3D.STYLE2D_SPLINE)>
    <InlineData(STYLE2D3D.STYLE2D_PIE)>
    <InlineData(STYLE2D3D.STYLE2D_DOUGHNUT)>
    <InlineData(STYLE2D3D.STYLE2D_STACKED_AREA)>
    <InlineData(STYLE2D3D.STYLE2D_SPLINE_AREA)>
    <InlineData(STYLE2D3D.STYLE2D_PYRAMID)>
    <InlineData(STYLE2D3D.STYLE2D_CYLINDER)>
    <InlineData(STYLE2D3D.STYLE2D_ROUNDED_BAR)>
    <InlineData(STYLE2D3D.STYLE2D_GAUGE)>
    <InlineData(STYLE2D3D.STYLE2D_HORIZONTAL_BAR)>
    <InlineData(STYLE2D3D.STYLE2D_TORNADO)>
    <InlineData(STYLE2D3D.STYLE2D_RADAR)>
    <InlineData(STYLE2D3D.STYLE3D_COLUMN)>
    <InlineData(STYLE2D3D.STYLE3D_STACKED_BAR)>
    <InlineData(STYLE2D3D.STYLE3D_CYLINDER)>
    <InlineData(STYLE2D3D.STYLE3D_PIE)>
    <InlineData(STYLE2D3D.STYLE3D_LINE)>
    <InlineData(STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA)>
    Public Sub NumberStylesDrawInTheSeriesColour(ByVal style As STYLE2D3D)
        Dim chart As Super2d3dGraph = Draw(style, Values(10.0, 30.0, 20.0, 40.0))
        ' The trial box moves on every refresh and may cover much of a thin series: the better of two draws counts.
        Dim first As Integer = GreenPixels(chart)
        chart.RefreshChart()
        ' Keeps the larger of the two counts, so one draw with the trial box over the series does
        ' not fail the style.
        Dim green As Integer = Math.Max(first, GreenPixels(chart))
        ' 100 samples is about 400 pixels of green. On failure the message names the style that
        ' fell short.
        Assert.True(green > 100, style.ToString() & " drew " & green & " green pixels")
    End Sub

    <Theory>
    <InlineData(STYLE2D3D.STYLE2D_BAR)>
    <InlineData(STYLE2D3D.STYLE2D_HORIZONTAL_BAR)>
    <InlineData(STYLE2D3D.STYLE3D_COLUMN)>
    <InlineData(STYLE2D3D.STYLE2D_RADAR)>
    Public Sub GridBackgroundImageShowsOverTheWalls(ByVal style As STYLE2D3D)
        Dim chart As Super2d3dGraph = Draw(style, Values(10.0, 30.0, 20.0, 40.0))
        ' Visible walls with a solid background give the image something to show over.
        chart.WallStyle = STYLEWALLS.STYLEWALLS_VISIBLE
        chart.WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID
        ' A small solid blue image is used. The test only needs it to cover a large area, more
        ' than 1000 samples.
        Dim image As New Bitmap(8, 8)
        Graphics.FromImage(image).Clear(Color.Blue)
        chart.GridBackgroundImage = image
        chart.RefreshChart()
        Assert.True(CountPixels(chart.Image, AddressOf IsBlue) > 1000)
        ' At 90% transparency the image only tints what lies under it.
        chart.GridBackgroundImageTransparency = 90
        chart.RefreshChart()
        Assert.True(CountPixels(chart.Image, AddressOf IsBlue) < 100)
    End Sub

    <Fact>
    Public Sub ThreeDLineOfOnePointDraws()
        ' A 3D line with a single value must still draw and yield exactly one value caption.
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE3D_LINE, Values(10.0))
        Assert.Single(Captions(chart))
    End Sub

    <Fact>
    Public Sub ThreeDColumnLabelsStandUnderTheirColumns()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE3D_COLUMN, Values(10.0, 30.0, 20.0, 40.0))
        ' The SVG export holds the item labels as text elements, which gives their x positions
        ' without reading pixels.
        Dim svg As String = chart.CreateSVG(True)
        ' Each item's label is centred on its column's caption.
        For Each vc As ValueCaption In Captions(chart)
            ' The pattern finds the first text element whose content is the item's label and
            ' captures its x attribute. Val reads the number with a dot whatever the current
            ' culture.
            Dim label As String = Regex.Match(svg, "<text x=""([\d.]+)""[^>]*>" & chart.ItemsLegend(vc.itemIndex) & "</text>").Groups(1).Value
            ' A label counts as under its column when its x lies within 2 units of the caption's
            ' hot spot x.
            Assert.InRange(CSng(Val(label)), vc.X_HotSpot - 2, vc.X_HotSpot + 2)
        Next
    End Sub

    <Fact>
    Public Sub ArrayStylesDrawInTheSeriesColour()
        Dim sf As New SeriesFactory
        ' AddPoint builds X/Y pairs, AddBubble adds a third value per point and
        ' AddHighLowOpenClose takes four, so each array style gets data of its own shape.
        sf.AddPoint(1, 10) : sf.AddPoint(2, 40) : sf.AddPoint(3, 25)
        Assert.True(GreenPixels(Draw(STYLE2D3D.STYLE2D_XY_LINE, sf.Series(0))) > 100)
        sf = New SeriesFactory
        sf.AddBubble(1, 10, 5) : sf.AddBubble(2, 40, 9) : sf.AddBubble(3, 25, 2)
        Assert.True(GreenPixels(Draw(STYLE2D3D.STYLE2D_BUBBLE, sf.Series(0))) > 100)
        sf = New SeriesFactory
        sf.AddHighLowOpenClose(40, 5, 10, 30) : sf.AddHighLowOpenClose(50, 15, 45, 20)
        Dim candles As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_CANDLESTICK, sf.Series(0))
        Assert.True(GreenPixels(candles) > 100)
        ' A three-value item among the candles is skipped; a message box would stop this draw.
        Dim mixed As New ArrayList(sf.Series(0))
        ' The inserted item has only three of the four values the other candles carry.
        mixed.Insert(0, New Double() {40, 5, 10})
        ' The draw runs on a background thread. If it stopped on a modal message box, the test
        ' would still end and the thread would not keep the process alive.
        Dim painter As New Threading.Thread(Sub()
                                                candles.ShowDataTable = False
                                                candles.Series = New ArrayList() {mixed}
                                                candles.RefreshChart()
                                            End Sub) With {.IsBackground = True}
        painter.Start()
        ' Join returns False if the draw has not finished within 30 seconds, and AndAlso then
        ' skips the pixel count.
        Assert.True(painter.Join(30000) AndAlso GreenPixels(candles) > 100)
        sf = New SeriesFactory
        ' Each task is a start date and an end date plus a third value.
        sf.AddTask(#1/1/2024#, #1/9/2024#, 0.4) : sf.AddTask(#1/5/2024#, #1/20/2024#, 0.8)
        Dim gantt As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_GANTT, sf.Series(0))
        Assert.True(GreenPixels(gantt) > 100)
    End Sub

    <Fact>
    Public Sub ResetRestoresDefaultsAndKeepsDataUnlessCleared()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_LINE, Values(1.0, 2.0))
        chart.Title = "Sales"
        ' Reset(False) puts the settings back to those of a new chart, shown by the title and the
        ' bar style, while the two values stay.
        chart.Reset(False)
        Assert.Equal(New Super2d3dGraph().Title, chart.Title)
        Assert.Equal(STYLE2D3D.STYLE2D_BAR, chart.Style)
        Assert.Equal(2, chart.Series(0).Count)
        chart.Reset(True)
        ' Reset(True) clears the data; either no series or a series of another length is accepted.
        Assert.True(chart.Series Is Nothing OrElse chart.Series(0).Count <> 2)
    End Sub

    <Fact>
    Public Sub CloneCopiesStyleAndData()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_PIE, Values(5.0, 7.0))
        chart.Title = "Share"
        ' Clone returns Object, so the copy is cast back before its style, title and second value
        ' are checked.
        Dim copy As Super2d3dGraph = CType(chart.Clone(), Super2d3dGraph)
        Assert.Equal(STYLE2D3D.STYLE2D_PIE, copy.Style)
        Assert.Equal("Share", copy.Title)
        Assert.Equal(7.0, CDbl(copy.Series(0)(1)))
    End Sub

    Private Shared Function Field(ByVal chart As Super2d3dGraph, ByVal name As String) As Object
        ' Reads a private instance field by name. If the name does not exist, GetField returns
        ' Nothing and the test fails with a null reference.
        Return GetType(Super2d3dGraph).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(chart)
    End Function

    <Fact>
    Public Sub ExtentsFollowTheScaleMode()
        ' For -5, 15 and 5, the minimum is -5, the range is 15 − (−5) = 20, and the middle is −5 +
        ' 20 / 2 = 5.
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_BAR, Values(-5.0, 15.0, 5.0))
        Assert.Equal(-5.0, CDbl(Field(chart, "m_dblSeriesMinY")))
        Assert.Equal(20.0, CDbl(Field(chart, "m_dblSeriesRangeY")))
        Assert.Equal(5.0, CDbl(Field(chart, "m_dblSeriesMiddleY")))
        ' Stacked totals add the series point by point.
        chart = Draw(STYLE2D3D.STYLE2D_ACUM_FIXED, Values(2.0, 3.0), 2)
        ' Two series of {2, 3} stack to 4 and 6 per point, so the largest total is 6.
        Assert.Equal(6.0, CDbl(Field(chart, "m_dblSeriesMaxYAcum")))
        chart.YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO
        ' Setting the series again recomputes the extents under the new mode. With 4 and 8 the
        ' minimum becomes 0, not 4.
        chart.Series = New ArrayList() {Values(4.0, 8.0)}
        Assert.Equal(0.0, CDbl(Field(chart, "m_dblSeriesMinY")))
        ' X/Y points extend the X axis.
        Dim sf As New SeriesFactory
        sf.AddPoint(-2, 1) : sf.AddPoint(6, 3)
        chart = Draw(STYLE2D3D.STYLE2D_XY, sf.Series(0))
        ' X runs from -2 to 6, a range of 8.
        Assert.Equal(8.0, CDbl(Field(chart, "m_dblSeriesRangeX")))
        ' Date-time points start the Y axis at zero in min-zero mode too.
        sf = New SeriesFactory
        sf.AddDateTimeValue(#1/1/2024#, 4) : sf.AddDateTimeValue(#1/2/2024#, 8)
        chart = Draw(STYLE2D3D.STYLE2D_XY_LINE_DATETIME, sf.Series(0))
        chart.YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO
        Assert.Equal(0.0, CDbl(Field(chart, "m_dblSeriesMinY")))
        ' A min-zero gauge reaches its largest value below the gauge maximum.
        chart = Draw(STYLE2D3D.STYLE2D_GAUGE, Values(10.0, 30.0, 20.0))
        chart.GaugesScaleMode = New SCALEMODE() {SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO}
        chart.GaugesScaleMaximum = New Single() {100}
        chart.Series = New ArrayList() {Values(10.0, 30.0, 20.0)}
        ' m_GaugesMax holds one entry per gauge. With values 10, 30 and 20 it is 30, below the
        ' configured 100.
        Assert.Equal(New Double() {30.0}, CType(Field(chart, "m_GaugesMax"), Double()))
    End Sub

    <Fact>
    Public Sub TopLineTakesTheLargestValueWhateverItsSign()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_BAR, Values(-50.0, 5.0), 2)
        ' Item by item, the top line keeps the value of largest size together with its sign. −50
        ' beats 20 and −8 beats 5, while 3 stands alone because the first series has Nothing
        ' there, giving {−50, −8, 3}.
        chart.Series = New ArrayList() {Values(-50.0, 5.0, Nothing), Values(20.0, -8.0, 3.0)}
        chart.Calculation = CALCULATION.CALCULATION_TOP_LINE
        Assert.Equal(New Double() {-50.0, -8.0, 3.0}, CType(Field(chart, "m_arrCalculation"), Double()))
        ' Array points plot their last element, which a series may leave out.
        chart.Series = New ArrayList() {New ArrayList(New Object() {New Object() {1.0, Nothing}}), New ArrayList(New Object() {New Object() {1.0, -7.0}})}
        ' Each series holds one array point. The first ends in Nothing and is skipped, so the
        ' result is the other point's last element, −7.
        Assert.Equal(New Double() {-7.0}, CType(Field(chart, "m_arrCalculation"), Double()))
    End Sub

    <Fact>
    Public Sub TopCentreLegendKeepsThePlotAboveTheBottom()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_BAR, Values(10.0, 30.0, 20.0))
        ' The bottom edge of the plot without a legend is the baseline. A legend at the top centre
        ' must not move that edge lower.
        Dim bottom As Integer = chart.ChartInnerRectangle.Bottom
        chart.ShowLegend = True
        chart.LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER
        chart.RefreshChart()
        Assert.True(chart.ChartInnerRectangle.Bottom <= bottom, chart.ChartInnerRectangle.Bottom & " below " & bottom)
    End Sub

    ''' <summary>Clicks a menu entry and answers its dialog with the text, or with its default text when Nothing.</summary>
    Private Shared Sub Answer(ByVal entry As MenuItem, ByVal text As String)
        ' A Windows Forms timer ticks on the UI thread. It can therefore still fire while the
        ' clicked entry shows its dialog modally and runs that dialog's message loop.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' The dialog is taken as the last open form that has an accept
                                   ' button; ticks before it appears do nothing.
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.AcceptButton IsNot Nothing)
                                   If dialog Is Nothing Then Return
                                   ' The timer stops at once so the same dialog is not answered
                                   ' twice.
                                   timer.Stop()
                                   ' The answer goes into the first text box found on the dialog.
                                   If text IsNot Nothing Then dialog.Controls.OfType(Of TextBox)().First().Text = text
                                   ' Clicking the accept button closes the modal dialog, which
                                   ' lets PerformClick below return.
                                   dialog.AcceptButton.PerformClick()
                               End Sub
        timer.Start()
        entry.PerformClick()
        ' The timer is disposed once PerformClick returns, whether or not a dialog was found.
        timer.Dispose()
    End Sub

    <Fact>
    Public Sub ScaleDialogsReadBackTheirDefaultAndIgnoreBadInput()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_BAR, Values(10.0, 30.0, 20.0))
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' German rules make the comma the decimal separator, so each dialog offers and reads its
        ' numbers with commas.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            For Each axis As String In {"X", "Y", "Z"}
                ' CallByName sets the limits by property name, so one loop covers the X, Y and Z
                ' properties.
                CallByName(chart, axis & "AxisScaleMinimum", CallType.Let, -0.5!)
                CallByName(chart, axis & "AxisScaleMaximum", CallType.Let, 1.5!)
                ' Taken as offered, the text gives the same limits, also where the decimal separator is a comma.
                Answer(Entry(chart.ContextMenu, "Scales", axis & " axis fixed..."), Nothing)
                Assert.Equal(-0.5!, CSng(CallByName(chart, axis & "AxisScaleMinimum", CallType.Get)))
                Assert.Equal(1.5!, CSng(CallByName(chart, axis & "AxisScaleMaximum", CallType.Get)))
                ' Text that is not two numbers leaves the limits as they were.
                For Each text As String In {"abc,10", "5,"}
                    Answer(Entry(chart.ContextMenu, "Scales", axis & " axis fixed..."), text)
                    Assert.Equal(-0.5!, CSng(CallByName(chart, axis & "AxisScaleMinimum", CallType.Get)))
                    Assert.Equal(1.5!, CSng(CallByName(chart, axis & "AxisScaleMaximum", CallType.Get)))
                Next
            Next
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    Private Shared Function Captions(ByVal chart As Super2d3dGraph) As ValueCaption()
        ' The caption list is held by a private renderer field. Its Collection is copied into an
        ' array so tests can sort and index it.
        Dim all As Collection = CType(Field(chart, "m_vcc"), ValueCaptionRenderer).ValueCaptions
        Return all.Cast(Of ValueCaption)().ToArray()
    End Function

    <Fact>
    Public Sub DateTimeLineCaptionsSitAboveRisingPointsAndBelowFallingOnes()
        Dim sf As New SeriesFactory
        Dim day As Date = #1/1/2024#
        ' The values 10, 30, 35, 20 and 50 fall on consecutive days. This makes the second point a
        ' rise from 10 and the fourth a fall from 35.
        For Each value As Double In New Double() {10, 30, 35, 20, 50}
            sf.AddDateTimeValue(day, value) : day = day.AddDays(1)
        Next
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_XY_LINE_DATETIME, sf.Series(0))
        chart.ShowValues = True
        chart.RefreshChart()
        ' Ordered by hot spot x, the captions follow the days, so index 1 is the value 30 and
        ' index 3 the value 20.
        Dim byX As ValueCaption() = Captions(chart).OrderBy(Function(c) c.X_HotSpot).ToArray()
        ' Screen Y grows downwards, so a caption above its point has a smaller Y than the hot
        ' spot.
        Assert.True(byX(1).Y < byX(1).Y_HotSpot)
        Assert.True(byX(3).Y > byX(3).Y_HotSpot)
    End Sub

    <Fact>
    Public Sub HoverOnAFixedDateTimeScaleNamesTheDateUnderThePointer()
        Dim sf As New SeriesFactory
        ' The points fall on days one, five and nine, and the fixed scale set below spans nine
        ' days from its minimum.
        sf.AddDateTimeValue(#1/1/2024#, 10) : sf.AddDateTimeValue(#1/5/2024#, 30) : sf.AddDateTimeValue(#1/9/2024#, 20)
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_XY_LINE_DATETIME, sf.Series(0))
        chart.XAxisScaleMinimumDateTime = #1/1/2024#
        chart.XAxisScaleMaximumDateTime = #1/10/2024#
        chart.XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED_DATETIME
        chart.HotSpotDateTimeFormat = "yyyy-MM-dd HH:mm:ss"
        chart.RefreshChart()
        Dim vc As ValueCaption = Captions(chart)(1)
        ' OnMouseMove is protected, so reflection raises a move over the middle point's hot spot
        ' as a real pointer would.
        Dim e As New MouseEventArgs(MouseButtons.None, 0, CInt(vc.X_HotSpot), CInt(vc.Y_HotSpot), 0)
        GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(chart, New Object() {e})
        ' The caption names the date at its own place on the scale.
        Dim shown As ValueCaption = CType(Field(chart, "m_caption"), ValueCaption)
        Dim r As Rectangle = chart.ChartInnerRectangle
        ' The expected date is nine days scaled by where the caption's x lies across the inner
        ' rectangle. At four ninths of its width, that is four days after the scale minimum.
        Dim expected As Date = #1/1/2024#.AddDays(9 * (shown.X - r.Left) / r.Width)
        ' The caption starts with the date in the set format, before ": ". It must agree with the
        ' expected date within one second.
        Dim named As Date = Date.ParseExact(shown.Caption.Split(New String() {": "}, StringSplitOptions.None)(0), "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        Assert.InRange((named - expected).TotalSeconds, -1, 1)
    End Sub

    <Fact>
    Public Sub DoughnutCaptionsShowTheShareOfTheirOwnRing()
        ' Two rings are drawn, {10, 30} and {1, 1}. The first gives 25 % and 75 % of its own
        ' total, and the second gives 50 % twice.
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE3D_DOUGHNUT, Values(10.0, 30.0), 2)
        chart.Series = New ArrayList() {Values(10.0, 30.0), Values(1.0, 1.0)}
        chart.ShowValues = True
        chart.RefreshChart()
        Dim shares As String() = Captions(chart).Select(Function(c) c.Item("")).ToArray()
        ' Exactly two captions must end with the 50 % share in the current culture's percent
        ' format. That holds only when each share is taken of its own ring's total; over all four
        ' values, a 1 would be 1 of 42.
        Assert.Equal(2, shares.Count(Function(c) c.EndsWith("(" & 0.5.ToString("p") & ")")))
    End Sub

    <Fact>
    Public Sub ValidateParametersPadsLegendsAndColours()
        Dim chart As New Super2d3dGraph
        chart.AutoRefresh = False
        chart.Series = New ArrayList() {Values(1.0, 2.0, 3.0), Values(4.0, 5.0, 6.0)}
        chart.ItemsLegend = New String() {"Jan"}
        chart.SeriesColor = New Color() {Color.Red}
        ' Each series has three values, but only one legend entry and one colour are given. The
        ' legend is padded with "Item n" names counted from 1, and the colours grow to one per
        ' series, keeping the given first colour.
        chart.ValidateParameters()
        Assert.Equal(New String() {"Jan", "Item 2", "Item 3"}, chart.ItemsLegend)
        Assert.Equal(2, chart.SeriesColor.Length)
        Assert.Equal(Color.Red, chart.SeriesColor(0))
    End Sub

    <Fact>
    Public Sub ValueClickNamesTheClickedItem()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE3D_LINE, Values(10.0, 30.0, 20.0, 40.0))
        Dim clicked As New List(Of Integer)
        ' The handler records only the item number of each click.
        AddHandler chart.ValueClick, Sub(g As CustomGraphics, serie As Integer, item As Integer) clicked.Add(item)
        ' A click on each point from left to right names the items 1 to 4.
        For Each vc As ValueCaption In Captions(chart).OrderBy(Function(c) c.X_HotSpot)
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, CInt(vc.X_HotSpot), CInt(vc.Y_HotSpot), 0)
            GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(chart, New Object() {e})
        Next
        ' One click per point from left to right gives item numbers counted from 1, in order.
        Assert.Equal(New Integer() {1, 2, 3, 4}, clicked)
    End Sub
End Class
