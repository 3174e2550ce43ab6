' Exports one stored layout, chosen from a combo box filled from the data manager's template
' table, by one of two routes. The older route runs on the UI thread and keeps the dialog open on
' failure. The newer route looks up the layout row, asks for a zip path and reads the designer
' file text. It then runs the export on a worker thread while the controls and closing are
' disabled. TSClose brings the result back to the UI thread, where it re-enables the form, reports
' the result and closes the form.
Imports LayoutDesigner.Publish

Public Class DialogExportLayout
    Private mDataManager As DataManagerQS
    ''' <summary>
    ''' Holds a Boolean; while it is False, FormClosing cancels every close, including the Close
    ''' inside TSClose, so EnableItems(True) has to run before that close.
    ''' </summary>
    Private mBAllowClose As Object = True


    ''' <summary>
    ''' Bundles the export parameters and target path so both pass as the single Object that
    ''' Thread.Start accepts.
    ''' </summary>
    Private Class DoExportData
        Public eo As PerformZENVAFEN2ExportFromLDParmeters
        Public filename As String = ""
        Public Sub New(eo As PerformZENVAFEN2ExportFromLDParmeters, fname As String)
            Me.eo = eo
            Me.filename = fname
        End Sub
    End Class

    Private Shared Form As DialogExportLayout
    ''' <summary>
    ''' Matches TSClose's signature so the worker can marshal the call through Invoke.
    ''' </summary>
    Private Delegate Sub TSCloseDelegate(ByVal gotError As Boolean, ByVal errmsg As String)

    ''' <summary>
    ''' Private, so ShowExportDialog is the only way to create the dialog with its data manager.
    ''' </summary>
    Private Sub New(ByVal dm As DataManagerQS)
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mDataManager = dm
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        If Me.rbZENVAFENOld.Checked Then
            Dim errormsg As String = ""
            If LayoutImportExport.NewPerformZENVAFENExport(mDataManager, Me.cboxLayout.Text, errormsg) = False Then
                ' Cancelling by the user shows no message and leaves the dialog open, as any other
                ' failure does.
                If errormsg <> "operation canceled" Then
                    CodeProject.Dialog.MsgBox.Show(Me, "Export failed, " & errormsg, "")
                End If
            Else
                CodeProject.Dialog.MsgBox.Show(Me, "Export Succeeded!", "")
                ' Pass OK up to owner
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Else
            Dim errormsg As String = ""
            Dim layoutname As String = Me.cboxLayout.Text
            ' Find searches by the table's primary key, so this treats the combo text as that key;
            ' an unknown name stops before any file prompt.
            Dim drv As DataRow = mDataManager.DataTableTemplateInfo.Table.Rows.Find(Me.cboxLayout.Text)
            If IsNothing(drv) Then
                errormsg = "layout not found"
                CodeProject.Dialog.MsgBox.Show(Me, errormsg)
                Return
            End If
            Dim savefile As New SaveFileDialog
            ' For a layout named "Lobby" the suggested file name is "Lobby.zip".
            savefile.FileName = layoutname & ".zip"
            savefile.Filter = "Zip file | *.zip"
            savefile.OverwritePrompt = True
            If savefile.ShowDialog = DialogResult.OK Then
                Dim ldFileString As String = Nothing
                ' Column 3 holds the designer file text; a DBNull value leaves ldFileString as
                ' Nothing and aborts the export.
                If Not IsDBNull(drv(3)) Then ldFileString = CType(drv(3), String)
                If IsNothing(ldFileString) Then
                    CodeProject.Dialog.MsgBox.Show(Me, "Unable to read from designer file from database")
                    Return
                End If

                Dim eo As New PerformZENVAFEN2ExportFromLDParmeters()
                eo.layoutName = layoutname
                eo.playlistName = "f9"
                eo.ldfile = ldFileString

                ' Disabling comes before the thread starts, so neither a second export nor a close
                ' can begin while it runs.
                Me.EnableItems(False)
                Dim t As New System.Threading.Thread(AddressOf DoZENVAFENExport)
                ' The apartment state can only be set before Start, so it is set here.
                t.SetApartmentState(Threading.ApartmentState.STA)
                Dim ud As New DoExportData(eo, savefile.FileName)
                t.Start(ud)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Cursor, buttons and close permission are switched together, so the form is either fully busy
    ''' or fully usable.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)
        If enable Then
            Me.Cursor = Cursors.Default
        Else
            Me.Cursor = Cursors.WaitCursor
        End If
        Me.btnExport.Enabled = enable
        Me.Cancel_Button.Enabled = enable
        Me.mBAllowClose = enable
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns OK only after a successful export; Cancel, a closed window or a failed threaded
    ''' export give another result.
    ''' </summary>
    Public Shared Function ShowExportDialog(dm As DataManagerQS) As DialogResult
        Using dlg As New DialogExportLayout(dm)
            Return dlg.ShowDialog
        End Using
    End Function

    Private Sub DialogExportLayout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.cboxLayout.Items.Clear()
        For Each dr As DataRow In mDataManager.DataTableTemplateInfo.Table.Rows
            Dim nm As String = CType(mDataManager.DataTableTemplateInfo.GetData(dr, 0, ""), String)
            ' Rows with an empty name in column 0 are left out of the list.
            If (nm.Length > 0) Then
                Me.cboxLayout.Items.Add(nm)
            End If
        Next
        Dim templateAssoc As List(Of DataRow) = Main.DGVTemplates.GetSelectedRows()
        Dim curTemplate As String = ""
        If templateAssoc.Count > 0 Then
            ' The first selected row's column 0 on the main templates grid is used as the
            ' preselected layout.
            curTemplate = CType(templateAssoc(0)(0), String)
        End If
        If curTemplate.Length > 0 Then
            Me.cboxLayout.SelectedItem = curTemplate
        Else
            ' When nothing is preselected and the list is not empty, the first layout is chosen.
            If Me.cboxLayout.Items.Count > 0 Then
                Me.cboxLayout.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so it touches no controls itself and reports only through
    ''' TSClose.
    ''' </summary>
    Private Sub DoZENVAFENExport(ByVal userData As Object)
        Dim ud As DoExportData = CType(userData, DoExportData)
        Dim errmsg As String = ""
        Dim result As Boolean = LayoutDesigner.Publish.PerformZENVAFEN2ExportFromLD(ud.eo, ud.filename, errmsg)
        If result = False Then
            Me.TSClose(True, errmsg)
            Return
        End If
        Me.TSClose(False, "")
    End Sub

    Public Sub TSClose(ByVal gotError As Boolean, ByVal errmsg As String)
        If Me.InvokeRequired Then
            Dim d As New TSCloseDelegate(AddressOf TSClose)
            ' Invoke blocks the worker until the UI thread has finished this same method.
            Me.Invoke(d, New Object() {gotError, errmsg})
        Else
            ' Re-enabling first sets mBAllowClose to True; otherwise FormClosing would cancel the
            ' Close below.
            Me.EnableItems(True)
            If gotError Then
                CodeProject.Dialog.MsgBox.Show(Me, "Export failed, " & errmsg, "")
            Else
                CodeProject.Dialog.MsgBox.Show(Me, "Export Succeeded!", "")
                ' Pass OK up to owner
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
            ' Closes on both outcomes; after a failure DialogResult was never set to OK, so the
            ' caller does not see success.
            Me.Close()
        End If
    End Sub

    Private Sub DialogExportLayout_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not mBAllowClose Then
            e.Cancel = True
        End If
    End Sub
End Class
