''' <summary>
''' Edits one stored player's label, IP address and description. The MAC address is the key and is
''' only shown.
''' </summary>
Public Class DialogEditPlayer

    Public Shared Sub EditPlayer(ByVal p As PlayerObj)
        Dim dlg As New DialogEditPlayer()
        dlg.lblMACAddress.Text = Main.MakeFriendlyMAC(p.MACAddress)
        dlg.tbLabel.Text = p.PlayerName
        dlg.tbIPAddress.Text = p.IPAddress
        dlg.tbDescription.Text = p.Description
        If dlg.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        Dim newIP As String = dlg.tbIPAddress.Text.Trim
        PlayerDataObj.Instance().UpdatePlayer(p.MACAddress, dlg.tbLabel.Text.Trim, newIP, dlg.tbDescription.Text)
        ' The list is refreshed from the stored row, so it shows what was actually saved.
        Main.UpdateTreeViewNode(PlayerDataObj.Instance().GetPlayerObj(p.MACAddress))
        ' The status monitor polls the addresses it was started with, so a new IP restarts it.
        If newIP <> p.IPAddress Then
            Main.ReloadIdleStatusMonitor()
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim ipText As String = tbIPAddress.Text.Trim
        Dim ip As System.Net.IPAddress = Nothing
        If ipText.Split("."c).Length <> 4 OrElse Not System.Net.IPAddress.TryParse(ipText, ip) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter an IP address such as 192.168.1.20", "")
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
