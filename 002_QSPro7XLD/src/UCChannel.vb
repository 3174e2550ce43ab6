''' <summary>
''' Buttons that forward channel actions to Main: one calls Main.ChannelNewRow, and two collect rows
''' from Main's channel grid (all rows, or just the selected ones) into a list that is passed once
''' to Main.ChannelDeleteRows after the loop ends.
''' </summary>
Public Class UCChannel

    Private Sub btnNewChannel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewChannel.Click
        Main.ChannelNewRow()
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click

        Dim rowsDel As New List(Of DataGridViewRow)

        For Each dgvRow As DataGridViewRow In Main.DGVChannels.DGV.Rows
            rowsDel.Add(dgvRow)
        Next

        Main.ChannelDeleteRows(Main.DGVChannels, rowsDel)

    End Sub

    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click

        Dim rowsDel As New List(Of DataGridViewRow)

        For Each dgvRow As DataGridViewRow In Main.DGVChannels.DGV.Rows
            ' Each row's Selected flag is tested; if no row is selected, an empty list is still
            ' passed on.
            If dgvRow.Selected Then
                rowsDel.Add(dgvRow)
            End If
        Next

        Main.ChannelDeleteRows(Main.DGVChannels, rowsDel)

    End Sub

End Class
