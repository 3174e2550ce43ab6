''' <summary>
''' Edits one calendar item of a schedule: the playlist and layout that start at a date and time.
''' "&lt;default&gt;" stands for the schedule's default playlist or layout and "&lt;none&gt;" for
''' nothing, as the schedule publisher reads them.
''' </summary>
Public Class DialogWLScheduleSingle

    ''' <summary>
    ''' Fills s, a new item, on OK.
    ''' </summary>
    Public Shared Function NewSchedule(ByVal s As WLPSchedule2) As DialogResult
        s.schedule_type = "calendar"
        s.daily_enabled = False
        s.playlist_name = "<default>"
        s.layout_name = "<default>"
        s.start_time = Now
        Return New DialogWLScheduleSingle().RunEdit(s, s)
    End Function

    ''' <summary>
    ''' sIn is left as it is; on OK sOut gets its type and the edited values.
    ''' </summary>
    Public Shared Function EditSchedule(ByVal sIn As WLPSchedule2, ByVal sOut As WLPSchedule2) As DialogResult
        Return New DialogWLScheduleSingle().RunEdit(sIn, sOut)
    End Function

    Protected Function RunEdit(ByVal sIn As WLPSchedule2, ByVal sOut As WLPSchedule2) As DialogResult
        Dim dm As DataManagerQS = Main.DataManager
        cboxPlaylist.Items.AddRange(New String() {"<default>", "<none>"})
        cboxPlaylist.Items.AddRange(KeyNames(dm.DataTablePlaylistInfo.Table))
        SelectName(cboxPlaylist, sIn.playlist_name)
        cboxLayout.Items.AddRange(New String() {"<default>", "<none>"})
        cboxLayout.Items.AddRange(KeyNames(dm.DataTableTemplateInfo.Table))
        SelectName(cboxLayout, sIn.layout_name)

        Dim start As Date = sIn.start_time
        If start < DateTimePicker.MinimumDateTime OrElse start > DateTimePicker.MaximumDateTime Then start = Now
        dtpStartDate.Value = start.Date
        dtpStartTime.Value = start

        Dim res As DialogResult = ShowDialog()
        If res = DialogResult.OK Then
            sOut.schedule_type = sIn.schedule_type
            sOut.daily_enabled = sIn.daily_enabled
            sOut.playlist_name = CStr(cboxPlaylist.SelectedItem)
            sOut.layout_name = CStr(cboxLayout.SelectedItem)
            sOut.start_time = dtpStartDate.Value.Date.Add(New TimeSpan(dtpStartTime.Value.Hour, dtpStartTime.Value.Minute, 0))
        End If
        Return res
    End Function

    ''' <summary>
    ''' The key names (column 0) of a library table, sorted.
    ''' </summary>
    Friend Shared Function KeyNames(ByVal table As DataTable) As String()
        Dim names As New List(Of String)
        For Each dr As DataRow In table.Rows
            names.Add(CStr(dr.Item(0)))
        Next
        names.Sort()
        Return names.ToArray()
    End Function

    ''' <summary>
    ''' An empty name shows as "&lt;none&gt;". A name no longer in the library is added, so that
    ''' editing other fields keeps it.
    ''' </summary>
    Friend Shared Sub SelectName(ByVal cb As ComboBox, ByVal name As String)
        If String.IsNullOrEmpty(name) Then name = "<none>"
        Dim i As Integer = cb.Items.IndexOf(name)
        If i < 0 Then i = cb.Items.Add(name)
        cb.SelectedIndex = i
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
