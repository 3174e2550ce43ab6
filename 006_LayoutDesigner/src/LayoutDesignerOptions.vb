''' <summary>
''' What the host allows in this designer session. targetPlayer is the player kind the layout is
''' made for, e.g. "MP7XX"; without interactivity the zones that take clicks are not offered.
''' </summary>
Public Class LayoutDesignerOptions
    Public enableInteractivity As Boolean = False
    Public targetPlayer As String = ""
End Class
