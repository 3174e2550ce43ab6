' Pushes a published schedule to a list of players: it gathers a de-duplicated set of media files
' from the arguments, compares them per player with what the player reports it already holds,
' sends the missing or changed ones, and finally tells the player to load its configuration. Files
' travel either through XmSendFile when UseSendFile is set, or through a local HTTP redirector
' whose URLs the player is told over SNMP or the XAPP manager command port to fetch. Each player
' gets a 100-unit slice of the overall progress bar. Errors from all players are gathered into one
' list that decides the final completion event. A cancel check at several points ends the whole
' run at once, and the method leans on instance state such as the send-file event and fields, the
' server-download flag and Commander.
Imports WeOnlyDo.Client
Imports System.Net
Imports System.IO
Imports System.Threading
Imports CLRegistryServerLib.CRegistry
Imports ICSharpCode.SharpZipLib.Zip
Imports thinkpower.communication.IScreenProfile
Imports System.IO.File
Imports CLWebServer
Imports System.Web.HttpUtility
Imports CLCaptionServerLib
Imports System.Web
Imports PlayerMP7XX.ED_SMART_GET_FILES_700.MediaFiles
Imports PlayerMP7XX.TNETCommander
Imports PlayerMP7XX.XAPPManagerComm
Imports EncryptionClassLibrary
Imports System.Security.Cryptography
Imports PlayerMP7XX
Imports UDPStatusListener.CustomMessage
Imports QSPro7X_LD.ModuleMainEx
Imports UDPStatusListener


