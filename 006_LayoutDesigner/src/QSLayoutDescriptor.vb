''' <summary>
''' A layout as the host knows it: its name, description and layout file. The file is the path of
''' the designer's layout file, or the layout XML itself when it starts with "&lt;?xml".
''' </summary>
Public Class QSLayoutDescriptor
    Public LayoutName As String = ""
    Public LayoutDescription As String = ""
    Public LayoutFile As String = ""

    Public Sub New(ByVal name As String, ByVal description As String, ByVal file As String)
        LayoutName = name
        LayoutDescription = description
        LayoutFile = file
    End Sub
End Class
