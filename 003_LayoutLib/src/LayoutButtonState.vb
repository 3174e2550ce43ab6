Imports System.Drawing

''' <summary>
''' How a button looks while pressed or hovered: each Apply flag switches on the value beside it.
''' </summary>
Public Class LayoutButtonState
    ''' <summary>
    ''' The background image is a LayoutImage, where an empty FileName means no image, with its own
    ''' fitting options that default to ResizeToFit.
    ''' </summary>
    Public ApplyBackgroundImage As Boolean = False
    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions
    ''' <summary>
    ''' The gradient fields mirror LayoutGradient's fields and defaults: black to white, horizontal.
    ''' </summary>
    Public ApplyGradient As Boolean = False
    Public GradientFirstColor As New LayoutColor(Color.Black)
    Public GradientLastColor As New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public ApplyBackgroundColor As Boolean = False
    Public BackgroundColor As New LayoutColor(Color.Gray)
    Public ApplyForegroundColor As Boolean = False
    Public ForegroundColor As New LayoutColor(Color.White)
    Public ApplyBorderColor As Boolean = False
    Public BorderColor As New LayoutColor(Color.Black)
    Public ApplyOpacity As Boolean = False
    Public Opacity As Double = 1.0
    ''' <summary>
    ''' Both shifts default to zero, so turning on ApplyShift alone moves nothing until a distance
    ''' is set.
    ''' </summary>
    Public ApplyShift As Boolean = False
    Public RightShift As Integer = 0
    Public DownShift As Integer = 0
    Public ApplyBackgroundOverlay As Boolean = False
    Public OverlayOpacity As Double = 0.5
    Public OverlayColor As New LayoutColor(Color.Black)
End Class
