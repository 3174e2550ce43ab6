''' <summary>
''' Shows a title and long message given through SetTitleAndMessage; both are copied into the form
''' on Load, so they must be set before it is shown.
''' </summary>
Public Class DialogLongMessage
    Private mTitle As String = ""
    Private mMessage As String = ""
    Public Sub SetTitleAndMessage(ByVal Title As String, ByVal Message As String)
        mTitle = Title
        mMessage = Message
    End Sub

    Private Sub DialogLongMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = mTitle
        tbMessage.Text = mMessage
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
