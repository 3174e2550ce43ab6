Namespace DragDropListBox

    ''' <summary>
    ''' State of a drag of items between item lists: where a dropped item goes (-1: at the end).
    ''' StopDrag drops a pending drag, so that a click on a control inside an item starts none.
    ''' </summary>
    Public Class DragDropHelper
        Private Shared mInsertionIndex As Integer = -1

        Public Shared Sub StopDrag()
            mInsertionIndex = -1
        End Sub

        Public Shared Function CurrentIndex() As Integer
            Return mInsertionIndex
        End Function
    End Class

    Public Class Utilities

        ''' <summary>
        ''' Inserts into the control's ItemsSource, or its Items when it has none. An index out of
        ''' range appends.
        ''' </summary>
        Public Shared Sub InsertItemInItemsControl(ByVal itemsControl As ItemsControl, ByVal itemToInsert As Object, ByVal insertionIndex As Integer)
            Dim items As IList = If(IsNothing(itemsControl.ItemsSource), itemsControl.Items, TryCast(itemsControl.ItemsSource, IList))
            If insertionIndex < 0 OrElse insertionIndex > items.Count Then
                insertionIndex = items.Count
            End If
            items.Insert(insertionIndex, itemToInsert)
        End Sub
    End Class

End Namespace
