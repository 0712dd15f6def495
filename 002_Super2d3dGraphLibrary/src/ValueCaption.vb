' Holds one chart value label: its text, its numeric value, where it is drawn, and the hot spot
' point it annotates, plus spare coordinate pairs that callers can use to keep an earlier and a
' best position while relocating it. The shorter constructors all funnel into the main one, which
' clamps the position to non-negative values and derives a displacement direction for each axis
' from the sign of position minus hot spot when none is given. A GraphicsPath gathers the hit
' zones added through the AddZone methods. Contains hit-tests that path and RECT reports its
' bounds, while Value chooses the text to display.
Imports System.Drawing.Drawing2D

<System.ComponentModel.Description("Esta clase proporciona funcionalidad para las etiquetas que muestran un valor en el gráfico")> Public Class ValueCaption


    Private m_sngPosX, m_sngPosY As Single
    Private m_sngHotSpotX, m_sngHotSpotY As Single
    ''' <summary>
    ''' The best-so-far and old positions are only stored and returned here; nothing in this class
    ''' reads them.
    ''' </summary>
    Private m_sngPosXBestSoFar, m_sngPosYBestSoFar As Single
    Private m_sngPosXOld, m_sngPosYOld As Single
    Private m_strValue As String
    Private m_dblNumericValue As Double
    ''' <summary>
    ''' Raw direction values; the properties below expose only their sign.
    ''' </summary>
    Private m_sngXDisplacementDirection As Single
    Private m_sngYDisplacementDirection As Single
    Private m_strCaption As String
    Private m_intSeriesIndex As Integer
    Private m_intItemIndex As Integer

    Private m_blnShowDisplacementLine As Boolean

    Public ReadOnly Property seriesIndex() As Integer
        Get
            Return m_intSeriesIndex
        End Get
    End Property

    Public ReadOnly Property itemIndex() As Integer
        Get
            Return m_intItemIndex
        End Get
    End Property

    Public Property X_Old() As Single
        Get
            Return m_sngPosXOld
        End Get
        Set(ByVal Value As Single)
            m_sngPosXOld = Value
        End Set
    End Property

    Public Property Y_Old() As Single
        Get
            Return m_sngPosYOld
        End Get
        Set(ByVal Value As Single)
            m_sngPosYOld = Value
        End Set
    End Property

    Public Property X_BestSoFar() As Single
        Get
            Return m_sngPosXBestSoFar
        End Get
        Set(ByVal Value As Single)
            m_sngPosXBestSoFar = Value
        End Set
    End Property

    Public Property Y_BestSoFar() As Single
        Get
            Return m_sngPosYBestSoFar
        End Get
        Set(ByVal Value As Single)
            m_sngPosYBestSoFar = Value
        End Set
    End Property

    Public Property ShowDisplacementLine() As Boolean
        Get
            Return m_blnShowDisplacementLine
        End Get
        Set(ByVal blnShow As Boolean)
            m_blnShowDisplacementLine = blnShow
        End Set
    End Property

    ''' <summary>
    ''' Returns only the sign of the stored direction, so a stored -3.5 gives -1 and 0 gives 0.
    ''' There is no setter, so the X direction is fixed once constructed.
    ''' </summary>
    ReadOnly Property sngXDisplacementDirection() As Single
        Get
            If m_sngXDisplacementDirection > 0 Then
                Return 1
            ElseIf m_sngXDisplacementDirection < 0 Then
                Return -1
            Else
                Return 0
            End If

        End Get
    End Property


    ''' <summary>
    ''' Same sign rule as the X direction, but the setter stores the raw value, so setting 0.2 reads
    ''' back as 1.
    ''' </summary>
    Property sngYDisplacementDirection() As Single
        Get
            If m_sngYDisplacementDirection > 0 Then
                Return 1
            ElseIf m_sngYDisplacementDirection < 0 Then
                Return -1
            Else
                Return 0
            End If

        End Get
        Set(ByVal sngYDisplayDirection As Single)
            m_sngYDisplacementDirection = sngYDisplayDirection
        End Set
    End Property


    ''' <summary>
    ''' Both direction arguments are only read here, despite being passed ByRef.
    ''' </summary>
    Public Sub New(ByVal seriesIndex As Integer, _
                   ByVal itemIndex As Integer, _
                   ByVal sngPosX As Single, _
                   ByVal sngPosY As Single, _
                   ByVal value As String, _
                   ByVal numericValue As Double, _
                   ByVal sngHotSpotX As Single, _
                   ByVal sngHotSpotY As Single, _
                   ByRef sngXDisplacementDirection As Single, _
                   ByRef sngYDisplacementDirection As Single)

        m_intSeriesIndex = seriesIndex
        m_intItemIndex = itemIndex

        ' Negative coordinates are clamped to 0 before they are stored and before directions are
        ' derived, but the hot spot is not clamped. A caption at (-5, 10) with hot spot (-5, 10)
        ' ends up at (0, 10) and gets X direction 1.
        If sngPosX < 0 Then sngPosX = 0
        If sngPosY < 0 Then sngPosY = 0

        m_sngPosX = sngPosX
        m_sngPosY = sngPosY

        m_sngHotSpotX = sngHotSpotX
        m_sngHotSpotY = sngHotSpotY

        m_strValue = value
        m_dblNumericValue = numericValue

        m_sngYDisplacementDirection = sngYDisplacementDirection
        ' A nonzero direction is kept as given; only 0 triggers derivation, and it stays 0 when
        ' position equals hot spot on that axis. Example: Y 50 with hot spot Y 30 gives 1, and Y
        ' 20 gives -1.
        If sngYDisplacementDirection = 0 Then
            If m_sngPosY > m_sngHotSpotY Then
                m_sngYDisplacementDirection = 1
            ElseIf m_sngPosY < m_sngHotSpotY Then
                m_sngYDisplacementDirection = -1
            End If
        End If

        m_sngXDisplacementDirection = sngXDisplacementDirection
        If sngXDisplacementDirection = 0 Then
            If m_sngPosX > m_sngHotSpotX Then
                m_sngXDisplacementDirection = 1
            ElseIf m_sngPosX < m_sngHotSpotX Then
                m_sngXDisplacementDirection = -1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Caption whose marked point is its own position; the numeric value is read from the value.
    ''' </summary>
    Public Sub New(ByVal seriesIndex As Integer, ByVal itemIndex As Integer, ByVal sngPosX As Single, ByVal sngPosY As Single, ByVal value As Object)
        ' The two trailing Singles match the hot spot parameters, so this resolves to the
        ' seven-argument overload.
        Me.New(seriesIndex, itemIndex, sngPosX, sngPosY, value, sngPosX, sngPosY)
    End Sub

    Public Sub New(ByVal seriesIndex As Integer, ByVal itemIndex As Integer, ByVal sngPosX As Single, ByVal sngPosY As Single, ByVal value As Object, ByVal numericValue As Double)
        ' The hot spot is the position itself, so both derived directions stay 0, and the numeric
        ' value is taken as given rather than parsed from value.
        Me.New(seriesIndex, itemIndex, sngPosX, sngPosY, CStr(value), numericValue, sngPosX, sngPosY, 0, 0)
    End Sub

    Public Sub New(ByVal seriesIndex As Integer, ByVal itemIndex As Integer, ByVal sngPosX As Single, ByVal sngPosY As Single, ByVal value As Object, ByVal sngHotSpotX As Single, ByVal sngHotSpotY As Single)
        ' A value that IsNumeric rejects gets a numeric value of 0.
        Me.New(seriesIndex, itemIndex, sngPosX, sngPosY, CStr(value), If(IsNumeric(value), CDbl(value), 0), sngHotSpotX, sngHotSpotY, 0, 0)
    End Sub

    ReadOnly Property RECT() As Rectangle
        Get
            ' Bounds of all zones added so far, with each coordinate rounded by CInt to the
            ' nearest integer, halves to even.
            With m_path.GetBounds
                Return New Rectangle(CInt(.X), CInt(.Y), CInt(.Width), CInt(.Height))
            End With
        End Get
    End Property

    ''' <summary>
    ''' Zones are only ever appended in this class, so a caption's hit area can grow but not shrink.
    ''' </summary>
    Private m_path As GraphicsPath = New GraphicsPath()
    Private m_size As SizeF = Nothing

    ReadOnly Property PATH() As GraphicsPath
        Get
            Return m_path
        End Get
    End Property


    Public Sub AddZonePie(ByRef r As Rectangle, _
                           ByVal angle As Single, _
                           ByVal sweepangle As Single)
        ' The pie lies in the ellipse inscribed in r, starts at angle degrees clockwise from the x
        ' axis and sweeps sweepangle degrees.
        m_path.AddPie(r, angle, sweepangle)

    End Sub

    Public Sub AddZoneRectangle(ByRef r As Rectangle)
        m_path.AddRectangle(r)
    End Sub

    Public Sub AddZoneCircle(ByRef r As Rectangle)
        m_path.AddEllipse(r)
    End Sub

    Public Sub AddZonePath(ByRef path As GraphicsPath)
        ' False keeps the added figures separate instead of joining them to the last figure
        ' already in the path.
        m_path.AddPath(path, False)
    End Sub

    Public Sub AddZonePolygon(ByRef points() As PointF)
        m_path.AddPolygon(points)
    End Sub

    Public Function Contains(ByVal x As Single, ByVal y As Single) As Boolean
        If m_path Is Nothing Then
            Return False
        End If
        ' IsVisible applies the path's fill mode, which defaults to Alternate, so a point covered
        ' by an even number of overlapping zones tests as outside.
        Return m_path.IsVisible(x, y)
    End Function

    Public Property Caption() As String
        Get
            Return m_strCaption
        End Get
        Set(ByVal Value As String)
            m_strCaption = Value
        End Set
    End Property

    Public Property X() As Single
        Get
            Return m_sngPosX
        End Get
        Set(ByVal Value As Single)
            m_sngPosX = Value
        End Set
    End Property

    Public Property Y() As Single
        Get
            Return m_sngPosY
        End Get
        Set(ByVal Value As Single)
            m_sngPosY = Value
        End Set
    End Property

    Public ReadOnly Property Value(ByVal strValueFormat As String) As String
        Get
            ' A non-empty caption overrides the value, and VB's = treats a Nothing caption as
            ' equal to "", so an unset caption falls through. Numeric text is parsed and
            ' reformatted, so "3" with format "0.00" gives "3.00"; any other text is returned
            ' unchanged.
            If Not (m_strCaption = "") Then
                Return m_strCaption
            ElseIf IsNumeric(m_strValue) Then
                Return (Double.Parse(m_strValue)).ToString(strValueFormat)
            Else
                Return m_strValue
            End If

        End Get
    End Property

    ''' <summary>
    ''' Default property, so caption("0.0") returns the same text as Value("0.0").
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal strValueFormat As String) As String
        Get
            Return Value(strValueFormat)
        End Get
    End Property

    ReadOnly Property ValueNumeric() As Double
        Get
            Return m_dblNumericValue
        End Get
    End Property

    ''' <summary>
    ''' Moves only the position; the hot spot and stored directions keep their values.
    ''' </summary>
    Public Sub MoveTo(ByVal X As Single, ByVal Y As Single)
        m_sngPosX = X
        m_sngPosY = Y
    End Sub

    Public Property X_HotSpot() As Single
        Get
            Return m_sngHotSpotX
        End Get
        Set(ByVal dblHotSpotX As Single)
            m_sngHotSpotX = dblHotSpotX
        End Set
    End Property

    Public Property Y_HotSpot() As Single
        Get
            Return m_sngHotSpotY
        End Get
        Set(ByVal dblHotSpotY As Single)
            m_sngHotSpotY = dblHotSpotY
        End Set
    End Property

    ReadOnly Property Displacement() As Integer
        Get
            ' Straight-line distance from hot spot to position, rounded by CInt. Position (3, 4)
            ' with hot spot (0, 0) gives 5.
            Return CInt(Math.Sqrt((m_sngHotSpotX - m_sngPosX) ^ 2 + (m_sngHotSpotY - m_sngPosY) ^ 2))
        End Get
    End Property

    ''' <summary>
    ''' Starts as a SizeF with zero width and height until a caller sets it; this class never
    ''' computes it.
    ''' </summary>
    Public Property Size() As SizeF
        Get
            Return m_size
        End Get
        Set(ByVal value As SizeF)
            m_size = value
        End Set
    End Property

End Class
