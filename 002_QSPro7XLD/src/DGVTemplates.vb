' Shows template rows from tbl_template with a preview thumbnail plus copy, edit and delete icon
' columns. It follows the playlist grid's pattern but uses nopreview.gif, 75-pixel rows and
' 40-pixel button columns. Construction scales the icons, registers the columns, calls InitDGV and
' only then attaches the formatting and click handlers. The formatter resolves each preview
' through PreviewManager from the hidden preview_id cell. Clicks on the icon columns are forwarded
' to the Main template methods.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports TorriLix

Public Class DGVTemplates
    Inherits ZENVAFENDataGridView

    Private deleteImage As Bitmap
    Private editImage As Bitmap
    Private infoImage As Bitmap
    Private copyImage As Bitmap
    ''' <summary>
    ''' Shown only when a row's preview_id is missing. Any ID, including the manager's no-preview
    ''' ID, goes to GetPreview instead.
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

    Public Sub _New()
        Dim tbl As String = "tbl_template"
        Dim ApplicationStartupPath As String = Application.StartupPath
        ' Delete Image
        Dim deleteImageFilePath As String = ApplicationStartupPath & "/Img/delete_icon.png"
        ' Edit Image
        Dim editImageFilePath As String = ApplicationStartupPath & "/Img/edit_icon.png"
        ' Copy Image
        Dim copyImageFilePath As String = ApplicationStartupPath & "/Img/copy_icon.png"

        'Scale images
        Using deleteSrc As New Bitmap(deleteImageFilePath)
            ' Each Using block disposes its source bitmap and releases the file. The 70% copies
            ' are kept for the button columns.
            deleteImage = DGVTemplates.ScaleImage(0.7F, deleteSrc)
        End Using
        Using editSrc As New Bitmap(editImageFilePath)
            editImage = DGVTemplates.ScaleImage(0.7F, editSrc)
        End Using
        Using copySrc As New Bitmap(copyImageFilePath)
            copyImage = DGVTemplates.ScaleImage(0.7F, copySrc)
        End Using

        'No Preview Image
        Dim noPreviewImageFilePath As String = ApplicationStartupPath & "/Img/nopreview.gif"
        noPreviewImage = New Bitmap(noPreviewImageFilePath)

        ' Template Name
        AddDBColumn(DTTemplateInfo.cIndex.template_name.ToString, tbl, "Template Name", 100)
        ' Preview
        AddImageColumn("previews", "Preview", True, 100)
        ' Preview ID
        AddHiddenDBColumn(DTTemplateInfo.cIndex.preview_id.ToString, tbl, "preview_id", 100)
        ' Description
        AddDBColumn(DTTemplateInfo.cIndex.description.ToString, tbl, "Description", 180)
        ' Copy
        AddFixedImageColumn("copybtn", "Copy", CType(copyImage, Image), True, 40)
        ' Edit
        AddFixedImageColumn("editbtn", "Edit", CType(editImage, Image), True, 40)
        ' Delete
        AddFixedImageColumn("deletebtn", "Delete", CType(deleteImage, Image), True, 40)

        ' Applies to rows created from the template after this point.
        DGV.RowTemplate.Height = 75

        ' Default load.
        InitDGV()

        ' Attach handlers
        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting
        ' Both handlers look up columns by name and are attached only after InitDGV has run.
        AddHandler DGV.CellClick, AddressOf dgv_CellClick
    End Sub

    ' Cell Formatting
    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)
        ' preview column
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            ' Get the preview ID
            Dim previewID As String = TryCast(grid.Rows(e.RowIndex).Cells(DTTemplateInfo.cIndex.preview_id.ToString).Value, String)
            If previewID Is Nothing Then
                e.Value = noPreviewImage
                Exit Sub
            End If

            ' Fetch the preview bitmap
            Dim preview As Bitmap = PreviewManager.Instance.GetPreview(previewID)
            ' No check against NoPreviewID or NoPreviewImage is made here, so whatever GetPreview
            ' returns for the ID is displayed.
            e.Value = preview
        End If
    End Sub

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)
        ' Header clicks (RowIndex -1) are ignored. The DataBoundItem cast requires a DataView
        ' binding.
        If e.RowIndex >= 0 Then
            Dim dr As DataRow = CType(grid.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            If e.ColumnIndex = DGV.Columns("editbtn").Index Then
                ' This is the edit button.
                Main.TemplateEditRow(dr)
            ElseIf e.ColumnIndex = DGV.Columns("deletebtn").Index Then
                ' This is the delete button
                Dim rows As New List(Of DataGridViewRow)
                ' Delete sends a one-element row list plus this wrapper. Edit and copy send the
                ' bound DataRow.
                rows.Add(grid.Rows(e.RowIndex))
                Main.TemplateDeleteRows(Me, rows)
            ElseIf e.ColumnIndex = DGV.Columns("copybtn").Index Then
                ' This is copy button.
                Main.TemplateCopyRow(dr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same sizing as DGVPlaylists.ScaleImage: at 0.7, a 50x30 source becomes 35x21, and it is
    ''' drawn one pixel oversize so it fills the edges. Here the Graphics is disposed by an explicit
    ''' call instead of Using.
    ''' </summary>
    Public Shared Function ScaleImage(ByVal scale_factor As Single, ByVal bm_source As Bitmap) As Bitmap
        Dim bm_dest As New Bitmap(CInt(Math.Round(bm_source.Width * scale_factor)), _
            CInt(Math.Round(bm_source.Height * scale_factor)))
        Dim gr_dest As Graphics = Graphics.FromImage(bm_dest)
        gr_dest.DrawImage(bm_source, 0, 0, bm_dest.Width + 1, bm_dest.Height + 1)
        gr_dest.Dispose()
        Return bm_dest
    End Function
End Class
