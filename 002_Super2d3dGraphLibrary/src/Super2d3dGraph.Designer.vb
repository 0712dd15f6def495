Imports System.Drawing.Drawing2D
Imports System.Collections


Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

	Private names_English() As String = {"2D Bars", "2D Stacked Bars (proportional)", "2D Stacked Bars (fixed)", "2D Lines", "2D Points", _
		"2D Pie", "2D Stacked Area", "2D CandleStick", "2D High-Low-Close", "2D High-Low", _
		"2D Splines", "2D X/Y", "2D X/Y Spline", "2D Bubbles", "2D Pyramids", _
		"2D Pictures", "2D Doughnut", "2D Cylinders", "2D Rounded Bars", "2D Horizontal Bars", _
		"2D Gauge", "3D Stacked Bars", "3D Lines", "3D Stacked Area", "3D Columns", _
		"3D Pie", "3D Doughnut", "3D Cylinders", "3D Splines", "3D Spline Area", _
		"3D Spline Stacked Area", "3D Stacked Bar", "3D Stacked Columns", "2D Lines (datetime x-axis)", "2D X/Y (datetime x-axis)", _
		"2D X/Y Spline with error deviation", "2D Radar", "2D X/Y Lines", "2D Stacked Spline Area", "2D Tornado", _
		"3D X/Y/Z Scatter", "3D X/Y/Z Lines", "3D X/Y/Z Mesh", "3D X/Y/Z Surface (quads)", "3D X/Y/Z Surface (tris)"}

	Private names_Spanish() As String = {"2D Barras", "2D Barras apiladas (proporcional)", "2D Barras apiladas (fijo)", "2D Líneas", "2D Puntos", _
		"2D Tarta", "2D Área acumulada", "2D CandleStick", "2D Máximo-Mínimo-Cierre", "2D Máximo-Mínimo", _
		"2D Curvas", "2D X/Y", "2D X/Y Spline", "2D Burbujas", "2D Pirámides", _
		"2D Imágenes", "2D Doughnut", "2D Cilindros", "2D Barras redondeadas", "2D Barras horizontales", _
		"2D Brújula", "3D Barras acumuladas", "3D Líneas", "3D Área acumulada", "3D Columnas", _
		"3D Tarta", "3D Doughnut", "3D Cilindros", "3D Curvas", "3D Áreas curvas", _
		"3D Áreas curvas acumuladas", "3D Barras apiladas", "3D Columnas apiladas", "2D Líneas (fecha en eje x)", "2D X/Y (fecha en eje x)", _
		"2D X/Y Spline (con desviación de error)", "2D Radar", "2D X/Y Líneas", "2D Curvas apiladas", "2D Tornado", _
		"3D X/Y/Z Puntos", "3D X/Y/Z Líneas", "3D X/Y/Z Malla", "3D X/Y/Z Superficie (quads)", "3D X/Y/Z Superficie (tris)"}

	Private names() As String = names_English

	Private values() As STYLE2D3D = {STYLE2D3D.STYLE2D_BAR, STYLE2D3D.STYLE2D_ACUM, STYLE2D3D.STYLE2D_ACUM_FIXED, STYLE2D3D.STYLE2D_LINE, STYLE2D3D.STYLE2D_POINT, _
		STYLE2D3D.STYLE2D_PIE, STYLE2D3D.STYLE2D_STACKED_AREA, STYLE2D3D.STYLE2D_CANDLESTICK, STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_HIGHLOW, _
		STYLE2D3D.STYLE2D_SPLINE, STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_PYRAMID, _
		STYLE2D3D.STYLE2D_PICTURES, STYLE2D3D.STYLE2D_DOUGHNUT, STYLE2D3D.STYLE2D_CYLINDER, STYLE2D3D.STYLE2D_ROUNDED_BAR, STYLE2D3D.STYLE2D_HORIZONTAL_BAR, _
		STYLE2D3D.STYLE2D_GAUGE, STYLE2D3D.STYLE3D_ACUM_BAR, STYLE2D3D.STYLE3D_LINE, STYLE2D3D.STYLE3D_STACKED_AREA, STYLE2D3D.STYLE3D_COLUMN, _
		STYLE2D3D.STYLE3D_PIE, STYLE2D3D.STYLE3D_DOUGHNUT, STYLE2D3D.STYLE3D_CYLINDER, STYLE2D3D.STYLE3D_SPLINE, STYLE2D3D.STYLE3D_SPLINE_AREA, _
		STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA, STYLE2D3D.STYLE3D_STACKED_BAR, STYLE2D3D.STYLE3D_STACKED_COLUMN, STYLE2D3D.STYLE2D_XY_LINE_DATETIME, STYLE2D3D.STYLE2D_XY_DATETIME, _
		STYLE2D3D.STYLE2D_XY_SPLINE_DEV, STYLE2D3D.STYLE2D_RADAR, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_SPLINE_AREA, STYLE2D3D.STYLE2D_TORNADO, _
		STYLE2D3D.STYLE3D_XYZ_SCATTER, STYLE2D3D.STYLE3D_XYZ_LINE, STYLE2D3D.STYLE3D_XYZ_MESH, STYLE2D3D.STYLE3D_XYZ_SURFACE, STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE}

	Private chartDimensions() As Integer = {1, 1, 1, 1, 1, _
		1, 1, 4, 3, 2, _
		1, 2, 2, 3, 1, _
		1, 1, 1, 1, 1, _
		1, 1, 1, 1, 1, _
		1, 1, 1, 1, 1, _
		1, 1, 1, 1, 2, _
		3, 1, 2, 1, 1, _
		3, 3, 3, 3, 3}

	Private additionalCalculations_English() As String = {"None", "Average", "Average (spline)", "Maximum", "Maximum (spline)", "Pareto"}
	Private additionalCalculations_Spanish() As String = {"Ninguno", "Media", "Media (spline)", "Maximo", "Maximo (spline)", "Pareto"}
	Private additionalCalculations() As String = additionalCalculations_English
	Private additionalCalculations_Values() As CALCULATION = {CALCULATION.CALCULATION_NONE, CALCULATION.CALCULATION_AVERAGE, CALCULATION.CALCULATION_AVERAGE_SPLINE, CALCULATION.CALCULATION_TOP_LINE, CALCULATION.CALCULATION_TOP_SPLINE, CALCULATION.CALCULATION_PARETO}

	Private backgroundStyles_English() As String = {"Solid color", "Gradient fill", "Gradient fill (inverted)", "Tubular fill", "Tubular fill (inverted)"}
	Private backgroundStyles_Spanish() As String = {"Color sólido", "Gradiente", "Gradiente invertido", "Gradiente tubular", "Gradiente tubular invertido"}
	Private backgroundStyles() As String = backgroundStyles_English
	Private backgroundStyles_Values() As STYLEBACKGROUND = {STYLEBACKGROUND.STYLEBACKGROUND_SOLID, STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT, STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_INVERTED, STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR, STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR_INVERTED}

	Private m_lngStyle As STYLE2D3D = STYLE2D3D.STYLE2D_BAR
	Private m_strTitle As String = "Title"
	Private m_strLegendCaption As String = "Legend"
	Private m_LegendFont As Font = New Font("Verdana", 12, FontStyle.Regular, GraphicsUnit.Point)
	Private m_LegendColor As Color = Color.Black
	Private m_TitleFont As Font = New Font("Verdana", 14, FontStyle.Bold, GraphicsUnit.Point)
	Private m_ValuesFont As Font = New Font("Verdana", 11, FontStyle.Regular, GraphicsUnit.Point)
	Private m_ValuesColor As Color = Color.Black
	Private m_ValuesBackColor As Color = Color.FromArgb(255, 192, 255, 255)
	Private m_TitleColor As Color = Color.Black
	Private m_lngNumDividersY As Long = 10
	Private m_blnShowDividersX As Boolean = False
	Private m_blnShowValues As Boolean = True
	Private m_BorderColor As Color = Color.Red
	Private m_BackColor As Color = Color.White
	Private m_BackStyle As STYLEBACKGROUND = STYLEBACKGROUND.STYLEBACKGROUND_SOLID
	Private m_blnShadow As Boolean = True
	Private m_blnLegend As Boolean = True
	Private m_blnDataTable As Boolean = True
	Private m_DataTableFont As Font = New Font("Verdana", 11, FontStyle.Regular, GraphicsUnit.Point)
	Private m_strDataTableCaption As String = "Data Table"
	Private m_DataTableColor As Color = Color.Black
	Private m_lngResolution As Integer = 72
	Private m_blnSolidColor As Boolean = False
	Private m_strValuesFormat As String = "N"
	Private m_ValuesStyle As STYLECAPTION = STYLECAPTION.STYLECAPTION_ROUNDED_SQUARE
	Private m_sngSlantX As Single = 30
	Private m_sngSlantY As Single = 30
	Private m_Quality As SmoothingMode = SmoothingMode.HighQuality
	Private m_blnSurface As Boolean = True
	Private m_WallsStyle As STYLEWALLS = STYLEWALLS.STYLEWALLS_NOWALLS
	Private m_blnItemsLegend As Boolean = False
	Private m_blnAutoRefresh As Boolean = False
	Private m_blnXAxis As Boolean = True
	Private m_CalculationStyle As CALCULATION = CALCULATION.CALCULATION_NONE
	Private m_CalculationLineStyle As Pen = New Pen(Color.Blue, 3)
	Private m_ValuesLocationStyle As STYLECAPTIONLOCATION = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
	Private m_WallsBackStyle As STYLEWALLBACKGROUND = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS
	Private m_WallsBackColorPrincipal As Color = Color.FromArgb(228, 249, 255)
	Private m_WallsBackColorSecondary As Color = Color.FromArgb(201, 243, 255)
	Private m_DataTableBackColor As Color = Color.White
	Private m_PointStyle As STYLEPOINT = STYLEPOINT.STYLEPOINT_CIRCLE
	Private m_PointSize As Integer = 4
	Private m_BubbleMaxRadius As Integer = 100
	Private m_LicenseActivated As Boolean = False
	Private m_blnXAxisLabelsRotated As Boolean = False
	Private m_blnYAxisLabelsRotated As Boolean = False
	Private m_blnMarkHighest As Boolean = False
	Private m_blnMarkLowest As Boolean = False
	Private m_YAxisNumericFormat As String = "N"
	Private m_YAxisScaleMode As SCALEMODE = SCALEMODE.SCALEMODE_AUTOMATIC
	Private m_XAxisNumericFormat As String = "N"
	Private m_XAxisScaleMode As SCALEMODE = SCALEMODE.SCALEMODE_AUTOMATIC
	Private m_ValuesAlignment As StringAlignment = StringAlignment.Far
	Private m_YAxisTitle As String = ""
	Private m_YAxisTitleFont As Font = New Font("Verdana", 11, FontStyle.Bold, GraphicsUnit.Point)
	Private m_XAxisTitle As String = ""
	Private m_XAxisTitleFont As Font = New Font("Verdana", 11, FontStyle.Bold, GraphicsUnit.Point)
	Private m_LegendAlignment As STYLEALIGNMENT = STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT
	Private m_intDepth As Integer = 30
	Private m_blnShowPoints As Boolean = True
	Private m_intHoleSize As Integer = 40
	Private m_sngThickness As Single = 0.85F
	Private m_blnAllowBuiltinDialog As Boolean = True
	Private m_BultInDialogLanguage As LANGUAGE = LANGUAGE.LANG_ENGLISH
	Private m_strLicenseeInfo As String = ""
	Private m_YAxisValuesFont As Font = New Font("Verdana", 11, FontStyle.Regular, GraphicsUnit.Point)
	Private m_XAxisValuesFont As Font = New Font("Verdana", 11, FontStyle.Regular, GraphicsUnit.Point)
	Private m_intMarginRight As Integer = 20
	Private m_intMarginLeft As Integer = 20
	Private m_intMarginTop As Integer = 20
	Private m_intMarginBottom As Integer = 20
	Private m_intXAxisHeight As Integer = 1000
	Private m_YAxisLocation As STYLEYAXISLOCATION = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT
	Private m_Charts As Collection = New Collection
	Private m_YAxisLeftWidth As Integer = 0
	Private m_YAxisRightWidth As Integer = 0
	Private m_YAxisCurrentWidth As Integer = 0
	Private m_blnCompositeMode As Boolean = False
	Private m_blnCompositing As Boolean = False
	Private m_YAxisColor As Color = Color.Black
	Private m_XAxisColor As Color = Color.Black
	Private m_LegendBackColor As Color = Color.White
	Private m_lngNumDividersX As Long = 0
	Private m_intShadowOffset As Integer = 5
	Private m_blnColoredShadows As Boolean = False
	Private m_blnShadowSmooth As Boolean = True
	Private m_blnShowDividersY As Boolean = True
	Private m_blnXAxisLabelsRotated90 As Boolean = False
	Private m_blnHotSpots As Boolean = True
	Private m_HotSpotBackColor As Color = Color.FromArgb(220, 255, 255, 64)
	Private m_HotSpotColor As Color = Color.FromArgb(255, 0, 0, 128)
	Private m_blnShowLegendInDatatable As Boolean = True
	Private m_GaugeMarginFactor As Single = 0.1F
	Private m_YAxisTickLength As Integer = 5
	Private m_HotSpotCross As Boolean = False
	Private m_HotSpotCrossLineStyle As Pen = New Pen(Color.FromArgb(255, 220, 32, 32))
	Private m_HotSpotDateTimeFormat As String = "d"
	Private m_HotSpotNumericFormat As String = "N"
	Private m_SurfaceBrushStyle As Brush = New SolidBrush(Color.FromArgb(128, 128, 128, 128))
	Private m_GanttTodayLabel As String = "Today"
	Private m_DataTableHeight As Long = 0
	Private m_blnPermisoEscrituraDisco As Boolean = True
	Private m_GridLineStyle As Pen = New Pen(Color.DarkGray)
	Private m_dblShowValuesMin As Double = Double.MinValue
	Private m_dblShowValuesMax As Double = Double.MaxValue
	Private m_PieBorderStyle As Pen = New Pen(Color.Transparent)
	Private m_DataTableStartIndex As Integer = 0
	Private m_DataTableLastIndex As Integer = 0
	Private m_blnShowDividersZ As Boolean = True
	Private m_ZAxisScaleMode As SCALEMODE = SCALEMODE.SCALEMODE_AUTOMATIC
	Private m_blnYAxis As Boolean = True
	Private m_blnZAxis As Boolean = True
	Private m_XYZ_applyScale As Boolean = False
	Private m_XYZ_YAngle As Single = 0.6283185F
	Private m_XYZ_XAngle As Single = 0.3141593F
	Private m_XYZ_ZAngle As Single = 0
	Private m_XYZ_YAngle_LastValue As Single = -9
	Private m_XYZ_XAngle_LastValue As Single = -9
	Private m_XYZ_ZAngle_LastValue As Single = -9
	Private m_XAxisTickLength As Integer = 5
	Private m_ZAxisTickLength As Integer = 5
	Private m_lngNumDividersZ As Long = 0
	Private m_ZAxisNumericFormat As String = "N"
	Private m_ZAxisValuesFont As Font = New Font("Verdana", 11, FontStyle.Regular, GraphicsUnit.Point)
	Private m_ZAxisColor As Color = Color.Black
	Private m_ZAxisTitle As String = ""
	Private m_ZAxisTitleFont As Font = New Font("Verdana", 11, FontStyle.Bold, GraphicsUnit.Point)
	Private m_BackgroundImage As Image = Nothing
	Private m_SeriesPointSize() As Integer = Nothing
	Private m_SeriesPointStyle() As STYLEPOINT = Nothing
	Private m_SurfaceBrushMinBrightness As Integer = 0
	Private m_SurfaceBrushMaxBrightness As Integer = 100
	Private m_sngSeriesGap As Single = 0.25F
	Private m_blnSeriesFillStyleSet As Boolean = False
	Private m_GaugeRangeColors() As ArrayList = Nothing
	Private m_GaugeTitles() As String = Nothing
	Private m_GaugeTitlesFont As Font = New Font("Verdana", 10)
	Private m_HotSpotHitTestPrecision As Integer = 10
	Private m_GaugesScaleMode() As SCALEMODE = Nothing
	Private m_GaugesScaleMinimum() As Single = Nothing
	Private m_GaugesScaleMaximum() As Single = Nothing
	Private m_GaugesNumericFormat() As String = Nothing
	Private m_GaugesDividersCount() As Integer = Nothing
	Private m_GaugesMin() As Double = Nothing
	Private m_GaugesMax() As Double = Nothing
	Private m_GaugesRange() As Double = Nothing
	Private m_FrontLayerShow As Boolean = False
	Private m_FrontLayerColor As Color = Color.White
	Private m_DataTableAdditionalRowValues() As String = Nothing
	Private m_blnAnimating As Boolean = False
	Private m_HotSpotOutlineEnabled As Boolean = True
	Private m_HotSpotOutlineStyle As Pen = Nothing
	Private m_ItemsSelected As ArrayList = Nothing
	Private m_blnDataSourceUpdating As Boolean = False
	Private m_blnValueCaptionClickedWasSelected As Boolean = False
	Private m_blnZAxisLabelsRotated As Boolean = False
	Private m_SurfaceGradientType As SURFACE_GRADIENT_TYPE = SURFACE_GRADIENT_TYPE.ONE_COLOR
	Private m_ZoomEnabled As Boolean = False
	Private m_ZoomFactor As Single = 1
	Private m_ZoomTargetFactor As Single = 1
	Private m_ZoomInterval As Single = 0.1F
	Private m_ZoomOldChanges As Boolean = False
	Private m_ZoomMode As ZOOM_MODE = ZOOM_MODE.BOTH_AXIS
	Private m_XAxisReverse As Boolean = False

    Public Sub New()
        MyBase.New()

		Randomize()

		'NOTA: por alguna razón, cuando llamaba al constructor de Graphics desde dentro
		'causaba problemas (en no sé qué dispositivos?)
		_g = New CustomGraphics

		timerZoom = New System.Windows.Forms.Timer

		m_HotSpotCrossLineStyle.DashStyle = DashStyle.Dash
		m_GridLineStyle.DashStyle = DashStyle.Dot


		m_HotSpotOutlineStyle = New System.Drawing.Pen(System.Drawing.Color.Yellow)

		'Initialize selection
		SelectionClear()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
		m_Charts.Add(Me, Nothing, Nothing, Nothing)

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (m_DataSource Is Nothing) Then
				RemoveHandler m_DataSource.CellValueChanged, AddressOf m_DataSource_CellValueChanged
				RemoveHandler m_DataSource.SelectionChanged, AddressOf m_DataSource_SelectionChanged
			End If

			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.BackColor = System.Drawing.Color.White
		Me.Name = "Super2DGraph"
		Me.Size = New System.Drawing.Size(512, 368)
	End Sub

	Friend WithEvents m_DataSource As System.Windows.Forms.DataGridView

	Private Sub ContextMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intStyleIndex As Integer = Array.IndexOf(names, CType(sender, MenuItem).Text)
        If intStyleIndex >= 0 Then
            Dim lngIndex As Integer = ContextMenu_SelectChart()
            m_Charts.Item(lngIndex).Style = values(intStyleIndex)
            If m_blnAutoRefresh = False Or lngIndex > 1 Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub


    Private Sub ContextMenu_BackgroundStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intStyleIndex As Integer = Array.IndexOf(backgroundStyles, CType(sender, MenuItem).Text)
        If intStyleIndex >= 0 Then
            BackStyle = backgroundStyles_Values(intStyleIndex)
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub


    Private Sub ContextMenu_additionalCalculations_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Calculation = additionalCalculations_Values(Array.IndexOf(additionalCalculations, CType(sender, MenuItem).Text))
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub


    Private Sub ContextMenu_BackGroundColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgColor As ColorDialog = New ColorDialog
        dlgColor.FullOpen = True
        dlgColor.Color = Me.BackColor
        If (dlgColor.ShowDialog() = DialogResult.OK) Then
            Me.BackColor = dlgColor.Color
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_HotSpotBackColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgColor As ColorDialog = New ColorDialog
        dlgColor.FullOpen = True
        dlgColor.Color = m_HotSpotBackColor
        If (dlgColor.ShowDialog() = DialogResult.OK) Then
            HotSpotBackColor = dlgColor.Color
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_HotSpotColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgColor As ColorDialog = New ColorDialog
        dlgColor.FullOpen = True
        dlgColor.Color = m_HotSpotColor
        If (dlgColor.ShowDialog() = DialogResult.OK) Then
            HotSpotColor = dlgColor.Color
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_HotSpot_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HotSpotsEnabled = Not (HotSpotsEnabled)
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_HotSpotCross_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HotSpotShowCross = Not (HotSpotShowCross)
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_RandomSeriesColors_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lngIndex As Integer
        Dim colAux(m_arrSeries.Length - 1) As System.Drawing.Color
        For lngIndex = 0 To colAux.Length - 1
            colAux(lngIndex) = Color.FromArgb(CInt(Rnd() * 128 + 127), CInt(Rnd() * 128 + 127), CInt(Rnd() * 128 + 127))
        Next
        SeriesColor = colAux
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_DatatableBackgroundColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgColor As ColorDialog = New ColorDialog
        dlgColor.FullOpen = True
        dlgColor.Color = Me.DataTableBackColor
        If (dlgColor.ShowDialog() = DialogResult.OK) Then
            Me.DataTableBackColor = dlgColor.Color
            If Not (m_blnAutoRefresh) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_PrimaryColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgColor As ColorDialog = New ColorDialog
        dlgColor.FullOpen = True
        dlgColor.Color = WallsBackColorPrincipal
        If (dlgColor.ShowDialog() = DialogResult.OK) Then
            WallsBackColorPrincipal = dlgColor.Color
            If Not (m_blnAutoRefresh) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_SecondaryColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgColor As ColorDialog = New ColorDialog
        dlgColor.FullOpen = True
        dlgColor.Color = WallsBackColorSecondary
        If (dlgColor.ShowDialog() = DialogResult.OK) Then
            WallsBackColorSecondary = dlgColor.Color
            If Not (m_blnAutoRefresh) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_ValuesBackgroundColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgColor As ColorDialog = New ColorDialog
        dlgColor.FullOpen = True
        dlgColor.Color = ValuesBackColor
        If (dlgColor.ShowDialog() = DialogResult.OK) Then
            ValuesBackColor = dlgColor.Color
            If Not (m_blnAutoRefresh) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_ValuesColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgColor As ColorDialog = New ColorDialog
        dlgColor.FullOpen = True
        dlgColor.Color = ValuesColor
        If (dlgColor.ShowDialog() = DialogResult.OK) Then
            ValuesColor = dlgColor.Color
            If Not (m_blnAutoRefresh) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_LegendColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgColor As ColorDialog = New ColorDialog
        dlgColor.FullOpen = True
        dlgColor.Color = m_LegendColor
        If (dlgColor.ShowDialog() = DialogResult.OK) Then
            LegendColor = dlgColor.Color
            If Not (m_blnAutoRefresh) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

End Class
