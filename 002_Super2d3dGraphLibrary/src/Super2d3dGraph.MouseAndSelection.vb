' Handles mouse interaction and selection for the chart control, builds shading colours for drawn
' items, renders animated GIFs and fills the chart with random sample data. Clicks, drags and
' hovers hit-test the value-caption renderer of each chart in m_Charts. Selected items are kept in
' m_ItemsSelected and mirrored to cell selection in m_DataSource, with m_blnDataSourceUpdating
' held True around each such change. MouseDown runs before MouseClick and passes
' m_blnValueCaptionClickedWasSelected on to it, which lets a Ctrl or Shift click toggle an item.
' Dragging works from the last mouse position stored by MouseDown and MouseMove, and most changes
' end in m_RefreshGraph(True).
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Microsoft.VisualBasic.Constants


Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable








    ''' <summary>
    ''' Fills four ByRef colours for one item: c1 and c2 are the two ends of its shading ramp, and
    ''' c1a and c2a are darker copies of them for the shadow. With percentage 0.2, c1 is the base
    ''' darkened by 0.2 and c2 the base lightened by 0.2, and each shadow colour is darkened by 0.2
    ''' again.
    ''' </summary>
    Protected Sub m_CalculateColorRampFromItem(ByRef serieIndex As Integer, ByRef itemIndex As Integer, ByRef c1 As Color, ByRef c2 As Color, ByRef c1a As Color, ByRef c2a As Color, Optional ByRef blnSombraTransparente As Boolean = False, Optional ByRef percentage As Single = 0.2)
        Dim c As Color
        ' Pie and Gantt charts colour each item differently, so the palette is indexed by item,
        ' but only while the palette has an entry for that item; otherwise the series colour is
        ' used.
        If (m_blnIsPie() Or m_lngStyle = STYLE2D3D.STYLE2D_GANTT) And m_arrSeriesColor.Length > itemIndex Then
            c = Me.m_arrSeriesColor(itemIndex)
        Else
            c = Me.m_arrSeriesColor(serieIndex)
        End If


        ' A per-item colour overrides the palette only when every level exists: the series slot,
        ' its list, an entry at itemIndex, and that entry actually being a Color.
        If IsArray(m_ItemsColor) Then
            If m_ItemsColor.Length > serieIndex Then
                If Not m_ItemsColor(serieIndex) Is Nothing Then
                    If m_ItemsColor(serieIndex).Count > itemIndex Then
                        If TypeOf (m_ItemsColor(serieIndex).Item(itemIndex)) Is Color Then
                            c = m_ItemsColor(serieIndex).Item(itemIndex)
                        End If
                    End If
                End If
            End If
        End If

        ' With solid colours, or a percentage of zero, both ramp ends are the base colour, so the
        ' gradient is flat.
        If Me.m_blnSolidColor Or percentage = 0 Then
            c1 = c
            c2 = c1
        Else
            c1 = ControlPaint.Dark(c, percentage)
            c2 = ControlPaint.Light(c, percentage)
        End If

        Dim d1, d2 As Color
        d1 = ControlPaint.Dark(c1, percentage)
        d2 = ControlPaint.Dark(c2, percentage)

        ' The shadow keeps the darkened RGB values and only switches alpha: 128 for a
        ' half-transparent shadow, 255 for an opaque one.
        If blnSombraTransparente Then
            c1a = Color.FromArgb(128, d1.R, d1.G, d1.B)
            c2a = Color.FromArgb(128, d2.R, d2.G, d2.B)
        Else
            c1a = Color.FromArgb(255, d1.R, d1.G, d1.B)
            c2a = Color.FromArgb(255, d2.R, d2.G, d2.B)
        End If
    End Sub

    ''' <summary>
    ''' Does the same as the item version but starts from a given colour, always uses 0.2 as the
    ''' shading step and has no shortcut for a zero step.
    ''' </summary>
    Protected Sub m_CalculateColorRampFromColor(ByVal color As Color, ByRef c1 As Color, ByRef c2 As Color, ByRef c1a As Color, ByRef c2a As Color, ByVal blnSombraTransparente As Boolean)

        If Me.m_blnSolidColor Then
            c1 = color
            c2 = c1
        Else
            c1 = ControlPaint.Dark(color, 0.2)
            c2 = ControlPaint.Light(color, 0.2)
        End If

        Dim d1, d2 As Color
        d1 = ControlPaint.Dark(c1, 0.2)
        d2 = ControlPaint.Dark(c2, 0.2)
        If blnSombraTransparente Then
            c1a = Color.FromArgb(128, d1.R, d1.G, d1.B)
            c2a = Color.FromArgb(128, d2.R, d2.G, d2.B)
        Else
            c1a = Color.FromArgb(255, d1.R, d1.G, d1.B)
            c2a = Color.FromArgb(255, d2.R, d2.G, d2.B)
        End If

    End Sub


    ''' <summary>
    ''' A left click with neither Ctrl nor Shift clears the selection before hit-testing. The first
    ''' chart in m_Charts whose renderer returns a hot spot wins, so overlapping charts are tested
    ''' in list order.
    ''' </summary>
    Private Sub Super2d3dGraph_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Try
            If m_blnHotSpots Then
                Dim hotSpot As ValueCaption = Nothing

                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If (Control.ModifierKeys And Keys.Control) = 0 And (Control.ModifierKeys And Keys.Shift) = 0 Then
                        SelectionClear()
                    End If

                    For Each g As Super2d3dGraph In m_Charts
                        Dim vcc As ValueCaptionRenderer = g.m_vcc
                        If Not vcc Is Nothing Then
                            hotSpot = vcc.HitTest(e.X, e.Y, m_HotSpotHitTestPrecision)

                            If Not hotSpot Is Nothing Then
                                ' Series and item indexes are zero-based inside the control but
                                ' are raised one-based, so the first item of the first series is
                                ' reported as (1, 1).
                                RaiseEvent ValueClick(_g, hotSpot.seriesIndex + 1, hotSpot.itemIndex + 1)

                                ' The click toggles the item, with MouseDown already run. If the
                                ' item was unselected, MouseDown added it and left the flag False,
                                ' so this call only confirms it. If it was already selected, the
                                ' flag is True, so this call removes it.
                                Me.SelectionAddValueCaption(hotSpot, Not Me.m_blnValueCaptionClickedWasSelected)
                                Exit For
                            End If
                        End If

                    Next
                    ' Clicking empty space clears the selection unless a modifier is held, then
                    ' redraws and pumps messages so the cleared state appears at once.
                    If hotSpot Is Nothing Then
                        If (Control.ModifierKeys And Keys.Control) = 0 And (Control.ModifierKeys And Keys.Shift) = 0 Then
                            SelectionClear()
                        End If
                        m_RefreshGraph(True)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Stores the press position first, because MouseMove measures drag distances from m_MouseLastX
    ''' and m_MouseLastY.
    ''' </summary>
    Private Sub Super2d3dGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Try
            m_MouseLastX = e.X
            m_MouseLastY = e.Y
            If m_blnHotSpots Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    ' A plain left press clears the selection and stops, so only a Ctrl or Shift
                    ' press adds the item under the cursor here. MouseClick then finishes the
                    ' toggle.
                    If (Control.ModifierKeys And Keys.Control) = 0 And (Control.ModifierKeys And Keys.Shift) = 0 Then
                        SelectionClear()
                        Exit Sub
                    End If

                    Dim hotSpot As ValueCaption = Nothing
                    For Each g As Super2d3dGraph In m_Charts
                        Dim vcc As ValueCaptionRenderer = g.m_vcc
                        If Not vcc Is Nothing Then
                            hotSpot = vcc.HitTest(e.X, e.Y, m_HotSpotHitTestPrecision)

                            If Not hotSpot Is Nothing Then
                                RaiseEvent ValueClick(_g, hotSpot.seriesIndex + 1, hotSpot.itemIndex + 1)

                                Me.SelectionAddValueCaption(hotSpot, True)
                                Exit For
                            End If
                        End If

                    Next
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Selects an item by its zero-based indexes rather than by a click. When no caption renderer
    ''' exists yet, a refresh is run and the check is repeated, because the renderer may still be
    ''' Nothing afterwards.
    ''' </summary>
    Public Sub SelectionAddItem(ByVal seriesIndex As Integer, ByVal itemIndex As Integer)
        Dim hotSpot As ValueCaption = Nothing
        If m_vcc Is Nothing Then
            Me.m_RefreshGraph(True)
        End If


        If Not m_vcc Is Nothing Then
            hotSpot = m_vcc.GetByItemIndex(seriesIndex, itemIndex)

            If Not hotSpot Is Nothing Then
                SelectionAddValueCaption(hotSpot, True)
            End If
            ' Redraws even when no caption matched the indexes, on top of the redraw done inside
            ' SelectionAddValueCaption.
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' Drops the hover caption and replaces the selected list with a new empty one. The data
    ''' source's own selection is then cleared while m_blnDataSourceUpdating is True, and Finally
    ''' resets the flag even if ClearSelection throws.
    ''' </summary>
    Public Sub SelectionClear()
        Me.m_caption = Nothing
        m_ItemsSelected = New ArrayList()
        If Not m_DataSource Is Nothing Then

            Try
                m_blnDataSourceUpdating = True
                m_DataSource.ClearSelection()
            Catch ex As Exception
            Finally
                m_blnDataSourceUpdating = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Items are matched by series and item index, not by object identity. A match is removed, and
    ''' its data source cell deselected, only when blnOnlyAdd is False. A miss is always added and
    ''' its cell selected, and the result is stored in m_blnValueCaptionClickedWasSelected for
    ''' MouseClick.
    ''' </summary>
    Private Sub SelectionAddValueCaption(ByVal hotSpot As ValueCaption, Optional ByVal blnOnlyAdd As Boolean = False)
        Dim blnSelected As Boolean = False

        For Each itemSelected As ValueCaption In m_ItemsSelected
            If itemSelected.seriesIndex = hotSpot.seriesIndex And itemSelected.itemIndex = hotSpot.itemIndex Then

                If Not blnOnlyAdd Then
                    ' The loop exits right after this removal, so the enumerator over
                    ' m_ItemsSelected is never advanced after the list has changed.
                    m_ItemsSelected.Remove(itemSelected)
                    If Not m_DataSource Is Nothing Then
                        Try
                            m_blnDataSourceUpdating = True
                            m_DataSource.Rows(itemSelected.seriesIndex).Cells(itemSelected.itemIndex).Selected = False

                        Catch ex As Exception
                        Finally
                            m_blnDataSourceUpdating = False
                        End Try

                    End If
                End If
                blnSelected = True
                Exit For
            End If
        Next

        m_blnValueCaptionClickedWasSelected = blnSelected
        If blnSelected = False Then

            m_ItemsSelected.Add(hotSpot)
            If Not m_DataSource Is Nothing Then
                Try
                    m_blnDataSourceUpdating = True
                    ' The data source cell is addressed with the series index as the row and the
                    ' item index as the cell.
                    m_DataSource.Rows(hotSpot.seriesIndex).Cells(hotSpot.itemIndex).Selected = True

                Catch ex As Exception
                Finally
                    m_blnDataSourceUpdating = False
                End Try
            End If

        End If
        m_RefreshGraph(True)
    End Sub

    ''' <summary>
    ''' The Static flag makes the handler skip any MouseMove that arrives while an earlier one is
    ''' still running, for example through DoEvents during a redraw.
    ''' </summary>
    Private Sub Super2D3dGraph_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Static blnMouseMoving As Boolean
        If blnMouseMoving Then Exit Sub
        blnMouseMoving = True

        Try

            Dim blnRefresh As Boolean
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If m_ItemsSelected.Count > 0 Then


                    ' Converts the pixel distance since the last event into series units, scaled
                    ' by range over chart size. Moving left from x 100 to 90 with a range of 200
                    ' over a 400-pixel chart gives 10 * 200 / 400 = 5.
                    Dim dblDiferenciaX As Single = (m_MouseLastX - e.X) * m_dblSeriesRangeX / m_rectChart.Width
                    Dim dblDiferenciaY As Single = (m_MouseLastY - e.Y) * m_dblSeriesRangeY / m_rectChart.Height

                    m_ItemsSelected_Add(dblDiferenciaX, dblDiferenciaY)


                Else
                    ' With nothing selected, dragging rotates the 3D view by one degree per pixel,
                    ' converted to radians.
                    m_XYZ_YAngle = m_XYZ_YAngle - (m_MouseLastX - e.X) * Math.PI / 180
                    m_XYZ_XAngle = m_XYZ_XAngle - (m_MouseLastY - e.Y) * Math.PI / 180
                    If Me.m_ZoomEnabled And m_lngStyle <= 120 Then
                        If m_ZoomMode = ZOOM_MODE.BOTH_AXIS Or m_ZoomMode = ZOOM_MODE.XAXIS_ONLY Then
                            ' X pans opposite to the pixel delta and Y pans with it, because
                            ' screen Y grows downward.
                            m_ZoomTargetOffsetX = m_ZoomTargetOffsetX - (m_MouseLastX - e.X)
                        End If
                        If m_ZoomMode = ZOOM_MODE.BOTH_AXIS Or m_ZoomMode = ZOOM_MODE.YAXIS_ONLY Then
                            m_ZoomTargetOffsetY = m_ZoomTargetOffsetY + (m_MouseLastY - e.Y)
                        End If
                    Else
                        blnRefresh = True
                    End If

                End If
            ElseIf m_blnHotSpots And Not m_ZoomOldChanges Then
                Dim hotSpot As ValueCaption = Nothing

                For Each g As Super2d3dGraph In m_Charts
                    Dim vcc As ValueCaptionRenderer = g.m_vcc
                    If Not vcc Is Nothing Then

                        hotSpot = vcc.HitTest(e.X, e.Y, m_HotSpotHitTestPrecision)

                        If Not hotSpot Is Nothing Then
                            ' Shift while hovering adds items without ever removing them, so
                            ' sweeping the mouse collects a selection.
                            If (Control.ModifierKeys And Keys.Shift) Then
                                Me.SelectionAddValueCaption(hotSpot, True)

                            End If
                            If m_blnIsDotty() Then
                                g.m_caption = hotSpot
                            ElseIf m_lngStyle = STYLE2D3D.STYLE2D_BAR Or _
                                m_lngStyle = STYLE2D3D.STYLE2D_ACUM Or _
                                m_lngStyle = STYLE2D3D.STYLE2D_ACUM_FIXED Or _
                                m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or _
                                m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or _
                                m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or _
                                m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Or _
                                m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Or _
                                m_lngStyle = STYLE2D3D.STYLE2D_TORNADO Then


                                g.m_caption = hotSpot
                                g.m_caption.X_HotSpot = e.X
                                g.m_caption.Y_HotSpot = e.Y

                            ElseIf m_lngStyle <> STYLE2D3D.STYLE2D_PIE And _
                                m_lngStyle <> STYLE2D3D.STYLE3D_PIE And _
                                m_lngStyle <> STYLE2D3D.STYLE2D_DOUGHNUT And _
                                m_lngStyle <> STYLE2D3D.STYLE3D_DOUGHNUT And _
                                m_lngStyle <= STYLE2D3D.STYLE2D_RIBBON And _
                                m_lngStyle <> STYLE2D3D.STYLE2D_XY_DATETIME And _
                                m_lngStyle <> STYLE2D3D.STYLE2D_XY_LINE_DATETIME And m_lngStyle <> STYLE2D3D.STYLE2D_XY Then
                                ' For these line-type styles the caption is a new ValueCaption at
                                ' the mouse position carrying the hit item's value, so the object
                                ' returned by HitTest is left unchanged.
                                g.m_caption = New ValueCaption(hotSpot.seriesIndex, hotSpot.itemIndex, e.X, e.Y, hotSpot.ValueNumeric)
                            Else

                                g.m_caption = hotSpot
                                g.m_caption.X_HotSpot = e.X
                                g.m_caption.Y_HotSpot = e.Y


                            End If

                            Select Case Me.XAxisScaleMode

                                Case SCALEMODE.SCALEMODE_FIXED_DATETIME
                                    Dim lngMinDate As Long = Me.m_XAxisScaleMinimumDateTime.Ticks
                                    Dim lngDeltaDate As Long = Me.m_XAxisScaleMaximumDateTime.Ticks - lngMinDate
                                    ' Maps the caption X linearly across the chart rectangle onto
                                    ' the fixed date range. With Left 50, Width 400 and X 250, the
                                    ' point is halfway, so the date is the minimum plus half the
                                    ' tick span.
                                    Dim dblDate As Double = (lngMinDate + CDbl(g.m_caption.X - Me.m_rectChart.Left) * lngDeltaDate / Me.m_rectChart.Width)
                                    Dim dat As Date = New Date(dblDate)
                                    Dim strDate As String = dat.ToString(Me.m_HotSpotDateTimeFormat)
                                    g.m_caption.Caption = strDate & ": " & g.m_caption.ValueNumeric.ToString(m_HotSpotNumericFormat)

                            End Select
                            blnRefresh = True
                        Else
                            ' A miss clears this chart's caption only while the control has a
                            ' caption, which avoids a redraw on every move over empty space.
                            If Not Me.m_caption Is Nothing Then
                                g.m_caption = Nothing
                                blnRefresh = True
                            End If
                        End If

                    End If
                Next
            End If
            ' The position is saved even after a drag so the next event measures only the new
            ' movement.
            m_MouseLastY = e.Y
            m_MouseLastX = e.X
            ' The guard is released before the redraw so moves queued during DoEvents are handled.
            ' It is released again after the Try block, so an exception cannot leave it set.
            blnMouseMoving = False
            If blnRefresh Then
                m_RefreshGraph(True)
                System.Windows.Forms.Application.DoEvents()
            End If
        Catch ex As Exception
        End Try
        blnMouseMoving = False
    End Sub

    Private Sub Super2d3dGraph_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Each wheel notch changes the target zoom factor by m_ZoomInterval: wheeling toward the
        ' user lowers it, away raises it.
        If e.Delta < 0 Then
            m_ZoomTargetFactor = m_ZoomTargetFactor - m_ZoomInterval
        Else
            m_ZoomTargetFactor = m_ZoomTargetFactor + m_ZoomInterval

        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Super2DGraph_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        m_RefreshGraph(True)

    End Sub

    ''' <summary>
    ''' Draws intFrames + 1 frames with m_AnimateOne, quantizes each frame to 255 colours, encodes
    ''' it as a GIF in memory and splices the pieces into one multi-frame GIF in binSalida.
    ''' </summary>
    Public Function CreateAnimatedGIF(ByVal intFrames As Integer, ByVal intSpeed As Integer, ByVal blnLoop As Boolean, ByVal style As STYLEANIMATION) As Image

        Dim binSalida As New System.IO.MemoryStream()
        Dim binImagen As New System.IO.MemoryStream()
        Dim arrLoop(19) As Byte
        arrLoop(0) = 33
        arrLoop(1) = 255
        arrLoop(2) = 11
        arrLoop(3) = 78
        arrLoop(4) = 69
        arrLoop(5) = 84
        arrLoop(6) = 83
        arrLoop(7) = 67
        arrLoop(8) = 65
        arrLoop(9) = 80
        arrLoop(10) = 69
        arrLoop(11) = 50
        arrLoop(12) = 46
        arrLoop(13) = 48
        arrLoop(14) = 3
        arrLoop(15) = 1
        arrLoop(16) = 0
        arrLoop(17) = 0
        arrLoop(18) = 0

        Dim arrSpeed(8) As Byte
        arrSpeed(0) = 33
        arrSpeed(1) = 249
        arrSpeed(2) = 4
        arrSpeed(3) = 9
        ' The frame delay is split into two bytes, low byte first: intSpeed 300 gives 44 then 1.
        arrSpeed(4) = intSpeed And 255
        arrSpeed(5) = (intSpeed And 65280) >> 8
        arrSpeed(6) = 255
        arrSpeed(7) = 0

        Dim binWriter As New System.IO.BinaryWriter(binSalida)
        Dim blnMostrarValores As Boolean = Me.m_blnShowValues
        Dim percentageOneFrame As Single = 0
        ' The loop runs from 0 to intFrames inclusive. With intFrames 10, frames are drawn at 0,
        ' 10, 20 up to 100 percent, 11 frames in all.
        For i As Integer = 0 To intFrames
            ' When values are shown, only the last frame draws them. That last frame sets the flag
            ' back to True, matching the value saved before the loop.
            If blnMostrarValores Then Me.m_blnShowValues = (i = intFrames)
            Me.m_AnimateOne(percentageOneFrame, percentageOneFrame, style, 1, False)
            percentageOneFrame = percentageOneFrame + 100 / intFrames
            Dim q As New ImageQuantization.OctreeQuantizer(255, 8)

            q.Quantize(Image).Save(binImagen, System.Drawing.Imaging.ImageFormat.Gif)
            Dim arr() As Byte
            arr = binImagen.ToArray
            ' The first 13 bytes of the first frame's encoding are written once. Every frame then
            ' adds its own byte ranges.
            ' The encoder may put a graphic control block before the image descriptor and a
            ' local palette after it; the frame's data starts after both.
            Dim intDescriptor As Integer = If(arr(781) = 33, 789, 781)
            Dim intData As Integer = intDescriptor + 10
            ' When the high bit of that descriptor byte is set, the data start moves past 3 <<
            ' (low three bits + 1) bytes. Low bits of 7 give 3 << 8 = 768.
            If (arr(intDescriptor + 9) And 128) <> 0 Then intData += 3 << ((arr(intDescriptor + 9) And 7) + 1)
            If i = 0 Then
                arr(10) = arr(10) - 128
                arr(4) = 57 ' GIF89a: the version that holds the blocks below

                binWriter.Write(arr, 0, 13)

                'loop
                If blnLoop = True Then binWriter.Write(arrLoop, 0, 19)

            End If
            binWriter.Write(arrSpeed, 0, 8)
            arr(intDescriptor + 9) = 135
            binWriter.Write(arr, intDescriptor, 10)

            binWriter.Write(arr, 13, 768) 'colores
            ' Each frame's last byte (the trailer) is left out, and one trailer byte is written
            ' after the final frame only.
            binWriter.Write(arr, intData, arr.Length - intData - 1)

            'Fin
            If i = intFrames Then binWriter.Write(CByte(59))
            ' Empties the per-frame stream so the next ToArray returns only the next frame's
            ' encoding.
            binImagen.SetLength(0)
        Next
        ' The image reads its frames from the stream as it needs them, so the stream stays open.
        CreateAnimatedGIF = Image.FromStream(binSalida)
        ' Redraws the chart normally once the frames have been drawn.
        m_RefreshGraph(True)
    End Function

    Public Sub SampleData()
        Randomize()
        ' Int(Rnd() * 3) is 0, 1 or 2, so the sample has 1 to 3 series of 5 values between 0 and
        ' 200.
        SampleData(CInt((Int((Rnd() * 3)) + 1)), 5, 0, 200)
    End Sub
    ''' <summary>
    ''' Height function for the sample surface: x times exp(-x² - z²), zero along x = 0 and fading
    ''' to zero away from the origin.
    ''' </summary>
    Private Function y(ByVal x As Single, ByVal z As Single) As Single
        Return x * Math.Exp(-x ^ 2 - z ^ 2)

    End Function

    Public Sub SampleData(ByVal seriesCount As Integer, ByVal serieLength As Integer, ByVal dblMinValue As Double, ByVal dblMaxValue As Double)
        Randomize()


        If m_lngStyle = STYLE2D3D.STYLE2D_ACUM_FIXED Or _
            m_lngStyle = STYLE2D3D.STYLE2D_CANDLESTICK Or _
            m_lngStyle = STYLE2D3D.STYLE2D_HIGHLOW Or _
            m_lngStyle = STYLE2D3D.STYLE2D_HIGHLOWCLOSE Or _
            m_lngStyle = STYLE2D3D.STYLE2D_RADAR Or _
            m_lngStyle = STYLE2D3D.STYLE2D_SPLINE_AREA Or _
            m_lngStyle = STYLE2D3D.STYLE2D_STACKED_AREA Or _
            m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_AREA Or _
            m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA Or _
            m_lngStyle = STYLE2D3D.STYLE3D_STACKED_AREA Or _
            m_lngStyle = STYLE2D3D.STYLE3D_STACKED_BAR Or _
            m_lngStyle = STYLE2D3D.STYLE3D_STACKED_COLUMN Or _
            m_lngStyle = STYLE2D3D.STYLE2D_TORNADO Or _
            m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Then
            ' These styles get a minimum of 0, so random values are never negative.
            dblMinValue = 0
        End If


        Select Case m_lngStyle
            Case STYLE2D3D.STYLE3D_XYZ_MESH, STYLE2D3D.STYLE3D_XYZ_SURFACE


                m_blnDataTable = False
                m_blnLegend = False
                m_YAxisNumericFormat = "0.00"
                m_XAxisNumericFormat = "0.00"
                m_ZAxisNumericFormat = "0.00"
                Me.m_SurfaceBrushStyle = New System.Drawing.SolidBrush(Color.LightGreen)

                Dim mSeries As New SeriesFactory

                ' Passes the bounds -2 to 2 and the step 0.2 twice, with y as the function that
                ' gives each height.
                mSeries.AddPoints(-2, 2, 0.2, -2, 2, 0.2, AddressOf y)
                mSeries.ApplyTo(Me)

                Me.SetAllSeriesLineStyle(New Pen(Color.Black))
                Me.WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID
                Me.WallsBackColorPrincipal = Color.White
            Case STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE
                m_blnDataTable = False
                m_blnLegend = False

                m_YAxisNumericFormat = "0"
                m_XAxisNumericFormat = "0"
                m_ZAxisNumericFormat = "0"

                Me.m_SurfaceBrushStyle = New System.Drawing.SolidBrush(Color.LightGreen)
                Me.m_SurfaceBrushMinBrightness = 30
                Dim mSeries As New SeriesFactory
                Dim x As Integer
                For x = 0 To 100 Step 5
                    For y As Integer = 0 To 100 Step 5
                        ' Builds a noisy cone centred on (50, 50). At the centre z is 30 plus up
                        ' to 5 of noise. At the corner (0, 0) the distance is about 70.7, so z
                        ' goes negative and is clamped to 0.
                        Dim z As Integer = 30 - Math.Sqrt((x - 50) * (x - 50) + (y - 50) * (y - 50)) + Rnd() * 5
                        If z < 0 Then z = 0
                        ' The height is passed as the second coordinate and the grid's y as the
                        ' third.
                        Call mSeries.AddPoint(x, z, y)
                    Next
                Next
                Call mSeries.GenerateMesh()
                mSeries.ApplyTo(Me)

                Me.SetAllSeriesLineStyle(New Pen(Color.Black))
                Me.WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID
                Me.WallsBackColorPrincipal = Color.White
            Case Else

                If m_lngStyle = STYLE2D3D.STYLE3D_XYZ_MESH Then
                    m_blnDataTable = False
                    m_blnLegend = False
                End If

                Dim dblRango As Double = dblMaxValue - dblMinValue
                ' The number of values per point comes from chartDimensions at the position of the
                ' current style in values.
                Dim lngDimensions As Integer = chartDimensions(Array.IndexOf(values, m_lngStyle))

                Dim arrSeries() As ArrayList
                ReDim arrSeries(seriesCount - 1)
                For i As Integer = 0 To seriesCount - 1
                    arrSeries(i) = New ArrayList
                    For j As Integer = 1 To serieLength
                        If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Then
                            ' Date-based XY styles get a date up to 100 days after now, paired
                            ' with a value in the range.
                            arrSeries(i).Add(New Object() {DateTime.Now.AddDays(Rnd() * 100), Rnd() * dblRango + dblMinValue})
                        ElseIf m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Then
                            ' The third entry of each point lies between 5 and 15, independent of
                            ' the value range.
                            arrSeries(i).Add(New Double() {Rnd() * dblRango + dblMinValue, Rnd() * dblRango + dblMinValue, Rnd() * 10 + 5})
                        Else
                            ' Each coordinate is Rnd() * range + min, so it falls in [min, max). A
                            ' dimension count outside 1 to 4 adds nothing to the series.
                            Select Case lngDimensions
                                Case 1
                                    arrSeries(i).Add(Rnd() * dblRango + dblMinValue)
                                Case 2
                                    arrSeries(i).Add(New Double() {Rnd() * dblRango + dblMinValue, Rnd() * dblRango + dblMinValue})
                                Case 3
                                    arrSeries(i).Add(New Double() {Rnd() * dblRango + dblMinValue, Rnd() * dblRango + dblMinValue, Rnd() * dblRango + dblMinValue})
                                Case 4
                                    arrSeries(i).Add(New Double() {Rnd() * dblRango + dblMinValue, Rnd() * dblRango + dblMinValue, Rnd() * dblRango + dblMinValue, Rnd() * dblRango + dblMinValue})
                            End Select
                        End If
                    Next
                Next
                ' The series are assigned only once every series has been built.
                Me.Series = arrSeries
        End Select

    End Sub
    ''' <summary>
    ''' Every point pairs a date spread uniformly between the two given dates with a value in the
    ''' given range. The style is not consulted.
    ''' </summary>
    Public Sub SampleData(ByVal seriesCount As Integer, ByVal serieLength As Integer, ByVal datMinDate As DateTime, ByVal datMaxDate As DateTime, ByVal dblMinValue As Double, ByVal dblMaxValue As Double)
        Randomize()

        Dim dblRango As Double = dblMaxValue - dblMinValue
        Dim dblDates As Double = (datMaxDate.Ticks - datMinDate.Ticks)
        Dim arrSeries() As ArrayList
        ReDim arrSeries(seriesCount - 1)

        For i As Integer = 0 To seriesCount - 1
            arrSeries(i) = New ArrayList
            For j As Integer = 1 To serieLength
                arrSeries(i).Add(New Object() {New Date(datMinDate.Ticks + Rnd() * dblDates), Rnd() * dblRango + dblMinValue})
            Next
        Next
        Me.Series = arrSeries
    End Sub

    Public Sub SampleChart()
        ' Delegates to the overload that takes an argument, passing -1.
        SampleChart(-1)
    End Sub


End Class
