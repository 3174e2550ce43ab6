''' <summary>
''' Edits a daily schedule: the overall start date and time, and for each weekday a list of items
''' that start at a time of day. Each day list can be copied to or from another day.
''' </summary>
Public Class DialogWLScheduleDaily

    ''' <summary>
    ''' The English day names the day lists and DialogDailyScheduleCopy use, Sunday first.
    ''' </summary>
    Private Shared ReadOnly DayNames() As String = {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"}

    Private mIn As WLPSchedule2 = Nothing

    ''' <summary>
    ''' Fills s, a new schedule item, on OK.
    ''' </summary>
    Public Shared Function NewSchedule(ByVal s As WLPSchedule2) As DialogResult
        Return New DialogWLScheduleDaily().RunEdit(Nothing, s)
    End Function

    ''' <summary>
    ''' sIn is left as it is; on OK sOut gets the edited start and day lists.
    ''' </summary>
    Public Shared Function EditSchedule(ByVal sIn As WLPSchedule2, ByVal sOut As WLPSchedule2) As DialogResult
        Return New DialogWLScheduleDaily().RunEdit(sIn, sOut)
    End Function

    Private Function DayLists() As UCDailyScheduleList()
        Return New UCDailyScheduleList() {ucSunday, ucMonday, ucTuesday, ucWednesday, ucThursday, ucFriday, ucSaturday}
    End Function

    Private Function RunEdit(ByVal sIn As WLPSchedule2, ByVal sOut As WLPSchedule2) As DialogResult
        mIn = sIn
        Dim res As DialogResult = ShowDialog()
        If res = DialogResult.OK Then
            If Not IsNothing(sIn) Then
                sOut.playlist_name = sIn.playlist_name
                sOut.layout_name = sIn.layout_name
            End If
            sOut.schedule_type = "daily"
            sOut.daily_enabled = True
            sOut.start_time = ucDates.dtpStartDate.Value.Date.Add(New TimeSpan(ucDates.dtpStartTime.Value.Hour, ucDates.dtpStartTime.Value.Minute, 0))
            sOut.sunday_items = ucSunday.GetDailyItemList()
            sOut.monday_items = ucMonday.GetDailyItemList()
            sOut.tuesday_items = ucTuesday.GetDailyItemList()
            sOut.wednesday_items = ucWednesday.GetDailyItemList()
            sOut.thursday_items = ucThursday.GetDailyItemList()
            sOut.friday_items = ucFriday.GetDailyItemList()
            sOut.saturday_items = ucSaturday.GetDailyItemList()
        End If
        Return res
    End Function

    Private Sub DialogWLScheduleDaily_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim start As Date = Now
        If Not IsNothing(mIn) AndAlso mIn.start_time >= DateTimePicker.MinimumDateTime AndAlso mIn.start_time <= DateTimePicker.MaximumDateTime Then
            start = mIn.start_time
        End If
        ucDates.dtpStartDate.Value = start.Date
        ucDates.dtpStartTime.Value = start

        Dim lists() As UCDailyScheduleList = DayLists()
        For i As Integer = 0 To 6
            lists(i).LoadItems(DayNames(i), mIn)
            AddHandler lists(i).CopyTo, AddressOf DayCopyTo
            AddHandler lists(i).CopyFrom, AddressOf DayCopyFrom
        Next
    End Sub

    ''' <summary>
    ''' The picked day's list is replaced by a copy of the asking day's list.
    ''' </summary>
    Private Sub DayCopyTo(ByVal sender As UCDailyScheduleList)
        Dim target As UCDailyScheduleList = PickDay("Copy To", sender)
        If Not IsNothing(target) Then target.SetDailyItems(sender.GetDailyItemList())
    End Sub

    Private Sub DayCopyFrom(ByVal sender As UCDailyScheduleList)
        Dim source As UCDailyScheduleList = PickDay("Copy From", sender)
        If Not IsNothing(source) Then sender.SetDailyItems(source.GetDailyItemList())
    End Sub

    ''' <summary>
    ''' Nothing when the pick is cancelled. The asking day cannot be picked.
    ''' </summary>
    Private Function PickDay(ByVal title As String, ByVal asking As UCDailyScheduleList) As UCDailyScheduleList
        Dim lists() As UCDailyScheduleList = DayLists()
        Dim picked As String = DialogDailyScheduleCopy.RunDialog(title, DayNames(Array.IndexOf(lists, asking)))
        Dim i As Integer = Array.FindIndex(DayNames, Function(d) String.Compare(d, picked, True) = 0)
        If i < 0 Then Return Nothing
        Return lists(i)
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
