' Runs long device operations against networked players over SNMP: setting the display resolution,
' formatting a player's storage card, pushing firmware or software images through a local HTTP
' server, and deleting an information-screen image. The Run methods report progress and errors
' through RaiseTLEvent and end by raising ETOperationComplete with a CompleteStatus that carries
' an error count and a canceled flag. Most of them check IsCanceled between steps. After a
' successful format, RunFormatMedia can chain into RunUpgrade and stops the HTTP server around
' that call. RunUpgrade uses WaitFirmwareBurning for the first download phase, then polls the
' remaining players until each reaches a final status, and reboots the successful ones.
Imports System.Threading
Imports CLWebServer
Imports PlayerMP7XX
Imports System.Web

Partial Public Class TNETLoader

    ''' <summary>
    ''' Sets the display resolution on every player in RD and counts per-player SNMP failures
    ''' instead of stopping. It then restarts the idle loop and raises one completion event whose
    ''' error count is the number of players that failed.
    ''' </summary>
    Private Sub RunSetResolution(RD As ResolutionData)
        Dim nError As Integer = 0
        For Each p As PlayerObj In RD.players
            RaiseTLEvent(TLEventType.ETMessage, p, "Setting resolution for " & p.PlayerName & "(" & p.IPAddress & ") ...")
            ' The read result is only checked for an error. A failed read counts the player as
            ' failed and skips its write.
            Dim result As SNMPResult = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".monitor.videoDisplayResolution.0"), p.IPAddress, 161, "public")
            If result.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "Failed to get video resolution, " & result.resultMessage)
                nError += 1
                Continue For
            End If
            ' NewResolution is sent in its string form but typed as an SNMP integer.
            result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".monitor.videoDisplayResolution.0"), p.IPAddress, 161, "public", CStr(RD.NewResolution), PlayerMP7XX.ISNMPCommander.Type.integer)
            If result.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "Failed to set video resolution, " & result.resultMessage)
                nError += 1
                Continue For
            End If
            ' A fresh ResolutionData carries only the new resolution into the per-player event;
            ' RD's player list is not passed along.
            Dim ResData As New ResolutionData
            ResData.NewResolution = RD.NewResolution
            RaiseTLEvent(TLEventType.ETResolutionSet, p, "Resolution set for " & p.PlayerName & "(" & p.IPAddress & ")", ResData)
        Next
        ' With exactly one player, the idle loop is reset for that player's address with 2 as the
        ' second argument. Any other count, including zero, uses the parameterless reset, and an
        ' empty list still reports success.
        If RD.players.Count = 1 Then
            ResetIdleLoop(RD.players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If
        If nError <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, , "Set resolution operation complete with errors", New CompleteStatus(nError, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, , "Set resolution operation completed successfully", New CompleteStatus(0, False))
        End If
    End Sub

    ''' <summary>
    ''' Only queues a SET_HOT_PLAYER command with the address; it does not touch m_IdleStateData
    ''' itself.
    ''' </summary>
    Public Sub SetIdleHotPlayer(ByVal IPAddress As String)
        PushCommand("SET_HOT_PLAYER", IPAddress)
    End Sub

    ''' <summary>
    ''' Points HotPlayerIndex at the first idle-state player whose IPAddress exactly equals Ip. The
    ''' index is cleared to -1 first, so an address that matches nothing leaves no hot player, and
    ''' with duplicate addresses the earliest one wins.
    ''' </summary>
    Private Sub InternalSetIdleStateHotPlayer(ByVal Ip As String)
        m_IdleStateData.HotPlayerIndex = -1
        Dim nIdx As Integer = 0
        For Each p As PlayerObj In m_IdleStateData.players
            If p.IPAddress = Ip Then
                m_IdleStateData.HotPlayerIndex = nIdx
                Exit For
            End If
            nIdx += 1
        Next
    End Sub

    ''' <summary>
    ''' Interrupting the loader thread raises ThreadInterruptedException in it when it is blocked
    ''' in, or next enters, a Sleep. WaitFirmwareBurning swallows that exception, so an interrupt
    ''' there only cuts its 5-second wait short.
    ''' </summary>
    Private Sub WakeUp_DONOTCALL()
        m_threadBGLoader.Interrupt()
    End Sub

    ''' <summary>
    ''' Starts a media format with one SNMP write, then polls the media status every 2 seconds
    ''' through a small state machine until the format finishes, fails or is canceled. On success it
    ''' either reports completion or, if UpgradeAfterFormat is set, loads the splash files and runs
    ''' the upgrade in FD.UD, which then raises the completion event instead.
    ''' </summary>
    Private Sub RunFormatMedia(ByVal FD As FormatMediaData)
        Dim NumError As Integer = 0
        RaiseTLEvent(TLEventType.ETMessage, , "Formatting compact flash card in player " & FD.PlayerIP)
        Dim result As SNMPResult = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.formatMedia.0"), FD.PlayerIP, 161, "public", 0, PlayerMP7XX.ISNMPCommander.Type.integer)
        If result.snmpError Then
            RaiseTLEvent(TLEventType.ETError, , "Failed to start format operation, " & result.resultMessage)
            NumError += 1
            ' Skips polling entirely; with NumError at 1, the done block reports failure.
            GoTo done
        End If
        Dim FormatComplete As Boolean = False
        Dim nMediaErrorCount As Integer = 0
        Dim sMediaStatusError As String = ""
        Dim sFormatState As String = "Format Wait for Begin"
        Do
            Thread.Sleep(2000)
            ' Cancellation returns directly and bypasses the done block, so a canceled format
            ' never chains into an upgrade.
            If IsCanceled() Then
                Dim SR As CompleteStatus = New CompleteStatus(1, True)
                RaiseTLEvent(TLEventType.ETOperationComplete, , "ERROR: Operation canceled" & vbCrLf, SR)
                Return
            End If
            result = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.mediaStatus.0"), FD.PlayerIP, 161, "public")
            If result.snmpError Then
                ' Up to two consecutive read failures are tolerated. The third sets
                ' FormatComplete, and Continue Do jumps to the Loop While test, which ends the
                ' loop with one error. Any good read resets the count.
                nMediaErrorCount += 1
                If nMediaErrorCount > 2 Then
                    RaiseTLEvent(TLEventType.ETError, , "Failed to read media status, " & result.resultMessage)
                    NumError += 1
                    FormatComplete = True
                End If
                Continue Do
            End If
            nMediaErrorCount = 0
            ' The dequoted status must be at least 11 characters long. Positions 8 and 9 form a
            ' two-digit hex progress value and position 10 is the status character; for example,
            ' if positions 8 and 9 read "3C", nProg is 60.
            Dim sCode As String = SNMPDeQuote(result.resultMessage)
            Dim sProg1 As Char = sCode(10)
            Dim nProg As Integer = 0
            nProg = Convert.ToInt32(sCode(8) & sCode(9), 16)
            ' Only '2' and '6' are treated as failures here; every other listed character, and any
            ' unlisted one, passes through with no effect. The state machine below acts only on
            ' '7' and 'B'.
            Select Case sProg1
                Case "0"c
                Case "1"c
                Case "2"c
                    sMediaStatusError = "No hard drive detect"
                Case "3"c
                Case "4"c
                Case "5"c
                Case "6"c
                    sMediaStatusError = "Format failed"
                Case "7"c
                Case "8"c
                Case "9"c
                Case ":"c
                Case ";"c
                Case "<"c
                Case "="c
                Case ">"c
                Case "?"c
                Case "@"c
                Case "A"c
                Case "B"c
                Case "C"c
            End Select
            If sMediaStatusError.Length <> 0 Then
                RaiseTLEvent(TLEventType.ETError, , sMediaStatusError)
                NumError += 1
                FormatComplete = True
                Exit Do
            End If
            ' Each good poll advances at most one state. The first poll always moves to Still
            ' Waiting, Still Waiting needs status '7' to move on, Format Started moves to
            ' Formatting on the next poll whatever the code, and only in Formatting does 'B' end
            ' the loop successfully. Completion therefore takes at least four good polls, about 8
            ' seconds, and a 'B' seen before Formatting is ignored.
            Select Case sFormatState
                Case "Format Wait for Begin"
                    RaiseTLEvent(TLEventType.ETMessage, , "Waiting for format to start: code(" & sCode & ")")
                    sFormatState = "Still Waiting"
                Case "Still Waiting"
                    RaiseTLEvent(TLEventType.ETMessage, , "Still waiting for format to start: code(" & sCode & ")")
                    If sProg1 = "7"c Then
                        sFormatState = "Format Started"
                    End If
                Case "Format Started"
                    RaiseTLEvent(TLEventType.ETMessage, , "Format started: code(" & sCode & ")")
                    sFormatState = "Formatting"
                Case "Formatting"
                    RaiseTLEvent(TLEventType.ETMessage, , "Formatting in progress: code(" & sCode & ") %" & nProg)
                    If sProg1 = "B"c Then
                        Exit Do
                    End If
                Case Else
                    RaiseTLEvent(TLEventType.ETMessage, , "Internal error, inavlid state: code(" & sCode & ")")
            End Select
        Loop While FormatComplete = False
done:
        ' Reached either by leaving the loop or by the jump after a failed start; NumError decides
        ' between the failure path and the success paths.
        If NumError <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, , "Format operation failed to complete!", New CompleteStatus(NumError, False))
        Else
            If FD.UpgradeAfterFormat Then
                RaiseTLEvent(TLEventType.ETMessage, , "Format complete, loading system files. Please wait ...")
                ' RunUpgrade starts the HTTP server with its own file mapping and never stops it,
                ' so the server is stopped both before and after the call.
                If InternalRunLoadSpash(FD.splash) Then
                    StopHttpServer()
                    RunUpgrade(FD.UD)
                    StopHttpServer()
                Else
                    StopHttpServer()
                    RaiseTLEvent(TLEventType.ETOperationComplete, , "Failed to load system files!", New CompleteStatus(1, False))
                End If
            Else
                RaiseTLEvent(TLEventType.ETOperationComplete, , "Format operation completed successfully", New CompleteStatus(0, False))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Upgrades firmware or software on each player in two phases. First, per player, it picks the
    ''' server address, serves UD.fileName over HTTP, writes the download URL to the firmware or
    ''' software address OID and waits in WaitFirmwareBurning; players that pass go to
    ''' procPlayersOK, the rest to procPlayersBad. Second, it polls procPlayersOK until every player
    ''' reaches 240 or a failure, then reboots the successes and reports the failure count.
    ''' </summary>
    Private Sub RunUpgrade(ByVal UD As UpgradeData)
        Dim players As List(Of PlayerObj) = UD.players
        Dim procPlayersBad As New List(Of PlayerObj)
        Dim procPlayersOK As New List(Of PlayerObj)
        Dim procPlayersSuc As New List(Of PlayerObj)
        Dim nErrCount As Integer = 0

        Dim fi As New IO.FileInfo(UD.fileName)
        If Not fi.Exists Then
            RaiseTLEvent(TLEventType.ETMessage, , "File not found: " & UD.fileName)
            RaiseTLEvent(TLEventType.ETOperationComplete, , "Upgrade operation failed to complete!", New CompleteStatus(1, False))
            Return
        End If

        ' The redirector maps the file's bare name to its full path, which is why the download URL
        ' ends in fi.Name.
        Dim httpRedirector As New CLWebServer.HTTPRedirector("")
        httpRedirector.Add(fi.Name, fi.FullName, False)

        For Each p As PlayerObj In players
            Dim serverIP As String = ""
            If UD.bAutoDetectServerIP Then
                ' AutoDetectServerIP fills serverIP for this player's address; if detection fails,
                ' the player is marked bad and skipped.
                If Not AutoDetectServerIP(p.IPAddress, serverIP) Then
                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to detect HTTP server IP" & vbCrLf)
                    procPlayersBad.Add(p)
                    Continue For
                End If
            Else
                serverIP = UD.serverIP
            End If

            Dim serverIPPort As String = "http://" & serverIP & ":" & UD.serverPort
            If IsCanceled() Then
                Dim SR As CompleteStatus = New CompleteStatus(1, True)
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, SR)
                Return
            End If

            ' StartHttpServer is called again for every player that reaches this point, and this
            ' method never stops the server, so callers must stop it.
            StartHttpServer(httpRedirector, UD.serverPort)

            Dim sURL As String = serverIPPort & "/" & fi.Name
            Dim result As SNMPResult
            If UD.IsFirmware Then
                ' firmwareUpgradeAddress   download address of new firmware
                result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.firmwareUpgradeAddress.0"), p.IPAddress, 161, "public", sURL, PlayerMP7XX.ISNMPCommander.Type.octetString)
                If result.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set firmwareUpgradeAddress")
                    procPlayersBad.Add(p)
                    Continue For
                Else
                    RaiseTLEvent(TLEventType.ETMessage, p, "Started firmware download")
                End If
            Else
                ' softwareUpgradeAddress   download address of new system
                result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.softwareUpgradeAddress.0"), p.IPAddress, 161, "public", sURL, PlayerMP7XX.ISNMPCommander.Type.octetString)
                If result.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set softwareUpgradeAddress")
                    procPlayersBad.Add(p)
                    Continue For
                Else
                    RaiseTLEvent(TLEventType.ETMessage, p, "Started software download")
                End If
            End If

            ' A False caused by cancellation ends the whole operation after a 2-second pause; any
            ' other False marks the player bad.
            If WaitFirmwareBurning(p) Then
                procPlayersOK.Add(p)
            Else
                If IsCanceled() Then
                    Thread.Sleep(2000)
                    RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                    Return
                Else
                    RaiseTLEvent(TLEventType.ETError, p, "Firmware/software download failed, " & fi.Name)
                    procPlayersBad.Add(p)
                End If
            End If
            If IsCanceled() Then
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                Return
            End If
        Next

        ' Pending players are polled until none remain. Removing a player during the For Each
        ' would break the enumeration, so each removal jumps to doneCheck, which leaves the
        ' enumeration and restarts it over the shortened list through the outer Loop While.
        Do
            For Each p As PlayerObj In procPlayersOK
                ' The delay before each poll shrinks as more players are pending. With 1 player it
                ' is 10000 ms, with 4 it is 10000 - 3*1000 = 7000 ms, with 9 it is 2000 ms, and
                ' from 10 players on it stays at 1000 ms.
                If procPlayersOK.Count >= 10 Then
                    Thread.Sleep(1000)
                Else
                    Thread.Sleep(10000 - ((procPlayersOK.Count - 1) * 1000))
                End If
                ' Only SNMP errors repeat this inner loop: after three failures with 5-second
                ' pauses, the player is marked bad. Any reply, readable or not, leaves bCheck
                ' False and exits after one read.
                Dim ncnt As Integer = 3
                Dim bCheck As Boolean = False
                Do
                    bCheck = False
                    Dim result As SNMPResult = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.transferControl.0"), p.IPAddress, 161, "public")
                    If result.snmpError = False Then
                        ' A String passed to Char.IsDigit is converted to its first character, so
                        ' only that character is tested.
                        If Char.IsDigit(result.resultMessage) = False Then
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...")
                            Continue Do
                        End If
                        Dim nCode As Integer = Convert.ToInt32(result.resultMessage)
                        ' Code 240 moves the player to procPlayersSuc and codes 245 to 251 move it
                        ' to procPlayersBad. Codes 242 to 244 and any other code leave it pending
                        ' for another pass.
                        Select Case nCode
                            Case 240
                                RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software upgrade complete")
                                procPlayersOK.Remove(p)
                                procPlayersSuc.Add(p)
                                GoTo doneCheck
                            Case 242
                                RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 1)")
                            Case 243
                                RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 2)")
                            Case 244
                                RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 3)")
                            Case 245, 246, 247, 248, 249, 250, 251
                                RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software error")
                                procPlayersOK.Remove(p)
                                procPlayersBad.Add(p)
                                GoTo doneCheck
                            Case Else
                                RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unknown error: " & nCode)
                        End Select
                    Else
                        ncnt -= 1
                        If ncnt = 0 Then
                            RaiseTLEvent(TLEventType.ETMessage, p, "Communication Error")
                            procPlayersOK.Remove(p)
                            procPlayersBad.Add(p)
                            GoTo doneCheck
                        End If
                        Thread.Sleep(5000)
                        bCheck = True
                        Continue Do
                    End If
                Loop While bCheck
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                    Return
                End If
            Next
