#Region "Imports"

Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO

#End Region

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

#Region "Public Properties"

#Region "Options For Items_legend Only"

    ''' <summary>
    ''' Gets or sets a value indicating if the points of the polygons must be represented as symbols.
    ''' 
    '''  If the <see cref="PointStyle"/> property value is "none" no points are available.
    ''' </summary>
    Public Property ShowPoints() As Boolean
        Get
            Return m_blnShowPoints
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowPoints = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating the arrangement of the labels alongside the wall of the graphic
    ''' </summary>
    Public Property LegendAlignment() As STYLEALIGNMENT
        Get
            Return m_LegendAlignment
        End Get
        Set(ByVal Value As STYLEALIGNMENT)
            m_LegendAlignment = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Options For Axis"

    ''' <summary>
    ''' Gets or sets the texts that appear in the Y axis of the graphic.
    ''' 
    '''  If the Style is Rows it is X_Axis_Title and if the style is Columns it is Y_Axis_Title
    ''' </summary>
    Public Property YAxisTitle() As String
        Get
            Return m_YAxisTitle
        End Get
        Set(ByVal Value As String)
            m_YAxisTitle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font used to display text appearing in the Y axis of the graphic.
    ''' </summary>
    Public Property YAxisTitleFont() As Font
        Get
            Return m_YAxisTitleFont
        End Get
        Set(ByVal Value As Font)
            m_YAxisTitleFont = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the texts that appear in the X axis of the graphic.
    ''' 
    '''  If the Style is Rows it is Y_Axis_Title and if the style is Columns it is X_Axis_Title
    ''' </summary>
    Public Property XAxisTitle() As String
        Get
            Return m_XAxisTitle
        End Get
        Set(ByVal Value As String)
            m_XAxisTitle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font used to display text appearing in the X axis of the graphic.
    ''' </summary>
    Public Property XAxisTitleFont() As Font
        Get
            Return m_XAxisTitleFont
        End Get
        Set(ByVal Value As Font)
            m_XAxisTitleFont = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the texts that appear in the Z axis of the graphic.
    ''' </summary>
    Public Property ZAxisTitle() As String
        Get
            Return m_ZAxisTitle
        End Get
        Set(ByVal Value As String)
            m_ZAxisTitle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font used to display text appearing in the Z axis of the graphic.
    ''' </summary>
    Public Property ZAxisTitleFont() As Font
        Get
            Return m_ZAxisTitleFont
        End Get
        Set(ByVal Value As Font)
            m_ZAxisTitleFont = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating the arrangement of the labels in the axis.
    ''' </summary>
    Public Property ValuesAlignment() As StringAlignment
        Get
            Return m_ValuesAlignment
        End Get
        Set(ByVal Value As StringAlignment)
            m_ValuesAlignment = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Items Legend Options"

    ''' <summary>
    ''' Gets or sets the caption displayed in the legend of the Items (X axis) of the graphic.
    ''' </summary>
    Public Property LegendText() As String
        Get
            Return m_strLegendCaption
        End Get
        Set(ByVal Value As String)
            m_strLegendCaption = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "General Options"

    ''' <summary>
    ''' Gets or sets the texts for ItemsHighlight
    ''' </summary>
    Public Property ItemsHighlight() As String()
        Get
            Return m_arrItemsHighlight
        End Get
        Set(ByVal Value As String())
            ' Stored as given; elements the caller changes later are seen on the next redraw.
            m_arrItemsHighlight = Value

            m_RefreshGraph(False)
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the images that will be assigned to each Series.
    ''' </summary>
    Public Property SeriesPictures() As Image()
        Get
            Return m_arrSeriesPictures
        End Get
        Set(ByVal Value As Image())
            ' Stored as given; elements the caller changes later are seen on the next redraw.
            m_arrSeriesPictures = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Options For Axis"

    ''' <summary>
    ''' Gets or sets as Strings the numeric labels in YAxis.
    ''' 
    ''' Example:
    '''     
    '''  <code>
    '''      Crt.YAxisNumericFormat = "C"
    '''  </code>
    ''' 
    ''' Another example:
    ''' 
    '''   Crt.YAxisNumericFormat = "#,##0"
    ''' </summary>
    Public Property YAxisNumericFormat() As String
        Get
            Return m_YAxisNumericFormat
        End Get
        Set(ByVal Value As String)
            m_YAxisNumericFormat = Value
            'A single space hides the labels, so the space used by this axis is set to zero
            If Value = " " Then
                m_YAxisLeftWidth = 0
                m_YAxisTickLength = 0
            Else
                m_YAxisTickLength = 5
            End If

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating how the values in the axis will be scaled.
    ''' 
    '''  - <see cref="SCALEMODE.SCALEMODE_AUTOMATIC"/> means that the names of the axes are shown as texts or numeric values.
    '''  - <see cref="SCALEMODE.SCALEMODE_FIXED"/> means that the axis starts in the value of the <see cref="YAxisScaleMinimum"/> property
    '''     and ends in the value of the <see cref="YAxisScaleMaximum"/> property.
    '''  
    '''     The intermediary values are calculated automatically.
    ''' 
    '''  - <see cref="SCALEMODE.SCALEMODE_LOGARITHMIC"/> means that the scale is given by a base 10 logarithm.
    ''' </summary>
    Public Property YAxisScaleMode() As SCALEMODE
        Get
            Return m_YAxisScaleMode
        End Get
        Set(ByVal Value As SCALEMODE)
            m_YAxisScaleMode = Value

            ' Changing the Y scale mode, minimum or maximum resets the matching gauge setting to
            ' Nothing. The X and Z scale setters do not do this.
            m_GaugesScaleMode = Nothing

            m_DoCalc()
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the minimum extreme value of the axis on the YAxis.
    ''' </summary>
    Public Property YAxisScaleMinimum() As Single
        Get
            Return m_YAxisScaleMinimum
        End Get
        Set(ByVal Value As Single)
            m_YAxisScaleMinimum = Value
            ' Records the value set by the caller as the zoom baseline for this extreme.
            m_ZoomYAxisScaleMinOriginal = Value

            ' Resets the gauge minimum so it no longer overrides this Y minimum.
            m_GaugesScaleMinimum = Nothing
            m_DoCalc()
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the maximum extreme value of the axis on the YAxis.
    ''' </summary>
    Public Property YAxisScaleMaximum() As Single
        Get
            Return m_YAxisScaleMaximum
        End Get
        Set(ByVal Value As Single)
            m_YAxisScaleMaximum = Value
            m_ZoomYAxisScaleMaxOriginal = Value

            ' Resets the gauge maximum so it no longer overrides this Y maximum.
            m_GaugesScaleMaximum = Nothing
            m_DoCalc()
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating how the axis in the ZAxis will be scaled.
    ''' 
    ''' - <see cref="SCALEMODE.SCALEMODE_AUTOMATIC"/> means that the names of the axes are shown as texts or numeric values.
    ''' - <see cref="SCALEMODE.SCALEMODE_FIXED"/> means that the axis starts in the value of the <see cref="ZAxisScaleMinimum"/> property
    '''    and ends in the value of the <see cref="ZAxisScaleMaximum"/> property.
    '''    The intermediary values are calculated automatically.
    ''' 
    ''' - <see cref="SCALEMODE.SCALEMODE_LOGARITHMIC"/> means that the scale is given by a base 10 logarithm.
    ''' </summary>
    Public Property ZAxisScaleMode() As SCALEMODE
        Get
            Return m_ZAxisScaleMode
        End Get
        Set(ByVal Value As SCALEMODE)
            m_ZAxisScaleMode = Value

            ' Changing the Z scale mode recalculates before the redraw, as the X and Y scale modes
            ' do.
            m_DoCalc()
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the minimum extreme value of the axis on the ZAxis.
    ''' </summary>
    Public Property ZAxisScaleMinimum() As Single
        Get
            Return m_ZAxisScaleMinimumNumeric
        End Get
        Set(ByVal Value As Single)
            m_ZAxisScaleMinimumNumeric = Value
            ' Records the value set by the caller as the zoom baseline for this extreme.
            m_ZoomZAxisScaleMinOriginal = Value
            m_DoCalc()
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the maximum extreme value of the axis on the ZAxis.
    ''' </summary>
    Public Property ZAxisScaleMaximum() As Single
        Get
            Return m_ZAxisScaleMaximumNumeric
        End Get
        Set(ByVal Value As Single)
            m_ZAxisScaleMaximumNumeric = Value
            m_ZoomZAxisScaleMaxOriginal = Value
            m_DoCalc()
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating if the ZAxisLabels are rotated.
    ''' </summary>
    Public Property ZAxisLabelsRotated() As Boolean
        Get
            Return m_blnZAxisLabelsRotated
        End Get
        Set(ByVal Value As Boolean)
            m_blnZAxisLabelsRotated = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets as Strings the numeric labels in XAxis.
    ''' 
    ''' <example>
    '''      Crt.XAxisNumericFormat = "C"
    ''' </example>
    ''' 
    ''' Another one:
    ''' 
    ''' <example>
    '''      Crt.XAxisNumericFormat = "#,##0"
    ''' </example>
    ''' If the scaleMode is numeric.
    ''' 
    ''' If the scaleMode is DateTime you must use:
    ''' <code>
    ''' 
    '''  Crt.XAxisNumericFormat = "yyyy.MM.dd"
    ''' </code>
    ''' </summary>
    Public Property XAxisNumericFormat() As String
        Get
            Return m_XAxisNumericFormat
        End Get
        Set(ByVal Value As String)
            ' Unlike the Y format, a single space gets no special handling here.
            m_XAxisNumericFormat = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating how the values in the axis will be scaled.
    ''' 
    ''' - <see cref="SCALEMODE.SCALEMODE_AUTOMATIC"/> means that the names of the axes are shown as texts or numeric values.
    ''' 
    ''' - <see cref="SCALEMODE.SCALEMODE_FIXED"/> means that the axis starts in the value of the <see cref="XAxisScaleMinimum"/> property
    '''    and ends in the value of the <see cref="XAxisScaleMaximum"/> property.
    ''' 
    '''  The intermediary values are calculated automatically.
    ''' 
    '''  - <see cref="SCALEMODE.SCALEMODE_LOGARITHMIC"/> means that the scale is given by a base 10 logarithm.
    ''' </summary>
    Public Property XAxisScaleMode() As SCALEMODE
        Get
            Return m_XAxisScaleMode
        End Get
        Set(ByVal Value As SCALEMODE)
            m_XAxisScaleMode = Value

            m_DoCalc()
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the minimum extreme value of the axis on the XAxis.
    ''' </summary>
    Public Property XAxisScaleMinimum() As Single
        Get
            Return m_XAxisScaleMinimumNumeric
        End Get
        Set(ByVal Value As Single)
            m_XAxisScaleMinimumNumeric = Value
            ' Records the value set by the caller as the zoom baseline for this extreme.
            m_ZoomXAxisScaleMinOriginal = Value

            m_DoCalc()
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the minimum DateTime value in XAxis.
    ''' </summary>
    Public Property XAxisScaleMinimumDateTime() As DateTime
        Get
            Return m_XAxisScaleMinimumDateTime
        End Get
        Set(ByVal Value As DateTime)
            ' Unlike the numeric X minimum, the DateTime bounds only redraw and do not call
            ' m_DoCalc.
            m_XAxisScaleMinimumDateTime = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the maximum extreme value of the axis on the XAxis.
    ''' </summary>
    Public Property XAxisScaleMaximum() As Single
        Get
            Return m_XAxisScaleMaximumNumeric
        End Get
        Set(ByVal Value As Single)
            m_XAxisScaleMaximumNumeric = Value
            m_ZoomXAxisSCaleMaxOriginal = Value

            m_DoCalc()
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the maximum extreme DateTime value of the axis on the XAxis.
    ''' </summary>
    Public Property XAxisScaleMaximumDateTime() As DateTime
        Get
            Return m_XAxisScaleMaximumDateTime
        End Get
        Set(ByVal Value As DateTime)
            ' Like the DateTime minimum, this redraws without calling m_DoCalc.
            m_XAxisScaleMaximumDateTime = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Margins for graphics and some others"

    ''' <summary>
    ''' Gets or sets the space between the top of the chart and the start of the graphic.
    ''' </summary>
    Public Property MarginTop() As Integer
        Get
            Return m_intMarginTop
        End Get
        Set(ByVal Value As Integer)
            m_intMarginTop = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the space between the left margin of the chart and the start of the graphic.
    ''' </summary>
    Public Property MarginLeft() As Integer
        Get
            Return m_intMarginLeft
        End Get
        Set(ByVal Value As Integer)
            m_intMarginLeft = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the space between the Right margin of the chart and the end of the graphic.
    ''' </summary>
    Public Property MarginRight() As Integer
        Get
            Return m_intMarginRight
        End Get
        Set(ByVal Value As Integer)
            m_intMarginRight = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the space between the Bottom margin of the chart and the end of the graphic.
    ''' </summary>
    Public Property MarginBottom() As Integer
        Get
            Return m_intMarginBottom
        End Get
        Set(ByVal Value As Integer)
            m_intMarginBottom = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Read-only here. The value is updated elsewhere in the class.
    ''' </summary>
    Friend ReadOnly Property SeriesMaxY() As Double
        Get
            Return m_dblSeriesMaxY
        End Get
    End Property

    ''' <summary>
    ''' Read-only here. The value is updated elsewhere in the class.
    ''' </summary>
    Friend ReadOnly Property SeriesMinY() As Double
        Get
            Return m_dblSeriesMinY
        End Get
    End Property

#Region "Options For Bars, ..."

    ''' <summary>
    ''' Gets or sets a value indicating if the biggest value in each serie will be marked in the graphic.
    ''' </summary>
    Public Property MarkHighest() As Boolean
        Get
            Return m_blnMarkHighest
        End Get
        Set(ByVal Value As Boolean)
            m_blnMarkHighest = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating if the smaller value in each serie will be marked in the graphic.
    ''' </summary>
    Public Property MarkLowest() As Boolean
        Get
            Return m_blnMarkLowest
        End Get
        Set(ByVal Value As Boolean)
            m_blnMarkLowest = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Common options for Axis"

    ''' <summary>
    ''' Gets or sets if the labels are turned 45 degrees.
    ''' </summary>
    Public Property YAxisLabelsRotated() As Boolean
        Get
            Return m_blnYAxisLabelsRotated
        End Get
        Set(ByVal Value As Boolean)
            m_blnYAxisLabelsRotated = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets if the labels are turned 45 degrees.
    ''' </summary>
    Public Property XAxisLabelsRotated() As Boolean
        Get
            Return m_blnXAxisLabelsRotated
        End Get
        Set(ByVal Value As Boolean)
            m_blnXAxisLabelsRotated = Value
            ' Setting or clearing the normal rotation always turns off the 90-degree rotation
            ' flag.
            m_blnXAxisLabelsRotated90 = False

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Series Options"

    ''' <summary>
    ''' Gets or sets the max radius size in pixels of the bubbles.
    ''' </summary>
    Public Property BubbleMaxRadius() As Integer
        Get
            Return m_BubbleMaxRadius
        End Get
        Set(ByVal Value As Integer)
            m_BubbleMaxRadius = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the style of the symbols used to draw the points.
    ''' </summary>
    Public Property PointStyle() As STYLEPOINT
        Get
            Return m_PointStyle
        End Get
        Set(ByVal Value As STYLEPOINT)
            m_PointStyle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the size of the symbols used to draw the points.
    ''' </summary>
    Public Property PointSize() As Integer
        Get
            Return m_PointSize
        End Get
        Set(ByVal Value As Integer)
            m_PointSize = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "DataTable"

    ''' <summary>
    ''' Gets or sets the color used to draw the data table.
    ''' </summary>
    Public Property DataTableColor() As Color
        Get
            Return m_DataTableColor
        End Get
        Set(ByVal Value As Color)
            m_DataTableColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property DataTableBackColor() As Color
        Get
            Return m_DataTableBackColor
        End Get
        Set(ByVal Value As Color)
            m_DataTableBackColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the index of the initial item to be displayed in the data table
    ''' </summary>
    Public Property DataTableStartIndex() As Integer
        Get
            Return m_DataTableStartIndex
        End Get
        Set(ByVal Value As Integer)
            ' Negative indexes are ignored silently: the old value stays and no redraw happens.
            ' StartIndex is not checked against LastIndex.
            If Value < 0 Then
              Exit Property
            End If
            m_DataTableStartIndex = Value
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the index of the last item to be displayed in the data table
    ''' </summary>
    Public Property DataTableLastIndex() As Integer
        Get
            Return m_DataTableLastIndex
        End Get
        Set(ByVal Value As Integer)
            ' Negative indexes are ignored silently, as for the start index.
            If Value < 0 Then
              Exit Property
            End If
            m_DataTableLastIndex = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property DataTableFont() As Font
        Get
            Return m_DataTableFont
        End Get
        Set(ByVal Value As Font)
            m_DataTableFont = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating whether the legend is drawn in the data table.
    ''' </summary>
    Public Property ShowLegendInDataTable() As Boolean
        Get
            Return m_blnShowLegendInDatatable
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowLegendInDatatable = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the caption of the data table.
    ''' </summary>
    Public Property DataTableText() As String
        Get
            Return m_strDataTableCaption
        End Get
        Set(ByVal Value As String)
            m_strDataTableCaption = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property DataTableAdditionalRowValues() As String()
        Get
            Return m_DataTableAdditionalRowValues
        End Get
        Set(ByVal Value As String())
            m_DataTableAdditionalRowValues = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property DataTableAdditionalRowTitle() As String
        Get
            Return m_DataTableAdditionalRowTitle
        End Get
        Set(ByVal Value As String)
            m_DataTableAdditionalRowTitle = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Common options for 3D style"

    ''' <summary>
    ''' Gets or sets the style of wall backgrounds.
    ''' </summary>
    Public Property WallsBackStyle() As STYLEWALLBACKGROUND
        Get
            Return m_WallsBackStyle
        End Get
        Set(ByVal Value As STYLEWALLBACKGROUND)
            m_WallsBackStyle = Value

            ' In solid style both wall colours are made equal, so the secondary colour matches the
            ' principal.
            If m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID Then
                m_WallsBackColorSecondary = m_WallsBackColorPrincipal
            End If

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the first color used to paint or fill the walls background.
    '''
    ''' If <see cref="WallsBackStyle"/> value is <see cref="STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID"/> the
    ''' <see cref="WallsBackColorSecondary"/> value is set to this color, otherwise it is set to a lighter tone of this color.
    ''' </summary>
    Public Property WallsBackColorPrincipal() As Color
        Get
            Return m_WallsBackColorPrincipal
        End Get
        Set(ByVal Value As Color)
            m_WallsBackColorPrincipal = Value

            ' Setting the principal colour always overwrites the secondary colour. To use a custom
            ' secondary colour, set it after the principal colour and after the style.
            If m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID Then
                m_WallsBackColorSecondary = Value
            Else
                ' In non-solid styles the secondary colour is a very light tone of the principal,
                ' from ControlPaint.LightLight.
                m_WallsBackColorSecondary = ControlPaint.LightLight(m_WallsBackColorPrincipal)
            End If

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the second color used to paint or fill the walls background.
    ''' </summary>
    Public Property WallsBackColorSecondary() As Color
        Get
            Return m_WallsBackColorSecondary
        End Get
        Set(ByVal Value As Color)
            m_WallsBackColorSecondary = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Additional or specific options like those for pie"

    ''' <summary>
    ''' Gets or sets the Unique licensee identifier.
    ''' </summary>
    <Description("Unique licensee identifier.")> _
    Public Property LicenseeIdentifier() As String
        Get
            Return m_strLicenseeInfo
        End Get
        Set(ByVal Value As String)
            ' Nothing compares equal to "" in Visual Basic, so Nothing, empty and numeric text
            ' such as "12345" are all ignored. Text such as "A12" is accepted.
            If Value = "" Or IsNumeric(Value) Then Return 'does not set licensee info if empty or numeric
            Try

                ' The flag and text are stored before the refresh calls. Any exception from those
                ' calls is swallowed, so the values stay set even if a refresh fails.
                m_LicenseActivated = True
                m_strLicenseeInfo = Value
                m_RefreshContextualMenu()
                m_RefreshGraph(False)
            Catch ex As Exception
            End Try
        End Set
    End Property

