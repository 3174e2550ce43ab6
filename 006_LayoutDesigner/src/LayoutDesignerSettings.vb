''' <summary>
''' The designer's user settings. The host makes one at start-up, so it holds no WPF type.
''' </summary>
Public Class LayoutDesignerSettings
    ''' <summary>
    ''' Folder the designer writes its layout files to.
    ''' </summary>
    Public LayoutFolder As String = ""
    Public ZoneInfoGridVisible As Boolean = True
End Class
