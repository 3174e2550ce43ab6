''' <summary>
''' Schema for tbl_images, the image files of the Images panel. The columns are those of tbl_media
''' without duration, in the order DatabaseManager creates them, so each cIndex value is also the
''' column position.
''' </summary>
Public Class DTImages
    Inherits TorriLix.ZENVAFENDataTable

    Public Enum cIndex
        file_name = 0
        file_path
        use_system_server
        media_server
        media_type
        media_size
        description
        preview_path
        preview_enable
        media_hr_size
        media_account
        preview_id
    End Enum

    Public Sub New(ByVal DBI As TorriLix.IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_images"
        mDT.Columns.Add(cIndex.file_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.file_path.ToString, GetType(String))
        mDT.Columns.Add(cIndex.use_system_server.ToString, GetType(Char))
        mDT.Columns.Add(cIndex.media_server.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_type.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_size.ToString, GetType(Long))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_path.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_enable.ToString, GetType(Char))
        mDT.Columns.Add(cIndex.media_hr_size.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_account.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(String))

        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = cols
    End Sub

End Class
