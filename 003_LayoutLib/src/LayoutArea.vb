''' <summary>
''' Holds an integer rectangle as position X, Y and size Width, Height, all zero until set by the
''' four-argument constructor or directly.
''' </summary>
Public Class LayoutArea
    Public X As Integer = 0
    Public Y As Integer = 0
    Public Width As Integer = 0
    Public Height As Integer = 0
    Public Sub New()

    End Sub
    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        MyBase.New()
        Me.X = x
        Me.Y = y
        Me.Width = width
        Me.Height = height
    End Sub
End Class
