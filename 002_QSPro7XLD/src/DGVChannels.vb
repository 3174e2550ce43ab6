' Shows the channel table in a grid with image buttons for editing and deleting rows. Both
' constructors run _New, which loads and shrinks the icons, declares four data columns and two
' button columns, initialises the base grid and then hooks cell clicks. A click on a button column
' passes the clicked row to Main.
Imports TorriLix

Public Class DGVChannels
    Inherits ZENVAFENDataGridView


    Dim deleteImage As Bitmap
    Dim editImage As Bitmap
    Dim infoImage As Bitmap


    Public Sub New(ByVal baseTable As ZENVAFENDataTable)
        MyBase.New(baseTable) : _New()
    End Sub
    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As ZENVAFENDataTable)
        MyBase.New(dgview, baseTable) : _New()
    End Sub

    Sub _New()

        Dim tbl As String = "tbl_channel_info"
        Dim path As String = Application.StartupPath
        ' Icon paths are relative to the startup folder, so a missing file makes the Bitmap
        ' constructor throw.
        Dim f_delete As String = path & "/Img/delete_icon.png"
        Dim f_edit As String = path & "/Img/edit_icon.png"

        ' The source bitmap is disposed here, but ScaleImage returns a new bitmap, so the scaled
        ' copy stays valid.
        Using src_delete As New Bitmap(f_delete)
            deleteImage = ScaleImage(0.7, src_delete)
        End Using
        Using src_edit As New Bitmap(f_edit)
            editImage = ScaleImage(0.7, src_edit)
        End Using
        AddDBColumn(DTChannelInfo.cIndex.channel_name.ToString, tbl, "Channel Name", 90)
        AddDBColumn(DTChannelInfo.cIndex.channel_type.ToString, tbl, "Type", 40)
        AddDBColumn(DTChannelInfo.cIndex.description.ToString, tbl, "Description", 130)
        AddDBColumn(DTChannelInfo.cIndex.channel_data.ToString, tbl, "Channel or Stream", 120)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 40)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 40)

        MyBase.InitDGV()

        AddHandler DGV.CellClick, AddressOf Me.dgv_CellClick


    End Sub


    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

        Dim dgv As DataGridView = DirectCast(sender, DataGridView)

        'Validate index
        If e.RowIndex >= 0 Then
            Dim dgr As DataGridViewRow = dgv.Rows(e.RowIndex)
            ' This cast only works while the grid is bound through DataRowViews.
            Dim row As DataRow = DirectCast(dgr.DataBoundItem, DataRowView).Row


            ' These names must match the ones given to AddFixedImageColumn.
            If e.ColumnIndex = DGV.Columns("editbtn").Index Then

                Main.ChannelEditRow(row)

            ElseIf e.ColumnIndex = DGV.Columns("deletebtn").Index Then
                Dim tmp As New List(Of DataGridViewRow)
                tmp.Add(dgv.Rows(e.RowIndex))
                Main.ChannelDeleteRows(Me, tmp)

            End If
        End If


    End Sub

    ''' <summary>
    ''' Sizes are truncated through CInt, so a 20x20 icon at 0.7 becomes 14x14. The caller owns the
    ''' returned bitmap.
    ''' </summary>
    Public Shared Function ScaleImage(scale_factor As Single, bm_source As Bitmap) As Bitmap
        ' Make the result bitmap.
        Dim bm_dest As New Bitmap( _
            CInt(bm_source.Width * scale_factor),
            CInt(bm_source.Height * scale_factor))

        ' Make a Graphics object for the result Bitmap.
        Dim gr_dest As Graphics = Graphics.FromImage(bm_dest)

        ' Copy the source image into the destination bitmap.
        gr_dest.DrawImage(bm_source, 0, 0,
            bm_dest.Width + 1,
            bm_dest.Height + 1)

        ' Only the Graphics is released; bm_dest is returned.
        gr_dest.Dispose()

        ' Return the result.
        Return bm_dest
    End Function

End Class
