''' <summary>
''' A zone on a DesignerCanvas. Its content is a Grid holding the zone's Border and, above it, the
''' info grid naming the zone; its template (MainWindow) adds the resize thumbs shown while it is
''' selected. Dragging a selected item moves the whole selection.
''' </summary>
Public Class DesignerItem
    Inherits ContentControl

    Public Shared ReadOnly IsSelectedProperty As DependencyProperty =
        DependencyProperty.Register("IsSelected", GetType(Boolean), GetType(DesignerItem), New FrameworkPropertyMetadata(False))

    Public Property IsSelected As Boolean
        Get
            Return CBool(GetValue(IsSelectedProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(IsSelectedProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The LayoutLib zone class name (e.g. LZText) or the ReadOnly_ widget name.
    ''' </summary>
    Public Property ZoneTypeName As String = ""
    Public Property ZoneOpacity As Double = 1.0
    Public Property IsGroup As Boolean = False
    ''' <summary>
    ''' A custom zone holds its own DesignerCanvas of items inside its border.
    ''' </summary>
    Public Property CustomZone As Boolean = False
    Public Property MaintainRatio As Boolean = False
    ''' <summary>
    ''' Empty for an item on the layout itself, else the custom zone it belongs to.
    ''' </summary>
    Public Property ParentID As Guid = Guid.Empty
    Public Property ReadOnlyChild As Boolean = False
    Public Property AssignedInfoGrid As Grid

    Private mZoneData As Object
    Private mDragStart As Point

    Public Sub New(ByVal typeName As String, ByVal zoneData As Object)
        ZoneTypeName = typeName
        mZoneData = zoneData
        MinWidth = 10
        MinHeight = 10

        Dim zoneGrid As New Grid
        Dim zoneBorder As New Border
        zoneBorder.BorderBrush = Brushes.Gray
        zoneBorder.BorderThickness = New Thickness(1)
        zoneBorder.Background = Brushes.Transparent
        zoneGrid.Children.Add(zoneBorder)

        AssignedInfoGrid = New Grid
        AssignedInfoGrid.IsHitTestVisible = False
        Dim info As New TextBlock
        info.Margin = New Thickness(4)
        info.TextWrapping = TextWrapping.Wrap
        AssignedInfoGrid.Children.Add(info)
        zoneGrid.Children.Add(AssignedInfoGrid)
        Content = zoneGrid
        RefreshInfo()
    End Sub

    Public Function GetZoneData() As Object
        Return mZoneData
    End Function

    ''' <summary>
    ''' The info grid shows the zone's name and kind.
    ''' </summary>
    Public Sub RefreshInfo()
        Dim info As TextBlock = AssignedInfoGrid.Children.OfType(Of TextBlock)().FirstOrDefault()
        If TypeOf mZoneData Is LayoutLib.LayoutZone Then
            info.Text = CType(mZoneData, LayoutLib.LayoutZone).Name & vbCrLf & ZoneTypeName
        Else
            info.Text = ZoneTypeName
        End If
    End Sub

    Public Shared Function GetZoneBorder(ByVal di As DesignerItem) As Border
        Dim zoneGrid As Grid = TryCast(di.Content, Grid)
        If IsNothing(zoneGrid) Then
            Return Nothing
        End If
        Return zoneGrid.Children.OfType(Of Border)().FirstOrDefault()
    End Function

    Public Sub SetZoneBackground(ByVal source As DesignerItem)
        GetZoneBorder(Me).Background = GetZoneBorder(source).Background
    End Sub

    ''' <summary>
    ''' The canvas of a custom zone, or Nothing. detach takes it out of the border, so that it can
    ''' be placed elsewhere; SetChildCanvas puts it back.
    ''' </summary>
    Public Function GetChildCanvas(ByVal detach As Boolean) As DesignerCanvas
        Dim zoneBorder As Border = GetZoneBorder(Me)
        If IsNothing(zoneBorder) Then Return Nothing
        Dim dc As DesignerCanvas = TryCast(zoneBorder.Child, DesignerCanvas)
        If detach AndAlso Not IsNothing(dc) Then
            zoneBorder.Child = Nothing
        End If
        Return dc
    End Function

    Public Sub SetChildCanvas(ByVal dc As DesignerCanvas)
        GetZoneBorder(Me).Child = dc
    End Sub

    Protected Overrides Sub OnMouseLeftButtonDown(ByVal e As MouseButtonEventArgs)
        MyBase.OnMouseLeftButtonDown(e)
        Dim ownerCanvas As DesignerCanvas = TryCast(VisualTreeHelper.GetParent(Me), DesignerCanvas)
        ' A press on a resize thumb is the thumb's own drag.
        Dim onThumb As Boolean = Not IsNothing(FindAncestorOrSelf(Of Primitives.Thumb)(TryCast(e.OriginalSource, DependencyObject)))
        If IsNothing(ownerCanvas) OrElse ReadOnlyChild OrElse onThumb Then
            Return
        End If

        ' Ctrl+click adds to or takes from the selection; a plain click on an unselected item
        ' selects it alone.
        If (Keyboard.Modifiers And ModifierKeys.Control) <> 0 Then
            If IsSelected Then
                ownerCanvas.SelectionService.RemoveFromSelection(Me)
            Else
                ownerCanvas.SelectionService.AddToSelection(Me)
            End If
        ElseIf Not IsSelected Then
            ownerCanvas.SelectionService.SelectItem(Me)
        End If

        mDragStart = e.GetPosition(ownerCanvas)
        CaptureMouse()
        ownerCanvas.Focus()
        MainWindow.XYCoordDisplaySet(Canvas.GetLeft(Me), Canvas.GetTop(Me))
        MainWindow.WidthHeightDisplaySet(Width, Height)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Moves the selected items by the mouse's travel, snapped to the grid when CF.SnapToGrid, and
    ''' held inside the canvas.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim ownerCanvas As DesignerCanvas = TryCast(VisualTreeHelper.GetParent(Me), DesignerCanvas)
        If Not IsMouseCaptured OrElse IsNothing(ownerCanvas) OrElse Not IsSelected Then
            Return
        End If

        Dim position As Point = e.GetPosition(ownerCanvas)
        Dim deltaX As Double = position.X - mDragStart.X
        Dim deltaY As Double = position.Y - mDragStart.Y
        Dim left As Double = Canvas.GetLeft(Me)
        Dim top As Double = Canvas.GetTop(Me)
        If ownerCanvas.CF.SnapToGrid Then
            deltaX = Math.Round((left + deltaX) / ownerCanvas.CF.GridWidth) * ownerCanvas.CF.GridWidth - left
            deltaY = Math.Round((top + deltaY) / ownerCanvas.CF.GridHeight) * ownerCanvas.CF.GridHeight - top
        End If

        Dim selectedItems As List(Of DesignerItem) = ownerCanvas.SelectionService.CurrentSelection
        For Each item As DesignerItem In selectedItems
            deltaX = Math.Min(Math.Max(deltaX, -Canvas.GetLeft(item)), ownerCanvas.ActualWidth - Canvas.GetLeft(item) - item.ActualWidth)
            deltaY = Math.Min(Math.Max(deltaY, -Canvas.GetTop(item)), ownerCanvas.ActualHeight - Canvas.GetTop(item) - item.ActualHeight)
        Next
        For Each item As DesignerItem In selectedItems
            Canvas.SetLeft(item, Canvas.GetLeft(item) + deltaX)
            Canvas.SetTop(item, Canvas.GetTop(item) + deltaY)
        Next

        ' The part of the travel not applied (snap, edge) stays pending.
        mDragStart = New Point(mDragStart.X + deltaX, mDragStart.Y + deltaY)
        MainWindow.XYCoordDisplaySet(Canvas.GetLeft(Me), Canvas.GetTop(Me))
        e.Handled = True
    End Sub

    Protected Overrides Sub OnMouseLeftButtonUp(ByVal e As MouseButtonEventArgs)
        MyBase.OnMouseLeftButtonUp(e)
        If IsMouseCaptured Then
            ReleaseMouseCapture()
        End If
    End Sub
End Class
