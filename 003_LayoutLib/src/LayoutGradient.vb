Imports System.Drawing

''' <summary>
''' A two-colour gradient: its CSS comes from WebsiteUtil.MakeCSSBackgroundStyle, its picture from
''' ToLinearGradientBrush.
''' </summary>
Public Class LayoutGradient
    ''' <summary>
    ''' Stored in the zones, so the member names are part of the saved format.
    ''' </summary>
    Public Enum LayoutGradientMode
        Horizontal = 0
        Vertical = 1
        Radial = 2
    End Enum

    Public StartColor As New LayoutColor(Color.Black)
    Public EndColor As New LayoutColor(Color.White)
    Public GradientMode As LayoutGradientMode = LayoutGradientMode.Horizontal

    Public Shared Function CreateLayoutGradient(ByVal first As Color, ByVal last As Color, ByVal mode As LayoutGradientMode) As LayoutGradient
        Dim lg As New LayoutGradient
        lg.StartColor = New LayoutColor(first)
        lg.EndColor = New LayoutColor(last)
        lg.GradientMode = mode
        Return lg
    End Function

    ''' <summary>
    ''' A linear brush has no radial form; a radial gradient is drawn from the centre to the
    ''' corner, along the diagonal.
    ''' </summary>
    Public Function ToLinearGradientBrush(ByVal rc As Rectangle) As Drawing2D.LinearGradientBrush
        Dim mode As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
        If GradientMode = LayoutGradientMode.Vertical Then
            mode = Drawing2D.LinearGradientMode.Vertical
        ElseIf GradientMode = LayoutGradientMode.Radial Then
            mode = Drawing2D.LinearGradientMode.ForwardDiagonal
        End If
        Return New Drawing2D.LinearGradientBrush(rc, StartColor.ToSystemColor(), EndColor.ToSystemColor(), mode)
    End Function
End Class
