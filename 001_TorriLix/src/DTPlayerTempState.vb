''' <summary>
''' Defines a ten-column table of a player's transient status, with no primary key. The player_state
''' column holds PlayerState values as Int32, and busy, downloading, video_playing and
''' browser_playing are single-character flags.
''' </summary>
Public Class DTPlayerTempState
    Inherits ZENVAFENDataTable
    ''' <summary>
    ''' Numbering starts at 2, so 0 and 1 have no named member. Stored player_state values depend on
    ''' these exact numbers.
    ''' </summary>
    Public Enum PlayerState
        PSUnknown = 2
        PSNoComm = 3
        PSVideoOn = 4
        PSVideoOff = 5
    End Enum
    Public Sub New(ByVal DBI As IDBI)
        MyBase.new(DBI)
        _new()
    End Sub
    Public Sub New()
        MyBase.new()
        _new()
    End Sub
    Private Sub _new()
        mDT.TableName = "tbl_player_temp_state"
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.player_name.ToString, GetType(System.String))
        ' No default is set, so a new row leaves player_state null rather than PSUnknown.
        mDT.Columns.Add(cIndex.player_state.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.last_status_check.ToString, GetType(System.DateTime))
        mDT.Columns.Add(cIndex.busy.ToString, GetType(System.Char))
        mDT.Columns.Add(cIndex.downloading.ToString, GetType(System.Char))
        mDT.Columns.Add(cIndex.video_playing.ToString, GetType(System.Char))
        mDT.Columns.Add(cIndex.video_file.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.browser_playing.ToString, GetType(System.Char))
        mDT.Columns.Add(cIndex.browser_url.ToString, GetType(System.String))

    End Sub
#Region "indexing"
    Public Enum cIndex
        player_id

        player_name

        player_state

        last_status_check

        busy

        downloading

        video_playing

        video_file

        browser_playing

        browser_url
    End Enum
#End Region
End Class
