''' <summary>
''' Defines a fifteen-column validation table keyed on player_id, whose flags are Boolean rather
''' than Char as in the other player tables. It has only a parameterless constructor, so it passes
''' no IDBI to the base. It also builds its schema inline in New rather than through _new.
''' </summary>
Public Class DTPlayerValidate
    Inherits ZENVAFENDataTable

    Public Sub New()
        MyBase.new()
        mDT.TableName = "tbl_player_validate"
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.player_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.player_state.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.downloading.ToString, GetType(System.Boolean))
        mDT.Columns.Add(cIndex.busy.ToString, GetType(System.Boolean))
        mDT.Columns.Add(cIndex.automode_enabled.ToString, GetType(System.Boolean))
        mDT.Columns.Add(cIndex.download_enabled.ToString, GetType(System.Boolean))
        mDT.Columns.Add(cIndex.sync.ToString, GetType(System.Boolean))
        mDT.Columns.Add(cIndex.am_dl_state.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.content_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.playlist_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.pl_mismatch.ToString, GetType(System.Boolean))
        mDT.Columns.Add(cIndex.download_count.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.timezone.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.error_flag.ToString, GetType(System.Boolean))
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(cIndex.player_id)
        mDT.PrimaryKey = pk

        ' The default is set after the key. A new row starts with an empty player_id, so adding a
        ' second row without assigning an id collides with the first.
        mDT.Columns(cIndex.player_id).DefaultValue = ""
    End Sub
#Region "indexing"
    ''' <summary>
    ''' Order must follow the Add order in New. Columns(cIndex.player_id) relies on player_id being
    ''' ordinal 0.
    ''' </summary>
    Public Enum cIndex
        player_id
        player_name
        player_state
        downloading
        busy
        automode_enabled
        download_enabled
        sync
        am_dl_state
        content_name
        playlist_name
        pl_mismatch
        download_count
        timezone
        error_flag
    End Enum
#End Region
End Class
