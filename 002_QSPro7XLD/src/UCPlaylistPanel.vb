' Button handlers that pass playlist-grid work to Main: one adds a row, and the other two gather
' rows of Main.DGVPlaylists.DGV and pass them to Main.PlaylistDeleteRows.
Imports Oli.Controls
Imports System.Windows.Forms

Public Class UCPlaylistPanel

    Private Sub btnNewPlaylist_Click(sender As System.Object, e As System.EventArgs) Handles btnNewPlaylist.Click
        Main.PlaylistNewRow()
    End Sub

    Private Sub btnClearSelected_Click(sender As System.Object, e As System.EventArgs) Handles btnClearSelected.Click
        ' The rows are collected into a separate list, so the delete call runs only after the loop
        ' over the grid's Rows has finished.
        Dim temGotorow As New List(Of DataGridViewRow)
        For Each GotoRows As DataGridViewRow In Main.DGVPlaylists.DGV.Rows
            If GotoRows.Selected = True Then
                temGotorow.Add(GotoRows)
            End If
        Next
        Main.PlaylistDeleteRows(Main.DGVPlaylists, temGotorow)
    End Sub

    Private Sub btnClearAll_Click(sender As System.Object, e As System.EventArgs) Handles btnClearAll.Click
        Dim temGotorow As New List(Of DataGridViewRow)
        For Each GotoRows As DataGridViewRow In Main.DGVPlaylists.DGV.Rows
            temGotorow.Add(GotoRows)
        Next
        Main.PlaylistDeleteRows(Main.DGVPlaylists, temGotorow)
    End Sub
End Class
