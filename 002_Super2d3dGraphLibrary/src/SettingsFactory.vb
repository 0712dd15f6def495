' Saves a chart's non-default settings as compact text, restores them, and emits VB.NET or C#
' source that rebuilds the same chart. GetSettings runs m_Collect, which compares eligible
' properties against a newly built chart. It passes each differing value to m_SaveSetting, which
' appends an XML fragment to the shared field s and a matching source fragment to the field code.
' GetSettings then gzips and Base64-encodes s. Apply reverses those steps, resets the chart and
' hands the XML to m_Apply, which rebuilds each value with m_ReadObject and m_ReadArray and sets
' it by property name. GetCode sets lang, term and newKW before m_Collect runs, because
' m_SaveSetting reads them while writing code.
Imports System.Drawing
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml


Public Class SettingsFactory

  Dim _chart As Super2d3dGraph        ' chart to be serialized/deserialized
  Dim code As String                  ' generated code
  Dim lang As CODE_LANGUAGE           ' code language: cSharp or vb.net
  Dim term As String                  ' terminal char for statements: ; (c#) or null (vbnet)
  Dim newKW As String                 ' new keyword
  ''' <summary>
  ''' XML text being built: m_Collect starts it over, m_SaveSetting appends to it, and GetSettings
  ''' encodes it afterwards.
  ''' </summary>
  Dim s As String


  Sub New(ByVal chart As Super2d3dGraph)
    _chart = chart
  End Sub


  ''' <summary>
  ''' This emits a VB date literal #M/d/yyyy H:mm:ss# (a new DateTime in C#), to the second.
  ''' </summary>
  Private Function m_WriteDateTime(ByVal d As DateTime) As String
    If lang = CODE_LANGUAGE.CSHARP Then Return "new DateTime(" & d.Year & ", " & d.Month & ", " & d.Day & ", " & d.Hour & ", " & d.Minute & ", " & d.Second & ")"
    ' Invariant culture keeps the slashes and colons fixed, because a VB date literal needs that
    ' form whatever the current culture is.
    Return "#" & d.ToString("M/d/yyyy H:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"
  End Function

  ''' <summary>
  ''' The Object and Double overloads only turn the value into text with the current culture, then
  ''' share the String overload's rule.
  ''' </summary>
  Private Function m_WriteNumber(ByVal s As Object) As String
    Return m_WriteNumber(s.ToString)
  End Function

  Private Function m_WriteNumber(ByVal s As Double) As String
    Return m_WriteNumber(s.ToString)
  End Function

  ''' <summary>
  ''' Rewrites a decimal comma as a period so numbers formatted under a comma-decimal culture become
  ''' valid source literals; for example a Double shown as 2,5 comes out as 2.5.
  ''' </summary>
  Private Function m_WriteNumber(ByVal s As String) As String
    m_WriteNumber = s.Replace(",", ".")
  End Function

  ''' <summary>
  ''' Appends one value to both s and code, recursing into arrays and ArrayLists. name is the
  ''' property name for a top-level value and empty for an element. arrayPropName is the expression
  ''' that .Add calls target when obj is an ArrayList, such as a property name or name(0). A named
  ''' value opens its own XML element and ends its statement; an unnamed one leaves its code as an
  ''' expression inside the caller's initializer or Add call.
  ''' </summary>
  Private Sub m_SaveSetting(ByVal name As String, ByVal type As Type, ByVal obj As Object, ByVal arrayPropName As String)
    Dim item As Object
    Dim count As Integer
    Dim pen As Pen
    Dim length As Integer, i As Integer
    Dim idx As Integer
    Dim f As Font, size As Size, rect As Rectangle
    Dim ms As MemoryStream
    Dim d As DateTime
    Dim b As Boolean

    ' Null is handled before type is touched, since callers pass Nothing for type here; the
    ' element has no value attribute, so m_ReadObject's Else branch reads it back as Nothing.
    If obj Is Nothing Then
      s = s & "  <item type=""Nothing"" />"
      code = code & IIf(lang = CODE_LANGUAGE.VBNET, "Nothing", "null")
      Exit Sub
    End If

    ' Nested arrays have no property name; calling them array lets m_ReadArray and the ArrayList
    ' reader find the matching closing tag.
    If name = "" And IsArray(obj) Then
      name = "array"
    End If

    If name <> "" Then
      s = s & "<" & name
      ' The VB statement starts with a dot because GetCode wraps all of code in a With block; C#
      ' names the chart explicitly.
      code = code & IIf(lang = CODE_LANGUAGE.VBNET, "  ." & name & " =", "chart." & name & " =")
    End If

    If IsArray(obj) Then
      length = CType(obj, Array).Length
      ' type.Name keeps the [] suffix, as in Pen[], which m_Apply uses to pick the typed array to
      ' fill; count sizes that array when reading.
      s = s & " type=""" & type.Name & """ count=""" & length & """>" & vbCrLf
      If (lang = CODE_LANGUAGE.VBNET) Then
        ' VB array types use parentheses, so Pen[] becomes New Pen() { ... }.
        code = code & " " & newKW & " " & type.Name.Replace("[]", "()")
      Else
        code = code & " " & newKW & " " & type.Name
      End If
      code = code & " {"

      ' An ArrayList[] initializer holds only empty lists; their contents are written by separate
      ' statements after the closing brace, because Add calls can't sit inside an initializer.
      ' This first loop writes no XML.
      If type.Name = "ArrayList[]" Then
        For idx = 1 To length
          If idx > 1 Then
            code = code & ", "
          End If
          If (lang = CODE_LANGUAGE.VBNET) Then
            code = code & "" & newKW & " ArrayList()"
          Else
            code = code & "" & newKW & " ArrayList()"
          End If
        Next
      Else
        For idx = 1 To length
          ' Save an element
          item = obj(idx - 1)
          If idx > 1 Then
            code = code & ", "
          End If
          If item Is Nothing Then
            m_SaveSetting("", Nothing, Nothing, name)
          Else
            m_SaveSetting("", item.GetType, obj(idx - 1), name)
          End If
        Next
      End If
      code = code & "}" & term & vbCrLf

      If type.Name = "ArrayList[]" Then
        For idx = 1 To length
          ' Save an element
          item = obj(idx - 1)
          If (lang = CODE_LANGUAGE.VBNET) Then
            ' Each list is replaced by a fresh one in the generated code, then filled by the
            ' ArrayList branch through Add calls on name(idx) in VB or name[idx] in C#.
            code = code & "  ." & name & "(" & idx - 1 & ") = " & newKW & " ArrayList()" & term & vbCrLf
          Else
            code = code & "chart." & name & "[" & idx - 1 & "] = " & newKW & " ArrayList()" & term & vbCrLf
          End If
          If item Is Nothing Then
            m_SaveSetting("", Nothing, Nothing, name)
          Else
            m_SaveSetting("", item.GetType, obj(idx - 1), name & IIf(lang = CODE_LANGUAGE.VBNET, "(" & (idx - 1) & ")", "[" & (idx - 1) & "]"))
          End If
        Next
      End If

      If name <> "" Then
        s = s & "</" & name & ">" & vbCrLf
      End If

    ElseIf type.Name = "ArrayList" Then
      ' The list's elements go inside an array element whose count m_ReadObject uses to size its
      ' buffer; each element becomes one Add statement aimed at arrayPropName.
      count = CType(obj, ArrayList).Count
      s = s & "<array type=""ArrayList"" count=""" & count & """>" & vbCrLf
      For i = 1 To count
        code = code & IIf(lang = CODE_LANGUAGE.VBNET, "  ." & arrayPropName & ".Add(", "chart." & arrayPropName & ".Add(")
        item = obj(i - 1)
        If item Is Nothing Then
          m_SaveSetting("", Nothing, Nothing, arrayPropName)
        Else
          m_SaveSetting("", item.GetType, obj(i - 1), arrayPropName)
        End If
        code = code & ")" & term & vbCrLf
      Next

      s = s & "</array>" & vbCrLf

    Else
      ' Unnamed scalars become item elements inside the enclosing array element; named ones add
      ' attributes to the element opened above.
      If name = "" Then s = s & "  <item"

      Select Case type.Name
        Case "Pen"
          pen = CType(obj, Pen)
          ' Color is stored as its ARGB integer, which the reader passes straight to
          ' Color.FromArgb; the width goes through m_WriteNumber, so 1,5 becomes 1.5.
          s = s & " type=""" & type.Name & """ color=""" & pen.Color.ToArgb & """ width=""" & m_WriteNumber(pen.Width) & """"
          code = code & "" & newKW & " Pen(Color.FromArgb(" & pen.Color.ToArgb & "), " & m_WriteNumber(pen.Width) & "F)"

        Case "Font"
          f = CType(obj, Font)
          s = s & " type=""" & type.Name & """ family=""" & f.FontFamily.Name & """ size=""" & m_WriteNumber(f.Size) & """"
          code = code & "" & newKW & " Font(""" & f.FontFamily.Name & """, " & m_WriteNumber(f.Size) & "F)"

        Case "String"
          ' SecurityElement.Escape turns <, >, &, quotes and apostrophes into entities so the text
          ' stays a valid attribute value; the XML reader turns them back.
          s = s & " type=""" & type.Name & """ value=""" & System.Security.SecurityElement.Escape(obj.ToString) & """"
          code = code & """" & obj.ToString & """"

        Case "Integer", "Long", "Int32", "Int64"
          s = s & " type=""" & type.Name & """ value=""" & obj.ToString & """"
          code = code & obj.ToString

        Case "Single", "Double"
          ' Same comma-to-period rule. Val in m_ReadObject always reads the period as the decimal
          ' separator, so the value round-trips under any culture; "R" keeps every digit.
          s = s & " type=""" & type.Name & """ value=""" & CType(obj, IFormattable).ToString("R", Nothing).Replace(",", ".") & """"
          ' Singles get the F suffix so C# accepts them as float literals; Doubles need none.
          code = code & m_WriteNumber(CType(obj, IFormattable).ToString("R", Nothing)) & IIf(type.Name = "Single", "F", "")

        Case "Boolean"
          s = s & " type=""" & type.Name & """"
          If CType(obj, Boolean) Then
            ' True is saved as -1, VB's integer value for True; m_ReadObject treats only -1 as
            ' True.
            s = s & " value=""-1"""
            code = code & IIf(lang = CODE_LANGUAGE.VBNET, "True", "true")
          Else
            s = s & " value=""0"""
            code = code & IIf(lang = CODE_LANGUAGE.VBNET, "False", "false")
          End If

        Case "Size"
          size = CType(obj, Size)
          s = s & " type=""" & type.Name & """ width=""" & size.Width & """ height=""" & size.Height & """"
          code = code & "" & newKW & " Size(" & m_WriteNumber(size.Width) & "," & m_WriteNumber(size.Height) & ")"

        Case "Rectangle"
          rect = CType(obj, Rectangle)
          s = s & " type=""" & type.Name & """ left=""" & rect.Left & """ top=""" & rect.Top & """ width=""" & rect.Width & """ height=""" & rect.Height & """"
          code = code & "" & newKW & " Rectangle(" & m_WriteNumber(rect.Left) & "," & m_WriteNumber(rect.Top) & "," & m_WriteNumber(rect.Width) & "," & m_WriteNumber(rect.Height) & ")"

        Case "Bitmap"
          ms = New MemoryStream
          CType(obj, System.Drawing.Bitmap).Save(ms, Imaging.ImageFormat.Png)
          ' The PNG bytes are kept as Base64 in src; m_ReadObject decodes them and builds a Bitmap
          ' from the stream.
          s = s & " type=""" & type.Name & """ src=""" & Convert.ToBase64String(ms.GetBuffer, Base64FormattingOptions.None) & """"
          code = code & "" & newKW & " Bitmap() ' TODO: add code to load bitmap content"

        Case "DateTime"
          d = CType(obj, DateTime)
          ' Twelve digits with a two-digit year and no separators, which m_ReadObject slices in
          ' pairs; milliseconds are not kept.
          s = s & " type=""" & type.Name & """ value=""" & d.ToString("yyMMddHHmmss") & """"
          code = code & m_WriteDateTime(d)

        Case "SolidBrush"
          s = s & " type=""" & type.Name & """ color=""" & CType(obj, SolidBrush).Color.ToArgb & """"
          code = code & "" & newKW & " SolidBrush(Color.FromArgb(" & CType(obj, SolidBrush).Color.ToArgb & "))"

        Case "Color"
          s = s & " type=""" & type.Name & """ color=""" & (CType(obj, Color)).ToArgb & """"
          code = code & "Color.FromArgb(" & (CType(obj, Color)).ToArgb & ")"

        Case Else
          If Not obj Is Nothing Then
            ' A value whose full type name starts with Super2d3dGraph or System is written under
            ' type Integer, read back through the Integer case, and emitted in code as
            ' TypeName.Member. Other types get only a type attribute and no code.
            b = Strings.Left(obj.GetType.ToString, 14) = "Super2d3dGraph" Or Strings.Left(obj.GetType.ToString, 6) = "System"
            If b Then
              s = s & " type=""Integer"" value=""" & Integer.Parse(obj) & """"
              code = code & obj.GetType.Name & "." & obj.ToString
            End If
          End If
      End Select

      ' Only named values end a statement, because unnamed ones sit inside an initializer or Add
      ' call that the caller closes.
      s = s & " />" & vbCrLf
      If name <> "" Then
        code = code & term & vbCrLf
      End If

    End If


  End Sub


  ''' <summary>
  ''' Rebuilds s and code from the chart's current properties. A freshly constructed Super2d3dGraph
  ''' supplies the defaults, and only values that differ from it reach m_SaveSetting; Apply relies
  ''' on Reset for everything not written. Properties are sorted by name, so the output order is
  ''' stable.
  ''' </summary>
  Private Sub m_Collect(ByVal discardData As Boolean)
    Dim props, dprops As PropertyDescriptorCollection
    Dim exc As ArrayList
    Dim p2, p As PropertyDescriptor
    Dim o0 As Object
    Dim value As Object
    Dim theChart As Super2d3dGraph
    Dim foundDiff As Boolean
    Dim series() As ArrayList
    Dim i, j As Integer

    theChart = New Super2d3dGraph

    props = TypeDescriptor.GetProperties(_chart)
    dprops = TypeDescriptor.GetProperties(theChart)
    props = props.Sort

    ' The declared encoding must match the ISO-8859-1 bytes GetSettings produces from this text.
    s = "<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & vbCrLf
    s = s & "<settings>" & vbCrLf
    code = ""

    ' Properties listed here are never saved. Series joins them when discardData is True, which is
    ' how GetCode keeps data out of code and emits it through SeriesFactory instead.
    exc = New ArrayList
    exc.Add("Settings")
    exc.Add("Image")
    If discardData Then
      exc.Add("Series")
    End If
    exc.Add("Width")
    exc.Add("Height")
    exc.Add("Top")
    exc.Add("Left")
    exc.Add("AutoRefresh")
    exc.Add("ChartInnerRectangle")
    For Each o0 In props
      p = CType(o0, System.ComponentModel.PropertyDescriptor)
      ' Only writable properties of serializable types declared by Super2d3dGraph itself pass;
      ' inherited properties report a different ComponentType.
      If Not p.IsReadOnly And p.PropertyType.IsSerializable And p.ComponentType.Name = "Super2d3dGraph" And Not exc.Contains(p.Name) Then
        value = p.GetValue(_chart)
        foundDiff = Not value Is Nothing
        If foundDiff Then
          foundDiff = p.Name <> "SeriesBorderStyle"
        End If

        ' Style-specific properties are kept only for their style: SeriesPictures for the picture
        ' style, names starting with Gantt or Gauge for those styles, and ItemsHighlight for pies.
        ' SeriesBorderStyle is never saved.
        If foundDiff AndAlso _chart.Style <> STYLE2D3D.STYLE2D_PICTURES Then
          foundDiff = p.Name <> "SeriesPictures"
        End If
        If foundDiff AndAlso _chart.Style <> STYLE2D3D.STYLE2D_GANTT Then
          foundDiff = p.Name.Substring(0, 5) <> "Gantt"
        End If
        If foundDiff AndAlso _chart.Style <> STYLE2D3D.STYLE2D_GAUGE Then
          foundDiff = p.Name.Substring(0, 5) <> "Gauge"
        End If
        If foundDiff AndAlso Not _chart.IsPie Then
          foundDiff = p.Name <> "ItemsHighlight"
        End If

        If foundDiff Then
          ' HotSpotTooltips is written only if some entry differs from $$, so tooltips made
          ' entirely of $$ entries count as unchanged. Leaving only the inner loop is enough,
          ' since foundDiff stays True.
          If p.Name = "HotSpotTooltips" Then
            foundDiff = False
            series = CType(p.GetValue(_chart), ArrayList())
            For i = 1 To series.Length
              For j = 1 To series(i - 1).Count
                If series(i - 1)(j - 1) <> "$$" Then
                  foundDiff = True
                  Exit For
                End If
              Next
            Next
          End If
        End If

        If foundDiff Then
          ' A default of Nothing counts as a difference. Equals on arrays and ArrayLists compares
          ' references, so such properties are saved whenever they are non-null and pass the
          ' filters above, unless both charts hold the same instance.
          For Each p2 In dprops
            If p2.Name = p.Name Then
              o0 = p2.GetValue(theChart)
              If o0 Is Nothing Then
                Exit For
              ElseIf o0.Equals(value) Then
                foundDiff = False
                Exit For
              End If
            End If
          Next
          If foundDiff Then
            ' The runtime type is passed, so the XML records the type actually held rather than
            ' the declared property type.
            m_SaveSetting(p.Name, p.GetValue(_chart).GetType, value, "")
          End If
        End If

      End If
    Next

    s = s & "</settings>"
  End Sub


  ''' <summary>
  ''' Rebuilds one value from the element the reader is on, chosen by its type attribute. Every
  ''' known attribute is read first, so each case only combines the ones it needs; missing ones
  ''' leave defaults such as Arial for the family and zero for numbers. For ArrayList and arrays the
  ''' reader is advanced through the children to the closing tag. An element with no type attribute
  ''' gives Nothing.
  ''' </summary>
  Private Function m_ReadObject(ByVal xr As XmlTextReader) As Object
    Dim type As String
    Dim family As String, color As System.Drawing.Color, size, top, left, height, width As Single
    Dim value, attr As Object
    Dim b As Byte()
    Dim b1, b2, b3, b4, b5, b6 As Integer
    Dim st As String
    Dim d As DateTime
    Dim i As Integer
    Dim array() As Object

    type = xr.GetAttribute("type")

    If Not type Is Nothing Then
      attr = Nothing
      family = "Arial"
      value = Nothing
      b = Nothing
      attr = xr.GetAttribute("family")
      If Not attr Is Nothing Then family = CType(attr, String)
      attr = xr.GetAttribute("size")
      If Not attr Is Nothing Then size = Val(attr)
      attr = xr.GetAttribute("color")
      ' The cast accepts negative integers, which every opaque color has; opaque black, for
      ' example, is -16777216.
      If Not attr Is Nothing Then color = System.Drawing.Color.FromArgb(CType(attr, Integer))
      attr = xr.GetAttribute("width")
      ' Val reads a period as the decimal mark under any culture. Pen widths in older settings
      ' saved under a decimal-comma culture hold a comma, which is read as a period.
      If Not attr Is Nothing Then width = Val(CStr(attr).Replace(",", "."))
      attr = xr.GetAttribute("height")
      ' Height, top and left come from Size and Rectangle integers, so a direct conversion
      ' suffices.
      If Not attr Is Nothing Then height = CType(attr, Single)
      attr = xr.GetAttribute("top")
      If Not attr Is Nothing Then top = CType(attr, Single)
      attr = xr.GetAttribute("left")
      If Not attr Is Nothing Then left = CType(attr, Single)
      attr = xr.GetAttribute("value")
      If Not attr Is Nothing Then value = attr
      attr = xr.GetAttribute("src")
      If Not attr Is Nothing Then b = Convert.FromBase64String(CType(attr, String))

      Select Case type
        Case "Pen"
          Dim p As New Pen(color)
          p.Width = width
          Return p

        Case "Double"
          ' Val reads up to the first character it can't parse and always takes the period as
          ' decimal mark, so 1.5 returns 1.5 in any culture.
          Return Val(value)

        Case "Single"
          Return CType(Val(value), Single)

        Case "Int32", "Integer"
          Return CType(Val(value), Integer)

        Case "Int64", "Long"
          Return CType(Val(value), Long)

        Case "Bitmap"
          Dim ms As New MemoryStream(b)
          Return New Bitmap(ms)

        ' Children are read into an Object buffer sized by count, then copied into the list in
        ' order.
        Case "ArrayList"
          Dim al As ArrayList
          al = New ArrayList
          Dim count As Integer
          count = Integer.Parse(xr.GetAttribute("count"))
          ReDim array(count - 1)
          Call m_ReadArray("array", xr, array)
          For i = 1 To count
            al.Add(array(i - 1))
          Next
          Return al

        Case "Object[]", "Double[]"
          Dim count As Integer

          count = Integer.Parse(xr.GetAttribute("count"))
          ReDim array(count - 1)
          Call m_ReadArray("array", xr, array)
          ' Object[] comes back as read, its elements keeping the types their own item elements
          ' gave them.
          If type = "Object[]" Then Return array
          ' Points of X/Y, bubble and other multi-value series are Double arrays.
          Dim numbers(count - 1) As Double
          For i = 1 To count
            numbers(i - 1) = CDbl(array(i - 1))
          Next
          Return numbers

        Case "SolidBrush"
          Dim brush As System.Drawing.SolidBrush
          brush = New System.Drawing.SolidBrush(color)
          Return brush

        Case "Color"
          Return color

        Case "Boolean"
          Return value = "-1"

        Case "DateTime"
          st = value.ToString
          ' ToFourDigitYear places the two saved digits in a century using the invariant
          ' calendar's two-digit-year window.
          b1 = System.Globalization.CultureInfo.InvariantCulture.Calendar.ToFourDigitYear(Convert.ToInt32(st.Substring(0, 2)))
          b2 = Convert.ToInt32(st.Substring(2, 2))
          b3 = Convert.ToInt32(st.Substring(4, 2))
          b4 = Convert.ToInt32(st.Substring(6, 2))
          b5 = Convert.ToInt32(st.Substring(8, 2))
          b6 = Convert.ToInt32(st.Substring(10, 2))
          d = New DateTime(b1, b2, b3, b4, b5, b6)
          Return d

        Case "Rectangle"
          ' CInt turns the Single fields back into the integers they were written from.
          Return New System.Drawing.Rectangle(CInt(left), CInt(top), CInt(width), CInt(height))

        Case "Size"
          Return New System.Drawing.Size(CInt(width), CInt(height))

        Case "Font"
          ' Only family and size in points are stored, so the font comes back in regular style.
          Return New System.Drawing.Font(family, size)

        Case Else
          Return value

      End Select
    End If

    Return Nothing

  End Function


  ''' <summary>
  ''' Fills array with one value per child element, advancing the shared reader until the end tag
  ''' named propName. The index is not checked, so the count used to size array must cover every
  ''' child. array is late-bound, so typed arrays such as Pen() take each value through a
  ''' conversion.
  ''' </summary>
  Private Sub m_ReadArray(ByVal propName As String, ByVal xr As XmlTextReader, ByRef array As Object)
    Dim idx As Integer
    Dim node As XmlNodeType
    Dim item As Object

    idx = 0
    While xr.Read
      node = xr.NodeType
      ' Only direct children reach this loop, because m_ReadObject consumes the children of nested
      ' arrays itself; text, whitespace and other node types are passed over.
      If (node = XmlNodeType.EndElement) And xr.Name = propName Then
        Exit While
      ElseIf node = XmlNodeType.Element Then
        item = m_ReadObject(xr)
        array(idx) = item
        idx = idx + 1
      End If
    End While

  End Sub

  Private Function CompressByte(ByVal byteSource() As Byte) As Byte()
    Dim msOriginal As New MemoryStream
    ' leaveOpen True lets Dispose flush the gzip footer while the memory stream stays readable.
    Dim gzOutput As New System.IO.Compression.GZipStream(msOriginal, IO.Compression.CompressionMode.Compress, True)
    gzOutput.Write(byteSource, 0, byteSource.Length)
    gzOutput.Dispose()
    msOriginal.Position = 0
    ' VB sizes arrays by upper bound, so byteOutput is one byte longer than the stream and ends in
    ' a zero byte. DecompressByte relies on it: a 100-byte gzip stream gives 101 bytes, and the
    ' size footer sits at offsets 96 to 99, which is Length - 5.
    Dim byteOutput(msOriginal.Length) As Byte
    'read the entire memory stream into the byteOutput array
    msOriginal.Read(byteOutput, 0, byteOutput.Length)
    'dispose the memory stream object
    msOriginal.Dispose()
    'return the compressed byte array to the caller.
    Return byteOutput
  End Function

  ''' <summary>
  ''' Reads the uncompressed size from the gzip footer to size the output, then decompresses into
  ''' it. Any exception, for example from malformed input, returns Nothing.
  ''' </summary>
  Private Function DecompressByte(ByVal byteCompressed() As Byte) As Byte()
    Try
      Dim msCompressed As New IO.MemoryStream(byteCompressed)
      Dim gzInput As New System.IO.Compression.GZipStream(msCompressed, IO.Compression.CompressionMode.Decompress)
      Dim DataLengthBytes(3) As Byte
      'move to the gzip footer and read the length of the original data.
      msCompressed.Position = msCompressed.Length - 5
      msCompressed.Read(DataLengthBytes, 0, 4)
      'convert the array of four bytes back to an integer
      Dim DataLength As Int32 = BitConverter.ToInt32(DataLengthBytes, 0)
      'set the memory stream pointer to the start of the data.
      msCompressed.Position = 0
      'Create an array of sufficient size to hold the decompressed data.
      Dim byteDecompressed(DataLength - 1) As Byte
      'decompress the data directly into this byte array.
      Dim readTotal As Integer = 0
      Dim readNow As Integer
      Do
        ' A single Read may return fewer bytes than asked, so the loop goes on until the expected
        ' length is filled or a read returns zero.
        readNow = gzInput.Read(byteDecompressed, readTotal, DataLength - readTotal)
        readTotal = readTotal + readNow
      Loop While readNow > 0 And readTotal < DataLength
      'dispose the stream objects
      gzInput.Dispose()
      msCompressed.Dispose()
      'return the uncompressed array to the caller
      Return byteDecompressed
    Catch ex As Exception
      'an error was thrown and we will return a null value.
      Return Nothing
    End Try
  End Function


  ''' <summary>
  ''' Walks every element, using its name as the property name and its type attribute as the kind of
  ''' value; elements without type, such as the settings root, are passed over. Array and ArrayList
  ''' elements consume their own children, so the loop resumes after their closing tag.
  ''' </summary>
  Private Sub m_Apply(ByVal s As String, ByVal discardData As Boolean)
    Dim sr As IO.StringReader
    Dim xr As XmlTextReader
    Dim type, name As String
    Dim value As Object
    Dim length As Integer
    Dim pens() As Pen
    Dim singles() As Single
    Dim images() As Bitmap
    Dim strings() As String
    Dim arrays() As ArrayList
    Dim brushes() As Brush
    Dim sbrushes() As SolidBrush
    Dim colors() As Color
    Dim props As PropertyDescriptorCollection
    Dim p As PropertyDescriptor
    Dim oldAutoRefresh As Boolean

    ' AutoRefresh is off while properties are set one by one and restored at the end; if it was
    ' already off, RefreshChart redraws once so the new settings show.
    oldAutoRefresh = _chart.AutoRefresh
    _chart.AutoRefresh = False

    sr = New IO.StringReader(s)
    xr = New XmlTextReader(sr)
    ' With no resolver the reader does not load external entities or documents named in the text.
    xr.XmlResolver = Nothing

    While xr.Read()
      If xr.NodeType = XmlNodeType.Element Then
        type = xr.GetAttribute("type")
        If Not type Is Nothing Then
          name = xr.Name
          ' Saved Series data is skipped when discardData is True, so the data Reset kept stays in
          ' place.
          If name <> "Series" Or (name = "Series" And Not discardData) Then

            value = Nothing
            If type.EndsWith("[]") Then
              ' The count attribute minus one is the upper bound ReDim needs. The [] suffix is
              ' stripped to pick the element type; any other element type leaves value as Nothing.
              length = CType(xr.GetAttribute("count"), Integer) - 1
              type = type.Substring(0, type.Length - 2)
              Select Case type
                Case "Pen" : ReDim pens(length) : m_ReadArray(name, xr, pens) : value = pens
                Case "Single" : ReDim singles(length) : m_ReadArray(name, xr, singles) : value = singles
                Case "Image" : ReDim images(length) : m_ReadArray(name, xr, images) : value = images
                Case "String" : ReDim strings(length) : m_ReadArray(name, xr, strings) : value = strings
                Case "ArrayList" : ReDim arrays(length) : m_ReadArray(name, xr, arrays) : value = arrays
                Case "Brush" : ReDim brushes(length) : m_ReadArray(name, xr, brushes) : value = brushes
                Case "SolidBrush" : ReDim sbrushes(length) : m_ReadArray(name, xr, sbrushes) : value = sbrushes
                Case "Color" : ReDim colors(length) : m_ReadArray(name, xr, colors) : value = colors
              End Select
            Else
              value = m_ReadObject(xr)
            End If
            ' Properties are matched by exact name; an element whose name matches no property is
            ' read but not applied.
            props = TypeDescriptor.GetProperties(_chart)
            For Each p In props
              If p.Name = name Then
                p.SetValue(_chart, value)
                Exit For
              End If
            Next

          End If
        End If
      End If
    End While

    xr.Close()
    sr.Close()
    _chart.AutoRefresh = oldAutoRefresh
    If Not oldAutoRefresh Then _chart.RefreshChart()

  End Sub

  ''' <summary>
  ''' settings must be Base64 text as returned by GetSettings.
  ''' </summary>
  Public Sub Apply(ByVal settings As String, Optional ByVal discardData As Boolean = True)
    Dim b As Byte()
    Dim ae As Encoding
    Dim s As String

    b = System.Convert.FromBase64String(settings)
    ae = Encoding.GetEncoding("ISO-8859-1")
    ' Reset runs first because only settings that differ from a new chart's defaults are ever
    ' saved. Anything absent from the text must fall back to its default. The chart keeps its
    ' own data unless the settings bring theirs.
    _chart.Reset(Not discardData)
    ' The same single-byte encoding GetSettings used; XML character references in the text are
    ' resolved later by the reader.
    s = ae.GetString(DecompressByte(b))
    Call m_Apply(s, discardData)
  End Sub

  ''' <summary>
  ''' Returns Base64 of gzip-compressed ISO-8859-1 XML, the form Apply expects.
  ''' </summary>
  Public Function GetSettings(Optional ByVal discardData As Boolean = True) As String
    Dim b As Byte()
    Dim ae As Encoding

    m_Collect(discardData)

    ae = Encoding.GetEncoding("ISO-8859-1")
    ' Characters outside ISO-8859-1 are written as XML character references, which the reader
    ' turns back into the characters.
    b = ae.GetBytes(RegularExpressions.Regex.Replace(s, "[\uD800-\uDBFF][\uDC00-\uDFFF]|[^\x00-\xFF]", Function(m) "&#" & Char.ConvertToUtf32(m.Value, 0) & ";"))
    Return Convert.ToBase64String(CompressByte(b))
  End Function


  ''' <summary>
  ''' Returns source that configures an existing chart, named Super2d3dGraph1 in VB or chart in C#:
  ''' first the changed property statements gathered in code, then SeriesFactory calls that rebuild
  ''' the data and apply it to the chart.
  ''' </summary>
  Public Function GetCode(ByVal language As CODE_LANGUAGE) As String
    Dim i, c As Integer
    Dim sf As SeriesFactory
    Dim result As String

    lang = language
    If language = CODE_LANGUAGE.CSHARP Then
      term = ";"
      newKW = "new"
    Else
      term = ""
      newKW = "New"
    End If

    ' discardData True keeps Series out of code; the data is emitted below through SeriesFactory
    ' calls instead.
    Call m_Collect(True)

    If language = CODE_LANGUAGE.VBNET Then
      result = "With Super2d3dGraph1   ' TODO: change ""Super2d3dGraph1"" name if neccesary" & vbCrLf
      result = result & "  .AutoRefresh = False" & vbCrLf
      result = result & code & vbCrLf
      result = result & "  ' Chart data" & vbCrLf
      result = result & "  Dim sf as New SeriesFactory" & vbCrLf
    Else
      result = "// TODO: change ""chart"" name if neccesary" & vbCrLf
      result = result & "chart.AutoRefresh = false;" & vbCrLf
      result = result & code & vbCrLf
      result = result & "// Chart data" & vbCrLf
      result = result & "SeriesFactory sf = new SeriesFactory();" & vbCrLf
    End If

    sf = New SeriesFactory
    ' NewSerie is emitted before every series but the first. Each point becomes one Add call
    ' chosen by the chart style, with point fields taken by index; for example an XY point of 1.5
    ' and 2 formatted under a comma-decimal culture becomes AddPoint(1.5, 2).
    For i = 1 To _chart.Series.Length
      If i > 1 Then
        result = result & "  sf.NewSerie()" & term & vbCrLf
      End If
      For c = 1 To _chart.Series(i - 1).Count
        Select Case _chart.Style
          Case STYLE2D3D.STYLE2D_BUBBLE
            result = result & "  sf.AddBubble(" & m_WriteNumber(_chart.Series(i - 1)(c - 1)(0)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(1)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(2)) & ")"
          Case STYLE2D3D.STYLE2D_CANDLESTICK
            result = result & "  sf.AddHighLowOpenClose(" & m_WriteNumber(_chart.Series(i - 1)(c - 1)(0)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(1)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(2)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(3)) & ")"
          Case STYLE2D3D.STYLE2D_GANTT
            result = result & "  sf.AddTask(" & m_WriteDateTime(CDate(_chart.Series(i - 1)(c - 1)(0))) & ", " & m_WriteDateTime(CDate(_chart.Series(i - 1)(c - 1)(1))) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(2)) & ")"
          Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE
            result = result & "  sf.AddHighLowClose(" & m_WriteNumber(_chart.Series(i - 1)(c - 1)(0)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(1)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(2)) & ")"
          Case STYLE2D3D.STYLE2D_HIGHLOW
            result = result & "  sf.AddHighLow(" & m_WriteNumber(_chart.Series(i - 1)(c - 1)(0)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(1)) & ")"
          Case STYLE2D3D.STYLE2D_XY_DATETIME, STYLE2D3D.STYLE2D_XY_LINE_DATETIME
            result = result & "  sf.AddDateTimeValue(" & m_WriteDateTime(CDate(_chart.Series(i - 1)(c - 1)(0))) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(1)) & ")"
          Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE
            result = result & "  sf.AddPoint(" & m_WriteNumber(_chart.Series(i - 1)(c - 1)(0)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(1)) & ")"
          Case STYLE2D3D.STYLE2D_XY_SPLINE_DEV
            result = result & "  sf.AddPoint(" & m_WriteNumber(_chart.Series(i - 1)(c - 1)(0)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(1)) & ", " & m_WriteNumber(_chart.Series(i - 1)(c - 1)(2)) & ")"
          ' Any other style stores one plain number per point.
          Case Else
            result = result & "  sf.AddValue(" & m_WriteNumber(_chart.Series(i - 1)(c - 1)) & ")"
        End Select
        result = result & term & vbCrLf
      Next
    Next

    If language = CODE_LANGUAGE.VBNET Then
      ' The data is applied to the same chart name the With block or the C# statements use.
      result = result & "  sf.ApplyTo(Super2d3dGraph1)" & vbCrLf
      result = result & "End With" & vbCrLf
    Else
      result = result & "  sf.ApplyTo(chart);" & vbCrLf
    End If

    Return result

  End Function

End Class
