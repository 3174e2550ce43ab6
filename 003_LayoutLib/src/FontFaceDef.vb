''' <summary>
''' A font file the layout uses, and the family name its text asks for.
''' </summary>
Public Class FontFaceDef
    Public FontFile As String = ""
    Public FontFamily As String = ""
End Class
