''' <summary>
''' Shows and edits one weekday's list of DailyItem schedule entries in a grid. LoadItems must run
''' first: it creates the table and grid wrapper, connects the grid's edit, delete and copy events
''' to handlers here, and fills the table from the matching day list of a WLPSchedule2. Rows are
''' read into a DailyItem by RowToDailyItem and written back by SetScheduleRow, and each change ends
''' with AcceptChanges so no row is left pending. CopyTo and CopyFrom are only raised for a host to
''' handle, while GetDailyItemList and SetDailyItems let it move item lists in and out.
''' </summary>
Public Class UCDailyScheduleList

    ''' <summary>
    ''' Both fields stay Nothing until LoadItems runs, and every other member relies on them.
    ''' </summary>
    Dim mDT As DTDailySchedules
    Dim mDGV As DGVDailySchedules

    Public Event CopyTo(ByVal sender As UCDailyScheduleList)
    Public Event CopyFrom(ByVal sender As UCDailyScheduleList)

    Public Sub LoadItems(ByVal dayOfWeek As String, ByVal wlp As WLPSchedule2)
        Dim days As String() = New String() {"Sunday", "Monday", "Tuesday", _
                                             "Wednesday", "Thursday", "Friday", "Saturday"}

        mDT = New DTDailySchedules
        ' The wrapper binds DataGridView1 to mDT, and the handlers are attached before
        ' StartDataBinding is called.
        mDGV = New DGVDailySchedules(DataGridView1, mDT)
        mDGV.DGV.Dock = DockStyle.None
        AddHandler mDGV.EditEvent, AddressOf ScheduleEditEvent
        AddHandler mDGV.DeleteEvent, AddressOf ScheduleDeleteEvent
        AddHandler mDGV.CopyEvent, AddressOf ScheduleCopyEvent
        mDGV.StartDataBinding()

        lblDayOfWeek.Text = dayOfWeek

        If Not IsNothing(wlp) Then

            Dim index As Integer = -1
            Dim dis As List(Of DailyItem) = Nothing
            ' Lowercasing makes the match case-insensitive, so "Monday" and "MONDAY" both pick
            ' wlp.monday_items, while the label keeps the text exactly as passed.
            Select Case dayOfWeek.ToLower

                Case "sunday"
                    dis = wlp.sunday_items

                Case "monday"
                    dis = wlp.monday_items

                Case "tuesday"
                    dis = wlp.tuesday_items

                Case "wednesday"
                    dis = wlp.wednesday_items

                Case "thursday"
                    dis = wlp.thursday_items

                Case "friday"
                    dis = wlp.friday_items

                Case "saturday"
                    dis = wlp.saturday_items

            End Select

            If index = -1 Then
                index = 0
            End If

            ' Each item becomes one new row, added in the list's order.
            For Each di As DailyItem In dis
                Dim row As DataRow = mDT.Table.NewRow
                SetScheduleRow(row, di)
                mDT.Table.Rows.Add(row)
            Next
            ' Marks all loaded rows as unchanged so the table starts with no pending edits.
            mDT.Table.AcceptChanges()
        End If

    End Sub

    Private Sub ScheduleEditEvent(ByVal row As DataRow)
        Dim p As DailyItem = RowToDailyItem(row)
        ' The dialog fills dp, and the row is rewritten only on OK, so a cancel leaves the row as
        ' it was.
        Dim dp As New DailyItem
        Dim dr As DialogResult = DialogDailyItem.EditSchedule(p, dp)
        If dr = Windows.Forms.DialogResult.OK Then
            SetScheduleRow(row, dp)
            mDT.Table.AcceptChanges()
        End If
    End Sub

    Private Sub ScheduleDeleteEvent(ByVal row As DataRow)
        If CodeProject.Dialog.MsgBox.Show(mDGV.DGV, "Are you sure you want to delete the selected item(s)?", _
                                          "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            ' Because rows are already accepted, Delete marks the row Deleted and the following
            ' AcceptChanges removes it from the table.
            row.Delete()
            mDT.Table.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh DailyItem from the row's columns, passing Nothing as the third argument of
    ''' each GetData call.
    ''' </summary>
    Private Function RowToDailyItem(ByVal row As DataRow) As DailyItem
        Dim di As New DailyItem

        di.schedule_type = mDT.GetData(row, DTDailySchedules.cIndex.SCHEDULE_TYPE, Nothing)
        di.start_time = mDT.GetData(row, DTDailySchedules.cIndex.START_TIME, Nothing)
        di.playlist_name = mDT.GetData(row, DTDailySchedules.cIndex.PLAYLIST_NAME, Nothing)
        di.layout_name = mDT.GetData(row, DTDailySchedules.cIndex.LAYOUT_NAME, Nothing)
        di.schedule_type = mDT.GetData(row, DTDailySchedules.cIndex.SCHEDULE_TYPE, Nothing)

        Return di
    End Function

    Private Sub ScheduleCopyEvent(ByVal row As DataRow)
        Dim di As DailyItem = RowToDailyItem(row)
        ' The copy is appended at the end of the table, not placed next to the source row.
        Dim r As DataRow = mDT.Table.NewRow
        SetScheduleRow(r, di)
        mDT.Table.Rows.Add(r)
        mDT.Table.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Writes the four item fields into the row and returns that same row, so callers may ignore
    ''' the result.
    ''' </summary>
    Private Function SetScheduleRow(ByRef row As DataRow, ByVal di As DailyItem) As DataRow
        mDT.SetData(row, DTDailySchedules.cIndex.SCHEDULE_TYPE, di.schedule_type)
        mDT.SetData(row, DTDailySchedules.cIndex.PLAYLIST_NAME, di.playlist_name)
        mDT.SetData(row, DTDailySchedules.cIndex.LAYOUT_NAME, di.layout_name)
        mDT.SetData(row, DTDailySchedules.cIndex.START_TIME, di.start_time)
        Return row
    End Function

    Private Sub btnAddItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddItem.Click
        Dim dp As New DailyItem()
        ' The new-item dialog is offered a start time of TimeSpan.Zero.
        Dim dr As DialogResult = DialogDailyItem.NewSchedule(TimeSpan.Zero, dp)
        If dr = Windows.Forms.DialogResult.OK Then
            Dim row As DataRow = mDT.Table.NewRow
            SetScheduleRow(row, dp)
            mDT.Table.Rows.Add(row)
            mDT.Table.AcceptChanges()
        End If
    End Sub

    Private Sub btnAddStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStop.Click
        Dim dp As New DailyItem()
        dp.layout_name = "<none>"
        dp.playlist_name = "<none>"
        Dim row As DataRow = mDT.Table.NewRow
        SetScheduleRow(row, dp)
        mDT.Table.Rows.Add(row)
        mDT.Table.AcceptChanges()
    End Sub

    Public Function GetDailyItemList() As List(Of DailyItem)
        Dim list As New List(Of DailyItem)
        ' The list follows the table's row order.
        For Each row As DataRow In mDT.Table.Rows
            list.Add(RowToDailyItem(row))
        Next
        Return list
    End Function

    Public Sub SetDailyItems(ByVal list As List(Of DailyItem))
        ' Existing rows are discarded first, so an empty list leaves this day with no items.
        mDT.Table.Clear()
        For Each di As DailyItem In list
            Dim row As DataRow = mDT.Table.NewRow
            SetScheduleRow(row, di)
            mDT.Table.Rows.Add(row)
        Next
        mDT.Table.AcceptChanges()

    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        If CodeProject.Dialog.MsgBox.Show(mDGV.DGV, "Are you sure you want to clear all items fro this day?", _
                                          "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            ClearAllItems()
        End If
    End Sub

    Private Sub btnCopyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyTo.Click
        ' Only raises the event with this control as sender; the host decides what gets copied.
        RaiseEvent CopyTo(Me)
    End Sub

    Private Sub btnCopyFrom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyFrom.Click
        RaiseEvent CopyFrom(Me)
    End Sub

    Private Sub btnSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSort.Click
        SortOptimize()
    End Sub

    ''' <summary>
    ''' Unlike the Clear All button, this asks for no confirmation.
    ''' </summary>
    Public Sub ClearAllItems()
        mDT.Table.Clear()
        mDT.Table.AcceptChanges()
    End Sub

    Public Sub SortOptimize()
        Dim list As List(Of DailyItem) = GetDailyItemList()
        ' The table is rebuilt from list after this call, so the shown order is whatever order
        ' WLPSchedule2.SortDailyItemList leaves in list.
        WLPSchedule2.SortDailyItemList(list, True)

        mDT.Table.Clear()
        For Each di As DailyItem In list
            Dim row As DataRow = mDT.Table.NewRow
            SetScheduleRow(row, di)
            mDT.Table.Rows.Add(row)
        Next
        mDT.Table.AcceptChanges()
    End Sub

End Class
