' Gives the chart control a reflection-based reset and copy, the animated zoom, and most of its
' public settings. Reset and Clone walk the TypeDescriptor property list and copy values between
' this chart and a fresh instance, holding the auto-refresh flag back until every value is in
' place. Zoom state is split into target values, written by ZoomFactor and ZoomRestore, and
' current values, which TimerEventProcessor eases toward the targets on each timer tick before
' redrawing. ValidateZoomScaleParameters freezes automatic axis scales when zoom is switched on,
' and ZoomRestore later returns to those frozen bounds. Most property setters store a backing
' field and then call m_RefreshGraph, though some deliberately do not.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Data
Imports System.Collections

Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

#Region "Methods"
    Public Sub Reset(ByVal clearData As Boolean)
        ' Default values come from a newly constructed chart, so whatever the constructor assigns
        ' is what Reset restores.
        Dim oDefaultChart As Super2d3dGraph = New Super2d3dGraph
        Dim oDefaultProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(oDefaultChart)
        Dim oCurrentProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me)
        ' Only the field is switched off, not the AutoRefresh property, so the old value can be
        ' put back unchanged once the copy loop ends.
        Dim currentAutoRefresh As Boolean = m_blnAutoRefresh

        m_blnAutoRefresh = False

        For Each oDefaultProperty As PropertyDescriptor In oDefaultProperties
            ' Only writable properties whose component type is Super2d3dGraph are copied, so
            ' members inherited from UserControl keep their current values. Series is skipped
            ' unless clearData is True, which lets a caller reset the styling but keep the data.
            If (clearData Or Not (oDefaultProperty.Name = "Series")) And Not oDefaultProperty.IsReadOnly And oDefaultProperty.ComponentType.Name = "Super2d3dGraph" Then
                ' Both collections describe the same type, so the matching descriptor is then
                ' fetched by name and written on this instance with the value read from the
                ' default chart.
                If oCurrentProperties.Contains(oDefaultProperty) Then
                    Dim oTargetProperty As PropertyDescriptor = oCurrentProperties(oDefaultProperty.Name)

                    oTargetProperty.SetValue(Me, oDefaultProperty.GetValue(oDefaultChart))
                End If
            End If
        Next oDefaultProperty

        m_blnAutoRefresh = currentAutoRefresh

        ' If auto-refresh was on before the reset, one RefreshChart runs here after all properties
        ' have changed, rather than one per property.
        If m_blnAutoRefresh Then
            Call Me.RefreshChart()
        End If
    End Sub
    ' Make a clone of this object
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Cloning runs in two passes. Readable values are first gathered by property name, then
        ' written onto a new chart, so a property that fails on either side is skipped without
        ' stopping the rest.
        Dim mapProperties As Hashtable = New Hashtable

        Dim oClonedChart As Super2d3dGraph = New Super2d3dGraph
        ' Auto-refresh stays off on the new chart while its properties are assigned. The source's
        ' AutoRefresh value is applied only after the loop ends.
        oClonedChart.AutoRefresh = False

        Dim oProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me)

        For Each oProperty As PropertyDescriptor In oProperties
            Try
                ' Only properties whose declared type is marked serializable are copied. Values
                ' are passed on as they are, so reference values such as the gauge arrays end up
                ' as the same objects in both charts, and changing an element on one chart shows
                ' on the other.
                If oProperty.PropertyType.IsSerializable Then
                    mapProperties.Add(oProperty.Name, oProperty.GetValue(Me))
                End If
            Catch ex As Exception
                ' Skip properties that cannot be read
            End Try
        Next

        ' Stays False if AutoRefresh was not captured in the first pass, so the clone then ends
        ' with auto-refresh off.
        Dim blnAutoRefresh As Boolean
        Dim oClonedProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(oClonedChart)
        For Each oProperty As PropertyDescriptor In oClonedProperties
            If mapProperties.Contains(oProperty.Name) Then
                Dim valObj As Object = mapProperties.Item(oProperty.Name)

                Try
                    ' AutoRefresh is held back rather than set here, so assigning it cannot
                    ' trigger a refresh in the middle of the copy.
                    If oProperty.Name = "AutoRefresh" Then
                        blnAutoRefresh = CBool(valObj)
                    Else
                        ' A read-only property appears in the map too, but writing it throws and
                        ' the exception is swallowed, so its value is simply not copied.
                        oProperty.SetValue(oClonedChart, valObj)
                    End If
                Catch ex As Exception
                    ' Skip properties that cannot be set
                End Try
            End If
        Next
        oClonedChart.AutoRefresh = blnAutoRefresh

        Return oClonedChart
    End Function
#End Region

