''' <summary>
''' Pairs a Name with a FileName, both empty strings until set.
''' </summary>
Public Class ExternalFileRef
    Public Name As String = ""
    Public FileName As String = ""

    Public Sub New()

    End Sub
    Public Sub New(ByVal name As String, ByVal fileName As String)
        Me.Name = name
        Me.FileName = fileName
    End Sub

End Class
