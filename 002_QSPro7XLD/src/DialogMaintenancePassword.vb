''' <summary>
''' Asks for the special functions password. Main reads tbPassword after OK and decides.
''' </summary>
Public Class DialogMaintenancePassword

    Private Sub DialogMaintenancePassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The default instance is reused, so the last entry is cleared.
        tbPassword.Text = ""
        tbPassword.Select()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
