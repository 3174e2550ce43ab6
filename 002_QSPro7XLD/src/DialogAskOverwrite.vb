''' <summary>
''' Asks whether a file that is already in a media table is replaced. The media panels use the
''' default instance: they set tbMessage, show the dialog and then read Result.
''' </summary>
Public Class DialogAskOverwrite

    ''' <summary>
    ''' None is what a close without a button gives, so the caller treats it as No for this file.
    ''' </summary>
    Public Enum CustomResult
        None
        Yes
        No
        YesToAll
        NoToall
    End Enum

    Private mResult As CustomResult = CustomResult.None

    Public ReadOnly Property Result() As CustomResult
        Get
            Return mResult
        End Get
    End Property

    Private Sub SetResult(ByVal res As CustomResult)
        mResult = res
        Me.Close()
    End Sub

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        SetResult(CustomResult.Yes)
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        SetResult(CustomResult.No)
    End Sub

    Private Sub btnYesToAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYesToAll.Click
        SetResult(CustomResult.YesToAll)
    End Sub

    Private Sub btnNoToAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoToAll.Click
        SetResult(CustomResult.NoToall)
    End Sub

    ''' <summary>
    ''' The default instance is shown again for every file, so each showing starts with no answer
    ''' and a close without a button does not repeat the previous one.
    ''' </summary>
    Private Sub DialogAskOverwrite_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            mResult = CustomResult.None
        End If
    End Sub
End Class
