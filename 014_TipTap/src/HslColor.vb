''' <summary>
''' A colour as hue (0-360), saturation and luminosity (0-100), for shading rows: Darken lowers the
''' luminosity by the given points.
''' </summary>
Public Class HslColor

    Public Property Hue As Double
    Public Property Saturation As Double
    Public Property Luminosity As Double

    Public Shared Function FromRgbColor(ByVal Color As Color) As HslColor
        ' Saturation and brightness come in 0 to 1 and are scaled to 0-100; hue stays in degrees.
        Return New HslColor With {.Hue = Color.GetHue(), .Saturation = Color.GetSaturation() * 100, .Luminosity = Color.GetBrightness() * 100}
    End Function

    Public Sub Darken(ByVal Points As Double)
        ' Clamped at 0: luminosity 20 darkened by 30 gives 0, black.
        Luminosity = Math.Max(0, Luminosity - Points)
    End Sub

    Public Function ToRgbColor() As Color
        Dim l As Double = Luminosity / 100
        Dim s As Double = Saturation / 100
        ' No saturation means grey: luminosity 50 gives 127.5, which CInt rounds to 128 for each
        ' channel.
        If s = 0 Then Return Color.FromArgb(CInt(l * 255), CInt(l * 255), CInt(l * 255))
        Dim q As Double = If(l < 0.5, l * (1 + s), l + s - l * s)
        Dim p As Double = 2 * l - q
        Dim h As Double = Hue / 360
        ' Red, green and blue read the same curve at hue shifted by +1/3, 0 and -1/3 of a turn.
        Return Color.FromArgb(ToByte(p, q, h + 1 / 3), ToByte(p, q, h), ToByte(p, q, h - 1 / 3))
    End Function

    Private Shared Function ToByte(ByVal p As Double, ByVal q As Double, ByVal t As Double) As Integer
        If t < 0 Then t += 1
        ' Wraps the shifted hue back into 0 to 1.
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