#Region "Properties"
    ''' <summary>
    ''' When zoom is enabled, turns every automatic axis scale into a fixed one, using the
    ''' current series extremes, which also become the scales ZoomRestore returns to. Zooming
    ''' then works on stable ranges. Axes that are already fixed are left untouched. Doubles are narrowed to Single here, so very large or very
    ''' precise extremes lose digits.
    ''' </summary>
    Private Sub ValidateZoomScaleParameters()
        If m_ZoomEnabled = False Then Exit Sub
        ' Either fixed mode counts as fixed on the X axis. The date-time bounds and the numeric
        ' bounds are both captured, so either kind of X scale can be restored later.
        If (m_XAxisScaleMode <> SCALEMODE.SCALEMODE_FIXED) And (m_XAxisScaleMode <> SCALEMODE.SCALEMODE_FIXED_DATETIME) Then
            m_XAxisScaleMinimumDateTime = m_XAxisMinDateTime
            m_XAxisScaleMaximumDateTime = m_XAxisMaxDateTime
            m_XAxisScaleMinimumNumeric = CSng(m_dblSeriesMinX)
            m_XAxisScaleMaximumNumeric = CSng(m_dblSeriesMaxX)
            m_ZoomXAxisScaleMinOriginal = m_XAxisScaleMinimumNumeric
            m_ZoomXAxisSCaleMaxOriginal = m_XAxisScaleMaximumNumeric

            ' Date-based XY styles switch to the fixed date-time mode and all other styles switch
            ' to plain fixed, so the frozen scale keeps the kind of axis the style draws.
            If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Then
                m_XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED_DATETIME
            Else
                m_XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
            End If
        End If

        ' The Y and Z axes have only the plain fixed mode to compare against.
        If m_YAxisScaleMode <> SCALEMODE.SCALEMODE_FIXED Then
            m_YAxisScaleMinimum = CSng(m_dblSeriesMinY)
            m_YAxisScaleMaximum = CSng(m_dblSeriesMaxY)
            m_ZoomYAxisScaleMinOriginal = m_YAxisScaleMinimum
            m_ZoomYAxisScaleMaxOriginal = m_YAxisScaleMaximum

            m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
        End If

        If m_ZAxisScaleMode <> SCALEMODE.SCALEMODE_FIXED Then
            m_ZAxisScaleMinimumNumeric = CSng(m_dblSeriesMinZ)
            m_ZAxisScaleMaximumNumeric = CSng(m_dblSeriesMaxZ)
            m_ZoomZAxisScaleMinOriginal = m_ZAxisScaleMinimumNumeric
            m_ZoomZAxisScaleMaxOriginal = m_ZAxisScaleMaximumNumeric

            m_ZAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
        End If
    End Sub
    ''' <summary>
    ''' Runs on each tick of timerZoom. It moves the current zoom factor and the X, Y and Z offsets
    ''' halfway toward their targets, which gives an easing motion. For example, with ZoomInterval
    ''' 0.5 the factor stops moving once it is within 0.05 of its target, so going from 1 toward 5
    ''' it takes the values 3, 4, 4.5, 4.75, 4.875, 4.9375, 4.96875 and then stops after seven
    ''' ticks.
    ''' </summary>
    Private Sub TimerEventProcessor(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        Dim blnChanged As Boolean

        If Math.Abs(m_ZoomTargetFactor - m_ZoomFactor) > (m_ZoomInterval / 10.0) Then
            m_ZoomFactor = m_ZoomFactor + ((m_ZoomTargetFactor - m_ZoomFactor) / 2)
            ' The factor is clamped to the range ZoomInterval to 90. The target is clamped as well
            ' so that the next tick does not push the factor back out of range.
            If m_ZoomFactor < m_ZoomInterval Then
                m_ZoomTargetFactor = m_ZoomInterval
                m_ZoomFactor = m_ZoomInterval
            ElseIf m_ZoomFactor > 90 Then
                m_ZoomTargetFactor = 90
                m_ZoomFactor = 90
            End If
            blnChanged = True
        End If

        ' Offsets stop moving once they are within 1 unit of their target. The public offset
        ' setters write the current value and not the target, so while the timer runs, a differing
        ' target pulls the offset back toward it.
        If Math.Abs(m_ZoomTargetOffsetX - m_ZoomOffsetX) > 1 Then
            m_ZoomOffsetX = m_ZoomOffsetX + (m_ZoomTargetOffsetX - m_ZoomOffsetX) / 2
            blnChanged = True
        End If

        If Math.Abs(m_ZoomTargetOffsetY - m_ZoomOffsetY) > 1 Then
            m_ZoomOffsetY = m_ZoomOffsetY + (m_ZoomTargetOffsetY - m_ZoomOffsetY) / 2
            blnChanged = True
        End If

        If Math.Abs(m_ZoomTargetOffsetZ - m_ZoomOffsetZ) > 1 Then
            m_ZoomOffsetZ = m_ZoomOffsetZ + ((m_ZoomTargetOffsetZ - m_ZoomOffsetZ) / 2)
            blnChanged = True
        End If

        ' While anything is still moving, frames are drawn at HighSpeed smoothing with the caption
        ' cleared. The user's quality setting is put back right after each frame is drawn.
        If blnChanged Then
            Dim saveQuality As SmoothingMode = Me.m_Quality
            Me.m_Quality = SmoothingMode.HighSpeed
            m_caption = Nothing
            Me.m_RefreshGraph(True)
            Me.m_Quality = saveQuality
            m_ZoomOldChanges = True
        ElseIf m_ZoomOldChanges Then
            Me.m_RefreshGraph(True)
            m_ZoomOldChanges = False
        End If
    End Sub
    Public Property ZoomEnabled() As Boolean
        Get
            Return m_ZoomEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_ZoomEnabled = Value
            If Value Then
                ' Scales are frozen only when series data already exists. Enabling zoom before
                ' data is loaded leaves the axes in their automatic modes.
                Call Me.ValidateParameters()
                ' A chart that already holds data zooms on its shown scales from now on.
                If IsArray(m_arrSeries) Then ValidateZoomScaleParameters()
                ' Removing the handler before adding it keeps repeated enabling from attaching
                ' TimerEventProcessor twice. Two delegates that share a target and a method
                ' compare equal, so the removal matches the earlier one.
                RemoveHandler timerZoom.Tick, New System.EventHandler(AddressOf Me.TimerEventProcessor)
                AddHandler timerZoom.Tick, New System.EventHandler(AddressOf Me.TimerEventProcessor)
                timerZoom.Interval = 10
                timerZoom.Start()
            Else
                ' Stop Timer
                timerZoom.Enabled = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' No redraw is requested and the value is not validated. It sets both the lower clamp of the
    ''' zoom factor and the convergence threshold of the animation, which is one tenth of this
    ''' value.
    ''' </summary>
    Public Property ZoomInterval() As Single
        Get
            Return m_ZoomInterval
        End Get
        Set(ByVal Value As Single)
            m_ZoomInterval = Value
        End Set
    End Property
    Public Property ZoomFactor() As Single
        Get
            Return m_ZoomFactor
        End Get
        Set(ByVal Value As Single)
            ' Only the target is written, so the getter keeps returning the old factor until timer
            ' ticks have eased the current value toward the target. With zoom disabled the timer
            ' is stopped and the current factor does not move.
            m_ZoomTargetFactor = Value
        End Set
    End Property
    Public Property ZoomOffsetX() As Single
        Get
            Return m_ZoomOffsetX
        End Get
        Set(ByVal Value As Single)
            ' This and the other offset setters write the current value directly and request no
            ' redraw. The timer redraws on its next tick if the value differs from the target by
            ' more than 1.
            m_ZoomOffsetX = Value
        End Set
    End Property
    Public Property ZoomMode() As ZOOM_MODE
        Get
            Return m_ZoomMode
        End Get
        Set(ByVal Value As ZOOM_MODE)
            m_ZoomMode = Value
        End Set
    End Property
    Public Property ZoomOffsetY() As Single
        Get
            Return m_ZoomOffsetY
        End Get
        Set(ByVal Value As Single)
            m_ZoomOffsetY = Value
        End Set
    End Property
    Public Property ZoomOffsetZ() As Single
        Get
            Return m_ZoomOffsetZ
        End Get
        Set(ByVal Value As Single)
            m_ZoomOffsetZ = Value
        End Set
    End Property
    Public Sub ZoomRestore()
        ' Current and target values are both reset, so the view jumps straight back with no
        ' animation.
        m_ZoomTargetFactor = 1
        m_ZoomFactor = 1
        m_ZoomOffsetX = 0
        m_ZoomOffsetY = 0
        m_ZoomOffsetZ = 0
        m_ZoomTargetOffsetX = 0
        m_ZoomTargetOffsetY = 0
        m_ZoomTargetOffsetZ = 0
        ' The scale bounds recorded by ValidateZoomScaleParameters are applied through the public
        ' axis properties.
        XAxisScaleMaximum = m_ZoomXAxisSCaleMaxOriginal
        XAxisScaleMinimum = m_ZoomXAxisScaleMinOriginal
        YAxisScaleMaximum = m_ZoomYAxisScaleMaxOriginal
        YAxisScaleMinimum = m_ZoomYAxisScaleMinOriginal
        ZAxisScaleMaximum = m_ZoomZAxisScaleMaxOriginal
        ZAxisScaleMinimum = m_ZoomZAxisScaleMinOriginal
        Call Me.m_RefreshGraph(True)
    End Sub
    Public ReadOnly Property AvailableStyles() As Object()
        Get
            ' Returns a two-element array of the names table followed by the values table. Names
            ' is swapped by BuiltinDialogLanguage, so its contents follow the language that was
            ' chosen.
            Return New Object() {names, values}
        End Get
    End Property
    Public Property HotSpotsHitTestPrecision() As Integer
        Get
            Return m_HotSpotHitTestPrecision
        End Get
        Set(ByVal Value As Integer)
            m_HotSpotHitTestPrecision = Value
        End Set
    End Property
    Public Property ShowFrontLayer() As Boolean
        Get
            Return m_FrontLayerShow
        End Get
        Set(ByVal Value As Boolean)
            m_FrontLayerShow = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property FrontLayerColor() As Color
        Get
            Return m_FrontLayerColor
        End Get
        Set(ByVal Value As Color)
            m_FrontLayerColor = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    ''' <summary>
    ''' Each gauge property holds one array for all gauges. The setter stores the caller's array
    ''' itself, so changing an element later requests no redraw until some other change causes one.
    ''' </summary>
    Public Property GaugesScaleMode() As SCALEMODE()
        Get
            Return m_GaugesScaleMode
        End Get
        Set(ByVal Value As SCALEMODE())
            m_GaugesScaleMode = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugesScaleMaximum() As Single()
        Get
            Return m_GaugesScaleMaximum
        End Get
        Set(ByVal Value As Single())
            m_GaugesScaleMaximum = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugesScaleMinimum() As Single()
        Get
            Return m_GaugesScaleMinimum
        End Get
        Set(ByVal Value As Single())
            m_GaugesScaleMinimum = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugesDividersCount() As Integer()
        Get
            Return m_GaugesDividersCount
        End Get
        Set(ByVal Value As Integer())
            m_GaugesDividersCount = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugesNumericFormat() As String()
        Get
            Return m_GaugesNumericFormat
        End Get
        Set(ByVal Value As String())
            m_GaugesNumericFormat = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property PieBorderStyle() As Pen
        Get
            Return m_PieBorderStyle
        End Get
        Set(ByVal Value As Pen)
            m_PieBorderStyle = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ShowValuesMin() As Double
        Get
            Return m_dblShowValuesMin
        End Get
        Set(ByVal Value As Double)
            m_dblShowValuesMin = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ShowValuesMax() As Double
        Get
            Return m_dblShowValuesMax
        End Get
        Set(ByVal Value As Double)
            m_dblShowValuesMax = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GridLineStyle() As Pen
        Get
            Return m_GridLineStyle
        End Get
        Set(ByVal Value As Pen)
            m_GridLineStyle = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    ''' <summary>
    ''' Stores the caller's array of lists as it is. Changing the lists later does not trigger a
    ''' redraw.
    ''' </summary>
    Public Property ItemColors() As Collections.ArrayList()
        Get
            Return m_ItemsColor
        End Get
        Set(ByVal Value As Collections.ArrayList())
            m_ItemsColor = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    ''' <summary>
    ''' The image is kept in the control's own field rather than the base class. Assigning any
    ''' image, including Nothing, also switches the background style to image.
    ''' </summary>
    Public Overrides Property BackgroundImage() As Image
        Get
            Return m_BackgroundImage
        End Get
        Set(ByVal Value As Image)
            m_BackgroundImage = Value
            m_BackStyle = STYLEBACKGROUND.STYLEBACKGROUND_IMAGE
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property SurfaceBrushStyle() As Brush
        Get
            Return m_SurfaceBrushStyle
        End Get
        Set(ByVal value As Brush)
            m_SurfaceBrushStyle = value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property SurfaceGradientType() As SURFACE_GRADIENT_TYPE
        Get
            Return m_SurfaceGradientType
        End Get
        Set(ByVal value As SURFACE_GRADIENT_TYPE)
            m_SurfaceGradientType = value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property SurfaceGradientHueStart() As HsbColorUtil
        Get
            Return m_SurfaceGradientHueStart
        End Get
        Set(ByVal value As HsbColorUtil)
            m_SurfaceGradientHueStart = value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property SurfaceGradientHueEnd() As HsbColorUtil
        Get
            Return m_SurfaceGradientHueEnd
        End Get
        Set(ByVal value As HsbColorUtil)
            m_SurfaceGradientHueEnd = value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property SurfaceWireOnly() As Boolean
        Get
            Return m_SurfaceWireOnly
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike most setters here, this one requests no redraw, so the change shows on the
            ' next refresh.
            m_SurfaceWireOnly = Value
        End Set
    End Property
    Public Property SurfaceBrushMinBrightness() As Integer
        Get
            Return m_SurfaceBrushMinBrightness
        End Get
        Set(ByVal Value As Integer)
            m_SurfaceBrushMinBrightness = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property SurfaceBrushMaxBrightness() As Integer
        Get
            Return m_SurfaceBrushMaxBrightness
        End Get
        Set(ByVal Value As Integer)
            ' A maximum that does not exceed the current minimum is ignored without any message.
            ' For example, with a minimum of 50, setting 40 or 50 keeps the old maximum. The
            ' minimum setter has no matching check, so when both values are lowered the minimum
            ' must be set first.
            If Value > m_SurfaceBrushMinBrightness Then
                m_SurfaceBrushMaxBrightness = Value
                Me.m_RefreshGraph(False)
            End If
        End Set
    End Property
    Public Property GanttSetToday() As Date
        Get
            Return m_GanttTodayDate
        End Get
        Set(ByVal value As Date)
            m_GanttTodayDate = value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GanttSetTodayLabel() As String
        Get
            Return m_GanttTodayLabel
        End Get
        Set(ByVal value As String)
            m_GanttTodayLabel = value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property HotSpotNumericFormat() As String
        Get
            Return m_HotSpotNumericFormat
        End Get
        Set(ByVal Value As String)
            ' The hot-spot format, color and tooltip setters request no redraw, so their new
            ' values take effect only on later drawing.
            m_HotSpotNumericFormat = Value
        End Set
    End Property
    Public Property HotSpotDateTimeFormat() As String
        Get
            Return m_HotSpotDateTimeFormat
        End Get
        Set(ByVal Value As String)
            m_HotSpotDateTimeFormat = Value
        End Set
    End Property
    Public Property HotSpotShowCross() As Boolean
        Get
            Return m_HotSpotCross
        End Get
        Set(ByVal Value As Boolean)
            m_HotSpotCross = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property HotSpotCrossLineStyle() As Pen
        Get
            Return m_HotSpotCrossLineStyle
        End Get
        Set(ByVal Value As Pen)
            m_HotSpotCrossLineStyle = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property HotSpotTooltips() As Collections.ArrayList()
        Get
            Return m_HotSpotToolTips
        End Get
        Set(ByVal Value As Collections.ArrayList())
            m_HotSpotToolTips = Value
        End Set
    End Property
    Public Property ValuesCaptions() As String()
        Get
            Return m_ValuesCaptions
        End Get
        Set(ByVal Value As String())
            m_ValuesCaptions = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property YAxisIndicators() As YAXIS_INDICATORS()
        Get
            Return m_YAxisIndicators
        End Get
        Set(ByVal Value As YAXIS_INDICATORS())
            m_YAxisIndicators = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeMarginFactor() As Single
        Get
            Return m_GaugeMarginFactor
        End Get
        Set(ByVal Value As Single)
            m_GaugeMarginFactor = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeNeedleStyle() As Pen()
        Get
            Return m_GaugeNeedleStyle
        End Get
        Set(ByVal Value As Pen())
            m_GaugeNeedleStyle = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeBigTickStyle() As Pen()
        Get
            Return m_GaugeBigTickStyle
        End Get
        Set(ByVal Value As Pen())
            m_GaugeBigTickStyle = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeSmallTickStyle() As Pen()
        Get
            Return m_GaugeSmallTickStyle
        End Get
        Set(ByVal Value As Pen())
            m_GaugeSmallTickStyle = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeBackStyle() As SolidBrush()
        Get
            Return m_GaugeBackStyle
        End Get
        Set(ByVal Value As SolidBrush())
            m_GaugeBackStyle = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeBorderStyle() As Pen()
        Get
            Return m_GaugeBorderStyle
        End Get
        Set(ByVal Value As Pen())
            m_GaugeBorderStyle = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeRangeColors() As Collections.ArrayList()
        Get
            Return m_GaugeRangeColors
        End Get
        Set(ByVal Value As Collections.ArrayList())
            m_GaugeRangeColors = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeTitles() As String()
        Get
            Return m_GaugeTitles
        End Get
        Set(ByVal Value As String())
            m_GaugeTitles = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeTitlesFont() As Font
        Get
            Return m_GaugeTitlesFont
        End Get
        Set(ByVal Value As Font)
            m_GaugeTitlesFont = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeCentralCircleRadius() As Single()
        Get
            Return m_GaugeCentralCircleRadius
        End Get
        Set(ByVal Value As Single())
            m_GaugeCentralCircleRadius = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeCentralCircleBackStyle() As SolidBrush()
        Get
            Return m_GaugeCentralCircleBackStyle
        End Get
        Set(ByVal Value As SolidBrush())
            m_GaugeCentralCircleBackStyle = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property GaugeCentralCircleBorderStyle() As Pen()
        Get
            Return m_GaugeCentralCircleBorderStyle
        End Get
        Set(ByVal Value As Pen())
            m_GaugeCentralCircleBorderStyle = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property LegendFont() As Font
        Get
            Return m_LegendFont
        End Get
        Set(ByVal Value As Font)
            m_LegendFont = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property HotSpotColor() As Color
        Get
            Return m_HotSpotColor
        End Get
        Set(ByVal Value As Color)
            m_HotSpotColor = Value
        End Set
    End Property
    Public Property HotSpotBackColor() As Color
        Get
            Return m_HotSpotBackColor
        End Get
        Set(ByVal Value As Color)
            m_HotSpotBackColor = Value
        End Set
    End Property
    Public Property HotSpotOutlineEnabled() As Boolean
        Get
            Return m_HotSpotOutlineEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_HotSpotOutlineEnabled = Value
            ' Only disabling has a visible effect here, because it clears the selection and
            ' redraws. Enabling only sets the flag.
            If Value = False Then
                Call Me.SelectionClear()
                Call Me.m_RefreshGraph(True)
            End If
        End Set
    End Property
    Public Property HotSpotOutlineStyle() As Pen
        Get
            Return m_HotSpotOutlineStyle
        End Get
        Set(ByVal value As Pen)
            m_HotSpotOutlineStyle = value
        End Set
    End Property
    Public Property HotSpotsEnabled() As Boolean
        Get
            Return m_blnHotSpots
        End Get
        Set(ByVal Value As Boolean)
            m_blnHotSpots = Value
            ' Disabling clears the caption and redraws at once. Enabling waits for the next
            ' refresh.
            If Value = False Then
                m_caption = Nothing
                Call Me.m_RefreshGraph(True)
            End If
        End Set
    End Property
    Public Property XAxisLabelsRotated90() As Boolean
        Get
            Return m_blnXAxisLabelsRotated90
        End Get
        Set(ByVal Value As Boolean)
            m_blnXAxisLabelsRotated90 = Value
            ' The other rotation flag is cleared whatever value is assigned, so the two label
            ' rotations are never left on together through this setter.
            m_blnXAxisLabelsRotated = False
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ShadowSmooth() As Boolean
        Get
            Return m_blnShadowSmooth
        End Get
        Set(ByVal Value As Boolean)
            m_blnShadowSmooth = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ShadowColored() As Boolean
        Get
            Return m_blnColoredShadows
        End Get
        Set(ByVal Value As Boolean)
            m_blnColoredShadows = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ShadowOffset() As Integer
        Get
            Return m_intShadowOffset
        End Get
        Set(ByVal Value As Integer)
            m_intShadowOffset = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property LegendBackColor() As Color
        Get
            Return m_LegendBackColor
        End Get
        Set(ByVal Value As Color)
            m_LegendBackColor = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property XAxisColor() As Color
        Get
            Return m_XAxisColor
        End Get
        Set(ByVal Value As Color)
            m_XAxisColor = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property XAxisAngle() As Single
        Get
            Return m_XYZ_XAngle
        End Get
        Set(ByVal Value As Single)
            m_XYZ_XAngle = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property XAxisReverseOrder() As Boolean
        Get
            Return m_XAxisReverse
        End Get
        Set(ByVal Value As Boolean)
            m_XAxisReverse = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property YAxisAngle() As Single
        Get
            Return m_XYZ_YAngle
        End Get
        Set(ByVal Value As Single)
            m_XYZ_YAngle = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ZAxisAngle() As Single
        Get
            Return m_XYZ_ZAngle
        End Get
        Set(ByVal Value As Single)
            m_XYZ_ZAngle = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ZAxisValuesFont() As Font
        Get
            Return m_ZAxisValuesFont
        End Get
        Set(ByVal Value As Font)
            m_ZAxisValuesFont = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ZAxisNumericFormat() As String
        Get
            Return m_ZAxisNumericFormat
        End Get
        Set(ByVal Value As String)
            m_ZAxisNumericFormat = Value
            ' A format of a single space hides the Z tick marks by setting their length to 0. Any
            ' other format sets the length to 5. Either way an earlier ZAxisTickLength value is
            ' overwritten, so the format must be set before a custom tick length.
            If Value = " " Then
                m_ZAxisTickLength = 0
            Else
                m_ZAxisTickLength = 5
            End If
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property YAxisColor() As Color
        Get
            Return m_YAxisColor
        End Get
        Set(ByVal Value As Color)
            m_YAxisColor = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ZAxisColor() As Color
        Get
            Return m_ZAxisColor
        End Get
        Set(ByVal Value As Color)
            m_ZAxisColor = Value
            Call Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property CompositeMode() As Boolean
        Get
            Return m_blnCompositeMode
        End Get
        Set(ByVal Value As Boolean)
            ' Stored without a redraw.
            m_blnCompositeMode = Value
        End Set
    End Property

    Public Property ChartInnerRectangle() As Rectangle
        Get
            Return m_rectChart
        End Get
        Set(ByVal Value As Rectangle)
            ' Overwrites the inner chart rectangle directly and requests no redraw.
            m_rectChart = Value
        End Set
    End Property
    Public Property YAxisLeftWidth() As Integer
        Get
            Return m_YAxisLeftWidth
        End Get
        Set(ByVal Value As Integer)
            m_YAxisLeftWidth = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property YAxisRightWidth() As Integer
        Get
            Return m_YAxisRightWidth
        End Get
        Set(ByVal Value As Integer)
            m_YAxisRightWidth = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    ''' <summary>
    ''' This is the class's default indexed property. It returns the current width only for the side
    ''' given by YAxisLocation and 0 for any other side. A zero width first triggers
    ''' m_RefreshGraph(True) and the field is read after that call. The setter ignores whichYAxis.
    ''' </summary>
    Default Public Property YAxisCurrentWidth(ByVal whichYAxis As STYLEYAXISLOCATION) As Integer
        Get
            If whichYAxis = m_YAxisLocation Then
                If m_YAxisCurrentWidth = 0 Then
                    Me.m_RefreshGraph(True)
                End If
                Return m_YAxisCurrentWidth
            End If
            Return 0
        End Get
        Set(ByVal Value As Integer)
            m_YAxisCurrentWidth = Value
        End Set
    End Property
    Public Property YAxisTickLength() As Integer
        Get
            Return m_YAxisTickLength
        End Get
        Set(ByVal Value As Integer)
            m_YAxisTickLength = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property XAxisTickLength() As Integer
        Get
            Return m_XAxisTickLength
        End Get
        Set(ByVal Value As Integer)
            m_XAxisTickLength = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ZAxisTickLength() As Integer
        Get
            Return m_ZAxisTickLength
        End Get
        Set(ByVal Value As Integer)
            m_ZAxisTickLength = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property ZAxisDividersCount() As Long
        Get
            Return m_lngNumDividersZ
        End Get
        Set(ByVal Value As Long)
            m_lngNumDividersZ = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
#Region "SVG"
    Public Function CreateSVG(ByVal scaleToFit As Boolean) As String
        ' The svgMode flag is set before RefreshChart and the text is read afterwards. The flag is
        ' cleared before returning, so later refreshes run with it off.
        _g.svgMode = True
        RefreshChart()
        Dim ret As String = _g.svgText(scaleToFit)
        _g.svgMode = False
        Return ret
    End Function
#End Region
#Region "Charts Properties"
    Public Function ChartCount() As Integer
        Return m_Charts.Count
    End Function
    Public Sub ChartAddNew()
        ' Adds a chart built with all default settings.
        ChartAdd(New Super2d3dGraph)
    End Sub
    Friend ReadOnly Property ItemsSelected() As ArrayList
        Get
            ' Returns the live list, so code in the same assembly that changes it changes this
            ' chart's selection.
            Return m_ItemsSelected
        End Get
    End Property
    Public Sub ChartAdd(ByVal oChart As Super2d3dGraph)
        m_Charts.Add(oChart)
    End Sub
    Public Function ChartItem(ByVal index As Integer) As Super2d3dGraph
        ' Collections are 1 based in VB
        Return CType(m_Charts.Item(index), Super2d3dGraph)
    End Function
    ''' <summary>
    ''' Indexes of 1 or less are ignored, so the first chart, by the 1-based numbering that
    ''' ChartItem uses, always stays in the collection.
    ''' </summary>
    Public Sub ChartRemove(ByVal index As Integer)
        'Do not remove first Chart!!!
        If index > 1 Then
            m_Charts.Remove(index)
        End If
    End Sub
#End Region
#End Region
#Region "Class Properties"
    Public Property YAxisLocation() As STYLEYAXISLOCATION
        Get
            Return m_YAxisLocation
        End Get
        Set(ByVal Value As STYLEYAXISLOCATION)
            m_YAxisLocation = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property XAxisHeight() As Integer
        Get
            Return m_intXAxisHeight
        End Get
        Set(ByVal Value As Integer)
            m_intXAxisHeight = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property YAxisValuesFont() As Font
        Get
            Return m_YAxisValuesFont
        End Get
        Set(ByVal Value As Font)
            m_YAxisValuesFont = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property XAxisValuesFont() As Font
        Get
            Return m_XAxisValuesFont
        End Get
        Set(ByVal Value As Font)
            m_XAxisValuesFont = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    ' Returns the number of dimensions of the Series type
    Public ReadOnly Property SeriesDimensions() As Integer
        Get
            ' With no series data, the dimension count is looked up from the current style's
            ' position in values and read from chartDimensions. With data, the first point of the
            ' first series decides: a scalar gives 1 and an array gives its length, so an {x, y}
            ' point gives 2. Returning Nothing from an Integer property yields 0, so an unknown
            ' style, an empty first series or any exception all give 0.
            Dim intPos As Integer

            Try
                If IsArray(m_arrSeries) = False Then
                    ' Find how many dimensions has the current Series Style
                    For intPos = 1 To values.Length
                        If values(intPos - 1) = m_lngStyle Then
                            Return chartDimensions(intPos - 1)
                        End If
                    Next intPos
                    Return Nothing
                ElseIf m_arrSeries(0) Is Nothing Then
                    Return Nothing
                ElseIf IsArray(m_arrSeries(0)(0)) = False Then
                    Return 1
                Else
                    Return CInt(m_arrSeries(0)(0).length)
                End If
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    Public Property SeriesBorderStyle() As Pen()
        Get
            Return m_arrSeriesBorderStyle
        End Get
        Set(ByVal Value As Pen())
            m_arrSeriesBorderStyle = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property BuiltinDialogAllowed() As Boolean
        Get
            Return m_blnAllowBuiltinDialog
        End Get
        Set(ByVal Value As Boolean)
            m_blnAllowBuiltinDialog = Value
            ' Enabling rebuilds the context menu. Disabling removes it entirely.
            If m_blnAllowBuiltinDialog Then
                Call m_RefreshContextualMenu()
            Else
                Me.ContextMenu = Nothing
            End If
        End Set
    End Property
    Public Property BuiltinDialogLanguage() As LANGUAGE
        Get
            Return m_BultInDialogLanguage
        End Get
        Set(ByVal value As LANGUAGE)
            m_BultInDialogLanguage = value
            ' Switches the names, additional-calculation and background-style tables together. A
            ' LANGUAGE value that matches no case leaves all three tables unchanged.
            Select Case value
                Case LANGUAGE.LANG_ENGLISH
                    names = names_English
                    additionalCalculations = additionalCalculations_English
                    backgroundStyles = backgroundStyles_English

                Case LANGUAGE.LANG_SPANISH
                    names = names_Spanish
                    additionalCalculations = additionalCalculations_Spanish
                    backgroundStyles = backgroundStyles_Spanish
            End Select
            ' The menu is rebuilt only when the built-in dialog is allowed, so its captions change
            ' language at once.
            If m_blnAllowBuiltinDialog Then
                Call m_RefreshContextualMenu()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Values above 1 are taken as an absolute thickness, while values of 1 or less are a fraction
    ''' of maxWidth. For example, with maxWidth 40, a thickness of 0.5 gives 20, a thickness of 1
    ''' gives 40, and a thickness of 12 gives 12.
    ''' </summary>
    Private ReadOnly Property m_sngCalcThickness(ByVal maxWidth As Single) As Single
        Get
            If m_sngThickness > 1 Then
                Return m_sngThickness
            Else
                Return maxWidth * m_sngThickness
            End If
        End Get
    End Property
    Public Property Thickness() As Single
        Get
            Return m_sngThickness
        End Get
        Set(ByVal Value As Single)
            m_sngThickness = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property SeriesGap() As Single
        Get
            Return m_sngSeriesGap
        End Get
        Set(ByVal Value As Single)
            m_sngSeriesGap = Value
            Me.m_RefreshGraph(False)
        End Set
    End Property
    Public Property HoleSize() As Integer
        Get
            Return m_intHoleSize
        End Get
        Set(ByVal Value As Integer)
            ' Clamped to the range 5 to 95, so 2 is stored as 5 and 120 as 95.
            m_intHoleSize = Math.Min(Math.Max(Value, 5), 95)
            Me.m_RefreshGraph(False)
        End Set
    End Property
#End Region
End Class
