' Loads a button configuration onto one or more media players, copying the referenced media and
' published configuration files and then telling each player to apply it. For each player it reads
' the player's existing file list, builds a list of local files from the args and the publish
' folder, and keeps only those missing from the player or differing in size. The files are then
' either pushed with XmSendFile or pulled by the player from a local HTTP server through SNMP
' store commands. Config files go separately through xmCommand LOAD_FILE. Progress, messages and
' errors are reported through events, and errors collected across all players decide the final
' completion status.
Imports LayoutLib
Imports LayoutDesigner
Imports System.IO
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports PlayerMP7XX
Imports System.Math

Partial Public Class TNETLoader

#Region "other functions"

    ''' <summary>
    ''' Runs the whole load over args.players in order. A failure on one player adds to errorList
    ''' and moves to the next player, while a cancel returns at once. Returning early skips
    ''' ResetIdleLoop and the final error summary.
    ''' </summary>
    Private Sub run_load_button_configuration(ByVal obj As args_load_button_configuration)
        Dim args As args_load_button_configuration = obj

        Dim players As List(Of PlayerObj) = args.players

        ' The lists are reused for every player and cleared at the start of each later iteration.
        ' localFileList holds candidate uploads with type tags, loadFileList holds referenced
        ' files missing on this computer, webFileList holds what will be sent, and configFileList
        ' holds the MP7XXConfig files, which are always sent.
        Dim hddExistingFileList As New SmartFileList
        Dim sdExistingFileList As New SmartFileList
        Dim existingFileList As New SmartFileList
        Dim localFileList As New SmartFileList
        Dim webFileList As New SmartFileList
        Dim loadFileList As New SmartFileList
        Dim configFileList As New SmartFileList

        ' The redirector maps a file name to its full local path for the HTTP server started in
        ' the pull path. It is created once and keeps entries across players unless Clear is
        ' called.
        Dim httpRedirect As New CLWebServer.HTTPRedirector(args.serverFilePath)

        Dim errorList As New List(Of String)

        Dim resultSNMP As PlayerMP7XX.SNMPResult
        Dim fileTransfer As String = ""

        ' Each player owns a 100-unit slice of the progress range. For 3 players the total is 300,
        ' and the second player's slice runs from 100 to 200.
        Dim totalSize As Integer = players.Count * 100

        Dim overallProgress As Integer = 0

        RaiseET_command_progress(1, totalSize)

        Dim Key As String

        ' Keyed by bare file name, so two paths with the same name collapse to the first one
        ' added. Videos are added before images and images before audio, so a video wins a name
        ' clash with an image.
        Dim FilesHash As New Dictionary(Of String, PlaylistItem)

        For Each vid As String In args.VideosToCopy
            Dim Temp As New PlaylistItem
            Temp.FileName = vid
            Temp.Type = PlaylistItem.PlaylistItemType.pliVideo
            Key = Path.GetFileName(vid)
            ' Items whose directory part is exactly "player:" are left out, so they never take
            ' part in the local lookup or the upload.
            If Path.GetDirectoryName(vid) <> "player:" Then
                If FilesHash.ContainsKey(Key) = False Then
                    FilesHash.Add(Key, Temp)
                End If
            End If
        Next


        For Each img As String In args.ImagesToCopy
            Dim Temp As New PlaylistItem
            Temp.FileName = img
            Temp.Type = PlaylistItem.PlaylistItemType.pliImage
            Key = Path.GetFileName(img)
            If Path.GetDirectoryName(img) <> "player:" Then
                If FilesHash.ContainsKey(Key) = False Then
                    FilesHash.Add(Key, Temp)
                End If
            End If
        Next


        For Each mus As String In args.AudioFilesToCopy
            Dim Temp As New PlaylistItem
            Temp.FileName = mus
            Temp.Type = PlaylistItem.PlaylistItemType.pliMusic
            Key = Path.GetFileName(mus)
            If Path.GetDirectoryName(mus) <> "player:" Then
                If FilesHash.ContainsKey(Key) = False Then
                    FilesHash.Add(Key, Temp)
                End If
            End If
        Next


        For Each sPlayer As PlayerObj In players
            overallProgress += 1
            ' Lists are only cleared from the second player on, because on the first pass they are
            ' still newly created.
            If overallProgress > 1 Then
                hddExistingFileList.Clear()
                sdExistingFileList.Clear()
                existingFileList.Clear()
                localFileList.Clear()
                webFileList.Clear()
                loadFileList.Clear()
                configFileList.Clear()
            End If

            If sPlayer.PlayerName.Length <> 0 Then
                RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Loading button configuration to player " & sPlayer.PlayerName & "(" & sPlayer.IPAddress & ") ...", Nothing)
            Else
                RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Loading button configuration to player " & sPlayer.IPAddress & " ...", Nothing)
            End If


            Dim storageDevices As New StorageDevices
            Dim sDeviceMsg As String = ""
            Dim bHasHDD As Boolean = False
            ' If the storage query fails, bHasHDD stays False and everything below targets SD: the
            ' media list choice, the SendFile device, the activeMedia value and the LOAD_FILE
            ' target.
            If GetStorageDevices(sPlayer, storageDevices, sDeviceMsg) Then
                If storageDevices.HasHDD = True Then
                    bHasHDD = True
                End If
            End If

            ' smart_get_files - get existing files list
            Dim aFiles As New args_smart_get_files
            aFiles.forceUpdate = False
            ' A player not marked InSync forces a fresh file-list query instead of any cached one.
            If sPlayer.InSync = False Then aFiles.forceUpdate = True
            aFiles.mac = sPlayer.MACAddress
            aFiles.player = sPlayer

            Dim edFiles As New ed_smart_get_files_700
            ' A result of 0 means the existing-file query failed, and only this player is skipped.
            ' A result of -1 means cancel, and the whole run ends. Any other value continues.
            Dim lRtn As Integer = _run_smart_get_files_700(aFiles, bHasHDD, edFiles)

            If lRtn = 0 Then
                RaiseTLErrorEvent(sPlayer, "ERROR: Failed to get existing files on player", errorList)
                Continue For
            ElseIf lRtn = -1 Then
                RaiseTLEvent(TLEventType.ETOperationComplete, sPlayer, "ERROR: Operation canceled", _
                             New CompleteStatus(1, True))
                Return
            End If

            Dim freeSpace As Long = 0
            ' The first list with media index 3 or 2 supplies both the comparison list and
            ' freeSpace. If none matches, the list stays empty and freeSpace stays 0. The later
            ' check then compares the download size against 0 - 200000 = -200000, so any
            ' non-negative size fails it and the player is skipped even when only config files are
            ' to be sent.
            For Each tlist As ed_smart_get_files_700.MediaFiles In edFiles.mediaLists
                If tlist.mediaTypeIndex = 3 OrElse tlist.mediaTypeIndex = 2 Then
                    ' hdd = 3, sd= 2
                    sdExistingFileList = tlist.filesOnPlayer
                    freeSpace = tlist.freeSpace
                    Exit For
                End If
            Next
            Dim fInfo As FileInfo

            ' The same FilesHash is processed again for every player, so files are looked up on
            ' disk and added to the redirector once per player.
            For Each pair As KeyValuePair(Of String, PlaylistItem) In FilesHash

                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, sPlayer, "ERROR: Operation canceled", _
                                 New CompleteStatus(1, True))
                    Return
                End If

                Dim playItem As PlaylistItem = pair.Value
                Select Case playItem.Type
                    ' FilesHash is filled above only with video, image and music items, so these
                    ' channel cases are not reached from those loops.
                    Case PlaylistItem.PlaylistItemType.pliChannelTuner
                        Continue For
                    Case PlaylistItem.PlaylistItemType.pliChannelStream
                        Continue For
                    Case PlaylistItem.PlaylistItemType.pliChannelBrowser
                        Continue For
                    Case Else
                        Dim sFile As String = playItem.FileName
                        fInfo = New FileInfo(sFile)
                        ' A referenced file that is not on this computer is noted with size 0. It
                        ' is checked later against the player's existing list instead of being
                        ' uploaded.
                        If fInfo.Exists = False Then
                            loadFileList.Add(playItem.FileName, 0)
                        Else
                            ' The Tag carries the file type, which both the comparison against the
                            ' player's list and the choice of send type or SNMP store command rely
                            ' on.
                            Dim sSmartFile = New SmartFileItem(fInfo.FullName, fInfo.Length)
                            If playItem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                                sSmartFile.Tag = ExistingListObj.MP500FileTypes.Picture
                            ElseIf playItem.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                                sSmartFile.Tag = ExistingListObj.MP500FileTypes.Audio
                            Else
                                sSmartFile.Tag = ExistingListObj.MP500FileTypes.Video
                            End If
                            localFileList.Add(sSmartFile)
                            ' Registered by bare file name so the HTTP server can resolve a
                            ' request for that name to the local path.
                            httpRedirect.Add(fInfo.Name, fInfo.FullName, False)
                        End If
                End Select

            Next


            RaiseET_command_progress((overallProgress - 1) * 100 + 10, totalSize)

            ' The publish directory must contain Html, MP7XXConfig and Playlist subfolders, since
            ' DirectoryInfo.GetFiles throws DirectoryNotFoundException when a folder does not
            ' exist. Only top-level files are taken.
            Dim htmlDir As New DirectoryInfo(args.buttonConfigPublishDir & "\Html")
            Dim HtmlFiles() As FileInfo = htmlDir.GetFiles("*.*", SearchOption.TopDirectoryOnly)

            For Each fileh As FileInfo In HtmlFiles
                Dim sSmartFile = New SmartFileItem(fileh.FullName, fileh.Length)
                sSmartFile.Tag = ExistingListObj.MP500FileTypes.Browser
                localFileList.Add(sSmartFile)
            Next

            Dim configdir As New DirectoryInfo(args.buttonConfigPublishDir & "\MP7XXConfig")
            Dim Configfiles() As FileInfo = configdir.GetFiles("*.*", SearchOption.TopDirectoryOnly)

            ' Config files get no Tag and are kept out of localFileList. They are never compared
            ' against the player's list and are always queued for sending.
            For Each fileh As FileInfo In Configfiles
                Dim sSmartFile = New SmartFileItem(fileh.FullName, fileh.Length)
                configFileList.Add(sSmartFile)
            Next

            Dim playlistdir As New DirectoryInfo(args.buttonConfigPublishDir & "\Playlist")
            Dim PlaylistFiles() As FileInfo = playlistdir.GetFiles("*.*", SearchOption.TopDirectoryOnly)

            For Each filePl As FileInfo In PlaylistFiles
                Dim sSmartFile = New SmartFileItem(filePl.FullName, filePl.Length)
                sSmartFile.Tag = ExistingListObj.MP500FileTypes.Playlist
                localFileList.Add(sSmartFile)
            Next

            RaiseET_command_progress((overallProgress - 1) * 100 + 20, totalSize)

            ' Missing local files are acceptable only if the player already has them. If any is
            ' absent from the player's list, errors are raised and this player is skipped
            ' entirely, including LOAD_CONFIG. Otherwise each missing file just produces a
            ' warning.
            If loadFileList.Count <> 0 Then
                Dim loadNotInList As SmartFileList = loadFileList.NotInThisList(sdExistingFileList, True, True)
                If loadNotInList.Count <> 0 Then
                    For Each missfile As SmartFileItem In loadNotInList.List
                        RaiseTLErrorEvent(sPlayer, "ERROR: File not found and cannot be downloaded, " & missfile.FullName, errorList)
                    Next
                    Continue For
                Else
                    For Each missfile As SmartFileItem In loadFileList.List
                        RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Warning! File not found on computer, but exists on player, " & missfile.FullName, Nothing)
                    Next
                End If
            End If

            ' Decides, for each local file, whether to send it by scanning the player's list for
            ' the same name. A same-name entry of a different type is ignored and the scan goes
            ' on. A size difference keeps bAdd True and ends the scan. An equal size clears bAdd
            ' unless the extension is ".html", and a Browser-typed file sets it back to True. For
            ' example, local logo.jpg (Picture, 5000 bytes) against player logo.jpg (Picture,
            ' 5000) is skipped, but against 4000 bytes it is sent. A Browser file of equal size is
            ' always sent.
            For Each sFile As SmartFileItem In localFileList.List
                Dim bAdd As Boolean = True
                For Each eFile As SmartFileItem In sdExistingFileList.List
                    If sFile.Name = eFile.Name Then
                        Dim sType As Integer = CInt(sFile.Tag)
                        Dim eType As Integer = CInt(eFile.Tag)

                        If sType <> eType Then
                            ' picture will have same name in downloadable list as movie on HDD's list
                            ' check type to force re-download pictures
                            ' could also overwrite existing file
                            Continue For
                        End If

                        If sFile.Size <> eFile.Size Then
                            Exit For
                        Else
                            If Not Path.GetExtension(sFile.Name) = ".html" Then
                                bAdd = False
                            End If
                            If sType <> ExistingListObj.MP500FileTypes.Browser Then
                                Exit For
                            Else
                                bAdd = True
                                Exit For
                            End If
                        End If
                    End If
                Next

                If bAdd Then
                    webFileList.Add(sFile)
                End If

            Next

            ' Reports the computed send list to listeners before any transfer starts.
            RaiseTLEvent(TLEventType.ETMessage, sPlayer, MakeDownloadList(webFileList), Nothing)

            ' Two transfer methods exist. With UseSendFile the files are pushed by XmSendFile.
            ' Otherwise the player is told over SNMP to fetch each file from a local HTTP server.
            If UseSendFile Then

                ' start "SendFile" for cases XmTranfer returned "file too big"

                Dim bFileTypePresent As Boolean = False

                ' When nothing is to be sent, this whole block is skipped and the code goes
                ' straight to LOAD_CONFIG below.
                If webFileList.Count <> 0 OrElse configFileList.Count <> 0 Then
                    bFileTypePresent = True
                Else
                    bFileTypePresent = False
                End If

                If bFileTypePresent Then

                    ' check free space
                    Dim nDownloadSize As Double = webFileList.TotalFileSize()
                    ' The total size is divided by 1000 and must fit under freeSpace minus a
                    ' 200000 margin. For example, 300,000,000 / 1000 = 300,000, and with freeSpace
                    ' 450,000 the limit is 250,000, so the player is skipped with an error.
                    nDownloadSize = nDownloadSize / 1000

                    If nDownloadSize > (freeSpace - 200000) Then
                        RaiseTLErrorEvent(sPlayer, "ERROR: Not enough free space to download files, please use File Manager to delete old files", errorList)
                        Continue For

                    End If

                    Dim smartSendFile As New XmSendFile

                    Dim itemList As New List(Of XmSendFile.SendFileItem)

                    For Each itemFile As SmartFileItem In webFileList.List

                        Dim fileType As ExistingListObj.MP500FileTypes
                        fileType = ExistingListObj.MP500FileTypes.Video
                        ' Items without a Tag default to Video. Config files never reach this
                        ' mapping because they are queued separately below with the config send
                        ' type.
                        If Not IsNothing(itemFile.Tag) Then fileType = Convert.ToInt32(itemFile.Tag)

                        Dim sendFileType As XmSendFile.SendFileTypes
                        sendFileType = XmSendFile.SendFileTypes.video

                        If fileType = ExistingListObj.MP500FileTypes.Browser Then
                            sendFileType = XmSendFile.SendFileTypes.html
                        ElseIf fileType = ExistingListObj.MP500FileTypes.Audio Then
                            sendFileType = XmSendFile.SendFileTypes.music
                        ElseIf fileType = ExistingListObj.MP500FileTypes.Picture Then
                            sendFileType = XmSendFile.SendFileTypes.picture
                        ElseIf fileType = ExistingListObj.MP500FileTypes.Playlist Then
                            sendFileType = XmSendFile.SendFileTypes.playlist
                        ElseIf fileType = ExistingListObj.MP500FileTypes.Video Then
                            sendFileType = XmSendFile.SendFileTypes.video
                        End If

                        Dim oSendFileItem As New XmSendFile.SendFileItem(itemFile.FullName, sendFileType)

                        itemList.Add(oSendFileItem)

                    Next

                    ' Config items are appended after all media items, so they are queued last in
                    ' the list handed to SendFiles.
                    If configFileList.Count <> 0 Then

                        For Each itemFile As SmartFileItem In configFileList.List

                            Dim oSendFileItem As New XmSendFile.SendFileItem(itemFile.FullName, XmSendFile.SendFileTypes.config)

                            itemList.Add(oSendFileItem)

                        Next

                    End If

                    If webFileList.Count <> 0 Then
                        RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Uploading in progress ...", Nothing)
                    End If

                    ' The event reset and the shared fields SendFilePlayer and SendFileError are
                    ' set before SendFiles starts. WaitForSendFile is called before SendFileError
                    ' and SendFileErrorMessage are read, which keeps the per-player result checks
                    ' in order.
                    sendFileEvent.Reset()
                    SendFilePlayer = sPlayer
                    SendFileError = False

                    ' The storage device passed here follows the same HDD-or-SD choice made from
                    ' the storage query.
                    If bHasHDD Then

                        smartSendFile.SendFiles(sPlayer.IPAddress, _
                                                itemList, _
         New XmSendFile.UpdateProgressDelegate(AddressOf UpdateProgress), _
         New XmSendFile.SendFileCompleteDelegate(AddressOf SendFileComplete), _
         New XmSendFile.SendFileStartUploadDelegate(AddressOf SendFileStart), _
         XmSendFile.SendFileStorageDevice.hdd)

                    Else
                        smartSendFile.SendFiles(sPlayer.IPAddress, _
                                                itemList, _
         New XmSendFile.UpdateProgressDelegate(AddressOf UpdateProgress), _
         New XmSendFile.SendFileCompleteDelegate(AddressOf SendFileComplete), _
         New XmSendFile.SendFileStartUploadDelegate(AddressOf SendFileStart), _
         XmSendFile.SendFileStorageDevice.sd)

                    End If

                    WaitForSendFile()

                    If SendFileError Then
                        RaiseTLErrorEvent(sPlayer, String.Format("ERROR: File uploading error: {0}", SendFileErrorMessage), errorList)
                        Continue For
                    End If

                    ' The completion message uses SendFilePlayer, which was set above to this same
                    ' player.
                    RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, String.Format("{0}File uploading complete ...", vbCrLf), Nothing)

                End If

            Else

                ' Each pause loop below runs from 0 to waitSeconds inclusive, so a value of 1
                ' sleeps 2 seconds.
                Dim waitSeconds As Integer = 1

                ' start default download process: XmTransfer
                If webFileList.Count <> 0 OrElse configFileList.Count <> 0 Then
                    ' do not run shutdown if config files only

                    ' check free space
                    Dim nDownloadSize As Double = webFileList.TotalFileSize()
                    nDownloadSize = nDownloadSize / 1000

                    ' Same space rule as in the SendFile path: download size / 1000 must not
                    ' exceed freeSpace - 200000.
                    If nDownloadSize > (freeSpace - 200000) Then
                        RaiseTLErrorEvent(sPlayer, "ERROR: Not enough free space to download files, please use File Manager to delete old files", errorList)
                        Continue For
                    End If

                    Dim sHTTPServerIP As String = ""
                    ' The address given to the player must be reachable from it. It is either
                    ' detected per player from the player's IP or taken from args.ServerIP, and
                    ' combined with args.ServerPort into the base URL for every file.
                    If args.bAutoDetectServerIP Then
                        If Not AutoDetectServerIP(sPlayer.IPAddress, sHTTPServerIP) Then
                            RaiseTLErrorEvent(sPlayer, "ERROR: Failed to detect HTTP server IP", errorList)
                            Continue For
                        End If
                    Else
                        sHTTPServerIP = args.ServerIP
                    End If

                    Dim httpserver As String = "http://" & sHTTPServerIP & ":" & args.ServerPort

                    If IsCanceled() Then
                        RaiseTLEvent(TLEventType.ETOperationComplete, sPlayer, "ERROR: Operation canceled", _
                                     New CompleteStatus(1, True))
                        Return
                    End If

                    ' This selects the player's active medium using the same numbering as the
                    ' media lists: 3 for HDD, 2 for SD. If it fails, this player is skipped.
                    If bHasHDD Then
                        resultSNMP = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.activeMedia.0"), _
                                                            sPlayer.IPAddress, 161, "public", CStr(3), CType(3, PlayerMP7XX.ISNMPCommander.Type))
                    Else
                        resultSNMP = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.activeMedia.0"), _
                                                            sPlayer.IPAddress, 161, "public", CStr(2), CType(3, PlayerMP7XX.ISNMPCommander.Type))
                    End If

                    If resultSNMP.snmpError Then
                        RaiseTLErrorEvent(sPlayer, "ERROR: Failed to set active media, " & resultSNMP.resultMessage, errorList)
                        Continue For
                    End If

                    ' The HTTP server must be running with the redirector before any store command
                    ' is sent, because the player fetches each file from that server by name.
                    StartHttpServer(httpRedirect, args.ServerPort)

                    ' Set atomically because the flag may be read from other threads while
                    ' downloads run.
                    Interlocked.Exchange(m_bServerDownloadActive, True)

                    Dim httpFileName As String

                    RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Downloading in progress ...", Nothing)

                    Dim totals As Integer = 0
                    Dim totalCount As Integer = webFileList.Count

                    ' Files are fetched one at a time, with a pause before each one. Progress is
                    ' raised only for files that reach the end of the loop body, so a GoTo
                    ' NEXT_FILE skips that file's progress update.
                    For Each itemFile As SmartFileItem In webFileList.List

                        ' With waitSeconds 1 this pauses 2 seconds before each file request.
                        For i As Integer = 0 To waitSeconds
                            Thread.Sleep(1000)
                        Next

                        httpFileName = httpserver & "/" & itemFile.Name

                        totals += 1

                        Dim [Type] As ExistingListObj.MP500FileTypes
                        [Type] = ExistingListObj.MP500FileTypes.Video

                        ' Untagged items default to Video. The Tag selects which SNMP store object
                        ' receives the URL.
                        If Not IsNothing(itemFile.Tag) Then [Type] = Convert.ToInt32(itemFile.Tag)

                        ' Allows exactly one retry per file, and only for the two transfer
                        ' statuses checked below. iTotal goes from 1 to 0 on the first retry, and
                        ' a second matching failure falls through to the error.
                        Dim iTotal As Integer = 1
                        Dim FileSucess As Boolean = False
                        Do
                            If IsCanceled() Then
                                Thread.Sleep(2000)
                                RaiseTLEvent(TLEventType.ETOperationComplete, sPlayer, "ERROR: Operation canceled", _
                                             New CompleteStatus(1, True))
                                Return
                            End If

                            ' The redirector is cleared and given only the current file, so the
                            ' HTTP server serves just that name while this store command runs.
                            If [Type] = ExistingListObj.MP500FileTypes.Video Then
                                httpRedirect.Clear()
                                httpRedirect.Add(itemFile.Name, itemFile.FullName, False)

                                resultSNMP = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.storeVideoFile.0"), _
                                                                    sPlayer.IPAddress, 161, "public", httpFileName, CType(2, PlayerMP7XX.ISNMPCommander.Type))

                                If resultSNMP.snmpError Then
                                    RaiseTLErrorEvent(sPlayer, "ERROR: Failed to set storeVideoFile", errorList)
                                    GoTo NEXT_FILE
                                End If

                                Dim transferStatus As String = ""
                                ' Video waits with WaitTransfer's default argument, while the
                                ' picture, playlist and browser branches pass 3.
                                If WaitTransfer(sPlayer, transferStatus) Then
                                    RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Download complete for " & itemFile.Name, Nothing)
                                    ' On success the file is recorded in the cached existing list
                                    ' for this player's MAC, so later comparisons can treat it as
                                    ' present without re-reading the player.
                                    PlayerDataObj.Instance.AddFileToExistingList(sPlayer.MACAddress, itemFile.Name, itemFile.Size, ExistingListObj.MP500FileTypes.Video)


                                Else
                                    ' A retry is tried only when the status text contains one of
                                    ' these two exact messages. The check depends on the exact
                                    ' wording of the status strings.
                                    If transferStatus.Contains("Download Status: File too small, bad server address") OrElse transferStatus.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If iTotal > 0 Then
                                            iTotal = iTotal - 1
                                            RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Retrying ...", Nothing)
                                            Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    RaiseTLErrorEvent(sPlayer, "Download failed for " & itemFile.Name, errorList)
                                    ' A communication error skips to the next file. A status
                                    ' containing "canceled" ends the whole run. Any other failure
                                    ' leaves the Do loop through FileSucess = True below, and the
                                    ' next file follows.
                                    If transferStatus.Contains("SNMP Communication error") Then
                                        RaiseTLErrorEvent(sPlayer, "ERROR: Communication error", errorList)
                                        GoTo NEXT_FILE
                                    ElseIf transferStatus.Contains("canceled") Then
                                        RaiseTLEvent(TLEventType.ETOperationComplete, sPlayer, "ERROR: Operation canceled", _
                                                     New CompleteStatus(1, True))
                                        Return
                                    End If
                                End If


                            ElseIf [Type] = ExistingListObj.MP500FileTypes.Picture Then
                                httpRedirect.Clear()
                                httpRedirect.Add(itemFile.Name, itemFile.FullName, False)

                                resultSNMP = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.storeImageFile.0"), _
                                                                    sPlayer.IPAddress, 161, "public", httpFileName, CType(2, PlayerMP7XX.ISNMPCommander.Type))

                                If resultSNMP.snmpError Then
                                    RaiseTLErrorEvent(sPlayer, "ERROR: Failed to set storeImageFile", errorList)
                                    GoTo NEXT_FILE
                                End If

                                Dim transferStatus As String = ""
                                If WaitTransfer(sPlayer, transferStatus, 3) Then
                                    RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Download complete for " & itemFile.Name, Nothing)
                                    PlayerDataObj.Instance.AddFileToExistingList(sPlayer.MACAddress, itemFile.Name, itemFile.Size, ExistingListObj.MP500FileTypes.Picture)

                                Else
                                    If transferStatus.Contains("Download Status: File too small, bad server address") OrElse transferStatus.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If iTotal > 0 Then
                                            iTotal = iTotal - 1
                                            RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Retrying ...", Nothing)
                                            Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    RaiseTLErrorEvent(sPlayer, "Download failed for " & itemFile.Name, errorList)
                                    If transferStatus.Contains("SNMP Communication error") Then
                                        RaiseTLErrorEvent(sPlayer, "ERROR: Communication error", errorList)
                                        GoTo NEXT_FILE
                                    ElseIf transferStatus.Contains("canceled") Then
                                        RaiseTLEvent(TLEventType.ETOperationComplete, sPlayer, "ERROR: Operation canceled", _
                                                     New CompleteStatus(1, True))
                                        Return
                                    End If
                                End If

                            ElseIf [Type] = ExistingListObj.MP500FileTypes.Playlist Then
                                httpRedirect.Clear()
                                httpRedirect.Add(itemFile.Name, itemFile.FullName, False)

                                resultSNMP = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.storePlaylistFile.0"), _
                                                                    sPlayer.IPAddress, 161, "public", httpFileName, CType(2, PlayerMP7XX.ISNMPCommander.Type))

                                If resultSNMP.snmpError Then
                                    RaiseTLErrorEvent(sPlayer, "ERROR: Failed to set storePlaylistFile", errorList)
                                    GoTo NEXT_FILE
                                End If

                                Dim transferStatus As String = ""
                                If WaitTransfer(sPlayer, transferStatus, 3) Then
                                    RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Download complete for " & itemFile.Name, Nothing)
                                    PlayerDataObj.Instance.AddFileToExistingList(sPlayer.MACAddress, itemFile.Name, itemFile.Size, ExistingListObj.MP500FileTypes.Playlist)

                                Else
                                    If transferStatus.Contains("Download Status: File too small, bad server address") OrElse transferStatus.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If iTotal > 0 Then
                                            iTotal = iTotal - 1
                                            RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Retrying ...", Nothing)
                                            Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    RaiseTLErrorEvent(sPlayer, "Download failed for " & itemFile.Name, errorList)
                                    If transferStatus.Contains("SNMP Communication error") Then
                                        RaiseTLErrorEvent(sPlayer, "ERROR: Communication error", errorList)
                                        GoTo NEXT_FILE
                                    ElseIf transferStatus.Contains("canceled") Then
                                        RaiseTLEvent(TLEventType.ETOperationComplete, sPlayer, "ERROR: Operation canceled", _
                                                     New CompleteStatus(1, True))
                                        Return
                                    End If
                                End If


                            Else
                                httpRedirect.Clear()
                                httpRedirect.Add(itemFile.Name, itemFile.FullName, False)

                                resultSNMP = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.storeBrowserFile.0"), _
                                                                    sPlayer.IPAddress, 161, "public", httpFileName, CType(2, PlayerMP7XX.ISNMPCommander.Type))

                                If resultSNMP.snmpError Then
                                    RaiseTLErrorEvent(sPlayer, "ERROR: Failed to set storeBrowserFile", errorList)
                                    GoTo NEXT_FILE
                                End If

                                Dim transferStatus As String = ""
                                If WaitTransfer(sPlayer, transferStatus, 3) Then
                                    RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Download complete for " & itemFile.Name, Nothing)
                                    PlayerDataObj.Instance.AddFileToExistingList(sPlayer.MACAddress, itemFile.Name, itemFile.Size, ExistingListObj.MP500FileTypes.Browser)

                                Else
                                    If transferStatus.Contains("Download Status: File too small, bad server address") OrElse transferStatus.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If iTotal > 0 Then
                                            iTotal = iTotal - 1
                                            RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Retrying ...", Nothing)
                                            Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    RaiseTLErrorEvent(sPlayer, "Download failed for " & itemFile.Name, errorList)
                                    If transferStatus.Contains("SNMP Communication error") Then
                                        RaiseTLErrorEvent(sPlayer, "ERROR: Communication error", errorList)
                                        GoTo NEXT_FILE
                                    ElseIf transferStatus.Contains("canceled") Then
                                        RaiseTLEvent(TLEventType.ETOperationComplete, sPlayer, "ERROR: Operation canceled", _
                                                     New CompleteStatus(1, True))
                                        Return
                                    End If
                                End If
                            End If

                            ' Reached after a success or after a failure that was neither retried
                            ' nor jumped away from, so the Do loop runs again only through
                            ' Continue Do.
                            FileSucess = True
                        Loop Until FileSucess = True

                        ' Downloads take 60 of the player's 100 units, between 20 and 80. For
                        ' example, the 2nd of 4 files gives 60 * 2 / 4 = 30, so for the first
                        ' player progress is 0 + 20 + 30 = 50. The Double result is rounded to
                        ' Integer on assignment.
                        Dim DownloadProgress As Integer = (60 * totals / totalCount)

                        RaiseET_command_progress((overallProgress - 1) * 100 + 20 + DownloadProgress, totalSize)

                        If IsCanceled() Then
                            Thread.Sleep(2000)
                            RaiseTLEvent(TLEventType.ETOperationComplete, sPlayer, "ERROR: Operation canceled", _
                                         New CompleteStatus(1, True))
                            Return
                        End If

                        If itemFile.Size <= 20000000 Then
                            waitSeconds = 1
                        ElseIf itemFile.Size <= 60000000 Then
                            waitSeconds = 2
                        ElseIf itemFile.Size <= 100000000 Then
                            waitSeconds = 4
                        ElseIf itemFile.Size <= 200000000 Then
                            waitSeconds = 8
                        Else
                            waitSeconds = 10
                        End If

                        waitSeconds = 1


' Jump target for skipping the rest of a failed file, so the loop goes on with the next one.
NEXT_FILE:
                    Next


                    ' Config files are sent only after all media files. Each is added to the
                    ' redirector without clearing it, so the server can still serve these names
                    ' alongside the last media file.
                    For Each itemFile As SmartFileItem In configFileList.List

                        Dim strTransfer As String = ""

                        httpRedirect.Add(itemFile.Name, itemFile.FullName, False)

                        httpFileName = httpserver & "/" & itemFile.Name

                        Dim xmFileCommand As String = ""
                        If bHasHDD Then
                            ' LOAD_FILE is sent over the XAPP manager port with the file's URL and
                            ' the same HDD or SD target chosen earlier, instead of the SNMP store
                            ' objects used for media.
                            xmFileCommand = String.Format("xmCommand:LOAD_FILE(HDD,{0})", httpFileName)
                        Else
                            xmFileCommand = String.Format("xmCommand:LOAD_FILE(SD,{0})", httpFileName)
                        End If

                        ' fileTransfer is a single variable shared by every player and call. It is
                        ' passed to SendCommand and then to WaitTransferXMLoadFile, and its text
                        ' is shown when a config download fails.
                        If PlayerMP7XX.XAPPManagerComm.SendCommand(sPlayer.IPAddress, xmFileCommand, strTransfer, fileTransfer, MP700DEF.XMPORT) = False Then
                            RaiseTLErrorEvent(sPlayer, "ERROR: Failed to set system command", errorList)
                            GoTo NEXT_CONFIG_FILE
                        End If

                        If WaitTransferXMLoadFile(sPlayer, fileTransfer) Then
                            RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Download complete for " & itemFile.Name, Nothing)

                        Else
                            RaiseTLErrorEvent(sPlayer, String.Format("Download failed for {0}: {1}", itemFile.Name, fileTransfer), errorList)
                            GoTo NEXT_CONFIG_FILE
                        End If

NEXT_CONFIG_FILE:
                    Next


                End If


                ' Marks the end of the transfer part of this player's slice at 80, before the
                ' final pause and LOAD_CONFIG.
                RaiseET_command_progress((overallProgress - 1) * 100 + 80, totalSize)

                ' Cancel is checked once more after all transfers, before the pause and the
                ' LOAD_CONFIG command.
                If IsCanceled() Then
                    Thread.Sleep(2000)
                    RaiseTLEvent(TLEventType.ETOperationComplete, sPlayer, "ERROR: Operation canceled", _
                                 New CompleteStatus(1, True))
                    Return
                End If

                ' Pauses waitSeconds + 1 seconds, 2 seconds with the value set above, before
                ' telling the player to load the configuration.
                For i As Integer = 0 To waitSeconds
                    Thread.Sleep(1000)
                Next

                RaiseET_command_progress((overallProgress - 1) * 100 + 90, totalSize)

            End If

            Dim actionStatus As String = ""

            ' Reached from both transfer paths, and also when no files needed sending. A failure
            ' here counts as an error for this player only.
            If PlayerMP7XX.XAPPManagerComm.SendCommand(sPlayer.IPAddress, "xmCommand:LOAD_CONFIG", actionStatus, fileTransfer, MP700DEF.XMPORT) = False Then
                RaiseTLErrorEvent(sPlayer, "ERROR: Failed to set system command to load the configuration", errorList)
                Continue For
            End If

            ' Listeners are told both a playlist and a layout were loaded once LOAD_CONFIG has
            ' been accepted. No separate playlist or layout step is done here.
            RaiseTLEvent(TLEventType.ETPlayListLoaded, sPlayer, "loaded play list", Nothing)
            RaiseTLEvent(TLEventType.ET_layout_loaded, sPlayer, "loaded layout", Nothing)

            RaiseTLEvent(TLEventType.ETMessage, sPlayer, "Button configuration loaded" & vbCrLf, Nothing)

        Next

        ' With a single player only that player's idle loop is reset, with argument 2. Otherwise
        ' the parameterless overload is called once for all players.
        If players.Count = 1 Then
            ResetIdleLoop(players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        ' After the loop overallProgress equals players.Count, so this reports the full total. For
        ' 3 players, (3 - 1) * 100 + 100 = 300. With no players both values are 0.
        RaiseET_command_progress((overallProgress - 1) * 100 + 100, totalSize)

        ' errorList is handed to every RaiseTLErrorEvent call. Its count here decides between the
        ' failed and the successful completion, and it is passed as the first CompleteStatus
        ' value.
        Dim nErrors As Integer = errorList.Count

        If nErrors <> 0 Then
            ' Each collected error is re-sent as a plain message with no player attached, so the
            ' summary appears after all players have been handled.
            RaiseTLEvent(TLEventType.ETMessage, Nothing, vbCrLf & "Error List: ", Nothing)

            For Each reason As String In errorList
                RaiseTLEvent(TLEventType.ETMessage, Nothing, reason, Nothing)
            Next
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, vbCrLf & "Load/Play failed! May need to try again.", _
                         New CompleteStatus(nErrors, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load/Play successful", _
                         New CompleteStatus(0, False))

        End If

    End Sub

#End Region

End Class
