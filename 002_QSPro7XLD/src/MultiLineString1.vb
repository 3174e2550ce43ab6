''' <summary>
''' Holds one string value. ToString gives "&lt;...&gt;" for a non-empty value and an empty string
''' otherwise, Nothing included, since Visual Basic compares Nothing as equal to "".
''' </summary>
Public Class MultiLineString1
    Private mString As String
    Private mS As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal s As String)
        mString = s
    End Sub
    Public Property Value() As String
        Get
            Return mString
        End Get
        Set(ByVal value As String)
            mString = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return IIf(mString = "", "", "<...>").ToString
    End Function


End Class
