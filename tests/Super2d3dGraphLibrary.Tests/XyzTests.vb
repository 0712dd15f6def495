Imports System.Reflection
Imports System.Windows.Forms

Public Class XyzTests
    ''' <summary>
    ''' Builds a chart that redraws only on explicit RefreshChart calls. It hides the legend, values
    ''' and data table and makes the walls transparent, so the green pixel counts in the tests come
    ''' from the plotted surface, lines or bars.
    ''' </summary>
    Private Shared Function NewChart(ByVal style As STYLE2D3D) As Super2d3dGraph
        Dim chart As New Super2d3dGraph
        chart.AutoRefresh = False
        chart.Style = style
        chart.ShowLegend = False
        chart.ShowValues = False
        chart.ShowDataTable = False
        chart.WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT
        chart.SurfaceBrushStyle = New SolidBrush(ChartTests.Green)
        Return chart
    End Function

    ''' <summary>
    ''' Reads the private m_rectChart rectangle and passes it to the private m_transformToXY by
    ''' reflection. The coordinates go in the order z, y, x, not x, y, z.
    ''' </summary>
    Private Shared Function Project(ByVal chart As Super2d3dGraph, ByVal z As Single, ByVal y As Single, ByVal x As Single) As PointF
        Dim r As Rectangle = CType(GetType(Super2d3dGraph).GetField("m_rectChart", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(chart), Rectangle)
        Return CType(GetType(Super2d3dGraph).GetMethod("m_transformToXY", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(chart, New Object() {r, z, y, x}), PointF)
    End Function

    <Fact>
    Public Sub SurfaceFromGridDataSourceTakesXZFromHeadersAndYFromCells()
        Dim grid As New DataGridView
        grid.AllowUserToAddRows = False
        For Each x As String In {"1", "2", "3"}
            grid.Columns.Add("c" & x, x)
        Next
        For Each z As Integer In {10, 20, 30}
            ' Each row's header is its z, and its cells hold y for x = 1, 2, 3. For z = 20 the row
            ' is 10, 14, 18.
            Dim i As Integer = grid.Rows.Add(0.5 * z, 0.7 * z, 0.9 * z)
            grid.Rows(i).HeaderCell.Value = CStr(z)
        Next
        Dim chart As Super2d3dGraph = NewChart(STYLE2D3D.STYLE3D_XYZ_SURFACE)
        chart.DataSource = grid
        chart.DataSourceMode = DATASOURCE_SCHEME.XZ_HEADERS_Y_CELLS
        chart.RefreshChart()
        ' Series index 1 is the z = 20 row, and point index 1 is its x = 2 column. The point is
        ' therefore {x, y, z} = {2, 0.7 * 20, 20}.
        Assert.Equal(New Double() {2, 14, 20}, CType(chart.Series(1)(1), Double()))
        Assert.True(ChartTests.GreenPixels(chart) > 300)
        ' A hue gradient from green to green keeps the surface green.
        chart.SurfaceGradientType = SURFACE_GRADIENT_TYPE.TWO_COLORS_HUE_GRADIENT
        ' Hue 120 with saturation 0.5 and brightness 1 is a green in HSB terms.
        chart.SurfaceGradientHueStart = New HsbColorUtil(120, 0.5, 1)
        chart.SurfaceGradientHueEnd = New HsbColorUtil(120, 0.5, 1)
        chart.RefreshChart()
        Assert.True(ChartTests.GreenPixels(chart) > 300)
    End Sub

    <Fact>
    Public Sub MeshFromSeriesFactoryPointsDrawsInTheLineColour()
        Dim sf As New SeriesFactory
        ' Makes three series at z = 0, 1 and 2, each with four points at x = 0..3 and y = x * z.
        ' NewSerie runs only before the second and third series, because the first points go into
        ' the factory's starting series.
        For z As Integer = 0 To 2
            If z > 0 Then sf.NewSerie()
            For x As Integer = 0 To 3
                sf.AddPoint(x, x * z, z)
            Next
        Next
        Dim chart As Super2d3dGraph = NewChart(STYLE2D3D.STYLE3D_XYZ_MESH)
        sf.ApplyTo(chart)
        ' A mesh is drawn with the series lines, so a 3-pixel green pen should give well over 100
        ' green pixels.
        chart.SetAllSeriesLineStyle(New Pen(ChartTests.Green, 3))
        chart.RefreshChart()
        Assert.True(ChartTests.GreenPixels(chart) > 100)
    End Sub

    <Fact>
    Public Sub RotationMovesThePictureAndTheProjection()
        Dim sf As New SeriesFactory
        ' The two points span 0 to 1 on every axis, which gives the scatter a non-empty range.
        sf.AddPoint(0, 0, 0) : sf.AddPoint(1, 1, 1)
        Dim chart As Super2d3dGraph = NewChart(STYLE2D3D.STYLE3D_XYZ_SCATTER)
        sf.ApplyTo(chart)
        chart.RefreshChart()
        Dim before As PointF = Project(chart, 0, 0, 0)
        ' Only the Y axis angle changes, by 0.5, and RefreshChart runs again before projecting.
        chart.YAxisAngle = chart.YAxisAngle + 0.5!
        chart.RefreshChart()
        Assert.NotEqual(before, Project(chart, 0, 0, 0))
    End Sub

    <Fact>
    Public Sub ProjectionKeepsTheCentreAndFacesTheFrontWhenNotTurned()
        Dim sf As New SeriesFactory
        sf.AddPoint(0, 0, 0) : sf.AddPoint(1, 1, 1)
        Dim chart As Super2d3dGraph = NewChart(STYLE2D3D.STYLE3D_XYZ_SCATTER)
        sf.ApplyTo(chart)
        chart.RefreshChart()
        Dim r As Rectangle = chart.ChartInnerRectangle
        ' The centre of the box stays at the centre of the plot, however the box is turned.
        Dim centre As PointF = Project(chart, r.Width / 2.0!, r.Height / 2.0!, r.Width / 2.0!)
        Assert.InRange(centre.X, r.Left + r.Width / 2.0! - 1, r.Left + r.Width / 2.0! + 1)
        Assert.InRange(centre.Y, r.Top + r.Height / 2.0! - 1, r.Top + r.Height / 2.0! + 1)
        ' Not turned, depth does not move a point, higher values are drawn higher and X runs right.
        chart.XAxisAngle = 0 : chart.YAxisAngle = 0
        chart.RefreshChart()
        ' With both angles at zero, depth 0 and depth r.Width must land on the same screen point.
        Assert.Equal(Project(chart, 0, 10, 20), Project(chart, r.Width, 10, 20))
        ' Screen Y grows downward, so a higher value has a smaller Y.
        Assert.True(Project(chart, 0, 20, 0).Y < Project(chart, 0, 10, 0).Y)
        Assert.True(Project(chart, 0, 0, 20).X > Project(chart, 0, 0, 10).X)
    End Sub

    <Theory>
    <InlineData(STYLE2D3D.STYLE2D_BAR)>
    <InlineData(STYLE2D3D.STYLE2D_HORIZONTAL_BAR)>
    Public Sub ZoomNarrowsTheDrawnScaleAndRestoreReturns(ByVal style As STYLE2D3D)
        Dim chart As Super2d3dGraph = NewChart(style)
        ' The one series runs from 0 to 40. At zoom factor 2 the span halves to 20 around the
        ' centre 20, giving a scale of 10 to 30.
        chart.Series = New ArrayList() {New ArrayList(New Object() {0.0, 40.0, 20.0})}
        chart.ShowSolidColors = True
        chart.SeriesColor = New Color() {ChartTests.Green}
        chart.RefreshChart()
        ' Turned on after the first draw, as the menu and the example do.
        chart.ZoomEnabled = True
        chart.ZoomMode = ZOOM_MODE.YAXIS_ONLY
        Dim drawn As Single() = Nothing
        ' Records the scale seen at the start of every paint, so the last entry shows what the
        ' most recent frame drew.
        AddHandler chart.BeginPaint, Sub(g As CustomGraphics) drawn = {chart.YAxisScaleMinimum, chart.YAxisScaleMaximum}
        chart.ZoomFactor = 2
        Dim t As Date = Now.AddSeconds(5)
        ' Pumps messages so the zoom timer can step the factor toward 2. It gives up after five
        ' seconds so the test cannot hang.
        While Math.Abs(chart.ZoomFactor - 2) > 0.05 And Now < t
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
        ' The zoom timer's frames draw the narrowed scale.
        Assert.InRange(drawn(0), 9.5!, 10.5!)
        Assert.InRange(drawn(1), 29.5!, 30.5!)
        ' The bars cut by the narrowed scale stay inside the plot.
        Graphics.FromImage(chart.Image).FillRectangle(Brushes.White, Rectangle.Inflate(chart.ChartInnerRectangle, 2, 2))
        Assert.Equal(0, ChartTests.GreenPixels(chart))
        ' Outside drawing the full scale stays.
        Assert.Equal(40.0!, chart.YAxisScaleMaximum)
        chart.ZoomRestore()
        Assert.Equal(1.0!, chart.ZoomFactor)
        ' Restoring redraws at factor 1, so the last recorded frame shows the full 0 to 40 scale.
        Assert.Equal({0.0!, 40.0!}, drawn)
    End Sub
End Class
