''' <summary>
''' Picks the tuner channel a button plays and for how long. The caller sets Channel, Duration and
''' PlayAlways before showing the dialog and reads them after OK.
''' </summary>
Public Class DialogSelectTuner

    Private mChannel As String = ""
    Private mDuration As String = ""
    Private mPlayAlways As Boolean = False

    Public Property Channel() As String
        Get
            Return mChannel
        End Get
        Set(ByVal value As String)
            mChannel = value
        End Set
    End Property

    ''' <summary>
    ''' Seconds, as text; "0" when PlayAlways is set.
    ''' </summary>
    Public Property Duration() As String
        Get
            Return mDuration
        End Get
        Set(ByVal value As String)
            mDuration = value
        End Set
    End Property

    Public Property PlayAlways() As Boolean
        Get
            Return mPlayAlways
        End Get
        Set(ByVal value As Boolean)
            mPlayAlways = value
        End Set
    End Property

    Private Sub DialogSelectTuner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbChannel.Text = mChannel
        Dim secs As Integer = 0
        Integer.TryParse(mDuration, secs)
        nudDuration.Value = Math.Min(Math.Max(secs, 0), nudDuration.Maximum)
        chkbPlayAlways.Checked = mPlayAlways
        nudDuration.Enabled = Not mPlayAlways
    End Sub

    Private Sub chkbPlayAlways_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbPlayAlways.CheckedChanged
        nudDuration.Enabled = Not chkbPlayAlways.Checked
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The button configuration stores "channel, duration", so a comma cannot be part of the channel.
        Dim ch As String = tbChannel.Text.Trim
        If ch.Length = 0 OrElse ch.Contains(",") Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a channel such as 14-1", "")
            Exit Sub
        End If
        mChannel = ch
        mPlayAlways = chkbPlayAlways.Checked
        If mPlayAlways Then
            mDuration = "0"
        Else
            mDuration = CInt(nudDuration.Value).ToString
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
