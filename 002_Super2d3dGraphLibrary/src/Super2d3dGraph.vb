' Declares the instance state of a chart user control that can be cloned through ICloneable. The
' fields hold series data with per-axis maximum, minimum, range and middle values in a plain set
' and an accumulated set, drawing styles per series and per gauge, axis scale limits, a bitmap
' surface, zoom offsets with a timer, and three public events. Most fields are Friend, so any code
' in the assembly can read or change them. No field here has an initializer, so arrays and objects
' start as Nothing, numbers as zero, Booleans as False and dates as DateTime.MinValue until other
' code assigns them.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel


<ToolboxBitmap(GetType(Super2d3dGraph))>
Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable


    ' names arrays for combobox

    ' names arrays for combo

    Friend m_arrSeries As System.Collections.ArrayList()
    Friend m_arrSeriesSum As Double()
    ''' <summary>
    ''' Like m_arrSeries, this is an array of ArrayList, so each element is its own untyped list and
    ''' values read from it need a cast back to their real type.
    ''' </summary>
    Friend m_arrSeriesAcum As System.Collections.ArrayList()
    ''' <summary>
    ''' The Acum limits are kept apart from the plain m_dblSeriesMaxY group, so code working on
    ''' accumulated values must read and update this set rather than the plain one.
    ''' </summary>
    Friend m_dblSeriesMaxYAcum As Double
    Friend m_dblSeriesMinYAcum As Double
    Friend m_dblSeriesRangeYAcum As Double
    Friend m_dblSeriesMiddleYAcum As Double

    Friend m_dblSeriesRangeSumY As Double()
    Friend m_dblSeriesRangeSumX As Double()
    Friend m_arrSeriesColor As Color()
    ''' <summary>
    ''' Pen and Brush implement IDisposable, so replacing an element of these style arrays without
    ''' disposing the old object leaves its GDI+ handle alive until finalization.
    ''' </summary>
    Friend m_arrSeriesLineStyle As Pen()
    Friend m_arrSeriesFillStyle As Brush()


    Friend m_dblSeriesMaxY As Double
    Friend m_dblSeriesMinY As Double
    Friend m_dblSeriesRangeY As Double
    Friend m_dblSeriesMiddleY As Double
    Friend m_dblSeriesMaxX As Double
    Friend m_dblSeriesMinX As Double
    Friend m_dblSeriesRangeX As Double
    Friend m_dblSeriesMiddleX As Double
    Friend m_dblSeriesMaxZ As Double
    Friend m_dblSeriesMinZ As Double
    Friend m_dblSeriesRangeZ As Double
    Friend m_dblSeriesMiddleZ As Double

    ''' <summary>
    ''' Bitmap is IDisposable as well; dispose the old surface before assigning a new one.
    ''' </summary>
    Friend m_surface As Bitmap

    Friend m_arrSeriesLegend As String()
    Friend m_arrItemsLegend As String()

    Friend m_lngNumX As Long

    Friend m_arrCalculation As Double()

    Friend m_YAxisScaleMinimum As Single
    Friend m_YAxisScaleMaximum As Single

    Friend m_XAxisScaleMinimumNumeric As Single
    Friend m_XAxisScaleMaximumNumeric As Single
    ''' <summary>
    ''' The X scale exists twice, as Single for numeric axes and as DateTime for date axes, so
    ''' changing the scale of one kind leaves the other pair as it was.
    ''' </summary>
    Friend m_XAxisScaleMinimumDateTime As DateTime
    Friend m_XAxisScaleMaximumDateTime As DateTime

    Friend m_arrSeriesPictures() As Image
    Friend m_GridBackgroundImage As Image
    Friend m_GridBackgroundImageTransparency As Integer
    Friend m_arrItemsHighlight As String()

    Friend m_rectChart As Rectangle

    Friend m_intLegendHeight As Integer

    Friend m_vcc As ValueCaptionRenderer
    Friend m_caption As ValueCaption


    Friend _g As CustomGraphics

    Friend m_XAxisMinDateTime As DateTime
    Friend m_XAxisMaxDateTime As DateTime

    Friend m_GaugeBackStyle As SolidBrush()
    Friend m_GaugeBorderStyle As Pen()
    Friend m_GaugeCentralCircleRadius As Single()
    Friend m_GaugeCentralCircleBackStyle As SolidBrush()
    Friend m_GaugeCentralCircleBorderStyle As Pen()
    Friend m_GaugeBigTickStyle As Pen()
    Friend m_GaugeSmallTickStyle As Pen()
    Friend m_GaugeNeedleStyle As Pen()

    Friend m_YAxisIndicators As YAXIS_INDICATORS()

    Friend m_arrSeriesBorderStyle As Pen()

    Friend m_GanttTodayDate As DateTime

    ''' <summary>
    ''' Another array of ArrayList, so each slot needs its own list object before anything can be
    ''' added to it.
    ''' </summary>
    Friend m_HotSpotToolTips As System.Collections.ArrayList()

    Friend m_ItemsColor As System.Collections.ArrayList()


    Friend m_blnItemsLegendSet As Boolean

    Friend m_DataTableStartIndex_CurrentValue As Integer
    Friend m_DataTableLastIndex_CurrentValue As Integer

    Friend m_lngNumZ As Integer
    Friend m_dblSeriesRangeSumZ As Double()
    Friend m_ZAxisScaleMinimumNumeric As Single
    Friend m_ZAxisScaleMaximumNumeric As Single

    Friend m_dblSeriesMaxXAcum As Double
    Friend m_dblSeriesMinXAcum As Double
    Friend m_dblSeriesRangeXAcum As Double
    Friend m_dblSeriesMiddleXAcum As Double

    Private m_XYZ_minX As Single
    Private m_XYZ_maxX As Single
    Private m_XYZ_minY As Single
    Private m_XYZ_maxY As Single

    ' last values for quick calculations (sin,cos)
    ''' <summary>
    ''' Refresh the cosine and sine together with the matching _LastValue field. If only one of them
    ''' is written, later reuse returns results for a different angle.
    ''' </summary>
    Private m_XYZ_cosYAngle As Single
    Private m_XYZ_sinYAngle As Single

    Private m_XYZ_cosXAngle As Single
    Private m_XYZ_sinXAngle As Single

    Private m_XYZ_cosZAngle As Single
    Private m_XYZ_sinZAngle As Single

    Friend m_dblSeriesMaxZAcum As Double
    Friend m_dblSeriesMinZAcum As Double
    Friend m_dblSeriesRangeZAcum As Double
    Friend m_dblSeriesMiddleZAcum As Double


    Friend m_ValuesCaptions As String()




    Friend m_DataTableAdditionalRowTitle As String

    Friend m_MouseLastY As Integer
    Friend m_MouseLastX As Integer

    Friend m_SurfaceWireOnly As Boolean


    ' DataSource

    Friend m_DataSourceMode As DATASOURCE_SCHEME


    Friend m_SurfaceGradientHueStart As HsbColorUtil
    Friend m_SurfaceGradientHueEnd As HsbColorUtil

    Friend m_SeriesLineStyleDefault As Pen

    ''' <summary>
    ''' Zoom state is held per axis as a current offset and a target offset, with the scale limits
    ''' saved further down in the Original fields.
    ''' </summary>
    Friend m_ZoomOffsetX As Single
    Friend m_ZoomOffsetY As Single
    Friend m_ZoomTargetOffsetX As Single
    Friend m_ZoomTargetOffsetY As Single
    Private timerZoom As Timer

    Friend m_ZoomXAxisScaleMinOriginal As Single
    Friend m_ZoomXAxisSCaleMaxOriginal As Single
    Friend m_ZoomYAxisScaleMinOriginal As Single
    Friend m_ZoomYAxisScaleMaxOriginal As Single

    Friend m_ZoomOffsetZ As Single
    Friend m_ZoomTargetOffsetZ As Single

    Friend m_ZoomZAxisScaleMinOriginal As Single
    Friend m_ZoomZAxisScaleMaxOriginal As Single


    ' Events

    Public Event BeginPaint As BeginPaintEventHandler
    ''' <summary>
    ''' Handlers attach through AddHandler or WithEvents; RaiseEvent on an event that has no
    ''' handlers does nothing and raises no error.
    ''' </summary>
    Public Event AfterPaint As AfterPaintEventHandler

    Public Event ValueClick As ValueClickEventHandler


    ' protected fields

    Private m_arrLegendCaptions() As String
    Private m_arrLegendColors() As Brush

    ''' <summary>
    ''' gp is Protected, so a class derived from this control can use it; GraphicsPath is
    ''' IDisposable too.
    ''' </summary>
    Protected gp As GraphicsPath

End Class
