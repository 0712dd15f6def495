''' <summary>
''' The least-squares line y = Intercept + Slope * x of one series.
''' </summary>
Public Class Trendline
    Public Slope As Double
    Public Intercept As Double
End Class

Public Class Statistics
    ''' <summary>
    ''' Fits a line to a series: plain numbers are taken at x = 0, 1, 2...; array points as {x, y}.
    ''' Missing (Nothing) points are skipped.
    ''' </summary>
    Public Shared Function CalculateLinearRegression2D(ByVal serie As ArrayList) As Trendline
        Dim n, sx, sy, sxx, sxy As Double
        Dim x, y As Double
        For i As Integer = 0 To serie.Count - 1
            If serie(i) Is Nothing Then Continue For
            If IsArray(serie(i)) Then
                x = CDbl(serie(i)(0)) : y = CDbl(serie(i)(1))
            Else
                x = i : y = CDbl(serie(i))
            End If
            n += 1 : sx += x : sy += y : sxx += x * x : sxy += x * y
        Next
        Dim t As New Trendline
        If n * sxx - sx * sx <> 0 Then t.Slope = (n * sxy - sx * sy) / (n * sxx - sx * sx)
        If n > 0 Then t.Intercept = (sy - t.Slope * sx) / n
        Return t
    End Function
End Class
