' Binds the graph control to a DataGridView, keeping the grid and the plotted series in step in
' both directions. Assigning a grid or a mode rebuilds the series through SeriesFactory,
' recalculates and repaints, and grid edits or selection moves trigger a reload or a highlight.
' Scaling or shifting selected points on the graph writes the new values back into the grid cells
' through DataSourceUpdate. The shared flag m_blnDataSourceUpdating is raised while the control
' itself touches the grid, so the grid events this causes are ignored rather than looping back
' into a reload.
Option Strict Off

Imports Super2d3dGraphLibrary.Super2d3dGraph.STYLE2D3D
Imports Super2d3dGraphLibrary.Super2d3dGraph.DIMENSION
Imports Super2d3dGraphLibrary.Super2d3dGraph.LINE_CAP
Imports Super2d3dGraphLibrary.Super2d3dGraph.QUALITY
Imports Super2d3dGraphLibrary.Super2d3dGraph.FONT_QUAL
Imports Super2d3dGraphLibrary.Super2d3dGraph.GRAPH_DIMS
Imports Super2d3dGraphLibrary.Super2d3dGraph.ReliefMode
Imports Super2d3dGraphLibrary.Super2d3dGraph.ProyectionMode
Imports Super2d3dGraphLibrary.Super2d3dGraph.STYLE2D
Imports Super2d3dGraphLibrary.Super2d3dGraph.STYLE3D
Imports Super2d3dGraphLibrary.Super2d3dGraph.SELECTION_TYPE
Imports Super2d3dGraphLibrary.Super2d3dGraph.AXIS_STYLE
Imports Super2d3dGraphLibrary.Super2d3dGraph.AXIS_POSITION
Imports Super2d3dGraphLibrary.Super2d3dGraph.SIMBOL

Imports Super2d3dGraphLibrary.CustomGraphics.CAP_STYLE
Imports Super2d3dGraphLibrary.CustomGraphics.FONT_EFFECT
Imports Super2d3dGraphLibrary.CustomGraphics.QUALITY_MODE

