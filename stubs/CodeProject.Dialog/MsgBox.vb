' Stand-in for CodeProject.Dialog.MsgBox (an outside message box library): shows a real Windows Forms message box.
''' <summary>
''' Message box with an optional owner, caption, buttons and icon; returns the button the user pressed.
''' </summary>
Public Class MsgBox

    Public Shared Function Show(ByVal text As String, Optional ByVal caption As String = "", _
                                Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK) As DialogResult
        Return MessageBox.Show(text, caption, buttons)
    End Function

    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, Optional ByVal caption As String = "", _
                                Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
                                Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult
        Return MessageBox.Show(owner, text, caption, buttons, icon)
    End Function

End Class
