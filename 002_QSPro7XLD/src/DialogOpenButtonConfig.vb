''' <summary>
''' Picks one of the button configurations saved in the database.
''' </summary>
Public Class DialogOpenButtonConfig

    ''' <summary>
    ''' Holds the picked configuration name; it stays "" until OK is pressed, because Load clears it
    ''' each time the form opens.
    ''' </summary>
    Private mSelectedConfiguration As String = ""

    ''' <summary>
    ''' Returns "" after Cancel or after the window is closed, because only OK_Button_Click sets the
    ''' field.
    ''' </summary>
    Public Function SelectedConfiguration() As String
        Return mSelectedConfiguration
    End Function

    Private Sub DialogOpenButtonConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mSelectedConfiguration = ""
        lbConfigurations.Items.Clear()
        ' Adds one entry per row, in table row order, with "" passed to GetData as the fallback
        ' for the name column.
        For Each dr As DataRow In Main.DataManager.DataTableButtonConfig.Table.Rows
            lbConfigurations.Items.Add(Main.DataManager.DataTableButtonConfig.GetData(dr, DTButtonConfig.Columns.ButtonConfigurationName, ""))
        Next
        ' OK starts disabled because nothing is selected yet, so OK_Button_Click never reads an
        ' empty SelectedItem.
        OK_Button.Enabled = False
    End Sub

    Private Sub lbConfigurations_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbConfigurations.SelectedIndexChanged
        OK_Button.Enabled = lbConfigurations.SelectedIndex >= 0
    End Sub

    Private Sub lbConfigurations_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbConfigurations.DoubleClick
        ' A double-click with no item selected does nothing; otherwise it takes the same path as
        ' pressing OK.
        If lbConfigurations.SelectedIndex >= 0 Then OK_Button.PerformClick()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        mSelectedConfiguration = CStr(lbConfigurations.SelectedItem)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
