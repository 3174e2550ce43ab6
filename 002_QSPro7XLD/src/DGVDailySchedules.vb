' Shows daily schedule rows from tbl_daily_schedules as start time, playlist and layout, with
' copy, edit and delete icon columns. Both constructors call _New, which loads the scaled icons,
' declares the columns and calls InitDGV. It then wires the click and formatting handlers and
' turns sorting off. A click on an icon cell finds the bound DataRow and raises the matching
' event, so subscribers decide what to do.
Imports TorriLix
Imports System.Windows.Forms

Public Class DGVDailySchedules
    Inherits ZENVAFENDataGridView

    ''' <summary>
    ''' Each event carries the DataRow behind the clicked grid row, so handlers work on table data
    ''' rather than grid cells.
    ''' </summary>
    Public Event EditEvent(ByVal row As DataRow)
    Public Event DeleteEvent(ByVal row As DataRow)
    Public Event CopyEvent(ByVal row As DataRow)

    Private deleteImage As Bitmap
    Private editImage As Bitmap
    Private infoImage As Bitmap
    Private copyImage As Bitmap
    Private noPreviewImage As Bitmap

    Public Sub New(ByVal baseTable As ZENVAFENDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub

    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As ZENVAFENDataTable)
        MyBase.New(dgview, baseTable)

        _New()
    End Sub

    ''' <summary>
    ''' Shared setup that runs after the base constructor. A missing icon file makes the Bitmap
    ''' constructor throw, which aborts construction.
    ''' </summary>
    Public Sub _New()
        Dim table_name As String = "tbl_daily_schedules"

        'Load images
        Dim appPath As String = Application.StartupPath()
        Dim dbusyImgPath As String = appPath & "/Img/delete_icon.png"
        Dim ebusyImgPath As String = appPath & "/Img/edit_icon.png"
        Dim copyImgPath As String = appPath & "/Img/copy_icon.png"

        ' The loaded bitmap is disposed at End Using, which releases the file lock GDI+ holds.
        ' Only the result of ScaleImage is kept.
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
        AddDBColumn(DTDailySchedules.cIndex.start_time.ToString, table_name, "Start Time", 35)
        AddDBColumn(DTDailySchedules.cIndex.playlist_name.ToString, table_name, "Playlist", 43)
        AddDBColumn(DTDailySchedules.cIndex.layout_name.ToString, table_name, "Layout", 43)
        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 15)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 15)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 15)
        ' The column lookups and handlers below depend on InitDGV having created the declared
        ' columns.
        InitDGV()

        ' Event handlers
        AddHandler DGV.CellClick, AddressOf Me.dgv_CellClick
        AddHandler DGV.CellFormatting, AddressOf Me.DGV_CellFormatting

        ' RowTemplate only affects rows created after this point.
        DGV.RowTemplate.Height = 38

        'Make the columns not sortable
        DGV.Columns(DTDailySchedules.cIndex.start_time.ToString).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV.Columns(DTDailySchedules.cIndex.playlist_name.ToString).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV.Columns(DTDailySchedules.cIndex.layout_name.ToString).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV.Columns("copybtn").SortMode = DataGridViewColumnSortMode.NotSortable
        DGV.Columns("editbtn").SortMode = DataGridViewColumnSortMode.NotSortable
        DGV.Columns("deletebtn").SortMode = DataGridViewColumnSortMode.NotSortable
    End Sub

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        ' Row index -1 is the header row, which has no bound item.
        If e.RowIndex >= 0 Then
            ' The cast expects each DataBoundItem to be a DataRowView, so the grid must be bound
            ' through a DataView.
            Dim row As DataRow = CType(grid.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            If e.ColumnIndex = DGV.Columns.Item("editbtn").Index Then
                RaiseEvent EditEvent(row)
            ElseIf e.ColumnIndex = DGV.Columns.Item("deletebtn").Index Then
                RaiseEvent DeleteEvent(row)
            ElseIf e.ColumnIndex = DGV.Columns.Item("copybtn").Index Then
                RaiseEvent CopyEvent(row)
            End If
        End If
    End Sub

    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        ' Only the displayed text of start_time changes; the stored value stays a date.
        If grid.Columns(e.ColumnIndex).Name.Equals(DTDailySchedules.cIndex.start_time.ToString) Then
            Dim row As DataGridViewRow = grid.Rows(e.RowIndex)
            Try
                ' For example, 14:05 shows as 02:05 PM. A DBNull or unconvertible value makes
                ' CDate throw, and the cell then shows ?.
                Dim cell_value As Date = CDate(row.Cells(DTDailySchedules.cIndex.start_time.ToString).Value)
                e.Value = cell_value.ToString("hh:mm tt")
            Catch ex As Exception
                e.Value = "?"
            End Try
        End If
    End Sub
End Class
