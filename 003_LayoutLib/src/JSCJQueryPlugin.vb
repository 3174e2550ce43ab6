''' <summary>
''' A jQuery plugin the page loads: its script, its style sheet and the images the style sheet
''' names. WebsiteCreator links each file once and copies it from the library's resources.
''' </summary>
Public Class JSCJQueryPlugin

    Inherits JSCJQuery

    Public ExternalScript As String = ""
    Public ExternalCSS As String = ""
    Public ExternalImages As New List(Of String)

End Class 'JSCJQueryPlugin
