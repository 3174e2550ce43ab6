' Button handlers for the template panel, each handing its work to Main. Adding and deleting rows
' work as in the playlist panel, but on Main.DGVTemplates; export, import and HTML publishing
' receive Main.DataManager.
Imports Oli.Controls
Imports System.Windows.Forms
Imports LayoutLib
Public Class UCTemplatePanel

    Private Sub btnNewTemplate_Click(sender As System.Object, e As System.EventArgs) Handles btnNewTemplate.Click
        Main.TemplateNewRow()
    End Sub

    Private Sub btnClearSelected_Click(sender As System.Object, e As System.EventArgs) Handles btnClearSelected.Click
        ' Only selected rows are gathered, and TemplateDeleteRows is called after the loop over
        ' Rows ends.
        Dim temGotorow As New List(Of DataGridViewRow)
        For Each GotoRows As DataGridViewRow In Main.DGVTemplates.DGV.Rows
            If GotoRows.Selected = True Then
                temGotorow.Add(GotoRows)
            End If
        Next
        Main.TemplateDeleteRows(Main.DGVTemplates, temGotorow)
    End Sub

    Private Sub btnClearAll_Click(sender As System.Object, e As System.EventArgs) Handles btnClearAll.Click
        Dim temGotorow As New List(Of DataGridViewRow)
        For Each GotoRows As DataGridViewRow In Main.DGVTemplates.DGV.Rows
            temGotorow.Add(GotoRows)
        Next
        Main.TemplateDeleteRows(Main.DGVTemplates, temGotorow)
    End Sub

    Private Sub btnExport_Click(sender As System.Object, e As System.EventArgs) Handles btnExport.Click
        DialogExportLayout.ShowExportDialog(Main.DataManager)
    End Sub


    Private Sub btnImport_Click(sender As System.Object, e As System.EventArgs) Handles btnImport.Click
        Dim msg As String = ""
        ' A False return is a failure, and msg then holds the reason; when msg is exactly "import
        ' canceled", no message box is shown.
        If LayoutImportExport.PerformImport(Main.DataManager, msg) = False AndAlso msg <> "import canceled" Then
            CodeProject.Dialog.MsgBox.Show(Me, "Import failed, " & msg, "")
        End If
    End Sub

    Private Sub btnImportSample_Click(sender As System.Object, e As System.EventArgs)
        Dim msg As String = ""
        ' The sample import follows the same rule: only a failure that is not a cancellation is
        ' shown.
        If LayoutImportExport.PerformImportSample(Main.DataManager, msg) = False AndAlso msg <> "import canceled" Then
            CodeProject.Dialog.MsgBox.Show(Me, "Import failed, " & msg, "")
        End If
    End Sub

    Private Sub btnLayoutDesigner_Click(sender As Object, e As System.EventArgs)
        ' Each click creates a new designer window and shows it without blocking, so several
        ' windows can be open at once.
        Dim win As New LayoutDesigner.MainWindow
        win.Show()
    End Sub

    Private Sub btnPublishHTML_Click(sender As System.Object, e As System.EventArgs) Handles btnPublishHTML.Click
        DialogExportHTML.RunDialog(Main.DataManager)
    End Sub

End Class