Partial Public Class TNETLoader

    ''' <summary>
    ''' Runs the whole load for every player in obj.players, one after another on the calling
    ''' thread. A failure on one player usually skips to the next player and is recorded in
    ''' errorList. A cancel, or a -1 from _run_smart_get_files_700, leaves the method at once after
    ''' raising ETOperationComplete with CompleteStatus(1, True). That early exit skips
    ''' ResetIdleLoop and the final error summary.
    ''' </summary>
    Private Sub run_load_scheduler(ByVal obj As args_load_scheduler)
        Dim ao As args_load_scheduler = obj
        Dim players As List(Of PlayerObj) = ao.players

        Dim ed_new_smart_folders As New PlayerMP7XX.SmartFileList
        Dim ed_flash_smart_folder As New PlayerMP7XX.SmartFileList
        Dim ed_new_mp500_smart_folders As New PlayerMP7XX.SmartFileList
        Dim ed_new_player_smart_folders As New PlayerMP7XX.SmartFileList
        Dim ed_new_download_list As New PlayerMP7XX.SmartFileList
        Dim ed_not_found_files As New PlayerMP7XX.SmartFileList
        Dim ed_new_config_list As New PlayerMP7XX.SmartFileList

        ' One redirector serves all players and is rooted at serverFilePath. When serverCopyFiles
        ' is False, every local file found is registered here by name, so the HTTP server can
        ' serve it from its original location.
        Dim win_flash As New CLWebServer.HTTPRedirector(ao.serverFilePath)

        ' errorList is only handed to RaiseTLErrorEvent in this method. Its count at the end
        ' therefore reflects what those calls recorded across all players, and it decides which
        ' completion message is raised.
        Dim errorList As New List(Of String)

        Dim snmp As PlayerMP7XX.SNMPResult
        Dim result As String = ""

        ' Each player owns a 100-unit slice of the bar. With 3 players the total is 300, and the
        ' second player's steps report 110, 120, up to 190, then 200.
        Dim total_progress As Integer = players.Count * 100
        Dim curr_progress As Integer = 0

        RaiseET_command_progress(1, total_progress)

        ' Keyed by bare file name, so the same name from two folders counts as one file. Video is
        ' scanned before images and images before music, and the first entry seen for a name is
        ' the one kept.
        Dim dict_file_list As New Dictionary(Of String, PlaylistItem)
        Dim filename As String

        'get unique file list
        For Each videoFrom As String In ao.VideosToCopy
            Dim pItem As New PlaylistItem
            pItem.FileName = videoFrom
            pItem.Type = PlaylistItem.PlaylistItemType.pliVideo
            filename = Path.GetFileName(videoFrom)
            ' Sources whose directory part is exactly "player:" are left out of the list, so they
            ' are never checked, copied or sent.
            If Path.GetDirectoryName(videoFrom) = "player:" Then
                Continue For
            End If
            ' Later duplicates are dropped silently. For example, C:\a\clip.mp4 followed by
            ' D:\b\clip.mp4 keeps only the C:\a path and its type.
            If dict_file_list.ContainsKey(filename) = False Then
                dict_file_list.Add(filename, pItem)
            End If
        Next

        For Each imageFrom As String In ao.ImagesToCopy
            Dim pItem As New PlaylistItem
            pItem.FileName = imageFrom
            pItem.Type = PlaylistItem.PlaylistItemType.pliImage
            filename = Path.GetFileName(imageFrom)
            If Path.GetDirectoryName(imageFrom) = "player:" Then
                Continue For
            End If
            If dict_file_list.ContainsKey(filename) = False Then
                dict_file_list.Add(filename, pItem)
            End If
        Next

        For Each MusicFrom As String In ao.MusicToCopy
            Dim pItem As New PlaylistItem
            pItem.FileName = MusicFrom
            pItem.Type = PlaylistItem.PlaylistItemType.pliMusic
            filename = Path.GetFileName(MusicFrom)
            If Path.GetDirectoryName(MusicFrom) = "player:" Then
                Continue For
            End If
            If dict_file_list.ContainsKey(filename) = False Then
                dict_file_list.Add(filename, pItem)
            End If
        Next

        For Each player As PlayerObj In players
            curr_progress += 1
            ' The first player starts with the freshly created lists, and every later player
            ' empties them so entries from the previous player cannot leak into its comparisons or
            ' uploads.
            If curr_progress > 1 Then
                ed_new_smart_folders.Clear()
                ed_flash_smart_folder.Clear()
                ed_new_mp500_smart_folders.Clear()
                ed_new_player_smart_folders.Clear()
                ed_new_download_list.Clear()
                ed_not_found_files.Clear()
                ed_new_config_list.Clear()
            End If

            If player.PlayerName.Length <> 0 Then
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Loading schedule to player " + player.PlayerName + "(" + player.IPAddress + ") ...", Nothing)
            Else
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Loading schedule to player " + player.IPAddress + " ...", Nothing)
            End If

            'get player storage devices
            Dim storage_devices As New TNETLoader.StorageDevices
            Dim filepath As String = ""
            Dim hasHDD As Boolean = False
            ' hasHDD stays False when the device query fails. That choice later selects the SD
            ' target for XmSendFile, the active-media value, and the SD form of LOAD_FILE.
            If GetStorageDevices(player, storage_devices, filepath) = True Then
                If storage_devices.HasHDD = True Then
                    hasHDD = True
                End If
            End If

            'get files from server
            Dim args As New args_smart_get_files
            args.forceUpdate = False
            ' A player marked as out of sync asks the file query to force an update rather than
            ' reuse earlier results.
            If player.InSync = False Then
                args.forceUpdate = True
            End If
            args.mac = player.MACAddress
            args.player = player
            Dim ed As New ed_smart_get_files_700
            ' A return of 0 skips only this player. A return of -1 is treated as a cancel and ends
            ' the whole run. Any other value continues with the lists placed in ed.
            Dim returnValue As Integer = _run_smart_get_files_700(args, hasHDD, ed)
            If returnValue = 0 Then
                RaiseTLErrorEvent(player, "ERROR: Failed to get existing files on player", errorList)
                Continue For
            ElseIf returnValue = -1 Then
                RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Exit Sub
            End If

            ' ikSpace keeps 0 when no media list matches below. In that case the free-space check
            ' further down refuses any upload for this player.
            Dim ikSpace As Long = 0

            'find disk storage
            For Each aList As ed_smart_get_files_700.MediaFiles In ed.mediaLists
                ' The first media list whose mediaTypeIndex is 2 or 3 supplies both the player's
                ' current file list and its free space. Any later matching lists are ignored.
                If aList.mediaTypeIndex = 2 OrElse aList.mediaTypeIndex = 3 Then
                    ed_flash_smart_folder = aList.filesOnPlayer
                    ikSpace = aList.freeSpace
                    Exit For
                End If
            Next

            ' This pass turns every unique source into a SmartFileItem tagged with its player file
            ' type, and stages it for the HTTP server or the server folder. A cancel here stops
            ' the entire run, not just this player.
            For Each de As System.Collections.Generic.KeyValuePair(Of String, PlaylistItem) In dict_file_list
                If IsCanceled() Then
                    RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If
                Dim pObj As PlaylistItem = de.Value
                ' Channel items carry no local file, so the three channel cases do nothing. Only
                ' file-backed items fall through to Case Else.
                Select Case pObj.Type
                    Case PlaylistItem.PlaylistItemType.pliChannelBrowser
                    Case PlaylistItem.PlaylistItemType.pliChannelStream
                    Case PlaylistItem.PlaylistItemType.pliChannelTuner
                    Case Else
                        'get file size from computer
                        Dim CompFile As New System.IO.FileInfo(pObj.FileName)
                        ' Missing local files are noted with size 0 and left out of the upload
                        ' list. Whether that is fatal for the player is decided later, against the
                        ' player's own file list.
                        If CompFile.Exists = False Then
                            ed_not_found_files.Add(pObj.FileName, 0)
                            Continue For
                        End If
                        Dim smart_obj As New PlayerMP7XX.SmartFileItem(CompFile.FullName, CompFile.Length)

                        ' Only Picture and Audio are set explicitly here. Every other file-backed
                        ' type, including pliVideo, is tagged as Video.
                        If pObj.Type = PlaylistItem.PlaylistItemType.pliImage Then
                            smart_obj.Tag = ExistingListObj.MP500FileTypes.Picture
                        ElseIf pObj.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                            smart_obj.Tag = ExistingListObj.MP500FileTypes.Audio
                        Else
                            smart_obj.Tag = ExistingListObj.MP500FileTypes.Video
                        End If
                        ed_new_smart_folders.Add(smart_obj)

                        ' With copying off, the file is served from where it lies. With copying
                        ' on, it is placed in serverFilePath under its bare name.
                        If obj.serverCopyFiles = False Then
                            win_flash.Add(CompFile.Name, CompFile.FullName, False)
                        Else
                            Dim disk_path As String = obj.serverFilePath + "\" + CompFile.Name

                            Dim dfile As New FileInfo(disk_path)
                            ' A copy is skipped when the server folder already holds a file of the
                            ' same name and byte length, so unchanged files are not copied again
                            ' for each player. A failed copy is recorded as an error but the loop
                            ' goes on.
                            If dfile.Exists = False OrElse dfile.Length <> CompFile.Length Then
                                Try
                                    RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Copying: " + pObj.FileName, Nothing)
                                    File.Copy(pObj.FileName, disk_path, True)
                                Catch ex As Exception
                                    RaiseTLErrorEvent(player, "ERROR: File copy error, " + pObj.FileName, errorList)
                                End Try
                            End If
                        End If
                End Select

            Next
            ' Marks 10 of this player's 100 units after the local files are checked.
            RaiseET_command_progress(((curr_progress - 1) * 100) + 10, total_progress)

            ' Every file at the top level of schedulePublishDir\Html is added as a Browser item
            ' for every player. DirectoryInfo.GetFiles throws when the folder is absent, and
            ' nothing in this method catches that.
            Dim baseFolder As New DirectoryInfo(obj.schedulePublishDir & "\Html")
            Dim htmlFiles As FileInfo() = baseFolder.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            For Each htmlFile As FileInfo In htmlFiles
                Dim smart_obj As New PlayerMP7XX.SmartFileItem(htmlFile.FullName, htmlFile.Length)

                smart_obj.Tag = ExistingListObj.MP500FileTypes.Browser
                ed_new_smart_folders.Add(smart_obj)
            Next


            ' Files in MP7XXConfig are never compared with the player. When the upload step is
            ' reached, all of them are sent.
            Dim baseFolder1 As New DirectoryInfo(obj.schedulePublishDir & "\MP7XXConfig")
            Dim configFiles As FileInfo() = baseFolder1.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            For Each configFile As FileInfo In configFiles
                Dim smart_obj As New PlayerMP7XX.SmartFileItem(configFile.FullName, configFile.Length)
                ed_new_config_list.Add(smart_obj)
            Next
            RaiseET_command_progress(((curr_progress - 1) * 100) + 20, total_progress)

            'error reporting for not found files
            If ed_not_found_files.Count <> 0 Then
                ' The branch taken depends on whether the result list from NotInThisList against
                ' the player's files is empty. A non-empty result is reported as files that cannot
                ' be downloaded. An empty result only raises warnings that the files exist on the
                ' player.
                Dim ed_not_found_files_status_list As PlayerMP7XX.SmartFileList = ed_not_found_files.NotInThisList(ed_flash_smart_folder, True, True)
                If ed_not_found_files_status_list.Count <> 0 Then
                    For Each smart_obj As PlayerMP7XX.SmartFileItem In ed_not_found_files_status_list.List
                        RaiseTLErrorEvent(player, "ERROR: File not found and cannot be downloaded, " + smart_obj.FullName, errorList)
                    Next
                    ' Skips the rest of this player, including any upload and LOAD_CONFIG, once a
                    ' missing file is reported as unavailable.
                    Continue For
                Else
                    For Each smart_obj As PlayerMP7XX.SmartFileItem In ed_not_found_files.List
                        RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Warning! File not found on computer, but exists on player, " + smart_obj.FullName, Nothing)
                    Next
                End If

            End If


            'get the list of files to download
            'check ones that don't exist on the player
            For Each smart_obj As PlayerMP7XX.SmartFileItem In ed_new_smart_folders.List
                ' A file counts as new unless the player holds an item with the same name, the
                ' same type tag and the same size. An .html file always counts as new, even on a
                ' full match.
                Dim bNewFile As Boolean = True

                For Each smart_obj2 As PlayerMP7XX.SmartFileItem In ed_flash_smart_folder.List
                    If smart_obj.Name = smart_obj2.Name Then
                        Dim type1 As Integer = CType(smart_obj.Tag, Integer)
                        Dim type2 As Integer = CType(smart_obj2.Tag, Integer)
                        If type1 = type2 Then
                            ' For example, a 5,000,000-byte clip.mp4 against a 4,900,000-byte
                            ' clip.mp4 on the player is queued for download. A matching logo.html
                            ' is queued anyway.
                            If smart_obj.Size <> smart_obj2.Size OrElse Path.GetExtension(smart_obj.Name) = ".html" Then
                                Exit For
                            Else
                                bNewFile = False
                                Exit For
                            End If
                        End If
                    End If
                Next
                If bNewFile = True Then
                    ed_new_download_list.Add(smart_obj)
                End If
            Next


            ' The download list is shown before the chosen transfer path runs, whether or not
            ' anything will be sent.
            RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, MakeDownloadList(ed_new_download_list), Nothing)

            ' When nothing is queued and there are no config files, this path sends nothing, but
            ' LOAD_CONFIG is still issued further down.
            If UseSendFile = True Then

                'check if any files need uploading
                If ed_new_download_list.Count = 0 AndAlso ed_new_config_list.Count = 0 Then

                Else
                    'no free space
                    If ed_new_download_list.TotalFileSize() / 1000 > (ikSpace - 200000) Then
                        'not enough space for files
                        RaiseTLErrorEvent(player, "ERROR: Not enough free space to download files, please use File Manager to delete old files", errorList)
                        ' Reached when the queued total, divided by 1000, exceeds ikSpace minus a
                        ' 200000 margin. For example, 450,000,000 bytes gives 450000, and with
                        ' ikSpace 600000 the limit is 400000, so this player is skipped.
                        Continue For

                    End If

                    Dim sendfile As New XmSendFile


                    Dim SendFileList As New List(Of XmSendFile.SendFileItem)
                    ' Maps each item's stored tag to an XmSendFile type. An item without a tag is
                    ' sent as video, and a tag matching none of the listed types keeps the video
                    ' default.
                    For Each downloadItem As PlayerMP7XX.SmartFileItem In ed_new_download_list.List
                        Dim type As ExistingListObj.MP500FileTypes = ExistingListObj.MP500FileTypes.Video
                        If IsNothing(downloadItem.Tag) = False Then
                            type = Convert.ToInt32(downloadItem.Tag)
                        End If
                        Dim sType As XmSendFile.SendFileTypes = XmSendFile.SendFileTypes.video
                        If type = ExistingListObj.MP500FileTypes.Browser Then
                            sType = XmSendFile.SendFileTypes.html
                        ElseIf type = ExistingListObj.MP500FileTypes.Audio Then
                            sType = XmSendFile.SendFileTypes.music
                        ElseIf type = ExistingListObj.MP500FileTypes.Picture Then
                            sType = XmSendFile.SendFileTypes.picture
                        ElseIf type = ExistingListObj.MP500FileTypes.Playlist Then
                            sType = XmSendFile.SendFileTypes.playlist
                        ElseIf type = ExistingListObj.MP500FileTypes.Video Then
                            sType = XmSendFile.SendFileTypes.video
                        End If
                        Dim newFile As New XmSendFile.SendFileItem(downloadItem.FullName, sType)
                        SendFileList.Add(newFile)
                    Next
                    ' Config files are appended after all media files, so they go out last in the
                    ' same send.
                    If ed_new_config_list.Count <> 0 Then
                        For Each configItem As PlayerMP7XX.SmartFileItem In ed_new_config_list.List
                            Dim newFile As New XmSendFile.SendFileItem(configItem.FullName, XmSendFile.SendFileTypes.config)
                            SendFileList.Add(newFile)
                        Next
                    End If


                    If ed_new_download_list.Count <> 0 Then
                        RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Uploading in progress ...", Nothing)
                    End If

                    ' The event and shared fields are reset before sending. The outcome is read
                    ' back from SendFileError and SendFileErrorMessage after WaitForSendFile, so a
                    ' value left by the previous player would otherwise be read here.
                    Me.sendFileEvent.Reset()
                    Me.SendFilePlayer = player
                    Me.SendFileError = False

                    ' The storage device passed to SendFiles follows hasHDD: hdd when the device
                    ' query found a hard disk, sd otherwise.
                    If hasHDD = True Then
                        sendfile.SendFiles(player.IPAddress, SendFileList, AddressOf UpdateProgress, AddressOf SendFileComplete, AddressOf SendFileStart, XmSendFile.SendFileStorageDevice.hdd)
                    Else
                        sendfile.SendFiles(player.IPAddress, SendFileList, AddressOf UpdateProgress, AddressOf SendFileComplete, AddressOf SendFileStart, XmSendFile.SendFileStorageDevice.sd)
                    End If


                    ' Blocks this loop until the send signals completion. Players are therefore
                    ' served strictly one at a time.
                    WaitForSendFile()
                    If Me.SendFileError = True Then
                        RaiseTLErrorEvent(player, String.Format("ERROR: File uploading error: {0}", Me.SendFileErrorMessage), errorList)
                        Continue For

                    End If

                    ' Uses SendFilePlayer rather than player, the same value that was assigned
                    ' before the send.
                    RaiseTLEvent(TNETLoader.TLEventType.ETMessage, Me.SendFilePlayer, String.Format("{0}File uploading complete ...", vbCrLf), Nothing)

                End If

            Else

                ' Sets how long to pause before each server-path download, and again after the
                ' uploads. A loop from 0 To idleMultiplier sleeps idleMultiplier + 1 seconds, so a
                ' value of 1 gives a 2-second pause.
                Dim idleMultiplier As Integer = 1

                'check if any files need uploading
                If ed_new_download_list.Count = 0 AndAlso ed_new_config_list.Count = 0 Then

                Else
                    'no free space
                    If ed_new_download_list.TotalFileSize() / 1000 > (ikSpace - 200000) Then
                        'not enough space for files
                        RaiseTLErrorEvent(player, "ERROR: Not enough free space to download files, please use File Manager to delete old files", errorList)
                        Continue For

                    End If

                    ' Picks the address the player will use to reach this machine's HTTP server:
                    ' either detected per player or the configured ServerIP. A failed detection
                    ' skips the player.
                    Dim snm_target As String = ""
                    If ao.bAutoDetectServerIP Then
                        If AutoDetectServerIP(player.IPAddress, snm_target) = False Then
                            RaiseTLErrorEvent(player, "ERROR: Failed to detect HTTP server IP", errorList)
                            Continue For

                        End If
                    Else
                        snm_target = ao.ServerIP
                    End If
                    Dim prefix = "http://" & snm_target & ":" & ao.ServerPort

                    If IsCanceled() Then
                        RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                        Exit Sub
                    End If

                    'set active media
                    If hasHDD = True Then
                        ' Sets activeMedia over SNMP on port 161 before any download. The integer
                        ' sent depends only on hasHDD.
                        snmp = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.activeMedia.0"), player.IPAddress, 161, "public", CStr(3), PlayerMP7XX.ISNMPCommander.Type.SMI_INTEGER)
                    Else
                        snmp = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.activeMedia.0"), player.IPAddress, 161, "public", CStr(2), PlayerMP7XX.ISNMPCommander.Type.SMI_INTEGER)
                    End If
                    If snmp.snmpError = True Then
                        RaiseTLErrorEvent(player, "ERROR: Failed to set active media, " + snmp.resultMessage, errorList)
                        Continue For
                    End If

                    'start web redirector for win files
                    StartHttpServer(win_flash, ao.ServerPort)

                    ' The HTTP server has been started on ServerPort with win_flash just above.
                    ' The active-download flag is then set through Interlocked.Exchange, so it is
                    ' written atomically.
                    Threading.Interlocked.Exchange(Me.m_bServerDownloadActive, True)


                    Dim target As String

                    RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Downloading in progress ...", Nothing)
                    Dim total_downloaded As Integer = 0
                    ' total_download is at least 1 inside this loop, because the loop only runs
                    ' when the list has items. That keeps the progress division below from
                    ' dividing by zero.
                    Dim total_download As Integer = ed_new_download_list.Count

                    For Each smart_obj As PlayerMP7XX.SmartFileItem In ed_new_download_list.List
                        ' Pauses idleMultiplier + 1 seconds before asking the player for each
                        ' file.
                        For i As Integer = 0 To idleMultiplier
                            Thread.Sleep(1000)
                        Next


                        ' The player fetches the file by its bare name. This works because
                        ' win_flash is cleared and given only the current file in each branch
                        ' below.
                        target = prefix & "/" & smart_obj.Name


                        total_downloaded += 1

                        ' The tag chooses the SNMP store object. Video uses storeVideoFile,
                        ' Picture uses storeImageFile, and every other tag uses storeBrowserFile
                        ' and is recorded as Browser on success.
                        Dim type As ExistingListObj.MP500FileTypes = ExistingListObj.MP500FileTypes.Video
                        If IsNothing(smart_obj.Tag) = False Then
                            type = Convert.ToInt32(smart_obj.Tag)
                        End If

                        'try 2 times
                        Dim retryCount As Integer = 1
                        ' One retry is allowed, so a file gets at most two attempts. Only the two
                        ' status texts for a small file or a missing file trigger a retry, after a
                        ' 2-second pause.
                        Dim bDone As Boolean = False
                        Do
                            If IsCanceled() Then
                                Thread.Sleep(2000)
                                RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                Exit Sub
                            End If

                            ' After registering the file, the URL is written to the player through
                            ' SNMP, and WaitTransfer watches the transfer until it reports success
                            ' or a status text.
                            If type = ExistingListObj.MP500FileTypes.Video Then
                                win_flash.Clear()
                                win_flash.Add(smart_obj.Name, smart_obj.FullName, False)
                                snmp = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.storeVideoFile.0"), player.IPAddress, 161, "public", target, PlayerMP7XX.ISNMPCommander.Type.SMI_STRING)
                                If snmp.snmpError = True Then
                                    RaiseTLErrorEvent(player, "ERROR: Failed to set storeVideoFile", errorList)
                                    ' Inside this Do, Continue For leaves the retry loop and moves
                                    ' on to the next queued file without updating progress.
                                    Continue For
                                End If

                                'wait for download to complete
                                Dim status As String = ""
                                ' On success, the file is added to the existing-file list kept by
                                ' PlayerDataObj for this MAC address, with its size and type. This
                                ' lets later comparisons see it.
                                If WaitTransfer(player, status) = True Then
                                    RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Download complete for " + smart_obj.Name, Nothing)

                                    'add file
                                    PlayerDataObj.Instance.AddFileToExistingList(player.MACAddress, smart_obj.Name, smart_obj.Size, ExistingListObj.MP500FileTypes.Video)

                                Else
                                    ' A failure whose status matches neither retry text, nor the
                                    ' communication or cancel texts, is recorded once. Control
                                    ' then reaches bDone = True and moves to the next file.
                                    If status.Contains("Download Status: File too small, bad server address") OrElse status.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If retryCount > 0 Then
                                            retryCount -= 1
                                            RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Retrying ...", Nothing)
                                            Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    RaiseTLErrorEvent(player, "Download failed for " + smart_obj.Name, errorList)
                                    ' A communication error adds a second entry to errorList and
                                    ' moves on to the next file. A status containing "canceled"
                                    ' ends the whole run.
                                    If status.Contains("SNMP Communication error") Then
                                        RaiseTLErrorEvent(player, "ERROR: Communication error", errorList)
                                        Continue For
                                    ElseIf status.Contains("canceled") Then
                                        RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                        Exit Sub
                                    End If
                                End If
                            ElseIf type = ExistingListObj.MP500FileTypes.Picture Then
                                win_flash.Clear()
                                win_flash.Add(smart_obj.Name, smart_obj.FullName, False)
                                snmp = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.storeImageFile.0"), player.IPAddress, 161, "public", target, PlayerMP7XX.ISNMPCommander.Type.SMI_STRING)
                                If snmp.snmpError = True Then
                                    RaiseTLErrorEvent(player, "ERROR: Failed to set storeImageFile", errorList)
                                    Continue For
                                End If

                                'wait for download to complete
                                Dim status As String = ""
                                ' Images and browser files pass 3 as a third argument to
                                ' WaitTransfer, while video uses the two-argument call.
                                If WaitTransfer(player, status, 3) = True Then
                                    'done
                                    RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Download complete for " + smart_obj.Name, Nothing)

                                    'add file
                                    PlayerDataObj.Instance.AddFileToExistingList(player.MACAddress, smart_obj.Name, smart_obj.Size, ExistingListObj.MP500FileTypes.Picture)

                                Else
                                    If status.Contains("Download Status: File too small, bad server address") OrElse status.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If retryCount > 0 Then
                                            retryCount -= 1
                                            RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Retrying ...", Nothing)
                                            Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    RaiseTLErrorEvent(player, "Download failed for " + smart_obj.Name, errorList)
                                    If status.Contains("SNMP Communication error") Then
                                        RaiseTLErrorEvent(player, "ERROR: Communication error", errorList)
                                        Continue For
                                    ElseIf status.Contains("canceled") Then
                                        RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                        Exit Sub
                                    End If
                                End If
                            Else
                                ' Every tag other than Video and Picture ends up here, so all such
                                ' files go through storeBrowserFile.
                                win_flash.Clear()
                                win_flash.Add(smart_obj.Name, smart_obj.FullName, False)
                                snmp = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.storeBrowserFile.0"), player.IPAddress, 161, "public", target, PlayerMP7XX.ISNMPCommander.Type.SMI_STRING)
                                If snmp.snmpError = True Then
                                    RaiseTLErrorEvent(player, "ERROR: Failed to set storeBrowserFile", errorList)
                                    Continue For
                                End If

                                'wait for download to complete
                                Dim status As String = ""
                                If WaitTransfer(player, status, 3) = True Then
                                    'done
                                    RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Download complete for " + smart_obj.Name, Nothing)

                                    'add file
                                    PlayerDataObj.Instance.AddFileToExistingList(player.MACAddress, smart_obj.Name, smart_obj.Size, ExistingListObj.MP500FileTypes.Browser)

                                Else
                                    If status.Contains("Download Status: File too small, bad server address") OrElse status.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If retryCount > 0 Then
                                            retryCount -= 1
                                            RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Retrying ...", Nothing)
                                            Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    RaiseTLErrorEvent(player, "Download failed for " + smart_obj.Name, errorList)
                                    If status.Contains("SNMP Communication error") Then
                                        RaiseTLErrorEvent(player, "ERROR: Communication error", errorList)
                                        Continue For
                                    ElseIf status.Contains("canceled") Then
                                        RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                        Exit Sub
                                    End If
                                End If
                            End If


                            ' Reached after a success or a final failure. A retry leaves earlier
                            ' through Continue Do, so only this line ends the loop.
                            bDone = True
                        Loop While bDone = False

                        ' Spreads 60 progress units over the files. With 4 files, the second one
                        ' completed gives 60 * 2 / 4 = 30, reported as base + 20 + 30.
                        Dim progress As Integer = (60 * total_downloaded) / total_download

                        RaiseET_command_progress(((curr_progress - 1) * 100) + 20 + progress, total_progress)

                        If IsCanceled() Then
                            Thread.Sleep(2000)
                            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                            Exit Sub
                        End If

                        If smart_obj.Size <= (20 * 1000 * 1000) Then
                            idleMultiplier = 1
                        ElseIf smart_obj.Size <= (60 * 1000 * 1000) Then
                            idleMultiplier = 2
                        ElseIf smart_obj.Size <= (100 * 1000 * 1000) Then
                            idleMultiplier = 4
                        ElseIf smart_obj.Size <= (200 * 1000 * 1000) Then
                            idleMultiplier = 8
                        Else
                            idleMultiplier = 10
                        End If
                        idleMultiplier = 1
                    Next

                    'download config files
                    For Each smart_obj As PlayerMP7XX.SmartFileItem In ed_new_config_list.List

                        ' Config files are added to win_flash without clearing it, so the last
                        ' media file also stays reachable. Each one is loaded with an xmCommand
                        ' LOAD_FILE that names HDD or SD and the file's URL.
                        Dim result_config_file As String = ""
                        win_flash.Add(smart_obj.Name, smart_obj.FullName, False)
                        target = prefix & "/" & smart_obj.Name

                        Dim cmd As String = ""
                        If hasHDD = True Then
                            cmd = "xmCommand:LOAD_FILE(HDD," + target + ")"
                        Else
                            cmd = "xmCommand:LOAD_FILE(SD," + target + ")"
                        End If

                        ' A failed send or a failed wait is recorded, but the remaining config
                        ' files are still tried and LOAD_CONFIG is still issued.
                        If XAPPManagerComm.SendCommand(player.IPAddress, cmd, result_config_file, result, MP700DEF.XMPORT) = False Then
                            RaiseTLErrorEvent(player, "ERROR: Failed to set system command", errorList)
                        ElseIf WaitTransferXMLoadFile(player, result) = True Then
                            RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Download complete for " + smart_obj.Name, Nothing)
                        Else
                            RaiseTLErrorEvent(player, String.Format("Download failed for {0}: {1}", smart_obj.Name, result), errorList)
                        End If
                    Next
                End If
                ' Marks 80 units for this player on the server path, even when nothing was queued.
                RaiseET_command_progress(((curr_progress - 1) * 100) + 80, total_progress)

                If IsCanceled() Then
                    Thread.Sleep(2000)
                    RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If

                'wait a bit
                For i As Integer = 0 To idleMultiplier
                    Thread.Sleep(1000)
                Next
                ' Only the server path reports 80 and 90 here, after a final pause of
                ' idleMultiplier + 1 seconds. The XmSendFile path goes straight from 20 to the
                ' next player's slice.
                RaiseET_command_progress(((curr_progress - 1) * 100) + 90, total_progress)
            End If

            'load the configuration
            Dim result_player As String = ""

            ' Sent to every player that gets this far, whether or not any file was transferred.
            ' The player is told to load its configuration through the XAPP manager port. On
            ' failure, only an error is recorded.
            If XAPPManagerComm.SendCommand(player.IPAddress, "xmCommand:LOAD_CONFIG", result_player, result, MP700DEF.XMPORT) = False Then
                RaiseTLErrorEvent(player, "ERROR: Failed to set system command to load the configuration", errorList)
            Else
                'play list is loaded, but may not be playing
                'the wall was loaded, but may not be playing
                RaiseTLEvent(TNETLoader.TLEventType.ETPlayListLoaded, player, "loaded play list", Nothing)
                ' Both the playlist and the layout events are raised on any successful send of
                ' LOAD_CONFIG. They report that the command was sent, not that playback has
                ' started.
                RaiseTLEvent(TNETLoader.TLEventType.ET_layout_loaded, player, "loaded layout", Nothing)
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Schedule loaded" + vbCrLf, Nothing)


            End If

        Next

        ' A single-player run resets the idle loop for that player's address with a value of 2.
        ' Otherwise the reset is called with no arguments.
        If players.Count = 1 Then
            ResetIdleLoop(players(0).IPAddress, 2)
        Else
            ResetIdleLoop()

        End If

        ' After a full loop, curr_progress equals players.Count, so this reports exactly
        ' total_progress. With 3 players it reports 300 out of 300, and with none it reports 0 out
        ' of 0.
        RaiseET_command_progress(((curr_progress - 1) * 100) + 100, total_progress)

        ' Each recorded error is listed as its own message. The final completion event then
        ' carries the error count and a failed message, or 0 and a success message.
        Dim ikErrorCount As Integer = errorList.Count
        If ikErrorCount <> 0 Then
            RaiseTLEvent(TNETLoader.TLEventType.ETMessage, Nothing, vbCrLf & "Error List: ", Nothing)
            For Each item As String In errorList
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, Nothing, item, Nothing)
            Next
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, vbCrLf & "Load/Play failed! May need to try again.", New CompleteStatus(ikErrorCount, False))

        Else
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Load/Play successful", New CompleteStatus(0, False))

        End If

        ' Both normal outcomes reach this point. Only the cancel paths leave the method earlier.
        Exit Sub


    End Sub


End Class
