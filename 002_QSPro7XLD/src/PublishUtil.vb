' Resolves the media a layout uses into concrete file lists and writes converted playlists to
' disk, with data looked up through the DataManagerQS tables. ProcessMediaItemList fills the
' video, image, music and playlist lists that the caller passes in, adding each entry only once.
' It then opens every gathered playlist and adds the media that playlist names.
' CreateTNETPlaylistFiles takes playlist names, such as those gathered by the first method, and
' writes each converted playlist into a folder. Both methods add failures to the caller's errList
' and return False whenever errList holds any entry.
Imports LayoutLib
Imports System.Drawing
Imports LayoutDesigner
Imports System.IO

Public Class PublishUtil

    '---------------------------------------------------------------------------------------
    ' Procedure: ProcessMediaItemList
    ' DateTime:  3/18/2011 5:50 PM
    ' Purpose:   Process the passed MediaItem list and return corresponding media files
    '---------------------------------------------------------------------------------------
    Public Shared Function ProcessMediaItemList(ByVal dm As DataManagerQS, ByVal miList As List(Of LayoutDesigner.MediaItem), ByRef VideoFiles As List(Of String), ByRef ImageFiles As List(Of String), ByRef MusicFiles As List(Of String), ByRef PlaylistNames As List(Of String), ByRef errList As List(Of String)) As Boolean

        ' A single row variable is reused for every lookup, so it is checked against Nothing
        ' straight after each Find.
        Dim drow As DataRow
        Dim DTMedia As DTMedia = dm.DataTableMedia
        Dim DTImages As DTImages = dm.DataTableImages
        Dim DTMusic As DTMusic = dm.DataTableMusic

        For Each mi As LayoutDesigner.MediaItem In miList

            Dim itemname As String = mi.Name
            Dim mediafile As String = ""

            ' MediaType is compared with lowercase literals. An item of any other type is skipped
            ' and adds no error.
            Select Case mi.MediaType

                Case "video"

                    ' Note, look up video file using the file name
                    drow = DTMedia.Table.Rows.Find(itemname)
                    If Not IsNothing(drow) Then
                        ' For video the third GetData argument is empty, whereas the image and
                        ' music cases pass itemname.
                        mediafile = DTMedia.GetData(drow, 1, "")
                    End If

                    ' If the row is missing, mediafile stays "", so a missing row and an empty
                    ' column both reach errList. List.Contains compares strings case-sensitively,
                    ' so two paths differing only in case are both kept.
                    If mediafile.Length Then
                        If Not VideoFiles.Contains(mediafile) Then
                            VideoFiles.Add(mediafile)
                        End If
                    Else
                        errList.Add(String.Format("Video file not found: {0}", itemname))
                    End If

                Case "image"

                    'Note, look up image file using name
                    drow = DTImages.Table.Rows.Find(itemname)
                    If Not IsNothing(drow) Then
                        mediafile = DTImages.GetData(drow, 1, itemname)
                    End If
                    If mediafile.Length Then
                        If Not ImageFiles.Contains(mediafile) Then
                            ImageFiles.Add(mediafile)
                        End If
                    Else
                        errList.Add(String.Format("Image file not found: {0}", itemname))
                    End If

                Case "music"

                    'Note, look up music file using file name
                    drow = DTMusic.Table.Rows.Find(itemname)
                    If Not IsNothing(drow) Then
                        mediafile = DTMusic.GetData(drow, 1, itemname)
                    End If
                    If mediafile.Length Then
                        If Not MusicFiles.Contains(mediafile) Then
                            MusicFiles.Add(mediafile)
                        End If
                    Else
                        errList.Add(String.Format("Music file not found: {0}", itemname))
                    End If

                ' Only the playlist name is recorded here. Its contents are read after this loop,
                ' so a playlist that is referenced several times is opened just once.
                Case "playlist"
                    If Not PlaylistNames.Contains(mi.Name) Then
                        PlaylistNames.Add(mi.Name)
                    End If

            End Select
        Next

        ' Note, deserialize all playlists for inclusion of any media
        Dim DTPlaylistInfo As DTPlaylistInfo = dm.DataTablePlaylistInfo

        For Each playlistname As String In PlaylistNames
            ' Note, only look at media names and use them to get filenames
            Dim medianame As String = ""

            ' Note, get the playlist file name using the playlist name
            If playlistname.Length Then
                ' A name that is not in the playlist table is reported at the Else below. An empty
                ' name is skipped without any error.
                drow = DTPlaylistInfo.Table.Rows.Find(playlistname)
                If Not IsNothing(drow) Then
                    ' Column 2 holds the serialized playlist text. An empty value skips that
                    ' playlist without any error.
                    Dim pdata As String = DTPlaylistInfo.GetData(drow, 2, "")
                    If pdata.Length Then
                        Dim pl As PlayListObj = PlayListObj.DeSerialize(pdata)
                        For ctr As Integer = 0 To pl.PlayList.Count - 1
                            Dim pi As PlaylistItem = pl.PlayList(ctr)
                            ' Playlist items of any type other than image, video or music are
                            ' ignored.
                            Select Case pi.Type
                                Case PlaylistItem.PlaylistItemType.pliImage
                                    medianame = pi.FileName
                                    'get filename for this image name
                                    drow = DTImages.Table.Rows.Find(medianame)
                                    If Not IsNothing(drow) Then
                                        ' On a hit, medianame is replaced by the column 1 value
                                        ' before it is added. On a miss it keeps the item's
                                        ' FileName, so an item named Logo is reported as "Image
                                        ' file not found: Logo".
                                        medianame = DTImages.GetData(drow, 1, medianame)
                                        If Not ImageFiles.Contains(medianame) Then
                                            ImageFiles.Add(medianame)
                                        End If
                                    Else
                                        'image file does not exists
                                        errList.Add(String.Format("Image file not found: {0}", medianame))
                                    End If

                                Case PlaylistItem.PlaylistItemType.pliVideo
                                    medianame = pi.FileName
                                    'get filename for this video name
                                    drow = DTMedia.Table.Rows.Find(medianame)
                                    If Not IsNothing(drow) Then
                                        medianame = DTMedia.GetData(drow, 1, medianame)
                                        If Not VideoFiles.Contains(medianame) Then
                                            VideoFiles.Add(medianame)
                                        End If
                                    Else
                                        errList.Add(String.Format("Video file not found: {0}", medianame))
                                    End If
                                Case PlaylistItem.PlaylistItemType.pliMusic
                                    medianame = pi.FileName
                                    'get filename for this music name
                                    drow = DTMusic.Table.Rows.Find(medianame)
                                    If Not IsNothing(drow) Then
                                        medianame = DTMusic.GetData(drow, 1, medianame)
                                        If Not MusicFiles.Contains(medianame) Then
                                            MusicFiles.Add(medianame)
                                        End If
                                    Else
                                        errList.Add(String.Format("Music file not found: {0}", medianame))
                                    End If
                            End Select
                        Next
                    End If
                Else
                    errList.Add(String.Format("Playlist file not found: {0}", playlistname))
                End If
            End If
        Next

        ' errList.Count converts to a Boolean, so any count other than zero returns False. That
        ' includes entries already in errList before the call. The media lists are still filled,
        ' so partial results remain available to the caller.
        If errList.Count Then
            Return False
        Else
            Return True
        End If

    End Function 'ProcessMediaItemList

    '---------------------------------------------------------------------------------------
    ' Procedure: CreateTNETPlaylistFiles
    ' DateTime:  7/26/2012 10:28 AM
    ' Purpose:   Create the tnet playlist files needed in the target directory
    '---------------------------------------------------------------------------------------
    Public Shared Function CreateTNETPlaylistFiles(ByVal dm As DataManagerQS, ByVal PlaylistNames As List(Of String), ByVal playlistDir As String, ByRef errList As List(Of String)) As Boolean

        ' Note, deserialize all playlists for inclusion of any media
        Dim DTPlaylistInfo As DTPlaylistInfo = dm.DataTablePlaylistInfo

        ' Unlike ProcessMediaItemList, a playlist with no table row or with empty data is skipped
        ' here without adding an error.
        For Each playlistname As String In PlaylistNames

            ' Note, get the playlist file name using the playlist name
            If playlistname.Length Then
                Dim drow As DataRow = DTPlaylistInfo.Table.Rows.Find(playlistname)
                If Not IsNothing(drow) Then
                    Dim pdata As String = DTPlaylistInfo.GetData(drow, 2, "")
                    If pdata.Length Then
                        ' The playlist is read back from the same column 2 text that
                        ' ProcessMediaItemList uses.
                        Dim pl As PlayListObj = PlayListObj.DeSerialize(pdata)
                        'Now convert this playlist to a tnet playlist and copy to the target
                        Dim tnet As String = TNETLoader.MakeTNETPlayList(pl, 0, 0, 100, 100, False, playlistname)
                        ' The target path is playlistDir, a backslash and the playlist name, with
                        ' no extension added. If a write fails, the error is recorded and the loop
                        ' goes on to the next playlist.
                        If Not FileUtils.StringToFile(tnet, String.Format("{0}\{1}", playlistDir, playlistname)) Then
                            errList.Add(String.Format("Failed to copy playlist: {0}", playlistname))
                        End If
                    End If
                End If
            End If
        Next

        ' As in ProcessMediaItemList, any entry in errList, including one added before this call,
        ' makes the result False.
        If errList.Count Then
            Return False
        Else
            Return True
        End If


    End Function 'CreateTNETPlaylistFiles

End Class
