' Runs a background worker that takes queued commands off CommandQueue and dispatches each by name
' to its run method, holding IdleLoopLock for the whole command. Public SNMP methods and other
' callers add work through PushCommand; the worker casts each argument to the type its command
' expects. Progress, errors and completion go out through RaiseTLEvent, and idle-loop status goes
' out through RaiseIdleLoopStatus. Around the dispatcher sit helpers that poll a player's transfer
' state over SNMP, start and stop the embedded HTTP server, and keep the idle loop's player index
' and ping counter.
Imports System.IO
Imports CLWebServer
Imports PlayerMP7XX
Imports LumiSoft.Net.SIP
Imports System.Threading
Imports WeOnlyDo.Server

Partial Public Class TNETLoader

    ''' <summary>
    ''' Worker loop: one command per pass until INT_EXIT_THREAD arrives. After that it waits for the
    ''' idle thread and then calls the closed callback.
    ''' </summary>
    Private Sub BGLoaderThread()
        Dim co As CommandObj
        Dim expire As Boolean = False

        Do
            co = PopCommand()
            ' Each command runs inside IdleLoopLock, so any other code that takes this lock waits
            ' until the whole command has finished.
            SyncLock IdleLoopLock
                Interlocked.Exchange(Me.m_bBusy, True)
                ' A command name that matches no branch is dropped without any event, and the busy
                ' and cancel flags are still reset below.
                If co.cmd = Commands.stop_play.ToString Then
                    ' A cancel raised before the stop started is reported as a completion with
                    ' status 1 and no player is touched.
                    If IsCanceled() Then
                        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop operation canceled", New CompleteStatus(1, True))
                    Else
                        RunStop(CType(co.arg, StatusData))
                    End If
                ElseIf co.cmd = "START_IDLE_LOOP" Then
                    Me.m_bIdleLoopEnabled = True
                    Me.InitializeIdleStateData(CType(co.arg, IdleLoopData))
                    ' The idle thread is started only if it is not already running, so repeated
                    ' START_IDLE_LOOP commands just reload the idle state data.
                    If Me.m_threadIdleLoop.IsAlive = False Then
                        Me.m_threadIdleLoop.Start()
                    End If

                ElseIf co.cmd = "STOP_IDLE_LOOP" Then
                    Me.m_bIdleLoopEnabled = False
                ElseIf co.cmd = "INT_EXIT_THREAD" Then
                    expire = True
                ElseIf co.cmd = "GET_SNMP_COMMAND" Then
                    Me.RunSNMPGetCommand(CType(co.arg, SNMPCommandParms))
                ElseIf co.cmd = "SET_SNMP_COMMAND" Then
                    Me.RunSNMPSetCommand(CType(co.arg, SNMPCommandParms))
                ElseIf co.cmd = "SET_RESOLUTION" Then
                    Me.RunSetResolution(CType(co.arg, ResolutionData))
                ElseIf co.cmd = "SET_HOT_PLAYER" Then
                    Me.InternalSetIdleStateHotPlayer(CType(co.arg, String))
                ElseIf co.cmd = "FORMAT_MEDIA" Then
                    Me.RunFormatMedia(CType(co.arg, FormatMediaData))
                ElseIf co.cmd = "FIRMWARE_UPGRADE" Then
                    Me.RunUpgrade(CType(co.arg, UpgradeData))
                    ' Commands that serve files to players stop the HTTP server once their run
                    ' method returns. Read-only and SNMP-only commands leave it as it is.
                    Me.StopHttpServer()
                ElseIf co.cmd = "SOFTWARE_UPGRADE" Then
                    Me.RunUpgrade(CType(co.arg, UpgradeData))
                    Me.StopHttpServer()
                ElseIf co.cmd = "DELETE_INFO_SCREEN" Then
                    Me.RunDeleteInformationScreen(CType(co.arg, List(Of PlayerObj)))
                ElseIf co.cmd = Commands.quick_delete_files.ToString Then
                    Me.run_quick_delete_files(DirectCast(co.arg, args_quick_delete_files))
                ElseIf co.cmd = Commands.load_play.ToString Then
                    Me.run_load_play_700(DirectCast(co.arg, args_load_play))
                    Me.StopHttpServer()
                ElseIf co.cmd = Commands.load_xapp.ToString Then
                    Me.RunLoadXAPP(CType(co.arg, loadXAPP))
                    Me.StopHttpServer()
                ElseIf co.cmd = Commands.erase_xapp.ToString Then
                    Me.RunEraseXAPP(CType(co.arg, eraseXAPP))
                ElseIf co.cmd = Commands.show_identify_screen.ToString Then
                    Me.run_show_identify_screen(DirectCast(co.arg, args_show_identify_screen))
                    Me.StopHttpServer()
                ElseIf co.cmd = Commands.set_time.ToString Then
                    Me.run_set_time(DirectCast(co.arg, args_set_time))
                ElseIf co.cmd = Commands.get_time.ToString Then
                    Me.run_get_time(DirectCast(co.arg, args_get_time))
                ElseIf co.cmd = Commands.upload_files.ToString Then
                    Me.run_upload_files(DirectCast(co.arg, args_upload_files))
                ElseIf co.cmd = Commands.get_modulator.ToString Then
                    Me.run_get_modulator(DirectCast(co.arg, args_get_modulator))
                ElseIf co.cmd = Commands.set_modulator.ToString Then
                    Me.run_set_modulator(DirectCast(co.arg, args_set_modulator))
                ElseIf co.cmd = Commands.smart_get_files_700.ToString Then
                    Me.run_smart_get_files_700(DirectCast(co.arg, args_smart_get_files))
                ElseIf co.cmd = Commands.set_browser_resolution.ToString Then
                    Me.run_set_browser_resolution(DirectCast(co.arg, args_set_browser_resolution))
                ElseIf co.cmd = Commands.stop_scheduler.ToString Then
                    Me.run_stop_scheduler(DirectCast(co.arg, args_stop_scheduler))
                ElseIf co.cmd = Commands.load_scheduler.ToString Then
                    Me.run_load_scheduler(DirectCast(co.arg, args_load_scheduler))
                    Me.StopHttpServer()
                ElseIf co.cmd = Commands.update_xapp_manager.ToString Then
                    Me.run_update_xapp_manager(DirectCast(co.arg, args_update_xapp_manager))
                ElseIf co.cmd = Commands.update_firmware.ToString Then
                    Me.run_update_firmware(DirectCast(co.arg, args_update_firmware))
                ElseIf co.cmd = Commands.get_tuner.ToString Then
                    Me.run_get_tuner(DirectCast(co.arg, args_get_tuner))
                ElseIf co.cmd = Commands.set_tuner.ToString Then
                    Me.run_set_tuner(DirectCast(co.arg, args_set_tuner))
                ElseIf co.cmd = Commands.get_channel_scan_table.ToString Then
                    Me.run_get_channel_scan_table(DirectCast(co.arg, args_get_channel_scan_table))
                ElseIf co.cmd = Commands.channel_scan.ToString Then
                    Me.run_channel_scan(DirectCast(co.arg, args_channel_scan))
                ElseIf co.cmd = Commands.play_tuner.ToString Then
                    Me.run_play_tuner(DirectCast(co.arg, args_play_tuner))
                ElseIf co.cmd = Commands.load_button_configuration.ToString Then
                    Me.run_load_button_configuration(DirectCast(co.arg, args_load_button_configuration))
                    Me.StopHttpServer()
                ElseIf co.cmd = Commands.stop_button_interface.ToString Then
                    Me.run_stop_button_interface(DirectCast(co.arg, args_stop_button_interface))
                ElseIf co.cmd = Commands.player_play_pl.ToString Then
                    Me.run_play_player_pl(DirectCast(co.arg, args_play_player_pl))
                End If
                ' The cancel flag is cleared after every command, so a cancel affects only the
                ' command that was running or waiting when it was set.
                Interlocked.Exchange(Me.m_bCancel, False)
                Interlocked.Exchange(Me.m_bBusy, False)
            End SyncLock

        Loop While expire = False

        'wait for the idle thread to stop
        Me.IdleLoopCompleteEvent.WaitOne(10000, False)


        ' The closed callback is called even if the idle thread did not signal within the 10
        ' second wait above.
        If IsNothing(mClosedCallback) = False Then
            mClosedCallback()
        End If

    End Sub
