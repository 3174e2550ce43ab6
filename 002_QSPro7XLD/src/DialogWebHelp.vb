''' <summary>
''' Opens a modeless window whose browser control shows the address passed to RunDialog. Each call
''' creates a new instance.
''' </summary>
Public Class DialogWebHelp
    Private startFile As String = ""
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Shared Sub RunDialog(ByVal startFile As String)
        Dim DLG As New DialogWebHelp
        DLG.startFile = startFile
        DLG.Show()
    End Sub

    Private Sub DialogWebHelp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The Uri constructor throws when startFile is not an absolute address or path.
        Dim uriHelp As New Uri(Me.startFile)
        Me.WebBrowser1.Url = uriHelp
    End Sub
End Class
