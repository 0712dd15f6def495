' Renders 3D doughnut, bar, stacked bar, stacked column and column graphs into the shared graphics
' object _g, each fitted into the rectangle it is given. Each routine returns at once when
' m_lngNumX is zero. Each takes per-item gradient colours from m_CalculateColorRampFromItem. When
' values or hot spots are on, each queues a ValueCaption in m_vcc rather than drawing text itself.
' The four bar and column routines wrap their drawing in m_DrawGrid3d_Start and m_DrawGrid3d_Box,
' and each solid block is drawn by constructing a Rectangle3dRenderer from the block rectangle,
' the slant offsets and two colours.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Data.SqlTypes

Partial Public Class Super2d3dGraph
      Inherits System.Windows.Forms.UserControl
      Implements ICloneable


  ''' <summary>
  ''' Draws one concentric ring per series and extrudes it downward by painting every slice
  ''' m_intDepth+1 times, from the deepest layer up to the top face. Slices start at 90 degrees,
  ''' which points straight down because y grows downward, and are laid out counterclockwise through
  ''' negative sweeps. Highlighted items are pushed outward along their mid-angle. Top-face slices
  ''' register a caption that carries the slice outline as its zone.
  ''' </summary>
  Private Sub m_DrawDoughnutGraph3d(ByVal r As Rectangle)
      Dim b As System.Drawing.Color
      Dim c As System.Drawing.Color
      Dim d As System.Drawing.Color
      Dim e As System.Drawing.Color
      Dim enume As System.Collections.IEnumerator
      Dim stringformatFormat As New System.Drawing.StringFormat
      Dim graphicspath As New System.Drawing.Drawing2D.GraphicsPath

      Dim fixedheight As Boolean

      Dim lngItem As Long
      Dim sngStartingAngle As Single
      Dim intSerie As Int32
      Dim sngSweep As Single
      Dim sngMidAngleRad As Single
      Dim recRect As Rectangle
      Dim recBottom As Rectangle
      Dim subPath As Drawing2D.GraphicsPath
      Dim rr As Rectangle
      Dim sngX As Single
      Dim sngY As Single
      Dim xx As Double
      Dim tt As Double
      Dim dblValue As Single
      Dim intZone As Integer
      Dim strItem As String
      Dim vc As ValueCaption
      Dim s As Single

      If (m_lngNumX = 0) Then
          Return
      End If

      ' Any non-empty highlight entry needs extra room so that pushed-out slices stay inside r.
      fixedheight = False

      ' Check if there are any highlighted sections. If there are, add a margin to the graph
      For lngItem = 0 To UBound(m_arrItemsHighlight)
          If (m_arrItemsHighlight(lngItem) <> "") Then
              fixedheight = True
              Exit For
          End If
      Next

      ' Reserves space below for the extrusion, m_intDepth pixels per series; e.g. depth 10 with 3
      ' series removes 30 px of height.
      r = New Rectangle(r.Left, r.Top, r.Width, r.Height - m_intDepth * m_arrSeries.Length)

      If (fixedheight) Then
          ' The margin is 10% of the smaller side, split evenly; e.g. a 400x200 area gets 20 px,
          ' which is 10 px on every side.
          lngItem = CLng(Math.Min(r.Width, r.Height) * 0.1)
          r = New Rectangle(CInt(r.Left + lngItem / 2), CInt(r.Top + lngItem / 2), r.Width - CInt(lngItem), r.Height - CInt(lngItem))
      End If

      stringformatFormat.Alignment = StringAlignment.Center
      stringformatFormat.LineAlignment = StringAlignment.Center

      ' Width of the largest series value as text; used below to decide whether a caption fits
      ' inside a slice and how far outside the ring smart-placed captions go.
      Dim lngMaxYWidth As Single = Me._g.MeasureString(m_dblSeriesMaxY.ToString("N"), m_ValuesFont).Width

      ' Now for every series we draw, draw it
      For intSerie = 0 To m_arrSeries.Length - 1
          ' The ring's box is sized from r.Height and centred horizontally, and each later series
          ' shrinks by m_sngSlantX and by m_intDepth per index. E.g. r=(0,0,400,200), slant 40x60,
          ' depth 10 and series 1 give left 120, top 20, width 160, height 130.
          recBottom = New Rectangle(CInt(r.Left + r.Width / 2 - r.Height / 2 + m_sngSlantX * intSerie / 2), CInt(r.Top + m_sngSlantY / 2 - m_sngSlantY * intSerie / 2 + m_sngSlantX * intSerie / 2), CInt(r.Height - m_sngSlantX * intSerie), CInt(r.Height - m_sngSlantY - m_intDepth * intSerie))


          ' Layers go from the largest downward shift to zone 0, so zone 0 is painted last and is
          ' the visible top face.
          For intZone = m_intDepth To 0 Step -1
              lngItem = 0
              enume = m_arrSeries(intSerie).GetEnumerator

              ' The angle restarts for each layer so that every layer lays out the same slices.
              sngStartingAngle = 90

              Do While enume.MoveNext
                  Try

                      ' Colours are only recalculated while the item index is within
                      ' m_arrSeriesColor; past that, b, c, d and e keep the previous item's
                      ' values.
                      If lngItem <= UBound(m_arrSeriesColor) Then
                          ' The last argument ramps from 0 at the top face to 0.2 at a quarter of
                          ' m_sngSlantY and stays 0.2 below that; e.g. slant 40 gives a threshold
                          ' of 10, and zone 5 passes 0.1.
                          If intZone < m_sngSlantY * 0.25 Then
                              m_CalculateColorRampFromItem(intSerie, lngItem, b, d, c, e, , CSng(0.2 - 0.2 * (m_sngSlantY * 0.25 - intZone) / (m_sngSlantY * 0.25)))
                          Else
                              m_CalculateColorRampFromItem(intSerie, lngItem, b, d, c, e, , 0.2!)
                          End If
                      End If

                      ' The slice angle is the item's share of the series sum, taken by magnitude;
                      ' e.g. 25 of a sum of 100 gives 90 degrees.
                      sngSweep = CSng(Math.Abs(enume.Current) * 360! / m_dblSeriesRangeSumY(intSerie))

                      ' Slices under 1 degree are not drawn, but the angle still advances past
                      ' them below.
                      If (sngSweep >= 1) Then ' we can safely draw a minimum arc of 1 degree

                          graphicspath.Reset()
                          graphicspath.StartFigure()


                          recRect = New Rectangle(CInt(recBottom.Left + m_sngSlantX / 2), CInt(recBottom.Top + intZone + m_sngSlantY / 2), CInt(recBottom.Width - m_sngSlantX), CInt(recBottom.Height - m_sngSlantY))

                          If (UBound(m_arrItemsHighlight) >= lngItem AndAlso m_arrItemsHighlight(CInt(lngItem)) <> "") Then
                              ' Highlight the element
                              sngMidAngleRad = CSng(((sngStartingAngle - sngSweep / 2) * Math.PI) / 180)
                              recRect.Offset(CInt(Math.Cos(sngMidAngleRad) * recRect.Width * 0.1), CInt(Math.Sin(sngMidAngleRad) * recRect.Height * 0.1))
                          End If


                          graphicspath.AddArc(recRect, sngStartingAngle, -sngSweep)

                          ' The slice's outer ellipse is recBottom inset by half the slant on each
                          ' axis and lowered by intZone pixels, which produces the extrusion.
                          recRect = New Rectangle(CInt(recBottom.Left + m_sngSlantX / 2), CInt(recBottom.Top + intZone + m_sngSlantY / 2), CInt(recBottom.Width - m_sngSlantX), CInt(recBottom.Height - m_sngSlantY))

                          ' Highlighted slices move out by 10% of the ellipse size along the
                          ' mid-angle; e.g. a mid-angle of 0 on a 200-wide ellipse shifts the
                          ' slice 20 px right.
                          If (UBound(m_arrItemsHighlight) >= lngItem AndAlso m_arrItemsHighlight(CInt(lngItem)) <> "") Then
                              ' Highlight the element
                              sngMidAngleRad = CSng(((sngStartingAngle - sngSweep / 2) * Math.PI) / 180)
                              recRect.Offset(CInt(Math.Cos(sngMidAngleRad) * recRect.Width * 0.1), CInt(Math.Sin(sngMidAngleRad) * recRect.Height * 0.1))
                          End If

                          ' The hole ellipse is concentric with recRect and sized m_intHoleSize
                          ' percent; e.g. 50 on a 200x100 ellipse gives 100x50 at offset (50,25).
                          rr = New Rectangle(CInt(recRect.Left + recRect.Width / 2 - recRect.Width * m_intHoleSize / 200), CInt(recRect.Top + recRect.Height / 2 - recRect.Height * m_intHoleSize / 200), CInt(recRect.Width * m_intHoleSize / 100), CInt(recRect.Height * m_intHoleSize / 100))

                          subPath = New Drawing2D.GraphicsPath

                          ' The inner arc runs clockwise from the slice's end angle back to its
                          ' start, then the outer arc runs counterclockwise. Closing the figure
                          ' therefore gives a single ring segment.
                          subPath.AddArc(rr, sngStartingAngle - sngSweep, sngSweep)

                          subPath.AddArc(recRect, sngStartingAngle, -sngSweep)

                          subPath.CloseFigure()

                          ' The top face uses the b-to-d gradient, and deeper layers use the
                          ' c-to-e side gradient.
                          If intZone <= 0 Then
                              Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(recRect, b, d, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                                  _g.FillPath(brush, subPath)
                              End Using
                          Else
                              Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(recRect, c, e, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                                  _g.FillPath(brush, subPath)
                              End Using
                          End If


                          ' We need to make sure the caption is not shown many times
                          ' because it can really "pollute" the screen
                          If intZone <> m_intDepth AndAlso (intZone = 0) AndAlso (m_blnShowValues Or m_blnHotSpots) Then

                              ' Captions are built once per slice, on the top face only; when
                              ' m_intDepth is 0, the first layer is also zone m_intDepth, so no
                              ' caption is made. s is the horizontal span between the slice's
                              ' start and end radii on recBottom, compared below with the value
                              ' text width.
                              sngX = CSng(Math.Cos(sngStartingAngle * Math.PI / 180) * (recBottom.Width / 2))
                              s = CSng(Math.Cos(CDbl(sngStartingAngle + sngSweep) * Math.PI / 180) * (recBottom.Width / 2))
                              s = Math.Abs(Math.Max(s, sngX) - Math.Min(s, sngX))


                              ' xx and tt are the cosine and sine of the mid-angle; sngX and sngY
                              ' give a point 10 px beyond the ellipse edge, relative to its
                              ' centre.
                              xx = Math.Cos(CDbl(sngStartingAngle - sngSweep / 2) * Math.PI / 180)
                              sngX = CSng(xx * (recRect.Width / 2 + 10))
                              tt = Math.Sin(CDbl(sngStartingAngle - sngSweep / 2) * Math.PI / 180)
                              sngY = CSng(tt * (recRect.Height / 2 + 10))
                              ' Fraction of the series sum, appended to the label as a percentage;
                              ' e.g. 0.25 for a value of 25 out of 100.
                              dblValue = CSng(Math.Abs(enume.Current) / Me.m_dblSeriesRangeSumY(intSerie))

                              If (UBound(m_arrItemsLegend) >= lngItem) Then
                                  strItem = m_arrItemsLegend(CInt(lngItem))
                              Else
                                  ' Items with no legend entry are labelled by one-based position.
                                  strItem = "Item " & (lngItem + 1)
                              End If

                              strItem = strItem & " (" & dblValue.ToString("p") & ")"

                              vc = Nothing

                              Select Case Me.m_ValuesLocationStyle
                                  Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
                                      ' A slice wider than the widest value text gets its caption
                                      ' at 70% of that radius; otherwise the caption goes at the
                                      ' full radius, with the second point at 90%.
                                      If (s > lngMaxYWidth) Then

                                          vc = New ValueCaption(0, CInt(lngItem), CSng(sngX * 0.7 + recRect.Left + recRect.Width / 2), CSng(sngY * 0.7 + recRect.Top + recRect.Height / 2), strItem, sngSweep, CSng(sngX * 0.7 + recRect.Left + recRect.Width / 2), CSng(sngY * 0.7 + recRect.Top + recRect.Height / 2), 0!, 0!)

                                      Else

                                          vc = New ValueCaption(0, CInt(lngItem), CSng(sngX + recRect.Left + recRect.Width / 2), CSng(sngY + recRect.Top + recRect.Height / 2), strItem, sngSweep, CSng(sngX * 0.9 + recRect.Left + recRect.Width / 2), CSng(sngY * 0.9 + recRect.Top + recRect.Height / 2), 0!, 0!)

                                      End If

                                  Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
                                      ' Both points sit at 90% of the radius, and the mid-angle
                                      ' cosine and sine are passed along.
                                      vc = New ValueCaption(0, CInt(lngItem), CSng(sngX * 0.9 + recRect.Left + recRect.Width / 2), CSng(sngY * 0.9 + recRect.Top + recRect.Height / 2), strItem, sngSweep, CSng(sngX * 0.9 + recRect.Left + recRect.Width / 2), CSng(sngY * 0.9 + recRect.Top + recRect.Height / 2), xx, tt)
                                  Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT

                                      ' Slices whose mid-point lies on the right put the caption
                                      ' one value-text width past the ellipse's right edge; the
                                      ' others put it the same width left of its left edge. The
                                      ' second point stays at 80% of the radius, and the last
                                      ' argument is 1 or -1 by side.
                                      If (sngX > 0) Then

                                          vc = New ValueCaption(0, CInt(lngItem), CSng(recRect.Left + recRect.Width) + lngMaxYWidth, CSng(sngY * 0.8 + recRect.Top + recRect.Height / 2), strItem, sngSweep, CSng(sngX * 0.8 + recRect.Left + recRect.Width / 2), CSng(sngY * 0.8 + recRect.Top + recRect.Height / 2), 0!, 1)
                                      Else

                                          vc = New ValueCaption(0, CInt(lngItem), recRect.Left - lngMaxYWidth, CSng(sngY * 0.8 + recRect.Top + recRect.Height / 2), strItem, sngSweep, CSng(sngX * 0.8 + recRect.Left + recRect.Width / 2), CSng(sngY * 0.8 + recRect.Top + recRect.Height / 2), 0!, -1)

                                      End If
                              End Select


                              ' The slice outline is handed to the caption; when no caption is
                              ' made, subPath is disposed instead.
                              vc.AddZonePath(subPath)
                              m_vcc.AddCaption(vc)

                          Else
                              subPath.Dispose()
                          End If
                      End If

                      ' The next slice starts where this one ended, including after thin slices
                      ' that were not drawn.
                      sngStartingAngle -= sngSweep
                      lngItem += 1
                  Catch ex As Exception

                  End Try
              Loop
          Next
      Next


  End Sub


  ''' <summary>
  ''' Draws grouped 3D bars from m_arrSeriesAcum, with all series sharing each item's slot and
  ''' stepped diagonally by a share of the slant so they read as rows in depth. Pass 0 draws bars
  ''' below the baseline, m_DrawGrid3d_End then runs, and pass 1 draws the rest, so the grid lies
  ''' between the two groups.
  ''' </summary>
  Private Sub m_DrawBarGraph3D(ByVal r As Rectangle)
      Dim b As System.Drawing.Color
      Dim c As System.Drawing.Color
      Dim d As System.Drawing.Color
      Dim e As System.Drawing.Color
      Dim enume As System.Collections.IEnumerator
      Dim intItem As Integer
      Dim lngY1 As Long
      Dim lngY2 As Long
      Dim intSeries As Int32
      Dim intLastSeries As Int32
      Dim sngOffX As Single
      Dim sngOffY As Single
      Dim lngX As Long
      Dim rect As RectangleF
      Dim intPass As Integer
      Dim stringformatFormat As New System.Drawing.StringFormat

      Dim lngMinWidth As Long

      If (m_lngNumX = 0) Then
          Return
      End If

      intLastSeries = UBound(m_arrSeries)

      'Calculate minimum width of each item
      lngMinWidth = CLng((r.Width - m_sngSlantX) / m_lngNumX)
      ' Each series gets an equal share of the slant as its depth step; e.g. slant 30 with 3
      ' series gives 10 px. The item slot width is the width left after the slant, divided by the
      ' item count and rounded to whole pixels.
      sngOffX = m_sngSlantX / (intLastSeries + 1)
      sngOffY = m_sngSlantY / (intLastSeries + 1)

      m_DrawGrid3d_Start(r, lngMinWidth, True)

      stringformatFormat.Alignment = StringAlignment.Center
      stringformatFormat.FormatFlags = StringFormatFlags.NoWrap

      ' We must draw twice.
      intPass = 0
      Do While intPass < 2


          ' Draw the different series, starting with the last one. This will add the slant visual effect.
          For intSeries = intLastSeries To 0 Step -1
              ' Series are drawn back to front. The last series sits one depth step left of the
              ' full slant and highest, and series 0 sits at r.Left and lowest; e.g. with 3 series
              ' and slant 30, series 2 starts at Left+20 and series 0 at Left.
              lngX = CLng(r.Left + m_sngSlantX)
              lngX = CLng(lngX - (((UBound(m_arrSeries) - intSeries) + 1) * m_sngSlantX / (UBound(m_arrSeries) + 1)))
              ' Baseline y comes from m_dblSeriesMiddleYAcum within the drawable height (r.Height
              ' minus the slant) and is then lowered by the series' depth step.
              lngY2 = CLng(r.Bottom - m_sngSlantY - m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum * (r.Height - m_sngSlantY))
              lngY2 = CLng(lngY2 + ((UBound(m_arrSeries) - intSeries) + 1) * m_sngSlantY / (UBound(m_arrSeries) + 1))
              intItem = 0
              enume = m_arrSeriesAcum(intSeries).GetEnumerator
              Do While enume.MoveNext
                  Try

                      If (Not enume.Current Is Nothing) Then

                          m_CalculateColorRampFromItem(intSeries, intItem, b, d, c, e)

                          ' Signed bar height in pixels relative to that baseline; e.g. min 0,
                          ' range 100, middle 0 and a 200 px drawable height give 100 for a value
                          ' of 50.
                          lngY1 = CLng((enume.Current - m_dblSeriesMinYAcum) / m_dblSeriesRangeYAcum * (r.Height - m_sngSlantY) - (m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum * (r.Height - m_sngSlantY)))
                          ' A zero height becomes 1 so the bar stays visible; it then counts as
                          ' non-negative and is drawn in pass 1.
                          If (lngY1 = 0) Then
                              lngY1 = 1
                          End If

                          ' Negative bars are drawn only in pass 0, and all others only in pass 1.
                          If (lngY1 < 0 And intPass = 0) Or (lngY1 >= 0 And intPass > 0) Then 'We draw two passes

                              If (lngY1 < 0) Then
                                  ' Negative bars hang down from the baseline, and their two
                                  ' colours are passed in reverse order.
                                  rect = New System.Drawing.RectangleF(CSng(lngX), CSng(lngY2), CSng(lngMinWidth), CSng(0 - lngY1))
                                  Dim bb As New Rectangle3dRenderer(Me._g, rect, sngOffX, sngOffY, r, d, b)
                              Else
                                  rect = New System.Drawing.RectangleF(CSng(lngX), CSng(lngY2 - lngY1), CSng(lngMinWidth), CSng(lngY1))
                                  Dim bb As New Rectangle3dRenderer(Me._g, rect, sngOffX, sngOffY, r, b, d)
                              End If

                              If (m_blnShowValues Or m_blnHotSpots) Then
                                  If (lngY1 < 0) Then
                                      ' Captions go 10 px below a negative bar's bottom or 10 px
                                      ' above a positive bar's top.
                                      m_vcc.AddCaption(New ValueCaption(intSeries, intItem, rect.Left + rect.Width / 2, rect.Top - lngY1 + 10, CSng(enume.Current)))
                                  Else
                                      m_vcc.AddCaption(New ValueCaption(intSeries, intItem, rect.Left + rect.Width / 2, rect.Top - 10, CSng(enume.Current)))
                                  End If
                              End If

                          End If

                      End If
                      ' Position advances for every entry, Nothing included, so slots stay aligned
                      ' with item indexes.
                      intItem += 1
                      lngX += lngMinWidth
                  Catch ex As Exception
                  End Try
              Loop


          Next intSeries

          intPass += 1
          ' The grid's closing part is drawn after the negative pass only.
          If (intPass = 1) Then m_DrawGrid3d_End(r)

      Loop



      ' The surrounding box is drawn after both passes, on top of all bars.
      m_DrawGrid3d_Box(r)

  End Sub

  ''' <summary>
  ''' Stacks each item's series values into one full-slot-width 3D bar, with series 0 at the bottom.
  ''' Segment heights use each value's magnitude scaled against m_dblSeriesMaxYAcum, so negative
  ''' values stack upward like positive ones. The full slant is used as every segment's depth
  ''' offset.
  ''' </summary>
  Private Sub m_DrawStackedBarGraph3D(ByVal r As Rectangle)
      Dim b As System.Drawing.Color
      Dim c As System.Drawing.Color
      Dim d As System.Drawing.Color
      Dim e As System.Drawing.Color
      Dim intSeries As Integer
      Dim intLastSeries As Integer
      Dim i As Integer
      Dim lngY1 As Single
      Dim lngY2 As Single
      Dim sngBottom As Single
      Dim lngX1 As Single
      Dim sngOffX As Single
      Dim sngOffY As Single
      Dim sngBarThickness As Single
      Dim sngItemValue As Single
      Dim rect As System.Drawing.RectangleF
      Dim stringformatFormat As New System.Drawing.StringFormat

      If (m_lngNumX = 0) Then
          Return
      End If

      intLastSeries = UBound(m_arrSeries)

      'Calcualte minimum width of each item
      sngBarThickness = (r.Width - m_sngSlantX) / m_lngNumX
      sngOffX = m_sngSlantX
      sngOffY = m_sngSlantY

      m_DrawGrid3d_Start(r, sngBarThickness, True)

      stringformatFormat.Alignment = StringAlignment.Center
      stringformatFormat.FormatFlags = StringFormatFlags.NoWrap
      ' Draw the different series, starting with the last one. This will add the slant visual effect.
      sngBottom = r.Bottom
      lngX1 = r.Left
      ' Each item index gets one slot, and lngY2 is the running top of its stack, reset to the
      ' bottom of r.
      For i = 0 To CInt(m_lngNumX - 1)
          lngY2 = sngBottom
          For intSeries = 0 To intLastSeries
              Try
                  ' Nothing entries add no segment and leave the stack top unchanged.
                  If (Not m_arrSeries(intSeries)(i) Is Nothing) Then

                      m_CalculateColorRampFromItem(intSeries, i, b, d, c, e)

                      sngItemValue = CSng(m_arrSeries(intSeries)(i))
                      ' E.g. a maximum of 200 and a 180 px drawable height make a value of 50 a 45
                      ' px segment; a zero-height segment becomes 1 px.
                      lngY1 = CSng(Math.Abs(sngItemValue / m_dblSeriesMaxYAcum * (r.Height - m_sngSlantY)))
                      If (lngY1 = 0) Then lngY1 = 1
                      rect = New System.Drawing.RectangleF(lngX1, lngY2 - lngY1, sngBarThickness, lngY1)
                      Dim bb As New Rectangle3dRenderer(Me._g, rect, sngOffX, sngOffY, r, b, d)
                      If (m_blnShowValues Or m_blnHotSpots) Then
                          If (lngY1 < 0) Then
                              m_vcc.AddCaption(New ValueCaption(intSeries, i, rect.Left + rect.Width / 2, rect.Top - lngY1 + 10, sngItemValue.ToString(m_strValuesFormat), rect.Left + rect.Width / 2, rect.Top - lngY1))
                          Else
                              ' The caption sits 10 px above the segment top, anchored at the top,
                              ' with the value formatted by m_strValuesFormat.
                              m_vcc.AddCaption(New ValueCaption(intSeries, i, rect.Left + rect.Width / 2, rect.Top - 10, sngItemValue.ToString(m_strValuesFormat), rect.Left + rect.Width / 2, rect.Top))
                          End If
                      End If
                      ' The next series' segment starts on top of this one.
                      lngY2 -= lngY1
                  End If
              Catch ex As Exception
              End Try
          Next

          lngX1 += sngBarThickness
      Next i

      m_DrawGrid3d_Box(r)


  End Sub

  ''' <summary>
  ''' Stacks values the same way as the stacked bar graph, but each stack is narrowed to
  ''' m_sngCalcThickness of the slot width and centred in its slot.
  ''' </summary>
  Private Sub m_DrawStackedColumnGraph3D(ByVal r As Rectangle)
      Dim b As System.Drawing.Color
      Dim c As System.Drawing.Color
      Dim d As System.Drawing.Color
      Dim e As System.Drawing.Color
      Dim intSeries As Integer
      Dim intLastSeries As Integer
      Dim sngColWidth As Single
      Dim i As Integer
      Dim sngStackTop As Single
      Dim lngY As Single
      Dim sngBottom As Single
      Dim sngOffX As Single
      Dim sngOffY As Single
      Dim lngX2 As Single
      Dim rect As System.Drawing.RectangleF
      Dim lngStackedTot() As Single
      Dim stringformatFormat As New System.Drawing.StringFormat
      Dim lngValue As Single

      If (m_lngNumX = 0) Then
          Return
      End If

      intLastSeries = UBound(m_arrSeries)

      'Calcualte minimum width of each item
      sngColWidth = (r.Width - m_sngSlantX) / m_lngNumX
      sngOffX = m_sngSlantX
      sngOffY = m_sngSlantY

      m_DrawGrid3d_Start(r, sngColWidth, True)


      stringformatFormat.Alignment = StringAlignment.Center
      stringformatFormat.FormatFlags = StringFormatFlags.NoWrap
      ' Draw the different series, starting with the last one. This will add the slant visual effect.

      ReDim lngStackedTot(CInt(m_lngNumX))
      sngBottom = r.Bottom
      ' Centres the column in its slot; e.g. a 40 px slot with a thickness of 24 starts the column
      ' 8 px into the slot.
      lngX2 = r.Left + sngColWidth / 2 - m_sngCalcThickness(sngColWidth) / 2
      For i = 0 To CInt(m_lngNumX - 1)
          sngStackTop = sngBottom
          For intSeries = 0 To intLastSeries
              Try
                  If (Not m_arrSeries(intSeries)(i) Is Nothing) Then

                      m_CalculateColorRampFromItem(intSeries, i, b, d, c, e)

                      lngValue = CSng(m_arrSeries(intSeries)(i))
                      ' Magnitude scaled against m_dblSeriesMaxYAcum over the drawable height,
                      ' with a minimum of 1 px.
                      lngY = CSng(Math.Abs(lngValue / m_dblSeriesMaxYAcum * (r.Height - m_sngSlantY)))
                      If (lngY = 0) Then lngY = 1
                      rect = New System.Drawing.RectangleF(lngX2, sngStackTop - lngY, m_sngCalcThickness(sngColWidth), lngY)
                      Dim bb As New Rectangle3dRenderer(Me._g, rect, sngOffX, sngOffY, r, b, d)
                      If (m_blnShowValues Or m_blnHotSpots) Then
                          If (lngY < 0) Then
                              m_vcc.AddCaption(New ValueCaption(intSeries, i, rect.Left + rect.Width / 2, rect.Top - lngY + 10, lngValue.ToString(m_strValuesFormat), rect.Left + rect.Width / 2, rect.Top - lngY))
                          Else
                              ' The caption sits 10 px above the segment top, with the value
                              ' formatted by m_strValuesFormat.
                              m_vcc.AddCaption(New ValueCaption(intSeries, i, rect.Left + rect.Width / 2, rect.Top - 10, lngValue.ToString(m_strValuesFormat), rect.Left + rect.Width / 2, rect.Top))
                          End If
                      End If
                      ' The next segment starts where this one ended.
                      sngStackTop -= lngY
                  End If
              Catch ex As Exception
              End Try
          Next

          ' Moves to the next slot, keeping the same centring offset.
          lngX2 += sngColWidth
      Next i


      m_DrawGrid3d_Box(r)

  End Sub

  ''' <summary>
  ''' Draws grouped 3D columns from the raw series using m_dblSeriesMinY, m_dblSeriesRangeY and
  ''' m_dblSeriesMiddleY, with each column narrowed by m_sngCalcThickness and centred in its slot.
  ''' It uses the same two passes around m_DrawGrid3d_End as the bar graph. Unlike the bar graph, it
  ''' passes False to m_DrawGrid3d_Start and leaves zero heights at zero.
  ''' </summary>
  Private Sub m_DrawColumnGraph3D(ByVal r As Rectangle)
      Dim b As System.Drawing.Color
      Dim c As System.Drawing.Color
      Dim d As System.Drawing.Color
      Dim e As System.Drawing.Color
      Dim enume As System.Collections.IEnumerator
      Dim intItem As Integer
      Dim lngY1 As Long
      Dim lngY2 As Long
      Dim intSeries As Int32
      Dim intLastSeries As Int32
      Dim sngMinWidth As Single
      Dim sngOffX As Single
      Dim sngOffY As Single
      Dim lngX As Single
      Dim rect As RectangleF
      Dim intPass As Integer
      Dim stringformatFormat As New System.Drawing.StringFormat

      If (m_lngNumX = 0) Then
          Return
      End If

      intLastSeries = UBound(m_arrSeries)

      'Calculate minimum width of each item
      sngMinWidth = (r.Width - m_sngSlantX) / m_lngNumX
      ' Each series' depth step is an equal share of the slant.
      sngOffX = m_sngSlantX / (intLastSeries + 1)
      sngOffY = m_sngSlantY / (intLastSeries + 1)

      m_DrawGrid3d_Start(r, sngMinWidth, False)


      stringformatFormat.Alignment = StringAlignment.Center
      stringformatFormat.FormatFlags = StringFormatFlags.NoWrap

      ' We must draw twice.
      intPass = 0
      Do While intPass < 2
          ' Draw the different series, starting with the last one. This will add the slant visual effect.
          For intSeries = intLastSeries To 0 Step -1
              ' Series s sits s depth steps right of the centred position, so series 0 is
              ' leftmost; e.g. a step of 10 puts series 2 20 px right of series 0.
              lngX = r.Left + sngMinWidth / 2 - m_sngCalcThickness(sngMinWidth) / 2 + intLastSeries * sngOffX
              lngX = lngX - (((UBound(m_arrSeries) - intSeries)) * sngOffX)
              lngY2 = CLng(r.Bottom - m_sngSlantY - m_dblSeriesMiddleY / m_dblSeriesRangeY * (r.Height - m_sngSlantY))
              ' Series 0 is lowered by the full m_sngSlantY and the last series by one share of
              ' it, so back rows appear higher.
              lngY2 = CLng(lngY2 + ((UBound(m_arrSeries) - intSeries) + 1) * m_sngSlantY / (UBound(m_arrSeries) + 1))
              intItem = 0
              enume = m_arrSeries(intSeries).GetEnumerator
              Do While enume.MoveNext
                  Try
                      If (Not enume.Current Is Nothing) Then

                          m_CalculateColorRampFromItem(intSeries, intItem, b, d, c, e)

                          ' Signed column height relative to the baseline; a zero value stays 0
                          ' and is drawn in pass 1 with no height.
                          lngY1 = CLng((enume.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * (r.Height - m_sngSlantY) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * (r.Height - m_sngSlantY)))

                          ' Negative columns are drawn only in pass 0, and all others only in pass
                          ' 1.
                          If (lngY1 < 0 And intPass = 0) Or (lngY1 >= 0 And intPass > 0) Then 'We draw two passes

                              If (lngY1 < 0) Then
                                  rect = New System.Drawing.RectangleF(lngX, CSng(lngY2), m_sngCalcThickness(sngMinWidth), CSng(0 - lngY1))
                                  Dim bb As New Rectangle3dRenderer(Me._g, rect, sngOffX, sngOffY, r, d, b)
                              Else
                                  rect = New System.Drawing.RectangleF(lngX, CSng(lngY2 - lngY1), m_sngCalcThickness(sngMinWidth), CSng(lngY1))
                                  Dim bb As New Rectangle3dRenderer(Me._g, rect, sngOffX, sngOffY, r, b, d)
                              End If


                              If (m_blnShowValues Or m_blnHotSpots) Then
                                  If (lngY1 < 0) Then
                                      m_vcc.AddCaption(New ValueCaption(intSeries, intItem, rect.Left + rect.Width / 2, rect.Top - lngY1 + 10, CSng(enume.Current)))
                                  Else
                                      m_vcc.AddCaption(New ValueCaption(intSeries, intItem, rect.Left + rect.Width / 2, rect.Top - 10, CSng(enume.Current)))
                                  End If
                              End If

                          End If

                      End If
                      intItem += 1
                      ' Position advances for every entry, Nothing included, so slots stay aligned
                      ' with item indexes.
                      lngX += sngMinWidth
                  Catch ex As Exception
                  End Try
              Loop
          Next intSeries
          intPass += 1
          If (intPass = 1) Then m_DrawGrid3d_End(r)
      Loop

      m_DrawGrid3d_Box(r)

  End Sub

End Class
