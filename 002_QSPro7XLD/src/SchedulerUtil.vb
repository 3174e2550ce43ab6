Imports LayoutDesigner
Imports LayoutLib

''' <summary>
''' Builds the scheduler publish output: playlist and layout lists, per-layout html and playlist
''' files, media copy lists, and the content XML plus startup file.
''' </summary>
Public Class SchedulerUtil
    Private Const MP700_SCHEDULER_VIDEO_PL As String = "f9"
    Private Const CONFIG_DIR As String = "MP7XXConfig"
    Private Const STARTUP_FILE As String = "mp7xx.conf"
    Private Const INCLUDE_SPECIAL_NONE_PL As Boolean = True

    ''' <summary>
    ''' Add a file to the content list
    ''' </summary>
    ''' <param name="cnt"></param>
    ''' <param name="type"></param>
    ''' <param name="filefullname"></param>
    ''' <param name="findex"></param>
    ''' <param name="errmsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Private Shared Function AddFileToContent(ByRef cnt As QuaraRel.content, ByVal type As String, ByVal filefullname As String, ByRef findex As Integer, ByRef errmsg As String) As Boolean
        ' Matches an existing entry by file name and type only, not the full path, so two files
        ' with the same name in different folders share one index. findex is the entry's position
        ' in f_items, and new entries are appended with findex equal to the count scanned, so
        ' position and index stay equal.
        Dim filename As String = IO.Path.GetFileName(filefullname)
        Dim myfileindex As Integer = 0
        Dim fitem As QuaraRel.file_item_element
        'If this file is already in the list then return
        For Each fitem In cnt.files.f_items
            If fitem.file = filename AndAlso fitem.type = type Then
                findex = myfileindex
                Return True
            End If
            myfileindex += 1
        Next

        Dim finfo As New IO.FileInfo(filefullname)
        If Not finfo.Exists Then
            errmsg = "File not found, " & filefullname
            Return False
        Else
            findex = myfileindex

            If type = "html" Then
                'Create an md5 hash
                Dim ok As Boolean = True
                Dim myhash As String = ""
                Dim fs As IO.FileStream = Nothing
                Try
                    fs = New IO.FileStream(filefullname, IO.FileMode.Open)
                    myhash = QuaraRel.MD5Sum.FromFileStream(fs)
                    ' Only html entries carry a hash, cut to its first four hex characters.
                    myhash = myhash.Substring(0, 4)
                Catch ex As Exception
                    ok = False
                End Try
                ' Closed whether or not hashing succeeded; on failure nothing is added and False
                ' is returned.
                If Not IsNothing(fs) Then
                    fs.Close()
                End If
                If Not ok Then
                    Return False
                Else
                    cnt.files.f_items.Add(New QuaraRel.file_item_element(findex, 0, type, filename, finfo.Length, "", myhash))
                End If
            Else
                cnt.files.f_items.Add(New QuaraRel.file_item_element(findex, 0, type, filename, finfo.Length, ""))
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Create a unique id for the scheduler content xml file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Do not include the current id when creating new id</remarks>
    Private Shared Function MakeHexHash(ByVal strData As String) As String
        ' Returns the MD5 of the string in hex; the same input always yields the same id.
        Return QuaraRel.MD5Sum.FromByteArray(System.Text.Encoding.UTF8.GetBytes(strData))
    End Function

    ''' <summary>
    ''' Returns all files found in the top dir
    ''' </summary>
    ''' <param name="topdir"></param>
    ''' <param name="fileList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFileList(ByVal topdir As String, ByRef fileList As List(Of String)) As Boolean
        ' Appends without clearing fileList; entries added before an exception stay in the list,
        ' and False is returned.
        Dim ok As Boolean = False
        Try
            Dim dirinfo As New IO.DirectoryInfo(topdir)
            ' Subfolders are not searched.
            For Each finfo As IO.FileInfo In dirinfo.GetFiles("*.*", IO.SearchOption.TopDirectoryOnly)
                fileList.Add(finfo.FullName)
            Next
            ok = True
        Catch ex As Exception
        End Try
        Return ok
    End Function

    ''' <summary>
    ''' Convert seconds in a day to string
    ''' </summary>
    ''' <param name="daySeconds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ConvertSecondsInDayToString(ByVal daySeconds As Integer, Optional ByVal includeSeconds As Boolean = False) As String
        ' Example: 45296 seconds gives hour 12, min 34, sec 56, so "12:34" or "12:34:56". Hours
        ' are not wrapped, so 86400 gives "24:00".
        Dim hour As Integer = Math.Floor(daySeconds / 3600)
        Dim min As Integer = Math.Floor((daySeconds - hour * 3600) / 60)
        If includeSeconds Then
            Dim sec As Integer = Math.Floor(daySeconds - (min * 60 + hour * 3600))
            Return String.Format("{0}:{1:00}:{2:00}", hour, min, sec)
        Else
            Return String.Format("{0}:{1:00}", hour, min)
        End If
    End Function

    ''' <summary>
    ''' Add a tuner or stream to the content list
    ''' </summary>
    ''' <param name="cnt"></param>
    ''' <param name="type"></param>
    ''' <param name="tunerOrStream"></param>
    ''' <param name="findex"></param>
    ''' <param name="errmsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function AddTunerOrStreamToContent(ByRef cnt As QuaraRel.content, ByVal type As String, ByVal tunerOrStream As String, ByRef findex As Integer, ByRef errmsg As String) As Boolean
        'If this tuner string is already in the list then return
        Dim myfileindex As Integer = 0

        ' No file check is made; the entry has size 0, and the function always returns True.
        For Each fitem As QuaraRel.file_item_element In cnt.files.f_items
            If fitem.type = type AndAlso fitem.file = tunerOrStream Then
                findex = myfileindex
                Return True
            End If
            myfileindex += 1
        Next

        findex = myfileindex
        cnt.files.f_items.Add(New QuaraRel.file_item_element(findex, 0, type, tunerOrStream, 0, ""))
        Return True
    End Function

    '' This publish routine is used for schedule files only.
    '' Each layout scheduled is published to a temporary folder and its html files are copied to the publish.
    '' Each video, image, and music file that is utilized by the layouts and playlists involved in the schedule is added to the copy lists.
    '' The following files and folders will be utilized for these items:
    ''      MP7XXConfig\mp7xx.conf
    ''      MP7XXConfig\SchedulerContent.xml
    ''      Html\<WebSafeName>.html
    ''      Playlist\  ...playlist files created for the layouts
    Public Shared Function DoPublish2(ByVal schedName As String, ByVal wlp As WebLoaderProject2, ByVal DestDir As String, _
                                      ByRef VideosToCopy As List(Of String), ByRef ImagesToCopy As List(Of String), _
                                      ByRef MusicToCopy As List(Of String), ByRef errList As List(Of String)) As Boolean

        Dim SchedEndDate As New Date(2038, 1, 1)
        Dim tempstring As String = ""

        ' Created with an empty id; the id is filled in just before the final write.
        Dim ContentXMl As New QuaraRel.content("", schedName, False)
        Dim pllist As New List(Of String)
        Dim layoutlist As New List(Of String)

        ''Add the "special" playlist... <none>.  There will never be a file named that because it has invalid characters for a file name.
        ''Use this special playlist when a layout is scheduled, but the schedule does not contain a playlist
        pllist.Add("<none>")

        ' '' Add items in the wlp to list if they are not already added
        If wlp.default_pl.Length <> 0 AndAlso wlp.default_pl <> "<none>" Then
            pllist.Add(wlp.default_pl)
        End If
        If wlp.default_layout.Length <> 0 AndAlso wlp.default_layout <> "<none>" Then
            layoutlist.Add(wlp.default_layout)
        End If
        For Each sched1 As WLPSchedule2 In wlp.schedules
            If sched1.daily_enabled Then
                For Each daylist As List(Of DailyItem) In New List(Of DailyItem)() {sched1.sunday_items, sched1.monday_items, sched1.tuesday_items, sched1.wednesday_items, sched1.thursday_items, sched1.friday_items, sched1.saturday_items}
                    For Each itm As DailyItem In daylist
                        ' "<default>" is skipped because it resolves to the wlp defaults already
                        ' added above.
                        If itm.playlist_name.Length <> 0 AndAlso itm.playlist_name <> "<none>" AndAlso itm.playlist_name <> "<default>" AndAlso Not pllist.Contains(itm.playlist_name) Then
                            pllist.Add(itm.playlist_name)
                        End If
                        If itm.layout_name.Length <> 0 AndAlso itm.layout_name <> "<none>" AndAlso itm.layout_name <> "<default>" AndAlso Not layoutlist.Contains(itm.layout_name) Then
                            layoutlist.Add(itm.layout_name)
                        End If
                    Next ' itm As DailyItem
                Next ' daylist As List(Of DailyItem)
            Else
                If sched1.playlist_name.Length <> 0 AndAlso sched1.playlist_name <> "<none>" AndAlso sched1.playlist_name <> "<default>" AndAlso Not pllist.Contains(sched1.playlist_name) Then
                    pllist.Add(sched1.playlist_name)
                End If
                If sched1.layout_name.Length <> 0 AndAlso sched1.layout_name <> "<none>" AndAlso sched1.layout_name <> "<default>" AndAlso Not layoutlist.Contains(sched1.layout_name) Then
                    layoutlist.Add(sched1.layout_name)
                End If
            End If
        Next 'sched1 As WLPSchedule

        ContentXMl.servers = New QuaraRel.content_server_element()
        ' The server path placeholders are written verbatim.
        ContentXMl.servers.server_items.Add(New QuaraRel.server_item_element(0, "$CCMSERVER$/$FILE$"))


        Dim HtmlDir As String = String.Format("{0}\Html", DestDir)
        If Not IO.Directory.Exists(HtmlDir) Then
            Try
                IO.Directory.CreateDirectory(HtmlDir)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create {0} directory: ", HtmlDir))
                Return False
            End Try
        End If

        Dim PLDir As String = String.Format("{0}\Playlist", DestDir)
        If Not IO.Directory.Exists(PLDir) Then
            Try
                IO.Directory.CreateDirectory(PLDir)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create {0} directory: ", PLDir))
                Return False
            End Try
        End If

        ''Loop all layouts...
        ''    1. Copy the layout html files to the publish folder and add these files to the content xml.
        ''    2. Add the default playlist for this layout to the content xml
        ''    3. Create the playlist for this layout and copy these files to the publish folder as well.

        Dim findex As Integer = 0   'Array index of the layouts added to the content XML.
        ' Both folders come back empty on failure, which the check below catches.
        Dim TempDir As String = TempFolder.CreateEmptyRandomTempFolder(tempstring)
        Dim tempLayoutDir As String = FileIOUtils.MakeRandomTempDirectory

        If TempDir = String.Empty OrElse tempLayoutDir = String.Empty Then
            errList.Add("Cannot create temporary folder for layout generation")
            Return False
        End If

        ''Get all the layouts 
        For Each layoutname As String In layoutlist
            Dim dtLayout As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
            Dim row As DataRow = dtLayout.Table.Rows.Find(layoutname)
            ' Reset per layout but always overwritten by AddFileToContent.
            Dim pindex As Integer = 0 'Array index of the html file added to the content XML.
            If IsNothing(row) Then
                errList.Add("Layout not found: " & layoutname)
            Else
                'Create the layout, if it is a playlist, add it to the playlist
                Dim lo As New QuaraRel.content_layout_element(findex, layoutname)
                ' Incremented once a row is found, even if the layout text is empty or publishing
                ' fails; those cases also record errors, so a successful publish keeps findex
                ' aligned with layoutlist.
                findex += 1
                Dim layouttext As String = dtLayout.GetData(row, 3, "")

                If layouttext = String.Empty Then
                    errList.Add("Layout not found: " & layoutname)
                Else
                    'Publish the Layout
                    Dim options As New LayoutCanvasConversion.PublishOptionsLayout
                    options.LayoutName = layoutname
                    options.PlaylistName = MP700_SCHEDULER_VIDEO_PL
                    options.PublishFolder = TempDir
                    options.PublishType = "MP7XX_SCHEDULE_FIX"
                    Dim PublishResults As New LayoutDesigner.LayoutCanvasConversion.PublishResults

                    If Not LayoutDesigner.LayoutCanvasConversion.PublishLayout(layouttext, options, PublishResults, tempstring) Then
                        errList.Add("Failed to create layout: " & layoutname)
                        ''Clean up folders
                        Util.DeleteDirAndSubDirs(TempDir)
                        If Not IO.Directory.Exists(TempDir) Then
                            Try
                                IO.Directory.CreateDirectory(TempDir)
                            Catch ex As Exception
                                errList.Add("Failed to create temp directory:" & TempDir)
                            End Try
                        End If
                        Util.DeleteDirAndSubDirs(tempLayoutDir)
                        If Not IO.Directory.Exists(tempLayoutDir) Then
                            Try
                                IO.Directory.CreateDirectory(tempLayoutDir)
                            Catch ex As Exception
                                errList.Add("Failed to create temp directory:" & tempLayoutDir)
                            End Try
                        End If
                    Else
                        ''Process the PublishResults 
                        Dim VideoFiles As New List(Of String)
                        Dim ImageFiles As New List(Of String)
                        Dim MusicFiles As New List(Of String)
                        Dim notSupportedItems As New List(Of String)
                        ' Media processing failure aborts the whole publish immediately.
                        If Not PublishUtil.ProcessMediaItemList(Main.DataManager, PublishResults.MediaItems, VideoFiles, ImageFiles, MusicFiles, notSupportedItems, errList) Then
                            Util.DeleteDirAndSubDirs(TempDir)
                            Util.DeleteDirAndSubDirs(tempLayoutDir)
                            Return False
                        End If
                        Dim playlistdir As String = String.Format("{0}\{1}", TempDir, "Playlist")
                        If Not IO.Directory.Exists(playlistdir) Then
                            Try
                                IO.Directory.CreateDirectory(playlistdir)
                            Catch ex As Exception
                                errList.Add("Error creating playlist folder!")
                                ' Skips the rest of this layout, so it is not added to the
                                ' content; the recorded error fails the publish.
                                Continue For
                            End Try
                        End If

                        'Create the tnet files
                        If Not PublishUtil.CreateTNETPlaylistFiles(Main.DataManager, notSupportedItems, playlistdir, errList) Then
                            Util.DeleteDirAndSubDirs(TempDir)
                            Util.DeleteDirAndSubDirs(tempLayoutDir)
                            Return False
                        End If

                        ' Checked against the full path, so a file used by several layouts or
                        ' already in the caller's list is copied once.
                        For Each fName As String In VideoFiles
                            If Not VideosToCopy.Contains(fName) Then
                                VideosToCopy.Add(fName)
                            End If
                        Next
                        For Each fName As String In ImageFiles
                            If Not ImagesToCopy.Contains(fName) Then
                                ImagesToCopy.Add(fName)
                            End If
                        Next
                        For Each fName As String In MusicFiles
                            If Not MusicToCopy.Contains(fName) Then
                                MusicToCopy.Add(fName)
                            End If
                        Next

                        'Add the Channel Playlists to the content file
                        For Each chPl As String In notSupportedItems
                            If Not pllist.Contains(chPl) Then
                                pllist.Add(chPl)
                            End If
                        Next
                        ''Complete the layout files
                        Dim layoutFiles As New List(Of String)
                        If GetFileList(IO.Path.Combine(TempDir, "Html"), layoutFiles) Then
                            'Add html files to the content xml
                            For Each filepath As String In layoutFiles
                                ' pindex receives the global file index, which the layout file
                                ' entry references; it is not a per-layout counter.
                                If AddFileToContent(ContentXMl, "html", filepath, pindex, tempstring) Then
                                    Try
                                        ' Overwrites a file of the same name already copied by an
                                        ' earlier layout.
                                        IO.File.Copy(filepath, String.Format("{0}\{1}", HtmlDir, IO.Path.GetFileName(filepath)), True)
                                    Catch ex As Exception
                                        errList.Add(String.Format("Unable to copy {0} ", filepath))
                                    End Try
                                    lo.layout_files.lo_files.Add(New QuaraRel.lo_file_element("html", pindex))
                                Else
                                    errList.Add(tempstring)
                                End If
                            Next
                        Else
                            errList.Add("Unable to copy layout files: " & layoutname)
                        End If

                        'Add files to playlist directory
                        Dim playListFiles As New List(Of String)
                        ' The result is ignored; a missing Playlist folder just yields an empty
                        ' list.
                        GetFileList(System.IO.Path.Combine(TempDir, "Playlist"), playListFiles)
                        For Each filepath As String In playListFiles
                            Try
                                IO.File.Copy(filepath, String.Format("{0}\{1}", PLDir, IO.Path.GetFileName(filepath)), True)
                            Catch ex As Exception
                                errList.Add(String.Format("Unable to copy {0} ", filepath))
                            End Try
                        Next

                        ' This name must match the html file the layout publish wrote under Html.
                        lo.layout_playlist.lo_pl_items.Add(New QuaraRel.lo_pl_item_element(WebsiteUtil.WebSafeName(layoutname) & ".html", -1))

                        ContentXMl.layouts.Add(lo)

                        ' ''Clean up folders
                        Util.DeleteDirAndSubDirs(TempDir)
                        If Not IO.Directory.Exists(TempDir) Then
                            Try
                                IO.Directory.CreateDirectory(TempDir)
                            Catch ex As Exception
                                errList.Add("Failed to create temp directory:" & TempDir)
                            End Try
                        End If
                        If Util.DeleteDirAndSubDirs(tempLayoutDir) = False Then
                            errList.Add("Failed to delete temp directory:" & tempLayoutDir)
                        End If
                        If Not IO.Directory.Exists(tempLayoutDir) Then
                            Try
                                IO.Directory.CreateDirectory(tempLayoutDir)
                            Catch ex As Exception
                                errList.Add("Failed to create temp directory:" & tempLayoutDir)
                            End Try
                        End If
                    End If  'PublishLayout
                End If 'layouttext = ""
            End If 'If IsNothing(row)
        Next ' layoutname As String

        ''Delete or clear the temp dir
        If IO.Directory.Exists(TempDir) Then
            Try
                ' Non-recursive delete; it succeeds only if the per-layout cleanup left the folder
                ' empty, otherwise the exception is recorded as an error.
                IO.Directory.Delete(TempDir)
            Catch ex As Exception
                errList.Add("Failed to delete temp directory:" & TempDir)
            End Try
        End If
        If IO.Directory.Exists(tempLayoutDir) Then
            Try
                IO.Directory.Delete(tempLayoutDir)
            Catch ex As Exception
                errList.Add("Failed to delete temp directory:" & tempLayoutDir)
            End Try
        End If

        Dim DTMedia As DTMedia = Main.DataManager.DataTableMedia
        Dim DTImages As DTImages = Main.DataManager.DataTableImages
        Dim DTChInfo As DTChannelInfo = Main.DataManager.DataTableChannelInfo
        Dim DTMusic As DTMusic = Main.DataManager.DataTableMusic

        ''Process the Playlists
        Dim pindex2 As Integer = 0
        For Each pname As String In pllist
            Dim DTPlaylist As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
            Dim row As DataRow = DTPlaylist.Table.Rows.Find(pname)
            Dim pl As New PlayListObj
            Dim filename As String = ""
            Dim media As DataRow
            ' Overwritten by each Add call with the index of the matching file entry.
            Dim fileindex As Integer = 0 'Array index of the files added to the content XML.
            If IsNothing(row) Then
                If pname = "<none>" Then
                    'This is special case which is added for a schedule that has a layout but no playlist
                    'We just need to add a item named in the config to get the content xml to process correctly.   
                    Dim tempPL2 As New QuaraRel.content_playlist_element(pindex2, pname)
                    pindex2 += 1
                    ContentXMl.playlists.Add(tempPL2)
                Else
                    errList.Add("Playlist not found: " & pname)
                End If
            Else

                ' Added even when the XML data is empty, so playlist indices stay aligned with
                ' pllist.
                Dim tempPL As New QuaraRel.content_playlist_element(pindex2, pname)
                pindex2 += 1
                Dim data As String = DTPlaylist.GetData(row, 2, "") 'Column 2 of DataTablePlaylistInfo houses the xml data field.
                If data.Length <> 0 Then
                    pl = PlayListObj.DeSerialize(data)

                    For Position As Integer = 0 To pl.PlayList.Count - 1
                        Dim pItem As PlaylistItem = pl.PlayList.Item(Position)

                        If pItem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                            filename = pItem.FileName
                            media = DTImages.Table.Rows.Find(filename)
                            If IsNothing(media) Then
                                errList.Add("File no longer available: " & filename)
                                ' Continues with the next playlist item; the error fails the
                                ' publish.
                                Continue For

                            End If
                            filename = DTMedia.GetData(media, 1, filename)
                            If AddFileToContent(ContentXMl, "img", filename, fileindex, tempstring) Then
                                If Not ImagesToCopy.Contains(filename) Then
                                    ImagesToCopy.Add(filename)
                                End If
                                ' Images and tuners keep the item duration; video, music, stream
                                ' and url entries are written with -1.
                                tempPL.pl_items.Add(New QuaraRel.pl_item_element("img", fileindex, pItem.Duration))
                            Else
                                errList.Add("File not found: " & filename)
                            End If
                        ElseIf pItem.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                            filename = pItem.FileName
                            media = DTMedia.Table.Rows.Find(filename)
                            If IsNothing(media) Then
                                errList.Add("File no longer available: " & filename)
                                Continue For
                            End If
                            filename = DTMedia.GetData(media, 1, filename)
                            If AddFileToContent(ContentXMl, "vid", filename, fileindex, tempstring) Then
                                If Not VideosToCopy.Contains(filename) Then
                                    VideosToCopy.Add(filename)
                                End If
                                tempPL.pl_items.Add(New QuaraRel.pl_item_element("vid", fileindex, -1))
                            Else
                                errList.Add("File not found: " & filename)
                            End If
                        ElseIf pItem.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                            filename = pItem.FileName
                            media = DTMusic.Table.Rows.Find(filename)
                            If IsNothing(media) Then
                                errList.Add("File no longer available: " & filename)
                                Continue For
                            End If
                            filename = DTMusic.GetData(media, 1, filename)
                            If AddFileToContent(ContentXMl, "mus", filename, fileindex, tempstring) Then
                                If Not MusicToCopy.Contains(filename) Then
                                    MusicToCopy.Add(filename)
                                End If
                                tempPL.pl_items.Add(New QuaraRel.pl_item_element("mus", fileindex, -1))
                            Else
                                errList.Add("File not found: " & filename)
                            End If
                        ElseIf pItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                            ' Tuner, stream and url entries are never file-checked and nothing is
                            ' copied for them.
                            If AddTunerOrStreamToContent(ContentXMl, "tuner", pItem.channelData, fileindex, tempstring) Then
                                tempPL.pl_items.Add(New QuaraRel.pl_item_element("tuner", fileindex, pItem.Duration))
                            End If
                        ElseIf pItem.Type = PlaylistItem.PlaylistItemType.pliChannelStream Then
                            If AddTunerOrStreamToContent(ContentXMl, "stream", pItem.channelData, fileindex, tempstring) Then
                                tempPL.pl_items.Add(New QuaraRel.pl_item_element("stream", fileindex, -1))
                            End If
                        ElseIf pItem.Type = PlaylistItem.PlaylistItemType.pliChannelBrowser Then
                            If AddTunerOrStreamToContent(ContentXMl, "url", pItem.channelData, fileindex, tempstring) Then
                                tempPL.pl_items.Add(New QuaraRel.pl_item_element("url", fileindex, -1))
                            End If
                        Else
                            ' Any other item type is an error and stops the publish before the
                            ' schedule is written.
                            errList.Add(String.Format("{0} types not currently supported for schedule. Playlist: {1}", pItem.ToString, pname))
                        End If

                    Next

                End If
                ContentXMl.playlists.Add(tempPL)
            End If

        Next

        ' Stops before the schedule and config files are written if anything was recorded,
        ' including entries the caller passed in. On success every pllist and layoutlist entry
        ' produced exactly one element in order, so IndexOf on those lists equals the index
        ' written to the content XML.
        If errList.Count <> 0 Then
            Return False
        End If


        ''Create the schedule portion of the content xml
        Dim defaultpl As String = ""
        Dim defaultlayout As String = ""
        If wlp.default_pl.Length <> 0 Then
            ContentXMl.schedule.default_pindex = pllist.IndexOf(wlp.default_pl)
            defaultpl = wlp.default_pl
        End If
        If wlp.default_layout.Length <> 0 AndAlso wlp.default_layout <> "<none>" Then
            ContentXMl.schedule.default_lindex = layoutlist.IndexOf(wlp.default_layout)
            defaultlayout = wlp.default_layout
        End If

        ''Help group the same playlist/layout pair together.  This will help collapse independent actions to simultaneous actions. 
        ''This makes the schedule file much smaller and faster for the MP6XX to process.
        For Each sched As WLPSchedule2 In wlp.schedules
            Dim sched_item As QuaraRel.sched_item_element
            If sched.daily_enabled Then

                'Supporting the new client side generated weekly schedule format.
                sched_item = New QuaraRel.sched_item_element(-1, sched.start_time, SchedEndDate)
                sched_item.pindex = pllist.IndexOf(defaultpl)
                sched_item.lindex = layoutlist.IndexOf(defaultlayout)
                ContentXMl.schedule.sched_items.Add(sched_item)

                'Create a dictionary to collect the playlist/layout pairs
                Dim pllo_pair_item_dict As New Dictionary(Of String, QuaraRel.sched_item_element)

                ' Sunday comes first so the loop counter 0 to 6 is the day number passed to
                ' DayNumberToString.
                Dim dayArray As Array = New List(Of DailyItem)() {sched.sunday_items, sched.monday_items, sched.tuesday_items, sched.wednesday_items, sched.thursday_items, sched.friday_items, sched.saturday_items}
                For day As Integer = 0 To 6

                    'Convert the array item to a List(Of DailyItem)
                    Dim dol As List(Of DailyItem) = CType(dayArray(day), List(Of DailyItem))

                    ' Sorted before grouping so each pair's day_items are added in the sorted
                    ' order.
                    WLPSchedule2.SortDailyItemList(dol, True)

                    For Each day_item As DailyItem In dol
                        Dim pair_key As String = ""
                        Dim pl_name2 As String = ""
                        Dim layout_name2 As String = ""
                        Dim string_day_time As QuaraRel.day_item_element

                        ''******************* Create the playlist/layout pair key ******************
                        If day_item.playlist_name.Length > 0 Then
                            If day_item.playlist_name = "<default>" Then
                                pl_name2 = defaultpl
                            Else
                                pl_name2 = day_item.playlist_name
                            End If
                        End If
                        If day_item.layout_name.Length > 0 AndAlso day_item.layout_name <> "<none>" Then
                            If day_item.layout_name = "<default>" Then
                                layout_name2 = defaultlayout
                            Else
                                layout_name2 = day_item.layout_name
                            End If
                        End If
                        '******************* Playlist/layout pair key creation completed. *****************
                        '******************* Create the object to be added to existing or new playlist/layout pair. ****************

                        string_day_time = New QuaraRel.day_item_element
                        string_day_time.day = QuaraRel.day_item_element.DayNumberToString(day)
                        string_day_time.mode = "on"

                        ' Seconds are rounded, then dropped by the string format: 12:34:59.6
                        ' rounds to 45300 seconds and gives "12:35", while 12:34:30 gives "12:34".
                        string_day_time.time = ConvertSecondsInDayToString(Convert.ToInt32(Math.Round(day_item.start_time.TimeOfDay.TotalSeconds, 0)), False)


                        '******************* Adding the playlist/layout pair key string ********************
                        pair_key = String.Format("{0}&{1}", pl_name2, layout_name2)

                        If pllo_pair_item_dict.ContainsKey(pair_key) Then
                            'Since the playlist/layout pair already exists in the dictionary, then simply add the time to that pl/layout pair.
                            pllo_pair_item_dict(pair_key).day_items.Add(string_day_time)
                        Else
                            'New pl/layout pair.  So let's create a new pair and insert into the dictionary
                            sched_item = New QuaraRel.sched_item_element(-1, sched.start_time, SchedEndDate)
                            sched_item.pindex = pllist.IndexOf(pl_name2)
                            sched_item.lindex = layoutlist.IndexOf(layout_name2)
                            sched_item.day_items.Add(string_day_time)
                            pllo_pair_item_dict.Add(pair_key, sched_item)
                        End If

                    Next day_item

                Next ' day

                'Add the playlist/layout pair schedule items that was created above to the content xml file.
                For Each pllo_pair_item As QuaraRel.sched_item_element In pllo_pair_item_dict.Values
                    ContentXMl.schedule.sched_items.Add(pllo_pair_item)
                Next

            Else 'Process the old date range (full calendar) scheduling style

                'Supporting the old date range (full calendar) schedule format.
                Dim sched_item2 As New QuaraRel.sched_item_element(-1, sched.start_time, SchedEndDate)
                If sched.playlist_name.Length <> 0 Then
                    If sched.playlist_name = "<default>" Then
                        sched_item2.pindex = pllist.IndexOf(defaultpl)
                    Else
                        sched_item2.pindex = pllist.IndexOf(sched.playlist_name)
                    End If
                Else
                    ' -1 marks no playlist, as in the daily format.
                    sched_item2.pindex = -1
                End If
                If sched.layout_name.Length <> 0 AndAlso sched.layout_name <> "<none>" Then
                    If sched.layout_name = "<default>" Then
                        sched_item2.lindex = layoutlist.IndexOf(defaultlayout)
                    Else
                        sched_item2.lindex = layoutlist.IndexOf(sched.layout_name)
                    End If
                Else
                    sched_item2.lindex = -1
                End If
                ContentXMl.schedule.sched_items.Add(sched_item2)

            End If               ' If sched.daily_enabled Then


        Next 'sched
        ''Create the MP7XXConfig directory and put the startup and content files in there
        Dim MP7XXConfigDir As String = String.Format("{0}\{1}", DestDir, CONFIG_DIR)
        If Not IO.Directory.Exists(MP7XXConfigDir) Then
            Try
                IO.Directory.CreateDirectory(MP7XXConfigDir)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create {0} directory: ", MP7XXConfigDir))
            End Try
        End If

        ' The config files are written only if the folder exists; a failed write is recorded and
        ' fails the publish.
        If IO.Directory.Exists(MP7XXConfigDir) Then
            ' A single startup line ending in LF, not CRLF.
            If Not FileUtils.StringToFile(String.Format("StartUpItem,schedule,SchedulerContent.xml{0}", vbLf), System.IO.Path.Combine(MP7XXConfigDir, STARTUP_FILE), tempstring) Then
                errList.Add("Unable to copy startup.txt to output folder: " & DestDir)
            End If

            'content XML file will not be encrypted
            'id should not repeat, but it should be consistent.
            Dim tempstring2 As String = ContentXMl.Serialize
            ContentXMl.id = MakeHexHash(tempstring2)
            If Not FileUtils.StringToFile(ContentXMl.Serialize, MP7XXConfigDir & "\SchedulerContent.xml", tempstring) Then
                errList.Add(String.Format("Unable to copy SchedulerContent.xml to {0} ", MP7XXConfigDir))
            End If
        End If

        If errList.Count <> 0 Then
            Return False
        End If

        Return True

    End Function

End Class
