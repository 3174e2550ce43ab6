' Lists music files from tbl_music with name, path, readable size and a Select checkbox column.
' The raw byte size is kept in a hidden column.
Imports TorriLix
Imports System.Windows.Forms
Imports System.IO

Public Class DGVMusic
    Inherits ZENVAFENDataGridView

    Private MusicPreviewImage As Bitmap

    Public Sub New(ByVal baseTable As ZENVAFENDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub

    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As ZENVAFENDataTable)
        MyBase.New(dgview, baseTable)

        _New()
    End Sub

    Public Sub _New()
        Dim table_name As String = "tbl_music"

        'Init data view
        AddDBColumn(DTMedia.cIndex.file_name.ToString, table_name, "File", 140)
        AddDBColumn(DTMedia.cIndex.file_path.ToString, table_name, "Path", 200)
        ' The raw size stays in the row for code to use, while the grid shows the readable form
        ' beside it.
        AddHiddenDBColumn(DTMedia.cIndex.media_size.ToString, table_name, "Size hidden", 100)
        AddDBColumn(DTMedia.cIndex.media_hr_size.ToString, table_name, "Size", 60)
        AddCheckBoxColumn("Select", True, 40)
        InitDGV()

        Dim appPath As String = Application.StartupPath()
    End Sub


    ''' <summary>
    ''' Every cell in a column named previews gets the same MusicPreviewImage field; other columns
    ''' keep their values.
    ''' </summary>
    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            Dim row As DataGridViewRow = grid.Rows(e.RowIndex)
            e.Value = MusicPreviewImage
        End If
    End Sub
End Class
