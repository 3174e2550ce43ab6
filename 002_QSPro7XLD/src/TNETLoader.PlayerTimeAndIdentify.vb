' Builds playlist text for players and drives player operations over SNMP: setting and reading the
' player clock, and showing an identify page. The set-time, get-time and identify routines each
' walk a list of players. Each one reports progress and per-player errors through RaiseTLEvent,
' counts failures, and ends with one ETOperationComplete event that carries a CompleteStatus. The
' identify routine fills an embedded HTML template with the player's MAC, IP and name, serves it
' from a local HTTP server, and tells the player to fetch and play it. Smaller helpers poll
' transfer status, delete files or directories, and read embedded resources.
Imports System.Threading
Imports OliLayout
Imports LayoutLib
Imports PlayerMP7XX
Imports CLAppUpdate
Imports System.Collections.Generic
Imports System.Linq
Imports CLWebServer
Imports Oli.Utils
Imports QSPro7X_LD.CLHelpers
Imports System.IO

 
''' <summary>
''' Continuation of Partial class TNETLoader
''' Contains specific player functions
''' These fucntions may be updated every time we achieve a significant change
''' by adding new tab or adding additional verbs to operate the player.
''' New revisions may add/delete functions or completely change the class code
'''This part of the class is completely unrelated to the main class functionality.
'''</summary>
Partial Public Class TNETLoader

  ''' <summary>
  ''' Returns the playlist as INI-style text: a [Control] section with the version, then a [List]
  ''' section with one ENTRYn line per item, numbered from 1. Every entry gets the same rectangle,
  ''' and because the parameters are Byte each coordinate and size is limited to 0–255.
  ''' </summary>
  Public Shared Function MakeTNETPlayList(plo As PlayListObj, leftX As Byte, topY As Byte, width As Byte, height As Byte, bDoNotLoop As Boolean, PLName As String) As String
    Dim plOut As String = ""
    Dim pLI As PlaylistItem
    plOut = "[Control]" & vbCrLf
    plOut &= "PlaylistVersion=2.0" & vbCrLf
    plOut &= "[List]" & vbCrLf
    ' The counter advances once per item, even for item types that match no branch, so entry
    ' numbers can skip a value.
    Dim cnt As Integer = 1
    For Each pLI In plo.PlayList
      ' Picture, video and audio entries use only the file name with its directory removed;
      ' channel entries use channelData instead.
      Dim fn = IO.Path.GetFileName(pLI.FileName)
      If pLI.Type = PlaylistItem.PlaylistItemType.pliImage Then 'playlist image items
        plOut &= "ENTRY" & cnt & " = PICTURE, " & fn
        plOut &= ", xleft=" & leftX
        plOut &= ", yupper=" & topY
        plOut &= ", xsize=" & width
        plOut &= ", ysize=" & height
        ' A zero duration is written as FOREVER_DURATION; any other value is written as given.
        If pLI.Duration <> 0 Then
          plOut &= ", duration=" & pLI.Duration & vbCrLf
        Else
          plOut &= String.Format(", duration={0}{1}", FOREVER_DURATION, vbCrLf)
        End If
      ElseIf pLI.Type = PlaylistItem.PlaylistItemType.pliVideo Then 'playlist video items
        plOut &= "ENTRY" & cnt & " = VIDEO, " & fn
        plOut &= ", xleft=" & leftX
        plOut &= ", yupper=" & topY
        plOut &= ", xsize=" & width
        ' Video and audio entries carry no duration field, so their line ends right after ysize.
        plOut &= ", ysize=" & height & vbCrLf
      ElseIf pLI.Type = PlaylistItem.PlaylistItemType.pliMusic Then 'playlist music items
        plOut &= "ENTRY" & cnt & " = AUDIO, " & fn
        plOut &= ", xleft=" & leftX
        plOut &= ", yupper=" & topY
        plOut &= ", xsize=" & width
        plOut &= ", ysize=" & height & vbCrLf
      ElseIf pLI.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then 'playlist channel items (check this out)
        plOut &= "ENTRY" & cnt & " = STREAM, tuner://" & pLI.channelData
        plOut &= ", xleft=" & leftX
        plOut &= ", yupper=" & topY
        plOut &= ", xsize=" & width
        plOut &= ", ysize=" & height
        If pLI.Duration <> 0 Then
          plOut &= ", duration=" & pLI.Duration & vbCrLf
        Else
          plOut &= String.Format(", duration={0}{1}", FOREVER_DURATION, vbCrLf)
        End If
      ElseIf pLI.Type = PlaylistItem.PlaylistItemType.pliChannelStream Then
        plOut &= "ENTRY" & cnt & " = STREAM, " & pLI.channelData
        plOut &= ", xleft=" & leftX
        plOut &= ", yupper=" & topY
        plOut &= ", xsize=" & width
        plOut &= ", ysize=" & height
        If pLI.Duration <> 0 Then
          plOut &= ", duration=" & pLI.Duration & vbCrLf
        Else
          plOut &= String.Format(", duration={0}{1}", FOREVER_DURATION, vbCrLf)
        End If
      ElseIf pLI.Type = PlaylistItem.PlaylistItemType.pliChannelBrowser Then
        plOut &= "ENTRY" & cnt & " = BROWSER, " & pLI.channelData
        plOut &= ", xleft=" & leftX
        plOut &= ", yupper=" & topY
        plOut &= ", xsize=" & width
        plOut &= ", ysize=" & height
        If pLI.Duration <> 0 Then
          plOut &= ", duration=" & pLI.Duration & vbCrLf
        Else
          ' Browser entries fall back to their own constant, BROWSER_FOREVER_DURATION, rather than
          ' FOREVER_DURATION.
          plOut &= String.Format(", duration={0}{1}", BROWSER_FOREVER_DURATION, vbCrLf)
        End If
      End If
      cnt = cnt + 1
    Next
    ' Unless looping is disabled, a final LOOP entry takes the next number; with two items that is
    ' ENTRY3 = LOOP.
    If Not bDoNotLoop Then
      plOut &= "ENTRY" & cnt & " = LOOP" & vbCrLf
    End If
    Return plOut
  End Function

  'Check if transfer complete (with timeout) 
  Private Function WaitTransferXAPP(p As PlayerObj, ByRef err As String) As Boolean

    ' Poll budget: each pass sleeps 5 seconds, then decrements it, so status INACTIVE throughout
    ' ends after 6 polls (about 30 seconds) with err still "xapp load never started".
    Dim cnt As Integer = 6
    Dim bWaitComplete As Boolean = False
    Dim bReturn As Boolean = False
    Dim returnInfo As String = ""
    Dim xappStatus As String = ""
    Do
      Try
        ' Interruptions of the sleep are swallowed, so the poll still runs.
        Thread.Sleep(5000)
      Catch exTI As ThreadInterruptedException
      Catch exAll As Exception
      End Try
      If XAPPManagerComm.SendCommand(p.IPAddress, "xmCommand:XAPP_LOAD_STATUS", xappStatus, returnInfo, MP700DEF.XMPORT) Then
        ' ERROR, COMPLETE, unknown values and network failures end the loop at once; only COMPLETE
        ' returns True.
        Select Case xappStatus
          Case "INACTIVE"
            err = "xapp load never started"
          Case "IN PROGRESS"
            ' While the transfer is IN PROGRESS the budget is reset to 3 and drops to 2 after the
            ' decrement, so the wait has no limit while progress continues, and allows two more
            ' polls if the status then stops changing.
            cnt = 3
          Case "ERROR"
            err = "Transfer error"
            bWaitComplete = True
          Case "COMPLETE"
            bWaitComplete = True
            bReturn = True
          Case Else
            err = "Unknown error"
            bWaitComplete = True
        End Select
      Else
            err = "Network communication error"
            bWaitComplete = True
      End If
      cnt = cnt - 1
      ' Cancellation is checked after every poll but does not override a result that has already
      ' finished.
      If IsCanceled() And Not bWaitComplete Then
        err = "Transfer canceled"
        bWaitComplete = True
        bReturn = False
      End If
    Loop While (Not bWaitComplete And cnt)

    Return bReturn
  End Function

  ''' <summary>
  ''' Deletes the files matching the wildcard in DestPath only, not in subdirectories; if listing
  ''' fails nothing is deleted, and a file that cannot be deleted is skipped quietly.
  ''' </summary>
  Private Sub DirectoryDelete(ByVal DestPath As String, ByVal wildcard As String)
    Dim s_files() As String
    Try
      s_files = IO.Directory.GetFiles(DestPath, wildcard)
    Catch ex_gf As Exception
      Return
    End Try

    For Each s_file As String In s_files
      Try
        File.Delete(s_file)
      Catch ex As Exception
      End Try
    Next
  End Sub

  ''' <summary>
  ''' Deletes the directory tree recursively. It returns False for an empty path or when deletion
  ''' throws, and True when the directory did not exist.
  ''' </summary>
  Private Function DeleteDirAndSubDirs(ByVal Path As String) As Boolean
    Dim b As Boolean = True
    If Path = "" Then Return False
    Dim topDir As String = Path
    Try
      If Directory.Exists(topDir) Then
        Directory.Delete(topDir, True)
      End If
    Catch e As Exception
      Console.WriteLine("Error deleting directory C:\Sample01")
      Console.WriteLine("Error {0}", e.Message)
      b = False
    End Try
    Return b
  End Function

  ''' <summary>
  ''' Deletes every subdirectory of topDir recursively but leaves the files directly in topDir. The
  ''' first failure stops the loop and returns False; subdirectories deleted before it stay deleted.
  ''' </summary>
  Private Function DeleteAllSubDirsAndFiles(ByVal topDir As String) As Boolean
    Dim b As Boolean = True
    Try
      Dim directories As String() = Directory.GetDirectories(topDir)
      Dim d As String
      For Each d In directories
        Directory.Delete(d, True)
      Next
    Catch e As Exception
      b = False
    Finally
    End Try
    Return b
  End Function

  '############################################### DoTime ###############################################################
  Private Sub run_set_time_MP500(args As args_set_time)
    ' Each player runs stop, set clock, set zone, save config, then either reboot or restart
    ' playback; any failed step adds one to cnt and skips that player's remaining steps.
    Dim plist As List(Of PlayerObj) = args.players
    Dim cnt As Integer = 0
    For Each p As PlayerObj In plist
      RaiseTLEvent(TLEventType.ETMessage, p, "Setting time for " + p.PlayerName & "(" & p.IPAddress & ") ...", Nothing)
      RaiseTLEvent(TLEventType.ETMessage, p, "Stopping player ...", Nothing)
      'stop playing - set playmode to 1
      Dim r As SNMPResult = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.playMode.0"), p.IPAddress, 161, "public", 1, ISNMPCommander.Type.t_int)
      If r.snmpError Then
        cnt = cnt + 1
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Communication error, failed to stop " & p.PlayerName & "(" & p.IPAddress & ")", Nothing)
        Continue For
      End If
      ' The pauses between SNMP sets give the player time to act on the previous command before
      ' the next one arrives.
      Thread.Sleep(3000)
      'set time
      RaiseTLEvent(TLEventType.ETMessage, p, "Setting time ...", Nothing)
      Dim timeToSet As Date = System.DateTime.Now
      ' The zone offset always comes from this machine's local offset at the present moment, even
      ' when an explicit time is supplied below.
      Dim tzoffset As TimeSpan = timeToSet.Subtract(timeToSet.ToUniversalTime())
      If Not args.useCurrent Then timeToSet = args.time
      'let's convert to secs.
      Dim dtFrom As New DateTime(1970, 1, 1, 0, 0, 0, 0)
      Dim dtFromTS As TimeSpan = (timeToSet.ToUniversalTime() - dtFrom)
      ' The clock is sent as whole seconds since the Unix epoch in UTC; a time 1 day and 2 hours
      ' after the epoch gives 93600.
      Dim secs As UInteger = Convert.ToUInt32(Math.Abs(dtFromTS.TotalSeconds))
      r = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.currentClockTicks.0"), p.IPAddress, 161, "public", secs, ISNMPCommander.Type.t_int)
      If r.snmpError Then
        cnt = cnt + 1
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set time", Nothing)
        Continue For
      End If
      Thread.Sleep(1000)
      ' Only the whole-hour part of the offset is sent, so an offset of +05:30 is sent as 5.
      r = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.timeZone.0"), p.IPAddress, 161, "public", tzoffset.Hours, ISNMPCommander.Type.t_int)
      If r.snmpError Then
        cnt = cnt + 1
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set time", Nothing)
        Continue For
      End If
      Thread.Sleep(1000)
      'save the config
      r = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.configSave.0"), p.IPAddress, 161, "public", "1", ISNMPCommander.Type.t_int)
      If r.snmpError Then
        cnt = cnt + 1
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to save new configuration, " & r.resultMessage, Nothing)
        Continue For
      End If
      If args.bReboot Then
        RaiseTLEvent(TLEventType.ETMessage, p, "Rebooting player, please wait 30 to 45 seconds", Nothing)
        'reboot player
        Thread.Sleep(3000)
        r = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.rebootSystem.0"), p.IPAddress, 161, "public", 1, ISNMPCommander.Type.t_int)
        If r.snmpError Then
          cnt = cnt + 1
          RaiseTLEvent(TLEventType.ETError, p, "Failed to reboot player " & p.PlayerName & "(" & p.IPAddress & ")", Nothing)
          Continue For
        End If
      Else
        'start to play
        Dim defaultStartupItem As String
        Thread.Sleep(2000)
        ' Without a reboot, playback restarts by reading defaultStartupItem, setting activeLayer
        ' to 0, then writing that item to playLayer.
        r = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.defaultStartupItem.0"), p.IPAddress, 161, "public")
        If r.snmpError Then
          RaiseTLEvent(TLEventType.ETError, p, "Failed to get defaultStartupItem, " & r.resultMessage, Nothing)
          cnt = cnt + 1
          Continue For
        Else
          defaultStartupItem = r.resultMessage
        End If
        RaiseTLEvent(TLEventType.ETMessage, p, "Starting playback ...", Nothing)
        'set activeLayer
        r = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.activeLayer.0"), p.IPAddress, 161, "public", "0", ISNMPCommander.Type.t_int)
        If r.snmpError Then
          RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set active layer on player, " & r.resultMessage, Nothing)
          cnt = cnt + 1
          Continue For
        End If
        Thread.Sleep(500)
        r = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.playLayer.0"), p.IPAddress, 161, "public", defaultStartupItem, ISNMPCommander.Type.t_string)
        If r.snmpError Then
          RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set playLayer, " & r.resultMessage, Nothing)
          cnt = cnt + 1
          Continue For
        End If
      End If
    Next
    ' After a single-player run only that player's address is passed to ResetIdleLoop; otherwise
    ' it is called with no arguments.
    If plist.Count = 1 Then
      ResetIdleLoop(plist(0).IPAddress, 2)
    Else
      ResetIdleLoop()
    End If
    ' cnt counts failed players, because each failure ends that player's pass with Continue For.
    If cnt Then
      RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set time failed!", New CompleteStatus(cnt, False))
    Else
      RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set time successful", New CompleteStatus(0, False))
    End If
  End Sub

  Private Sub run_get_time(args As args_get_time)
    Dim plist As List(Of PlayerObj) = args.players
    Dim cnt As Integer = 0
    For Each p As PlayerObj In plist
      Dim playerTime As String = ""
      Dim timeZoneOffset As String = ""
      ' currentClockTicks is read as seconds since the Unix epoch, and timeZone as a whole-hour
      ' offset.
      Dim r As SNMPResult = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.currentClockTicks.0"), p.IPAddress, 161, "public")
      If r.snmpError Then
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to get time", Nothing)
        cnt = cnt + 1
        Continue For
      Else
        playerTime = r.resultMessage
      End If
      r = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.timeZone.0"), p.IPAddress, 161, "public")
      If r.snmpError Then
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to get time zone", Nothing)
        cnt = cnt + 1
        Continue For
      Else
        timeZoneOffset = r.resultMessage
      End If
      Dim parsedTime As Double = 0
      Dim parsedTimeZone As Integer = 0
      Dim playerLocalTime As Date
      If Double.TryParse(playerTime, parsedTime) Then
        'get time in UTC ticks
        Dim playerTimeUTC As Date = (New Date(1970, 1, 1)).AddSeconds(parsedTime)
        If Integer.TryParse(timeZoneOffset, parsedTimeZone) Then
          Dim ts As New TimeSpan(parsedTimeZone, 0, 0)
          playerLocalTime = playerTimeUTC.Add(ts)
          'let's raise event here.
          Dim edObj As New ed_get_time
          edObj.timezone = parsedTimeZone
          edObj.playerTime = playerLocalTime
          ' On success the parsed values are passed in an ed_get_time object as well as in the
          ' message text.
          RaiseTLEvent(TLEventType.ET_get_time, p, "Player time: " & CStr(playerLocalTime) & ", Time zone (UTC offset): " & CStr(parsedTimeZone), edObj)
        Else
          RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to parse time zone", Nothing)
          cnt = cnt + 1
          Continue For
        End If
      Else
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to parse current ticks", Nothing)
        cnt = cnt + 1
        Continue For
      End If
    Next
    If cnt Then
      RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get time failed!", New CompleteStatus(cnt, False))
    Else
      RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get time successful", New CompleteStatus(0, False))
    End If
  End Sub


  ''' <summary>
  ''' identify screen 
  ''' </summary>
  Private Sub run_show_identify_screen(obj As args_show_identify_screen)
    ' Players are sorted into failedList and successList, which are reported only after the loop.
    Dim plist As List(Of PlayerObj) = obj.players
    Dim failedList As New List(Of PlayerObj)
    Dim successList As New List(Of PlayerObj)
    ' One redirector is shared by all players and holds the identify page served to them.
    Dim httpRedirector As New HTTPRedirector("")
    Dim cnt As Integer = 0
    Dim failedStepsInfo As New List(Of String)
    For Each p As PlayerObj In plist
      If p.PlayerName.Length Then
        RaiseTLEvent(TLEventType.ETMessage, p, "Loading player " & p.PlayerName & "(" & p.IPAddress & ") ...", Nothing)
      Else
        RaiseTLEvent(TLEventType.ETMessage, p, "Loading player " & p.IPAddress & " ...", Nothing)
      End If
      Dim server_ip As String = ""

      ' The server address is either detected per player from its IP or taken from the arguments;
      ' it is combined with serverPort into the URL the player downloads from.
      If obj.bAutoDetectServerIP Then
        'detect server IP 
        If Not AutoDetectServerIP(p.IPAddress, server_ip) Then
          RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to detect HTTP server IP" & vbCrLf, Nothing)
          failedList.Add(p)
          Continue For
        End If
      Else
        server_ip = obj.ServerIP
      End If

      Dim serverRoot As String = "http://" & server_ip & ":" & CStr(obj.serverPort)

      'begin load
      If IsCanceled() Then
        Dim cs = New CompleteStatus(1, True)
        RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, cs)
        ' Cancellation returns at once with CompleteStatus(1, True), skipping the per-player
        ' summary and the final status below.
        Return
      End If

      Dim macAddress As String = "?"
      'get mac address
      Dim r As SNMPResult = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".network.macAddress.0"), p.IPAddress, 161, "public")
      If r.snmpError Then
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to get macAddress" & vbCrLf, Nothing)
        failedList.Add(p)
        Continue For
      Else
        'convert mac
        Dim macTmp As String = ""
        Dim tempMacAddress As String = r.resultMessage
        ' The MAC comes back as raw characters; each character code is written as two uppercase
        ' hex digits, so a character with code 0x1A becomes "1A".
        For temp As Integer = 0 To tempMacAddress.Length - 1
          Dim value As Int16 = Convert.ToInt16(tempMacAddress.Chars(temp))
          macTmp += value.ToString("X2")
        Next
        macAddress = macTmp
      End If
      Dim ip_address As String = "?"
      'get ip address
      r = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".network.tnetIPAddress.0"), p.IPAddress, 161, "public")
      If r.snmpError Then
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to get macAddress" & vbCrLf, Nothing)
        failedList.Add(p) : Continue For
      Else
        ip_address = r.resultMessage
      End If
      ' The player is stopped before the new page is stored.
      RaiseTLEvent(TLEventType.ETMessage, p, "Stopping player " & p.PlayerName & " (" & p.IPAddress & ") ...", Nothing)
      'stop playing - set playmode to 1
      r = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.playMode.0"), p.IPAddress, 161, "public", 1, ISNMPCommander.Type.t_int)
      If r.snmpError Then
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Communication error, failed to stop " & p.PlayerName & "(" & p.IPAddress & ")", Nothing)
        failedList.Add(p)
        Continue For
      End If

      Dim xappName As String = "identify.html"
      Dim content As String = ""
      ' GetEmbeddedFile reports read failures through content, so non-empty content means the
      ' template could not be read.
      Dim xapp_creator As String = GetEmbeddedFile("identify_html.txt", content)
      If content.Length Then
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: internal error fail to read resource" & vbCrLf, Nothing)
        failedList.Add(p)
        Continue For
      End If
      ' The $IPADDRESS$, $MACADDRESS$ and $PLAYERNAME$ placeholders are replaced with this
      ' player's values before the page is registered and the server is started.
      xapp_creator = xapp_creator.Replace("$IPADDRESS$", ip_address)
      xapp_creator = xapp_creator.Replace("$MACADDRESS$", macAddress)
      xapp_creator = xapp_creator.Replace("$PLAYERNAME$", p.PlayerName)
      httpRedirector.Add(xappName, xapp_creator, True)
      StartHttpServer(httpRedirector, obj.serverPort)
      Dim browserURL As String = serverRoot & "/" & xappName

      ' storeBrowserFile tells the player to download the page from this machine's HTTP server;
      ' WaitTransfer then waits for that download.
      r = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.storeBrowserFile.0"), p.IPAddress, 161, "public", browserURL, ISNMPCommander.Type.t_string)
      If r.snmpError Then
        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set storeBrowserFile" & vbCrLf, Nothing)
        failedList.Add(p)
        Continue For
      End If

      If WaitTransfer(p) Then
        RaiseTLEvent(TLEventType.ETMessage, p, "Download complete for " & xappName, Nothing)
      Else
        RaiseTLEvent(TLEventType.ETError, p, "Download failed for " & xappName, Nothing)
        failedList.Add(p)
        Continue For
      End If
      If IsCanceled() Then
        Thread.Sleep(2000)
        Dim cs = New CompleteStatus(1, True)
        RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, cs)
        Return
      End If
      'activeLayer
      Dim playLayer As String = "ide::browser://identify.html"
      Thread.Sleep(1000)
      'set activeLayer
      r = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.activeLayer.0"), p.IPAddress, 161, "public", "0", ISNMPCommander.Type.t_int)
      If r.snmpError Then 'Error setting activeLayer
        ' Failures from here on go through RaiseTLErrorEvent. The player is added to
        ' failedList.
        RaiseTLErrorEvent(p, "ERROR: Failed to set activeLayer to 0", failedStepsInfo)
        failedList.Add(p)
        Continue For
      End If
      Thread.Sleep(1000)
      'set playlist
      r = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.playLayer.0"), p.IPAddress, 161, "public", playLayer, ISNMPCommander.Type.t_string)
      If r.snmpError Then
        RaiseTLErrorEvent(p, "ERROR: Failed to set playLayer", failedStepsInfo)
        failedList.Add(p)
        Continue For
      End If
      successList.Add(p)
      '----------------------------------------------------------------------
    Next
    For Each fp As PlayerObj In failedList
      RaiseTLEvent(TLEventType.ETMessage, fp, "ERROR! Identify screen failed", Nothing)
      cnt = cnt + 1
    Next
    For Each sp As PlayerObj In successList
      RaiseTLEvent(TLEventType.ETMessage, sp, "Identify screen now playing", Nothing)
    Next
    'end load
    cnt = failedList.Count
    If cnt Then
      RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Identify screen failed!", New CompleteStatus(cnt, False))
    Else
      RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Identify screen completed successfully", New CompleteStatus(0, False))
    End If
  End Sub

  'get embedded resource file to string
  Private Function GetEmbeddedFile(FileName As String, Optional ByRef ErrInfo As String = "") As String
    ' Returns the full text of the first manifest resource whose name contains FileName as a
    ' substring.
    Dim asem As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
    For Each s As String In asem.GetManifestResourceNames
      ' Resource names carry a namespace prefix, which is why a contains match is used instead of
      ' an equality check.
      If s.IndexOf(FileName) > -1 Then
        Try

          Dim t As New IO.StreamReader(asem.GetManifestResourceStream(s))
          Dim strFileData As String = t.ReadToEnd
          t.Close()
          Return strFileData
        Catch ex As Exception
          ' On a read exception ErrInfo gets the message and an empty string is returned.
          ErrInfo = ex.Message
          Return ""
        End Try
      End If
    Next
    ' If no resource name matches, the result is empty and ErrInfo is left unchanged.
    Return ""
  End Function

End Class