doneCheck:
        Loop While procPlayersOK.Count <> 0

        ' nErrCount counts players that failed in either phase; a failed reboot below raises an
        ' error event but does not add to it.
        For Each p As PlayerObj In procPlayersBad
            RaiseTLEvent(TLEventType.ETMessage, p, "ERROR! firmware/software upgrade failed")
            nErrCount += 1
        Next
        For Each p As PlayerObj In procPlayersSuc
            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software upgrade successful")
        Next
        For Each p As PlayerObj In procPlayersSuc
            ' A reboot is requested only for players that reported status 240.
            Dim result As SNMPResult = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.rebootSystem.0"), p.IPAddress, 161, "public", "1", PlayerMP7XX.ISNMPCommander.Type.integer)
            If result.snmpError = False Then
                RaiseTLEvent(TLEventType.ETMessage, p, "Rebooted unit")
            Else
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set rebootSystem")
            End If
        Next

        If nErrCount <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, , "Firmware/software upgrade complete with errors!", New CompleteStatus(nErrCount, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, , "Firmware/software upgrade operation completed successfully", New CompleteStatus(0, False))
        End If
    End Sub

    ''' <summary>
    ''' Polls the player's transfer status every 5 seconds and returns bok. It stops when a final
    ''' status arrives, after three SNMP failures in a row, when the poll budget runs out, or on
    ''' cancellation.
    ''' </summary>
    Private Function WaitFirmwareBurning(ByVal p As PlayerObj) As Boolean
        Const msTimeout As Integer = 5000
        Dim bResponse As Boolean = False
        ' ncnt is the poll budget: each pass costs one, and the in-progress codes 255 and 241
        ' refill it to 6. For example, six replies of 0 in a row end the loop after about 30
        ' seconds with False.
        Dim ncnt As Integer = 6
        '  255=Downloading (0xFF)
        '  1=Download start (0x01)

        Dim bok As Boolean = False
        Dim statusCountError As Integer = 3
        Do
            Try
                ' Exceptions from the sleep are swallowed, so an interrupt only shortens this wait
                ' and polling continues.
                Thread.Sleep(msTimeout)
            Catch ex As ThreadInterruptedException

            Catch ex As Exception

            End Try

            Dim result As SNMPResult = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.transferControl.0"), p.IPAddress, 161, "public")
            If result.snmpError = False Then
                ' Any good reply restores the allowance of three consecutive SNMP failures.
                statusCountError = 3
                ' Only the first character is tested. An unreadable reply neither ends the wait
                ' nor refills the budget, so it still costs one poll.
                If Char.IsDigit(result.resultMessage) = False Then
                    RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...")
                Else
                    Dim nCode As Integer = Convert.ToInt32(result.resultMessage)
                    Select Case nCode
                        Case 0
                        Case 255
                            ncnt = 6
                        Case 1
                            ' Only 1, 240 and 242 to 244 make the function return True; every
                            ' other final status returns False.
                            bok = True
                            bResponse = True
                        Case 2
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Download canceled")
                            bResponse = True
                        Case 128
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: No server")
                            bResponse = True
                        Case 129
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Network error")
                            bResponse = True
                        Case 130
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: File error")
                            bResponse = True
                        Case 131
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Image too large")
                            bResponse = True
                        Case 240
                            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software successful")
                            bResponse = True
                            bok = True
                        Case 241
                            ncnt = 6
                        Case 242
                            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 1)")
                            bResponse = True
                            bok = True
                        Case 243
                            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 2)")
                            bResponse = True
                            bok = True
                        Case 244
                            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 3)")
                            bResponse = True
                            bok = True
                        Case 245, 246, 247, 248, 249, 250, 251
                            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software Error")
                            bResponse = True
                        Case Else
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unknown error: " & nCode)
                            bResponse = True
                    End Select
                End If
            Else
                statusCountError -= 1
                If statusCountError = 0 Then
                    bResponse = True
                End If
            End If
            ' On cancellation bok is returned as it stands, which is True if this same poll
            ' reported a passing status.
            If IsCanceled() Then
                Return bok
            End If
            ' The Loop While test parses as (bResponse = False) And ncnt. True converts to -1,
            ' whose bitwise And with ncnt yields ncnt, so the loop continues only while no final
            ' status was seen and ncnt is non-zero.
            ncnt -= 1
        Loop While bResponse = False And ncnt

        Return bok
    End Function

    ''' <summary>
    ''' Renders sImageText in white 24-pixel bold Arial at the top-left of an 800 by 600 black
    ''' bitmap and returns it. The caller owns the bitmap and must dispose it, and text larger than
    ''' the canvas is clipped.
    ''' </summary>
    Private Function CreateBitmapImage(ByVal sImageText As String) As Bitmap
        Dim objBitmap As New Bitmap(1, 1)
        Dim objFont As New Font("Arial", 24, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim objGraphics As Graphics = Graphics.FromImage(objBitmap)
        Dim intWidth As Integer = CInt(objGraphics.MeasureString(sImageText, objFont).Width)
        Dim intHeight As Integer = CInt(objGraphics.MeasureString(sImageText, objFont).Height)
        objGraphics.Dispose()
        Dim objTempBitmap As Bitmap = objBitmap
        ' The 1 by 1 bitmap is scaled into a new 800 by 600 one that Clear then fully overwrites,
        ' so its pixels do not matter; the small bitmap is disposed right after.
        objBitmap = New Bitmap(objBitmap, 800, 600)
        objTempBitmap.Dispose()
        objGraphics = Graphics.FromImage(objBitmap)

        objGraphics.Clear(Color.Black)

        objGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        objGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        Dim objBrush As New SolidBrush(Color.White)
        objGraphics.DrawString(sImageText, objFont, objBrush, 0, 0)
        objGraphics.Flush()
        objBrush.Dispose()
        objGraphics.Dispose()
        objFont.Dispose()
        Return objBitmap
    End Function

    ''' <summary>
    ''' Deletes info.jpg from each player with two SNMP writes: fileTypeIndex set to 2, then
    ''' deleteMediaFile with the file name. A failure on either write marks the player bad and skips
    ''' it, and the reported error count is the number of bad players.
    ''' </summary>
    Private Sub RunDeleteInformationScreen(ByVal players As List(Of PlayerObj))
        Dim procPlayersBad As New List(Of PlayerObj)
        Dim procPlayersOK As New List(Of PlayerObj)

        Dim httpRedirector As New CLWebServer.HTTPRedirector("")
        Dim nErrCount As Integer = 0

        Dim fi As IO.FileInfo
        Dim file_name As String = System.Windows.Forms.Application.UserAppDataPath & "\info.jpg"
        fi = New IO.FileInfo(file_name)
        httpRedirector.Add(fi.Name, fi.FullName, False)

        For Each p As PlayerObj In players
            Dim result As SNMPResult = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.fileTypeIndex.0"), p.IPAddress, 161, "public", "2", PlayerMP7XX.ISNMPCommander.Type.integer)
            If result.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: fileTypeIndex command failed" & vbCrLf)
                procPlayersBad.Add(p)
                Continue For
            End If

            result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.deleteMediaFile.0"), p.IPAddress, 161, "public", "info.jpg", PlayerMP7XX.ISNMPCommander.Type.octetString)
            If result.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: deleteMediaFile command failed" & vbCrLf)
                procPlayersBad.Add(p)
                Continue For
            Else
                procPlayersOK.Add(p)
            End If

            ' The cancel check runs only after a player's delete succeeded, because both failure
            ' paths continue past it. On cancel, no per-player summary is reported.
            If IsCanceled() Then
                Dim SR As CompleteStatus = New CompleteStatus(1, True)
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, SR)
                Return
            End If
        Next

        For Each p As PlayerObj In procPlayersBad
            RaiseTLEvent(TLEventType.ETMessage, p, "ERROR! failed to delete info screen image")
            nErrCount += 1
        Next
        For Each p As PlayerObj In procPlayersOK
            RaiseTLEvent(TLEventType.ETMessage, p, "Info screen deleted")
        Next

        nErrCount = procPlayersBad.Count
        If nErrCount <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, , "Removal of info screens complete with errors!", New CompleteStatus(nErrCount, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, , "Removal of info screens completed successfully", New CompleteStatus(0, False))
        End If

    End Sub

End Class
