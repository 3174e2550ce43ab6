' Static helpers that build a DialogQuickMessage or DialogQuickQuestion and show it modally over
' Owner through DlgBox.ShowDialog.
Imports DialogBox
Imports CodeProject.Dialog


Public Class JWMsgBox

    Public Shared Sub ShowMsgBox(ByVal Owner As IWin32Window, ByVal title As String, ByVal message As String)
        Dim mqf As New DialogQuickMessage(title, message)
        DlgBox.ShowDialog(mqf, Owner)
    End Sub


    ''' <summary>
    ''' Same as the overload above, with an empty title.
    ''' </summary>
    Public Shared Sub ShowMsgBox(ByVal Owner As IWin32Window, ByVal message As String)
        Dim mqf As New DialogQuickMessage("", message)

        DlgBox.ShowDialog(mqf, Owner)
    End Sub

    ''' <summary>
    ''' Returns whatever DialogResult DlgBox.ShowDialog gives for the untitled question.
    ''' </summary>
    Public Shared Function ShowQuestionBox(ByVal Owner As IWin32Window, ByVal question As String, ByVal OKString As String, ByVal CancelString As String) As System.Windows.Forms.DialogResult
        Dim mqq As New DialogQuickQuestion("", question, OKString, CancelString)
        Return DlgBox.ShowDialog(mqq, Owner)
    End Function


End Class
