''' <summary>
''' Bundles one zone's generated HTML, CSS, script parts and extra output files; both lists start
''' empty.
''' </summary>
Public Class WebsiteComponents
    Public htmlText As String = ""
    Public styles As String = ""
    Public JSComponents As List(Of JSComponent) = New List(Of JSComponent)

    Public AdditionalFiles As List(Of WebFile) = New List(Of WebFile)
End Class
