''' <summary>
''' Asks the update server, at the address Main also uses at startup, whether a newer version
''' exists, and shows the version, description and installer link it returns.
''' </summary>
Public Class DialogCheckForUpdates

    ''' <summary>
    ''' The checker is kept in a field so FormClosing can unhook it and cancel a check that is still
    ''' running.
    ''' </summary>
    Private mUC As CLAppUpdate.UpdateChecker = Nothing

    Private Sub DialogCheckForUpdates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblStatus.Text = "Checking for updates..."
        lblVersion.Text = ""
        tbDescription.Text = ""
        llInstaller.Visible = False

        Dim vv As String = Application.ProductVersion
        vv = vv.Replace(".", "")
        Dim updateURL As String = My.Settings.UpdateAddress & "/update.php?v=" & vv & "&id=" & My.Settings.UpdateID
        mUC = New CLAppUpdate.UpdateChecker
        ' The handler is attached before the check starts, so a completion that arrives quickly is
        ' not missed.
        AddHandler mUC.UpdateCompleted, AddressOf CheckUpdateComplete
        Try
            ' A failure to start the check is shown in the status line instead of being raised.
            mUC.StartCheckUpdate(updateURL)
        Catch ex As Exception
            lblStatus.Text = "Could not check for updates: " & ex.Message
        End Try
    End Sub

    Private Delegate Sub CheckUpdateCompleteDelegate(ByVal r As CLAppUpdate.UpdateChecker.UpdateResult)

    Private Sub CheckUpdateComplete(ByVal r As CLAppUpdate.UpdateChecker.UpdateResult)
        ' The result can arrive off the UI thread. Invoke re-enters this method on the UI thread,
        ' and the first call then exits without touching any control.
        If Me.InvokeRequired Then
            Me.Invoke(New CheckUpdateCompleteDelegate(AddressOf CheckUpdateComplete), r)
            Exit Sub
        End If

        If r.gotError Then
            lblStatus.Text = "Could not check for updates: " & r.errmsg
        ElseIf r.updateObj.update_available Then
            lblStatus.Text = "An update is available."
            lblVersion.Text = r.updateObj.update_version
            tbDescription.Text = r.updateObj.description
            ' The installer address is kept in the link's Tag for the click handler, and the link
            ' stays hidden when the address is empty.
            llInstaller.Tag = r.updateObj.installer
            llInstaller.Visible = Not String.IsNullOrEmpty(r.updateObj.installer)
        Else
            lblStatus.Text = "No update is available. You have the latest version."
            lblVersion.Text = Application.ProductVersion
        End If
    End Sub

    Private Sub llInstaller_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llInstaller.LinkClicked
        Try
            ' Process.Start hands the address to the shell, and any failure is reported in a
            ' message box.
            Process.Start(CStr(llInstaller.Tag))
        Catch ex As Exception
            CodeProject.Dialog.MsgBox.Show(Me, "Could not open " & CStr(llInstaller.Tag) & ": " & ex.Message, "")
        End Try
    End Sub

    Private Sub DialogCheckForUpdates_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A check still running is dropped, so its result cannot reach a closed dialog.
        If Not IsNothing(mUC) Then
            RemoveHandler mUC.UpdateCompleted, AddressOf CheckUpdateComplete
            mUC.CancelCheckUpdate()
            mUC = Nothing
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
