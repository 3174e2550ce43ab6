Imports System.Drawing

Public Class ColorUtils
    ''' <summary>
    ''' The CSS value of a colour: #rrggbb, or transparent for a colour with no alpha.
    ''' </summary>
    Public Shared Function ColorToHTMLHex(ByVal c As Color) As String
        If c.A = 0 Then Return "transparent"
        Return String.Format("#{0:x2}{1:x2}{2:x2}", c.R, c.G, c.B)
    End Function

    ''' <summary>
    ''' Returns dark on a light background and light on a dark one, judged by luminance.
    ''' </summary>
    Public Shared Function GetContrastingColor(ByVal bg As Color, ByVal dark As Color, ByVal light As Color) As Color
        Dim luminance As Double = 0.299 * bg.R + 0.587 * bg.G + 0.114 * bg.B
        If luminance > 128 Then Return dark
        Return light
    End Function
End Class
