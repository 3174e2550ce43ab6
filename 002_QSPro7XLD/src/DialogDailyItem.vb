''' <summary>
''' Edits one item of a day list: the time of day it starts and the playlist and layout it plays.
''' </summary>
Public Class DialogDailyItem

    ''' <summary>
    ''' dIn is left as it is; on OK dOut gets its type and the edited values.
    ''' </summary>
    Public Shared Function EditSchedule(ByVal dIn As DailyItem, ByVal dOut As DailyItem) As DialogResult
        Return New DialogDailyItem().RunEdit(dIn.start_time.TimeOfDay, dIn, dOut)
    End Function

    ''' <summary>
    ''' The time picker starts at startOfDay; dOut is filled on OK.
    ''' </summary>
    Public Shared Function NewSchedule(ByVal startOfDay As TimeSpan, ByVal dOut As DailyItem) As DialogResult
        Return New DialogDailyItem().RunEdit(startOfDay, Nothing, dOut)
    End Function

    Private Function RunEdit(ByVal timeOfDay As TimeSpan, ByVal dIn As DailyItem, ByVal dOut As DailyItem) As DialogResult
        Dim dm As DataManagerQS = Main.DataManager
        cboxPlaylist.Items.AddRange(New String() {"<default>", "<none>"})
        cboxPlaylist.Items.AddRange(DialogWLScheduleSingle.KeyNames(dm.DataTablePlaylistInfo.Table))
        cboxLayout.Items.AddRange(New String() {"<default>", "<none>"})
        cboxLayout.Items.AddRange(DialogWLScheduleSingle.KeyNames(dm.DataTableTemplateInfo.Table))
        If IsNothing(dIn) Then
            cboxPlaylist.SelectedIndex = 0
            cboxLayout.SelectedIndex = 0
        Else
            DialogWLScheduleSingle.SelectName(cboxPlaylist, dIn.playlist_name)
            DialogWLScheduleSingle.SelectName(cboxLayout, dIn.layout_name)
        End If
        dtpStartTime.Value = Date.Today.Add(timeOfDay)

        Dim res As DialogResult = ShowDialog()
        If res = DialogResult.OK Then
            If Not IsNothing(dIn) Then dOut.schedule_type = dIn.schedule_type
            ' Only the time of day counts for a day list item.
            dOut.start_time = Date.Today.Add(New TimeSpan(dtpStartTime.Value.Hour, dtpStartTime.Value.Minute, 0))
            dOut.playlist_name = CStr(cboxPlaylist.SelectedItem)
            dOut.layout_name = CStr(cboxLayout.SelectedItem)
        End If
        Return res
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
