''' <summary>
''' Shows whatever object the caller passes in a property grid, and sets DialogResult to OK when the
''' OK button closes the dialog.
''' </summary>
Public Class DialogNodeProperties

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogNodeProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Call before showing the dialog; the grid writes edits straight into obj, so they remain
    ''' however the dialog is closed.
    ''' </summary>
    Public Sub SetProperties(ByVal obj As Object)
        Me.PropertyGrid1.SelectedObject = obj
    End Sub

   Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged

    End Sub
End Class
