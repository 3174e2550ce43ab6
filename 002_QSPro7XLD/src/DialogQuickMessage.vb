''' <summary>
''' A modal dialog that shows a caller-supplied title and message. The constructor stores both
''' strings, and the Load handler copies them into the window caption and TextBox1. The OK button
''' sets DialogResult to OK and closes the dialog.
''' </summary>
Public Class DialogQuickMessage
    Dim myTitle As String = ""
    Dim myMessage As String = ""

    Public Sub New(ByVal Title As String, ByVal Message As String)
        InitializeComponent()
        myTitle = Title
        myMessage = Message
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogQuickMessage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = myTitle
        TextBox1.Text = myMessage
    End Sub
End Class
