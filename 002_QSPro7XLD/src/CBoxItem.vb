''' <summary>
''' Holds a list entry's name, display text and optional tag. ToString shows the display text,
''' equality and the nested comparer both go by name only, and MakeFriendlyName builds the display
''' text.
''' </summary>
Public Class CBoxItem
    Public Name As String = ""
    Public FriendlyName As String = ""
    Public Tag As Object = Nothing

    Public Class CBoxItemComparer : Implements IComparer(Of CBoxItem)
        Public Function Compare(ByVal li1 As CBoxItem, _
        ByVal li2 As CBoxItem) _
        As Integer Implements IComparer(Of CBoxItem).Compare
            ' Uses the default culture-sensitive, case-sensitive string ordering, so sorting
            ' agrees with Equals on Name.
            Return String.Compare(li1.Name, li2.Name)
        End Function
    End Class
 

    Public Sub New(ByVal name As String, ByVal friendly_name As String, Optional ByVal Tag As Object = Nothing)
        Me.Name = name
        Me.FriendlyName = friendly_name
        Me.Tag = Tag
    End Sub

    Public Overrides Function ToString() As String
        Return FriendlyName
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Requires the exact same runtime type, so a derived-class instance never equals a base
        ' instance.
        If obj Is Nothing OrElse Not (Me.GetType() Is obj.GetType()) Then
            Return False
        End If

        Dim cbox As CBoxItem = CType(obj, CBoxItem)
        Return Name = cbox.Name
    End Function
    Public Shared Function MakeFriendlyName(ByVal name As String, ByVal description As String) As String
        Dim friendly_name As String = name
        ' An empty description returns the name alone; for a 60-character description, only its
        ' first 48 characters follow " - ".
        If description.Length > 0 Then
            If description.Length > 48 Then
                description = description.Remove(48)
            End If
            friendly_name = name + " - " + description
        End If
        Return friendly_name
    End Function
End Class