#End Region

#Region "Options For Series Line Instances"

    ''' <summary>
    ''' Gets or sets the Pen object used for drawing the current calculation type.
    ''' </summary>
    Public Property CalculationLineStyle() As Pen
        Get
            Return m_CalculationLineStyle
        End Get
        Set(ByVal Value As Pen)
            m_CalculationLineStyle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a Calculation value from series values
    ''' </summary>
    Public Property Calculation() As CALCULATION
        Get
            Return m_CalculationStyle
        End Get
        Set(ByVal Value As CALCULATION)
            m_CalculationStyle = Value

            ' A calculation change runs m_DoCalcAdditional rather than the full m_DoCalc before
            ' the redraw.
            m_DoCalcAdditional()
            m_RefreshGraph(False)
        End Set
    End Property

    Public ReadOnly Property CalculationTrendLine(ByVal serieIndex As Integer) As Trendline
      Get
        ' The regression is recomputed on every read and not cached. serieIndex must be a valid
        ' index into Series.
        Return Statistics.CalculateLinearRegression2D(Series(serieIndex))
      End Get
    End Property

#End Region

#Region "Public Options for Axis"

    Public Property ShowXAxis() As Boolean
        Get
            Return m_blnXAxis
        End Get
        Set(ByVal Value As Boolean)
            m_blnXAxis = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ShowYAxis() As Boolean
        Get
            Return m_blnYAxis
        End Get
        Set(ByVal Value As Boolean)
            m_blnYAxis = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ShowZAxis() As Boolean
        Get
            Return m_blnZAxis
        End Get
        Set(ByVal Value As Boolean)
            m_blnZAxis = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Options for Legend"

    Public Property AutoRefresh() As Boolean
        Get
            Return m_blnAutoRefresh
        End Get
        Set(ByVal Value As Boolean)
            ' The refresh runs before the flag is stored, so it happens while the previous
            ' AutoRefresh value is still in effect. Setting False never triggers a refresh.
            If Value Then RefreshChart()

            m_blnAutoRefresh = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets if the Items of series are shown in the Legend
    ''' </summary>
    Public Property ShowItemsLegend() As Boolean
        Get
            Return m_blnItemsLegend
        End Get
        Set(ByVal Value As Boolean)
            m_blnItemsLegend = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Values In Charts"

    ''' <summary>
    ''' Gets or sets the Color used to draw the values in the graph.
    ''' </summary>
    Public Property ValuesColor() As Color
        Get
            Return m_ValuesColor
        End Get
        Set(ByVal Value As Color)
            m_ValuesColor = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Color used to fill the background of values in the graph.
    ''' </summary>
    Public Property ValuesBackColor() As Color
        Get
            Return m_ValuesBackColor
        End Get
        Set(ByVal Value As Color)
            m_ValuesBackColor = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the caption style for values in the graph.
    ''' </summary>
    Public Property ValuesStyle() As STYLECAPTION
        Get
            Return m_ValuesStyle
        End Get
        Set(ByVal Value As STYLECAPTION)
            m_ValuesStyle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ValuesLocationStyle() As STYLECAPTIONLOCATION
        Get
            Return m_ValuesLocationStyle
        End Get
        Set(ByVal Value As STYLECAPTIONLOCATION)
            m_ValuesLocationStyle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ValuesFormat() As String
        Get
            Return m_strValuesFormat
        End Get
        Set(ByVal Value As String)
            m_strValuesFormat = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Graph 3d and other options"

    ''' <summary>
    ''' Gets or sets the value in Pixels that set the quality of the image.
    ''' </summary>
    Public Property Resolution() As Integer
        Get
            Return m_lngResolution
        End Get
        Set(ByVal Value As Integer)
            m_lngResolution = Value

            ' This is the only setter here that passes True to m_RefreshGraph; every other
            ' property passes False.
            m_RefreshGraph(True)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets if a surface style is used in the graph
    ''' </summary>
    Public Property ShowSurface() As Boolean
        Get
            Return m_blnSurface
        End Get
        Set(ByVal Value As Boolean)
            m_blnSurface = Value
            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Show Options"

    ''' <summary>
    ''' Gets or sets if the individual Color of the series is shown
    ''' </summary>
    Public Property ShowSolidColors() As Boolean
        Get
            Return m_blnSolidColor
        End Get
        Set(ByVal Value As Boolean)
            m_blnSolidColor = Value

            m_RefreshGraph(False)
        End Set
    End Property
    Public Property ShowDataTable() As Boolean
        Get
            Return m_blnDataTable
        End Get
        Set(ByVal Value As Boolean)
            m_blnDataTable = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Series Legend Captions and Color"

    ''' <summary>
    ''' Gets or set an array that store the legend of every serie
    ''' </summary>
    Public Property SeriesLegend() As String()
        Get
            Return m_arrSeriesLegend
        End Get
        Set(ByVal Value As String())
            ' The array is stored as given, so later changes the caller makes to its elements show
            ' on the next redraw.
            m_arrSeriesLegend = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets an array that store the legend for the items
    ''' </summary>
    Public Property ItemsLegend() As String()
        Get
            Return m_arrItemsLegend
        End Get
        Set(ByVal Value As String())
            ' Stored as given, like SeriesLegend.
            m_arrItemsLegend = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the color used for drawing the captions of the members of the legend 
    ''' </summary>
    Public Property LegendColor() As Color
        Get
            Return m_LegendColor
        End Get
        Set(ByVal Value As Color)
            m_LegendColor = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Read-only for derived classes. The height is set elsewhere in the class.
    ''' </summary>
    Protected ReadOnly Property DataTableHeight() As Long
        Get
            Return m_DataTableHeight
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets if the legend is shown
    ''' </summary>
    Public Property ShowLegend() As Boolean
        Get
            Return m_blnLegend
        End Get
        Set(ByVal Value As Boolean)
            m_blnLegend = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property CastShadows() As Boolean
        Get
            Return m_blnShadow
        End Get
        Set(ByVal Value As Boolean)
            m_blnShadow = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Series"

