' Shows tbl_schedules2 rows as schedule name and description, with copy, edit and delete icon
' columns. _New is shared by both constructors; it loads the scaled icons, declares the columns,
' calls InitDGV and hooks cell clicks. The other grids here raise events, but clicks in this one
' call routines on the application's Main form directly.
Imports TorriLix
Imports System.Windows.Forms

Public Class DGVSchedules2
    Inherits ZENVAFENDataGridView

    Private deleteImage As Bitmap
    Private editImage As Bitmap
    Private infoImage As Bitmap
    Private copyImage As Bitmap

    Public Sub New(ByVal baseTable As ZENVAFENDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub

    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As ZENVAFENDataTable)
        MyBase.New(dgview, baseTable)

        _New()
    End Sub

    Public Sub _New()
        Dim table_name As String = "tbl_schedules2"

        'Load images
        Dim appPath As String = Application.StartupPath()
        Dim dbusyImgPath As String = appPath & "/Img/delete_icon.png"
        Dim ebusyImgPath As String = appPath & "/Img/edit_icon.png"
        Dim copyImgPath As String = appPath & "/Img/copy_icon.png"

        ' Each source bitmap is disposed after scaling, so only the scaled copies stay in the
        ' fields.
        Using deleteSrc As New Bitmap(dbusyImgPath)
            deleteImage = Util.ScaleImage(0.7F, deleteSrc)
        End Using
        Using editSrc As New Bitmap(ebusyImgPath)
            editImage = Util.ScaleImage(0.7F, editSrc)
        End Using
        Using copySrc As New Bitmap(copyImgPath)
            copyImage = Util.ScaleImage(0.7F, copySrc)
        End Using

        'Init data view
        AddDBColumn(DTScheduleInfo2.cIndex.schedule_name.ToString, table_name, "Schedule Name", 70)
        AddDBColumn(DTScheduleInfo2.cIndex.description.ToString, table_name, "Description", 180)
        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 26)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 26)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 26)
        InitDGV()

        ' Event handlers
        AddHandler DGV.CellClick, AddressOf Me.dgv_CellClick

        ' Applies to rows created after this point.
        DGV.RowTemplate.Height = 38
    End Sub

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        ' Header clicks (row -1) are ignored. Clicks on the two text columns match no branch and
        ' do nothing.
        If e.RowIndex >= 0 Then
            Dim row As DataRow = CType(grid.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            If e.ColumnIndex = DGV.Columns.Item("editbtn").Index Then
                My.Forms.Main.Schedule2EditRow(row)
            ElseIf e.ColumnIndex = DGV.Columns.Item("deletebtn").Index Then
                ' The delete routine takes a list, so the single clicked grid row is wrapped in a
                ' one-element list and this grid is passed with it. Edit and copy receive the
                ' bound DataRow instead.
                Dim row_list As New List(Of DataGridViewRow)
                row_list.Add(grid.Rows(e.RowIndex))
                My.Forms.Main.Schedule2DeleteRows(Me, row_list)
            ElseIf e.ColumnIndex = DGV.Columns.Item("copybtn").Index Then
                My.Forms.Main.Schedule2CopyRow(row)
            End If
        End If
    End Sub
End Class
