''' <summary>
''' A command of the button dialog: its name and description, its palette colours, the key of the
''' row template it is edited in, and its parameter (a media name, a volume...).
''' </summary>
Public Class CommandStencil
    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property ForegroundColor As Color
    Public Property BackgroundColor As Color
    Public Property TemplateKey As String = ""
    Public Property ParmText As String = ""

    Public Sub New(ByVal name As String, ByVal description As String, ByVal foregroundColor As Color, ByVal backgroundColor As Color, ByVal templateKey As String)
        Me.Name = name
        Me.Description = description
        Me.ForegroundColor = foregroundColor
        Me.BackgroundColor = backgroundColor
        Me.TemplateKey = templateKey
    End Sub

    Public Function ShallowCopy() As CommandStencil
        Return CType(Me.MemberwiseClone(), CommandStencil)
    End Function
End Class
