''' <summary>
''' Picks the group that selected players are added to: an existing group from the list, or a new
''' name typed in.
''' </summary>
Public Class DialogGroupPick

    Private mExisting As List(Of String)

    ''' <summary>
    ''' On OK groupName holds the picked or typed name. A typed name that matches an existing group
    ''' in another letter case comes back spelled as that group.
    ''' </summary>
    Public Shared Function RunDialog(ByVal existing As List(Of String), ByRef groupName As String) As DialogResult
        Dim dlg As New DialogGroupPick()
        dlg.mExisting = existing
        dlg.cboxGroup.Items.AddRange(existing.ToArray())
        dlg.cboxGroup.Text = groupName
        Dim res As DialogResult = dlg.ShowDialog()
        If res = DialogResult.OK Then
            groupName = dlg.cboxGroup.Text
        End If
        Return res
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim name As String = cboxGroup.Text.Trim
        If name.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please pick a group or enter a group name", "")
            Exit Sub
        End If
        If String.Compare(name, UCPlayerTable.ALL_PLAYERS_GROUP_NAME, True) = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please choose a group other than " & UCPlayerTable.ALL_PLAYERS_GROUP_NAME, "")
            Exit Sub
        End If
        Dim match As String = mExisting.Find(Function(g) String.Compare(g, name, True) = 0)
        If Not IsNothing(match) Then name = match
        cboxGroup.Text = name
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
