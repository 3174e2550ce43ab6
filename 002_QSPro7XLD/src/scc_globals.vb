Imports System.Data
Imports TorriLix


''' <summary>
''' Schema for tbl_media; each cIndex member is added as a column in enum order, so an enum value
''' doubles as the column's position and its name as the column name.
''' </summary>
Public Class DTMedia : Inherits ZENVAFENDataTable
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
        duration
    End Enum

    ''' <summary>
    ''' Both constructors call the base constructor and then _new, so the columns and key are
    ''' identical whether or not a database interface is supplied.
    ''' </summary>
    Public Sub New(ByVal DBI As IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        ' Columns are added in the same order as cIndex; reordering either the enum or these calls
        ' would make positional access by cIndex reach the wrong column.
        mDT.TableName = "tbl_media"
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

        ' file_name, column 0, is the only primary key column, so adding a second row with an
        ' existing file name raises a constraint error in the DataTable.
        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = cols

    End Sub

End Class


''' <summary>
''' Schema for tbl_player_info, built the same way as DTMedia and keyed on player_mac; sync,
''' pl_changed and layout_changed are single Char flags.
''' </summary>
Public Class DTPlayerInfo : Inherits ZENVAFENDataTable
    Public Enum cIndex
        player_mac = 0
        player_ip
        player_port
        player_name
        description
        custom_field_1
        custom_field_2
        download_schedule
        content_name
        player_type
        existing_files
        media_playlist
        browser_playlist
        resolution
        sync
        loaded_layout
        pl_changed
        layout_changed
    End Enum

    Public Sub New(ByVal DBI As IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_player_info"
        mDT.Columns.Add(cIndex.player_mac.ToString, GetType(String))
        mDT.Columns.Add(cIndex.player_ip.ToString, GetType(String))
        mDT.Columns.Add(cIndex.player_port.ToString, GetType(Integer))
        mDT.Columns.Add(cIndex.player_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.custom_field_1.ToString, GetType(String))
        mDT.Columns.Add(cIndex.custom_field_2.ToString, GetType(String))
        mDT.Columns.Add(cIndex.download_schedule.ToString, GetType(String))
        mDT.Columns.Add(cIndex.content_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.player_type.ToString, GetType(String))
        mDT.Columns.Add(cIndex.existing_files.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.browser_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.resolution.ToString, GetType(String))
        mDT.Columns.Add(cIndex.sync.ToString, GetType(Char)) ' Y or N
        mDT.Columns.Add(cIndex.loaded_layout.ToString, GetType(String))
        mDT.Columns.Add(cIndex.pl_changed.ToString, GetType(Char)) ' Y or N
        mDT.Columns.Add(cIndex.layout_changed.ToString, GetType(Char)) ' Y or N
        ' Passing the enum selects the column by integer index (player_port is 2), which is the
        ' right column only because columns were added in enum order; new rows without a port get
        ' 0 instead of DBNull.
        mDT.Columns(cIndex.player_port).DefaultValue = 0

        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = cols

    End Sub

End Class

''' <summary>
''' Log rows for tbl_control_log; unlike the other tables, no primary key is set, so duplicate
''' log_id values are accepted.
''' </summary>
Public Class DTControlLog : Inherits ZENVAFENDataTable
    Public Enum cIndex
        log_id
        site_name
        player_id
        timestamp
        logtype
        command_code
        command_name
        message
    End Enum

    Public Sub New(ByVal DBI As IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_control_log"
        mDT.Columns.Add(cIndex.log_id.ToString, GetType(Integer))
        mDT.Columns.Add(cIndex.site_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(String))
        mDT.Columns.Add(cIndex.timestamp.ToString, GetType(DateTime))
        mDT.Columns.Add(cIndex.logtype.ToString, GetType(String))
        mDT.Columns.Add(cIndex.command_code.ToString, GetType(String))
        mDT.Columns.Add(cIndex.command_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.message.ToString, GetType(String))
    End Sub

End Class

''' <summary>
''' Unlike the sibling tables, this has no cIndex enum and only a parameterless constructor that
''' builds the columns itself, so columns are reached by the names given here; the constants are the
''' string values defined for the filetype and filestate columns.
''' </summary>
Public Class DTFileState : Inherits ZENVAFENDataTable
    Public Const ft_audio As String = "audio"
    Public Const ft_video As String = "video"
    Public Const ft_picture As String = "picture"
    Public Const ft_browser As String = "browser"
    Public Const ft_playlist As String = "playlist"

    Public Const fs_pending As String = "download pending"
    Public Const fs_queued As String = "in download queue"
    Public Const fs_downloading As String = "downloading ..."
    Public Const fs_complete As String = "complete"
    Public Const fs_download_error As String = "download error"

    Public Sub New()
        mDT.TableName = "tbl_filestate"
        mDT.Columns.Add("player_id", GetType(String))
        mDT.Columns.Add("filename", GetType(String))
        mDT.Columns.Add("filesize", GetType(Long))
        mDT.Columns.Add("filetype", GetType(String))
        mDT.Columns.Add("filestate", GetType(String))
        ' A row added without a size gets 0 instead of DBNull, so numeric reads of filesize need
        ' no null check for such rows.
        mDT.Columns("filesize").DefaultValue = 0
    End Sub

End Class

''' <summary>
''' Per-player state for tbl_player_state keyed on player_id; its columns repeat a subset of the
''' ones in DTPlayerInfo.
''' </summary>
Public Class DTPlayerState : Inherits ZENVAFENDataTable
    Public Enum cIndex
        player_id = 0
        existing_files
        media_playlist
        browser_playlist
        resolution
        sync
    End Enum

    Public Sub New(ByVal DBI As IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_player_state"
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(String))
        mDT.Columns.Add(cIndex.existing_files.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.browser_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.resolution.ToString, GetType(String))
        mDT.Columns.Add(cIndex.sync.ToString, GetType(Char)) ' Y or N

        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = cols
    End Sub

End Class


''' <summary>
''' Holds at most one row per table_name because that column is the primary key, pairing each table
''' with a timestamp.
''' </summary>
Public Class DTLastUpdate : Inherits ZENVAFENDataTable
    Public Enum cIndex
        table_name
        timestamp
    End Enum

    Public Sub New(ByVal DBI As IDBI)
        MyBase.New(DBI)
        _new()
    End Sub
    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_last_update"
        mDT.Columns.Add(cIndex.table_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.timestamp.ToString, GetType(DateTime))

        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = cols

    End Sub

End Class


''' <summary>
''' Schema for tbl_playlist_info, keyed on playlist_name, so two playlists cannot share a name
''' within one table.
''' </summary>
Public Class DTPlaylistInfo : Inherits ZENVAFENDataTable
    Public Enum cIndex
        playlist_name = 0
        description
        media_playlist
        browser_playlist
        preview_id
    End Enum

    Public Sub New(ByVal DBI As IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_playlist_info"
        mDT.Columns.Add(cIndex.playlist_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.browser_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(String))

        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = cols

    End Sub

End Class

Public Class DGVEditor

    ''' <summary>
    ''' Calls Delete on each row the grid reports as selected; the row collection is obtained once,
    ''' before the loop starts.
    ''' </summary>
    Public Shared Sub _DeleteSelectedRows(ByRef CDGV As ZENVAFENDataGridView)
        For Each dr In CDGV.GetSelectedRows
            dr.Delete()
        Next
    End Sub

    ''' <summary>
    ''' Uses the unfiltered row list, so rows hidden by a grid filter are deleted as well, not only
    ''' the visible ones.
    ''' </summary>
    Public Shared Sub _DeleteAllRows(ByRef CDGV As ZENVAFENDataGridView)
        For Each dr In CDGV.GetAllRowsUnFiltered
            dr.Delete()
        Next
    End Sub

End Class
