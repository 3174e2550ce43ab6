''' <summary>
''' Edits the options of the HTML5 preview that the Publish dialog writes next to the published
''' layout.
''' </summary>
Public Class DialogPreviewOptions

    ''' <summary>
    ''' RotationMode: 0 no rotation, 1 turn the video against a portrait canvas's rotation,
    ''' 2 clockwise, 3 counter-clockwise. ScalePercent is a percentage of the landscape canvas
    ''' size, so it starts at 100.
    ''' </summary>
    Public Class PeviewOptions
        Public RotationMode As Integer = 0
        Public ScalePercent As Integer = 100
        Public HideScrollBars As Boolean = False
        Public MinifyHTML As Boolean = False
    End Class

    Private mOpts As PeviewOptions

    ''' <summary>
    ''' OK writes the choices back into opts; Cancel leaves it unchanged.
    ''' </summary>
    Public Shared Function RunDialog(ByVal opts As PeviewOptions) As DialogResult
        Dim dlg As New DialogPreviewOptions()
        dlg.mOpts = opts
        Dim res As DialogResult = dlg.ShowDialog()
        dlg.Dispose()
        Return res
    End Function

    Private Function RotationButtons() As RadioButton()
        Return New RadioButton() {rbRotateNone, rbRotatePortrait, rbRotateCW, rbRotateCCW}
    End Function

    Private Sub DialogPreviewOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rbs As RadioButton() = RotationButtons()
        If mOpts.RotationMode >= 0 AndAlso mOpts.RotationMode < rbs.Length Then
            rbs(mOpts.RotationMode).Checked = True
        Else
            rbRotateNone.Checked = True
        End If
        nudScale.Value = Math.Max(nudScale.Minimum, Math.Min(nudScale.Maximum, mOpts.ScalePercent))
        chkbHideScrollBars.Checked = mOpts.HideScrollBars
        chkbMinifyHTML.Checked = mOpts.MinifyHTML
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim rbs As RadioButton() = RotationButtons()
        For i As Integer = 0 To rbs.Length - 1
            If rbs(i).Checked Then mOpts.RotationMode = i
        Next
        mOpts.ScalePercent = CInt(nudScale.Value)
        mOpts.HideScrollBars = chkbHideScrollBars.Checked
        mOpts.MinifyHTML = chkbMinifyHTML.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
