''' <summary>
''' Holds one property as a name and a value of any type; a new instance starts with an empty Name
''' and a Value of Nothing.
''' </summary>
Public Class CustomZoneProperty

    Public Property Name() As String
        Set(ByVal value As String)
            _Name = value
        End Set
        Get
            Return _Name
        End Get
    End Property

    Private _Name As String
    Public Property Value() As Object
        Set(ByVal value As Object)
            _Value = value
        End Set
        Get
            Return _Value
        End Get
    End Property


    Private _Value As Object


    Public Sub New()
        Name = ""
    End Sub
End Class
