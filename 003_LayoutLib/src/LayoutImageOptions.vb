''' <summary>
''' How an image is fitted to its zone.
''' </summary>
Public Class LayoutImageOptions
    Public ResizingOption As ResizingOptions = ResizingOptions.ResizeToFit
End Class
