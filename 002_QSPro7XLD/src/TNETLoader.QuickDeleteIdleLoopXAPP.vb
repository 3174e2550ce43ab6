' Runs long TNETLoader jobs against networked players: deleting media files over SNMP, a
' background idle loop that polls player status, and loading or erasing an XAPP through the XAPP
' manager command port followed by an SNMP reboot. Each job reports progress and errors through
' RaiseTLEvent and finishes with an ETOperationComplete event whose CompleteStatus carries an
' error count and a canceled flag. Jobs call IsCanceled between steps so the user can stop them.
' The idle loop works on m_IdleStateData only while holding IdleLoopLock, stops once
' m_bExitIdleLoop is nonzero, and then signals IdleLoopCompleteEvent.
Imports System
Imports System.Threading
Imports System.Collections.Generic
Imports System.IO
Imports CLWebServer
Imports PlayerMP7XX

Partial Public Class TNETLoader

    ''' <summary>
    ''' Deletes the files listed in the player's Tag from the player. Files are handled in five
    ''' passes over the same list, grouped by their Tag value: 0 video, 4 display fonts, 2 images, 1
    ''' audio, 3 playlists. Each pass selects the matching fileTypeIndex before it sends
    ''' deleteMediaFile for each file. Results go into evargs.deletedFiles or evargs.failedFiles and
    ''' are raised together at the end. Files whose Tag is any other value are neither deleted nor
    ''' reported.
    ''' </summary>
    Private Sub run_quick_delete_files(ByVal obj As args_quick_delete_files)
        Dim cfg As args_quick_delete_files = obj


        Dim evargs As New ed_quick_delete_files 'event args

        Dim p As PlayerObj = cfg.player
        RaiseTLEvent(TLEventType.ETMessage, p, "Deleting Files", Nothing)

        Dim result As SNMPResult
        ' The player's Tag is treated as a SmartFileList. If it is empty, every SNMP step is
        ' skipped and the method goes straight to an empty result event and a zero-error
        ' completion.
        Dim xflist As SmartFileList = p.Tag
        If (xflist.Count <> 0) Then


            'determine which storage device we are talking to...the CF or the HDD?
            Dim storageDevices As StorageDevices = New StorageDevices()
            Dim hwType As String = ""
            Dim bSetHddDev As Boolean = False
            ' If GetStorageDevices fails, or finds no HDD, bSetHddDev stays False and the non-HDD
            ' activeMedia value is used.
            If (GetStorageDevices(p, storageDevices, hwType) = True) Then
                If (storageDevices.HasHDD = True) Then bSetHddDev = True
            Else
                bSetHddDev = False

            End If

            'set the proper activeMedia
            If (bSetHddDev = True) Then
                ' The HDD path writes 3 to activeMedia and the other path writes 2. This must
                ' happen before any delete, because deleteMediaFile acts on the selected media.
                result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.activeMedia.0"), p.IPAddress, 161, "public", 3, ISNMPCommander.Type.INT)
            Else
                result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.activeMedia.0"), p.IPAddress, 161, "public", 2, ISNMPCommander.Type.INT)
            End If

            ' If activeMedia cannot be set, the job ends with one error before any file is
            ' touched. This completion event is raised with no player.
            If result.snmpError = True Then
                RaiseTLEvent(TLEventType.ETError, p, "Failed to set active media, " + result.resultMessage, Nothing)
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed delete files" + vbNewLine, New CompleteStatus(1, False))
                Return
            End If

            ' The video pass never sets fileTypeIndex itself, so index 0 is set here once, up
            ' front. The later passes set their own index only when they reach their first
            ' matching file.
            result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.fileTypeIndex.0"), p.IPAddress, 161, "public", "0", ISNMPCommander.Type.INT)
            If (result.snmpError = True) Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set fileTypeIndex", Nothing)
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed delete files" + vbNewLine, New CompleteStatus(1, False))
                Return
            ElseIf IsCanceled() Then
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "Delete files canceled", New CompleteStatus(1, True))
                Return
            End If


            'video
            For Each sfi As SmartFileItem In xflist.List
                ' Convert.ToInt32 turns a Nothing Tag into 0, so such a file is handled as video.
                ' A Tag that cannot be converted throws and ends the method without a completion
                ' event.
                Dim intTag As Integer = Convert.ToInt32(sfi.Tag)
                If (intTag = 0) Then
                    Dim filename As String = sfi.Name
                    result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.deleteMediaFile.0"), p.IPAddress, 161, "public", filename, ISNMPCommander.Type.STR)
                    ' A failed delete is recorded and the loop moves on. Cancellation is checked
                    ' only after a successful delete, so a run of failures is not interrupted by a
                    ' cancel request.
                    If (result.snmpError = True) Then
                        RaiseTLEvent(TLEventType.ETError, p, "deleteMediaFile failed for " + sfi.Name, Nothing)
                        Dim tmp As New SmartFileItem(sfi.Name, sfi.Size)
                        tmp.Tag = ExistingListObj.MP500FileTypes.Video
                        evargs.failedFiles.Add(tmp)
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, p, "deleted " + sfi.Name, Nothing)
                        Dim tmp As New SmartFileItem(sfi.Name, sfi.Size)
                        tmp.Tag = ExistingListObj.MP500FileTypes.Video
                        evargs.deletedFiles.Add(tmp)
                        ' On cancel the method returns at once. Files already deleted are then not
                        ' reported through the ET_quick_delete_files event.
                        If (IsCanceled() = True) Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "Delete files canceled", New CompleteStatus(1, True))
                            Return
                        End If
                    End If
                End If
            Next


            'display fonts
            Dim bxIdx As Boolean = True
            ' bxIdx ensures fileTypeIndex is sent once per pass, just before the first matching
            ' file. When no file has this Tag, the pass sends no SNMP at all. bxIdx is reset to
            ' True before each later pass.
            For Each sfi As SmartFileItem In xflist.List
                Dim intTag As Integer = Convert.ToInt32(sfi.Tag)
                Dim filename As String = sfi.Name
                If (intTag = 4) Then
                    If (bxIdx = True) Then
                        bxIdx = False
                        result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.fileTypeIndex.0"), p.IPAddress, 161, "public", "4", ISNMPCommander.Type.INT)
                        If (result.snmpError = True) Then
                            RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set fileTypeIndex", Nothing)
                            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed delete files" + vbNewLine, New CompleteStatus(1, False))
                            Return
                        ElseIf IsCanceled() Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "Delete files canceled", New CompleteStatus(1, True))
                            Return
                        End If
                    End If
                    ' deleteMediaFile depends on the fileTypeIndex set just above, so that set
                    ' must stay ahead of the first delete in the pass.
                    result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.deleteMediaFile.0"), p.IPAddress, 161, "public", filename, ISNMPCommander.Type.STR)

                    If (result.snmpError = True) Then
                        RaiseTLEvent(TLEventType.ETError, p, "deleteMediaFile failed for " + sfi.Name, Nothing)
                        Dim tmp As New SmartFileItem(sfi.Name, sfi.Size)
                        ' Font files (Tag 4) are reported with the Browser file type, not a font
                        ' type.
                        tmp.Tag = ExistingListObj.MP500FileTypes.Browser
                        evargs.failedFiles.Add(tmp)
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, p, "deleted " + sfi.Name, Nothing)
                        Dim tmp As New SmartFileItem(sfi.Name, sfi.Size)
                        tmp.Tag = ExistingListObj.MP500FileTypes.Browser
                        evargs.deletedFiles.Add(tmp)
                        If (IsCanceled() = True) Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "Delete files canceled", New CompleteStatus(1, True))
                            Return
                        End If
                    End If
                End If
            Next

            'images, but not display fonts:)
            bxIdx = True
            For Each sfi As SmartFileItem In xflist.List
                Dim intTag As Integer = Convert.ToInt32(sfi.Tag)
                Dim filename As String = sfi.Name
                ' Tag 2 files are deleted under fileTypeIndex 2 and reported as Picture.
                If (intTag = 2) Then
                    If (bxIdx = True) Then
                        bxIdx = False
                        result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.fileTypeIndex.0"), p.IPAddress, 161, "public", "2", ISNMPCommander.Type.INT)
                        If (result.snmpError = True) Then
                            RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set fileTypeIndex", Nothing)
                            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed delete files" + vbNewLine, New CompleteStatus(1, False))
                            Return
                        ElseIf IsCanceled() Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "Delete files canceled", New CompleteStatus(1, True))
                            Return
                        End If
                    End If
                    result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.deleteMediaFile.0"), p.IPAddress, 161, "public", filename, ISNMPCommander.Type.STR)

                    If (result.snmpError = True) Then
                        RaiseTLEvent(TLEventType.ETError, p, "deleteMediaFile failed for " + sfi.Name, Nothing)
                        Dim tmp As New SmartFileItem(sfi.Name, sfi.Size)
                        tmp.Tag = ExistingListObj.MP500FileTypes.Picture
                        evargs.failedFiles.Add(tmp)
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, p, "deleted " + sfi.Name, Nothing)
                        Dim tmp As New SmartFileItem(sfi.Name, sfi.Size)
                        tmp.Tag = ExistingListObj.MP500FileTypes.Picture
                        evargs.deletedFiles.Add(tmp)
                        If (IsCanceled() = True) Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "Delete files canceled", New CompleteStatus(1, True))
                            Return
                        End If
                    End If
                End If
            Next

            'audio
            bxIdx = True
            For Each sfi As SmartFileItem In xflist.List
                Dim intTag As Integer = Convert.ToInt32(sfi.Tag)
                Dim filename As String = sfi.Name
                ' Tag 1 files are deleted under fileTypeIndex 1 and reported as Audio. Here the
                ' index is passed as an integer, whereas the earlier passes pass a string.
                If (intTag = 1) Then
                    If (bxIdx = True) Then
                        bxIdx = False
                        result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.fileTypeIndex.0"), p.IPAddress, 161, "public", 1, ISNMPCommander.Type.INT)
                        If (result.snmpError = True) Then
                            RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set fileTypeIndex", Nothing)
                            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed delete files" + vbNewLine, New CompleteStatus(1, False))
                            Return
                        ElseIf IsCanceled() Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "Delete files canceled", New CompleteStatus(1, True))
                            Return
                        End If
                    End If
                    result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.deleteMediaFile.0"), p.IPAddress, 161, "public", filename, ISNMPCommander.Type.STR)

                    If (result.snmpError = True) Then
                        RaiseTLEvent(TLEventType.ETError, p, "deleteMediaFile failed for " + sfi.Name, Nothing)
                        Dim tmp As New SmartFileItem(sfi.Name, sfi.Size)
                        tmp.Tag = ExistingListObj.MP500FileTypes.Audio
                        evargs.failedFiles.Add(tmp)
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, p, "deleted " + sfi.Name, Nothing)
                        Dim tmp As New SmartFileItem(sfi.Name, sfi.Size)
                        tmp.Tag = ExistingListObj.MP500FileTypes.Audio
                        evargs.deletedFiles.Add(tmp)
                        If (IsCanceled() = True) Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "Delete files canceled", New CompleteStatus(1, True))
                            Return
                        End If
                    End If
                End If
            Next


            'playlists
            bxIdx = True
            For Each sfi As SmartFileItem In xflist.List
                Dim intTag As Integer = Convert.ToInt32(sfi.Tag)
                Dim filename As String = sfi.Name
                ' Tag 3 files are deleted under fileTypeIndex 3 and reported as Playlist.
                If (intTag = 3) Then
                    If (bxIdx = True) Then
                        bxIdx = False
                        result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.fileTypeIndex.0"), p.IPAddress, 161, "public", 3, ISNMPCommander.Type.INT)
                        If (result.snmpError = True) Then
                            RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set fileTypeIndex", Nothing)
                            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed delete files" + vbNewLine, New CompleteStatus(1, False))
                            Return
                        ElseIf IsCanceled() Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "Delete files canceled", New CompleteStatus(1, True))
                            Return
                        End If
                    End If
                    result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.deleteMediaFile.0"), p.IPAddress, 161, "public", filename, ISNMPCommander.Type.STR)

                    If (result.snmpError = True) Then
                        RaiseTLEvent(TLEventType.ETError, p, "deleteMediaFile failed for " + sfi.Name, Nothing)
                        Dim tmp As New SmartFileItem(sfi.Name, sfi.Size)
                        tmp.Tag = ExistingListObj.MP500FileTypes.Playlist
                        evargs.failedFiles.Add(tmp)
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, p, "deleted " + sfi.Name, Nothing)
                        Dim tmp As New SmartFileItem(sfi.Name, sfi.Size)
                        tmp.Tag = ExistingListObj.MP500FileTypes.Playlist
                        evargs.deletedFiles.Add(tmp)
                        If (IsCanceled() = True) Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "Delete files canceled", New CompleteStatus(1, True))
                            Return
                        End If
                    End If
                End If
            Next
        End If


        ' The result event is raised before the completion event, so listeners receive the file
        ' lists first. The completion reports zero errors even when failedFiles is not empty;
        ' failures show up only in evargs.
        RaiseTLEvent(TLEventType.ET_quick_delete_files, p, "delete files", evargs)
        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed delete files" + vbNewLine, New CompleteStatus(0, False))


    End Sub

    ''' <summary>
    ''' Background status poller. It wakes once a second and, while holding IdleLoopLock, counts
    ''' pingTimeCounter down. When the counter reaches 0 it polls one player, resets the counter to
    ''' pingTime and moves on to the next player. With pingTime 4, the ticks after a poll run 4→3,
    ''' 3→2, 2→1, 1→0, and the fifth tick polls, so polls come about every pingTime+1 seconds plus
    ''' the time the poll itself takes.
    ''' </summary>
    Private Sub NewRunIdleLoop()

        ' The loop condition is constant, so the only way out is the m_bExitIdleLoop check. That
        ' check runs after the sleep and inside the lock, so a stop request can take about a
        ' second plus any poll in progress to take effect.
        While 1
            Thread.Sleep(1000)

            SyncLock (IdleLoopLock)
                If (Interlocked.Read(m_bExitIdleLoop) <> 0) Then
                    Exit While
                ElseIf (m_IdleStateData.pingTimeCounter = 0) Then

                    'determine current player
                    Dim currentPlayerIndex As Integer = m_IdleStateData.currentPlayerIndex
                    ' While a hot player is set, polls alternate between the normal rotation and
                    ' the hot player. When bCheckHotPlayer is False, it flips to True and the
                    ' current player is polled without advancing the index. On the next poll it
                    ' flips back, the hot player is polled, and then the index advances. With four
                    ' players, hot index 1 and current index 0, the poll order is 0, 1, 2, 1, 3,
                    ' 1, 0, and so on.
                    If (m_IdleStateData.HotPlayerIndex <> -1) Then
                        If (m_IdleStateData.bCheckHotPlayer = True) Then
                            m_IdleStateData.bCheckHotPlayer = False
                            currentPlayerIndex = m_IdleStateData.HotPlayerIndex
                        Else
                            m_IdleStateData.bCheckHotPlayer = True
                        End If
                    Else
                        m_IdleStateData.bCheckHotPlayer = False
                    End If

                    ' This guards against an index past the end, for example when the list has
                    ' shrunk or is empty. In that case nothing is polled, but the counter reset
                    ' and the advance below still run.
                    If (currentPlayerIndex < m_IdleStateData.players.Count) Then
                        Dim player As PlayerObj = m_IdleStateData.players(currentPlayerIndex)
                        Dim status As New IdleStatus

                        'Ping 
                        Dim ping_ok As Boolean
                        Try
                            ' The ping uses a 1000 ms timeout. An exception, such as for an
                            ' unresolvable address, is treated as a failed ping and reported as
                            ' PSNoComm.
                            ping_ok = My.Computer.Network.Ping(player.IPAddress, 1000)
                        Catch ex As Exception
                            ping_ok = False
                        End Try

                        If (ping_ok = True) Then

                            'determine if playing a browser file
                            Dim result As SNMPResult = Me.Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.currentItemBeingPlayed.0"), player.IPAddress, 161, "public")
                            ' An SNMP error after a good ping is also reported as PSNoComm.
                            If (result.snmpError = True) Then
                                status.PlayerState = TLPlayerState.PSNoComm
                                RaiseIdleLoopStatus(player, status)
                            Else
                                Dim video As New CurrentItemData
                                Dim schedule As New CurrentItemData
                                ' The response is split into a video entry and a schedule entry,
                                ' which the loop visits in that order (idx 0, then idx 1). Fields
                                ' set while visiting the schedule entry overwrite those set for
                                ' the video entry.
                                ParseCurrentItemString(result.resultMessage, video, schedule)

                                For idx = 0 To 1
                                    Dim itemData As CurrentItemData = video
                                    If (idx = 1) Then itemData = schedule

                                    Dim code As String = Me.CodeToString(itemData.StateCode)
                                    ' A browser file is not necessarily reported as browsing. For
                                    ' the video entry, it counts as video when the entry has a
                                    ' playlist name and the schedule StateCode is 0. For the
                                    ' schedule entry, it counts as video when the video StateCode
                                    ' is 24. Otherwise it is reported as a browser URL.
                                    If (code = "PlayingBrowserFile") Then
                                        If (idx = 0) Then
                                            'periodic list entries report construct as being a browsing session
                                            If (itemData.PlayListName.Length > 0 AndAlso schedule.StateCode = 0) Then
                                                status.VideoPlaying = True
                                                status.VideoFile = itemData.ItemName
                                            Else
                                                status.BrowserPlaying = True
                                                status.BrowserURL = itemData.ItemName
                                            End If
                                        Else
                                            If (video.StateCode = 24) Then
                                                status.VideoPlaying = True
                                                status.VideoFile = itemData.ItemName
                                            Else
                                                status.BrowserPlaying = True
                                                status.BrowserURL = itemData.ItemName
                                            End If
                                        End If
                                    ElseIf (code = "PlayingVideoFile") Then
                                        status.VideoPlaying = True
                                        status.VideoFile = itemData.ItemName
                                    ElseIf (code = "PlayingPictureFile") Then
                                        status.VideoPlaying = True
                                        status.VideoFile = itemData.ItemName
                                    ElseIf (code = "PlayingAudioFile") Then
                                        ' Audio is reported through the video fields with a
                                        ' suffix. An item named a.mp3 shows as "a.mp3 : audio
                                        ' file".
                                        status.VideoPlaying = True
                                        status.VideoFile = String.Format("{0} : audio file", itemData.ItemName)
                                    ElseIf (code = "PlayingTuner") Then
                                        status.VideoPlaying = True
                                        status.VideoFile = itemData.ItemName
                                    End If
                                 

                                    ' Schedule details are parsed only when the entry names a
                                    ' playlist that differs from its playlist file name.
                                    ' ParseSchedulerName is given status.Schedule,
                                    ' status.SchedulePL and status.ScheduleLayout as its targets.
                                    If (itemData.PlayListName.Length <> 0) Then
                                        If (itemData.PlayListName <> itemData.PlaylistFileName) Then
                                            ParseSchedulerName(itemData.PlayListName, status.Schedule, status.SchedulePL, status.ScheduleLayout)
                                        End If
                                    End If
                                Next

                                ' Either flag being set, from either entry, marks the player as
                                ' PSVideoOn. A state code that matches none of the branches above
                                ' leaves it PSVideoOff.
                                If (status.BrowserPlaying = True Or status.VideoPlaying = True) Then
                                    status.PlayerState = TLPlayerState.PSVideoOn
                                Else
                                    status.PlayerState = TLPlayerState.PSVideoOff
                                End If

                                RaiseIdleLoopStatus(player, status)
                            End If
                        Else
                            status.PlayerState = TLPlayerState.PSNoComm
                            RaiseIdleLoopStatus(player, status)
                        End If

                    End If

                    ' The counter is reset whether or not a player was actually polled, so an
                    ' out-of-range index still waits a full interval.
                    m_IdleStateData.pingTimeCounter = m_IdleStateData.pingTime

                    If (m_IdleStateData.bCheckHotPlayer = False) Then
                        m_IdleStateData.currentPlayerIndex += 1
                        If (m_IdleStateData.currentPlayerIndex >= m_IdleStateData.players.Count) Then
                            m_IdleStateData.currentPlayerIndex = 0
                        End If
                        ' The hot player is skipped in the normal rotation so that it is polled
                        ' only in its alternate slot. With HotPlayerIndex -1 this never matches.
                        ' With a single player that is also hot, both wraps return to 0.
                        If (m_IdleStateData.currentPlayerIndex = m_IdleStateData.HotPlayerIndex) Then
                            m_IdleStateData.currentPlayerIndex += 1
                            If (m_IdleStateData.currentPlayerIndex >= m_IdleStateData.players.Count) Then
                                m_IdleStateData.currentPlayerIndex = 0
                            End If
                        End If
                    End If
                Else
                    m_IdleStateData.pingTimeCounter -= 1
                End If
            End SyncLock
        End While

        ' Signalled only after the loop exits, so a thread waiting on this event knows the poller
        ' has stopped touching m_IdleStateData.
        Me.IdleLoopCompleteEvent.Set()
    End Sub

    ''' <summary>
    ''' Loads an XAPP onto a player. The file is served from a local HTTP server, the player is told
    ''' through the XAPP manager port to fetch it, the method waits for the transfer, and then
    ''' reboots the player over SNMP. Each failure before the reboot ends the job with one error.
    ''' </summary>
    Private Sub RunLoadXAPP(ByVal cfg As TNETLoader.loadXAPP)
        Dim p As PlayerObj = cfg.player
        Dim redirector As HTTPRedirector = New HTTPRedirector("")
        Dim errors As Integer = 0

        'build the HTTP Server
        Dim XAPPFileName As String = ""
        Dim outfile As String = ""
        Dim infile As String = System.IO.Path.GetFileName(cfg.XappFile)
        ' The redirector maps the bare file name to the full local path, so the URL sent to the
        ' player contains only the file name.
        redirector.Add(infile, cfg.XappFile, False)


        Dim snmpCommander As PlayerMP7XX.ISNMPCommander = Me.Commander.SNMP


        'determine IP address of PC
        Dim servIP As String = ""
        ' With auto-detect on, the server address is derived from the player's IP. If detection
        ' fails, the job ends before the server starts.
        If (cfg.bAutoDetectServerIP) Then
            If Not Me.AutoDetectServerIP(p.IPAddress, servIP) Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to detect HTTP server IP" + vbNewLine, Nothing)
                errors = 1
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(errors, False))
                Return
            End If
        Else
            servIP = cfg.serverIP
        End If


        Dim URL As String = "http://" + servIP + ":" & cfg.serverPort

        ' Cancellation is checked here, before the HTTP server is started.
        If IsCanceled() Then
            Dim cs As CompleteStatus = New CompleteStatus(1, True)
            RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" + vbNewLine, cs)
            Return
        End If

        ' The server has to be running before LOAD_XAPP is sent, because the player downloads from
        ' it in response to that command.
        Me.StartHttpServer(redirector, cfg.serverPort)

        Dim remoteXappFile As String = URL + "/" + infile
        Dim args As String = String.Format("xmCommand:LOAD_XAPP({0})", remoteXappFile)
        ' Sends LOAD_XAPP with the file URL to the player's XAPP manager port. outfile is then
        ' handed to WaitTransferXAPP and shown in its failure message.
        Dim RetVal As Boolean = XAPPManagerComm.SendCommand(p.IPAddress, args, XAPPFileName, outfile, MP700DEF.XMPORT)
        If (RetVal = False) Then
            RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set system command" + vbNewLine, Nothing)
            errors = 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(errors, False))
            Return
        End If

        If Me.WaitTransferXAPP(p, outfile) = True Then
            RaiseTLEvent(TLEventType.ETMessage, p, "Download complete for XAPP", Nothing)
        Else
            RaiseTLEvent(TLEventType.ETError, p, "Download failed for Load XAPP: " & outfile, Nothing)
            errors += 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(errors, False))
            Return
        End If


        ' A cancel here comes after the download has finished, so the XAPP is already on the
        ' player but the reboot is skipped. The two-second sleep comes before the canceled
        ' completion is raised.
        If Me.IsCanceled() = True Then
            System.Threading.Thread.Sleep(2000)
            RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" + vbNewLine, New CompleteStatus(1, True))
            Return
        End If


        RaiseTLEvent(TLEventType.ETMessage, p, "Rebooting player " + p.PlayerName + "(" + p.IPAddress + ")", Nothing)
        'reboot
        Thread.Sleep(2000)
        ' The reboot is requested by writing 1 to rebootSystem after a two-second pause. Because
        ' every earlier failure returns, errors can only be 1 here if this write fails.
        If (snmpCommander.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.rebootSystem.0"), p.IPAddress, 161, "public", 1, PlayerMP7XX.ISNMPCommander.Type.INT).snmpError = True) Then
            errors += 1
            RaiseTLEvent(TLEventType.ETError, p, "Failed to reboot player " + p.PlayerName + "(" + p.IPAddress + ")", Nothing)
        End If
        If (errors <> 0) Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(errors, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP completed successfully", New CompleteStatus(errors, False))
        End If


    End Sub

    ''' <summary>
    ''' Erases the XAPP by sending ERASE_XAPP to the XAPP manager port, then waits three seconds and
    ''' reboots the player through rebootSystem. No HTTP server is involved. A failed command ends
    ''' the job with one error, and a failed reboot still reaches the final report.
    ''' </summary>
    Private Sub RunEraseXAPP(ByVal cfg As TNETLoader.eraseXAPP)
        Dim p As PlayerObj = cfg.player
        Dim errors As Integer = 0

        Dim XAPPFileName As String = ""
        Dim outfile As String = ""
        Dim args As String = "xmCommand:ERASE_XAPP"
        Dim RetVal As Boolean = XAPPManagerComm.SendCommand(p.IPAddress, args, XAPPFileName, outfile, MP700DEF.XMPORT)
        If (RetVal = False) Then
            RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set system command" + vbNewLine, Nothing)
            errors = 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Erase XAPP failed!", New CompleteStatus(errors, False))
            Return
        End If

        Dim snmpCommander As PlayerMP7XX.ISNMPCommander = Me.Commander.SNMP

        RaiseTLEvent(TLEventType.ETMessage, p, "Rebooting player, please wait 30 to 45 seconds", Nothing)
        'reboot
        Thread.Sleep(3000)
        If (snmpCommander.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.rebootSystem.0"), p.IPAddress, 161, "public", 1, PlayerMP7XX.ISNMPCommander.Type.INT).snmpError = True) Then
            errors += 1
            RaiseTLEvent(TLEventType.ETError, p, "Failed to reboot player " + p.PlayerName + "(" + p.IPAddress + ")", Nothing)
        End If

        If (errors <> 0) Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Erase XAPP failed!", New CompleteStatus(errors, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Erase XAPP completed successfully", New CompleteStatus(errors, False))
        End If

    End Sub

    ''' <summary>
    ''' Records an error in two places: the caller's list, as "PlayerName: message" (for example
    ''' "Lobby: timeout"), and an ETError event carrying the bare message.
    ''' </summary>
    Private Sub RaiseTLErrorEvent(ByVal p As PlayerObj, ByVal errmsg As String, ByRef elist As List(Of String))
        elist.Add(String.Format("{0}: {1}", p.PlayerName, errmsg))
        RaiseTLEvent(TLEventType.ETError, p, errmsg, Nothing)
    End Sub

    ''' <summary>
    ''' Converts a step count into a whole percentage for an ET_command_progress event. progress*100
    ''' is held as a Double and divided by max_progress, and the result is converted implicitly to
    ''' Integer with banker's rounding: 2 of 3 gives 66.67, which becomes 67, and 1 of 40 gives 2.5,
    ''' which becomes 2. A max_progress of 0 gives an infinite or NaN quotient, and converting that
    ''' to Integer throws OverflowException.
    ''' </summary>
    Private Sub RaiseET_command_progress(ByVal progress As Integer, ByVal max_progress As Integer)
        Dim temp1 As Double = progress * 100
        Dim pregressPercent As Integer = temp1 / max_progress
        Dim command_progress As New ed_command_progress
        command_progress.progressPercent = pregressPercent
        RaiseTLEvent(TLEventType.ET_command_progress, Nothing, "progress", command_progress)
    End Sub

End Class
