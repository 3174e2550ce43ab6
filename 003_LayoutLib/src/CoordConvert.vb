''' <summary>
''' Converts layout (canvas) units to output pixels: every measure is scaled by toSize / fromSize,
''' horizontal ones by the width ratio and vertical ones by the height ratio. Positions get no
''' offset.
''' </summary>
Public Class CoordConvert
    Private ratioX As Double
    Private ratioY As Double

    Public Sub New(ByVal fromSize As LayoutSize, ByVal toSize As LayoutSize)
        ratioX = toSize.Width / fromSize.Width
        ratioY = toSize.Height / fromSize.Height
    End Sub

    Public Function ConvertX(ByVal x As Integer) As Integer
        Return CInt(Math.Round(x * ratioX))
    End Function

    Public Function ConvertY(ByVal y As Integer) As Integer
        Return CInt(Math.Round(y * ratioY))
    End Function

    Public Function ConvertWidth(ByVal w As Integer) As Integer
        Return CInt(Math.Round(w * ratioX))
    End Function

    Public Function ConvertHeight(ByVal h As Integer) As Integer
        Return CInt(Math.Round(h * ratioY))
    End Function

    ''' <summary>
    ''' For measures with no direction (border sizes, radii): scaled by the average of the two
    ''' ratios.
    ''' </summary>
    Public Function ConvertMaintainRatio(ByVal v As Integer) As Integer
        Return CInt(Math.Round(v * (ratioX + ratioY) / 2))
    End Function

    ''' <summary>
    ''' Left and right scale with the width, top and bottom with the height, so All of the result
    ''' is -1 when the two ratios part the sides.
    ''' </summary>
    Public Function ConvertPadding(ByVal pd As LayoutPadding) As LayoutPadding
        Return New LayoutPadding(ConvertWidth(pd.Left), ConvertHeight(pd.Top), ConvertWidth(pd.Right), ConvertHeight(pd.Bottom))
    End Function
End Class
