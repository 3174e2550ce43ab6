''' <summary>
''' Asks for the name to save the button configuration under. The caller presets ConfigurationName
''' and reads it after OK; overwriting an existing name is the caller's question.
''' </summary>
Public Class DialogSaveButtonConfig

    Private mConfigurationName As String = ""

    Public Property ConfigurationName() As String
        Get
            Return mConfigurationName
        End Get
        Set(ByVal value As String)
            mConfigurationName = value
        End Set
    End Property

    Private Sub DialogSaveButtonConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbConfigurationName.Text = mConfigurationName
        tbConfigurationName.SelectAll()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim name As String = tbConfigurationName.Text.Trim
        If name.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a configuration name", "")
            Exit Sub
        End If
        mConfigurationName = name
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
