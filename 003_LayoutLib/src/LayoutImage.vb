''' <summary>
''' An image file of a zone or the canvas; an empty FileName means no image.
''' </summary>
Public Class LayoutImage
    Public FileName As String = ""
End Class
