Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Threading.Thread
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb

Imports Celabs

Imports VistaDB
Imports VistaDB.Provider

Imports PlayerMP7XX
Imports LayoutLib
Imports CLAppUpdate
Imports QuaraRel

Imports Oli.Utils.PollingActionLoopList
Imports QSPro7X_LD.TALNENIX
Imports CLWebServer
Imports CLWebServer.MyWebServer
Imports System.Runtime.InteropServices

Partial Public Class TNETLoader

    ''' <summary>
    ''' Handles each player in args.players in turn. It sends the clock by SNMP as seconds since
    ''' 1970 UTC. Only if that works does it send the timezone hours. A player adds at most one to
    ''' d_count, because a failed clock set skips the timezone step.
    ''' </summary>
    Private Sub run_set_time(ByVal args As args_set_time)
        Dim d_count As Integer = 0

        For Each p As PlayerObj In args.players
            RaiseTLEvent(TLEventType.ETMessage, p, "Setting time for " & p.PlayerName & "(" & p.IPAddress & ") ...")

            'Get time variables
            Dim rightNow As DateTime = DateTime.Now
            ' The offset is always taken from this machine's current local time against UTC,
            ' before any override, so it is the PC's offset even when args.time is used. For
            ' example, local 14:00 with UTC 19:00 gives -5:00.
            Dim currentTimeZone As TimeSpan = rightNow.Subtract(rightNow.ToUniversalTime)
            ' When useCurrent is false, args.time replaces the clock value. The ToUniversalTime
            ' call below converts it according to its Kind, and the framework treats Unspecified
            ' as local time.
            If Not (args.useCurrent) Then
                rightNow = args.time
            End If

            ' get time in seconds since 1/1/1970
            Dim start As New Date(1970, 1, 1, 0, 0, 0, 0)
            ' For example, 1970-01-02 00:00 UTC minus start gives 86400 seconds.
            Dim tSpan As TimeSpan = rightNow.ToUniversalTime - start
            ' Convert.ToUInt32 rounds the double to the nearest whole second and throws
            ' OverflowException for values above UInt32.MaxValue.
            Dim secondsSinceStart As UInt32 = Convert.ToUInt32(Math.Abs(tSpan.TotalSeconds))

            ' Every SNMP call in this class goes to port 161 with community "public", and each OID
            ' is the configured prefix plus a fixed suffix.
            Dim snmpResults As SNMPResult = Commander.SNMP.SNMPSet( _
            String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.currentClockTicks.0"), _
            p.IPAddress, 161, "public", secondsSinceStart, PlayerMP7XX.ISNMPCommander.Type.Integer)

            If (snmpResults.snmpError) Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set time")
                d_count += 1
            Else
                ' Waits one second between the two sets to the same player. The timezone set sends
                ' only the whole-hour part of the offset, so +5:30 is sent as 5.
                System.Threading.Thread.Sleep(1000)

                'now set timezone
                snmpResults = Commander.SNMP.SNMPSet( _
                   String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.timeZone.0"), _
                   p.IPAddress, 161, "public", currentTimeZone.Hours, PlayerMP7XX.ISNMPCommander.Type.Integer)

                If (snmpResults.snmpError) Then
                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set time")
                    d_count += 1
                Else
                    System.Threading.Thread.Sleep(1000)

                End If
            End If
        Next
        ' d_count is the number of players for which either step failed.
        If d_count <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set time failed!", New CompleteStatus(d_count, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set time successful", New CompleteStatus(0, False))
        End If
    End Sub

    ''' <summary>
    ''' Picks the HDD when the player reports one and otherwise uses the SD card. It also uses the
    ''' SD card when GetStorageDevices itself fails. It then maps the worker's return value to a
    ''' single completion event.
    ''' </summary>
    Private Sub run_smart_get_files_700(ByVal obj As args_smart_get_files)
        Dim ed As New ed_smart_get_files_700
        Dim drives As New StorageDevices
        Dim drivesErrMsg As String = ""
        Dim UseHDD As Boolean = False

        If GetStorageDevices(obj.player, drives, drivesErrMsg) Then
            If drives.HasHDD Then
                UseHDD = True
            End If
        End If

        ' ed is filled by the worker and is only raised to listeners from inside it, on success.
        Dim ret As Integer = _run_smart_get_files_700(obj, UseHDD, ed)

        ' A return of 1 is success, -1 means canceled and is reported with CompleteStatus(1,
        ' True), and 0 is a failure reported with CompleteStatus(1).
        If ret = 1 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation complete", New CompleteStatus())
        ElseIf ret = -1 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation canceled", New CompleteStatus(1, True))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation complete", New CompleteStatus(1))
        End If
    End Sub

    ''' <summary>
    ''' Checks by SNMP that the player at this IP has the expected MAC. It then makes the chosen
    ''' store the active media and reads its free space. For each media type it sets fileTypeIndex,
    ''' walks the directory listing table and pairs the file names with sizes into SmartFileItems.
    ''' IsCanceled is checked between round trips, and a cancel returns -1. The result is 1 when the
    ''' list was stored and raised, and 0 on failure.
    ''' </summary>
    Private Function _run_smart_get_files_700(ByVal obj As args_smart_get_files, ByVal UseHDD As Boolean, ByRef ed As ed_smart_get_files_700) As Integer
        Dim p As PlayerObj = obj.player
        Dim res As Boolean = True

        ' Despite its name, this list holds the size of each file from the walk, in step with the
        ' names in fHDD. Both lists are cleared for each media type.
        Dim freeHDDSpace As New List(Of Long)
        Dim fHDD As New List(Of String)


        Dim snmpResults As SNMPResult
        ' The store number sent to activeMedia is also the index into this array, so 3 gives "HDD"
        ' and 2 gives "SdCard".
        Dim mediaStorageNames() As String = _
                {"Flash", _
                "Usb", _
                "SdCard", _
                "HDD", _
                "RAM", _
                "Tuner"}

        ' Exactly one store is queried: 3 when UseHDD is set, otherwise 2.
        Dim mediaStorageNamesList As New List(Of Integer)
        If UseHDD Then
            mediaStorageNamesList.Add(3)
        Else
            mediaStorageNamesList.Add(2)
        End If


        Dim mediaStorage() As Integer = mediaStorageNamesList.ToArray

        Dim mediaTypeNames() As String = _
                {"video", _
                "audio", _
                "picture", _
                "browser", _
                "playlist"}

        ' These are the values sent to fileTypeIndex, in order, so 4 is queried before 3. Because
        ' mediaTypesIndex is the identity {0..4}, the Tag given later equals the value sent; for
        ' example, 4 gives Tag 4.
        Dim mediaTypes() As Integer = {0, 1, 2, 4, 3} ' video, audio, picture, web, playlist
        Dim mediaTypesIndex() As Integer = {0, 1, 2, 3, 4} ' video, audio, picture, web, playlist

        ' A cancel before any network traffic returns -1 without touching the player.
        If IsCanceled() Then Return -1
        If UseHDD = True Then
            RaiseTLEvent(TLEventType.ETMessage, p, "Getting existing files from internal hard drive on player " & p.PlayerName & " (" & p.IPAddress & ") ...")
        Else
            RaiseTLEvent(TLEventType.ETMessage, p, "Getting existing files from SD card on player " & p.PlayerName & " (" & p.IPAddress & ") ...")
        End If


        ' Check for correct MAC address
        snmpResults = Commander.SNMP.SNMPGet( _
        String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".network.macAddress.0"), _
        p.IPAddress, 161, "public")

        ' A failed MAC read returns 0 before the active media on the player is changed.
        If IsCanceled() Then Return -1
        If snmpResults.snmpError Then
            RaiseTLEvent(TLEventType.ETError, p, "Failed to get MAC address, " & snmpResults.resultMessage)
            Return 0
        End If

        ' resultMessage holds the raw MAC bytes as characters, and each one becomes two hex
        ' digits; for example, codes 0x00 and 0x1A give "001A". The comparison ignores case, but
        ' p.MACAddress only matches if it is plain hex with no separators.
        Dim macStr As String = ""
        Dim macChars As String = snmpResults.resultMessage
        For mc As Integer = 0 To macChars.Length - 1
            macStr &= Convert.ToInt16(macChars(mc)).ToString("X2")
        Next
        If Not (String.Equals(macStr, p.MACAddress, StringComparison.CurrentCultureIgnoreCase)) Then
            RaiseTLEvent(TLEventType.ETError, p, "Incorrect IP for Player ID(mac) " & p.MACAddress & ", run Player Search")
            Return 0
        Else
            If IsCanceled() Then Return -1
            ed.inSync = False ' will be set by smart_sync
            ed.mac = macStr

            ' Runs once, for the single store chosen above.
            For Each thisStore As Integer In mediaStorage

                Dim mfiles As New ed_smart_get_files_700.MediaFiles
                mfiles.mediaTypeIndex = thisStore
                mfiles.mediaTypeName = mediaStorageNames(thisStore)
                snmpResults = Commander.SNMP.SNMPSet( _
                    String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.activeMedia.0"), _
                    p.IPAddress, 161, "public", thisStore, PlayerMP7XX.ISNMPCommander.Type.Integer)

                ' If activeMedia cannot be set, the store is skipped. Nothing is added to
                ' ed.mediaLists, and res is left as it was.
                If snmpResults.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, p, String.Format("Failed to set active media for {0}, {1}", mediaStorageNames(thisStore), snmpResults.resultMessage))

                Else
                    'one time get freespace
                    snmpResults = Commander.SNMP.SNMPGet( _
                            String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.freeSpace.0"), _
                            p.IPAddress, 161, "public")
                    If IsCanceled() Then Return -1
                    If snmpResults.snmpError Then
                        RaiseTLEvent(TLEventType.ETError, p, String.Format("Failed to get player free space for {0}, {1}", _
                                        mediaStorageNames(thisStore), snmpResults.resultMessage))

                    Else
                        ' CLng throws InvalidCastException on a non-numeric reply, and nothing in
                        ' this method catches it.
                        mfiles.freeSpace = CLng(snmpResults.resultMessage)
                        Dim firstTimeThru As Boolean = True


                        ' For each media type the name and size lists start empty, so pairing
                        ' never crosses from one type to another.
                        For Each thisMediatype As Integer In mediaTypes
                            If firstTimeThru Then
                                firstTimeThru = False
                            End If

                            fHDD.Clear()
                            freeHDDSpace.Clear()

                            snmpResults = Commander.SNMP.SNMPSet( _
                                        String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.fileTypeIndex.0"), _
                                        p.IPAddress, 161, "public", thisMediatype, PlayerMP7XX.ISNMPCommander.Type.Integer)

                            Dim prevtimeout As Integer = Commander.SNMP.ReceiveTimeOut
                            If Not (snmpResults.snmpError) Then
                                Dim watresults As SNMPWalkResult
                                ' With one retry, the walk is tried at most twice, with a
                                ' two-second pause in between. An error on the second try falls
                                ' through to the check below.
                                Dim retries As Int16 = 1
                                While True
                                    watresults = Commander.SNMP.SNMPWalk( _
                                                        String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.fileListingTable.dirListingEntry"), _
                                                        p.IPAddress, 161, "public")
                                    If watresults.snmpError AndAlso retries > 0 Then
                                        System.Threading.Thread.Sleep(2000)
                                        retries -= 1
                                    Else
                                        Exit While
                                    End If
                                End While

                                If Not (watresults.snmpError) Then
                                    ' Each walk row holds an OID and, after the first colon, a
                                    ' value. Rows with OID part 3.4.6.1.2 give a file name with
                                    ' quotes and spaces trimmed. Rows with 3.4.6.1.3 give a size
                                    ' parsed as Int64.
                                    For Each vle In watresults.walkResults
                                        '3.4.6.1.2 file name
                                        If vle.Contains("3.4.6.1.2") Then ' file name
                                            Dim itms As String() = vle.Split(":")
                                            If itms.Length > 1 Then
                                                vle = itms(1).Trim(""""c, " "c)
                                                fHDD.Add(vle)
                                            End If
                                        End If
                                        If vle.Contains("3.4.6.1.3") Then ' file size
                                            Dim itms As String() = vle.Split(":")
                                            If itms.Length > 1 Then
                                                vle = itms(1).Trim(" "c)
                                                Dim flsz As Long = Convert.ToInt64(vle)
                                                freeHDDSpace.Add(flsz)
                                            End If
                                        End If
                                    Next

                                    ' Names and sizes are paired by position. For example, names
                                    ' [a,b,c] with sizes [10,20] give a/10 and b/20, and c sets
                                    ' res to False. When a SmartFileItem constructor throws, that
                                    ' entry is dropped but fchk still moves on exactly once, so
                                    ' the later pairs stay aligned.
                                    Dim fchk As Integer = 0
                                    For Each vle In fHDD
                                        If freeHDDSpace.Count > fchk Then
                                            Dim sfiX As SmartFileItem = Nothing
                                            Try
                                                sfiX = New SmartFileItem(vle, freeHDDSpace(fchk))
                                            Catch ex As Exception
                                                Debug.Print(ex.ToString)
                                                fchk += 1
                                                Continue For
                                            End Try
                                            sfiX.Tag = mediaTypesIndex(thisMediatype)
                                            mfiles.filesOnPlayer.Add(sfiX)
                                        Else
                                            res = False
                                        End If
                                        fchk += 1

                                    Next
                                Else
                                    ' The walk failed on both tries.
                                    res = False

                                End If
                            Else
                                RaiseTLEvent(TLEventType.ETError, p, "Failed to set fileTypeIndex")
                                res = False
                                Exit For
                            End If

                            ' After the first failure the remaining media types are skipped. The
                            ' partial mfiles is still added to mediaLists below, but the method
                            ' then returns 0 and ed is never raised.
                            If res = False Then
                                RaiseTLEvent(TLEventType.ETError, p, "Failed to get existing file list from player")
                                Exit For
                            End If
                        Next
                        ed.mediaLists.Add(mfiles)
                    End If
                End If
            Next
            ' On success, the first list whose index is 2 or 3 is saved as the player's existing
            ' file list under its MAC. After that, ed is raised with ET_smart_get_files_700.
            If (res) Then
                ' save this to the player data
                For Each mlist As ed_smart_get_files_700.MediaFiles In ed.mediaLists
                    If mlist.mediaTypeIndex = 2 OrElse mlist.mediaTypeIndex = 3 Then ' SD card (2) or HDD (3)
                        Dim el As New ExistingListObj(mlist.filesOnPlayer)
                        PlayerDataObj.Instance.SetExistingListSync(p.MACAddress, el)
                        Exit For
                    End If
                Next
                RaiseTLEvent(TLEventType.ET_smart_get_files_700, p, "Got files on player", ed)
                Return 1
            Else
                Return 0
            End If
        End If

    End Function

    ''' <summary>
    ''' Serves a request for the embedded web server. When ReDirObj reports the path as a string
    ''' entry, the text from GetFileAndPath is returned as a UTF-8 body held in memory. Otherwise
    ''' the path is URL-decoded, mapped to a file and streamed through a ProgressStream whose
    ''' BytesRead events feed pStream_BytesRead. When ReDirObj is Nothing or the file cannot be
    ''' opened, the reply is NotFound11 and an error event is raised.
    ''' </summary>
    Private Sub web1_RequestHeadersDoneEvent(ByVal Sender As Object, ByVal Args As WeOnlyDo.Server.WebRequestHeadersDoneArgs)
        Dim modString As String = String.Empty
        ' Strips leading and trailing slashes, so "/a/b/" becomes "a/b".
        Dim requestString As String = Args.Request.FullURI.Trim("/")

        Dim fName As String = ""

        If IsNothing(ReDirObj) = False Then
            If ReDirObj.IsString(requestString) Then
                ' "h4" is announced as a playlist download, and any other string entry as a file.
                If requestString = "h4" Then
                    RaiseTLEvent(TLEventType.ETMessage, Nothing, "Downloading playlist ...")
                Else
                    RaiseTLEvent(TLEventType.ETMessage, Nothing, String.Format("Downloading file {0} ...", requestString))
                End If
                Dim playlistText As String = ReDirObj.GetFileAndPath(requestString)
                Dim byteConverter As System.Text.UTF8Encoding = New System.Text.UTF8Encoding()
                Dim bytes As Byte() = byteConverter.GetBytes(playlistText)
                Dim msFile As New System.IO.MemoryStream(bytes)

                Args.Response.Stream = msFile
                Args.Response.StatusCode = WeOnlyDo.Server.StatusCodes.OKAY
            Else
                ' The IsString check above uses the raw path. Only this branch decodes it, so
                ' "my%20clip.mp4" is looked up as "my clip.mp4".
                Dim decodedName As String = System.Web.HttpUtility.UrlDecode(requestString)

                fName = ReDirObj.GetFileAndPath(decodedName)
                RaiseTLEvent(TLEventType.ETMessage, Nothing, String.Format("Downloading file {0} ...", decodedName))
                Try
                    ' FileMode.Open throws when the file does not exist. The Catch then reports
                    ' NotFound11 with the mapped path.
                    Dim fStream As System.IO.FileStream = New System.IO.FileStream(fName, System.IO.FileMode.Open)
                    Dim pStream As New TALNENIX.ProgressStream(fStream)
                    AddHandler pStream.BytesRead, AddressOf pStream_BytesRead
                    Args.Response.Stream = pStream
                    Args.Response.StatusCode = WeOnlyDo.Server.StatusCodes.OKAY
                Catch ex As Exception
                    Args.Response.StatusCode = WeOnlyDo.Server.StatusCodes.NotFound11
                    RaiseTLEvent(TLEventType.ETError, Nothing, String.Format("SERVER ERROR: File Not Found {0}", fName))
                End Try
            End If
        Else
            Args.Response.StatusCode = WeOnlyDo.Server.StatusCodes.NotFound11
            RaiseTLEvent(TLEventType.ETError, Nothing, String.Format("SERVER ERROR: Internal error"))
        End If

    End Sub

    ''' <summary>
    ''' lastPercent is Static, so it keeps its value across calls and across downloads. A report is
    ''' raised only at multiples of ten that differ from the last one reported. For example,
    ''' position 512 of 1024 gives 50, which is reported once.
    ''' </summary>
    Public Sub pStream_BytesRead(ByVal sender As Object, ByVal Args As ProgressStreamReportEventArgs)
        Static lastPercent As Integer = 0
        Dim currentPercent As Integer

        ' Convert.ToInt16 rounds the double percentage to the nearest whole number.
        currentPercent = Convert.ToInt16((Args.StreamPosition / Args.StreamLength) * 100.0)
        If (currentPercent Mod 10 = 0) AndAlso (currentPercent <> lastPercent) Then
            Dim p As New ProgressCounterData(Args.StreamPosition, currentPercent)
            RaiseTLEvent(TLEventType.ETProgressCounter, Nothing, "download in progress", p)

            lastPercent = currentPercent
        End If
    End Sub

    ''' <summary>
    ''' Turns the alternate HTTP server's events into TL events. The type of edata depends on etype,
    ''' and late binding converts it. Progress is forwarded on every event with no ten-percent
    ''' filtering. A completed request raises an event only when an error occurred.
    ''' </summary>
    Private Sub ALT_cHTTPServer_StatusUpdate( _
        ByVal etype As WebServerEventType, _
        ByVal edata As Object) Handles ALT_cHTTPServer.StatusUpdate
        Select Case etype
            Case WebServerEventType.DownloadProgressEvent
                Dim p As ed_download_progress = edata
                Dim pd As New ProgressCounterData(p.downloaded_size, p.percent_complete)
                RaiseTLEvent(TLEventType.ETProgressCounter, Nothing, "download in progress", pd)
            Case WebServerEventType.ServerHttpGetEvent
                Dim dd As ed_http_get = edata
                If dd.request_file_name = "h4" Then
                    RaiseTLEvent(TLEventType.ETMessage, Nothing, "Downloading playlist ...")
                Else
                    If dd.request_file_name = "h4" Then
                        RaiseTLEvent(TLEventType.ETMessage, Nothing, "Downloading playlist ...")
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, Nothing, "Downloading file " & dd.request_file_name & " ...")
                    End If
                End If
            Case WebServerEventType.ServerHttpRequestCompleteEvent
                Dim cmp As ed_request_complete = edata
                If cmp.ErrorOccurred Then
                    RaiseTLEvent(TLEventType.ETError, Nothing, "SERVER ERROR: " & cmp.Message)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' For each player, it sets the OSD resolution ID and, on success, waits five seconds and then
    ''' sends a reboot set with value 1. A failed resolution set counts in d_count and skips the
    ''' reboot. A failed reboot set is reported but not counted.
    ''' </summary>
    Private Sub run_set_browser_resolution(ByVal RD As args_set_browser_resolution)
        Dim d_count As Integer = 0

        For Each p As PlayerObj In RD.players
            RaiseTLEvent(TLEventType.ETMessage, p, "Setting browser resolution for " & p.PlayerName & "(" & p.IPAddress & ") ...")

            'First, set OSD resolution OID in agent
            Dim snmpResults As SNMPResult = Commander.SNMP.SNMPSet( _
            String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.dispOsdResolutionId.0"), _
            p.IPAddress, 161, "public", RD.NewBrowserResolution, PlayerMP7XX.ISNMPCommander.Type.Integer)
            If snmpResults.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "Failed to set browser resolution, " & snmpResults.resultMessage)
                d_count += 1
                Continue For
            End If

            RaiseTLEvent(TLEventType.ETMessage, p, String.Format("Browser resolution set for {0} ({1}), now rebooting ...", p.PlayerName, p.IPAddress))
            Thread.Sleep(5000)

            'Now, reboot the player
            snmpResults = Commander.SNMP.SNMPSet( _
            String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.rebootSystem.0"), _
            p.IPAddress, 161, "public", "1", PlayerMP7XX.ISNMPCommander.Type.Integer)

            If snmpResults.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set rebootSystem")
            Else
                RaiseTLEvent(TLEventType.ETMessage, p, "player rebooted (30 to 60 seconds to complete)")

            End If
        Next

        ' A single-player run resets the idle loop for that player's IP with argument 2, and any
        ' other count uses the parameterless overload.
        If RD.players.Count = 1 Then
            ResetIdleLoop(RD.players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        If d_count <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set browser resolution operation complete with errors", New CompleteStatus(d_count, False, Commands.set_browser_resolution.ToString, RD.Tag))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set browser resolution operation completed successfully", New CompleteStatus(0, False, Commands.set_browser_resolution.ToString, RD.Tag))
        End If
    End Sub

    ''' <summary>
    ''' Splitting on '*' keeps empty fields, so "*Sched*PL*Lay" gives ["", "Sched", "PL", "Lay"],
    ''' and fields 1 to 3 are used. Any field count other than four sets all three outputs to empty
    ''' strings.
    ''' </summary>
    Private Sub ParseSchedulerName(ByVal plNameField As String, ByRef sched As String, ByRef pl As String, ByRef layout As String)
        'value should be *schedname*playlist*layout
        Dim seps() As Char = {"*"c}
        Dim flds() As String = plNameField.Split(seps, StringSplitOptions.None)

        If flds.Count <> 4 Then
            sched = ""
            pl = ""
            layout = ""
            Exit Sub
        End If
        sched = flds(1)
        pl = flds(2)
        layout = flds(3)
    End Sub

    ''' <summary>
    ''' Succeeds only when SendCommand returns True and the reply is exactly "OK". On any failure,
    ''' ErrMsg is replaced with a fixed text.
    ''' </summary>
    Private Function StopAll(ByVal p As PlayerObj, ByRef ErrMsg As String) As Boolean
        Dim response As String = ""
        If Not (PlayerMP7XX.XAPPManagerComm.SendCommand(p.IPAddress, "xmCommand:STOP_ALL", response, ErrMsg, MP700DEF.XMPORT)) OrElse response <> "OK" Then
            ErrMsg = "error stopping playback"
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Deletes mp7xx.conf from the HDD when the player reports one, otherwise from the SD card,
    ''' using the same storage choice as the file listing. Only after that does it send STOP_ALL. It
    ''' returns False at the first step that fails, with ErrMsg set to that step's fixed text.
    ''' </summary>
    Private Function StopScheduler(ByVal p As PlayerObj, ByRef ErrMsg As String) As Boolean
        Dim response As String = ""
        Dim r As Boolean = False

        Dim drives As New StorageDevices
        Dim drivesErrMsg As String = ""
        Dim UseHDD As Boolean = False

        If GetStorageDevices(p, drives, drivesErrMsg) Then
            If drives.HasHDD Then
                UseHDD = True
            End If
        End If


        ' first delete mp7xx.conf
        If UseHDD Then
            r = PlayerMP7XX.XAPPManagerComm.SendCommand(p.IPAddress, "xmCommand:DELETE_FILE(HDD,mp7xx.conf)", response, ErrMsg, MP700DEF.XMPORT)

        Else
            r = PlayerMP7XX.XAPPManagerComm.SendCommand(p.IPAddress, "xmCommand:DELETE_FILE(SD,mp7xx.conf)", response, ErrMsg, MP700DEF.XMPORT)
        End If
        If Not (r) OrElse response <> "OK" Then
            ErrMsg = "error deleting config file"
            Return False
        End If


        ' then stop
        r = PlayerMP7XX.XAPPManagerComm.SendCommand(p.IPAddress, "xmCommand:STOP_ALL", response, ErrMsg, MP700DEF.XMPORT)
        If Not (r) OrElse response <> "OK" Then
            ErrMsg = "error stopping playback"
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' ErrMsg is shared across players, and StopScheduler overwrites it on each failure, so every
    ''' error event carries the current player's message. d_count counts the players that failed,
    ''' and the idle loop reset follows the same single-player rule as the browser resolution
    ''' routine.
    ''' </summary>
    Private Sub run_stop_scheduler(ByVal args As args_stop_scheduler)
        Dim d_count As Integer = 0
        Dim ErrMsg As String = ""

        For Each p As PlayerObj In args.players
            RaiseTLEvent(TLEventType.ETMessage, p, "Stopping scheduler ...")

            'stop scheduler
            If Not (StopScheduler(p, ErrMsg)) Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to stop scheduler:" & ErrMsg)
                d_count += 1
            Else
                RaiseTLEvent(TLEventType.ETMessage, p, "Stopped scheduler for " & p.PlayerName & "(" & p.IPAddress & ") ...")
            End If

        Next

        If args.players.Count = 1 Then
            ResetIdleLoop(args.players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        If d_count <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop scheduler failed, one or more errors occurred!", New CompleteStatus(d_count))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop scheduler successful", New CompleteStatus(0))
        End If
    End Sub

End Class
