''' <summary>
''' Program settings. Main fills the port, Fast Uploading and video mode controls before showing
''' the dialog and saves the port and Fast Uploading itself after OK. The dialog saves the rest on
''' OK: the video mode, the server IP choice, the update check and the preview tool paths.
''' </summary>
Public Class DialogSetup

    Private Sub DialogSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        chkbAutoDetect.Checked = My.Settings.AutoDetect
        tbServerIP.Text = My.Settings.HTTPServerIP
        tbServerIP.Enabled = Not chkbAutoDetect.Checked
        chkbCheckForUpdates.Checked = My.Settings.bCheckForUpdates
        tbMPlayerPath.Text = Main.MPlayerPath()
        tbFFmpegPath.Text = Main.FFmpegPath()
    End Sub

    Private Sub chkbAutoDetect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbAutoDetect.CheckedChanged
        tbServerIP.Enabled = Not chkbAutoDetect.Checked
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Main stores the port text as an Integer setting, so it must be a valid port number.
        Dim port As Integer
        If Not Integer.TryParse(txtPort.Text.Trim, port) OrElse port < 1 OrElse port > 65535 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a port number from 1 to 65535", "")
            Exit Sub
        End If
        txtPort.Text = port.ToString

        Dim ip As System.Net.IPAddress = Nothing
        If Not chkbAutoDetect.Checked AndAlso (tbServerIP.Text.Trim.Split("."c).Length <> 4 OrElse Not System.Net.IPAddress.TryParse(tbServerIP.Text.Trim, ip)) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter the server IP address, such as 192.168.1.10", "")
            Exit Sub
        End If

        ' 3 is the player's fill mode and 0 its normal mode; Load/Play sends this value.
        If rbVideoModeFill.Checked Then
            My.Settings.VideoMode = 3
        Else
            My.Settings.VideoMode = 0
        End If
        My.Settings.AutoDetect = chkbAutoDetect.Checked
        If Not chkbAutoDetect.Checked Then My.Settings.HTTPServerIP = ip.ToString
        My.Settings.bCheckForUpdates = chkbCheckForUpdates.Checked
        My.Settings.Save()
        Main.SetMPlayerPath(tbMPlayerPath.Text.Trim)
        Main.SetFFmpegPath(tbFFmpegPath.Text.Trim)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnBrowseMPlayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseMPlayer.Click
        BrowseForTool(tbMPlayerPath, "mplayer.exe")
    End Sub

    Private Sub btnBrowseFFmpeg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseFFmpeg.Click
        BrowseForTool(tbFFmpegPath, "ffmpeg.exe")
    End Sub

    Private Sub BrowseForTool(ByVal tb As TextBox, ByVal exeName As String)
        Using ofd As New OpenFileDialog()
            ofd.Filter = String.Format("{0}|{0}|All files (*.*)|*.*", exeName)
            ofd.FileName = IO.Path.GetFileName(tb.Text)
            Try
                ofd.InitialDirectory = IO.Path.GetDirectoryName(tb.Text)
            Catch ex As Exception
            End Try
            If ofd.ShowDialog(Me) = DialogResult.OK Then
                tb.Text = ofd.FileName
            End If
        End Using
    End Sub

End Class
