' Stand-in for DialogBox.DlgBox (an outside dialog helper): shows a form as a modal dialog centred on its owner.
''' <summary>
''' Shows dialogs centred on the window that owns them.
''' </summary>
Public Class DlgBox

    ''' <summary>
    ''' Places dlg over the middle of owner's form (or the screen when there is no owner) and shows it modally.
    ''' </summary>
    Public Shared Function ShowDialog(ByVal dlg As Form, ByVal owner As IWin32Window) As DialogResult
        Dim ownerControl As Control = TryCast(owner, Control)
        If ownerControl IsNot Nothing AndAlso ownerControl.FindForm() IsNot Nothing Then
            Dim area As Rectangle = ownerControl.FindForm().Bounds
            dlg.StartPosition = FormStartPosition.Manual
            dlg.Location = New Point(area.Left + (area.Width - dlg.Width) \ 2, area.Top + (area.Height - dlg.Height) \ 2)
        Else
            dlg.StartPosition = FormStartPosition.CenterScreen
        End If
        Return dlg.ShowDialog(owner)
    End Function

End Class
