' Builds a playlist grid on top of ZENVAFENDataGridView. Both constructors call _New. It loads and
' shrinks the copy, edit and delete icons, registers the columns against tbl_playlist_info, and
' wires two grid events. CellFormatting fills the preview column on demand: it reads the hidden
' preview_id cell, asks PreviewManager for the image, and falls back to a local placeholder.
' CellClick maps clicks on the three icon columns to Main, passing either the clicked row's
' DataRow or the grid row itself. The icons must be loaded before the columns that display them
' are added.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports TorriLix

Public Class DGVPlaylists
    Inherits ZENVAFENDataGridView

    Private deleteImage As Bitmap
    Private editImage As Bitmap
    Private infoImage As Bitmap
    Private copyImage As Bitmap
    ''' <summary>
    ''' Loaded from noPLpreview.jpg. It is shown for every row whose preview is absent or resolves
    ''' to the manager's own no-preview placeholder.
    ''' </summary>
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
    ''' Order matters here. The scaled icons must exist before AddFixedImageColumn receives them,
    ''' and InitDGV runs before any column is looked up by name through DGV.Columns.
    ''' </summary>
    Public Sub _New()
        Dim tbl As String = "tbl_playlist_info"

        Dim ApplicationStartupPath As String = Application.StartupPath

        ' Delete Image
        Dim deleteImageFilePath As String = ApplicationStartupPath & "/Img/delete_icon.png"
        ' Edit Image
        Dim editImageFilePath As String = ApplicationStartupPath & "/Img/edit_icon.png"
        ' Copy Image
        Dim copyImageFilePath As String = ApplicationStartupPath & "/Img/copy_icon.png"

        'Scale images
        Using srcBitmap As New Bitmap(deleteImageFilePath)
            ' The Using block disposes the file-backed source bitmap as soon as the scaled copy is
            ' drawn, which releases the icon file. Only the 70% copy is kept.
            deleteImage = DGVPlaylists.ScaleImage(0.7F, srcBitmap)
        End Using
        Using srcBitmap As New Bitmap(editImageFilePath)
            editImage = DGVPlaylists.ScaleImage(0.7F, srcBitmap)
        End Using
        Using srcBitmap As New Bitmap(copyImageFilePath)
            copyImage = DGVPlaylists.ScaleImage(0.7F, srcBitmap)
        End Using

        ' Playlist Name
        AddDBColumn(DTPlaylistInfo.cIndex.playlist_name.ToString, tbl, "Playlist Name", 70)
        ' Description
        AddDBColumn(DTPlaylistInfo.cIndex.description.ToString, tbl, "Description", 80)
        ' Preview
        AddImageColumn("previews", "Preview", True, 100)
        ' Preview ID
        AddHiddenDBColumn(DTMedia.cIndex.preview_id.ToString, tbl, "preview_id", 162)
        ' Copy
        AddFixedImageColumn("copybtn", "Copy", CType(copyImage, Image), True, 26)
        ' Edit
        AddFixedImageColumn("editbtn", "Edit", CType(editImage, Image), True, 26)
        ' Delete
        AddFixedImageColumn("deletebtn", "Delete", CType(deleteImage, Image), True, 26)

        ' Init Data Grid View
        InitDGV()
        ' Image Alignment
        DGV.Columns("previews").CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
        ' dgv_CellClick resolves the button columns by name on every click. Renaming a column
        ' above therefore needs the same change in the handler.
        AddHandler DGV.CellClick, AddressOf dgv_CellClick

        'No Preview Image
        Dim noPreviewImageFilePath As String = ApplicationStartupPath & "/Img/noPLpreview.jpg"
        ' Not wrapped in Using, because the formatter hands this same instance to the cell on
        ' every no-preview row.
        noPreviewImage = New Bitmap(noPreviewImageFilePath)

        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting

        DGV.RowTemplate.Height = 38
    End Sub

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)
        ' RowIndex is -1 for a column header click, so header clicks are skipped. The
        ' DataBoundItem cast assumes the grid is bound to a DataView. A click on any column other
        ' than the three buttons does nothing.
        If e.RowIndex >= 0 Then
            Dim dr As DataRow = CType(grid.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            If e.ColumnIndex = DGV.Columns("editbtn").Index Then
                ' This is the edit button.
                Main.PlaylistEditRow(dr)
            ElseIf e.ColumnIndex = DGV.Columns("deletebtn").Index Then
                ' This is the delete button
                Dim rows As New List(Of DataGridViewRow)
                ' Delete goes through the multi-row call with a one-element list and this wrapper
                ' as owner. Edit and copy receive only the DataRow.
                rows.Add(grid.Rows(e.RowIndex))
                Main.PlaylistDeleteRows(Me, rows)
            ElseIf e.ColumnIndex = DGV.Columns("copybtn").Index Then
                ' This is copy button.
                Main.PlaylistCopyRow(dr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a new bitmap scaled by scale_factor. For example, a 40x40 icon at 0.7 becomes 28x28.
    ''' The source is drawn one pixel wider and taller than the destination, and the excess is
    ''' clipped at the right and bottom edges. The caller owns both bitmaps.
    ''' </summary>
    Public Shared Function ScaleImage(ByVal scale_factor As Single, ByVal bm_source As Bitmap) As Bitmap
        Dim bm_dest As New Bitmap(CInt(Math.Round(bm_source.Width * scale_factor)), _
            CInt(Math.Round(bm_source.Height * scale_factor)))
        Using gr_dest As Graphics = Graphics.FromImage(bm_dest)
            gr_dest.DrawImage(bm_source, 0, 0, bm_dest.Width + 1, bm_dest.Height + 1)
        End Using
        Return bm_dest
    End Function

    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)
        ' preview column
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            ' Get the preview ID
            Dim previewID As String = _
                TryCast(grid.Rows(e.RowIndex).Cells(DTPlaylistInfo.cIndex.preview_id.ToString).Value, String)
            ' TryCast yields Nothing when the cell holds DBNull or a non-string value, so a
            ' missing preview_id shows the placeholder.
            If previewID Is Nothing Then
                e.Value = noPreviewImage
                Exit Sub
            End If
            If previewID = PreviewManager.Instance.NoPreviewID Then
                e.Value = noPreviewImage
                Exit Sub
            End If
            ' Fetch the preview bitmap
            Dim preview As Bitmap = PreviewManager.Instance.GetPreview(previewID)
            ' The reference comparison catches the manager's own placeholder and swaps in the
            ' playlist-specific image. Any other bitmap is shown as fetched.
            If Object.ReferenceEquals(preview, PreviewManager.Instance.NoPreviewImage) Then
                e.Value = noPreviewImage
            Else
                e.Value = preview
            End If
        End If
    End Sub

End Class
