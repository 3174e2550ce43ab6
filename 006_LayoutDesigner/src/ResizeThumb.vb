' Resizes every selected designer item while this thumb is dragged; the thumb's own vertical and
' horizontal alignment decide which edge moves. DragStarted puts a SizeAdorner on the canvas's
' adorner layer and keeps it in mAdorner, so DragCompleted can remove it. On each DragDelta,
' CalculateDragLimits measures the selection first and the raw drag change is clamped by those
' limits. The clamped delta then becomes a per-item scale, which DragLeft, DragTop, DragRight or
' DragBottom applies, snapping to the canvas format's grid when that is on. Afterwards the main
' window readouts and each item's zone info grid are updated.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Media

Public Class ResizeThumb
    Inherits Thumb

    ''' <summary>
    ''' Holds the adorner shown for the length of one drag.
    ''' </summary>
    Private mAdorner As SizeAdorner

    ''' <summary>
    ''' Handles resize of item.
    ''' </summary>
    Private Sub ResizeThumb_DragDelta(ByVal sender As Object, ByVal e As DragDeltaEventArgs) Handles Me.DragDelta
        Dim ownerItem As DesignerItem = TryCast(Me.DataContext, DesignerItem)

        Dim ownerCanvas As DesignerCanvas = TryCast(VisualTreeHelper.GetParent(ownerItem), DesignerCanvas)


        ' Nothing is resized unless the thumb's item sits directly on a DesignerCanvas and is
        ' selected.
        If (ownerItem IsNot Nothing) AndAlso (ownerCanvas IsNot Nothing) AndAlso ownerItem.IsSelected Then

            Dim deltaVertical As Double, deltaHorizontal As Double, scale As Double
            Dim minLeft As Double, minTop As Double, minDeltaHorizontal As Double, minDeltaVertical As Double, maxRight As Double, maxBottom As Double

            'this needs to happen before the following canvas.setleft and canvas.settop
            Dim SelectedItems As IEnumerable(Of DesignerItem) = ownerCanvas.SelectionService.CurrentSelection.OfType(Of DesignerItem)()

            ' Limits are taken once over the whole selection, so every item is clamped by the same
            ' values. Growing stops when the outermost item reaches a canvas edge, and shrinking
            ' stops when the item with the least room above its minimum size reaches it.
            Call CalculateDragLimits(SelectedItems, minLeft, minTop, minDeltaHorizontal, minDeltaVertical, maxRight, maxBottom)

            'now loop through selected items...
            For Each selectedItem As DesignerItem In SelectedItems

                If selectedItem IsNot Nothing Then

                    ' A custom zone may not shrink past the farthest right and bottom edges of the
                    ' items on its own child canvas. These minimums are set after the selection
                    ' limits above were measured, so they first take effect on the next drag
                    ' delta.
                    If selectedItem.CustomZone Then
                        Dim zoneCanvas As DesignerCanvas = selectedItem.GetChildCanvas(False)
                        Dim zoneMinLeft As Double, zoneMinTop As Double, zoneMinDeltaHorizontal As Double, zoneMinDeltaVertical As Double, zoneMaxRight As Double, zoneMaxBottom As Double

                        If Not IsNothing(zoneCanvas) Then
                            Dim zoneItems As IEnumerable(Of DesignerItem) = zoneCanvas.Children.OfType(Of DesignerItem)()
                            Call CalculateDragLimits(zoneItems, zoneMinLeft, zoneMinTop, zoneMinDeltaHorizontal, zoneMinDeltaVertical, zoneMaxRight, zoneMaxBottom)

                            selectedItem.MinWidth = zoneMaxRight
                            selectedItem.MinHeight = zoneMaxBottom
                        End If
                    End If

                    'handle vertical resize
                    Select Case Me.VerticalAlignment
                        ' When growing downward, the delta is minus the drag, capped by the room
                        ' between the lowest selected edge and the canvas bottom. When shrinking,
                        ' it is capped by minDeltaVertical. For example, a room of 30 and a drag
                        ' of +50 give -30, so a 200-high item gets a scale of 230/200 = 1.15. A
                        ' drag of -80 with minDeltaVertical 50 gives 50, and a scale of 0.75.
                        Case VerticalAlignment.Bottom
                            'if bottom selected tb was where moved
                            deltaVertical = Math.Min(-Math.Min(ownerCanvas.ActualHeight - maxBottom, e.VerticalChange), minDeltaVertical)
                            ' One shared delta becomes each item's own scale, so without snapping
                            ' every item changes by the same number of pixels, not by the same
                            ' factor.
                            scale = (selectedItem.ActualHeight - deltaVertical) / (selectedItem.ActualHeight)
                            DragBottom(scale, selectedItem, ownerCanvas.SelectionService, ownerCanvas.CF)
                        ' Max(-minTop, change) stops an upward drag once the topmost selected item
                        ' reaches 0, and minDeltaVertical stops a downward drag at the minimum
                        ' height.
                        Case VerticalAlignment.Top
                            'if top selected tb was where moved
                            Dim itmTop As Double = Canvas.GetTop(selectedItem)
                            deltaVertical = Math.Min(Math.Max(-minTop, e.VerticalChange), minDeltaVertical)
                            scale = (selectedItem.ActualHeight - deltaVertical) / (selectedItem.ActualHeight)
                            DragTop(scale, selectedItem, ownerCanvas.SelectionService, ownerCanvas.CF)
                            ' Only items whose ParentID is empty update the main window's position
                            ' readout.
                            If selectedItem.ParentID = Guid.Empty Then MainWindow.XYCoordDisplaySet(Canvas.GetLeft(selectedItem), itmTop)
                    End Select

                    'handle horizontal resize
                    Select Case Me.HorizontalAlignment
                        ' This is the same clamping as the top edge, using the leftmost item and
                        ' minDeltaHorizontal.
                        Case HorizontalAlignment.Left

                            Dim itmLeft As Double = Canvas.GetLeft(selectedItem)
                            deltaHorizontal = Math.Min(Math.Max(-minLeft, e.HorizontalChange), minDeltaHorizontal)
                            scale = (selectedItem.ActualWidth - deltaHorizontal) / (selectedItem.ActualWidth)
                            DragLeft(scale, selectedItem, ownerCanvas.SelectionService, ownerCanvas.CF)
                            If selectedItem.ParentID = Guid.Empty Then MainWindow.XYCoordDisplaySet(itmLeft, Canvas.GetTop(selectedItem))

                        ' This is the same clamping as the bottom edge, using the room between the
                        ' farthest right edge and the canvas width.
                        Case HorizontalAlignment.Right

                            'if right selected tb was where moved
                            deltaHorizontal = Math.Min(-Math.Min(ownerCanvas.ActualWidth - maxRight, e.HorizontalChange), minDeltaHorizontal)
                            scale = (selectedItem.ActualWidth - deltaHorizontal) / (selectedItem.ActualWidth)
                            DragRight(scale, selectedItem, ownerCanvas.SelectionService, ownerCanvas.CF)

                    End Select

                    'SizeChange using dragresize easier since comparing pre-move to post-move size doesn't alert to size change
                    If selectedItem.ParentID = Guid.Empty Then MainWindow.WidthHeightDisplaySet(selectedItem.Width, selectedItem.Height)
                    ' Between 100 and 120 neither branch runs, so the zone info grid keeps
                    ' whatever state it had.
                    If selectedItem.Width < 100 OrElse selectedItem.Height < 100 Then
                        ownerCanvas.HideZoneInfoGrid(selectedItem)
                    End If
                    If selectedItem.Width > 120 AndAlso selectedItem.Height > 120 Then
                        If ownerCanvas.CUserSettings.ZoneInfoGridVisible Then ownerCanvas.ShowZoneInfoGrid(selectedItem)
                    End If

                End If
            Next

            ' Marking the routed event handled stops it from travelling further up the tree.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Handles the DragStarted event of the ResizeThumb control.
    ''' </summary>
    Private Sub ResizeThumb_DragStarted(ByVal sender As Object, ByVal e As DragStartedEventArgs) Handles Me.DragStarted
        Dim ownerItem As DesignerItem = TryCast(Me.DataContext, DesignerItem)
        Dim ownerCanvas As DesignerCanvas = TryCast(VisualTreeHelper.GetParent(ownerItem), DesignerCanvas)

        ' If the canvas has no adorner layer, no new size adorner is created.
        Dim layer As AdornerLayer = AdornerLayer.GetAdornerLayer(ownerCanvas)
        If Not IsNothing(layer) Then
            mAdorner = New SizeAdorner(ownerItem)
            layer.Add(mAdorner)
        End If
    End Sub


    ''' <summary>
    ''' Handles the DragCompleted event of the ResizeThumb control.
    ''' </summary>
    Private Sub ResizeThumb_DragCompleted(ByVal sender As Object, ByVal e As DragCompletedEventArgs) Handles Me.DragCompleted
        Dim ownerItem As DesignerItem = TryCast(Me.DataContext, DesignerItem)
        Dim ownerCanvas As DesignerCanvas = TryCast(VisualTreeHelper.GetParent(ownerItem), DesignerCanvas)

        ' Removes the adorner that DragStarted added and clears the reference before the next
        ' drag.
        If mAdorner IsNot Nothing Then
            Dim layer As AdornerLayer = AdornerLayer.GetAdornerLayer(ownerCanvas)
            If layer IsNot Nothing Then
                layer.Remove(mAdorner)
            End If
            mAdorner = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Moves the left edge and keeps the right edge fixed. The width change, Width times (scale -
    ''' 1), is taken off the left position and added to the width.
    ''' </summary>
    Private Sub DragLeft(scale As Double, item As DesignerItem, selection As SelectionService, CF As CanvasFormat)

        Dim tbRight As Double = Canvas.GetLeft(item) + item.Width

        With item
            Dim RatioHeightDivWidth As Double = 1
            ' The ratio is read from the current actual size before resizing, so the height can
            ' follow the new width.
            If .MaintainRatio Then RatioHeightDivWidth = .ActualHeight / .ActualWidth

            ' With snapping, the new left is rounded to the grid and the width grows by exactly
            ' how far the left moved, so the right edge stays put. For example, with left 37,
            ' width 100, scale 1.2 and grid 10, the target of 17 rounds to 20 and the width
            ' becomes 117. Math.Round rounds halves to even.
            If CF.SnapToGrid Then
                Dim tbLeft As Double = Canvas.GetLeft(item)
                Dim widthChangeTB As Double = (tbRight - tbLeft) * (scale - 1)
                Dim changedX As Double = Math.Round((tbLeft - widthChangeTB) / CF.GridWidth) * CF.GridWidth

                Canvas.SetLeft(item, changedX)
                .Width += tbLeft - changedX

            Else
                Dim tbLeft As Double = Canvas.GetLeft(item)
                Dim widthChangeTB As Double = (tbRight - tbLeft) * (scale - 1)

                Canvas.SetLeft(item, tbLeft - widthChangeTB)
                .Width = .ActualWidth * scale
            End If

            If .MaintainRatio Then .Height = .Width * RatioHeightDivWidth
        End With
    End Sub

    ''' <summary>
    ''' This mirrors DragLeft for the top edge. The top moves by the height change, and the bottom
    ''' edge, computed from Height, stays where it was.
    ''' </summary>
    Private Sub DragTop(scale As Double, item As DesignerItem, selection As SelectionService, CF As CanvasFormat)
        Dim tbBottom As Double = Canvas.GetTop(item) + item.Height

        With item
            Dim RatioWidthDivHeight As Double = 1
            If .MaintainRatio Then RatioWidthDivHeight = .ActualWidth / .ActualHeight

            If CF.SnapToGrid Then

                Dim tbTop As Double = Canvas.GetTop(item)
                Dim heightChangeTB As Double = (tbBottom - tbTop) * (scale - 1)
                Dim changedY As Double = Math.Round((tbTop - heightChangeTB) / CF.GridHeight) * CF.GridHeight

                Canvas.SetTop(item, changedY)
                .Height += tbTop - changedY

            Else
                Dim tbTop As Double = Canvas.GetTop(item)
                Dim heightChangeTB As Double = (tbBottom - tbTop) * (scale - 1)

                Canvas.SetTop(item, tbTop - heightChangeTB)
                .Height = .ActualHeight * scale
            End If

            If .MaintainRatio Then .Width = .Height * RatioWidthDivHeight
        End With
    End Sub

    ''' <summary>
    ''' Only the width changes, so the left edge stays put. With snapping, the width itself is
    ''' rounded to a multiple of GridWidth, not the right edge: for example, 95 × 1.1 = 104.5 with
    ''' grid 10 gives 100.
    ''' </summary>
    Private Sub DragRight(scale As Double, item As DesignerItem, selection As SelectionService, CF As CanvasFormat)
        Dim tbLeft As Double = Canvas.GetLeft(item)

        With item
            Dim RatioHeightDivWidth As Double = 1
            If .MaintainRatio Then
                'confine height change
                RatioHeightDivWidth = (.ActualHeight / .ActualWidth)
            End If

            If CF.SnapToGrid Then
                Dim tbwidth As Double = Math.Round(.ActualWidth * scale / CF.GridWidth) * CF.GridWidth
                .Width = tbwidth
            Else
                .Width = .ActualWidth * scale
            End If

            If .MaintainRatio Then .Height = .Width * RatioHeightDivWidth
        End With
    End Sub

    ''' <summary>
    ''' This mirrors DragRight for the height. The top stays fixed, and with snapping the height is
    ''' rounded to a multiple of GridHeight.
    ''' </summary>
    Private Sub DragBottom(scale As Double, item As DesignerItem, selection As SelectionService, CF As CanvasFormat)
        Dim tbTop As Double = Canvas.GetTop(item)

        With item
            Dim RatioWidthDivHeight As Double = 1
            If .MaintainRatio Then RatioWidthDivHeight = .ActualWidth / .ActualHeight

            'adjust height
            If CF.SnapToGrid Then
                Dim tbHeight As Double = Math.Round(.ActualHeight * scale / CF.GridHeight) * CF.GridHeight
                .Height = tbHeight
            Else
                .Height = .ActualHeight * scale
            End If

            If .MaintainRatio Then .Width = .Height * RatioWidthDivHeight
        End With
    End Sub

    ''' <summary>
    ''' Scans the items for the smallest left and top, the smallest room any item has to shrink
    ''' before reaching its minimum size, and the largest right and bottom edges. Results are
    ''' returned through the ByRef parameters. With no items the minimums stay at Double.MaxValue
    ''' and the maximums at 0, so an empty zone gets MinWidth and MinHeight of 0.
    ''' </summary>
    Private Sub CalculateDragLimits(selectedItems As IEnumerable(Of DesignerItem), ByRef minLeft As Double,
                                    ByRef minTop As Double, ByRef minDeltaHorizontal As Double, ByRef minDeltaVertical As Double,
                                    ByRef maxRight As Double, ByRef maxBottom As Double)

        minLeft = Double.MaxValue
        minTop = Double.MaxValue
        minDeltaHorizontal = Double.MaxValue
        minDeltaVertical = Double.MaxValue
        maxRight = 0.0
        maxBottom = 0.0


        For Each item As DesignerItem In selectedItems
            Dim itemLeft As Double = Canvas.GetLeft(item)
            Dim itemTop As Double = Canvas.GetTop(item)

            ' An unset (NaN) position sets the running minimum to 0, as if the item sat at the
            ' canvas origin.
            minLeft = If(Double.IsNaN(itemLeft), 0.0, Math.Min(itemLeft, minLeft))
            minTop = If(Double.IsNaN(itemTop), 0.0, Math.Min(itemTop, minTop))

            minDeltaVertical = Math.Min(minDeltaVertical, item.ActualHeight - item.MinHeight)
            minDeltaHorizontal = Math.Min(minDeltaHorizontal, item.ActualWidth - item.MinWidth)

            ' Edges use Width and Height, so an item with an unset position or size gives NaN and
            ' is left out of the maximums.
            Dim itmRight As Double = itemLeft + item.Width
            Dim itmBottom As Double = itemTop + item.Height

            maxRight = If(Double.IsNaN(itmRight), maxRight, Math.Max(itmRight, maxRight))
            maxBottom = If(Double.IsNaN(itmBottom), maxBottom, Math.Max(itmBottom, maxBottom))
        Next
    End Sub

End Class
