' Fills the chart with a random demo setup and animates it. SampleChart picks one of twenty
' styles, or a random one when the index is negative, and calls SampleData. It then sets legends,
' random colors, shadows and background while auto refresh is off, so the chart redraws once at
' the end. Animate branches on style: XYZ styles spin the Y angle through a full turn, and other
' styles run m_AnimateOne from 0 to 100 with a rise or wave effect picked at random.
Option Strict On
Option Explicit On

Imports System
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Imports System.xml
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Drawing.Imaging

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    Public Sub SampleChart(ByVal chartStyleIndex As Integer)
        Dim sampleIndex As Integer

        ' The property setters below would each redraw, so auto refresh is saved and turned off
        ' here and restored just before the single RefreshChart call.
        Dim oldAutoRefresh As Boolean = m_blnAutoRefresh
        m_blnAutoRefresh = False

        If chartStyleIndex < 0 Then
            ' Rnd() is in [0,1), so Int(Rnd() * 20) gives 0 to 19.
            sampleIndex = CInt(Int(Rnd() * 20))
        Else
            ' Mod wraps large indexes, so 23 gives case 3, cylinder.
            sampleIndex = chartStyleIndex Mod 20
        End If

        Select Case sampleIndex
            Case 0 : Style = STYLE2D3D.STYLE2D_ACUM
            Case 1 : Style = STYLE2D3D.STYLE2D_ACUM_FIXED
            Case 2 : Style = STYLE2D3D.STYLE2D_BAR
            Case 3 : Style = STYLE2D3D.STYLE2D_CYLINDER
            Case 4 : Style = STYLE2D3D.STYLE2D_LINE
            Case 5 : Style = STYLE2D3D.STYLE2D_PYRAMID
            Case 6 : Style = STYLE2D3D.STYLE2D_ROUNDED_BAR
            Case 7 : Style = STYLE2D3D.STYLE2D_STACKED_AREA

            Case 8 : Style = STYLE2D3D.STYLE3D_STACKED_BAR
            Case 9 : Style = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA
            Case 10 : Style = STYLE2D3D.STYLE3D_STACKED_AREA

            Case 11 : Style = STYLE2D3D.STYLE2D_PIE
            Case 12 : Style = STYLE2D3D.STYLE2D_DOUGHNUT
            Case 13 : Style = STYLE2D3D.STYLE2D_SPLINE_AREA

            Case 14 : Style = STYLE2D3D.STYLE3D_STACKED_COLUMN
            Case 15 : Style = STYLE2D3D.STYLE2D_RADAR
            Case 16 : Style = STYLE2D3D.STYLE2D_POINT
            Case 17 : Style = STYLE2D3D.STYLE2D_HORIZONTAL_BAR

            Case 18 : Style = STYLE2D3D.STYLE3D_XYZ_SURFACE
            Case 19 : Style = STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE

        End Select

        SampleData()

        Dim arrItems() As String
        Dim i As Integer
        Dim arrIndex As Integer
        Dim SeriesColor() As Color

        ' m_arrSeries is read after SampleData, and each series gets one legend label and one
        ' color.
        arrIndex = m_arrSeries.Length - 1
        ReDim arrItems(arrIndex)
        ReDim SeriesColor(arrIndex)

        'Fill the randomly values
        For i = 0 To arrIndex
            arrItems(i) = "Product " & CStr(i)
            SeriesColor(i) = Color.FromArgb(255, CInt(Rnd() * 255), CInt(Rnd() * 255), CInt(Rnd() * 255))
        Next

        Title = "Random chart"
        SeriesLegend = arrItems
        Me.SeriesColor = SeriesColor
        ItemsLegend = New String() {"Item 1", "Item 2", "Item 3", "Item 4", "Item 5"}
        Me.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE

        Me.Calculation = CALCULATION.CALCULATION_AVERAGE_SPLINE
        Me.CastShadows = True
        Me.ShadowSmooth = True
        Me.ShadowOffset = 5

        Me.ShowDataTable = False
        Me.ShowLegend = False

        ' Rnd() * 64 + 190 rounds to 190–254 per channel, a light tint.
        Me.ValuesBackColor = Color.FromArgb(255, CInt(Rnd() * 64 + 190), CInt(Rnd() * 64 + 190), CInt(Rnd() * 64 + 190))
        Me.BackStyle = STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR


        ' 223 plus up to 32 rounds to 223–255, which stays within Color.FromArgb's range.
        Dim R As Integer = CInt(Rnd() * 32 + 223)
        Dim G As Integer = CInt(Rnd() * 32 + 223)
        Dim B As Integer = CInt(Rnd() * 32 + 223)

        Me.BackColor = Color.FromArgb(255, R, G, B)
        ' The border is the back color at half intensity and half alpha, so R = 240 gives 120.
        Me.BorderColor = Color.FromArgb(128, CInt(R * 0.5), CInt(G * 0.5), CInt(B * 0.5))
        Me.TitleColor = Color.FromArgb(255, CInt(Rnd() * 64), CInt(Rnd() * 64), CInt(Rnd() * 64))
        Me.HotSpotsEnabled = True

        m_blnAutoRefresh = oldAutoRefresh
        RefreshChart()
    End Sub

    Public Sub Animate()
        ' Styles from STYLE3D_XYZ_SCATTER onward in enum order rotate; 0.1 radians per step is
        ' about 63 frames per turn.
        If m_lngStyle >= STYLE2D3D.STYLE3D_XYZ_SCATTER Then
            Animate(0.1F)
        Else
            Animate(2.0F)
        End If
    End Sub
    Public Sub Animate(ByVal stepping As Single)
        ValidateParameters()
        If m_lngStyle >= STYLE2D3D.STYLE3D_XYZ_SCATTER Then
            m_AnimateXYZ(stepping)
        Else
            If Rnd() <= 0.5 Then
                m_AnimateOne(0, 100, STYLEANIMATION.STYLEANIMATION_RISE, stepping)
            Else
                m_AnimateOne(0, 100, STYLEANIMATION.STYLEANIMATION_WAVE, stepping)
            End If
        End If
    End Sub

    Friend Sub m_AnimateXYZ(ByVal stepping As Single)
        Dim i As Single
        ' VB evaluates the For bounds once, so assigning m_XYZ_YAngle inside does not move the
        ' end. The angle ends near start + 2π and is not reset.
        For i = m_XYZ_YAngle To CSng(m_XYZ_YAngle + 2 * Math.PI) Step stepping
            m_XYZ_YAngle = i
            m_RefreshGraph(True)
            ' DoEvents lets the UI thread paint each frame and handle input before the next step.
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Runs the given effect directly, skipping the XYZ branch and the random rise/wave choice.
    ''' </summary>
    Public Sub Animate(ByVal style As STYLEANIMATION, ByVal stepping As Integer)
        ValidateParameters()
        m_AnimateOne(0, 100, style, stepping)
    End Sub

End Class
