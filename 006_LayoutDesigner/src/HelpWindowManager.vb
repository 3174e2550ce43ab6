''' <summary>
''' Shows the help of a topic. No help pages come with the designer, so it tells which topic has
''' none.
''' </summary>
Public Class HelpWindowManager
    Public Shared Sub ShowHelpWindow(ByVal topic As String)
        MessageBox.Show(String.Format("No help is available for {0}.", topic), "Help")
    End Sub
End Class
