''' <summary>
''' Defines a five-column string table that names a content set and a playlist and holds its media
''' and browser playlists. There is no primary key, so the same content_name and playlist_name pair
''' can repeat.
''' </summary>
Public Class DTPlaylistInfo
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
        mDT.TableName = "tbl_playlist_info"
        mDT.Columns.Add(cIndex.content_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.playlist_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.media_playlist.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.browser_playlist.ToString, GetType(System.String))
    End Sub

#Region "indexing"
    ''' <summary>
    ''' Ordinals follow the Add order in _new.
    ''' </summary>
    Public Enum cIndex

        content_name
        playlist_name
        description
        media_playlist
        browser_playlist

    End Enum
#End Region

End Class
