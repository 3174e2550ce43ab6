''' <summary>
''' A modal dialog that centres itself over its owner when it loads, so an Owner must be set before
''' showing it or Load fails; the OK and Cancel handlers set DialogResult and close, but carry no
''' Handles clause.
''' </summary>
Public Class DialogSimpleProgress

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogSimpleProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = New System.Drawing.Point(Me.Owner.Location.X + (Me.Owner.Size.Width - Me.Size.Width) / 2, _
                                               Me.Owner.Location.Y + (Me.Owner.Size.Height - Me.Size.Height) / 2)
    End Sub
End Class
