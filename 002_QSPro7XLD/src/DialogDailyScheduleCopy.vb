''' <summary>
''' Shows a modal picker of seven weekday buttons, one of which can be greyed out, and returns the
''' chosen day as a lowercase English name. RunDialog builds the form, disables the button matching
''' the given day and shows it. Each day button's handler stores its name in PickedDay and closes
''' the form with an OK result, which RunDialog turns into its return value; any other way of
''' closing gives an empty string.
''' </summary>
Public Class DialogDailyScheduleCopy
    ''' <summary>
    ''' Holds the lowercase day name set by the last day button clicked, and stays empty if the form
    ''' closes without one; RunDialog reads it only after an OK result.
    ''' </summary>
    Private PickedDay As String = ""

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ' This function allows the caller to easily set the Text of the 
    ' dialog and display it.  It returns the picked day 
    ' if the DialogResult is DialogResult.OK.
    Public Shared Function RunDialog(ByVal titleText As String, ByVal DisabledDay As String) As String
        Using newDialog As New DialogDailyScheduleCopy()
        newDialog.Text = titleText
        ' Matching is case-insensitive, so "Monday" and "MONDAY" both disable btnMonday; a name
        ' matching none of the seven cases leaves every button enabled.
        Select Case DisabledDay.ToLower
            Case "sunday"
                newDialog.btnSunday.Enabled = False
            Case "monday"
                newDialog.btnMonday.Enabled = False
            Case "tuesday"
                newDialog.btnTuesday.Enabled = False
            Case "wednesday"
                newDialog.btnWednesday.Enabled = False
            Case "thursday"
                newDialog.btnThursday.Enabled = False
            Case "friday"
                newDialog.btnFriday.Enabled = False
            Case "saturday"
                newDialog.btnSaturday.Enabled = False
        End Select

        ' Closing through the window's close box gives a result other than OK and therefore an
        ' empty string; PickedDay is read before the Using block disposes the form.
        If newDialog.ShowDialog() = DialogResult.OK Then
            Return newDialog.PickedDay
        Else
            Return ""
        End If
        End Using
    End Function

    Private Sub btnSunday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSunday.Click
        ' Each day button uses the same lowercase spelling that the Select Case matches, so a
        ' returned day can be passed straight back in as DisabledDay.
        PickedDay = "sunday"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnMonday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMonday.Click
        PickedDay = "monday"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnTuesday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTuesday.Click
        PickedDay = "tuesday"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnWednesday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWednesday.Click
        PickedDay = "wednesday"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnThursday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThursday.Click
        PickedDay = "thursday"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnFriday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFriday.Click
        PickedDay = "friday"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnSaturday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaturday.Click
        PickedDay = "saturday"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
