''' <summary>
''' The pages of the designer's layout: "Normal" pages and "ZoneSet" pages (zone sets shown over a
''' page). A layout opened from the host is one Normal page.
''' </summary>
Public Class LayoutPageList
    Public LayoutPages As New List(Of LayoutPage)
End Class

Public Class LayoutPage
    Public LayoutName As String = ""
    Public LayoutPageTypeName As String = ""

    Public Sub New(ByVal name As String, ByVal pageTypeName As String)
        LayoutName = name
        LayoutPageTypeName = pageTypeName
    End Sub
End Class
