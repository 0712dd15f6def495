' Builds an SVG document as a string from GDI+-style drawing calls that take pens, brushes,
' rectangles, paths and text. Each drawing method appends elements to the private xml buffer.
' Gradient brushes are not written inline: they are recorded in gradientBlends and referenced by
' the id "f" plus their list index, and their definitions are emitted only when GetXml assembles
' the document. Blur filters and bubble gradients take ids from the shared _iter counter. Each
' TransformApply opens a group that a later TransformReset must close, so the two calls have to be
' paired and nested.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class SVG
    ''' <summary>
    ''' Holds only the body elements. GetXml adds defs and the closing tag for the duration of the
    ''' call, then restores the buffer so drawing can continue.
    ''' </summary>
    Private xml As String = ""
    ''' <summary>
    ''' Each entry is an Object array of {Color() stops, Single() positions, Single() transform
    ''' elements}. An entry's index is the number in its "f" gradient id.
    ''' </summary>
    Private gradientBlends As ArrayList
    ''' <summary>
    ''' A counter shared by the "b" blur filter ids and the "r" radial gradient ids. Callers read it
    ''' right after iterFilter so they reference the id just defined.
    ''' </summary>
    Private _iter As Integer = 0

    ''' <summary>
    ''' Used only for the viewBox when GetXml is asked to scale to fit.
    ''' </summary>
    Private _width, _height As Integer

    Sub New(ByVal width As Integer, ByVal height As Integer)
        _width = width
        _height = height
        xml = ""
        gradientBlends = New ArrayList
    End Sub

    Private Function iterFilter() As Integer
        ' Increments before returning, so the first id issued is 1 and ids never repeat within one
        ' instance.
        _iter += 1
        iterFilter = _iter
    End Function

    Function GetXml(ByVal scaleToFit As Boolean) As String
        ' The body is saved because the code below appends defs and the closing tag directly to
        ' xml, and the last step restores it.
        Dim body As String = xml
        If gradientBlends.Count > 0 Then
            xml += "<defs>"

            For j As Integer = 0 To gradientBlends.Count - 1
                Dim ob() As Object = gradientBlends(j)
                Dim c() As Color = ob(0)
                Dim p() As Single = ob(1)
                Dim t() As Single = ob(2) 'transforms

                xml &= "<linearGradient id=""f" & j & """"
                ' Matrix.Elements is ordered m11, m12, m21, m22, dx, dy. Zero shear/rotation terms
                ' give a horizontal gradient, and anything else gives a vertical one. For example,
                ' a 90 degree rotation has m12 = 1 and m21 = -1, which selects the vertical x2/y2.
                If t(1) = 0 And t(2) = 0 Then
                    xml &= " x1=""0%"" y1=""0%"" x2=""100%"" y2=""0%"""
                Else
                    xml &= " x1=""0%"" y1=""0%"" x2=""0%"" y2=""100%"""
                End If

                xml &= ">"

                ' Colors and positions are read at the same index, so both arrays must have the
                ' same length.
                For i As Integer = 0 To c.Length - 1
                    xml &= "<stop offset=""" & FormatNumber(p(i)) & _
                                    """ stop-color=""rgb(" & CInt(c(i).R) & "," & CInt(c(i).G) & _
                                    "," & CInt(c(i).B) & ")"" />"
                Next

                xml &= "</linearGradient>"
            Next

            xml &= "</defs>"
        End If

        ' The defs sit after all drawn elements but still inside the svg element, which is valid
        ' because SVG allows url references to point forward.
        xml &= "</svg>"

        'add the svg element
        Dim svg As String = "<?xml version=""1.0"" standalone=""no""?>" & Environment.NewLine & _
                "<!DOCTYPE svg PUBLIC ""-//W3C//DTD SVG 1.1//EN""" & _
                " ""http://www.w3.org/Graphics/SVG/1.1/DTD/svg11.dtd"">" & Environment.NewLine

        ' The viewBox maps drawing coordinates 0..width and 0..height onto the full size of the
        ' container, so the picture scales with it.
        If scaleToFit Then
            svg &= "<svg width=""100%"" height=""100%"" viewBox=""0 0 " & _
            _width & " " & _height & """ version=""1.1"" xmlns=""http://www.w3.org/2000/svg"">" & Environment.NewLine
        Else
            svg &= "<svg version=""1.1"" xmlns=""http://www.w3.org/2000/svg"">" & Environment.NewLine
        End If

        GetXml = svg & xml
        ' Restoring the saved body means repeated calls return the same document instead of
        ' stacking defs and closing tags.
        xml = body
    End Function

    'svg requires numbers with a dot as decimal point.
    Private Function FormatNumber(ByVal s As Single) As String
        ' Rounds to two decimals before converting to a string with the current culture. For
        ' example, 1/3 gives CInt(33.33) = 33, which becomes 0.33. On a comma-decimal culture the
        ' result "0,33" is then turned into "0.33".
        Dim number As String = CInt(s * 100) / 100
        FormatNumber = number.Replace(",", ".")
    End Function

    Sub DrawRectangle(ByVal p As Pen, ByVal r As Rectangle)
        ' Writes the outline only. The stroke colour ignores the pen's alpha channel.
        xml &= "<rect x=""" & r.Left & """ y=""" & r.Top & """ width=""" & r.Width & _
        """ height=""" & r.Height & _
        """ style=""fill:none;stroke-width:" & p.Width & ";stroke:rgb(" & _
        p.Color.R & "," & p.Color.G & "," & p.Color.B & ")"" />"
    End Sub

    'a rounded rectangle with transparency
    Sub DrawRectangleRounded(ByVal borderColor As Color, ByVal backColor As Color, ByVal r As RectangleF)
        ' The corner radius is a quarter of the shorter side. For an 80 x 20 rectangle, rr = 20 *
        ' 0.25 = 5.
        Dim rr As Integer 'border radius

        If r.Width > r.Height Then
            rr = r.Height * 0.25
        Else
            rr = r.Width * 0.25
        End If

        'transparency: fill-opacity
        xml &= "<rect x=""" & r.Left & """ y=""" & r.Top & """ width=""" & r.Width & _
        """ height=""" & r.Height & """ rx=""" & rr & """ ry=""" & rr & _
        """ style=""fill:rgb(" & backColor.R & "," & backColor.G & "," & _
        backColor.B & ");fill-opacity:" & FormatNumber(backColor.A / 255) & _
        ";stroke-width:1;stroke:rgb(" & _
         borderColor.R & "," & borderColor.G & "," & _
        borderColor.B & ")""/>"
    End Sub

    Sub DrawRectangleRounded(ByVal pen As Pen, ByVal brush As System.Drawing.Drawing2D.LinearGradientBrush, ByVal r As RectangleF)
        ' This overload uses half the shorter side, which gives pill-shaped ends. An 80 x 20
        ' rectangle gets rr = 10, so each short end is a semicircle.
        Dim rr As Integer 'border radius

        If r.Width > r.Height Then
            rr = r.Height * 0.5
        Else
            rr = r.Width * 0.5
        End If

        'transparency: fill-opacity
        xml &= "<rect x=""" & CInt(r.Left) & """ y=""" & CInt(r.Top) & """ width=""" & CInt(r.Width) & _
        """ height=""" & CInt(r.Height) & """ rx=""" & rr & """ ry=""" & rr & """ style="""
        ' The style attribute is left open on the previous line. This call writes the CSS
        ' declarations into it, and may register a gradient entry, before the quote is closed
        ' below.
        mWritePenBrushStyle(pen, brush)
        xml &= """/>" & Environment.NewLine
    End Sub

    Sub FillRectangle(ByVal pen As Pen, ByVal brush As Brush, ByVal r As Rectangle)
        ' A Nothing pen produces stroke:none, which is how DrawRectangleBlurred draws a fill
        ' without an outline.
        xml &= "<rect x=""" & r.Left & """ y=""" & r.Top & """ width=""" & r.Width & _
        """ height=""" & r.Height & """ style="""
        mWritePenBrushStyle(pen, brush)
        xml &= """/>" & Environment.NewLine
    End Sub

    Sub DrawText(ByVal text As String, ByVal font As Font, ByVal c As Color, _
                ByVal x As Integer, ByVal y As Integer, ByVal sf As StringFormat)
        Dim s As String

        ' The font size is written without a unit, so it is read as user units. The rotation
        ' overload of DrawText appends "pt" instead.
        s = "<text x=""" & x & """ y=""" & y & _
            """ font-family=""" & System.Security.SecurityElement.Escape(font.Name) & """ font-size=""" & font.SizeInPoints & """"
        If font.Bold Then
            s &= " font-weight=""bold"""
        End If
        If font.Italic Then
            s &= " font-style=""italic"""
        End If

        s &= " fill=""rgb(" & c.R & "," & c.G & "," & c.B & ")"""

        ' Horizontal alignment maps Far to end and Center to middle. Near leaves SVG's default
        ' start anchor.
        Select Case sf.Alignment
            Case StringAlignment.Far
                s &= " text-anchor=""end"""
            Case StringAlignment.Center
                s &= " text-anchor=""middle"""
            Case Else
                'left
        End Select

        ' A negative baseline-shift moves text down. Center shifts it by a quarter of the font
        ' size and Near by three quarters, so y acts roughly as the middle or the top. Far keeps
        ' the baseline on y.
        Select Case sf.LineAlignment
            Case StringAlignment.Center
                'vertical align: center
                s &= " style=""baseline-shift:-25%"""
            Case StringAlignment.Near
                'top
                s &= " style=""baseline-shift:-75%"""
            Case Else
                'bottom
        End Select

        ' The flags test is nonzero only when DirectionVertical is set.
        If sf.FormatFlags And StringFormatFlags.DirectionVertical Then
            s &= " glyph-orientation-vertical=""90"""
        End If

        ' Escape replaces XML-special characters, so text such as "a<b" cannot break the markup.
        s &= ">" & System.Security.SecurityElement.Escape(text) & "</text>"

        xml &= s
    End Sub

    'not native in SVG
    Sub DrawPath(ByVal path As GraphicsPath, ByVal pen As Pen, ByVal brush As Brush)
        ' Fills and strokes in one path element. Either the pen or the brush may be Nothing.
        mAddPath(path, pen, brush)
    End Sub

    ''Draw a rectangle-based text
    Sub DrawText(ByVal text As String, ByVal font As Font, ByVal c As Color, _
                 ByVal r As RectangleF, ByVal sf As StringFormat)
        ' Turns the rectangle into an anchor point and lets the point overload add the matching
        ' text-anchor and baseline-shift. x is inset 2 from the left, set 5 in from the right, or
        ' placed at the middle minus 1. For example, X = 10 and Width = 100 with Center gives x =
        ' 10 + 50 - 1 = 59.
        Dim x, y As Integer
        Select Case sf.Alignment
            Case StringAlignment.Far
                x = r.Right - 5
            Case StringAlignment.Center
                x = r.X + (r.Width / 2) - 1
            Case Else
                'left
                x = r.X + 2
        End Select

        Select Case sf.LineAlignment
            Case StringAlignment.Far
                y = r.Bottom
            Case StringAlignment.Center
                y = r.Y + (r.Height / 2)
            Case Else
                'top
                y = r.Top
        End Select

        DrawText(text, font, c, x, y, sf)
    End Sub

    ''Draw a rectangle-based text
    Sub DrawText(ByVal text As String, ByVal font As Font, ByVal c As Color, _
                 ByVal r As RectangleF, ByVal rotation As Integer)
        Dim s As String

        ' Only the top-left corner of the rectangle is used. The colour is written as stroke, not
        ' fill.
        s = "<text x=""" & r.Left & """ y=""" & r.Top & _
            """ font-family=""" & System.Security.SecurityElement.Escape(font.Name) & """ font-size=""" & font.SizeInPoints & "pt"""
        If font.Bold Then
            s &= " font-weight=""bold"""
        End If
        If font.Italic Then
            s &= " font-style=""italic"""
        End If

        ' On a text element, SVG's rotate attribute turns each glyph individually rather than the
        ' whole line.
        s &= " stroke=""rgb(" & c.R & "," & c.G & "," & c.B & ")"" rotate=""" & rotation & """"

        s &= ">" & System.Security.SecurityElement.Escape(text) & "</text>"

        xml &= s
    End Sub

    Sub DrawLine(ByVal p As Pen, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        xml &= "<line x1=""" & x1 & """ y1=""" & y1 & """ x2=""" & x2 & """ y2=""" & y2 & """"

        ' Solid and any other dash style fall through, and no dasharray is written. These patterns
        ' match the ones in mWritePenBrushStyle.
        Select Case p.DashStyle
            Case Drawing.Drawing2D.DashStyle.Dash
                xml &= " stroke-dasharray=""7,4"""
            Case Drawing.Drawing2D.DashStyle.Dot
                xml &= " stroke-dasharray=""2,2"""
            Case Drawing.Drawing2D.DashStyle.DashDot
                xml &= " stroke-dasharray=""7,4,2,4"""
            Case Drawing.Drawing2D.DashStyle.DashDotDot
                xml &= " stroke-dasharray=""7,4,2,4,2,4"""
        End Select

        xml &= " style=""stroke:rgb(" & p.Color.R & "," & _
        p.Color.G & "," & p.Color.B & ");stroke-width:" & p.Width & """ />"
    End Sub

    Sub DrawRectangleBlurred(ByVal brush As Brush, ByVal r As Rectangle)
        ' Every call defines its own filter. The _iter value read below is the id that iterFilter
        ' just issued here.
        xml &= "<defs><filter id=""b" & iterFilter() & """>"

        xml &= "<feGaussianBlur in=""SourceGraphic"" stdDeviation=""4"" />"

        xml &= "</filter></defs>"

        xml &= "<g filter=""url(#b" & _iter & ")"">"

        ' The Nothing pen keeps the blurred shape free of an outline.
        FillRectangle(Nothing, brush, r)

        xml &= "</g>"
    End Sub


    Sub DrawPath(ByVal pen As Pen, ByVal path As GraphicsPath)
        mAddPath(path, pen, Nothing)
    End Sub

    Sub DrawPolygon(ByVal pen As Pen, ByVal points() As PointF)
        ' The pen's colour and width become polygon attributes, with no dash pattern.
        xml &= "<polygon fill=""none"" stroke=""rgb(" & pen.Color.R & "," & _
        pen.Color.G & "," & pen.Color.B & _
        ")"" stroke-width=""" & pen.Width & """ points = """
        For i As Integer = 0 To points.Length - 1
            ' Coordinates are written as "x,y" pairs separated by spaces. Replacing commas turns a
            ' culture's decimal comma into a dot before the pair comma is added.
            xml &= CStr(points(i).X).Replace(",", ".") & "," & _
            CStr(points(i).Y).Replace(",", ".") & " "
        Next
        xml &= """ />"
    End Sub

    Sub FillPath(ByVal brush As Brush, ByVal path As GraphicsPath)
        ' The path is copied into a new GraphicsPath. The copy carries that object's default
        ' Alternate fill mode, so mAddPath writes fill-rule evenodd.
        Dim subst As GraphicsPath = New GraphicsPath()
        subst.AddPath(path, True)
        mAddPath(subst, Nothing, brush)
    End Sub

    Sub FillPolygon(ByVal c As Color, ByVal points() As PointF)
        ' Writes the colour's RGB only and ignores its alpha.
        xml &= "<polygon fill=""rgb(" & c.R & "," & c.G & "," & c.B & ")"" points = """
        For i As Integer = 0 To points.Length - 1
            xml &= CStr(points(i).X).Replace(",", ".") & "," & _
            CStr(points(i).Y).Replace(",", ".") & " "
        Next
        xml &= """ />"
    End Sub

    Sub FillPolygon(ByVal brush As Brush, ByVal points() As PointF)
        ' Routing through a path lets gradient brushes be used, which the Color overload cannot
        ' express.
        Dim p As New GraphicsPath
        p.AddPolygon(points)
        mAddPath(p, Nothing, brush)
    End Sub

    Sub DrawCurve(ByVal pen As Pen, ByVal points() As Point)
        Dim p As New GraphicsPath
        ' AddCurve stores the cardinal spline with tension 0.5 as Bezier segments, which mAddPath
        ' writes as C commands.
        p.AddCurve(points, 0.5F)
        mAddPath(p, pen, Nothing)
    End Sub

    Private Sub mAddPath(ByVal path As GraphicsPath, ByVal pen As Pen, ByVal brush As Brush)
        Dim str As String = ""
        Dim i As Integer
        ' Translates GDI+ point types into SVG path commands. For example, a rectangle path typed
        ' 0, 1, 1, &H81 becomes "M x y L x y L x y L x yZ".
        For i = 0 To path.PointCount - 1
            Select Case path.PathTypes(i)
                Case 0
                    'byte value of System.Drawing.Drawing2D.PathPointType.Start
                    str = str & "M " & path.PathPoints(i).X & " " & path.PathPoints(i).Y
                Case &H81
                    'byte value of PathPointType.Line with PathPointType.CloseSubpath
                    str = str & " L " & path.PathPoints(i).X & " " & path.PathPoints(i).Y & "Z"
                Case 1
                    'byte value of PathPointType.Line
                    str = str & " L " & path.PathPoints(i).X & " " & path.PathPoints(i).Y
                Case 3
                    'byte value of PathPointType.Bezier
                    str = str & " C"
                    ' A Bezier segment uses this point and the next two. The close flag is checked
                    ' on the third point, and i += 2 plus the loop step moves past all three.
                    For j As Integer = 0 To 2
                        str = str & " " & path.PathPoints(i + j).X & " " & _
                        path.PathPoints(i + j).Y
                    Next
                    If (path.PathTypes(i + 2) And &H80) = &H80 Then
                        str = str & "Z"
                    End If
                    i += 2
                Case &H80
                    'byte value of PathPointType.CloseSubpath
                    str = str & "Z"
            End Select

        Next

        ' The fill-rule is written only when there is a brush. It follows the path's FillMode:
        ' Alternate becomes evenodd and Winding becomes nonzero.
        xml &= "<path style=""" 'not ending with quote!
        If Not brush Is Nothing Then
            xml &= "fill-rule:"
            Select Case path.FillMode
                Case Drawing2D.FillMode.Alternate
                    xml &= "evenodd;"
                Case Drawing2D.FillMode.Winding
                    xml &= "nonzero;"
            End Select
        End If
        mWritePenBrushStyle(pen, brush)
        xml &= """ d=""" 'no quote

        ' Coordinates were concatenated with the current culture. Commas can appear here only as
        ' decimal separators, because spaces separate the numbers.
        xml &= str.Replace(",", ".")

        xml &= """ />"
    End Sub

    'pen may be nothing, in which case no stroke is draw
    Private Sub mWritePenBrushStyle(ByVal pen As Pen, ByVal brush As Brush)
        'write the svg brush style
        If brush Is Nothing Then
            ' Writes CSS declarations into a style attribute that the caller has already opened
            ' and will close. A Nothing brush gives no fill.
            xml &= "fill:none;"
        ElseIf TypeOf brush Is SolidBrush Then
            Dim sb As SolidBrush = CType(brush, SolidBrush)
            xml &= "fill:rgb(" & sb.Color.R & "," & _
            sb.Color.G & "," & sb.Color.B & _
            ");fill-opacity:" & FormatNumber(sb.Color.A / 255) & ";"
        ElseIf TypeOf brush Is System.Drawing.Drawing2D.LinearGradientBrush Then
            Dim gb As LinearGradientBrush = CType(brush, LinearGradientBrush)

            ' The id is written before Add, so gradientBlends.Count equals the index the new entry
            ' will take and the id GetXml will give it.
            xml &= "fill:url(#f" & gradientBlends.Count & ");"

            Try
                ' If reading InterpolationColors throws, the Catch builds the stops from
                ' LinearColors instead.
                Dim colorBlend As Drawing2D.ColorBlend = gb.InterpolationColors

                gradientBlends.Add(New Object() {colorBlend.Colors, _
                    colorBlend.Positions, gb.Transform.Elements()})
            Catch ex As Exception
                ' When Blend has more than one position, three stops are used: first colour,
                ' second colour, first colour at 0, 0.5 and 1. Otherwise the two linear colours
                ' are placed at 0 and 1.
                If gb.Blend.Positions.Length > 1 Then
                    gradientBlends.Add(New Object() {New Color() {gb.LinearColors(0), gb.LinearColors(1), gb.LinearColors(0)}, _
                        New Single() {0, 0.5, 1}, gb.Transform.Elements()})
                Else
                    gradientBlends.Add(New Object() {gb.LinearColors, _
                    New Single() {0, 1}, gb.Transform.Elements()})
                End If
            End Try

        ElseIf TypeOf brush Is PathGradientBrush Then
            Dim gb As PathGradientBrush = CType(brush, PathGradientBrush)
            Try
                Dim colorBlend As Drawing2D.ColorBlend = gb.InterpolationColors
                ' The id is written only after the colours have been read, so a failure leaves
                ' fill:none and registers no entry. The entry is later emitted as a
                ' linearGradient.
                xml &= "fill:url(#f" & gradientBlends.Count & ");"
                gradientBlends.Add(New Object() {colorBlend.Colors, _
                    colorBlend.Positions, gb.Transform.Elements()})
            Catch ex As Exception
                xml &= "fill:none;"
            End Try

        End If

        If pen Is Nothing Then
            xml &= "stroke:none;"
        Else
            ' The pen's alpha is not written. The dash pattern is appended last, without a
            ' trailing semicolon.
            xml &= "stroke:rgb(" & pen.Color.R & "," & pen.Color.G & "," & _
            pen.Color.B & ");stroke-width:" & pen.Width & ";"
            Select Case pen.DashStyle
                Case Drawing.Drawing2D.DashStyle.Dash
                    xml &= "stroke-dasharray:7,4"
                Case Drawing.Drawing2D.DashStyle.Dot
                    xml &= "stroke-dasharray:2,2"
                Case Drawing.Drawing2D.DashStyle.DashDot
                    xml &= "stroke-dasharray:7,4,2,4"
                Case Drawing.Drawing2D.DashStyle.DashDotDot
                    xml &= "stroke-dasharray:7,4,2,4,2,4"
            End Select
        End If
    End Sub

    'draws a bubble
    Sub FillBubble(ByVal bs As PathGradientBrush, ByVal r As Rectangle)
        ' Builds a radial gradient centred in the rectangle, with its focal point shifted 40% of
        ' each radius toward the top-left. For a 0,0,100,60 rectangle, rx = 50 and ry = 30, the
        ' centre is (50,30) and the focus is (30,18). The gradient radius uses rx only, and only
        ' the first surround colour is used.
        Dim rx As Integer = r.Width \ 2
        Dim ry As Integer = r.Height \ 2
        Dim x As Integer = r.Left + rx
        Dim y As Integer = r.Top + ry
        Dim fx As Integer = x - (rx * 0.4)
        Dim fy As Integer = y - (ry * 0.4)
        Dim c As Color = bs.CenterColor
        Dim surr As Color = bs.SurroundColors(0)

        xml &= "<defs><radialGradient id=""r" & iterFilter() & """ gradientUnits=""userSpaceOnUse"" " & _
        "cx=""" & x & """ cy=""" & y & """ r=""" & rx & """ fx=""" & fx & _
        """ fy=""" & fy & """><stop offset=""0%"" stop-color=""rgb(" & _
        c.R & "," & c.G & "," & c.B & ")"" /><stop offset=""100%"" stop-color=""rgb(" & _
        surr.R & "," & surr.G & "," & surr.B & _
        ")"" /></radialGradient></defs>"

        ' This reads the same _iter value that iterFilter returned when the gradient above was
        ' defined.
        xml &= "<ellipse fill=""url(#r" & _iter & ")"" cx=""" & x & _
        """ cy=""" & y & """ rx=""" & rx & """ ry=""" & ry & """ />"
    End Sub

    ''Draw a filled ellipse.
    Sub FillEllipse(ByVal c As Color, ByVal r As Rectangle)
        ' Integer halving means an odd width of 7 gives rx = 3 and a centre at Left + 3.
        Dim rx As Integer = r.Width \ 2
        Dim ry As Integer = r.Height \ 2
        Dim x As Integer = r.Left + rx
        Dim y As Integer = r.Top + ry
        xml &= "<ellipse fill=""rgb(" & c.R & "," & c.G & "," & _
        c.B & ")"" cx=""" & x & """ cy=""" & y & _
        """ rx=""" & rx & """ ry=""" & ry & """ />"
    End Sub

    Sub DrawEllipse(ByVal pen As Pen, ByVal r As Rectangle)
        Dim rx As Integer = r.Width \ 2
        Dim ry As Integer = r.Height \ 2
        Dim x As Integer = r.Left + rx
        Dim y As Integer = r.Top + ry
        xml &= "<ellipse fill=""none"" stroke-width=""" & pen.Width & _
        """ stroke=""rgb(" & pen.Color.R & "," & pen.Color.G & "," & _
        pen.Color.B & _
        ")"" cx=""" & x & """ cy=""" & y & _
        """ rx=""" & rx & """ ry=""" & ry & """ />"
    End Sub

    ''<g transform="translate(-10,-20) scale(2) rotate(45) translate(5,10)">
    ''...graphics elements...
    ''</g>
    Sub TransformApply(ByVal angle As Single, ByVal dx As Single, ByVal dy As Single)
        ' SVG applies the listed transforms right to left: the content is rotated about the origin
        ' in degrees and then moved by dx, dy. This amounts to rotating around the point (dx, dy).
        ' With both values zero the transform attribute is empty.
        xml &= "<g transform="""
        If dx <> 0 Or dy <> 0 Then
            xml &= "translate(" & FormatNumber(dx) & "," & FormatNumber(dy) & ")"
        End If
        If angle <> 0 Then
            xml &= " rotate(" & FormatNumber(angle) & ")"
        End If
        xml &= """>"
    End Sub

    Sub TransformReset()
        ' Closes the innermost group opened by TransformApply. Calls must match one to one, or the
        ' markup is left unbalanced.
        xml &= "</g>"
    End Sub

    ''Fills a pie of a specified Rectangle and start and sweep angles
    Sub FillPie(ByVal brush As Brush, ByVal rect As System.Drawing.Rectangle, _
        ByVal startAngle As Single, ByVal sweepAngle As Single)
        Dim p As New GraphicsPath
        ' AddPie measures angles in degrees clockwise from the x-axis and adds the two radii. The
        ' resulting path therefore ends in a line type with the close flag.
        p.AddPie(rect, startAngle, sweepAngle)
        ' A LinearGradientBrush gives only its first color, as a solid fill.
        If TypeOf brush Is LinearGradientBrush Then brush = New SolidBrush(CType(brush, LinearGradientBrush).LinearColors(0))
        mAddPath(p, Nothing, brush)

    End Sub

    ''Draws a pie of a specified Rectangle and start and sweep angles
    Sub DrawPie(ByVal pen As Pen, ByVal rect As System.Drawing.Rectangle, _
        ByVal startAngle As Single, ByVal sweepAngle As Single)
        ' Same pie path as FillPie, stroked with the pen and left unfilled.
        Dim p As New GraphicsPath
        p.AddPie(rect, startAngle, sweepAngle)
        mAddPath(p, pen, Nothing)
    End Sub

End Class
