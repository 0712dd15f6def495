' The chart control's example: a window showing the library's sample chart in the style named
' on the command line (a STYLE2D3D name, e.g. STYLE2D_BAR); with a file name after it, saves
' the chart and exits: as SVG text for a .svg name, as an animated GIF for a .gif name, else as
' PNG.
Module Program
    Sub Main(ByVal args As String())
        Dim chart As New Super2d3dGraph
        chart.Dock = DockStyle.Fill
        chart.SampleChart(2)
        chart.AutoRefresh = False
        If args.Length > 0 Then
            chart.Style = CType([Enum].Parse(GetType(STYLE2D3D), args(0), True), STYLE2D3D)
            If chart.Style = STYLE2D3D.STYLE2D_GANTT Then
                ' The sample data has no Gantt tasks: three tasks of a week each.
                Dim sf As New SeriesFactory
                For i As Integer = 0 To 2
                    sf.AddTask(Date.Today.AddDays(i * 5), Date.Today.AddDays(i * 5 + 7), 0.3 * (i + 1))
                Next
                chart.ItemsLegend = New String() {"Task 1", "Task 2", "Task 3"}
                sf.ApplyTo(chart)
            Else
                chart.SampleData()
            End If
            chart.Title = args(0)
            chart.ShowLegend = True
        End If
        chart.RefreshChart()
        If args.Length > 1 Then
            Select Case IO.Path.GetExtension(args(1)).ToLowerInvariant()
                Case ".svg" : IO.File.WriteAllText(args(1), chart.CreateSVG(True))
                Case ".gif" : chart.CreateAnimatedGIF(10, 10, True, STYLEANIMATION.STYLEANIMATION_RISE).Save(args(1), Imaging.ImageFormat.Gif)
                Case Else : chart.Image.Save(args(1), Imaging.ImageFormat.Png)
            End Select
            Return
        End If
        ' In the window the wheel zooms and a drag pans; on X/Y/Z charts a drag turns the box.
        chart.ZoomEnabled = True
        Dim frm As New Form
        frm.Text = "Super2d3dGraph"
        frm.ClientSize = New Size(800, 600)
        frm.Controls.Add(chart)
        Application.Run(frm)
    End Sub
End Module
