''' <summary>
''' Picks a playlist for a button. SelectedPlaylist is Nothing unless OK was pressed
''' with a playlist selected.
''' </summary>
Public Class DialogSelectPlaylist

    ''' <summary>
    ''' Nothing, not "", means no playlist was picked, so callers can tell a cancel from a real
    ''' name.
    ''' </summary>
    Private mSelectedPlaylist As String = Nothing

    Public Function SelectedPlaylist() As String
        Return mSelectedPlaylist
    End Function

    Private Sub DialogSelectPlaylist_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cleared on each Load, so a reused instance never returns an earlier pick.
        mSelectedPlaylist = Nothing
        lbPlaylists.Items.Clear()
        ' The list shows the names that KeyNames returns for the playlist info table.
        lbPlaylists.Items.AddRange(DialogWLScheduleSingle.KeyNames(Main.DataManager.DataTablePlaylistInfo.Table))
        OK_Button.Enabled = False
    End Sub

    Private Sub lbPlaylists_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbPlaylists.SelectedIndexChanged
        ' OK is enabled only while a playlist is selected, so the cast in OK_Button_Click always
        ' has an item.
        OK_Button.Enabled = lbPlaylists.SelectedIndex >= 0
    End Sub

    Private Sub lbPlaylists_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbPlaylists.DoubleClick
        ' A double-click on a selected item confirms through the OK button.
        If lbPlaylists.SelectedIndex >= 0 Then OK_Button.PerformClick()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' CStr turns the selected list item back into the playlist name.
        mSelectedPlaylist = CStr(lbPlaylists.SelectedItem)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
