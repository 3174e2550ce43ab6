' Loads media files and an optional HTML layout onto each player in a list, then starts playback,
' reporting progress, messages and errors through events. For each player it reads the files
' already on the player's storage, collects the local files named by the playlist plus any
' generated layout pages, and sends those that are missing on the player or differ from it. Files
' are sent in one of two ways: uploaded with XmSendFile, or served from a local HTTP redirector
' while SNMP sets tell the player to fetch each URL. Each SNMP fetch gets one retry, and cancel
' checks sit between the steps. A failure for one player is logged in a shared error list and the
' loop moves on, while a cancel ends the whole run at once. The final event summarises the
' collected errors.
Imports System.Threading
Imports System.IO

Partial Public Class TNETLoader

#Region " load_play_700 "

    ''' <summary>
    ''' Processes the players in obj.players one at a time and blocks on sleeps, SNMP calls and
    ''' transfer waits until every player is done or the run is canceled. Each player goes through
    ''' the same stages in order: list player files, collect local files, build the optional layout,
    ''' check missing files, compare, check free space, send, start. A player-level error logs a
    ''' message and continues with the next player. A cancel returns at once, skipping the idle-loop
    ''' reset and the final summary.
    ''' </summary>
    Private Sub run_load_play_700(ByVal obj As args_load_play)

        Dim param As args_load_play = obj

        ' The player count fixes the progress total. An empty list skips the loop entirely, and
        ' the last progress report is then 0 of 0.
        Dim playerList As List(Of PlayerObj) = param.players
        Dim playerCount As Integer = playerList.Count

        ' These six lists are created once and reused for every player. They are cleared at the
        ' start of each later iteration so that one player's comparison carries nothing from the
        ' one before.
        Dim sexistingList As New PlayerMP7XX.SmartFileList
        Dim serverFileList As New PlayerMP7XX.SmartFileList
        Dim deleteList As New PlayerMP7XX.SmartFileList
        Dim playListData As New PlayerMP7XX.SmartFileList
        Dim downloadList As New PlayerMP7XX.SmartFileList
        Dim sMissingCompList As New PlayerMP7XX.SmartFileList

        ' One redirector, rooted at the server file path, serves files to the players over HTTP
        ' for the whole run. Entries are added while local files are collected, and the download
        ' loop replaces them with one entry per file.
        Dim redirector As New CLWebServer.HTTPRedirector(param.serverFilePath)

        ' Reused for every SNMP set. Each result is checked immediately after its call.
        Dim snmpError As PlayerMP7XX.SNMPResult

        ' Collects error messages from every player. It is handed to each RaiseTLErrorEvent call,
        ' and the summary after the loop reads its count to decide between success and failure.
        Dim errorList As New List(Of String)

        ' Declared outside the player loop, so one value is shared by all players. It is passed to
        ' the layout conversion, the START commands and SetDefaultVideoMode.
        Dim strLayoutName As String = ""

        ' Each player owns a band of 100 ticks, and nCurrentTick is the 1-based index of the
        ' current player, so its band starts at (nCurrentTick - 1) * 100. Example: with 3 players
        ' the total is 300 and the second player reports from 100 to 200.
        Dim nTotalTicks As Integer = playerCount * 100
        Dim nCurrentTick As Integer = 0
        RaiseET_command_progress(1, nTotalTicks)

        For Each p As PlayerObj In playerList

            ' The counter is advanced before any work, so players skipped by Continue For still
            ' move later progress into the right band.
            nCurrentTick += 1

            ' The first iteration uses the freshly created lists. After that, sexistingList may
            ' point at a list taken from the previous player's result, and Clear empties that list
            ' object.
            If nCurrentTick > 1 Then
                sexistingList.Clear()
                serverFileList.Clear()
                deleteList.Clear()
                playListData.Clear()
                downloadList.Clear()
                sMissingCompList.Clear()
            End If

            ' A player without a name is identified by its IP address alone.
            If p.PlayerName.Length <> 0 Then
                RaiseTLEvent(TLEventType.ETMessage, p, "Loading player " + p.PlayerName + "(" + p.IPAddress + ") ...", Nothing)
            Else
                RaiseTLEvent(TLEventType.ETMessage, p, "Loading player " + p.IPAddress + " ...", Nothing)
            End If

            ' If the storage query fails or reports no hard drive, bUseHDD stays False and the SD
            ' card is used. This flag picks the storage for the file listing, the upload, the
            ' activeMedia value and the START command.
            Dim sd As New StorageDevices
            Dim devError As String = ""
            Dim bUseHDD As Boolean = False
            If GetStorageDevices(p, sd, devError) Then
                If sd.HasHDD = True Then
                    bUseHDD = True
                End If
            End If

            Dim args As New args_smart_get_files
            args.forceUpdate = False
            ' A player that is not in sync forces the file listing to be refreshed.
            If Not p.InSync Then
                args.forceUpdate = True
            End If
            args.mac = p.MACAddress
            args.player = p

            Dim e As New ed_smart_get_files_700

            ' The return value chooses the path. 0 means the listing failed and this player is
            ' skipped. -1 means the operation was canceled and the whole run ends. Any other value
            ' continues with e filled in.
            Dim fileRet As Integer = _run_smart_get_files_700(args, bUseHDD, e)

            If fileRet = 0 Then
                RaiseTLErrorEvent(p, "ERROR: Failed to get existing files on player", errorList)
                Continue For
            ElseIf fileRet = -1 Then
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Return
            End If

            Dim SDFreeSpace As Long = 0

            ' Takes the first media list whose mediaTypeIndex is 2 or 3 as the player's existing
            ' files and free space. If none matches, sexistingList stays empty and SDFreeSpace
            ' stays 0, so every file counts as missing and any download then fails the free-space
            ' check.
            For Each ml As ed_smart_get_files_700.MediaFiles In e.mediaLists
                If ml.mediaTypeIndex = 2 OrElse ml.mediaTypeIndex = 3 Then
                    ' The result's list replaces the sexistingList reference instead of being
                    ' copied into the list created above.
                    sexistingList = ml.filesOnPlayer
                    SDFreeSpace = ml.freeSpace
                    Exit For
                End If
            Next

            ' Keyed by bare file name, so two playlist items with the same name in different
            ' folders yield one server file, taken from the first item.
            Dim myServerFiles As New Dictionary(Of String, PlaylistItem)

            ' Every item adds its bare name to playListData, including player-created files. Only
            ' items from other folders become candidates for sending.
            For Each pli As PlaylistItem In p.PlayList.PlayList

                Dim fullName As String = pli.FileName
                Dim name As String = System.IO.Path.GetFileName(fullName)

                Dim path As String = System.IO.Path.GetDirectoryName(fullName)
                ' An item whose directory part is exactly "player:" already resides on the player,
                ' so no source file is looked up for it.
                If path = "player:" Then
                    'player created file - do not attempt to copy from server
                Else
                    If Not myServerFiles.ContainsKey(name) Then
                        myServerFiles.Add(name, pli)
                    End If
                End If

                'Add everything to the playlist
                playListData.Add(name, 0)

                Continue For

            Next

            'get existing lists and compare with what we want to play
            Dim file As FileInfo
            Dim sfileItem As PlayerMP7XX.SmartFileItem

            ' Cancel is checked before each server file because copying to the server folder can
            ' be slow.
            For Each kvp As KeyValuePair(Of String, PlaylistItem) In myServerFiles

                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Return
                End If

                Dim pli As PlaylistItem = kvp.Value

                ' Tuner, stream and browser channel items refer to no local file, so their empty
                ' cases skip them. Every other type is treated as a file to send.
                Select Case pli.Type

                    Case PlaylistItem.PlaylistItemType.pliChannelTuner

                    Case PlaylistItem.PlaylistItemType.pliChannelStream

                    Case PlaylistItem.PlaylistItemType.pliChannelBrowser

                    Case Else

                        'Add list of files to send
                        file = New FileInfo(pli.FileName)

                        ' A missing local file is not yet an error. It is recorded by full path
                        ' and checked later against the files already on the player.
                        If Not file.Exists Then
                            sMissingCompList.Add(pli.FileName, 0)
                        Else
                            ' The tag records the media type. It is used later both when comparing
                            ' with player files and when choosing the transfer command. Types
                            ' other than image and music are tagged Video.
                            sfileItem = New PlayerMP7XX.SmartFileItem(file.FullName, file.Length)
                            If pli.Type = PlaylistItem.PlaylistItemType.pliImage Then
                                sfileItem.Tag = ExistingListObj.MP500FileTypes.Picture
                            ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                                sfileItem.Tag = ExistingListObj.MP500FileTypes.Audio
                            Else
                                sfileItem.Tag = ExistingListObj.MP500FileTypes.Video
                            End If
                            serverFileList.Add(sfileItem)

                            ' Without server copying, the redirector serves the file from its
                            ' source path under its bare name. With copying, the file is copied
                            ' into serverFilePath when no copy exists there or the copy's length
                            ' differs. A same-length copy is reused as is. Either way, the item is
                            ' already in serverFileList.
                            If Not obj.serverCopyFiles Then
                                redirector.Add(file.Name, file.FullName, False)
                            Else
                                'make a copy of the file and send
                                Dim server_path As String = obj.serverFilePath + "\" + file.Name
                                Dim server_file As New FileInfo(server_path)
                                If Not server_file.Exists OrElse
                                    server_file.Length <> file.Length Then
                                    'copy and send
                                    Try
                                        RaiseTLEvent(TLEventType.ETMessage, p, "Copying: " + pli.FileName, Nothing)
                                        ' Overwrite is allowed because an existing copy of a
                                        ' different length must be replaced. A failed copy logs an
                                        ' error and goes on to the next playlist file, since this
                                        ' Continue For belongs to the server-file loop.
                                        System.IO.File.Copy(pli.FileName, server_path, True)
                                    Catch ex As Exception
                                        RaiseTLErrorEvent(p, "ERROR: File copy error, " + pli.FileName, errorList)
                                        Continue For
                                    End Try
                                End If
                            End If

                        End If

                End Select

            Next

            ' 10 ticks into the current player's band once the local files are collected.
            RaiseET_command_progress((nCurrentTick - 1) * 100 + 10, nTotalTicks)

            ' With a template, the layout is converted to HTML pages and those pages are added to
            ' the files to send, tagged as browser files.
            If p.TemplateEnabled Then

                Dim templSubDirName As String = "qs700"
                ' GetTempPath returns a path that ends with a separator, so appending the name
                ' gives a subfolder of the temp directory. An existing folder is emptied first so
                ' that pages from the previous player's layout are not listed and sent again.
                Dim templSubDirPath As String = System.IO.Path.GetTempPath() + templSubDirName

                If Not System.IO.Directory.Exists(templSubDirPath) Then
                    Try
                        System.IO.Directory.CreateDirectory(templSubDirPath)
                    Catch ex As Exception
                        RaiseTLErrorEvent(p, "ERROR: Failed to create temp directory", errorList)
                        Continue For
                    End Try
                Else
                    'delete all existing files first
                    DeleteAllSubDirsAndFiles(templSubDirPath)
                End If

                ' The layout pages are written into this browser subfolder, and only that folder
                ' is scanned afterwards.
                If Not System.IO.Directory.Exists(templSubDirPath + "\browser") Then
                    Try
                        System.IO.Directory.CreateDirectory(templSubDirPath + "\browser")
                    Catch ex As Exception
                        RaiseTLErrorEvent(p, "ERROR: Failed to create temp directory", errorList)
                        Continue For
                    End Try
                End If

                'create html files in a temp directory
                For Each lz As LayoutLib.LayoutZone In p.Template.LayoutZones
                    ' Only the first MP700 video zone is configured, then the loop exits. With a
                    ' non-empty playlist, the zone gets the player's playlist name when send-file
                    ' uploads are used, otherwise MP700_BROWSER_PL. With a hard drive, it also
                    ' gets hard drive, SD card and USB, in that order, as storage to search. An
                    ' empty playlist gives the zone an empty name.
                    If TypeOf lz Is LayoutLib.LZVideoMP700 Then
                        Dim lzv As LayoutLib.LZVideoMP700 = DirectCast(lz, LayoutLib.LZVideoMP700)
                        If p.PlayList.PlayList.Count <> 0 Then
                            lzv.PlaylistName = If(UseSendFile, p.PlayList.PlayListName, MP700_BROWSER_PL)
                            If bUseHDD Then
                                lzv.StorageDevicesToSearch.Add(LayoutLib.LZVideoMP700.MP7XXStorageDevice.HARD_DRIVE)
                                lzv.StorageDevicesToSearch.Add(LayoutLib.LZVideoMP700.MP7XXStorageDevice.SD_CARD)
                                lzv.StorageDevicesToSearch.Add(LayoutLib.LZVideoMP700.MP7XXStorageDevice.USB)
                            End If
                        Else
                            lzv.PlaylistName = ""
                        End If
                        Exit For
                    End If
                Next

                ' The conversion must run after the video zone is set, because the zone's playlist
                ' name and storage list are part of the template being converted. A failure skips
                ' this player.
                If Not LayoutUtils.ConvertLayoutToWebsite(p.Template, p.Template.CanvasName, templSubDirPath & "\browser", strLayoutName, "") Then
                    RaiseTLErrorEvent(p, "ERROR: Failed to create layout: " + strLayoutName, errorList)
                    Continue For
                End If

                Dim dirLayoutInfo As New System.IO.DirectoryInfo(templSubDirPath & "\browser")
                ' Only files at the top of the browser folder are listed, so files the conversion
                ' places in deeper folders are not sent. Each file is tagged Browser so it is
                ' later stored with the browser-file command.
                Dim layoutSubDirFiles() As FileInfo = dirLayoutInfo.GetFiles("*.*", SearchOption.TopDirectoryOnly)
                For Each lsdfile As FileInfo In layoutSubDirFiles
                    sfileItem = New PlayerMP7XX.SmartFileItem(lsdfile.FullName, lsdfile.Length)
                    sfileItem.Tag = ExistingListObj.MP500FileTypes.Browser
                    serverFileList.Add(sfileItem)
                Next

            End If

            ' 20 ticks into the band once the layout files are ready.
            RaiseET_command_progress((nCurrentTick - 1) * 100 + 20, nTotalTicks)

            'check that all files exist on HDD, or load failed
            If sMissingCompList.Count <> 0 Then
                ' A missing local file is acceptable only if the player already has it.
                ' NotInThisList yields the entries of sMissingCompList that are absent from
                ' sexistingList. Any such file makes the load impossible, so each one is reported
                ' and the player is skipped. Otherwise the missing files only produce warnings.
                Dim sNotCopied As PlayerMP7XX.SmartFileList = sMissingCompList.NotInThisList(sexistingList, True, True)
                If sNotCopied.Count <> 0 Then
                    For Each ncfile As PlayerMP7XX.SmartFileItem In sNotCopied.List
                        RaiseTLErrorEvent(p, "ERROR: File not found and cannot be loaded to player, " + ncfile.FullName, errorList)
                    Next
                    Continue For
                End If
                For Each mfile As PlayerMP7XX.SmartFileItem In sMissingCompList.List
                    RaiseTLEvent(TLEventType.ETMessage, p, "Warning! File not found on computer, but exists on player, " + mfile.FullName, Nothing)
                Next
            End If

            'show a list of files on the player
            RaiseTLEvent(TLEventType.ETMessage, p, vbCrLf + MakePlayList(playListData), Nothing)

            'make the Playlist
            Dim sPlayList As String = MakeTNETPlayList(p.PlayList, 0, 0, 100, 100, param.bDoNotLoop, "")

            'check that existing files are up to date
            Dim bMustSend As Boolean = False
            ' bMustSend ends True when the file must be sent. A player file matches only with the
            ' same name, the same type tag and the same size.
            For Each sfile As PlayerMP7XX.SmartFileItem In serverFileList.List
                ' A same-name player file with another tag or size does not end the search, and
                ' later entries are still checked. Example: a local a.mp4 of 10,000,000 bytes
                ' tagged Video against a player a.mp4 of 10,000,000 bytes tagged Video is not
                ' sent. If the player copy is 9,999,000 bytes, it is sent.
                bMustSend = True
                For Each efile As PlayerMP7XX.SmartFileItem In sexistingList.List
                    If sfile.Name = efile.Name Then
                        'Check sizes
                        Dim sfileType As Integer = sfile.Tag
                        Dim efileType As Integer = efile.Tag
                        If sfileType = efileType Then
                            If sfile.Size = efile.Size Then
                                ' Exit For here leaves bMustSend True, so html files are always sent
                                ' again even when they match.
                                If System.IO.Path.GetExtension(sfile.Name) = ".html" Then
                                    'if a file of same name and size is found, and its an html file, assume its a fresh version is on disk
                                    'either the user has just hit "copy", or has downloaded a layout with a new version
                                    'we will redownload this file as it could be different (but same size)
                                    Exit For
                                End If
                                'files are same size
                                bMustSend = False
                                Exit For
                            End If
                        End If
                    End If
                Next
                If bMustSend Then
                    'not on player or wrong size or wrong file type
                    downloadList.Add(sfile)
                End If
            Next

            ' Reports the files about to be sent, even when the list is empty.
            RaiseTLEvent(TLEventType.ETMessage, p, MakeDownloadList(downloadList), Nothing)

            ' The total size divided by 1000 is compared with the player's reported free space
            ' minus 200000. Example: 300,000,000 bytes to send gives 300,000. With free space
            ' 450,000 the limit is 250,000, so the load is refused. No check is made when nothing
            ' needs sending.
            If downloadList.Count <> 0 Then
                If (downloadList.TotalFileSize() / 1000.0) > (SDFreeSpace - 200000) Then
                    RaiseTLErrorEvent(p, "ERROR: Not enough free space to load files, please use File Manager to delete old files", errorList)
                    Continue For
                End If
            End If

            ' Chooses between an XmSendFile upload and an HTTP fetch driven by SNMP. The choice
            ' also decides the playlist name used when starting.
            If UseSendFile Then
                ' playListData has entries whenever the player's playlist has items, so the
                ' playlist is sent even when every file is already on the player.
                If downloadList.Count <> 0 OrElse playListData.Count <> 0 Then

                    Dim xmsf As New XmSendFile
                    Dim xmList As New List(Of XmSendFile.SendFileItem)
                    Dim xmItem As XmSendFile.SendFileItem

                    ' A file with no tag is sent as video. The Browser, Audio, Picture, Playlist
                    ' and Video tags each map to their own send type.
                    For Each itm As PlayerMP7XX.SmartFileItem In downloadList.List

                        Dim fileType As ExistingListObj.MP500FileTypes = ExistingListObj.MP500FileTypes.Video
                        ' The tag is converted to an integer and stored into the enum variable, so
                        ' any integer stored as a tag is accepted here.
                        If Not IsNothing(itm.Tag) Then
                            fileType = Convert.ToInt32(itm.Tag)
                        End If

                        Dim sendType As XmSendFile.SendFileTypes = XmSendFile.SendFileTypes.video
                        If fileType = ExistingListObj.MP500FileTypes.Browser Then
                            sendType = XmSendFile.SendFileTypes.html
                        ElseIf fileType = ExistingListObj.MP500FileTypes.Audio Then
                            sendType = XmSendFile.SendFileTypes.music
                        ElseIf fileType = ExistingListObj.MP500FileTypes.Picture Then
                            sendType = XmSendFile.SendFileTypes.picture
                        ElseIf fileType = ExistingListObj.MP500FileTypes.Playlist Then
                            sendType = XmSendFile.SendFileTypes.playlist
                        ElseIf fileType = ExistingListObj.MP500FileTypes.Video Then
                            sendType = XmSendFile.SendFileTypes.video
                        End If

                        xmItem = New XmSendFile.SendFileItem(itm.FullName, sendType)
                        xmList.Add(xmItem)

                    Next

                    ' The generated playlist text goes with the files under the player's playlist
                    ' name, after the files in the list, with the extra True flag.
                    If playListData.Count <> 0 Then
                        Dim playList As String = p.PlayList.PlayListName
                        Dim playListItem As New XmSendFile.SendFileItem(playList, XmSendFile.SendFileTypes.playlist, True, sPlayList)
                        xmList.Add(playListItem)
                    End If

                    If downloadList.Count <> 0 Then
                        RaiseTLEvent(TLEventType.ETMessage, p, "Uploading in progress ...", Nothing)
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, p, "Uploading playlist ...", Nothing)
                    End If

                    ' The shared fields are reset before SendFiles because the progress, start and
                    ' completion callbacks run during the transfer. SendFileError and
                    ' SendFileErrorMessage are read only after WaitForSendFile returns.
                    sendFileEvent.Reset()
                    SendFilePlayer = p
                    SendFileError = False

                    ' The upload targets the hard drive or the SD card, matching the storage
                    ' chosen from the device query.
                    If bUseHDD Then
                        xmsf.SendFiles(p.IPAddress, xmList, New XmSendFile.UpdateProgressDelegate(AddressOf UpdateProgress), New XmSendFile.SendFileCompleteDelegate(AddressOf SendFileComplete), New XmSendFile.SendFileStartUploadDelegate(AddressOf SendFileStart), XmSendFile.SendFileStorageDevice.hdd)
                    Else
                        xmsf.SendFiles(p.IPAddress, xmList, New XmSendFile.UpdateProgressDelegate(AddressOf UpdateProgress), New XmSendFile.SendFileCompleteDelegate(AddressOf SendFileComplete), New XmSendFile.SendFileStartUploadDelegate(AddressOf SendFileStart), XmSendFile.SendFileStorageDevice.sd)
                    End If

                    ' Blocks until the completion callback ends the wait, so one player's upload
                    ' finishes before the next player starts.
                    WaitForSendFile()

                    ' An upload error skips starting this player. Success reports against
                    ' SendFilePlayer, which was set to this player before the upload.
                    If SendFileError Then
                        RaiseTLErrorEvent(p, "ERROR: File uploading error: " + SendFileErrorMessage, errorList)
                        Continue For
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, vbCrLf & "File uploading complete ...", Nothing)
                    End If

                End If
            Else

                ' The HTTP path is skipped when there is neither a file nor a playlist to send.
                ' Playback is still started below.
                If downloadList.Count <> 0 Or playListData.Count <> 0 Then

                    'begin file download
                    Dim serverIP As String = ""
                    ' The IP the player must use to reach this computer is either detected from
                    ' the player's address or taken as configured. A detection failure skips the
                    ' player.
                    If param.bAutoDetectServerIP Then
                        If Not AutoDetectServerIP(p.IPAddress, serverIP) Then
                            RaiseTLErrorEvent(p, "ERROR: Failed to detect HTTP server IP", errorList)
                            Continue For
                        End If
                    Else
                        serverIP = param.ServerIP
                    End If

                    ' Every URL given to the player is built from this root plus a name the
                    ' redirector knows.
                    Dim urlRoot As String = "http://" & serverIP & ":" & param.ServerPort

                    If IsCanceled() Then
                        RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                        Return
                    End If

                    ' The server is started after the last cancel check, using the redirector with
                    ' the entries added so far. The download loop then replaces those entries one
                    ' file at a time.
                    StartHttpServer(redirector, param.ServerPort)

                    ' Seconds to pause before each file and before the playlist. See the pause
                    ' loops for the exact length.
                    Dim nSleepSeconds As Integer = 1

                    If downloadList.Count <> 0 Then

                        ' Marks through a shared field, with an atomic exchange, that server
                        ' downloads are running.
                        Interlocked.Exchange(m_bServerDownloadActive, True)
                        RaiseTLEvent(TLEventType.ETMessage, p, "Downloading in progress ...", Nothing)

                        Dim i As Integer = 0
                        ' s is the file count used to spread the download progress ticks.
                        Dim s As Integer = downloadList.Count
                        For Each dfile As PlayerMP7XX.SmartFileItem In downloadList.List

                            ' 0 To nSleepSeconds runs nSleepSeconds + 1 times, so a value of 1
                            ' pauses two seconds before every file, the first included.
                            For j As Integer = 0 To nSleepSeconds
                                Thread.Sleep(1000)
                            Next

                            ' The URL uses the bare file name, which is the name the redirector
                            ' maps to the local path.
                            Dim fileURL As String = urlRoot & "/" & dfile.Name

                            i += 1

                            ' A file with no tag is fetched as video.
                            Dim fileType As ExistingListObj.MP500FileTypes = ExistingListObj.MP500FileTypes.Video
                            If Not IsNothing(dfile.Tag) Then
                                fileType = Convert.ToInt32(dfile.Tag)
                            End If

                            ' nTries starts at 1, so a file gets at most one retry, and only for
                            ' the two download statuses tested below. A retry starts again from
                            ' the activeMedia set after a two-second pause. Every other outcome
                            ' ends the attempt through bDone.
                            Dim nTries As Integer = 1
                            Dim bDone As Boolean = False
                            Do

                                ' Checked on every attempt, including retries. The pause comes
                                ' before the cancel is reported.
                                If IsCanceled() Then
                                    Thread.Sleep(2000)
                                    RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                    Return
                                End If

                                ' activeMedia is set before every store request: 3 when the hard
                                ' drive is used, 2 otherwise. If the set fails, Continue For moves
                                ' to the next download file, because the innermost For here is the
                                ' download loop.
                                If bUseHDD Then
                                    snmpError = Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".media.activeMedia.0", p.IPAddress, 161, "public", 3, PlayerMP7XX.ISNMPCommander.Type.tInteger)
                                Else
                                    snmpError = Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".media.activeMedia.0", p.IPAddress, 161, "public", 2, PlayerMP7XX.ISNMPCommander.Type.tInteger)
                                End If
                                If snmpError.snmpError Then
                                    RaiseTLErrorEvent(p, "ERROR: Failed to set active media", errorList)
                                    Continue For
                                End If

                                ' Video, picture and audio each use their own store OID, and every
                                ' other tag, Browser included, goes to the last branch. All
                                ' branches follow the same steps. Video calls WaitTransfer without
                                ' the third argument, while the other branches pass 3.
                                If fileType = ExistingListObj.MP500FileTypes.Video Then

                                    ' Clearing first leaves the HTTP server serving only the file
                                    ' the player is about to fetch.
                                    redirector.Clear()
                                    redirector.Add(dfile.Name, dfile.FullName, False)
                                    snmpError = Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".media.storeVideoFile.0", p.IPAddress, 161, "public", fileURL, PlayerMP7XX.ISNMPCommander.Type.tString)
                                    If snmpError.snmpError Then
                                        RaiseTLErrorEvent(p, "ERROR: Failed to set storeVideoFile", errorList)
                                        Continue For
                                    End If
                                    Dim status As String = ""
                                    ' On success, the file is recorded in the stored existing-file
                                    ' list for this MAC address with its size and type, so later
                                    ' comparisons can find it.
                                    If WaitTransfer(p, status) Then
                                        RaiseTLEvent(TLEventType.ETMessage, p, "Download complete for " + dfile.Name, Nothing)
                                        'add file to ExistingList
                                        PlayerDataObj.Instance.AddFileToExistingList(p.MACAddress, dfile.Name, dfile.Size, ExistingListObj.MP500FileTypes.Video)
                                    Else
                                        ' Only these two status texts trigger a retry. With nTries
                                        ' at 0, the failure is reported below.
                                        If status.Contains("Download Status: File too small, bad server address") OrElse
                                            status.Contains("Download Status: Other transfer error, file likely not found") Then
                                            If nTries > 0 Then
                                                nTries = nTries - 1
                                                RaiseTLEvent(TLEventType.ETMessage, p, "Retrying ...", Nothing)
                                                Thread.Sleep(2000)
                                                Continue Do
                                            End If
                                        End If
                                        ' After a failed download, a communication error moves to
                                        ' the next file and a cancel ends the whole run. Any other
                                        ' status falls through to bDone, so the next file is
                                        ' tried. The failure still counts in the error list.
                                        RaiseTLErrorEvent(p, "Download failed for " + dfile.Name, errorList)
                                        If status.Contains("SNMP Communication error") Then
                                            RaiseTLErrorEvent(p, "ERROR: Communication error", errorList)
                                            Continue For
                                        ElseIf status.Contains("canceled") Then
                                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                            Return
                                        End If
                                    End If

                                ElseIf fileType = ExistingListObj.MP500FileTypes.Picture Then

                                    redirector.Clear()
                                    redirector.Add(dfile.Name, dfile.FullName, False)
                                    ' Same steps as video, with the image store OID and a picture
                                    ' entry recorded on success.
                                    snmpError = Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".media.storeImageFile.0", p.IPAddress, 161, "public", fileURL, PlayerMP7XX.ISNMPCommander.Type.tString)
                                    If snmpError.snmpError Then
                                        RaiseTLErrorEvent(p, "ERROR: Failed to set storeImageFile", errorList)
                                        Continue For
                                    End If

                                    Dim status As String = ""
                                    If WaitTransfer(p, status, 3) Then
                                        RaiseTLEvent(TLEventType.ETMessage, p, "Download complete for " + dfile.Name, Nothing)
                                        'add file to ExistingList
                                        PlayerDataObj.Instance.AddFileToExistingList(p.MACAddress, dfile.Name, dfile.Size, ExistingListObj.MP500FileTypes.Picture)
                                    Else
                                        If status.Contains("Download Status: File too small, bad server address") OrElse
                                            status.Contains("Download Status: Other transfer error, file likely not found") Then
                                            If nTries > 0 Then
                                                nTries = nTries - 1
                                                RaiseTLEvent(TLEventType.ETMessage, p, "Retrying ...", Nothing)
                                                Thread.Sleep(2000)
                                                Continue Do
                                            End If
                                        End If
                                        RaiseTLErrorEvent(p, "Download failed for " + dfile.Name, errorList)
                                        If status.Contains("SNMP Communication error") Then
                                            RaiseTLErrorEvent(p, "ERROR: Communication error", errorList)
                                            Continue For
                                        ElseIf status.Contains("canceled") Then
                                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                            Return
                                        End If
                                    End If

                                ElseIf fileType = ExistingListObj.MP500FileTypes.Audio Then

                                    redirector.Clear()
                                    redirector.Add(dfile.Name, dfile.FullName, False)
                                    ' Same steps, with the audio store OID and an audio entry
                                    ' recorded on success.
                                    snmpError = Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".media.storeAudioFile.0", p.IPAddress, 161, "public", fileURL, PlayerMP7XX.ISNMPCommander.Type.tString)
                                    If snmpError.snmpError Then
                                        RaiseTLErrorEvent(p, "ERROR: Failed to set storeAudioFile", errorList)
                                        Continue For
                                    End If

                                    Dim status As String = ""
                                    If WaitTransfer(p, status, 3) Then
                                        RaiseTLEvent(TLEventType.ETMessage, p, "Download complete for " + dfile.Name, Nothing)
                                        'add file to ExistingList
                                        PlayerDataObj.Instance.AddFileToExistingList(p.MACAddress, dfile.Name, dfile.Size, ExistingListObj.MP500FileTypes.Audio)
                                    Else
                                        If status.Contains("Download Status: File too small, bad server address") OrElse
                                            status.Contains("Download Status: Other transfer error, file likely not found") Then
                                            If nTries > 0 Then
                                                nTries = nTries - 1
                                                RaiseTLEvent(TLEventType.ETMessage, p, "Retrying ...", Nothing)
                                                Thread.Sleep(2000)
                                                Continue Do
                                            End If
                                        End If
                                        RaiseTLErrorEvent(p, "Download failed for " + dfile.Name, errorList)
                                        If status.Contains("SNMP Communication error") Then
                                            RaiseTLErrorEvent(p, "ERROR: Communication error", errorList)
                                            Continue For
                                        ElseIf status.Contains("canceled") Then
                                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                            Return
                                        End If
                                    End If

                                Else 'browser file

                                    redirector.Clear()
                                    redirector.Add(dfile.Name, dfile.FullName, False)
                                    ' Browser files and any other remaining tag are fetched with
                                    ' the browser store OID and recorded as Browser.
                                    snmpError = Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".media.storeBrowserFile.0", p.IPAddress, 161, "public", fileURL, PlayerMP7XX.ISNMPCommander.Type.tString)
                                    If snmpError.snmpError Then
                                        RaiseTLErrorEvent(p, "ERROR: Failed to set storeBrowserFile", errorList)
                                        Continue For
                                    End If

                                    Dim status As String = ""
                                    If WaitTransfer(p, status, 3) Then
                                        RaiseTLEvent(TLEventType.ETMessage, p, "Download complete for " + dfile.Name, Nothing)
                                        'add file to ExistingList
                                        PlayerDataObj.Instance.AddFileToExistingList(p.MACAddress, dfile.Name, dfile.Size, ExistingListObj.MP500FileTypes.Browser)
                                    Else
                                        If status.Contains("Download Status: File too small, bad server address") OrElse
                                            status.Contains("Download Status: Other transfer error, file likely not found") Then
                                            If nTries > 0 Then
                                                nTries = nTries - 1
                                                RaiseTLEvent(TLEventType.ETMessage, p, "Retrying ...", Nothing)
                                                Thread.Sleep(2000)
                                                Continue Do
                                            End If
                                        End If
                                        RaiseTLErrorEvent(p, "Download failed for " + dfile.Name, errorList)
                                        If status.Contains("SNMP Communication error") Then
                                            RaiseTLErrorEvent(p, "ERROR: Communication error", errorList)
                                            Continue For
                                        ElseIf status.Contains("canceled") Then
                                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                            Return
                                        End If
                                    End If

                                End If

                                bDone = True
                            Loop Until bDone

                            ' prog spreads 60 ticks over the files by count, not by size. Example:
                            ' with 4 files, after the second prog = CInt(120 / 4) = 30, so the
                            ' second of three players reports 100 + 20 + 30 = 150 of 300.
                            Dim prog As Integer = CInt((60 * i) / s)
                            RaiseET_command_progress((nCurrentTick - 1) * 100 + 20 + prog, nTotalTicks)

                            ' Checked after every file, whatever its outcome.
                            If IsCanceled() Then
                                Thread.Sleep(2000)
                                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                Return
                            End If

                            'dynamic sleep
                            If dfile.Size <= 20000000 Then
                                'less than 20 MB = 1sec
                                nSleepSeconds = 1
                            ElseIf dfile.Size <= 60000000 Then
                                'less than 60 MB = 2sec
                                nSleepSeconds = 2
                            ElseIf dfile.Size <= 100000000 Then
                                'less than 100 MB = 4sec
                                nSleepSeconds = 4
                            ElseIf dfile.Size <= 200000000 Then
                                'less than 200 MB = 8sec
                                nSleepSeconds = 8
                            Else
                                'over 200 MB = 10sec
                                nSleepSeconds = 10
                            End If

                            nSleepSeconds = 1

                        Next

                    End If

                    ' 80 ticks into the band once the file downloads are done.
                    RaiseET_command_progress((nCurrentTick - 1) * 100 + 80, nTotalTicks)

                    If IsCanceled() Then
                        Thread.Sleep(2000)
                        RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                        Return
                    End If

                    ' Pauses nSleepSeconds + 1 seconds before the playlist is fetched, the same as
                    ' between files.
                    For j As Integer = 0 To nSleepSeconds
                        Thread.Sleep(1000)
                    Next

                    'send playlist
                    If playListData.Count <> 0 Then

                        'note: when sending playlist, close connection when done to force qs700 player to reset the playlist to zero (startup) position

                        Dim bSentPlaylist As Boolean = False
                        ' The playlist text is served under the fixed name "h4". The same name is
                        ' used in the store URL, in the layout's video zone and in the START command
                        ' when send-file is off.
                        redirector.Add("h4", sPlayList, True)
                        ' The playlist gets the same single retry for the same two statuses as the
                        ' media files.
                        Dim nTries As Integer = 1
                        Do
                            If bUseHDD Then
                                ' activeMedia is set again so the playlist lands on the same
                                ' storage as the files.
                                snmpError = Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".media.activeMedia.0", p.IPAddress, 161, "public", 3, PlayerMP7XX.ISNMPCommander.Type.tInteger)
                            Else
                                snmpError = Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".media.activeMedia.0", p.IPAddress, 161, "public", 2, PlayerMP7XX.ISNMPCommander.Type.tInteger)
                            End If
                            If snmpError.snmpError Then
                                RaiseTLErrorEvent(p, "ERROR: Failed to set active media", errorList)
                                ' Here the innermost For is the player loop, so a failure skips
                                ' starting this player.
                                Continue For
                            End If
                            If IsCanceled() Then
                                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                Return
                            End If
                            ' The playlist is fetched under the fixed name h4, which the
                            ' redirector serves from the generated text.
                            Dim qsName As String = urlRoot & "/" & "h4"
                            snmpError = Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".media.storePlaylistFile.0", p.IPAddress, 161, "public", qsName, PlayerMP7XX.ISNMPCommander.Type.tString)

                            If snmpError.snmpError Then
                                RaiseTLErrorEvent(p, "ERROR: Failed to set storePlaylistFile", errorList)
                                Continue For
                            Else
                                Dim status As String = ""
                                ' The third argument 3 is the same one used for the picture, audio
                                ' and browser fetches.
                                If WaitTransfer(p, status, 3) Then
                                    RaiseTLEvent(TLEventType.ETMessage, p, "Download complete for playlist", Nothing)
                                Else
                                    If status.Contains("Download Status: File too small, bad server address") OrElse
                                        status.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If nTries > 0 Then
                                            nTries = nTries - 1
                                            RaiseTLEvent(TLEventType.ETMessage, p, "Retrying ...", Nothing)
                                            Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    ' A playlist failure skips the START command for this player.
                                    RaiseTLErrorEvent(p, "ERROR: Download failed for playlist", errorList)
                                    Continue For
                                End If
                            End If

                            ' Reached only after a successful playlist fetch, which ends the retry
                            ' loop.
                            bSentPlaylist = True
                        Loop Until bSentPlaylist

                        If IsCanceled() Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                            Return
                        End If

                    End If

                End If

                ' 90 ticks into the band. This report is made only on the HTTP path.
                RaiseET_command_progress((nCurrentTick - 1) * 100 + 90, nTotalTicks)

            End If

            RaiseTLEvent(TLEventType.ETMessage, p, vbCrLf + "Starting playlist ...", Nothing)

            Dim resp As String = ""
            If p.TemplateEnabled Then

                ' The layout is started by a page name made from WebSafeName of the canvas name
                ' plus .html, on the storage chosen earlier.
                Dim nm As String = LayoutLib.WebsiteUtil.WebSafeName(p.Template.CanvasName)

                If bUseHDD Then
                    If Not PlayerMP7XX.XAPPManagerComm.SendCommand(p.IPAddress, "xmCommand:START(HDD,Html," + nm + ".html)", resp, strLayoutName, MP700DEF.XMPORT) Then
                        RaiseTLErrorEvent(p, "ERROR: Failed to start layout due to communication error", errorList)
                        Continue For
                    End If
                Else
                    If Not PlayerMP7XX.XAPPManagerComm.SendCommand(p.IPAddress, "xmCommand:START(SD,Html," + nm + ".html)", resp, strLayoutName, MP700DEF.XMPORT) Then
                        RaiseTLErrorEvent(p, "ERROR: Failed to start layout due to communication error", errorList)
                        Continue For
                    End If
                End If

                ' Any reply other than exactly "OK" is a failure. String.Compare with two strings
                ' is case-sensitive.
                If String.Compare(resp, "OK") <> 0 Then
                    RaiseTLErrorEvent(p, "ERROR: Player failed to start layout", errorList)
                    Continue For
                End If

            Else

                ' Without send-file, h4 is the name under which the playlist was served and
                ' stored. With send-file, the playlist was uploaded under its own name.
                Dim pl_name As String = "h4"
                If UseSendFile Then pl_name = p.PlayList.PlayListName
                If bUseHDD Then
                    If Not PlayerMP7XX.XAPPManagerComm.SendCommand(p.IPAddress, "xmCommand:START(HDD,Playlist," + pl_name + ")", resp, strLayoutName, MP700DEF.XMPORT) Then
                        RaiseTLErrorEvent(p, "ERROR: Failed to start playlist due to communication error", errorList)
                        Continue For
                    End If
                Else
                    If Not PlayerMP7XX.XAPPManagerComm.SendCommand(p.IPAddress, "xmCommand:START(SD,Playlist," + pl_name + ")", resp, strLayoutName, MP700DEF.XMPORT) Then
                        RaiseTLErrorEvent(p, "ERROR: Failed to start playlist due to communication error", errorList)
                        Continue For
                    End If
                End If

                If String.Compare(resp, "OK") <> 0 Then
                    RaiseTLErrorEvent(p, "ERROR: Player failed to start playlist", errorList)
                    Continue For
                End If

            End If

            ' The default video mode is set only after the player has accepted the START command.
            SetDefaultVideoMode(p.IPAddress, strLayoutName)

            RaiseTLEvent(TLEventType.ETMessage, p, "Playlist started" + vbCrLf, Nothing)

            ' Both loaded events are raised for every started player, whether or not a template
            ' was used.
            RaiseTLEvent(TLEventType.ETPlayListLoaded, p, "loaded play list", Nothing)
            RaiseTLEvent(TLEventType.ET_layout_loaded, p, "loaded layout", Nothing)

        Next

        ' With a single player, the idle loop is reset with its IP address and 2. With more
        ' players, it is reset without arguments.
        If playerCount = 1 Then
            ResetIdleLoop(playerList(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        ' After the loop nCurrentTick equals playerCount, so this reports exactly nTotalTicks. A
        ' canceled run returns earlier and never gets here.
        RaiseET_command_progress((nCurrentTick - 1) * 100 + 100, nTotalTicks)

        ' The outcome depends only on the errors collected from all players. One failed player
        ' makes the whole run report failure, with the error count in CompleteStatus.
        Dim errCnt As Integer = errorList.Count
        If errCnt <> 0 Then
            RaiseTLEvent(TLEventType.ETMessage, Nothing, vbCrLf + "Error List: ", Nothing)
            For Each errMsg As String In errorList
                RaiseTLEvent(TLEventType.ETMessage, Nothing, errMsg, Nothing)
            Next
            ' The False flag separates a finished run with errors from a cancel, which reports
            ' CompleteStatus(1, True).
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, vbCrLf + "Load/Play failed! May need to try again.", New CompleteStatus(errCnt, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load/Play successful", New CompleteStatus(0, False))
        End If

    End Sub

#End Region

End Class
