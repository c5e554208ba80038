Imports System.Drawing

Namespace System.Drawing
''' <summary>
''' Holds a color as hue, saturation and lightness, and converts to and from System.Drawing.Color
''' through the two widening operators.
''' </summary>
Public Structure HSLColor
    Public Sub New(hue As Double, saturation As Double, lightness As Double)
        H = hue
        S = saturation
        L = lightness
    End Sub

    Public Sub New(color As Color)
        ' Channels are scaled into 0..1, so H, S and L all come out in that range.
        Dim rnorm As Double = color.R / 255
        Dim gnorm As Double = color.G / 255
        Dim bnorm As Double = color.B / 255
        Dim cmax As Double = Math.Max(rnorm, Math.Max(gnorm, bnorm))
        Dim cmin As Double = Math.Min(rnorm, Math.Min(gnorm, bnorm))

        L = (cmax + cmin) / 2

        ' A grey has no spread between channels, so hue and saturation are zero.
        If cmax = cmin Then
            H = 0.0
            S = 0.0
        Else
            Dim delta As Double = cmax - cmin
            ' For pure red (255, 0, 0): cmax is 1, cmin is 0 and L is 0.5, so S = 1 / (1 + 0) = 1.
            S = If(L > 0.5, delta / (2.0 - cmax - cmin), delta / (cmax + cmin))
            ' The hue sector comes from the largest channel. Red must be strictly the largest, so
            ' ties with red fall through to the green or blue branches. Adding 6 wraps a negative
            ' red-sector value into 0..6 before the division by 6.
            If (rnorm > gnorm) And (rnorm > bnorm) Then
                H = (gnorm - bnorm) / delta + If(gnorm < bnorm, 6, 0)
            ElseIf gnorm > bnorm Then
                H = (bnorm - rnorm) / delta + 2
            Else
                H = (rnorm - gnorm) / delta + 4
            End If
            H /= 6
        End If
    End Sub

    Public Shared Widening Operator CType(color As Color) As HSLColor
        Return New HSLColor(color)
    End Operator

    Public Shared Widening Operator CType(hsl As HSLColor) As Color
        Return hsl.ToRGB()
    End Operator

    Public H As Double
    Public S As Double
    Public L As Double

    ''' <summary>
    ''' Color.FromArgb throws if a channel falls outside 0..255, so H, S and L must lie in 0..1, as
    ''' the Color constructor produces them.
    ''' </summary>
    Private Function ToRGB() As Color
        Dim rgb0 As Double
        Dim rgb1 As Double
        Dim rgb2 As Double
        If (S = 0) Then
            rgb0 = L
            rgb1 = L
            rgb2 = L
        Else
            Dim temp2 As Double = If(L < 0.5, L * (1 + S), L + S - (L * S))
            Dim temp1 As Double = 2.0 * L - temp2

            ' The red, green and blue channels sample the hue one third apart. For example, H 0, S
            ' 1 and L 0.5 give temp2 1 and temp1 0, so the channels are 1, 0 and 0, which is (255,
            ' 0, 0).
            rgb0 = HueToRGB(temp1, temp2, H + (1.0 / 3.0))
            rgb1 = HueToRGB(temp1, temp2, H)
            rgb2 = HueToRGB(temp1, temp2, H - (1.0 / 3.0))
        End If

        Return Color.FromArgb(CInt(Math.Round(rgb0 * 255)), CInt(Math.Round(rgb1 * 255)), CInt(Math.Round(rgb2 * 255)))
    End Function

    Private Function HueToRGB(p As Double, q As Double, t As Double) As Double
        ' Wraps t by at most one turn, which covers the ±1/3 offsets when H is in 0..1.
        If t < 0 Then
            t += 1
        End If
        If (t > 1) Then
            t -= 1.0
        End If

        If t < (1.0 / 6.0) Then
            Return p + ((q - p) * 6.0 * t)
        ElseIf t < (1.0 / 2.0) Then
            Return q
        ElseIf t < (2.0 / 3.0) Then
            Return p + ((q - p) * ((2.0 / 3.0) - t) * 6.0)
        Else
            Return p
        End If

    End Function

End Structure
End Namespace
