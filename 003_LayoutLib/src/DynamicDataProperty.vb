''' <summary>
''' Binds a zone property (text, a colour, an index) to a named value of the page's dynamic data.
''' </summary>
Public Class DynamicDataProperty
    Public PropertyName As String = ""
    Public Type As String = ""
    Public DataName As String = ""
    Public Enabled As Boolean = False

    Public Sub New()
    End Sub

    Public Sub New(ByVal propertyName As String, ByVal type As String)
        Me.PropertyName = propertyName
        Me.Type = type
    End Sub

    Public Sub New(ByVal propertyName As String, ByVal type As String, ByVal dataName As String, ByVal enabled As Boolean)
        Me.New(propertyName, type)
        Me.DataName = dataName
        Me.Enabled = enabled
    End Sub
End Class
