' Hosts ucExtendedMediaItem controls in FlowLayoutPanel1 and handles their selection,
' drag-and-drop and ordering. The panel's Controls collection is the list itself: child order is
' display order, and each item's Selected flag is the selection, which MoveUp, MoveDown and the
' sort methods rearrange through SetChildIndex. LastSelectedItem is the anchor for range
' selection; SelectOne, ControlKeySelect and drops set it, SetUnSelected clears it, and
' ShiftDownSelect reads it. A drag carries a DragDropData. DragEnter decides from the self/others
' switches whether a drop is accepted. DragDrop then either reorders the selected block within
' this list, or adds the incoming items, selects them and either sorts or moves them to the drop
' point.
Imports System.ComponentModel

Public Class ucExtendedMediaList

    ''' <summary>
    ''' Payload of a drag between lists. sourceFLP is compared by reference with the panel being
    ''' dropped on to tell a reorder within one list from a transfer, and items are the controls
    ''' added to the target on a transfer.
    ''' </summary>
    Public Class DragDropData
        Public sourceFLP As FlowLayoutPanel
        Public items As List(Of ucExtendedMediaItem)
    End Class

    Private bCopyOnly As Boolean = False
    Private bAllowDuplicates As Boolean = False
    Private bAllowDropToSelf As Boolean = False
    Private bAllowDrop As Boolean = False

    ''' <summary>
    ''' Anchor for shift range selection. SetUnSelected resets it to Nothing when that item is
    ''' unselected, so UnSelectAll always clears it.
    ''' </summary>
    Private LastSelectedItem As ucExtendedMediaItem ' used for multiselect only

    Private bAutoSort As Boolean = False
    Private bMultiSelect As Boolean = False

    ''' <summary>
    ''' Storing the owner in the panel's Tag lets code that holds only the panel, such as a
    ''' DragDropData.sourceFLP, get back to this list.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FlowLayoutPanel1.Tag = Me
    End Sub

    ''' <summary>
    ''' DefaultValue(False) matches the field initializer, so the designer writes the property into
    ''' form code only when it is set to True.
    ''' </summary>
    <Browsable(True), _
    Description("Only allow copy from this list, not move"), _
    DefaultValue(False)> _
    Public Property CopyOnly() As Boolean
        Get
            Return bCopyOnly
        End Get
        Set(ByVal value As Boolean)
            bCopyOnly = value
        End Set
    End Property

    <Browsable(True), _
    Description("Allow duplicate items in list"), _
    DefaultValue(False)> _
    Public Property AllowDuplicates() As Boolean
        Get
            Return bAllowDuplicates
        End Get
        Set(ByVal value As Boolean)
            bAllowDuplicates = value
        End Set
    End Property

    <Browsable(True), _
    Description("Allow resorting of items"), _
    DefaultValue(False)> _
    Public Property AllowDropFromSelf() As Boolean
        Get
            Return bAllowDropToSelf
        End Get
        Set(ByVal value As Boolean)
            bAllowDropToSelf = value
            ' The panel accepts drops while either switch is on; it stops accepting only when both
            ' are False.
            FlowLayoutPanel1.AllowDrop = value OrElse bAllowDrop
        End Set
    End Property

    <Browsable(True), _
    Description("Allow drop to list"), _
    DefaultValue(False)> _
    Public Property AllowDropFromOthers() As Boolean
        Get
            Return bAllowDrop
        End Get
        Set(ByVal value As Boolean)
            bAllowDrop = value
            ' The panel raises drag events only when its own AllowDrop is True, so it is set while
            ' this switch or AllowDropFromSelf is on.
            FlowLayoutPanel1.AllowDrop = value OrElse bAllowDropToSelf
        End Set
    End Property

    <Browsable(True), _
    Description("Allow sort the list after drop"), _
    DefaultValue(False)> _
    Public Property AutoSort() As Boolean
        Get
            Return bAutoSort
        End Get
        Set(ByVal value As Boolean)
            bAutoSort = value
        End Set
    End Property

    <Browsable(True), _
    Description("Enable multiple selected items"), _
    DefaultValue(False)> _
    Public Property MultiSelect() As Boolean
        Get
            Return bMultiSelect
        End Get
        Set(ByVal value As Boolean)
            bMultiSelect = value
        End Set
    End Property