Public Partial Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

    ' DataSource

    Private Enum LICENSE_LEVEL
        LICENSE_STANDARD = 2
        LICENSE_PROFESSIONAL = 3
    End Enum

    ''' <summary>
    ''' Each call returns a new SettingsFactory bound to this control; nothing is cached between
    ''' calls.
    ''' </summary>
    Public Function Settings() As SettingsFactory
        Return New SettingsFactory(Me)
    End Function
    ''' <summary>
    ''' Write-only, so the settings string is applied once on assignment and cannot be read back
    ''' here.
    ''' </summary>
    Public WriteOnly Property SettingsFromString() As String
        Set(ByVal Value As String)
            Dim mSettings As New SettingsFactory(Me)
            mSettings.Apply(Value, True)
        End Set
    End Property

    Public Property DataSource() As DataGridView
        Get
            DataSource = m_DataSource
        End Get
        Set(ByVal Value As DataGridView)
            ' Handlers are detached from the previous grid first, so that grid no longer drives
            ' this control once it is replaced.
            If m_DataSource IsNot Nothing Then
                RemoveHandler m_DataSource.CellValueChanged, AddressOf m_DataSource_CellValueChanged
                RemoveHandler m_DataSource.SelectionChanged, AddressOf m_DataSource_SelectionChanged
            End If

            m_DataSource = Value
            ' Assigning Nothing only detaches; the series already loaded stay as they are. A new
            ' grid is loaded before its handlers are attached.
            If Value IsNot Nothing Then
                DataSourceReload()
                AddHandler Value.CellValueChanged, AddressOf m_DataSource_CellValueChanged
                AddHandler Value.SelectionChanged, AddressOf m_DataSource_SelectionChanged
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting the mode reloads at once; with NONE the reload returns early and the current series
    ''' are kept.
    ''' </summary>
    Public Property DataSourceMode() As DATASOURCE_SCHEME
        Get
            DataSourceMode = Me.m_DataSourceMode
        End Get
        Set(ByVal Value As DATASOURCE_SCHEME)
            m_DataSourceMode = Value
            Me.DataSourceReload()
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the series from scratch on every call; does nothing when there is no grid or the
    ''' mode is NONE.
    ''' </summary>
    Public Sub DataSourceReload()
        If m_DataSource Is Nothing Or m_DataSourceMode = DATASOURCE_SCHEME.NONE Then Exit Sub

        Dim mSeriesFactory As New SeriesFactory()
        mSeriesFactory.AddDataFromSource(m_DataSource, m_DataSourceMode)
        ' The triangulated surface style needs its mesh generated before the series are handed to
        ' the control.
        If m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE Then mSeriesFactory.GenerateMesh()
        Series = mSeriesFactory.Series

        ' Recalculation has to come before the repaint, which draws from the calculated state.
        m_DoCalc()
        m_RefreshGraph(True)

        mSeriesFactory = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds m_ItemsSelected from the grid selection, taking the row as the series index and the
    ''' column as the item index. For example, a selected cell at row 1, column 3 selects every
    ''' caption with seriesIndex 1 and itemIndex 3. The work grows with rows times columns times
    ''' captions, and any exception is swallowed.
    ''' </summary>
    Private Sub DataSourceShowSelected()
        If m_DataSource Is Nothing Or m_DataSourceMode = DATASOURCE_SCHEME.NONE Then Exit Sub

        Try
            m_blnDataSourceUpdating = True

            Dim serie, item As Integer
            Dim objCaption As ValueCaption
            ' The selection is replaced, not merged with the previous one.
            m_ItemsSelected = New ArrayList

            For serie = 0 To m_DataSource.Rows.Count - 1

                For item = 0 To m_DataSource.Columns.Count - 1

                    If m_DataSource.Rows(serie).Cells(item).Selected Then
                        For Each objCaption In m_vcc.ValueCaptions
                            If objCaption.seriesIndex = serie And objCaption.itemIndex = item Then m_ItemsSelected.Add(objCaption)
                        Next
                    End If

                Next
            Next

            m_RefreshGraph(True)
            ' DoEvents runs while the flag is still raised, so grid events handled during it are
            ' ignored.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
        Finally
            m_blnDataSourceUpdating = False
        End Try
    End Sub
    ''' <summary>
    ''' Writes one value back into the cell at row serie, column index, formatted with
    ''' m_strValuesFormat. The previous flag value is saved and restored, so a caller that has
    ''' already raised the flag keeps it raised after this returns.
    ''' </summary>
    Private Sub DataSourceUpdate(ByVal serie As Integer, ByVal index As Integer, ByVal value As Object)
        If m_DataSource Is Nothing Or m_DataSourceMode = DATASOURCE_SCHEME.NONE Then Exit Sub

        Dim wasUpdating As Boolean = m_blnDataSourceUpdating
        Try
            m_blnDataSourceUpdating = True

            With m_DataSource
                Select Case m_DataSourceMode
                    Case DATASOURCE_SCHEME.XZ_HEADERS_Y_CELLS
                        ' In this mode the value is a point array and only element 1 is written;
                        ' Val turns a non-numeric element into 0.
                        .Rows(serie).Cells(index).Value = Val(value(1)).ToString(Me.m_strValuesFormat)
                    Case DATASOURCE_SCHEME.CELL_VALUES
                        .Rows(serie).Cells(index).Value = Val(value).ToString(Me.m_strValuesFormat)
                    Case DATASOURCE_SCHEME.NONE
                End Select
            End With
        Catch ex As Exception
        Finally
            m_blnDataSourceUpdating = wasUpdating
        End Try
    End Sub

    ''' <summary>
    ''' The static locals persist across calls and remember the last cell position and value, so a
    ''' reload happens only for a different cell or a changed value. For example, re-entering 5 in
    ''' the same cell that last held 5 does nothing, while changing it to 7 reloads. A non-numeric
    ''' cell counts as 0.
    ''' </summary>
    Private Sub m_DataSource_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_DataSource.CellValueChanged
        ' Starting prevValue at Single.MinValue means a first edit of cell (0,0) to 0 still counts
        ' as a change.
        Static prevRow As Object = 0, prevColumn As Object = 0, prevValue As Single = Single.MinValue
        Dim currentVal As Single

        Try
            If Not m_blnDataSourceUpdating Then
                ' With no current cell there is nothing to compare against, so the change is
                ' treated as new and the graph reloads.
                Dim newCell As Boolean = (m_DataSource.CurrentCell Is Nothing)

                If Not newCell Then
                    If Not IsNumeric(m_DataSource.CurrentCell.Value) Then
                        currentVal = 0
                    Else
                        currentVal = m_DataSource.CurrentCell.Value
                    End If

                    newCell = (m_DataSource.CurrentCell.RowIndex <> prevRow) Or (m_DataSource.CurrentCell.ColumnIndex <> prevColumn)
                    If Not newCell Then newCell = (currentVal <> prevValue)
                End If

                If newCell Then
                    If m_DataSource.CurrentCell IsNot Nothing Then
                        prevRow = m_DataSource.CurrentCell.RowIndex
                        prevColumn = m_DataSource.CurrentCell.ColumnIndex
                        prevValue = currentVal
                    End If

                    DataSourceReload()
                End If
            End If
        Catch ex As Exception
            ' Any failure abandons the event silently, leaving the graph as it was.
            Exit Sub
        End Try
    End Sub
    Private Sub m_DataSource_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_DataSource.MouseClick
        ' A right click on the grid shows this control's context menu at the click point in the
        ' grid's coordinates.
        If e.Button = Windows.Forms.MouseButtons.Right And Me.m_DataSource IsNot Nothing And Me.ContextMenu IsNot Nothing Then ' Get the mouse events
            Me.ContextMenu.Show(m_DataSource, e.Location)
        End If
    End Sub

    Private Sub m_DataSource_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DataSource.SelectionChanged
        ' These statics are separate from the ones in CellValueChanged, so each handler tracks its
        ' own last cell.
        Static prevRow As Object = 0, prevColumn As Object = 0

        Try
            If Not m_blnDataSourceUpdating Then
                Dim newCell As Boolean = (m_DataSource.CurrentCell Is Nothing)

                ' The highlight is refreshed only when the current cell moves, or when there is no
                ' current cell.
                If Not newCell Then newCell = (Me.m_DataSource.CurrentCell.RowIndex <> prevRow) Or (m_DataSource.CurrentCell.ColumnIndex <> prevColumn)

                If newCell Then
                    If m_DataSource.CurrentCell IsNot Nothing Then
                        prevRow = m_DataSource.CurrentCell.RowIndex
                        prevColumn = m_DataSource.CurrentCell.ColumnIndex
                    End If
                    DataSourceShowSelected()
                End If
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Scales every selected point and writes it back to the grid. Bubble, XY spline dev, XY and 3D
    ''' line or scatter styles scale the first element by dx and the second by dy. Mesh, surface and
    ''' datetime styles scale only the second element. Scalar items are multiplied by dy. For
    ''' example, an XY point {2, 3} with dx 2 and dy 0.5 becomes {4, 1.5}.
    ''' </summary>
    Private Sub m_ItemsSelected_MultiplyBy(ByVal dx As Single, ByVal dy As Single)
        Try
            m_blnDataSourceUpdating = True

            Dim serie, j As Integer
            Dim objCaption As ValueCaption

            For Each objCaption In m_ItemsSelected
                serie = objCaption.seriesIndex
                j = objCaption.itemIndex
                If IsArray(m_arrSeries(serie)(j)) Then
                    Select Case m_lngStyle
                        Case STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV

                            ' The third element is copied unchanged.
                            m_arrSeries(serie)(j) = New Object() {m_arrSeries(serie)(j)(0) * dx, m_arrSeries(serie)(j)(1) * dy, m_arrSeries(serie)(j)(2)}

                        Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE
                            m_arrSeries(serie)(j) = New Object() {m_arrSeries(serie)(j)(0) * dx, m_arrSeries(serie)(j)(1) * dy}
                        Case STYLE2D3D.STYLE3D_XYZ_MESH, STYLE2D3D.STYLE3D_XYZ_SURFACE
                            m_arrSeries(serie)(j) = New Object() {m_arrSeries(serie)(j)(0), m_arrSeries(serie)(j)(1) * dy, m_arrSeries(serie)(j)(2)}

                        Case STYLE2D3D.STYLE2D_XY_LINE_DATETIME, STYLE2D3D.STYLE2D_XY_DATETIME
                            m_arrSeries(serie)(j) = New Object() {m_arrSeries(serie)(j)(0), m_arrSeries(serie)(j)(1) * dy}
                        Case STYLE2D3D.STYLE3D_XYZ_LINE, STYLE2D3D.STYLE3D_XYZ_SCATTER
                            m_arrSeries(serie)(j) = New Object() {m_arrSeries(serie)(j)(0) * dx, m_arrSeries(serie)(j)(1) * dy, m_arrSeries(serie)(j)(2)}

                    End Select
                Else
                    ' The same path covers array items whose style matches no case above: they are
                    ' not changed but are still written back.
                    m_arrSeries(serie)(j) *= dy
                End If

                Me.DataSourceUpdate(serie, j, m_arrSeries(serie)(j))
            Next
            ' The cached caption is cleared so it does not show a value from before the change.
            m_caption = Nothing
            m_DoCalc()
            m_RefreshGraph(True)
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
        Finally
            ' The flag is forced to False here rather than restored to its earlier value.
            m_blnDataSourceUpdating = False
        End Try
    End Sub
    ''' <summary>
    ''' Shifts every selected point and writes it back, following the same per-style rules as the
    ''' multiply routine. Here the first element has dx subtracted and the second has dy added. For
    ''' example, an XY point {2, 3} with dx 1 and dy 4 becomes {1, 7}, and a scalar item 3 becomes
    ''' 7.
    ''' </summary>
    Private Sub m_ItemsSelected_Add(ByVal dx As Single, ByVal dy As Single)
        Try
            m_blnDataSourceUpdating = True

            Dim serie, j As Integer
            Dim objCaption As ValueCaption

            For Each objCaption In m_ItemsSelected
                serie = objCaption.seriesIndex
                j = objCaption.itemIndex
                If IsArray(m_arrSeries(serie)(j)) Then
                    Select Case m_lngStyle
                        Case STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
                            m_arrSeries(serie)(j) = New Object() {m_arrSeries(serie)(j)(0) - dx, m_arrSeries(serie)(j)(1) + dy, m_arrSeries(serie)(j)(2)}

                        Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE
                            m_arrSeries(serie)(j) = New Object() {m_arrSeries(serie)(j)(0) - dx, m_arrSeries(serie)(j)(1) + dy}
                        Case STYLE2D3D.STYLE3D_XYZ_MESH, STYLE2D3D.STYLE3D_XYZ_SURFACE
                            m_arrSeries(serie)(j) = New Object() {m_arrSeries(serie)(j)(0), m_arrSeries(serie)(j)(1) + dy, m_arrSeries(serie)(j)(2)}

                        Case STYLE2D3D.STYLE2D_XY_LINE_DATETIME, STYLE2D3D.STYLE2D_XY_DATETIME
                            m_arrSeries(serie)(j) = New Object() {m_arrSeries(serie)(j)(0), m_arrSeries(serie)(j)(1) + dy}
                        Case STYLE2D3D.STYLE3D_XYZ_LINE, STYLE2D3D.STYLE3D_XYZ_SCATTER
                            m_arrSeries(serie)(j) = New Object() {m_arrSeries(serie)(j)(0) - dx, m_arrSeries(serie)(j)(1) + dy, m_arrSeries(serie)(j)(2)}

                    End Select
                Else
                    m_arrSeries(serie)(j) += dy
                End If

                Me.DataSourceUpdate(serie, j, m_arrSeries(serie)(j))
            Next
            ' Clears the caption, recalculates and repaints once after all points have been
            ' shifted.
            m_caption = Nothing
            m_DoCalc()
            m_RefreshGraph(True)
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
        Finally
            m_blnDataSourceUpdating = False
        End Try
    End Sub

    ''' <summary>
    ''' Orders quads by descending z: because q2 is compared with q1, a quad with z 5 sorts before
    ''' one with z 2.
    ''' </summary>
    Private Class SurfaceQuadComparerClass
        Implements Generic.IComparer(Of quad)
        Public Function Compare(ByVal q1 As quad, ByVal q2 As quad) As Integer Implements Generic.IComparer(Of quad).Compare
            Return q2.z.CompareTo(q1.z)
        End Function
    End Class

    Public Delegate Sub BeginPaintEventHandler(ByVal g As CustomGraphics)
    ''' <summary>
    ''' Handlers of this type receive the graphics object together with the series index and item
    ''' index of the clicked value.
    ''' </summary>
    Public Delegate Sub ValueClickEventHandler(ByVal g As CustomGraphics, ByVal serie As Integer, ByVal itemIndex As Integer)
    Public Delegate Sub AfterPaintEventHandler(ByVal g As CustomGraphics)

End Class
