''' <summary>
''' Modeless view of what every stored player is doing, as last reported by the idle status loop.
''' The list is refreshed every two seconds while the window is open.
''' </summary>
Public Class DialogMonitor

    Private Sub DialogMonitor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshList()
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        RefreshList()
    End Sub

    Private Sub RefreshList()
        Dim ps As PlayerStatusObj = PlayerStatusObj.Instance()
        lvPlayers.BeginUpdate()
        lvPlayers.Items.Clear()
        For Each p As PlayerObj In PlayerDataObj.Instance().GetPlayerObjList()
            Dim si As PlayerStatusObj.StatusItem = ps.GetStatusItem(p.MACAddress)
            Dim itm As New ListViewItem(New String() {p.PlayerName, p.IPAddress, si.template, si.video, si.schedule})
            lvPlayers.Items.Add(itm)
        Next
        lvPlayers.EndUpdate()
    End Sub

    Private Sub DialogMonitor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Timer1.Stop()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
