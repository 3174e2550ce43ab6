''' <summary>
''' Edits a list of strings, one entry per line, for the property grid's text list editor.
''' </summary>
Public Class DialogTextListProperty

    ''' <summary>
    ''' Returns the edited list, or the list unchanged when the dialog is cancelled.
    ''' </summary>
    Public Shared Function Edit(ByVal lst As TextList, ByVal title As String) As TextList
        Dim entries As List(Of String) = EditLines(lst.Value, title)
        If entries Is Nothing Then
            Return lst
        End If
        Return New TextList(entries)
    End Function

    Protected Shared Function EditLines(ByVal lines As List(Of String), ByVal title As String) As List(Of String)
        Using dlg As New DialogTextListProperty()
            dlg.Text = title
            dlg.TextBox1.Lines = lines.ToArray()
            If dlg.ShowDialog() <> DialogResult.OK Then
                Return Nothing
            End If
            Return New List(Of String)(dlg.TextBox1.Lines)
        End Using
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class

''' <summary>
''' Edits the playlist file names of a PlaylistFiles property, one per line.
''' </summary>
Public Class DialogPlayListProperty
    Inherits DialogTextListProperty

    Public Overloads Shared Function Edit(ByVal lst As PlaylistFiles, ByVal title As String) As PlaylistFiles
        Dim entries As List(Of String) = EditLines(lst.Value, title)
        If entries Is Nothing Then
            Return lst
        End If
        Return New PlaylistFiles(entries)
    End Function
End Class
