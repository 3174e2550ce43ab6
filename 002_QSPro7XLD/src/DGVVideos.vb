' Shows tbl_media rows in a grid: file, path, readable size and a Select checkbox are visible,
' while preview path, preview id and raw size are hidden, and an unbound image column shows
' previews. Both constructors pass the table to the base grid, then run _New to define columns,
' load a fallback image and hook the formatting and double-click handlers. Preview images are
' looked up while each cell is formatted, keyed by the hidden preview_id column.
Imports System.Windows.Forms
Imports TorriLix

Public Class DGVVideos
    Inherits ZENVAFENDataGridView

    Sub New(ByVal baseTable As TorriLix.ZENVAFENDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub

    Sub New(ByVal dgview As DataGridView, ByVal baseTable As TorriLix.ZENVAFENDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub


    ''' <summary>
    ''' The hidden preview_id column added here is read by name in DGV_CellFormatting, so changing
    ''' its key breaks the preview lookup.
    ''' </summary>
    Public Sub _New()
        Dim tableName As String = "tbl_media"
        AddDBColumn(DTMedia.cIndex.file_name.ToString, tableName, "File", 100)
        AddDBColumn(DTMedia.cIndex.file_path.ToString, tableName, "Path", 200)
        AddImageColumn("previews", "Preview", True, 100)
        AddHiddenDBColumn(DTMedia.cIndex.preview_path.ToString, tableName, "media_preview_src", 100)
        AddHiddenDBColumn(DTMedia.cIndex.preview_id.ToString, tableName, "preview_id", 100)
        AddHiddenDBColumn(DTMedia.cIndex.media_size.ToString, tableName, "Size hidden", 100)
        AddDBColumn(DTMedia.cIndex.media_hr_size.ToString, tableName, "Size", 100)
        AddCheckBoxColumn("Select", True, 60)

        InitDGV()

        Dim noPreviewImageName As String = Application.StartupPath & "/Img/nopreview.gif"
        ' Loaded once and reused for every row without a preview; the Bitmap constructor throws if
        ' the gif is missing, which makes building the grid fail.
        noPreviewImage = New System.Drawing.Bitmap(noPreviewImageName)

        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting

        'set size for previews
        DGV.RowTemplate.Height = 75
        SuperTestCount = 0

        AddHandler DGV.CellMouseDoubleClick, AddressOf dgv_CellClick
    End Sub

    Private SuperTestCount As Long
    Private noPreviewImage As System.Drawing.Bitmap

    Private Sub DGV_CellFormatting(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)

        Dim grid As DataGridView = sender
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            SuperTestCount += 1
            'this is the image column
            Dim previewID As String = TryCast(grid.Rows(e.RowIndex).Cells(DTMedia.cIndex.preview_id.ToString).Value, String)
            ' A DBNull or non-string cell value also gives Nothing from TryCast, so those rows
            ' show the fallback image too.
            If (previewID Is Nothing) Then
                e.Value = noPreviewImage
            Else
                e.Value = PreviewManager.Instance().GetPreview(previewID)
            End If
        End If

    End Sub


    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        Dim grid As DataGridView = sender

        ' A double-click on the column header arrives with RowIndex -1 and is ignored.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim col As DataGridViewColumn = DGV.Columns("previews")
        If e.ColumnIndex = col.Index Then
            'this is preview column
            DialogPreviewGenerate.ShowDialog(Me)
        End If
    End Sub


End Class
