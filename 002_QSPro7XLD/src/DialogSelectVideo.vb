''' <summary>
''' Picks a video from the library for a button. SelectedVideo is Nothing unless OK was pressed
''' with a video selected.
''' </summary>
Public Class DialogSelectVideo

    ''' <summary>
    ''' Stays Nothing after Cancel; it holds the library name only after OK.
    ''' </summary>
    Private mSelectedVideo As String = Nothing

    Public Function SelectedVideo() As String
        Return mSelectedVideo
    End Function

    Private Sub DialogSelectVideo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load resets the result and the list each time the form is shown.
        mSelectedVideo = Nothing
        lbVideos.Items.Clear()
        ' The entries come from KeyNames over the media table.
        lbVideos.Items.AddRange(DialogWLScheduleSingle.KeyNames(Main.DataManager.DataTableMedia.Table))
        OK_Button.Enabled = False
    End Sub

    Private Sub lbVideos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbVideos.SelectedIndexChanged
        ' OK is disabled while nothing is selected, so OK_Button_Click always finds a selected
        ' item.
        OK_Button.Enabled = lbVideos.SelectedIndex >= 0
    End Sub

    Private Sub lbVideos_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbVideos.DoubleClick
        ' A double-click confirms the selected video the same way as pressing OK.
        If lbVideos.SelectedIndex >= 0 Then OK_Button.PerformClick()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The selected item is stored as the string that SelectedVideo returns.
        mSelectedVideo = CStr(lbVideos.SelectedItem)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
