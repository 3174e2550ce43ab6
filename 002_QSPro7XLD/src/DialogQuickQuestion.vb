''' <summary>
''' Yes/No question box. The OK button answers DialogResult.Yes and the cancel button
''' DialogResult.No, whatever their captions say.
''' </summary>
Public Class DialogQuickQuestion
    Dim myTitle As String = ""
    Dim myQuestion As String = ""

    Public Sub New(ByVal Title As String, ByVal Question As String, ByVal OKText As String, ByVal CancelText As String)
        InitializeComponent()
        myTitle = Title
        myQuestion = Question
        OK_Button.Text = OKText
        Cancel_Button.Text = CancelText
    End Sub

    Private Sub DialogQuickQuestion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = myTitle
        TextBox1.Text = myQuestion
    End Sub
End Class
