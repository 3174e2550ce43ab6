Imports LayoutLib

''' <summary>
''' Writes one layout as a plain website (LayoutUtils.ConvertLayoutToNormalWebsite) into a folder
''' the user picks.
''' </summary>
Public Class DialogExportHTML
    Private mDataManager As DataManagerQS

    ''' <summary>
    ''' The constructor is private, so RunDialog is the only way to open this dialog.
    ''' </summary>
    Private Sub New(ByVal dm As DataManagerQS)
        Me.InitializeComponent()
        mDataManager = dm
    End Sub

    Public Shared Function RunDialog(ByVal dm As DataManagerQS) As DialogResult
        Dim dlg As New DialogExportHTML(dm)
        Dim res As DialogResult = dlg.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after the result is read.
        dlg.Dispose()
        Return res
    End Function

    Private Sub DialogExportHTML_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cboxLayout.Items.Clear()
        ' Rows whose template name is empty are not offered in the list.
        For Each dr As DataRow In mDataManager.DataTableTemplateInfo.Table.Rows
            Dim nm As String = CType(mDataManager.DataTableTemplateInfo.GetData(dr, DTTemplateInfo.cIndex.template_name, ""), String)
            If nm.Length > 0 Then
                Me.cboxLayout.Items.Add(nm)
            End If
        Next
        If Me.cboxLayout.Items.Count > 0 Then
            Me.cboxLayout.SelectedIndex = 0
        End If
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' Rows.Find looks up the table's key by the chosen text. With no layouts the text is "",
        ' the lookup misses and the export stops with "layout not found".
        Dim layoutName As String = Me.cboxLayout.Text
        Dim errstr As String = ""
        Dim DTI As DTTemplateInfo = mDataManager.DataTableTemplateInfo
        Dim dr As DataRow = DTI.Table.Rows.Find(layoutName)
        If IsNothing(dr) Then
            CodeProject.Dialog.MsgBox.Show(Me, "layout not found", "")
            Return
        End If

        Using fbd As New FolderBrowserDialog
        fbd.Description = "Folder for the website of " & layoutName
        If fbd.ShowDialog(Me) <> DialogResult.OK Then Return

        ' tmpDir stays "" for an inline layout, so the Finally block deletes only a folder created
        ' here.
        Dim tmpDir As String = ""
        Dim ok As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The canvas is rebuilt from the stored template data and named after its row.
            Dim lc As LayoutCanvas = LayoutCanvas.DeSerialize(CType(DTI.GetData(dr, DTTemplateInfo.cIndex.template_data, ""), String))
            lc.CanvasName = layoutName
            Dim ldfile As String = CType(DTI.GetData(dr, DTTemplateInfo.cIndex.template_base, ""), String)
            ' As in Publish: a layout kept in a .ld file has its files unpacked to a temp folder
            ' first; an inline one points at them where they are.
            If ldfile.StartsWith("<?xml") Then
                ok = True
            Else
                tmpDir = TempFolder.CreateEmptyRandomTempFolder(errstr)
                ' AndAlso skips the adjustment when no temp folder could be made; ok is then
                ' False, and errstr keeps the message from CreateEmptyRandomTempFolder.
                ok = tmpDir.Length > 0 AndAlso LayoutUtils.AdjustLayoutCanvasExternalReferences(lc, ldfile, tmpDir, errstr)
            End If
            If ok Then
                ' The website is written straight into the picked folder, with scroll bars hidden
                ' when the checkbox is ticked.
                ok = LayoutUtils.ConvertLayoutToNormalWebsite(lc, layoutName, fbd.SelectedPath, Me.chkbHideScrollBars.Checked, errstr)
            End If
        Catch ex As Exception
            ' An exception is reported through the same failure message as a False result.
            errstr = ex.Message
            ok = False
        Finally
            ' A non-zero Length converts to True. The cleanup and the cursor reset run after
            ' success, failure and exceptions alike.
            If tmpDir.Length Then Util.DeleteDirAndSubDirs(tmpDir)
            Me.Cursor = Cursors.Default
        End Try

        ' On success the dialog closes with OK; on failure it stays open so the user can pick
        ' another folder or layout.
        If ok Then
            CodeProject.Dialog.MsgBox.Show(Me, "Export Succeeded!", "")
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            CodeProject.Dialog.MsgBox.Show(Me, "Export failed, " & errstr, "")
        End If
        End Using
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