#Region "Public series"

    ''' <summary>
    ''' This array stores the brushes used to fill the series
    ''' </summary>
    Public Property SeriesFillStyle() As Brush()
        Get
            Return m_arrSeriesFillStyle
        End Get
        Set(ByVal Value As Brush())
            ' A later SeriesColor assignment replaces these brushes with solid ones.
            m_arrSeriesFillStyle = Value
            ' Records whether the caller supplied custom brushes. Assigning Nothing clears the
            ' flag.
            m_blnSeriesFillStyleSet = Not (Value Is Nothing)

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SeriesLineStyle() As Pen()
        Get
            Return m_arrSeriesLineStyle
        End Get
        Set(ByVal Value As Pen())
            ' Stored as given. A later SeriesColor assignment replaces its pens.
            m_arrSeriesLineStyle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Set a Pen object for all items of series.
    '''
    ''' Example:
    ''' Crt.SetAllSeriesLineStyle(Pens.White)
    ''' </summary>
    ''' <param name="p">The Pen object.</param>
    ''' <remarks>Sets a Pen object for all items of series.</remarks>
    Public Sub SetAllSeriesLineStyle(ByVal p As Pen)
        ' Only stores the default pen. No redraw is triggered, so the change appears on the next
        ' refresh.
        m_SeriesLineStyleDefault = p
    End Sub

    ''' <summary>
    '''   This array stores the series to draw
    ''' </summary>
    Public Property Series() As ArrayList()
        Get
            Return m_arrSeries
        End Get
        Set(ByVal Value As ArrayList())
            ' The caption and selection are cleared before the new series are stored, so no
            ' selection made on the old data survives the swap.
            m_caption = Nothing

            SelectionClear()
            'Get the series to draw
            m_arrSeries = Value
            ' Extremes are recalculated from the new data before the redraw, then the contextual
            ' menu is rebuilt to match it.
            m_DoCalc()
            m_RefreshGraph(False)
            m_RefreshContextualMenu()
        End Set
    End Property

    ''' <summary>
    ''' ";" separates series and "," separates values within a series. For example, "1,2,3;4,5"
    ''' gives two series, {1,2,3} and {4,5}. Value must not be Nothing, because Split is called on
    ''' it directly.
    ''' </summary>
    Public WriteOnly Property SeriesFromString() As String
        Set(ByVal Value As String)
            Dim i As Integer
            Dim j As Integer

            Dim arr() As String
            ' An empty string still yields one element, so "" produces one series holding a single
            ' 0. A trailing ";" likewise adds an extra series holding a single 0.
            arr = Value.Split(";"c)

            Dim arr2() As String
            Dim tempSeries(arr.Length - 1) As ArrayList

            For i = 1 To arr.Length
                arr2 = arr(i - 1).Split(","c)

                'reinicia la serie
                tempSeries(i - 1) = New ArrayList

                For j = 1 To arr2.Length
                    Try
                        ' Val reads only the leading numeric part, so "12abc" becomes 12 and "abc"
                        ' becomes 0. Val always uses "." as the decimal mark, which is why "," can
                        ' serve as the value separator.
                        tempSeries(i - 1).Add(Val(arr2(j - 1)))
                    Catch
                        tempSeries(i - 1).Add(0)
                    End Try
                Next
            Next

            ' Assigning through the Series property rather than the field, so selection clearing,
            ' recalculation, redraw and menu refresh all run.
            Series = tempSeries
        End Set
    End Property

#End Region

    ''' <summary>
    '''   Get or set if the Y Axis is drawn using divisions.
    ''' </summary>
    Public Property YAxisShowDividers() As Boolean
        Get
            Return m_blnShowDividersY
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowDividersY = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    '''  Get or set if the Z Axis is drawn using divisions.
    ''' </summary>
    Public Property ZAxisShowDividers() As Boolean
        Get
            ' Shares m_blnShowDividersZ with ShowDividersZ, so the two properties are the same
            ' setting.
            Return m_blnShowDividersZ
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowDividersZ = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SeriesPointStyle() As STYLEPOINT()
        Get
            Return m_SeriesPointStyle
        End Get
        Set(ByVal Value As STYLEPOINT())
            m_SeriesPointStyle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SeriesPointSize() As Integer()
        Get
            Return m_SeriesPointSize
        End Get
        Set(ByVal Value As Integer())
            m_SeriesPointSize = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the color used for drawing the series
    ''' </summary>
    Public Property SeriesColor() As Color()
        Get
            Return m_arrSeriesColor
        End Get
        Set(ByVal Value As Color())
            m_arrSeriesColor = Value
            ' Setting colours always clears the custom-brush flag, even when no brushes are
            ' replaced below.
            m_blnSeriesFillStyleSet = False
            Dim i, j As Integer

            ' Value must not be Nothing, because its Length is read in both loops.
            If IsArray(m_arrSeriesFillStyle) Then
                'updates the brushes of m_arrSeriesFillStyle with the colors of m_arrSeriesColor
                For i = 0 To Math.Min(m_arrSeriesColor.Length, m_arrSeriesFillStyle.Length) - 1
                    ' Each replaced slot gets a new SolidBrush, so any gradient or texture brush
                    ' at that index is lost.
                    m_arrSeriesFillStyle(i) = New SolidBrush(m_arrSeriesColor(i))
                Next
            End If

            If IsArray(m_arrSeriesLineStyle) Then
                'updates the pens of m_arrSeriesLineStyle with the colors of m_arrSeriesColor
                For j = 0 To Math.Min(m_arrSeriesColor.Length, m_arrSeriesLineStyle.Length) - 1
                    If m_arrSeriesLineStyle(j) IsNot Nothing Then
                        ' The existing pen width is kept and only the colour changes. Empty slots
                        ' get a new pen with the default width.
                        m_arrSeriesLineStyle(j) = New Pen(m_arrSeriesColor(j), m_arrSeriesLineStyle(j).Width)
                    Else
                        m_arrSeriesLineStyle(j) = New Pen(m_arrSeriesColor(j))
                    End If
                Next
            End If

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Dividers"

    ''' <summary>
    ''' Get or set the number of Dividers of the Y Axis in the graph
    ''' </summary>
    Public Property YAxisDividersCount() As Long
        Get
            Return m_lngNumDividersY
        End Get
        Set(ByVal Value As Long)
            m_lngNumDividersY = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Get or set the number of Dividers of the items (X Axis) in the graph
    ''' </summary>
    Public Property XAxisDividersCount() As Long
        Get
            Return m_lngNumDividersX
        End Get
        Set(ByVal Value As Long)
            m_lngNumDividersX = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Ouput"

    Public Property BorderColor() As Color
        Get
            Return m_BorderColor
        End Get
        Set(ByVal Value As Color)
            m_BorderColor = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Show Values"

    Public Property ShowValues() As Boolean
        Get
            Return m_blnShowValues
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowValues = Value

            m_RefreshGraph(False)
        End Set
    End Property


    Public Property ShowDividersX() As Boolean
        Get
            Return m_blnShowDividersX
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowDividersX = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Same field as ZAxisShowDividers; setting either changes both.
    ''' </summary>
    Public Property ShowDividersZ() As Boolean
        Get
            Return m_blnShowDividersZ
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowDividersZ = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Estilos 2D-3D"

    Public Property Style() As STYLE2D3D
        Get
            Return m_lngStyle
        End Get
        Set(ByVal Value As STYLE2D3D)
            m_lngStyle = Value

            ' The cached caption and the current selection are cleared before the new style is
            ' calculated, so neither carries over from the previous style.
            m_caption = Nothing

            ' Every style change discards any rotation and restores the default view: Y angle
            ' 0.628318548 rad (about 36 degrees, pi/5), X angle 0.314159274 rad (about 18 degrees,
            ' pi/10), Z angle 0.
            m_XYZ_YAngle = 0.628318548F
            m_XYZ_XAngle = 0.314159274F
            m_XYZ_ZAngle = 0.0F

            SelectionClear()

            ' Recalculation must come before the redraw so the graph is drawn with values derived
            ' for the new style.
            m_DoCalc()
            m_RefreshContextualMenu()
            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Texts"

    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal Value As String)
            m_strTitle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property TitleFont() As Font
        Get
            Return m_TitleFont
        End Get
        Set(ByVal Value As Font)
            m_TitleFont = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ValuesFont() As Font
        Get
            Return m_ValuesFont
        End Get
        Set(ByVal Value As Font)
            m_ValuesFont = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property TitleColor() As Color
        Get
            Return m_TitleColor
        End Get
        Set(ByVal Value As Color)
            m_TitleColor = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Quality Of Graphic"

    ''' <summary>
    ''' Get or set the smoothing quality of the Graphic
    ''' </summary>
    Public Property Quality() As SmoothingMode
        Get
            Return m_Quality
        End Get
        Set(ByVal Value As SmoothingMode)
            m_Quality = Value

            m_RefreshGraph(False)
        End Set
    End Property


#End Region

#Region "Styles for Bars charts"

    ''' <summary>
    ''' Gets or sets the style used for walls of the chart
    ''' </summary>
    Public Property WallStyle() As STYLEWALLS
        Get
            Return m_WallsStyle
        End Get
        Set(ByVal Value As STYLEWALLS)
            m_WallsStyle = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property Depth() As Integer
        Get
            Return m_intDepth
        End Get
        Set(ByVal Value As Integer)
            m_intDepth = Value

            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SlantX() As Single
        Get
            Return m_sngSlantX
        End Get
        Set(ByVal Value As Single)
            ' Values below 5 are raised to 5. For example, setting 2 stores 5 and setting 12.5
            ' stores 12.5.
            m_sngSlantX = Math.Max(5.0F, Value)

            m_RefreshGraph(False)
        End Set
    End Property


    Public Property SlantY() As Single
        Get
            Return m_sngSlantY
        End Get
        Set(ByVal Value As Single)
            ' Values below 5 are raised to 5, as for SlantX.
            m_sngSlantY = Math.Max(5.0F, Value)

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Back Color And Style For Background"

    Public Overrides Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal Value As Color)
            ' The colour is kept in the chart's own field. The inherited BackColor is not
            ' assigned.
            m_BackColor = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the style of the Background.
    ''' </summary>
    Public Property BackStyle() As STYLEBACKGROUND
        Get
            Return m_BackStyle
        End Get
        Set(ByVal Value As STYLEBACKGROUND)
            m_BackStyle = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Grid and Background Images Options"

    ''' <summary>
    ''' Gets or sets image that is displayed in the background of the graphic.
    ''' </summary>
    Public Property GridBackgroundImage() As Image
        Get
            Return m_GridBackgroundImage
        End Get
        Set(ByVal Value As Image)
            m_GridBackgroundImage = Value

            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the transparency of the image that is displayed in the background of the 
    ''' graphic.
    ''' </summary>
    Public Property GridBackgroundImageTransparency() As Integer
        Get
            Return m_GridBackgroundImageTransparency
        End Get
        Set(ByVal Value As Integer)
            m_GridBackgroundImageTransparency = Value

            m_RefreshGraph(False)
        End Set
    End Property

