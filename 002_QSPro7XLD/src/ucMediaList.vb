Imports System.Windows.Forms
Imports System.Drawing
''' <summary>
''' Lists ucMediaItem controls top-down. The order of FlowLayoutPanel1.Controls is the display
''' order, and all moves and sorts work by reordering that collection.
''' </summary>
Public Class ucMediaList
    Private bCopyOnly As Boolean
    Private bAllowDuplicates As Boolean
    Private bAllowDropToSelf As Boolean
    Private bAllowDrop As Boolean
    Private LastSelectedItem As ucMediaItem
    Private bAutoSort As Boolean

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        FlowLayoutPanel1.Tag = Me
    End Sub
    <System.ComponentModel.Browsable(True)> _
     <System.ComponentModel.Description("Only allow copy from this list, not move")> _
     <System.ComponentModel.DefaultValue(False)> _
     Public Property CopyOnly() As Boolean
        Get
            Return bCopyOnly
        End Get
        Set(ByVal value As Boolean)
            bCopyOnly = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
       <System.ComponentModel.Description("Allow duplicate items in list")> _
       <System.ComponentModel.DefaultValue(False)> _
       Public Property AllowDuplicates() As Boolean
        Get
            Return bAllowDuplicates
        End Get
        Set(ByVal value As Boolean)
            bAllowDuplicates = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
      <System.ComponentModel.Description("Allow resorting of items")> _
      <System.ComponentModel.DefaultValue(False)> _
      Public Property AllowDropFromSelf() As Boolean
        Get
            Return bAllowDropToSelf
        End Get
        Set(ByVal value As Boolean)
            bAllowDropToSelf = value
            FlowLayoutPanel1.AllowDrop = value OrElse bAllowDrop
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
         <System.ComponentModel.Description("Allow drop to list")> _
         <System.ComponentModel.DefaultValue(False)> _
         Public Property AllowDropFromOthers() As Boolean
        Get
            Return bAllowDrop
        End Get
        Set(ByVal value As Boolean)
            bAllowDrop = value
            ' Panel drag events fire only while AllowDrop is set, so the panel accepts drops while
            ' this switch or AllowDropFromSelf is on.
            FlowLayoutPanel1.AllowDrop = value OrElse bAllowDropToSelf
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
         <System.ComponentModel.Description("Allow sort the list after drop")> _
         <System.ComponentModel.DefaultValue(False)> _
         Public Property AutoSort() As Boolean
        Get
            Return bAutoSort
        End Get
        Set(ByVal value As Boolean)
            bAutoSort = value
        End Set
    End Property

    Private Sub FlowLayoutPanel1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FlowLayoutPanel1.DragDrop
        DoMediaPanelDragDrop(sender, e)
    End Sub

    Private Sub FlowLayoutPanel1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FlowLayoutPanel1.DragEnter
        DoMediaPanelDragEnter(sender, e)
    End Sub

    Private Sub FlowLayoutPanel1_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.DragLeave
        DoMediaPanelDragLeave(sender, e)
    End Sub

    Private Sub FlowLayoutPanel1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FlowLayoutPanel1.DragOver

    End Sub
    ''' <summary>
    ''' sourceFLP is compared by reference to tell a reorder from a drop out of another list. items
    ''' holds either the dragged item itself or clones.
    ''' </summary>
    Public Class DragDropData
        Public sourceFLP As FlowLayoutPanel
        ''' <summary>
        ''' these are the selected items that were dragged and dropped
        ''' they will be temporary in this object but they were cloned from the real list
        ''' </summary>
        ''' <remarks></remarks>
        Public items As List(Of ucMediaItem)
    End Class

    ''' <summary>
    ''' Leaves the effect at its default for any data that is not DragDropData. That keeps outside
    ''' drops from ever reaching DragDrop.
    ''' </summary>
    Private Sub DoMediaPanelDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim mp As FlowLayoutPanel = sender
        If e.Data.GetDataPresent(GetType(DragDropData)) Then
            '' if we are dragging something
            '' we default to Nothing
            e.Effect = DragDropEffects.None
            ''determine if the drag our own control into ourselves or not
            If Object.ReferenceEquals(CType(e.Data.GetData(GetType(DragDropData)), DragDropData).sourceFLP, mp) Then
                '' this is like a drop into ourselves
                If Me.AllowDropFromSelf Then
                    e.Effect = DragDropEffects.Copy
                Else
                    '' same control and we do not allow drop into ourselves?
                    '' disable the drop
                    e.Effect = DragDropEffects.None
                End If
            Else
                ''determine if the drag is coming from another source of from outside
                If Me.AllowDropFromOthers Then
                    e.Effect = DragDropEffects.Copy
                End If
            End If
        End If
    End Sub
    Private Sub DoMediaPanelDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Only reached after DragEnter set a Copy effect, which needs DragDropData, so dataGot is
        ' set here.
        Dim dataGot As DragDropData = CType(e.Data.GetData(GetType(DragDropData)), DragDropData)
        Dim mp As FlowLayoutPanel = sender
        ''determine if the drag our own control into ourselves or not
        If Object.ReferenceEquals(dataGot.sourceFLP, mp) Then
            ''we are re-ordering ourselves
            If Me.AllowDropFromSelf Then
                ''get current drop position
                Dim dropPoint As Point = FlowLayoutPanel1.PointToClient(New Point(e.X, e.Y))
                ' indexFrom is the first selected item. indexTo is the first item whose bottom
                ' edge lies below the drop point.
                Dim indexFrom As Integer = -1
                Dim indexTo As Integer = -1
                Dim bFoundInside As Boolean = False
                For i As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
                    Dim _mediaItem As ucMediaItem = FlowLayoutPanel1.Controls.Item(i)
                    If indexFrom = -1 Then
                        If _mediaItem.Selected Then
                            indexFrom = i
                        End If
                    End If
                    If indexTo = -1 Then
                        If dropPoint.Y < (_mediaItem.Location.Y + _mediaItem.Size.Height) Then
                            indexTo = i
                            ' A point above the item's top means the drop landed in the margin gap
                            ' before it.
                            If dropPoint.Y < _mediaItem.Location.Y Then
                                ''the drop point is in between two items
                                bFoundInside = True
                            End If
                        End If
                    End If
                    If indexFrom <> -1 AndAlso indexTo <> -1 Then
                        Exit For
                    End If
                Next
                ' Only the first selected item sets the distance. MoveUp and MoveDown then shift
                ' every selected item by that many slots.
                If indexFrom <> -1 Then
                    ''found at least one item selected
                    If indexTo = -1 Then
                        ''no matched drop point, so this means drop at the end
                        indexTo = FlowLayoutPanel1.Controls.Count
                    End If
                    If indexFrom <> indexTo Then
                        ' Moving up: first selected at 3, drop on item 1, so MoveUp(2) puts it at
                        ' 1.
                        If indexFrom = Math.Max(indexFrom, indexTo) Then
                            '' start down
                            ''   a   start 3
                            ''   b   1
                            ''   c   1
                            ''   d   1 (drop 1) --> "d"=3 "a"=0 = movedown(3)  ' they do not count themselves
                            Me.MoveUp(indexFrom - indexTo)
                        Else
                            '' start up
                            ''   d   4 (drop 1) --> "a" = 1
                            ''   c/b
                            ''   e   
                            ''   f   start 0
                            ''               "f"=0  "a"=1 = movedown(1)
                            ''   g               
                            ''   h   
                            ''   i
                            If bFoundInside Then
                                ''drop in between points
                                ''
                                ''   a   start 0 (drop "b")
                                Me.MoveDown(indexTo - indexFrom - 1)
                            Else
                                ' Moving down: selected at 0, drop on item 2, so MoveDown(2).
                                ' Dropping in the gap above item 2 gives MoveDown(1). A drop past
                                ' the end uses Count, and MoveDown stops at the last slot.
                                Me.MoveDown(indexTo - indexFrom)
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ''we have a selection from another control
            Me.UnSelectAll()
            ' The incoming items become the only selection, so the positioning below finds the
            ' first of them as indexFrom.
            For Each mi As ucMediaItem In dataGot.items
                If Me.AllowDuplicates Then
                    sender.Controls.Add(mi)
                    mi.Selected = True
                    SaveAsLastSelection(mi)
                Else
                    ''test for duplicates
                    Dim bAdd As Boolean = True
                    ' Also compares against items added earlier in this same drop. A rejected item
                    ' in move mode is never added, so it stays in its source panel.
                    For Each mf As ucMediaItem In sender.Controls
                        If mf.IsSameMedia(mi) Then
                            ''no need to add because the file is already there
                            bAdd = False
                            Exit For
                        End If
                    Next
                    If bAdd Then
                        sender.Controls.Add(mi)
                        mi.Selected = True
                        SaveAsLastSelection(mi)
                    End If
                End If
            Next
            ' Without AutoSort the new items, appended at the end, are moved up to the drop point
            ' by the same rule as a reorder. If every item was a duplicate nothing is selected and
            ' nothing moves.
            If AutoSort = True Then
                SortbyLabel()
            Else
                ''get current drop position
                Dim dropPoint As Point = FlowLayoutPanel1.PointToClient(New Point(e.X, e.Y))
                Dim indexFrom As Integer = -1
                Dim indexTo As Integer = -1
                Dim bFoundInside As Boolean = False
                For i As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
                    Dim _mediaItem As ucMediaItem = FlowLayoutPanel1.Controls.Item(i)
                    If indexFrom = -1 Then
                        If _mediaItem.Selected Then
                            indexFrom = i
                        End If
                    End If
                    If indexTo = -1 Then
                        If dropPoint.Y < (_mediaItem.Location.Y + _mediaItem.Size.Height) Then
                            indexTo = i
                            If dropPoint.Y < _mediaItem.Location.Y Then
                                ''the drop point is in between two items
                                bFoundInside = True
                            End If
                        End If
                    End If
                    If indexFrom <> -1 AndAlso indexTo <> -1 Then
                        Exit For
                    End If
                Next
                If indexFrom <> -1 Then
                    ''found at least one item selected
                    If indexTo = -1 Then
                        ''no matched drop point, so this means drop at the end
                        indexTo = FlowLayoutPanel1.Controls.Count
                    End If
                    If indexFrom <> indexTo Then
                        If indexFrom = Math.Max(indexFrom, indexTo) Then
                            '' start down
                            ''   a   start 3
                            ''   b   1
                            ''   c   1
                            ''   d   1 (drop 1) --> "d"=3 "a"=0 = movedown(3)  ' they do not count themselves
                            Me.MoveUp(indexFrom - indexTo)
                        Else
                            '' start up
                            ''   d   4 (drop 1) --> "a" = 1
                            ''   c/b
                            ''   e   
                            ''   f   start 0
                            ''               "f"=0  "a"=1 = movedown(1)
                            ''   g               
                            ''   h   
                            ''   i
                            If bFoundInside Then
                                ''drop in between points
                                ''
                                ''   a   start 0 (drop "b")
                                Me.MoveDown(indexTo - indexFrom - 1)
                            Else
                                Me.MoveDown(indexTo - indexFrom)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub DoMediaPanelDragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' No duplicate check here, unlike AddMultipleMediaItems.
    ''' </summary>
    Public Sub AddMediaRange(ByVal mia() As ucMediaItem)
        Me.FlowLayoutPanel1.Controls.AddRange(mia)
        If AutoSort = True Then
            SortbyLabel()
        End If
    End Sub
    Public Sub AddMediaItem(ByVal mi As ucMediaItem)
        Me.FlowLayoutPanel1.Controls.Add(mi)
        If AutoSort = True Then
            SortbyLabel()
        End If
    End Sub
    Public Sub Clear()
        Me.FlowLayoutPanel1.Controls.Clear()
    End Sub
    ''' <summary>
    ''' if any of the items in the flow panel is the LastSelectedItem then all other items will be selected.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub ShiftDownSelect(ByVal mi As ucMediaItem)
        If LastSelectedItem Is Nothing OrElse Object.ReferenceEquals(LastSelectedItem, mi) Then
            SelectOne(mi)
        Else
            '' we need to decide if the direction is up or down
            Dim bDown As Boolean = False
            ' Whichever of anchor or mi comes first in display order sets the walk direction.
            For Each _mediaItem As ucMediaItem In FlowLayoutPanel1.Controls
                If Object.ReferenceEquals(LastSelectedItem, _mediaItem) Then
                    '' the last selected comes before the clicked one (direction = top down)
                    bDown = True
                    Exit For
                ElseIf Object.ReferenceEquals(mi, _mediaItem) Then
                    '' the current clicked one comes before the last selected item
                    '' it must be going top up
                    bDown = False
                    Exit For
                End If
            Next
            Dim StartSelect As Boolean = False
            If bDown Then
                For Each _mediaItem As ucMediaItem In FlowLayoutPanel1.Controls
                    _mediaItem.Selected = False
                    If Object.ReferenceEquals(LastSelectedItem, _mediaItem) Then
                        StartSelect = True
                    ElseIf Object.ReferenceEquals(mi, _mediaItem) Then
                        StartSelect = False
                        _mediaItem.Selected = True
                    End If
                    If StartSelect Then
                        _mediaItem.Selected = True
                    End If
                    _mediaItem.Refresh()
                Next
            Else
                ' Walking bottom-up selects from the anchor up to and including mi.
                For i As Integer = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
                    Dim _mediaItem As ucMediaItem = FlowLayoutPanel1.Controls.Item(i)
                    _mediaItem.Selected = False
                    If Object.ReferenceEquals(LastSelectedItem, _mediaItem) Then
                        StartSelect = True
                    ElseIf Object.ReferenceEquals(mi, _mediaItem) Then
                        StartSelect = False
                        _mediaItem.Selected = True
                    End If
                    If StartSelect Then
                        _mediaItem.Selected = True
                    End If
                    _mediaItem.Refresh()
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Goes through SetUnSelected so the shift anchor is dropped as well.
    ''' </summary>
    Public Sub UnSelectAll()
        For Each _mediaItem As ucMediaItem In FlowLayoutPanel1.Controls
            SetUnSelected(_mediaItem)
        Next
    End Sub
    ''' <summary>
    ''' Leaves the shift anchor unchanged and does not repaint the items.
    ''' </summary>
    Public Sub SelectAll()
        For Each _mediaItem As ucMediaItem In FlowLayoutPanel1.Controls
            _mediaItem.Selected = True
        Next
    End Sub
    Public Sub SelectOne(ByVal mi As ucMediaItem)
        Me.UnSelectAll()
        mi.Selected = True
        Me.SaveAsLastSelection(mi)
    End Sub
    ''' <summary>
    ''' Only adds to the selection and never toggles an item off. The item becomes the new shift
    ''' anchor.
    ''' </summary>
    Public Sub ControlKeySelect(ByVal mi As ucMediaItem)
        mi.Selected = True
        Me.SaveAsLastSelection(mi)
    End Sub
    Public Sub SaveAsLastSelection(ByVal mi As ucMediaItem)
        Me.LastSelectedItem = mi
    End Sub
    Public Sub SetUnSelected(ByVal mi As ucMediaItem)
        mi.Selected = False
        If Object.ReferenceEquals(mi, LastSelectedItem) Then
            LastSelectedItem = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Clones come back in display order and unselected.
    ''' </summary>
    Public Function ClonedSelectedItems() As List(Of ucMediaItem)
        Dim mia As New List(Of ucMediaItem)
        For Each _mediaItem As ucMediaItem In FlowLayoutPanel1.Controls
            If _mediaItem.Selected Then
                mia.Add(_mediaItem.Clone)
            End If
        Next
        Return mia
    End Function
    Public Function SelectedItems() As List(Of ucMediaItem)
        Dim mia As New List(Of ucMediaItem)
        For Each _mediaItem As ucMediaItem In FlowLayoutPanel1.Controls
            If _mediaItem.Selected Then
                mia.Add(_mediaItem)
            End If
        Next
        Return mia
    End Function

    Private Sub FlowLayoutPanel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.Click
        UnSelectAll()
    End Sub
    ''' <summary>
    ''' Each pass swaps every selected item with the one above it. Going top-down means a moved item
    ''' is never visited twice in one pass. The item at index 0 stays put.
    ''' </summary>
    Public Sub MoveUp(ByVal moveCount As Integer)
        For j As Integer = 1 To moveCount
            For i As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
                Dim mi As ucMediaItem = FlowLayoutPanel1.Controls.Item(i)
                If mi.Selected Then
                    If i <> 0 Then
                        '' a b
                        '' b a
                        Dim mi1 As ucMediaItem = FlowLayoutPanel1.Controls.Item(i - 1)
                        Dim mi2 As ucMediaItem = FlowLayoutPanel1.Controls.Item(i)
                        FlowLayoutPanel1.Controls.SetChildIndex(mi1, i)
                        FlowLayoutPanel1.Controls.SetChildIndex(mi2, i - 1)
                    End If
                End If
            Next
        Next
    End Sub
    Public Sub MoveDown(ByVal moveCount As Integer)
        For j As Integer = 1 To moveCount
            ' Bottom-up for the same reason: a moved item lands on an index already passed.
            For i As Integer = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
                Dim mi As ucMediaItem = FlowLayoutPanel1.Controls.Item(i)
                If mi.Selected Then
                    If i <> FlowLayoutPanel1.Controls.Count - 1 Then
                        '' a b
                        '' b a
                        Dim mi1 As ucMediaItem = FlowLayoutPanel1.Controls.Item(i + 1)
                        Dim mi2 As ucMediaItem = FlowLayoutPanel1.Controls.Item(i)
                        FlowLayoutPanel1.Controls.SetChildIndex(mi1, i)
                        FlowLayoutPanel1.Controls.SetChildIndex(mi2, i + 1)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Adjacent swaps only on a strict, case-insensitive "less than", so equal names keep their
    ''' order. Each outer pass brings the smallest remaining name to slot i. For example "b", "A",
    ''' "c" becomes "A", "b", "c".
    ''' </summary>
    Public Sub SortASC()
        'sort ascending by file name
        For i As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
            For j As Integer = FlowLayoutPanel1.Controls.Count - 1 To i + 1 Step -1
                Dim mi1 As ucMediaItem = FlowLayoutPanel1.Controls.Item(j - 1)
                Dim mi2 As ucMediaItem = FlowLayoutPanel1.Controls.Item(j)
                Select Case String.Compare(mi2.lblFileName.Text, mi1.lblFileName.Text, True)
                    Case Is < 0
                        FlowLayoutPanel1.Controls.SetChildIndex(mi1, j)
                        FlowLayoutPanel1.Controls.SetChildIndex(mi2, j - 1)
                End Select
            Next
        Next
    End Sub
    ''' <summary>
    ''' Mirror of SortASC, swapping on "greater than".
    ''' </summary>
    Public Sub SortDESC()
        'sort descending by file name
        For i As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
            For j As Integer = FlowLayoutPanel1.Controls.Count - 1 To i + 1 Step -1
                Dim mi1 As ucMediaItem = FlowLayoutPanel1.Controls.Item(j - 1)
                Dim mi2 As ucMediaItem = FlowLayoutPanel1.Controls.Item(j)
                Select Case String.Compare(mi2.lblFileName.Text, mi1.lblFileName.Text, True)
                    Case Is > 0
                        FlowLayoutPanel1.Controls.SetChildIndex(mi1, j)
                        FlowLayoutPanel1.Controls.SetChildIndex(mi2, j - 1)
                End Select
            Next
        Next
    End Sub
    ''' <summary>
    ''' Always ascending. This is what AutoSort uses.
    ''' </summary>
    Public Sub SortbyLabel()
        SortASC()
    End Sub
    ''' <summary>
    ''' adds mutiple media items is won;t bothet to update, we will refresh it all at once when we ar e done
    ''' </summary>
    ''' <param name="items"></param>
    ''' <remarks></remarks>
    Public Sub AddMultipleMediaItems(ByVal items As List(Of ucMediaItem))
        ''test for duplicates
        For Each mi As ucMediaItem In items
            If Me.AllowDuplicates Then
                Me.FlowLayoutPanel1.Controls.Add(mi)
            Else
                Dim bAdd As Boolean = True
                For Each mf As ucMediaItem In Me.FlowLayoutPanel1.Controls
                    If mf.IsSameMedia(mi) Then
                        ''no need to add because the file is already there
                        bAdd = False
                        Exit For
                    End If
                Next
                If bAdd Then
                    Me.FlowLayoutPanel1.Controls.Add(mi)
                End If
            End If
        Next
    End Sub
End Class
