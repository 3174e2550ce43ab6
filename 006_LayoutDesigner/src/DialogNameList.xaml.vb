''' <summary>
''' Lets the user pick one name of a list.
''' </summary>
Public Class DialogNameList
    Inherits Window

    ''' <summary>
    ''' The picked name, or "" when the dialog is cancelled or nothing is picked.
    ''' </summary>
    Public Shared Function RunDialog(ByVal owner As Window, ByVal names As List(Of String)) As String
        Dim dlg As New DialogNameList
        dlg.Owner = owner
        dlg.lbNames.ItemsSource = names
        If dlg.ShowDialog() = True AndAlso Not IsNothing(dlg.lbNames.SelectedItem) Then
            Return CStr(dlg.lbNames.SelectedItem)
        End If
        Return String.Empty
    End Function

    Private Sub OKButton_Click(sender As Object, e As RoutedEventArgs) Handles OKButton.Click
        Me.DialogResult = True
    End Sub

    Private Sub lbNames_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lbNames.MouseDoubleClick
        Me.DialogResult = True
    End Sub
End Class
