''' <summary>
''' Sample values of the page's dynamic data, by name; WebsiteCreator writes them as the data file
''' the page reads until live data replaces it.
''' </summary>
Public Class DynamicDataTable
    Public Class DataItem
        Public Name As String = ""
        Public Value As String = ""
    End Class

    Public Items As New List(Of DataItem)
End Class
