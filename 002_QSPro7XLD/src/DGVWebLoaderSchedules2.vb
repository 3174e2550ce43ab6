' Shows web loader schedule rows from tbl_web_loader_schedules2 as start, type, playlist and
' layout, with copy, edit and delete icon columns. Setup matches the daily schedule grid: _New
' loads the scaled icons, declares the columns, calls InitDGV, then wires the click and formatting
' handlers. Icon clicks raise EditEvent, DeleteEvent or CopyEvent with the bound DataRow for
' subscribers to act on. Cells in a column named previews get their image from the shared
' PreviewManager at display time.
Imports TorriLix
Imports System.Windows.Forms

Public Class DGVWebLoaderSchedules2
    Inherits ZENVAFENDataGridView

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

    Public Sub _New()
        Dim table_name As String = "tbl_web_loader_schedules2"

        'Load images
        Dim appPath As String = Application.StartupPath()
        Dim dbusyImgPath As String = appPath & "/Img/delete_icon.png"
        Dim ebusyImgPath As String = appPath & "/Img/edit_icon.png"
        Dim copyImgPath As String = appPath & "/Img/copy_icon.png"

        ' The source bitmap is disposed at End Using, which releases its file lock; the field
        ' keeps the scaled result.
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
        AddDBColumn(DTWebLoaderSchedule2.cIndex.start_date.ToString, table_name, "Start", 35)
        AddDBColumn(DTWebLoaderSchedule2.cIndex.schedule_type.ToString, table_name, "Type", 23)
        AddDBColumn(DTWebLoaderSchedule2.cIndex.playlist_name.ToString, table_name, "Playlist", 43)
        AddDBColumn(DTWebLoaderSchedule2.cIndex.layout_name.ToString, table_name, "Layout", 43)
        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 15)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 15)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 15)
        ' Columns must be declared before InitDGV. The handlers are attached only after it runs.
        InitDGV()

        ' Event handlers
        AddHandler DGV.CellClick, AddressOf Me.dgv_CellClick
        AddHandler DGV.CellFormatting, AddressOf Me.DGV_CellFormatting

        DGV.RowTemplate.Height = 38
    End Sub

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        ' Row -1 is the header and has no DataRowView to cast.
        If e.RowIndex >= 0 Then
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


    ''' <summary>
    ''' Only cells in a column named previews are replaced, and only their displayed value.
    ''' </summary>
    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            ' TryCast gives Nothing for DBNull or any value that is not a string, so such rows
            ' take the no-preview branch instead of throwing. The ID is read from the column named
            ' after DTPlaylistInfo's preview_id.
            Dim preview_id As String = TryCast(grid.Rows(e.RowIndex).Cells(DTPlaylistInfo.cIndex.preview_id.ToString).Value, String)
            If preview_id Is Nothing Then
                e.Value = noPreviewImage
            Else
                ' An ID equal to NoPreviewID is treated as having no preview, so no image is
                ' requested.
                If preview_id = PreviewManager.Instance().NoPreviewID Then
                    e.Value = noPreviewImage
                Else
                    Dim preview As Bitmap = PreviewManager.Instance().GetPreview(preview_id)
                    ' A reference comparison detects when GetPreview returned the manager's own
                    ' placeholder. That case, like the two above, shows this grid's
                    ' noPreviewImage, so every missing-preview path displays the same image.
                    If Object.ReferenceEquals(preview, PreviewManager.Instance().NoPreviewImage) Then
                        e.Value = noPreviewImage
                    Else
                        e.Value = preview
                    End If
                End If
            End If
        End If

    End Sub
End Class