#End Region

#Region "Generation Circunstances"

    ''' <summary>
    ''' Gets or sets a bitmap object that the object draws its Image on it. Instead of draw in form.
    ''' 
    ''' Then you can draw this bitmap in PictureBox, Forms, etc. or save it to a stream.
    ''' </summary>
    Public Property Image() As Bitmap
        Get
            ' Returns the bitmap the chart is drawn on, which OnPaintBackground paints. Setting it
            ' only invalidates the control and does not regenerate the chart.
            Return m_surface
        End Get
        Set(ByVal value As Bitmap)
            ' The property add the new value of the m_Surface
            m_surface = value

            ' The control is redraw to reflect the new value
            Invalidate()
        End Set
    End Property

#End Region

#End Region

    ''' <summary>
    ''' Paints the cached chart bitmap instead of a background. Nothing is drawn while m_surface is
    ''' Nothing, so the control stays unpainted until a bitmap exists.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'shown from m_Surface
        If Not m_surface Is Nothing Then
            ' At any resolution other than 72 the bitmap's size need not match the control, so it
            ' is stretched to Width by Height. At 72 it is copied pixel for pixel.
            If m_lngResolution <> 72 Then
                ' The interpolation mode follows the chosen smoothing quality. SmoothingMode.None
                ' and Invalid match no case and keep the Graphics object's current mode.
                Select Case m_Quality
                    Case SmoothingMode.HighQuality
                        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

                    Case SmoothingMode.AntiAlias
                        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear

                    Case SmoothingMode.Default
                        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.High

                    Case SmoothingMode.HighSpeed
                        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                End Select

                'does resize
                e.Graphics.DrawImage(m_surface, 0, 0, Width, Height)
            Else
                ' Source and destination are the same clip rectangle, so only the invalidated area
                ' is copied, at 1:1 pixels with no scaling.
                e.Graphics.DrawImage(m_surface, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)
            End If
        End If
    End Sub
End Class
