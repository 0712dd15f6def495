''' <summary>
''' Builds the Series array a chart draws: one ArrayList per series, each item a number or an
''' array point in the layout the chart style reads ({x, y}, {x, y, size}, {x, y, z}...).
''' </summary>
Public Class SeriesFactory
    Private m_series As New List(Of ArrayList)

    Public Sub New()
        NewSerie()
    End Sub

    Public ReadOnly Property Series() As ArrayList()
        Get
            Return m_series.ToArray()
        End Get
    End Property

    ''' <summary>Starts a new series; the following points go to it.</summary>
    Public Sub NewSerie()
        m_series.Add(New ArrayList)
    End Sub

    Private Sub m_Add(ByVal item As Object)
        m_series(m_series.Count - 1).Add(item)
    End Sub

    Public Sub AddValue(ByVal value As Double)
        m_Add(value)
    End Sub

    Public Sub AddPoint(ByVal x As Double, ByVal y As Double)
        m_Add(New Double() {x, y})
    End Sub

    ''' <summary>An (x, y, z) point, or an X/Y point with its deviation.</summary>
    Public Sub AddPoint(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        m_Add(New Double() {x, y, z})
    End Sub

    Public Sub AddBubble(ByVal x As Double, ByVal y As Double, ByVal size As Double)
        m_Add(New Double() {x, y, size})
    End Sub

    Public Sub AddHighLowOpenClose(ByVal high As Double, ByVal low As Double, ByVal open As Double, ByVal close As Double)
        m_Add(New Double() {high, low, open, close})
    End Sub

    Public Sub AddHighLowClose(ByVal high As Double, ByVal low As Double, ByVal close As Double)
        m_Add(New Double() {high, low, close})
    End Sub

    Public Sub AddHighLow(ByVal high As Double, ByVal low As Double)
        m_Add(New Double() {high, low})
    End Sub

    Public Sub AddTask(ByVal startDate As Date, ByVal endDate As Date, ByVal progress As Double)
        m_Add(New Object() {startDate, endDate, progress})
    End Sub

    Public Sub AddDateTimeValue(ByVal x As Date, ByVal y As Double)
        m_Add(New Object() {x, y})
    End Sub

    Public Delegate Function SurfaceFunction(ByVal x As Single, ByVal z As Single) As Single

    ''' <summary>
    ''' Samples y = f(x, z) on a grid: one series per z, from zFrom to zTo, each holding the (x, y,
    ''' z) points from xFrom to xTo, as the mesh and surface styles pair neighbouring series.
    ''' </summary>
    Public Sub AddPoints(ByVal xFrom As Single, ByVal xTo As Single, ByVal xStep As Single, ByVal zFrom As Single, ByVal zTo As Single, ByVal zStep As Single, ByVal f As SurfaceFunction)
        Dim nx As Integer = CInt(Math.Floor((xTo - xFrom) / xStep + 0.000001))
        Dim nz As Integer = CInt(Math.Floor((zTo - zFrom) / zStep + 0.000001))
        For j As Integer = 0 To nz
            If m_series(m_series.Count - 1).Count > 0 Then NewSerie()
            Dim z As Single = zFrom + j * zStep
            For i As Integer = 0 To nx
                Dim x As Single = xFrom + i * xStep
                AddPoint(x, f(x, z), z)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Turns the (x, y, z) points of the first series into a triangle mesh over the x/z plane
    ''' (Delaunay), stored as consecutive triples of points, as the triangle surface reads them.
    ''' </summary>
    Public Sub GenerateMesh()
        Dim pts As New List(Of Double())
        For Each o As Object In m_series(0)
            If IsArray(o) Then pts.Add(New Double() {CDbl(o(0)), CDbl(o(1)), CDbl(o(2))})
        Next
        Dim n As Integer = pts.Count
        If n < 3 Then Exit Sub
        Dim minX, minZ, maxX, maxZ As Double
        minX = Double.MaxValue : minZ = Double.MaxValue : maxX = Double.MinValue : maxZ = Double.MinValue
        For Each p As Double() In pts
            minX = Math.Min(minX, p(0)) : maxX = Math.Max(maxX, p(0))
            minZ = Math.Min(minZ, p(2)) : maxZ = Math.Max(maxZ, p(2))
        Next
        ' A triangle around every point starts the mesh; its corners are dropped at the end.
        Dim d As Double = Math.Max(Math.Max(maxX - minX, maxZ - minZ), 1) * 20
        pts.Add(New Double() {minX - d, 0, minZ - d})
        pts.Add(New Double() {maxX + d, 0, minZ - d})
        pts.Add(New Double() {(minX + maxX) / 2, 0, maxZ + d})
        Dim tris As New List(Of Integer()) From {New Integer() {n, n + 1, n + 2}}
        For i As Integer = 0 To n - 1
            Dim edges As New List(Of Integer())
            For k As Integer = tris.Count - 1 To 0 Step -1
                If m_InCircle(pts, tris(k), pts(i)) Then
                    For e As Integer = 0 To 2
                        Dim a As Integer = tris(k)(e), b As Integer = tris(k)((e + 1) Mod 3)
                        Dim shared_ As Integer = edges.FindIndex(Function(ed) ed(0) = b And ed(1) = a)
                        If shared_ >= 0 Then edges.RemoveAt(shared_) Else edges.Add(New Integer() {a, b})
                    Next
                    tris.RemoveAt(k)
                End If
            Next
            For Each ed As Integer() In edges
                tris.Add(New Integer() {ed(0), ed(1), i})
            Next
        Next
        Dim mesh As New ArrayList
        For Each t As Integer() In tris
            If t(0) < n And t(1) < n And t(2) < n Then
                ' Clockwise over x/z, as the quads of rows and columns in ascending order run, so
                ' the triangle surface shows the same side of the data the quad surface shows.
                mesh.Add(pts(t(0))) : mesh.Add(pts(t(2))) : mesh.Add(pts(t(1)))
            End If
        Next
        m_series(0) = mesh
    End Sub

    Private Shared Function m_InCircle(ByVal pts As List(Of Double()), ByVal t As Integer(), ByVal p As Double()) As Boolean
        Dim ax As Double = pts(t(0))(0) - p(0), az As Double = pts(t(0))(2) - p(2)
        Dim bx As Double = pts(t(1))(0) - p(0), bz As Double = pts(t(1))(2) - p(2)
        Dim cx As Double = pts(t(2))(0) - p(0), cz As Double = pts(t(2))(2) - p(2)
        Dim det As Double = (ax * ax + az * az) * (bx * cz - cx * bz) - (bx * bx + bz * bz) * (ax * cz - cx * az) + (cx * cx + cz * cz) * (ax * bz - bx * az)
        Dim orient As Double = (bx - ax) * (cz - az) - (bz - az) * (cx - ax)
        Return det * Math.Sign(orient) > 0
    End Function

    ''' <summary>
    ''' Reads a grid, one series per row: CELL_VALUES takes each cell as a value;
    ''' XZ_HEADERS_Y_CELLS takes each cell as y, its column header as x and its row header as z.
    ''' </summary>
    Public Sub AddDataFromSource(ByVal grid As DataGridView, ByVal scheme As DATASOURCE_SCHEME)
        For Each row As DataGridViewRow In grid.Rows
            If row.IsNewRow Then Continue For
            If m_series(m_series.Count - 1).Count > 0 Then NewSerie()
            For Each cell As DataGridViewCell In row.Cells
                Select Case scheme
                    Case DATASOURCE_SCHEME.CELL_VALUES
                        AddValue(Val(cell.Value))
                    Case DATASOURCE_SCHEME.XZ_HEADERS_Y_CELLS
                        AddPoint(Val(grid.Columns(cell.ColumnIndex).HeaderText), Val(cell.Value), Val(row.HeaderCell.Value))
                End Select
            Next
        Next
    End Sub

    Public Sub ApplyTo(ByVal chart As Super2d3dGraph)
        chart.Series = Series
    End Sub
End Class
