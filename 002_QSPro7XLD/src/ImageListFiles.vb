''' <summary>
''' Wraps a list of strings, either a new empty list or the caller's list held by reference.
''' ToString gives "&lt;...&gt;" when the list has items and an empty string otherwise.
''' </summary>
Public Class ImageListFiles
    Private mList As List(Of String)
    Public Sub New()
        mList = New List(Of String)
    End Sub

    Public Sub New(ByVal lst As List(Of String))
        mList = lst
    End Sub
    Public Property Value() As List(Of String)
        Get
            Return mList
        End Get
        Set(ByVal value As List(Of String))
            mList = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return IIf(mList.Count = 0, "", "<...>").ToString
    End Function


End Class
