' Shows web loader schedule rows in a grid with five data columns followed by copy, edit and
' delete image columns. Both constructors call the base constructor and then _New, which builds
' the icons and columns, calls InitDGV and only then attaches the handlers. A click in an image
' column raises the matching event carrying the underlying DataRow, leaving the action to whoever
' subscribes.
Imports TorriLix

Public Class DGVWebLoaderSchedules
	Inherits ZENVAFENDataGridView

	Private deleteImage As Bitmap
	Private editImage As Bitmap
	Private infoImage As Bitmap
	Private copyImage As Bitmap
	Private noPreviewImage As Bitmap

	Public Event EditEvent(ByVal row As DataRow)
	Public Event DeleteEvent(ByVal row As DataRow)
	Public Event CopyEvent(ByVal row As DataRow)

	Public Sub New(baseTable As TorriLix.ZENVAFENDataTable)
		MyBase.New(baseTable)
		[_New]()
	End Sub


	Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As TorriLix.ZENVAFENDataTable)
		MyBase.New(dgview, baseTable)
		[_New]()
	End Sub

	Sub [_New]()
		Dim tblName As String = "tbl_web_loader_schedules"
		Dim appPath = Application.StartupPath

		Dim deleteImgPath = appPath + "/Img/delete_icon.png"
		Dim editImgPath = appPath + "/Img/edit_icon.png"
		Dim copyImgPath = appPath + "/Img/copy_icon.png"

		' Each source bitmap is disposed when its Using block ends, which is fine because
		' ScaleImage draws into a new bitmap. For example, a 40x40 icon becomes 28x28.
		Using deleteSrc As New Bitmap(deleteImgPath)
			deleteImage = ScaleImage(0.7, deleteSrc)
		End Using
		Using editSrc As New Bitmap(editImgPath)
			editImage = ScaleImage(0.7, editSrc)
		End Using
		Using copySrc As New Bitmap(copyImgPath)
			copyImage = ScaleImage(0.7, copySrc)
		End Using

		Me.AddDBColumn(DTWebLoaderSchedule.cIndex.playlist_name.ToString, tblName, "Playlist", 43)
		Me.AddDBColumn(DTWebLoaderSchedule.cIndex.layout_name.ToString, tblName, "Layout", 43)
		Me.AddDBColumn(DTWebLoaderSchedule.cIndex.start_date.ToString, tblName, "Start", 35)
		Me.AddDBColumn(DTWebLoaderSchedule.cIndex.stop_date.ToString, tblName, "Stop", 35)
		Me.AddDBColumn(DTWebLoaderSchedule.cIndex.days.ToString, tblName, "Days", 30)

		' The names copybtn, editbtn and deletebtn are the keys dgv_CellClick later looks up, so
		' they must match exactly.
		Me.AddFixedImageColumn("copybtn", "Copy", copyImage, True, 15)
		Me.AddFixedImageColumn("editbtn", "Edit", editImage, True, 15)
		Me.AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 15)

		InitDGV()

		AddHandler DGV.CellClick, AddressOf dgv_CellClick
		AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting
		DGV.RowTemplate.Height = 38
	End Sub

	Private Sub dgv_CellClick(sender As Object, e As DataGridViewCellEventArgs)
		Dim dataGridView = DirectCast(sender, DataGridView)

		' A row index of -1 is the header row, which has no bound row to report.
		If e.RowIndex >= 0 Then
			' This cast assumes the grid is bound through a DataView, so each row's bound item is
			' a DataRowView.
			Dim row = DirectCast(dataGridView.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
			If e.ColumnIndex = DGV.Columns("editbtn").Index Then
				RaiseEvent EditEvent(row)
			ElseIf e.ColumnIndex = DGV.Columns("deletebtn").Index Then
				RaiseEvent DeleteEvent(row)
			ElseIf e.ColumnIndex = DGV.Columns("copybtn").Index Then
				RaiseEvent CopyEvent(row)
			End If
		End If
	End Sub

	''' <summary>
	''' The result size is rounded by CInt, so 25 pixels at 0.7 gives 17.5 and rounds to 18. The
	''' caller owns the returned bitmap, and the source is left undisposed.
	''' </summary>
	Public Shared Function ScaleImage(ByVal scale_factor As Single, ByVal bm_source As Bitmap) As Bitmap
		' Make the result bitmap.
		Dim bm_dest As New Bitmap(CInt(bm_source.Width * scale_factor), CInt(bm_source.Height * scale_factor))

		' Make the Graphics object.
		Using gr_dest As Graphics = Graphics.FromImage(bm_dest)

			' Draw the scaled image.
			gr_dest.DrawImage(bm_source, 0, 0, bm_dest.Width + 1, bm_dest.Height + 1)
		End Using

		' Return the result.
		Return bm_dest
	End Function

	Private Sub DGV_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
		Dim dgv = DirectCast(sender, DataGridView)
		If dgv.Columns(e.ColumnIndex).Name.Equals("previews") Then
			' TryCast yields Nothing for a null or non-string cell value, and that case falls back
			' to the no-preview image.
			Dim previewstr = TryCast(dgv.Rows(e.RowIndex).Cells(DTPlaylistInfo.cIndex.preview_id.ToString()).Value, String)
			If previewstr Is Nothing Then
				e.Value = noPreviewImage
				Return
			End If
			If previewstr = PreviewManager.Instance().NoPreviewID Then
				e.Value = noPreviewImage
				Return
			End If
			Dim image__1 = PreviewManager.Instance().GetPreview(previewstr)
			' ReferenceEquals checks whether the manager handed back its shared placeholder
			' object, not whether two images look the same.
			If ReferenceEquals(image__1, PreviewManager.Instance().NoPreviewImage) Then
				e.Value = noPreviewImage
				Return
			End If
			e.Value = image__1
			Return
		End If
	End Sub
End Class
