''' <summary>
''' Defines zoneSetHideAll(), which hides every zone set of the page. WebsiteCreator fills
''' ZoneSetClasses with the zone set classes of the layout. One per page.
''' </summary>
Public Class JSCZoneSetCommands

    Inherits JSComponent

    Public ZoneSetClasses As New List(Of String)

    Public Sub New()
        myType = JSComponent.jscType.jsc_function
    End Sub

    Public Overrides Function MakeJSCode() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("function zoneSetHideAll() {")
        For Each setName As String In ZoneSetClasses
            sb.AppendLine(String.Format("  $("".{0}"").hide();", setName))
        Next
        sb.AppendLine("}")
        Return sb.ToString()
    End Function 'MakeJSCode

End Class 'JSCZoneSetCommands
