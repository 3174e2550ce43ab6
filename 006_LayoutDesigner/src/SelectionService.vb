''' <summary>
''' The selected items of a DesignerCanvas. An item shows its resize thumbs while IsSelected.
''' </summary>
Public Class SelectionService
    Public ReadOnly Property CurrentSelection As New List(Of DesignerItem)

    ''' <summary>
    ''' item becomes the only selected item.
    ''' </summary>
    Public Sub SelectItem(ByVal item As DesignerItem)
        ClearSelection()
        AddToSelection(item)
    End Sub

    Public Sub AddToSelection(ByVal item As DesignerItem)
        item.IsSelected = True
        CurrentSelection.Add(item)
    End Sub

    Public Sub RemoveFromSelection(ByVal item As DesignerItem)
        item.IsSelected = False
        CurrentSelection.Remove(item)
    End Sub

    Public Sub ClearSelection()
        For Each item As DesignerItem In CurrentSelection
            item.IsSelected = False
        Next
        CurrentSelection.Clear()
    End Sub
End Class
