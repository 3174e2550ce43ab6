''' <summary>
''' Defines the in-memory layout of tbl_music on the inherited mDT. Either constructor, with or
''' without an IDBI passed to the base, then runs _new. _new adds thirteen columns in the same order
''' as cIndex, so each enum value's integer equals its column ordinal. It then makes file_name,
''' column 0, the primary key, so each row needs a distinct, non-null file_name. use_system_server
''' and preview_enable hold a single Char, media_size is a Long, duration is an Integer, and
''' media_hr_size is a String.
''' </summary>
Public Class DTMusic
    Inherits TorriLix.ZENVAFENDataTable

    Public Enum cIndex
        file_name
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
        duration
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
        mDT.TableName = "tbl_music"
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
        mDT.Columns.Add(cIndex.duration.ToString, GetType(Integer))
        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = cols
    End Sub

End Class
