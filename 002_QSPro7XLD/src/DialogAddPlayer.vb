''' <summary>
''' Asks for the MAC and IP address of a player to add by hand. On OK, MACAddress holds 12
''' upper-case hex digits with no separators, the form the player search stores, and IPAddress a
''' dotted IPv4 address.
''' </summary>
Public Class DialogAddPlayer

    Private mMACAddress As String = ""
    Private mIPAddress As String = ""

    Public ReadOnly Property MACAddress() As String
        Get
            Return mMACAddress
        End Get
    End Property

    Public ReadOnly Property IPAddress() As String
        Get
            Return mIPAddress
        End Get
    End Property

    Private Sub DialogAddPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The default instance is reused, so each opening starts empty.
        tbMACAddress.Text = ""
        tbIPAddress.Text = ""
        tbMACAddress.Select()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' "00:16:e8:12:34:56", "00-16-E8-12-34-56" and "0016e8123456" all give "0016E8123456".
        Dim mac As String = tbMACAddress.Text.Trim.Replace(":", "").Replace("-", "").Replace(" ", "").ToUpper
        If Not System.Text.RegularExpressions.Regex.IsMatch(mac, "^[0-9A-F]{12}$") Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a MAC address of 12 hex digits, e.g. 00-16-E8-12-34-56", "")
            Exit Sub
        End If

        Dim ipText As String = tbIPAddress.Text.Trim
        Dim ip As System.Net.IPAddress = Nothing
        If ipText.Split("."c).Length <> 4 OrElse Not System.Net.IPAddress.TryParse(ipText, ip) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter an IP address such as 192.168.1.20", "")
            Exit Sub
        End If

        mMACAddress = mac
        mIPAddress = ip.ToString
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
