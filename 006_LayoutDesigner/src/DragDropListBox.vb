Namespace DragDropListBox

    ''' <summary>
    ''' State of a drag of items between item lists: where a dropped item goes (-1: at the end).
    ''' StopDrag drops a pending drag, so that a click on a control inside an item starts none.
    ''' An ItemsControl with IsDragSource drags the item pressed; one with IsDropTarget inserts a copy
    ''' of a dropped item before the item under the mouse, unless a PreviewDrop handler already did
    ''' (and set Effects to None).
    ''' </summary>
    Public Class DragDropHelper
        Private Const DataFormat As String = "DragDropItemsControl"
        Private Shared mInsertionIndex As Integer = -1
        Private Shared mDragItem As Object
        Private Shared mDragStart As Point

        Public Shared ReadOnly IsDragSourceProperty As DependencyProperty = DependencyProperty.RegisterAttached("IsDragSource", GetType(Boolean), GetType(DragDropHelper), New PropertyMetadata(False, AddressOf IsDragSourceChanged))
        Public Shared ReadOnly IsDropTargetProperty As DependencyProperty = DependencyProperty.RegisterAttached("IsDropTarget", GetType(Boolean), GetType(DragDropHelper), New PropertyMetadata(False, AddressOf IsDropTargetChanged))

        Public Shared Function GetIsDragSource(ByVal obj As DependencyObject) As Boolean
            Return obj.GetValue(IsDragSourceProperty)
        End Function

        Public Shared Sub SetIsDragSource(ByVal obj As DependencyObject, ByVal value As Boolean)
            obj.SetValue(IsDragSourceProperty, value)
        End Sub

        Public Shared Function GetIsDropTarget(ByVal obj As DependencyObject) As Boolean
            Return obj.GetValue(IsDropTargetProperty)
        End Function

        Public Shared Sub SetIsDropTarget(ByVal obj As DependencyObject, ByVal value As Boolean)
            obj.SetValue(IsDropTargetProperty, value)
        End Sub

        Private Shared Sub IsDragSourceChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            Dim itemsControl As ItemsControl = d
            If e.NewValue Then
                AddHandler itemsControl.PreviewMouseLeftButtonDown, AddressOf Source_PreviewMouseLeftButtonDown
                AddHandler itemsControl.PreviewMouseMove, AddressOf Source_PreviewMouseMove
            End If
        End Sub

        Private Shared Sub IsDropTargetChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            Dim itemsControl As ItemsControl = d
            If e.NewValue Then
                itemsControl.AllowDrop = True
                ' Preview events, so that a text or combo box inside a row does not refuse the drag first
                AddHandler itemsControl.PreviewDragOver, AddressOf Target_PreviewDragOver
                AddHandler itemsControl.PreviewDrop, AddressOf Target_PreviewDrop
            End If
        End Sub

        ' The item container (row) holding the element under the mouse, or Nothing
        Private Shared Function ContainerAt(ByVal itemsControl As ItemsControl, ByVal element As Object) As FrameworkElement
            Return TryCast(itemsControl.ContainerFromElement(TryCast(element, DependencyObject)), FrameworkElement)
        End Function

        Private Shared Sub Source_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
            Dim container As FrameworkElement = ContainerAt(sender, e.OriginalSource)
            mDragItem = If(IsNothing(container), Nothing, container.DataContext)
            mDragStart = e.GetPosition(sender)
        End Sub

        Private Shared Sub Source_PreviewMouseMove(sender As Object, e As MouseEventArgs)
            If IsNothing(mDragItem) OrElse e.LeftButton <> MouseButtonState.Pressed Then
                mDragItem = Nothing
                Return
            End If
            Dim delta As Vector = e.GetPosition(sender) - mDragStart
            If Math.Abs(delta.X) > SystemParameters.MinimumHorizontalDragDistance OrElse Math.Abs(delta.Y) > SystemParameters.MinimumVerticalDragDistance Then
                Dim item As Object = mDragItem
                StopDrag()
                DragDrop.DoDragDrop(sender, New DataObject(DataFormat, item), DragDropEffects.Copy)
                StopDrag()
            End If
        End Sub

        Private Shared Sub Target_PreviewDragOver(sender As Object, e As DragEventArgs)
            If e.Data.GetDataPresent(DataFormat) Then
                Dim container As FrameworkElement = ContainerAt(sender, e.OriginalSource)
                mInsertionIndex = If(IsNothing(container), -1, CType(sender, ItemsControl).ItemContainerGenerator.IndexFromContainer(container))
                e.Effects = DragDropEffects.Copy
                e.Handled = True
            End If
        End Sub

        Private Shared Sub Target_PreviewDrop(sender As Object, e As DragEventArgs)
            Dim item As Object = e.Data.GetData(DataFormat)
            If IsNothing(item) Then Return
            If e.Effects <> DragDropEffects.None Then
                If TypeOf item Is CommandStencil Then item = CType(item, CommandStencil).ShallowCopy()
                Utilities.InsertItemInItemsControl(sender, item, mInsertionIndex)
                e.Effects = DragDropEffects.None
            End If
            e.Handled = True
        End Sub

        Public Shared Sub StopDrag()
            mDragItem = Nothing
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
