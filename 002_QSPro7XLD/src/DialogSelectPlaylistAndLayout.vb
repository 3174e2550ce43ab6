''' <summary>
''' Picks a playlist, an optional layout and the layout timeout for a button.
''' </summary>
Public Class DialogSelectPlaylistAndLayout

    Private Const NO_LAYOUT As String = "<none>"

    ''' <summary>
    ''' The values passed in are preselected when listed. On OK, layout is "" when no layout was
    ''' chosen, and timeout holds the seconds (0 for none).
    ''' </summary>
    Public Shared Function RunDialog(ByRef playlist As String, ByRef layout As String, ByRef timeout As Integer) As DialogResult
        Dim dlg As New DialogSelectPlaylistAndLayout()
        Dim dm As DataManagerQS = Main.DataManager
        dlg.cboxPlaylist.Items.AddRange(DialogWLScheduleSingle.KeyNames(dm.DataTablePlaylistInfo.Table))
        dlg.cboxLayout.Items.Add(NO_LAYOUT)
        dlg.cboxLayout.Items.AddRange(DialogWLScheduleSingle.KeyNames(dm.DataTableTemplateInfo.Table))
        Dim i As Integer = dlg.cboxPlaylist.Items.IndexOf(playlist)
        If i < 0 AndAlso dlg.cboxPlaylist.Items.Count <> 0 Then i = 0
        dlg.cboxPlaylist.SelectedIndex = i
        dlg.cboxLayout.SelectedIndex = Math.Max(dlg.cboxLayout.Items.IndexOf(layout), 0)
        dlg.nudTimeout.Value = Math.Min(Math.Max(timeout, 0), dlg.nudTimeout.Maximum)

        Dim res As DialogResult = dlg.ShowDialog()
        If res = DialogResult.OK Then
            playlist = CStr(dlg.cboxPlaylist.SelectedItem)
            layout = CStr(dlg.cboxLayout.SelectedItem)
            If layout = NO_LAYOUT Then layout = ""
            timeout = CInt(dlg.nudTimeout.Value)
        End If
        Return res
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If cboxPlaylist.SelectedIndex < 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select a playlist", "")
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
