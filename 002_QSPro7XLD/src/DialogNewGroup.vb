''' <summary>
''' Asks for a group name and description, for a new group or for editing one. A name already in
''' the list is refused, except the name the dialog was opened with.
''' </summary>
Public Class DialogNewGroup

    Private mExisting As List(Of String)
    Private mOriginalName As String = ""

    ''' <summary>
    ''' groupName and description come in as the current values ("" for a new group) and go out as
    ''' the entered ones on OK. With descEditable False the description is shown but cannot change.
    ''' </summary>
    Public Shared Function RunDialog(ByVal existing As List(Of String), ByRef groupName As String, ByRef description As String, ByVal descEditable As Boolean) As DialogResult
        Dim dlg As New DialogNewGroup()
        dlg.mExisting = existing
        dlg.mOriginalName = groupName
        If groupName.Length <> 0 Then dlg.Text = "Edit Group"
        dlg.tbGroupName.Text = groupName
        dlg.tbDescription.Text = description
        dlg.tbDescription.ReadOnly = Not descEditable

        Dim res As DialogResult = dlg.ShowDialog()
        If res = DialogResult.OK Then
            groupName = dlg.tbGroupName.Text
            description = dlg.tbDescription.Text
        End If
        Return res
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim name As String = tbGroupName.Text.Trim
        tbGroupName.Text = name
        If name.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a group name", "")
            Exit Sub
        End If
        ' Group names are table keys, which compare without regard to case.
        If String.Compare(name, UCPlayerTable.ALL_PLAYERS_GROUP_NAME, True) = 0 OrElse
           (String.Compare(name, mOriginalName, True) <> 0 AndAlso mExisting.Exists(Function(g) String.Compare(g, name, True) = 0)) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Group " & name & " already exists. Please choose a different name", "")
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
