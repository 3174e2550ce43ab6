''' <summary>
''' Defines a per-player state table keyed on player_id, so each player has at most one row. The row
''' holds the player's file list, its playlists, its resolution and a sync flag.
''' </summary>
Public Class DTPlayerState
    Inherits ZENVAFENDataTable
    Public Sub New(ByVal DBI As IDBI)
        MyBase.new(DBI)
        _new()
    End Sub
    Public Sub New()
        MyBase.new()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_player_state"
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.existing_files.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.media_playlist.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.browser_playlist.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.resolution.ToString, GetType(System.String))
        ' The sync column is a Char here, but DTPlayerValidate stores sync as a Boolean, so values
        ' moved between the two tables need converting.
        mDT.Columns.Add(cIndex.sync.ToString, GetType(System.Char))

        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(cIndex.player_id)
        mDT.PrimaryKey = pk
    End Sub
#Region "indexing"
    Public Enum cIndex
        player_id
        existing_files
        media_playlist
        browser_playlist
        resolution
        sync
    End Enum
#End Region
End Class
