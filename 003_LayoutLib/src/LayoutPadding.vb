''' <summary>
''' Padding of the four sides (in the order left, top, right, bottom, like WinForms Padding) that
''' saves to XML.
''' </summary>
Public Class LayoutPadding
    Public Left As Integer = 0
    Public Top As Integer = 0
    Public Right As Integer = 0
    Public Bottom As Integer = 0

    Public Sub New()
    End Sub

    Public Sub New(ByVal all As Integer)
        Left = all
        Top = all
        Right = all
        Bottom = all
    End Sub

    Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
        Me.Left = left
        Me.Top = top
        Me.Right = right
        Me.Bottom = bottom
    End Sub

    Public Sub New(ByVal pd As LayoutPadding)
        Me.New(pd.Left, pd.Top, pd.Right, pd.Bottom)
    End Sub

    ''' <summary>
    ''' The value of all four sides, or -1 when they differ.
    ''' </summary>
    Public ReadOnly Property All() As Integer
        Get
            If Left = Top AndAlso Left = Right AndAlso Left = Bottom Then Return Left
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' A converted copy.
    ''' </summary>
    Public Function ConvertCoordinates(ByVal cc As CoordConvert) As LayoutPadding
        Return cc.ConvertPadding(Me)
    End Function
End Class
