''' <summary>
''' Image scaling choices, numbered 0 to 3 in declaration order.
''' </summary>
Public Enum ResizingOptions
    ResizeToFit = 0
    MaintainRatio = 1
    MaintainRatioCrop = 2
    NoResize = 3
End Enum