#Region "STOP"


    ''' <summary>
    ''' Stops each player in turn and reports per player. A failed stop is only reported, and the
    ''' loop moves on to the next player.
    ''' </summary>
    Private Sub RunStop(ByVal SD As StatusData)
        For Each p As PlayerObj In SD.players
            RaiseTLEvent(TLEventType.ETMessage, p, "Stopping player " & p.PlayerName & " (" & p.IPAddress & ") ...", Nothing)
            Dim msg As String = ""
            If Not StopAll(p, msg) Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: failed to stop " & p.PlayerName & "(" & p.IPAddress & ")", Nothing)
            End If

            ' On cancel the method returns before resetting the idle loop and before raising the
            ' normal completion event.
            If IsCanceled() Then
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation Canceled" & vbCrLf, New CompleteStatus(1, True))
                Exit Sub
            End If

            RaiseTLEvent(TLEventType.ETMessage, p, "Stopped player " & p.PlayerName & " (" & p.IPAddress & ")", Nothing)
        Next
        ' With exactly one player, the idle loop is pointed at that player with a 2 second wait.
        ' Otherwise only its ping counter is cleared.
        If SD.players.Count = 1 Then
            ResetIdleLoop(SD.players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop operation complete", New CompleteStatus(0, False))

    End Sub
#End Region

#Region "IdleLoop"

    ''' <summary>
    ''' Sets up the idle loop's state from the command argument and starts the loop at the first
    ''' player, ping counter at zero.
    ''' </summary>
    Private Sub InitializeIdleStateData(ByVal id As IdleLoopData)
        ' If hotplayerip is one of the players, make sure we index at it
        Me.m_IdleStateData.HotPlayerIndex = -1
        Dim idx As Integer = 0
        ' HotPlayerIndex is the position of the first player whose IP equals hotPlayerIP, or -1 if
        ' none match. For example, with players A, B, C and B's IP as the hot IP, it becomes 1.
        For Each p As PlayerObj In id.players
            If p.IPAddress = id.hotPlayerIP Then
                Me.m_IdleStateData.HotPlayerIndex = idx
                Exit For
            End If
            idx += 1
        Next
        Me.m_IdleStateData.players = id.players
        Me.m_IdleStateData.currentPlayerIndex = 0
        Me.m_IdleStateData.pingTime = 1
        Me.m_IdleStateData.pingTimeCounter = 0
        Me.m_IdleStateData.bCheckHotPlayer = True
    End Sub

    ''' <summary>
    ''' Clearing the counter makes the idle loop's next ping come without a wait, while the current
    ''' player index stays where it is.
    ''' </summary>
    Private Sub ResetIdleLoop()
        Me.m_IdleStateData.pingTimeCounter = 0
    End Sub

    'make the idle loop check this player next
    Private Sub ResetIdleLoop(ByVal ip As String, ByVal WaitSeconds As Integer)
        ' There is no early exit, so if two players share the IP the later index wins. If none
        ' match, currentPlayerIndex keeps its old value.
        Dim idx As Integer = 0
        For Each p As PlayerObj In Me.m_IdleStateData.players
            If p.IPAddress = ip Then
                Me.m_IdleStateData.currentPlayerIndex = idx
            End If
            idx += 1
        Next
        Me.m_IdleStateData.pingTimeCounter = WaitSeconds
    End Sub

    ''' <summary>
    ''' Changes defaultStartupItem only when the player reports a different value, and asks the
    ''' player to save its configuration only after a successful set.
    ''' </summary>
    Private Sub DoAutoModeSetDefaultItems(ByRef p As PlayerObj, ByVal defaultItemString As String)
        Dim setconfigsave As Boolean = False
        Dim sr As SNMPResult = Me.Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.defaultStartupItem.0"), p.IPAddress, 161, "public")
        ' If the read fails, no set and no config save are attempted.
        If sr.snmpError Then
            RaiseTLEvent(TLEventType.ETError, p, "Failed to get defaultStartupItem, " & sr.resultMessage, Nothing)
        Else
            If sr.resultMessage <> defaultItemString Then
                sr = Me.Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.defaultStartupItem.0"), p.IPAddress, 161, "public", defaultItemString, ISNMPCommander.Type.STRING)
                If sr.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, p, String.Format("Failed to set defaultStartupItem to {0}, {1}", defaultItemString, sr.resultMessage), Nothing)
                Else
                    setconfigsave = True
                End If
            End If
        End If
        If setconfigsave Then
            ' Pauses of 1 second before and 2 seconds after the configSave write give the player
            ' time between the SNMP operations.
            Thread.Sleep(1000)
            sr = Me.Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.configSave.0"), p.IPAddress, 161, "public", "1", ISNMPCommander.Type.INT)
            If sr.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "Failed to set configSave, " & sr.resultMessage, Nothing)
            End If
            System.Threading.Thread.Sleep(2000)
        End If
    End Sub

    Private Function MakeDownloadList(ByVal fl As SmartFileList) As String
        Dim mylongmsg As String = ""
        If fl.Count = 0 Then
            mylongmsg = "Files to be loaded: <none>" + vbCrLf
        Else
            mylongmsg = "Files to be loaded:" + vbCrLf
            For Each f As SmartFileItem In fl.List
                mylongmsg &= String.Format("{0}, {1:d}", f.Name, f.Size) & " (" & Utilities.FormatBigNumber(f.Size) & ")" + vbCrLf
            Next
        End If

        mylongmsg += vbCrLf & "Total size of files to be loaded: " & fl.TotalFileSize & " (" & Utilities.FormatBigNumber(fl.TotalFileSize) & ")" & vbCrLf

        Return mylongmsg
    End Function

    ''' <summary>
    ''' Same shape as MakeDownloadList, but it lists only file names and ends with a count instead
    ''' of a size.
    ''' </summary>
    Private Function MakePlayList(ByVal fl As SmartFileList) As String
        Dim mylongmsg As String = ""
        If fl.Count = 0 Then
            mylongmsg = "Playlist: <none>" & vbCrLf
        Else
            mylongmsg = "Playlist:" & vbCrLf
            For Each f As SmartFileItem In fl.List
                mylongmsg += f.Name & vbCrLf
            Next
        End If
        mylongmsg += vbCrLf & "Total number of files in Playlist: " & fl.Count & vbCrLf
        Return mylongmsg
    End Function

    ''' <summary>
    ''' Uses a 5 second delay before the first poll.
    ''' </summary>
    Private Function WaitTransfer(ByVal p As PlayerObj, ByRef errmsg As String) As Boolean
        Return WaitTransfer(p, errmsg, 5)
    End Function

    Private Function WaitTransfer(ByVal p As PlayerObj) As Boolean
        Dim errmsg As String = ""
        Return WaitTransfer(p, errmsg)
    End Function

    ''' <summary>
    ''' Polls the player's transferControl value until it reports success or an error, the retry
    ''' budget runs out, or the user cancels. True means the player reported success.
    ''' </summary>
    Private Function WaitTransfer(ByVal p As PlayerObj, ByRef errmsg As String, ByVal delaySecs As Integer) As Boolean
        Dim lastnumeric As String = ""
        Dim done As Boolean = False
        ' Poll budget of 6, reduced once per pass. The loop condition ANDs the Boolean test with
        ' this integer, so the loop stops when it reaches 0.
        Dim nretries As Integer = 6
        Dim success As Boolean = False
        ' Counts consecutive SNMP failures. Any good read restores it to 3, and three failures in
        ' a row end the wait.
        Dim nSNMPretries As Integer = 3
        Dim FirstTime As Boolean = True

        Do

            'give the player some time to start the transfer 
            If FirstTime = True Then
                FirstTime = False
                Try
                    System.Threading.Thread.Sleep(delaySecs * 1000)
                Catch ti As Threading.ThreadInterruptedException
                Catch ex As Exception
                End Try
            Else
                Try
                    System.Threading.Thread.Sleep(5 * 1000)
                Catch ti As Threading.ThreadInterruptedException
                Catch ex As Exception
                End Try
            End If


            Dim s As SNMPResult = Me.Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.transferControl.0"), p.IPAddress, 161, "public")
            If s.snmpError = False Then
                nSNMPretries = 3
                ' The digit check is done on the first character of the reply before converting
                ' it. A non-numeric reply is reported and uses up one poll.
                If Char.IsDigit(s.resultMessage) = False Then
                    RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...", Nothing)
                Else
                    Dim xfrStatus As Integer = Convert.ToInt32(s.resultMessage)
                    Select Case xfrStatus
                        ' FF means the transfer has not started, and this resets the budget to 6.
                        ' A player that keeps reporting FF therefore keeps the wait going.
                        Case &HFF    'not started yet
                            nretries = 6
                        Case 0, 247    'success (0 is PX-1000P, 247 is SL-7000P)
                            success = True
                            done = True
                        ' Each error case stores its message in errmsg for the caller as well as
                        ' raising it as a message event.
                        Case 1  'This happens on MP-7200, and the xfr is complete
                            success = True
                            done = True
                        Case 2
                            errmsg = "Download Status: Download canceled"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg, Nothing)
                            done = True
                        Case 128
                            errmsg = "Download Status: No server"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg, Nothing)
                            done = True
                        Case 129
                            errmsg = "Download Status: Network error"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg, Nothing)
                            done = True
                        Case 130
                            errmsg = "Download Status: File error"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg, Nothing)
                            done = True
                        Case 131
                            errmsg = "Download Status: Image too large"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg, Nothing)
                            done = True
                        Case 132
                            errmsg = "Download Status: File too small, bad server address. The Windows firewall, a virus scan program, or other firewall may be blocking this operation. See Firewall Issues in Help."
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg, Nothing)
                            done = True
                        Case 134
                            errmsg = "Download Status: Other transfer error, file likely not found"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg, Nothing)
                            done = True
                        Case 135
                            errmsg = "Download Status: Transfer aborted"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg, Nothing)
                            done = True
                        ' Any other code, such as 133, ends the wait as an unknown error.
                        Case Else
                            errmsg = "Download Status: Unknown error: " & xfrStatus & " The Windows firewall, a virus scan program, or other firewall may be blocking this operation. See Firewall Issues in Help."
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg, Nothing)
                            done = True
                    End Select
                End If
            Else
                nSNMPretries -= 1
                If nSNMPretries = 0 Then
                    RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: SNMP Communication error", Nothing)
                    done = True
                End If

            End If

            ' On cancel, 135 is written to transferControl so the player aborts the transfer. The
            ' result is then reported as a failure, whatever the last status was.
            If IsCanceled() Then
                Dim sc As SNMPResult = Me.Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.transferControl.0"), p.IPAddress, 161, "public", CType(135, String), ISNMPCommander.Type.UINT)
                Dim s3 As Boolean = sc.snmpError

                errmsg = "Transfer canceled"
                done = True
                success = False
            End If

            nretries -= 1

        Loop While done = False And nretries

        Return success
    End Function

    ''' <summary>
    ''' Asks NetworkUtils for a local address that can reach the player. A non-empty result is
    ''' returned in IPString with True; otherwise IPString is set to empty and the function returns
    ''' False.
    ''' </summary>
    Private Function AutoDetectServerIP(ByVal PlayerIP As String, ByRef IPString As String) As Boolean
        Dim r As Boolean
        Dim ip As String = NetworkUtils.DetermineLocalIP(PlayerIP)
        If ip.Length Then
            IPString = ip
            r = True
        Else
            IPString = ""
            r = False
        End If
        Return r
    End Function

    ''' <summary>
    ''' Sleeps in 1 second steps and checks for cancel after each step. The loop runs from 0 to
    ''' seconds inclusive, so DoAutoModePause(3) sleeps 4 times, about 4 seconds, and returns False
    ''' as soon as a cancel is seen.
    ''' </summary>
    Private Function DoAutoModePause(ByVal seconds As Integer) As Boolean
        For i As Integer = 0 To seconds
            System.Threading.Thread.Sleep(1000)
            If IsCanceled() Then
                Return False
            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' g_altmode chooses between the CLWebServer server and the WeOnlyDo server. If a server
    ''' already exists, the call does nothing, so a new redirector or port is ignored until
    ''' StopHttpServer has run.
    ''' </summary>
    Private Sub StartHttpServer(ByVal rdir As CLWebServer.HTTPRedirector, ByVal serverPort As Integer)


        If g_altmode Then

            If ALT_cHTTPServer Is Nothing Then
                ALT_cHTTPServer = New CLWebServer.MyWebServer(rdir, serverPort)
            End If

        Else
            If cHTTPServer Is Nothing Then
                ' ReDirObj is kept for the request-header handler, which serves the non-alt
                ' server.
                ReDirObj = rdir
                cHTTPServer = New WeOnlyDo.Server.WebServer

                cHTTPServer.Port = serverPort
                cHTTPServer.Timeout = 30
                AddHandler cHTTPServer.RequestHeadersDoneEvent, AddressOf web1_RequestHeadersDoneEvent
                ' A start failure is shown in a message box and is not raised to the caller.
                ' cHTTPServer stays assigned, so StopHttpServer still detaches and stops it.
                Try
                    cHTTPServer.LicenseKey = "YOUR-LICENSE-KEY"
                    cHTTPServer.Start()
                Catch ex As Exception
                    CodeProject.Dialog.MsgBox.Show(String.Format("ERROR: {0}", ex.Message), "")
                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Checks g_altmode again, so it stops only the server type that belongs to the current mode.
    ''' Setting the field to Nothing lets the next StartHttpServer create a fresh server.
    ''' </summary>
    Private Sub StopHttpServer()
        If g_altmode Then

            If ALT_cHTTPServer Is Nothing = False Then
                ALT_cHTTPServer.CloseServer()
                ALT_cHTTPServer = Nothing
            End If

        Else
            If IsNothing(cHTTPServer) = False Then
                RemoveHandler cHTTPServer.RequestHeadersDoneEvent, AddressOf web1_RequestHeadersDoneEvent
                cHTTPServer.Stop()
                cHTTPServer = Nothing
            End If
        End If


    End Sub


    ''' <summary>
    ''' Builds an http URL from the DNS host name of this machine, not from an IP address.
    ''' </summary>
    Private Function GetServerAddress() As String

        Dim hostname As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName)
        Return "http://" & hostname.HostName

    End Function

    ''' <summary>
    ''' Wraps the command name and argument in a CommandObj. The dispatcher casts the argument to
    ''' the type its command expects, so a mismatched argument throws on the loader thread.
    ''' </summary>
    Private Sub PushCommand(ByVal Command As String, ByVal Arg As Object)
        Dim co As New CommandObj
        co.cmd = Command
        co.arg = Arg
        Me.CommandQueue.Enqueue(co)
    End Sub

    ''' <summary>
    ''' Takes the next command off CommandQueue. Whether this waits on an empty queue depends on the
    ''' queue's own Dequeue.
    ''' </summary>
    Private Function PopCommand() As CommandObj
        Return CType(Me.CommandQueue.Dequeue(), CommandObj)
    End Function

    Private Sub ClearCommandQueue()
        Me.CommandQueue.Clear()
    End Sub

    Private Function CommandQueueCount() As Integer
        Return Me.CommandQueue.Count
    End Function

    ''' <summary>
    ''' Builds an idle-status event with an empty message and the idle status as its data. While
    ''' m_bExitIdleLoop is nonzero, the event is dropped.
    ''' </summary>
    Private Sub RaiseIdleLoopStatus(ByVal po As PlayerObj, ByVal IStatus As IdleStatus)
        Dim tle As New TLEventObj
        tle.EventType = TLEventType.ETIdleStatus
        tle.Message = ""
        tle.PlayerIP = po.IPAddress
        tle.PlayerName = po.PlayerName
        tle.EventTypeData = IStatus
        tle.PlayerMACAddress = po.MACAddress
        If Interlocked.Read(m_bExitIdleLoop) = 0 Then
            RaiseEvent IdleLoopStatus(tle)
        End If
    End Sub
#End Region

    Private Sub RaiseTLEvent(ByVal eparms As EventParms)
        RaiseTLEvent(eparms.et, eparms.po, eparms.msg, eparms.EventData)
    End Sub

    ''' <summary>
    ''' Stamps the event with the local time. A missing player gives empty IP, name and MAC strings,
    ''' so handlers never see Nothing in those fields.
    ''' </summary>
    Private Sub RaiseTLEvent(ByVal et As TLEventType, Optional ByVal po As PlayerObj = Nothing, Optional ByVal msg As String = "", Optional ByVal EventData As Object = Nothing)
        Dim tle As New TLEventObj

        Dim ts As DateTime = Now
        tle.TimeStamp = ts
        tle.EventType = et
        tle.EventTypeData = EventData
        If Not IsNothing(po) Then
            tle.PlayerIP = po.IPAddress
            tle.PlayerName = po.PlayerName
            tle.PlayerMACAddress = po.MACAddress
        Else
            tle.PlayerIP = ""
            tle.PlayerName = ""
            tle.PlayerMACAddress = ""
        End If
        tle.Player = po
        tle.Message = msg

        RaiseEvent TLEvent(tle)

    End Sub

    ''' <summary>
    ''' Removes one pair of surrounding double quotes from an SNMP string reply, so "abc" with
    ''' quotes becomes abc. A value quoted on only one side is returned unchanged.
    ''' </summary>
    Private Function SNMPDeQuote(ByVal snmpResult As String) As String

        Dim str As String

        If snmpResult.StartsWith(ControlChars.Quote) And snmpResult.EndsWith(ControlChars.Quote) Then
            str = snmpResult.Substring(1, snmpResult.Length - 2)

        Else
            str = snmpResult
        End If

        Return str

    End Function

    ''' <summary>
    ''' Queues an SNMP get for the loader thread. The Run method later reports the result to Handler
    ''' as an error flag and the reply text.
    ''' </summary>
    Public Sub SNMPGetCommand(ByVal IPAddress As String, ByVal Port As Integer, ByVal snmpOID As String, ByVal Handler As SNMPResultEventHandler)
        Dim scp As New SNMPCommandParms

        scp.IPAddress = IPAddress
        scp.Port = Port
        scp.OIDstr = snmpOID
        scp.callerHandler = Handler

        ' The caller's handler stays attached to SNMPResultEvent until its command has run, but the
        ' result is handed to that handler alone, not raised to every attached handler.
        AddHandler Me.SNMPResultEvent, Handler
        Me.PushCommand("GET_SNMP_COMMAND", scp)

    End Sub

    ''' <summary>
    ''' Queues an SNMP set of a string value, sent with the STRING type.
    ''' </summary>
    Public Sub SNMPSetCommand(ByVal IPAddress As String, ByVal Port As Integer, ByVal snmpOID As String, ByVal value As String, ByVal Handler As SNMPResultEventHandler)
        Dim scp As New SNMPCommandParms

        scp.IPAddress = IPAddress
        scp.Port = Port
        scp.OIDstr = snmpOID
        scp.callerHandler = Handler
        scp.SetValue = value
        scp.snmptype = ISNMPCommander.Type.STRING
        AddHandler Me.SNMPResultEvent, Handler
        Me.PushCommand("SET_SNMP_COMMAND", scp)

    End Sub

    ''' <summary>
    ''' Integer overload: the value is sent as text with the UINT type.
    ''' </summary>
    Public Sub SNMPSetCommand(ByVal IPAddress As String, ByVal Port As Integer, ByVal snmpOID As String, ByVal value As Integer, ByVal Handler As SNMPResultEventHandler)
        Dim scp As New SNMPCommandParms

        scp.IPAddress = IPAddress
        scp.Port = Port
        scp.OIDstr = snmpOID
        scp.callerHandler = Handler
        scp.SetValue = CStr(value)
        scp.snmptype = ISNMPCommander.Type.UINT
        AddHandler Me.SNMPResultEvent, Handler
        Me.PushCommand("SET_SNMP_COMMAND", scp)

    End Sub


    ''' <summary>
    ''' Runs on the loader thread and queries port 161 with community public. The caller's handler
    ''' gets True and the error text on failure, or False and the value on success, and is then
    ''' detached from SNMPResultEvent.
    ''' </summary>
    Private Sub RunSNMPGetCommand(ByVal parms As SNMPCommandParms)
        Dim sr As SNMPResult = Me.Commander.SNMP.SNMPGet(parms.OIDstr, parms.IPAddress, 161, "public")
        If sr.snmpError Then
            parms.callerHandler(True, sr.resultMessage)
        Else
            parms.callerHandler(False, sr.resultMessage)
        End If

        RemoveHandler Me.SNMPResultEvent, parms.callerHandler
    End Sub

    ''' <summary>
    ''' Same flow as RunSNMPGetCommand, but it writes parms.SetValue using the SNMP type chosen by
    ''' the overload that queued it.
    ''' </summary>
    Private Sub RunSNMPSetCommand(ByVal parms As SNMPCommandParms)
        Dim sr As SNMPResult = Me.Commander.SNMP.SNMPSet(parms.OIDstr, parms.IPAddress, 161, "public", parms.SetValue, parms.snmptype)
        If sr.snmpError Then
            parms.callerHandler(True, sr.resultMessage)
        Else
            parms.callerHandler(False, sr.resultMessage)
        End If
        RemoveHandler Me.SNMPResultEvent, parms.callerHandler
    End Sub

End Class