#Region "Drag Drop Concern Events"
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

    Private Sub DoMediaPanelDragEnter(ByVal sender As Object, ByVal e As DragEventArgs)
        Dim flp As FlowLayoutPanel
        flp = sender
        If e.Data.GetDataPresent(GetType(DragDropData)) = True Then ' THEN YOU ALLOW IT to be dropped into the control ELSE dragdrop = NOTHING
            ' Refuse by default, so that a drop from another list while AllowDropFromOthers is off
            ' keeps the effect None.
            e.Effect = DragDropEffects.None
            Dim drop_dd As DragDropData = e.Data.GetData(GetType(DragDropData))

            ' The same panel instance that started the drag means this is a reorder within the
            ' list, not a transfer.
            If ReferenceEquals(drop_dd.sourceFLP, flp) Then
                'show drop within it-self
                If AllowDropFromSelf Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.None
                End If
            Else
                If AllowDropFromOthers Then
                    e.Effect = DragDropEffects.Copy
                End If
            End If
        Else
            ' we only accept what we expect
        End If
    End Sub

    '--

    Private Sub DoMediaPanelDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' DragEnter grants an effect only when DragDropData is present, so the drop handler reads
        ' it directly.
        Dim dd As DragDropData = e.Data.GetData(GetType(DragDropData))
        Dim targetFlp As FlowLayoutPanel
        targetFlp = sender

        If ReferenceEquals(dd.sourceFLP, targetFlp) Then
            'show drop within it-self
            If AllowDropFromSelf Then
                ' TO WORK OUT MOVE UP OR DOWN, MOVE WHICH ITEMS UP OR DOWN

                ' Move SELECTED ITEMS UP
                ' BASED ON CURRENTLY SELECTED ITEMS
                ' FIND FIRST SELECTED ITEM
                Dim screenPoint As Point = FlowLayoutPanel1.PointToClient(New Point(e.X, e.Y))
                ' A single scan finds two indexes: index_firstMove is the first selected item, and
                ' index_dropAt is the first item whose bottom edge lies below the drop point. The
                ' scan stops once both are known.
                Dim index_firstMove As Integer = -1
                Dim index_dropAt As Integer = -1
                ' Set when the drop point lies above the top of the item found at index_dropAt,
                ' for example in the gap between rows; the downward move is then one step shorter.
                Dim iDropAtBelow As Boolean = False

                For c = 0 To FlowLayoutPanel1.Controls.Count - 1
                    Dim mi As ucExtendedMediaItem = FlowLayoutPanel1.Controls(c)
                    If index_firstMove = -1 Then
                        If mi.Selected Then
                            index_firstMove = c
                        End If
                    End If
                    If index_dropAt = -1 Then
                        ' Only Y is compared, so the drop row is found by height alone. Example
                        ' with 40-pixel items at Y 0, 40, 80 and 120: a drop at Y 50 gives
                        ' index_dropAt 1.
                        If screenPoint.Y < mi.Location.Y + mi.Size.Height Then
                            index_dropAt = c

                            If screenPoint.Y < mi.Location.Y Then

                                iDropAtBelow = True
                            End If
                        End If
                    End If

                    If index_firstMove <> -1 AndAlso index_dropAt <> -1 Then
                        Exit For
                    End If
                Next

                ' With no selected item there is nothing to move. A drop below every item leaves
                ' index_dropAt at -1, so it is set to Count and the block moves to the end.
                If index_firstMove <> -1 Then
                    If index_dropAt = -1 Then
                        index_dropAt = FlowLayoutPanel1.Controls.Count
                    End If
                    If index_firstMove <> index_dropAt Then
                        ' The first selected item lies after the drop row, so the block moves up
                        ' by the difference. Example: selected at 3 and drop at 1 gives MoveUp(2),
                        ' and the item ends at index 1.
                        If index_firstMove = Math.Max(index_firstMove, index_dropAt) Then
                            Call MoveUp(index_firstMove - index_dropAt)
                            Exit Sub
                        Else
                            ' Moving down, the step count is the gap, reduced by one when the
                            ' point sat above the target row. Example: selected at 0 and drop at 2
                            ' gives MoveDown(2); with iDropAtBelow set it gives MoveDown(1).
                            If iDropAtBelow Then
                                Call MoveDown(index_dropAt - index_firstMove - 1)
                            Else
                                Call MoveDown(index_dropAt - index_firstMove)
                            End If
                            Exit Sub
                        End If
                    Else
                        ' DON"T DO ANYTHING
                    End If
                Else
                    ' DON"T DO ANYTHING
                End If
            Else
                ' DON"T DO ANYTHING IF DRAG DROP FROM ITSELF IS NOT ALLOWED
            End If
        Else
            ' Clearing the selection first means only the items added below end up selected, so
            ' the repositioning code further down moves exactly those.
            UnSelectAll()
            ' Adding a control to this panel's Controls collection takes it out of any panel it
            ' still belongs to, so an item that is not a copy leaves the source list.
            For Each mi In dd.items
                If AllowDuplicates Then
                    targetFlp.Controls.Add(mi)
                    mi.Selected = True
                    SaveAsLastSelection(mi) ' THIS IS FOR MULTIPLE SELECT
                Else
                    Dim canAdd As Boolean = True ' if no duplicates
                    ' The duplicate test also sees items added earlier in this same loop, because
                    ' they are already children of targetFlp.
                    For Each child_mi As ucExtendedMediaItem In targetFlp.Controls
                        If child_mi.IsSameMedia(mi) Then
                            canAdd = False
                            Exit For ' no need continue, already duplicated
                        End If
                    Next
                    If canAdd Then
                        targetFlp.Controls.Add(mi)
                        mi.Selected = True
                        SaveAsLastSelection(mi)
                    End If
                End If
            Next
            ' AutoSort replaces positioning by drop point. Without it, the added items sit at the
            ' end of the collection and are then moved as a block to where the drop happened.
            If AutoSort Then
                ' SORT BY FILE NAME (from label) at asc
                SortbyLabel()
            Else
                ' move the newly selected items to the drop @
                ' BASED ON CURRENTLY SELECTED ITEMS
                ' FIND FIRST SELECTED ITEM
                Dim screenPoint As Point = FlowLayoutPanel1.PointToClient(New Point(e.X, e.Y))
                Dim index_firstMove As Integer = -1
                Dim index_dropAt As Integer = -1
                Dim iDropAtBelow As Boolean = False

                ' Same scan as for a reorder within the list. If every incoming item was a
                ' duplicate, nothing is selected, index_firstMove stays -1 and nothing moves.
                For c = 0 To FlowLayoutPanel1.Controls.Count - 1
                    Dim mi As ucExtendedMediaItem = FlowLayoutPanel1.Controls(c)
                    If index_firstMove = -1 Then
                        If mi.Selected Then
                            index_firstMove = c
                        End If
                    End If
                    If index_dropAt = -1 Then
                        If screenPoint.Y < mi.Location.Y + mi.Size.Height Then
                            index_dropAt = c

                            If screenPoint.Y < mi.Location.Y Then
                                iDropAtBelow = True
                            End If
                        End If
                    End If

                    If index_firstMove <> -1 AndAlso index_dropAt <> -1 Then
                        Exit For
                    End If
                Next

                If index_firstMove <> -1 Then
                    If index_dropAt = -1 Then
                        index_dropAt = FlowLayoutPanel1.Controls.Count
                    End If
                    If index_firstMove <> index_dropAt Then
                        If index_firstMove = Math.Max(index_firstMove, index_dropAt) Then
                            Call MoveUp(index_firstMove - index_dropAt)
                            Exit Sub
                        Else
                            If iDropAtBelow Then
                                Call MoveDown(index_dropAt - index_firstMove - 1)
                            Else
                                Call MoveDown(index_dropAt - index_firstMove)
                            End If
                            Exit Sub
                        End If
                    Else
                        ' DON"T DO ANYTHING
                    End If
                Else
                    ' DON"T DO ANYTHING
                End If
            End If

        End If
    End Sub

    Private Sub DoMediaPanelDragLeave(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

#End Region

    Public Sub AddMediaItem(ByVal mi As ucExtendedMediaItem)
        ' Controls.Add appends, so without AutoSort a new item always goes to the end of the list.
        FlowLayoutPanel1.Controls.Add(mi)
        If AutoSort Then
            ' SORT BY FILE NAME (from label) at asc
            SortbyLabel()
        End If
    End Sub

    Public Sub Clear()
        ' LastSelectedItem is not reset here.
        FlowLayoutPanel1.Controls.Clear()
    End Sub

    ''' <summary>
    ''' Selects the contiguous range between the anchor and mi, inclusive, and clears everything
    ''' else. The anchor is left unchanged, so repeated shift-clicks all extend from the same item.
    ''' </summary>
    Public Sub ShiftDownSelect(ByVal mi As ucExtendedMediaItem)
        ' With no anchor, or a shift-click on the anchor itself, this reduces to a plain single
        ' selection that also sets the anchor.
        If (LastSelectedItem Is Nothing) OrElse ReferenceEquals(LastSelectedItem, mi) Then
            ' first time as well
            SelectOne(mi)
            Exit Sub
        End If

        ' First, Is the last selected item earlier or later than current selected item
        Dim bIsEarlier As Boolean = False
        ' Whichever of the anchor and mi comes first in child order decides the scan direction. If
        ' the anchor is no longer in the panel, mi is met first and the backward pass runs.
        For Each itm As ucExtendedMediaItem In FlowLayoutPanel1.Controls
            If ReferenceEquals(LastSelectedItem, itm) Then
                bIsEarlier = True
                Exit For
            ElseIf ReferenceEquals(mi, itm) Then
                bIsEarlier = False
                Exit For
            End If
        Next
        Dim bstartSelect As Boolean = False
        If bIsEarlier Then
            ' Forward pass: every item is cleared, then selection turns on at the anchor and off
            ' after mi. Example with five items, anchor 1 and click 3: items 1, 2 and 3 end
            ' selected.
            For Each itm As ucExtendedMediaItem In FlowLayoutPanel1.Controls
                itm.Selected = False
                If ReferenceEquals(LastSelectedItem, itm) Then
                    bstartSelect = True
                ElseIf ReferenceEquals(mi, itm) Then
                    bstartSelect = False
                    itm.Selected = True
                End If
                If bstartSelect Then itm.Selected = True
                itm.Refresh()
            Next
        Else
            ' Backward pass, mirroring the forward one from the last index down. If the anchor is
            ' never met, only mi ends up selected.
            For c = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
                Dim itm As ucExtendedMediaItem = FlowLayoutPanel1.Controls(c)
                itm.Selected = False
                If ReferenceEquals(LastSelectedItem, itm) Then
                    bstartSelect = True
                ElseIf ReferenceEquals(mi, itm) Then
                    bstartSelect = False
                    itm.Selected = True
                End If
                If bstartSelect Then itm.Selected = True
                ' Each item is repainted straight away so the new selection state shows.
                itm.Refresh()
            Next
        End If
    End Sub

    Public Sub UnSelectAll()
        For Each mi As ucExtendedMediaItem In FlowLayoutPanel1.Controls
            SetUnSelected(mi)
        Next
    End Sub

    Public Sub SelectAll()
        ' Does not touch LastSelectedItem, so a later shift-click still uses the previous anchor.
        For Each mi As ucExtendedMediaItem In FlowLayoutPanel1.Controls
            mi.Selected = True
        Next
    End Sub

    Public Sub SelectOne(ByVal mi As ucExtendedMediaItem)
        UnSelectAll()
        mi.Selected = True
        SaveAsLastSelection(mi)
    End Sub

    ''' <summary>
    ''' Adds mi to the existing selection without clearing it and makes mi the new anchor.
    ''' </summary>
    Public Sub ControlKeySelect(ByVal mi As ucExtendedMediaItem)
        mi.Selected = True
        SaveAsLastSelection(mi)
    End Sub

    Public Sub SaveAsLastSelection(ByVal mi As ucExtendedMediaItem)
        LastSelectedItem = mi
    End Sub

    Public Sub SetUnSelected(ByVal mi As ucExtendedMediaItem)
        mi.Selected = False
        If ReferenceEquals(mi, LastSelectedItem) Then LastSelectedItem = Nothing
    End Sub
    ''' <summary>
    ''' Unlike a drop, items added here are neither selected nor sorted. The duplicate test also
    ''' sees items added earlier in the same call.
    ''' </summary>
    Public Sub AddMultipleMediaItems(ByVal items As List(Of ucExtendedMediaItem))
        For Each mi In items
            If AllowDuplicates Then
                FlowLayoutPanel1.Controls.Add(mi)
            Else
                Dim canAdd As Boolean = True ' if no duplicates
                For Each child_mi As ucExtendedMediaItem In FlowLayoutPanel1.Controls
                    If child_mi.IsSameMedia(mi) Then
                        canAdd = False
                        Exit For ' no need continue, already duplicated
                    End If
                Next
                If canAdd Then
                    FlowLayoutPanel1.Controls.Add(mi)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Uses the function name as the result variable. Returns Clone() of each selected item in
    ''' display order, or an empty list when nothing is selected.
    ''' </summary>
    Public Function ClonedSelectedItems() As List(Of ucExtendedMediaItem)
        ClonedSelectedItems = New List(Of ucExtendedMediaItem)
        For Each mi As ucExtendedMediaItem In FlowLayoutPanel1.Controls
            If mi.Selected Then
                ClonedSelectedItems.Add(mi.Clone())
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the selected controls themselves in display order, not copies, or an empty list when
    ''' nothing is selected.
    ''' </summary>
    Public Function SelectedItems() As List(Of ucExtendedMediaItem)
        SelectedItems = New List(Of ucExtendedMediaItem)
        For Each mi As ucExtendedMediaItem In FlowLayoutPanel1.Controls
            If mi.Selected Then
                SelectedItems.Add(mi)
            End If
        Next
    End Function

    ''' <summary>
    ''' The panel's Click is raised only for clicks on the panel's own area, so clicking the empty
    ''' space clears the selection.
    ''' </summary>
    Private Sub FlowLayoutPanel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.Click
        UnSelectAll()
    End Sub

    Public Sub MoveUp(ByVal moveCount As Integer)
        ' Each outer pass moves every selected item one place up. Scanning forward lets a run of
        ' adjacent selected items move together, because the unselected item each swap pushes down
        ' is not selected.
        For movec = 1 To moveCount
            ' do it for every selected item
            For c = 0 To FlowLayoutPanel1.Controls.Count - 1
                ' The item at index 0 is skipped. Every other selected item swaps with whatever
                ' sits directly above it, whether that item is selected or not.
                If DirectCast(FlowLayoutPanel1.Controls.Item(c), ucExtendedMediaItem).Selected = True AndAlso c <> 0 Then
                    ' SWITCH CONTROLS IN FLOW LAYOUT CONTROLS COLLECTION
                    Dim mi_up As ucExtendedMediaItem = FlowLayoutPanel1.Controls.Item(c - 1)
                    Dim mi_dn As ucExtendedMediaItem = FlowLayoutPanel1.Controls.Item(c)
                    ' Moving mi_up to c shifts mi_dn into c-1, so the two calls together swap the
                    ' neighbours.
                    FlowLayoutPanel1.Controls.SetChildIndex(mi_up, c) ' set up with index position of DN
                    FlowLayoutPanel1.Controls.SetChildIndex(mi_dn, c - 1) ' set DN with index position of UP 
                End If
            Next
        Next
    End Sub

    Public Sub MoveDown(ByVal moveCount As Integer)
        ' Mirror of MoveUp. Scanning from the last index down lets a run of adjacent selected
        ' items move down together, and the last index is skipped.
        For movec = 1 To moveCount
            ' do it for every selected item
            For c = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
                If DirectCast(FlowLayoutPanel1.Controls.Item(c), ucExtendedMediaItem).Selected Then
                    If c <> FlowLayoutPanel1.Controls.Count - 1 Then
                        ' SWITCH CONTROLS IN FLOW LAYOUT CONTROLS COLLECTION
                        Dim mi_up As ucExtendedMediaItem = FlowLayoutPanel1.Controls.Item(c + 1)
                        Dim mi_dn As ucExtendedMediaItem = FlowLayoutPanel1.Controls.Item(c)
                        FlowLayoutPanel1.Controls.SetChildIndex(mi_up, c) ' set up with index position of DN
                        FlowLayoutPanel1.Controls.SetChildIndex(mi_dn, c + 1) ' set DN with index position of UP 
                    End If
                End If
            Next
        Next
    End Sub

    Public Sub SortbyLabel()
        ' Selection-style sort. For each position v, every later item that compares lower is
        ' swapped into v, and mi_start tracks the current smallest. Example: "b", "C", "a" becomes
        ' "a", "C", "b" after v=0 and "a", "b", "C" after v=1.
        For v = 0 To FlowLayoutPanel1.Controls.Count - 2
            Dim mi_start As ucExtendedMediaItem = FlowLayoutPanel1.Controls.Item(v)
            For c = v + 1 To FlowLayoutPanel1.Controls.Count - 1
                Dim mi_compare As ucExtendedMediaItem = FlowLayoutPanel1.Controls.Item(c)

                ' String.Compare with True ignores case and uses the current culture's ordering.
                Dim iCompare As Integer = String.Compare(mi_compare.lblFileName.Text, mi_start.lblFileName.Text, True)
                If iCompare < 0 Then
                    ' swap the seq
                    FlowLayoutPanel1.Controls.SetChildIndex(mi_start, c) ' set up with index position of DN
                    FlowLayoutPanel1.Controls.SetChildIndex(mi_compare, v) ' set DN with index position of UP 
                    mi_start = mi_compare
                End If
            Next
        Next
    End Sub

    Public Sub SortASC()
        ' Same algorithm and comparison as SortbyLabel, so both give the same ascending order.
        For v = 0 To FlowLayoutPanel1.Controls.Count - 2
            Dim mi_start As ucExtendedMediaItem = FlowLayoutPanel1.Controls.Item(v)
            For c = v + 1 To FlowLayoutPanel1.Controls.Count - 1
                Dim mi_compare As ucExtendedMediaItem = FlowLayoutPanel1.Controls.Item(c)

                Dim iCompare As Integer = String.Compare(mi_compare.lblFileName.Text, mi_start.lblFileName.Text, True)
                If iCompare < 0 Then
                    ' swap the seq
                    FlowLayoutPanel1.Controls.SetChildIndex(mi_start, c) ' set up with index position of DN
                    FlowLayoutPanel1.Controls.SetChildIndex(mi_compare, v) ' set DN with index position of UP 
                    mi_start = mi_compare
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Descending variant: a later item is swapped forward when it compares higher, so the largest
    ''' label ends first.
    ''' </summary>
    Public Sub SortDESC()
        For v = 0 To FlowLayoutPanel1.Controls.Count - 2
            Dim mi_start As ucExtendedMediaItem = FlowLayoutPanel1.Controls.Item(v)
            For c = v + 1 To FlowLayoutPanel1.Controls.Count - 1
                Dim mi_compare As ucExtendedMediaItem = FlowLayoutPanel1.Controls.Item(c)

                Dim iCompare As Integer = String.Compare(mi_compare.lblFileName.Text, mi_start.lblFileName.Text, True)
                If iCompare > 0 Then
                    ' swap the seq
                    FlowLayoutPanel1.Controls.SetChildIndex(mi_start, c) ' set up with index position of DN
                    FlowLayoutPanel1.Controls.SetChildIndex(mi_compare, v) ' set DN with index position of UP 
                    mi_start = mi_compare
                End If
            Next
        Next

    End Sub
End Class
