Imports System.CodeDom.Compiler
Imports System.Collections.Generic
Imports System.Linq
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Partial Public Class ChartTests

    ''' <summary>
    ''' Samples every second column of every second row, so a count is about a quarter of the
    ''' matching pixels. A 400 by 300 image gives at most 200 × 150 = 30000 samples, and the
    ''' thresholds in these tests count samples, not pixels. The image is copied into a Bitmap
    ''' because GetPixel is a Bitmap member. The animated GIF test selects a frame before each call
    ''' and expects the copy to show that frame.
    ''' </summary>
    Private Shared Function CountPixels(ByVal img As Image, ByVal match As Func(Of Color, Boolean)) As Integer
        Dim n As Integer
        Dim bmp As New Bitmap(img)
        For x As Integer = 0 To bmp.Width - 1 Step 2
            For y As Integer = 0 To bmp.Height - 1 Step 2
                If match(bmp.GetPixel(x, y)) Then n += 1
            Next
        Next
        Return n
    End Function

    ''' <summary>
    ''' Accepts any strong green with little red or blue, so the test colour (0, 150, 0) still
    ''' counts after shading or antialiasing shifts it a little.
    ''' </summary>
    Private Shared Function IsGreen(ByVal c As Color) As Boolean
        Return c.G > 110 And c.R < 60 And c.B < 60
    End Function

    ''' <summary>
    ''' Uses the same idea for the pure blue of the background image and of the overlaid line.
    ''' </summary>
    Private Shared Function IsBlue(ByVal c As Color) As Boolean
        Return c.B > 180 And c.R < 60 And c.G < 60
    End Function

    ''' <summary>
    ''' Walks a menu path one level at a time. Each text must equal the Text of an item directly
    ''' under the current menu, and the test fails naming the first text that is missing. The found
    ''' item becomes the menu searched next, since MenuItem derives from Menu. Returns the last item
    ''' found, or Nothing for an empty path.
    ''' </summary>
    Private Shared Function Entry(ByVal menu As Menu, ByVal ParamArray path() As String) As MenuItem
        Dim item As MenuItem = Nothing
        For Each text As String In path
            item = menu.MenuItems.Cast(Of MenuItem)().FirstOrDefault(Function(m) m.Text = text)
            Assert.True(item IsNot Nothing, text & " missing")
            menu = item
        Next
        Return item
    End Function

    <Fact>
    Public Sub MenuEntriesChangeTheChartInTheDialogLanguage()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_BAR, Values(10.0, 30.0, 20.0))
        ' PerformClick runs the entry's handler before it returns, so the chart property can be
        ' checked right after each click.
        Entry(chart.ContextMenu, "Chart type", "2D Lines").PerformClick()
        Assert.Equal(STYLE2D3D.STYLE2D_LINE, chart.Style)
        Entry(chart.ContextMenu, "Grid", "Chess pattern").PerformClick()
        Assert.Equal(STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_CHESS, chart.WallsBackStyle)
        Entry(chart.ContextMenu, "Additional calculation", "Pareto").PerformClick()
        Assert.Equal(CALCULATION.CALCULATION_PARETO, chart.Calculation)
        ' The cast-shadows entry toggles, so the value before the click is kept to check that it
        ' flips.
        Dim cast As Boolean = chart.CastShadows
        Entry(chart.ContextMenu, "Shadows", "Cast shadows").PerformClick()
        Assert.Equal(Not cast, chart.CastShadows)
        ' Smooth shadows leave the label rotation alone.
        chart.XAxisLabelsRotated90 = True
        Entry(chart.ContextMenu, "Shadows", "Smooth").PerformClick()
        Assert.True(chart.XAxisLabelsRotated90)
        ' The menu follows the language and lists the styles that take the data's points.
        chart.BuiltinDialogLanguage = LANGUAGE.LANG_SPANISH
        ' After the language switch, the entries are found only under their Spanish texts.
        Entry(chart.ContextMenu, "Paredes", "Ocultas").PerformClick()
        Assert.Equal(STYLEWALLS.STYLEWALLS_NOWALLS, chart.WallStyle)
        ' The chart-type entry of the current style carries the check mark, so the line style
        ' chosen earlier is still shown as current.
        Assert.True(Entry(chart.ContextMenu, "Tipo de gráfica", "2D Líneas").Checked)
        Dim sf As New SeriesFactory
        ' Two AddPoint calls make one series of X/Y pairs, which changes the chart types the menu
        ' offers once the series is set.
        sf.AddPoint(1, 2) : sf.AddPoint(2, 3)
        chart.BuiltinDialogLanguage = LANGUAGE.LANG_ENGLISH
        chart.Series = sf.Series
        ' This call only looks the entry up: Entry fails the test if the X/Y chart type is not
        ' listed.
        Entry(chart.ContextMenu, "Chart type", "2D X/Y")
        Assert.DoesNotContain("2D Bars", Entry(chart.ContextMenu, "Chart type").MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text))
        ' With the built-in dialog disallowed, setting the series again is expected to leave the
        ' chart with no context menu at all.
        chart.BuiltinDialogAllowed = False
        chart.Series = New ArrayList() {Values(1.0, 2.0)}
        Assert.Null(chart.ContextMenu)
    End Sub

    <Theory>
    <InlineData(CALCULATION.CALCULATION_AVERAGE)>
    <InlineData(CALCULATION.CALCULATION_AVERAGE_SPLINE)>
    <InlineData(CALCULATION.CALCULATION_TOP_LINE)>
    <InlineData(CALCULATION.CALCULATION_TOP_SPLINE)>
    <InlineData(CALCULATION.CALCULATION_PARETO)>
    Public Sub EachCalculationDrawsItsLine(ByVal calc As CALCULATION)
        ' Two identical series are drawn, both made red next, so the only green left on the image
        ' is the calculation line drawn with the thick green pen.
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_BAR, Values(10.0, 30.0, 20.0, 40.0), 2)
        chart.SeriesColor = New Color() {Color.Red, Color.Red}
        chart.SetAllSeriesLineStyle(New Pen(Color.Red))
        chart.CalculationLineStyle = New Pen(Green, 3)
        chart.Calculation = calc
        chart.RefreshChart()
        ' More than 50 sampled green points, roughly 200 pixels, count as a drawn line. On failure
        ' the message names the calculation and its count.
        Assert.True(GreenPixels(chart) > 50, calc.ToString() & " drew " & GreenPixels(chart))
    End Sub

    <Fact>
    Public Sub TrendLineFitsTheSeries()
        ' The values sit at positions 0 to 3, so the fitted line is y = 2x + 1, with 1, 3, 5 and 7
        ' lying exactly on it. Slope and intercept must match to six decimal places.
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_LINE, Values(1.0, 3.0, 5.0, 7.0))
        Assert.Equal(2.0, chart.CalculationTrendLine(0).Slope, 6)
        Assert.Equal(1.0, chart.CalculationTrendLine(0).Intercept, 6)
    End Sub

    <Fact>
    Public Sub SvgHoldsTheChartShapes()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_DOUGHNUT, Values(10.0, 30.0, 20.0))
        chart.Title = "Shares"
        Dim svg As String = chart.CreateSVG(True)
        Assert.StartsWith("<?xml", svg)
        ' The view box starts at the origin and is as wide as the control, so the drawing keeps
        ' the chart's pixel coordinates.
        Assert.Contains("viewBox=""0 0 " & chart.Width, svg)
        Assert.Contains(">Shares", svg)
        ' One filled ring segment per value.
        Assert.True(svg.Split(New String() {"<path style=""fill-rule"}, StringSplitOptions.None).Length > 3)
        Assert.EndsWith("</svg>", svg)
    End Sub

    <Fact>
    Public Sub AnimatedGifHasOneGrowingFramePerStep()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_BAR, Values(10.0, 30.0, 20.0, 40.0))
        ' The test expects a first argument of 4 to give five frames. It reads the green of the
        ' bars from frames 0, 2 and 4.
        Dim gif As Image = chart.CreateAnimatedGIF(4, 10, True, STYLEANIMATION.STYLEANIMATION_RISE)
        Assert.Equal(5, gif.GetFrameCount(FrameDimension.Time))
        Dim bars As New List(Of Integer)
        For i As Integer = 0 To 4
            gif.SelectActiveFrame(FrameDimension.Time, i)
            bars.Add(CountPixels(gif, AddressOf IsGreen))
        Next
        ' With the rise animation, the bars must grow from frame to frame, so the green count must
        ' increase strictly. The message lists all five counts.
        Assert.True(bars(0) < bars(2) And bars(2) < bars(4), String.Join(",", bars))
    End Sub

    <Fact>
    Public Sub SettingsTakenFromOneChartMakeAnotherLookTheSame()
        Dim source As New Super2d3dGraph
        source.AutoRefresh = False
        source.SampleChart(3)
        ' The title mixes accented, currency and emoji characters, the last one a surrogate pair,
        ' so the settings string must carry text outside plain ASCII.
        source.Title = "Año € 😀"
        source.TitleFont = New Font(FontFamily.GenericSerif, 15)
        ' A chart holding the same data takes the look and keeps its data.
        Dim target As New Super2d3dGraph
        target.AutoRefresh = False
        Dim data() As ArrayList = source.Series
        target.Series = data
        target.SettingsFromString = source.Settings().GetSettings()
        ' Comparing the two serialised strings checks every stored setting at once, not only the
        ' title and font asserted below.
        Assert.Equal(source.Settings().GetSettings(), target.Settings().GetSettings())
        Assert.Equal(FontFamily.GenericSerif.Name, target.TitleFont.Name)
        Assert.Equal("Año € 😀", target.Title)
        ' The look is taken without touching the data: the target still holds the very array
        ' instance it was given.
        Assert.Same(data, target.Series)
        ' With the data: X/Y points come back as points.
        Dim sf As New SeriesFactory
        sf.AddPoint(1.5, 2) : sf.AddPoint(3, -4)
        source.Style = STYLE2D3D.STYLE2D_XY
        source.Series = sf.Series
        ' Here the settings string is expected to carry the series too. The second X/Y point must
        ' come back as the pair {3, -4}, together with the X/Y style.
        target.Settings().Apply(source.Settings().GetSettings(False), False)
        Assert.Equal(New Double() {3, -4}, target.Series(0)(1))
        Assert.Equal(STYLE2D3D.STYLE2D_XY, target.Style)
        ' A saved Size is read back as a Size.
        Dim apply As Reflection.MethodInfo = GetType(SettingsFactory).GetMethod("m_Apply", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        apply.Invoke(target.Settings(), New Object() {"<settings><Size type=""Size"" width=""300"" height=""200"" /></settings>", False})
        Assert.Equal(New Size(300, 200), target.Size)
    End Sub

    <Fact>
    Public Sub SettingsReadTheSameUnderADecimalCommaCulture()
        Dim chart As New Super2d3dGraph
        chart.AutoRefresh = False
        chart.TitleFont = New Font(FontFamily.GenericSerif, 8.25F)
        chart.SeriesLineStyle = New Pen() {New Pen(Color.Red, 1.5F)}
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' The settings are written under the invariant culture, so 8.25 and 1.5 are stored
            ' with a dot.
            Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
            Dim settings As String = chart.Settings().GetSettings()
            ' Under German rules the comma is the decimal separator, yet reading the same string
            ' must still give 8.25 and 1.5.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            chart.SettingsFromString = settings
            Assert.Equal(8.25F, chart.TitleFont.Size)
            Assert.Equal(1.5F, chart.SeriesLineStyle(0).Width)
        Finally
            ' The culture is restored in Finally, so a failed assert does not leave later tests on
            ' this thread under German rules.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub GeneratedCSharpCompilesAgainstTheLibrary()
        Dim chart As New Super2d3dGraph
        chart.AutoRefresh = False
        chart.SampleChart(3)
        chart.ShowLegend = Not chart.ShowLegend
        chart.Thickness = 0.35
        ' Switching to a date-time X/Y style and calling SampleData gives data of that kind, so
        ' the generated code is expected to add date-time values.
        chart.Style = STYLE2D3D.STYLE2D_XY_DATETIME
        chart.SampleData()
        chart.XAxisScaleMinimumDateTime = New DateTime(2027, 3, 13, 14, 5, 9)
        chart.ItemColors = New ArrayList() {New ArrayList(New Color() {Color.Red})}
        Dim code As String = chart.Settings().GetCode(CODE_LANGUAGE.CSHARP)
        Assert.Contains("sf.AddDateTimeValue(new DateTime(", code)
        Assert.Contains("chart.XAxisScaleMinimumDateTime =new DateTime(2027, 3, 13, 14, 5, 9);", code)
        ' -65536 is Color.Red as a signed ARGB integer, so the item colour is written as a number
        ' rather than a colour name.
        Assert.Contains("chart.ItemColors[0].Add(Color.FromArgb(-65536));", code)
        Assert.Contains(".Add", chart.Settings().GetCode(CODE_LANGUAGE.VBNET))
        ' The VB.NET code writes the same minimum as a date literal in month/day/year order.
        Assert.Contains(".XAxisScaleMinimumDateTime =#3/13/2027 14:05:09#", chart.Settings().GetCode(CODE_LANGUAGE.VBNET))
        ' X/Y line points are written as points, and the code rebuilds them.
        Dim sf As New SeriesFactory
        sf.AddPoint(1.5, 2) : sf.AddPoint(3, -4)
        Dim xy As New Super2d3dGraph
        xy.AutoRefresh = False
        xy.Style = STYLE2D3D.STYLE2D_XY_LINE
        xy.Series = sf.Series
        Dim xyCode As String = xy.Settings().GetCode(CODE_LANGUAGE.CSHARP)
        ' The generated statements become the bodies of two methods in one class. Run is only
        ' compiled, while RunXY is public so it can be invoked after compiling.
        Dim source As String = "using System; using System.Drawing; using System.Collections; using Super2d3dGraphLibrary;" &
            "public class Generated { static void Run(Super2d3dGraph chart) {" & code & "} public static void RunXY(Super2d3dGraph chart) {" & xyCode & "} }"
        ' The references cover the namespaces in the using lines plus the library assembly itself,
        ' located through the chart type.
        Dim options As New CompilerParameters(New String() {"System.dll", "System.Drawing.dll", "System.Windows.Forms.dll", GetType(Super2d3dGraph).Assembly.Location})
        Dim result As CompilerResults = CodeDomProvider.CreateProvider("CSharp").CompileAssemblyFromSource(options, source)
        ' On failure, the message lists every compiler error followed by both generated code
        ' blocks.
        Assert.True(result.Errors.Count = 0, String.Join(vbLf, result.Errors.Cast(Of CompilerError)().Select(Function(e) e.ErrorText)) & vbLf & code & xyCode)
        Dim rebuilt As New Super2d3dGraph
        ' RunXY is static, so Invoke takes Nothing as the target and the new chart as its one
        ' argument. The chart it fills must end with the X/Y line style and the same second point.
        result.CompiledAssembly.GetType("Generated").GetMethod("RunXY").Invoke(Nothing, New Object() {rebuilt})
        Assert.Equal(STYLE2D3D.STYLE2D_XY_LINE, rebuilt.Style)
        Assert.Equal(New Double() {3, -4}, rebuilt.Series(0)(1))
    End Sub

    <Fact>
    Public Sub CompositeChartsDrawOverlaid()
        Dim chart As Super2d3dGraph = Draw(STYLE2D3D.STYLE2D_BAR, Values(10.0, 30.0, 20.0, 40.0))
        ' ChartAddNew adds a second chart drawn over the first. The test addresses it as index 2
        ' and removes it with the same index.
        chart.ChartAddNew()
        Dim line As Super2d3dGraph = chart.ChartItem(2)
        line.Style = STYLE2D3D.STYLE2D_LINE
        line.Series = New ArrayList() {Values(35.0, 5.0, 25.0, 15.0)}
        line.SeriesColor = New Color() {Color.Blue}
        line.SetAllSeriesLineStyle(New Pen(Color.Blue, 3))
        line.ShowSolidColors = True
        chart.RefreshChart()
        ' The green bars of the first chart and the blue line of the added chart must both show on
        ' the one image.
        Assert.True(GreenPixels(chart) > 100)
        Assert.True(CountPixels(chart.Image, AddressOf IsBlue) > 30)
        chart.ChartRemove(2)
        chart.RefreshChart()
        Assert.Equal(1, chart.ChartCount())
        ' After removal only one chart is left, and the blue line is gone apart from fewer than
        ' ten stray samples.
        Assert.True(CountPixels(chart.Image, AddressOf IsBlue) < 10)
    End Sub
End Class
