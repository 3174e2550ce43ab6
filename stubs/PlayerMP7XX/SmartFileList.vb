' Stands in for the player SDK: the file entries and file lists the loader compares between the PC and a player.
''' <summary>
''' One file: FullName is the text it was made from, Name the file name after the last \ or /.
''' </summary>
Public Class SmartFileItem
    Private mFullName As String
    Private mSize As Long
    Private mTag As Object

    Public Sub New(ByVal fullName As String, ByVal size As Long)
        mFullName = fullName
        mSize = size
    End Sub

    Public ReadOnly Property FullName() As String
        Get
            Return mFullName
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return mFullName.Substring(mFullName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        End Get
    End Property

    Public Property Size() As Long
        Get
            Return mSize
        End Get
        Set(ByVal value As Long)
            mSize = value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return mTag
        End Get
        Set(ByVal value As Object)
            mTag = value
        End Set
    End Property
End Class

Public Class SmartFileList
    Private ReadOnly mList As New List(Of SmartFileItem)

    Public ReadOnly Property List() As List(Of SmartFileItem)
        Get
            Return mList
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return mList.Count
        End Get
    End Property

    Public Sub Add(ByVal item As SmartFileItem)
        mList.Add(item)
    End Sub

    Public Sub Add(ByVal fullName As String, ByVal size As Long)
        mList.Add(New SmartFileItem(fullName, size))
    End Sub

    Public Sub Clear()
        mList.Clear()
    End Sub

    ''' <summary>
    ''' The sum of the sizes, in bytes.
    ''' </summary>
    Public Function TotalFileSize() As Long
        Dim total As Long = 0
        For Each item As SmartFileItem In mList
            total += item.Size
        Next
        Return total
    End Function

    ''' <summary>
    ''' The items of this list that other does not hold: matched by Name (ignoring case when ignoreCase), and by size
    ''' too unless ignoreSize.
    ''' </summary>
    Public Function NotInThisList(ByVal other As SmartFileList, ByVal ignoreCase As Boolean, ByVal ignoreSize As Boolean) As SmartFileList
        Dim result As New SmartFileList
        Dim comparison As StringComparison = If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
        For Each item As SmartFileItem In mList
            Dim found As Boolean = False
            For Each otherItem As SmartFileItem In other.List
                If String.Equals(item.Name, otherItem.Name, comparison) AndAlso (ignoreSize OrElse item.Size = otherItem.Size) Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then result.Add(item)
        Next
        Return result
    End Function
End Class
