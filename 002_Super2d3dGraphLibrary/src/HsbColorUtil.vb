''' <summary>
''' A colour given by hue (degrees, 0 to 360), luminance and saturation (0 to 1), as the surface
''' hue gradient interpolates it.
''' </summary>
Public Class HsbColorUtil
    Public Hue As Double
    Public Luminance As Double
    Public Saturation As Double

    Public Sub New(ByVal hue As Double, ByVal luminance As Double, ByVal saturation As Double)
        Me.Hue = hue
        Me.Luminance = luminance
        Me.Saturation = saturation
    End Sub

    Public ReadOnly Property Color() As Color
        Get
            Dim l As Double = Math.Min(Math.Max(Luminance, 0), 1)
            Dim s As Double = Math.Min(Math.Max(Saturation, 0), 1)
            Dim q As Double = If(l < 0.5, l * (1 + s), l + s - l * s)
            Dim p As Double = 2 * l - q
            Dim h As Double = (((Hue Mod 360) + 360) Mod 360) / 360
            Return Color.FromArgb(m_Channel(p, q, h + 1 / 3), m_Channel(p, q, h), m_Channel(p, q, h - 1 / 3))
        End Get
    End Property

    Private Shared Function m_Channel(ByVal p As Double, ByVal q As Double, ByVal t As Double) As Integer
        If t < 0 Then t += 1
        If t > 1 Then t -= 1
        Dim v As Double
        If t < 1 / 6 Then
            v = p + (q - p) * 6 * t
        ElseIf t < 1 / 2 Then
            v = q
        ElseIf t < 2 / 3 Then
            v = p + (q - p) * (2 / 3 - t) * 6
        Else
            v = p
        End If
        Return CInt(Math.Round(v * 255))
    End Function
End Class
