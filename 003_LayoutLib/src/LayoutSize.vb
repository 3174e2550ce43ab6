''' <summary>
''' A width and a height in integers.
''' </summary>
Public Class LayoutSize
    Public Width As Integer = 0
    Public Height As Integer = 0

    Public Sub New()
    End Sub

    Public Sub New(ByVal width As Integer, ByVal height As Integer)
        Me.Width = width
        Me.Height = height
    End Sub
End Class
