Imports System.Threading.Interlocked
Imports System.Threading
Imports CLWebServer
Imports LumiSoft.Net.FTP
Imports LumiSoft.Net.FTP.Client
Imports OS = System.IO
Imports PlayerMP7XX
Imports LumiSoft.Net.FTP.Server
Imports System.Timers
Imports TorriLix
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core

Partial Public Class TNETLoader

    ''' <summary>
    ''' Maps a numeric resolution index to a pixel size. It starts from 1920x1080, so any index
    ''' without a Case (negative, or above 68) returns that size unchanged. Many indices share a
    ''' size: 6, 7, 8, 9 and 19 all give 1920x1080, and 11, 12 and 17 all give 854x480. A Size
    ''' therefore cannot be turned back into one index.
    ''' </summary>
    Private Function ConvertResToXY(ByVal res As Integer) As System.Drawing.Size
        Dim tempres As New System.Drawing.Size(1920, 1080) '1080P default
        Select Case res
            Case 0
                tempres.Width = 1600 : tempres.Height = 1200
            Case 1
                tempres.Width = 1360 : tempres.Height = 768
            Case 2
                tempres.Width = 1280 : tempres.Height = 1024
            Case 3
                tempres.Width = 1280 : tempres.Height = 768
            Case 4
                tempres.Width = 1024 : tempres.Height = 768
            Case 5
                tempres.Width = 800 : tempres.Height = 600
            Case 6
                tempres.Width = 1920 : tempres.Height = 1080
            Case 7
                tempres.Width = 1920 : tempres.Height = 1080
            Case 8
                tempres.Width = 1920 : tempres.Height = 1080
            Case 9
                tempres.Width = 1920 : tempres.Height = 1080
            Case 10
                tempres.Width = 1280 : tempres.Height = 720
            Case 11
                tempres.Width = 854 : tempres.Height = 480 ' 16:9 
            Case 12
                tempres.Width = 854 : tempres.Height = 480 ' 16:9 
            Case 13
                tempres.Width = 1280 : tempres.Height = 720
            Case 14
                tempres.Width = 720 : tempres.Height = 576
            Case 15
                tempres.Width = 640 : tempres.Height = 480
            Case 16
                tempres.Width = 640 : tempres.Height = 480
            Case 17
                tempres.Width = 854 : tempres.Height = 480 ' 16:9 
            Case 18
                tempres.Width = 1280 : tempres.Height = 720
            Case 19
                tempres.Width = 1920 : tempres.Height = 1080
            Case 20
                tempres.Width = 800 : tempres.Height = 600
            Case 21
                tempres.Width = 1024 : tempres.Height = 768
            Case 22
                tempres.Width = 1280 : tempres.Height = 768
            Case 23
                tempres.Width = 1280 : tempres.Height = 1024
            Case 24
                tempres.Width = 1360 : tempres.Height = 768
            Case 25
                tempres.Width = 1600 : tempres.Height = 1200
            Case 26
                tempres.Width = 2880 : tempres.Height = 240
            Case 27
                tempres.Width = 1440 : tempres.Height = 480
            Case 28
                tempres.Width = 1440 : tempres.Height = 480
            Case 29
                tempres.Width = 1920 : tempres.Height = 1080
            Case 30
                tempres.Width = 720 : tempres.Height = 288
            Case 31
                tempres.Width = 2880 : tempres.Height = 576
            Case 32
                tempres.Width = 2880 : tempres.Height = 288
            Case 33
                tempres.Width = 1440 : tempres.Height = 576
            Case 34
                tempres.Width = 1920 : tempres.Height = 1080
            Case 35
                tempres.Width = 1920 : tempres.Height = 1080
            Case 36
                tempres.Width = 1920 : tempres.Height = 1080
            Case 37
                tempres.Width = 1920 : tempres.Height = 1080
            Case 38
                tempres.Width = 1920 : tempres.Height = 1080
            Case 39
                tempres.Width = 1920 : tempres.Height = 1080
            Case 40
                tempres.Width = 2880 : tempres.Height = 480
            Case 41
                tempres.Width = 2880 : tempres.Height = 480
            Case 42
                tempres.Width = 2880 : tempres.Height = 576
            Case 43
                tempres.Width = 1920 : tempres.Height = 1080
            Case 44
                tempres.Width = 1920 : tempres.Height = 1080
            Case 45
                tempres.Width = 1280 : tempres.Height = 720
            Case 46
                tempres.Width = 720 : tempres.Height = 576
            Case 47
                tempres.Width = 720 : tempres.Height = 576
            Case 48
                tempres.Width = 1920 : tempres.Height = 1080
            Case 49
                tempres.Width = 1920 : tempres.Height = 1080
            Case 50
                tempres.Width = 1920 : tempres.Height = 1080
            Case 51
                tempres.Width = 1920 : tempres.Height = 1080
            Case 52
                tempres.Width = 1280 : tempres.Height = 720
            Case 53
                tempres.Width = 854 : tempres.Height = 480 ' 16:9
            Case 54
                tempres.Width = 854 : tempres.Height = 480 ' 16:9
            Case 55
                tempres.Width = 1280 : tempres.Height = 720
            Case 56
                tempres.Width = 1280 : tempres.Height = 720
            Case 57
                tempres.Width = 854 : tempres.Height = 480 ' 16:9
            Case 58
                tempres.Width = 854 : tempres.Height = 480 ' 16:9
            Case 59
                tempres.Width = 854 : tempres.Height = 480 ' 16:9
            Case 60
                tempres.Width = 1920 : tempres.Height = 1080
            Case 61
                tempres.Width = 1920 : tempres.Height = 1080
            Case 62
                tempres.Width = 1280 : tempres.Height = 720
            Case 63
                tempres.Width = 720 : tempres.Height = 576
            Case 64
                tempres.Width = 720 : tempres.Height = 288
            Case 65
                tempres.Width = 2880 : tempres.Height = 576
            Case 66
                tempres.Width = 2880 : tempres.Height = 288
            Case 67
                tempres.Width = 1440 : tempres.Height = 576
            Case 68
                tempres.Width = 640 : tempres.Height = 480
        End Select
        ' Size is a structure, so the caller gets its own copy of the width and height set above.
        Return tempres
    End Function

#Region "run_upload_files"

    ''' <summary>
    ''' Has one player push each listed file to this machine. For each item it sends the player an
    ''' SNMP ftpPut command that names the file and this host's FTP address. The player then stores
    ''' the file through FtP_Server1 into obj.uploadPath. Files go one at a time: enable the server,
    ''' send the command, poll m_FTPUploadState until the FTP handlers mark the file done, then
    ''' disable the server.
    ''' </summary>
    Private Sub run_upload_files(ByVal obj As args_upload_files)
        Dim errorList As New List(Of String)
        Dim p As PlayerObj = obj.player
        Dim serverIP As String = ""
        If obj.bAutoDetectServerIP Then
            'attempt to detect
            If Not AutoDetectServerIP(p.IPAddress, _
                                      serverIP) Then
                ' Auto-detection failing happens before the timer or server is touched, so exiting
                ' here needs no cleanup. errorList is still empty when it is passed.
                RaiseTLErrorEvent(obj.player, "ERROR: Failed to detect FTP server IP", _
                                  errorList)
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Failed to detect FTP server IP" _
                             & vbNewLine, New CompleteStatus(1, True))
                Exit Sub
            End If
        Else
            'take server end point passed
            serverIP = obj.ServerIP
        End If


        ' The same serverIP is both the FTP server's bind address and the address given to the
        ' player. No path is added, because the file name travels as its own field of the command.
        Dim FTPRemoteRoot As String = "ftp://" + serverIP
        ' m_FtpRoot is the directory that every FtP_Server1 handler resolves names against through
        ' ResolveFtpPath. It must be set before the server is first enabled inside the loop.
        m_FtpRoot = obj.uploadPath

        'Start the ftp server
        FtP_Server1.IpAddress = serverIP
        ' ftpPlayer is the only address OnValidateIP admits, and it is the player named in
        ' OnUploadProgrss messages.
        ftpPlayer = obj.player


        ' The 5000 given here is replaced by the 3000 below before the timer runs, so Elapsed
        ' fires every three seconds. Each tick only sets ProgressTimerElapsed, which throttles
        ' OnUploadProgrss messages.
        Dim ProgressTimerWatchDog As New System.Timers.Timer(5000)

        'Start new timer for notify progress
        ProgressTimerWatchDog.Interval = 3000
        ' Setting Enabled to True already starts a System.Timers.Timer, so the later Start call
        ' changes nothing. Any tick before the handler is attached is simply lost.
        ProgressTimerWatchDog.Enabled = True
        AddHandler ProgressTimerWatchDog.Elapsed, _
                               AddressOf Me.TimerHandler
        ProgressTimerWatchDog.Start()

        ' Overall progress uses 100 points per list item; for example, three items give a maximum
        ' of 300. OnUploadProgrss reports m_FTPFileCount*100 plus the current file's percent
        ' against this maximum. Items the loop skips for lacking a command still count here.
        m_FTPMaxProgress = obj.FilesToUpload.List.Count * 100
        m_FTPFileCount = 0

        For Each z As SmartFileItem In obj.FilesToUpload.List

            ' The Tag is read as the file type, and the Select builds "TYPE,name,root". For
            ' example, a Picture item named logo.png gives "PICTURE,logo.png," followed by
            ' FTPRemoteRoot.
            Dim mp500ft As ExistingListObj.MP500FileTypes = z.Tag
            Dim uploadCommand As String = ""

            Select Case mp500ft
                Case ExistingListObj.MP500FileTypes.Video
                    'upload video
                    uploadCommand = "VIDEO," + z.Name + "," + FTPRemoteRoot
                Case ExistingListObj.MP500FileTypes.Audio
                    uploadCommand = "AUDIO," + z.Name + "," + FTPRemoteRoot
                Case ExistingListObj.MP500FileTypes.Picture
                    uploadCommand = "PICTURE," + z.Name + "," + FTPRemoteRoot
                Case ExistingListObj.MP500FileTypes.Playlist
                    uploadCommand = "PLAYLIST," + z.Name + "," + FTPRemoteRoot
                Case ExistingListObj.MP500FileTypes.Browser
                    uploadCommand = "BROWSER," + z.Name + "," + FTPRemoteRoot

            End Select

            ' An item whose tag matches no case leaves uploadCommand empty and is skipped with no
            ' message or error.
            If uploadCommand <> "" Then
                ' The server runs only while one file is in transfer. Every exit path inside the
                ' loop turns it off again.
                FtP_Server1.Enabled = True

                RaiseTLEvent(TLEventType.ETMessage, obj.player, "Uploading " & z.Name & " ...")
                ' The command is an SNMP set on the ftpPut OID, at port 161 with community
                ' "public". A failure ends the whole operation, so later files are not tried.
                If Me.Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix & ".media.ftpPut.0", obj.player.IPAddress, 161, "public", uploadCommand).snmpError Then
                    ProgressTimerWatchDog.Close()
                    FtP_Server1.Enabled = False
                    RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Communication error, upload command failed" _
                                 & vbNewLine, New CompleteStatus(1, True))
                    Exit Sub
                End If

                ' The state is reset to waiting after the command for each file. OnStoreFile then
                ' moves it to in-progress, and OnUploadProgrss moves it to complete or
                ' complete-with-error. These writes come from server threads, which is why the
                ' state is exchanged and read through Interlocked.
                m_FTPUploadState = FTPUploadStates.FTPWaiting 'for wait/notify pattern

                Dim uploadState As FTPUploadStates = m_FTPUploadState
                ' This expected size is the divisor OnUploadProgrss uses to work out this file's
                ' percentage.
                m_TotalBytesThisFile = z.Size

                ' The loop polls every two seconds and has no time limit. It ends only on a
                ' complete state, an error state or cancellation. The waiting and in-progress
                ' cases are empty because they only mean "keep polling".
                While True
                    uploadState = Read(m_FTPUploadState)
                    Select Case uploadState
                        Case FTPUploadStates.FTPWaiting
                        Case FTPUploadStates.FTPUploadInProgress
                        Case FTPUploadStates.FTPUploadComplete
                            RaiseTLEvent(TLEventType.ETMessage, obj.player, "Upload complete for " & z.Name)
                            System.Threading.Thread.Sleep(4000) 'sleep just a bit longer here to help prevent file locks later
                            Exit While
                        Case FTPUploadStates.FTPUploadCompleteWithError
                            ProgressTimerWatchDog.Close()
                            System.Threading.Thread.Sleep(4000) 'sleep just a bit longer here to help prevent file locks later
                            FtP_Server1.Enabled = False
                            RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Error uploading file" & z.Name _
                                         & vbNewLine, New CompleteStatus(1, True))
                            Exit Sub
                    End Select
                    ' Cancellation is checked after the state in each pass. It therefore takes
                    ' effect within about two seconds, and a completion seen in the same pass
                    ' wins.
                    If Me.IsCanceled Then
                        ProgressTimerWatchDog.Close()
                        FtP_Server1.Enabled = False
                        RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation Canceled" _
                                     & vbNewLine, New CompleteStatus(1, True))
                        Exit Sub
                    End If
                    Thread.Sleep(2000)
                End While
                ' This line is reached only after a file has completed without error.
                FtP_Server1.Enabled = False
            End If
        Next

        ' Success passes Nothing as the player and status (0, False). The failure paths above name
        ' the player and pass (1, True).
        ProgressTimerWatchDog.Close()
        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "All uploads completed successfully", New CompleteStatus(0, False))
    End Sub

    ''' <summary>
    ''' Joins name onto m_FtpRoot and returns True only when the normalized result is the root
    ''' itself or lies inside it. name is appended directly, so it is expected to start with a
    ''' separator unless the root ends with one. Invalid names throw inside GetFullPath and give
    ''' False with fullPath Nothing.
    ''' </summary>
    Private Function ResolveFtpPath(ByVal name As String, ByRef fullPath As String) As Boolean
        Try
            Dim sep As String = OS.Path.DirectorySeparatorChar.ToString()
            ' The base gets exactly one trailing separator. Because of this, a sibling folder
            ' whose name merely starts with the root's name cannot pass the prefix test.
            Dim basePath As String = OS.Path.GetFullPath(m_FtpRoot & sep)
            If Not basePath.EndsWith(sep) Then basePath &= sep
            fullPath = OS.Path.GetFullPath(m_FtpRoot & name)
            Return (fullPath.TrimEnd(OS.Path.DirectorySeparatorChar) & sep).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch
            fullPath = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the server's DirInfo table for a listing request, with one row per entry of the
    ''' resolved directory. A path outside the root, or any exception, clears Validated.
    ''' </summary>
    Public Sub OnGetDirInfo(ByVal sender As Object, _
                      ByVal e As FileSysEntry_EventArgs) Handles FtP_Server1.GetDirInfo
        Try
            Dim dt As DataTable = e.DirInfo.Tables("DirInfo")
            Dim dirPath As String = Nothing
            If Not ResolveFtpPath(e.Name, dirPath) Then
                e.Validated = False
                Return
            End If
            'Directories
            If OS.Directory.Exists(dirPath) Then
                ' Subdirectories are listed before files. Directory rows leave Size unset.
                For Each dir As String In OS.Directory.GetDirectories(dirPath)
                    Dim dr As DataRow = dt.NewRow()
                    Dim diInfo As OS.DirectoryInfo = New OS.DirectoryInfo(dir)
                    dr("Name") = diInfo.Name
                    ' The Date column holds creation time, not last write time, for both
                    ' directories and files.
                    dr("Date") = OS.Directory.GetCreationTime(dir)
                    dr("IsDirectory") = True
                    dt.Rows.Add(dr)
                Next
                'Files
                For Each file As String In OS.Directory.GetFiles(dirPath)
                    Dim dr As DataRow = dt.NewRow()
                    dr("Name") = OS.Path.GetFileName(file)
                    dr("Date") = OS.File.GetCreationTime(file)
                    dr("Size") = (New OS.FileInfo(file)).Length
                    dr("IsDirectory") = False
                    dt.Rows.Add(dr)
                Next
            End If
        Catch
            e.Validated = False
        End Try
    End Sub

    ''' <summary>
    ''' The comparison is a plain string match against ftpPlayer, which run_upload_files sets before
    ''' the server is enabled.
    ''' </summary>
    Public Sub OnValidateIP(ByVal sender As Object, _
                             ByVal e As LumiSoft.Net.ValidateIP_EventArgs) Handles FtP_Server1.ValidateIPAddress
        ' Only the player that was told to upload may connect.
        e.Validated = (e.RemoteEndPoint.Address.ToString() = ftpPlayer.IPAddress)
    End Sub

    ''' <summary>
    ''' Gives the server a read stream for a download. A missing file leaves FileStream unset and
    ''' Validated as it was.
    ''' </summary>
    Public Sub OnGetFile(ByVal sender As Object, ByVal _
                          e As FileSysEntry_EventArgs) Handles FtP_Server1.GetFile
        Try
            Dim filePath As String = Nothing
            If Not ResolveFtpPath(e.Name, filePath) Then
                e.Validated = False
                Return
            End If
            If OS.File.Exists(filePath) Then
                e.FileStream = OS.File.OpenRead(filePath)
            End If
        Catch
            e.Validated = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens the target for an incoming upload and marks the shared state as in-progress. That is
    ''' the signal run_upload_files polls for after sending its command. Paths outside the root, or
    ''' failures while opening, clear Validated.
    ''' </summary>
    Public Sub OnStoreFile(ByVal sender As Object, ByVal _
                            e As FileSysEntry_EventArgs) Handles FtP_Server1.StoreFile
        Try
            Dim filePath As String = Nothing
            If Not ResolveFtpPath(e.Name, filePath) Then
                e.Validated = False
                Return
            End If
            ' An existing file is deleted and created again, so an upload always replaces the old
            ' content entirely rather than adding to it.
            If Not OS.File.Exists(filePath) Then
                e.FileStream = OS.File.Create(filePath)
            Else
                OS.File.Delete(filePath)
                e.FileStream = OS.File.Create(filePath)
            End If
            'set this for process event state change
            Exchange(m_FTPUploadState, FTPUploadStates.FTPUploadInProgress)
        Catch
            e.Validated = False
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the handlers above, this one has no Try. An exception from Delete therefore passes
    ''' back to the server code that raised the event.
    ''' </summary>
    Public Sub OnDeleteFile(ByVal sender As Object, ByVal _
                             e As FileSysEntry_EventArgs) Handles FtP_Server1.DeleteFile
        Dim filePath As String = Nothing
        If ResolveFtpPath(e.Name, filePath) AndAlso OS.File.Exists(filePath) Then
            OS.File.Delete(filePath)
        Else
            e.Validated = False
        End If
    End Sub

    ''' <summary>
    ''' This handler only ever clears Validated. For a directory that exists inside the root, it
    ''' leaves the flag as the server set it.
    ''' </summary>
    Public Sub OnDirExists(ByVal sender As Object, ByVal _
                            e As FileSysEntry_EventArgs) Handles FtP_Server1.DirExists
        Dim dirPath As String = Nothing
        If Not ResolveFtpPath(e.Name, dirPath) OrElse Not OS.Directory.Exists(dirPath) Then
            e.Validated = False
        End If
    End Sub

    ''' <summary>
    ''' Every user name and password is accepted. Which hosts may connect is decided by
    ''' OnValidateIP, and which paths they reach is decided by ResolveFtpPath.
    ''' </summary>
    Public Sub OnAuthUser(ByVal sender As Object, ByVal _
                      e As AuthUser_EventArgs) Handles FtP_Server1.AuthUser
        e.Validated = True
    End Sub

    ''' <summary>
    ''' Turns the server's byte counts into messages and overall progress, and records the final
    ''' state of each file. It runs on server threads while run_upload_files polls from its own
    ''' thread.
    ''' </summary>
    Public Sub OnUploadProgrss(ByVal sender As Object, _
         ByVal e As UploadProgress_EventArgs) Handles FtP_Server1.UploadProgress
        ' Exchange returns the old flag and clears it in one step. A message is therefore sent at
        ' most once per three-second timer tick, plus once at completion, however often the server
        ' reports bytes.
        If Exchange(ProgressTimerElapsed, False) OrElse e.Complete Then
            ProgressTimerElapsed = False
            'convert bytes uploaded to a human readable string
            Dim BytesUploadedToHRS As String = Utilities.FormatBigNumber(e.BytesUploaded)

            RaiseTLEvent(TLEventType.ETMessage, ftpPlayer, _
                         "Uploading " & e.FileName & " ... " & BytesUploadedToHRS)

            'calculate percentage for payman notification (since we can't notify by bytes uploaded)
            If e.Complete Then
                'this code ensures progress hits 100 before complete (when filesize of last file allows net to complete
                'faster than our notification timer. Basically, if payman sends next file download command before progress
                'reaches 100% download for the player will fail.
                RaiseET_command_progress((m_FTPFileCount * 100) + 100, m_FTPMaxProgress)
                ' The count advances only after the 100 for this file has been reported. It
                ' advances on an errored completion as well.
                Interlocked.Increment(m_FTPFileCount)

            Else
                ' The fraction still to send is turned into a percent done. For example, a
                ' 1000-byte file with 250 bytes sent leaves 0.75, which gives 25. As the second of
                ' three files (count 1), that reports 125 of 300. Convert.ToInt16 rounds half to
                ' even.
                Dim tempFileProgress As Double = Convert.ToDouble(m_TotalBytesThisFile - e.BytesUploaded) / _
                                          Convert.ToDouble(m_TotalBytesThisFile)
                Dim currentFileProgress As Int32 = 100 - (Convert.ToInt16(tempFileProgress * 100))
                ' The clamp keeps one file's share within 0 to 100. This matters when the bytes
                ' received exceed the listed size, which would otherwise push the percent above
                ' 100.
                If currentFileProgress > 100 Then
                    currentFileProgress = 100
                ElseIf currentFileProgress < 0 Then
                    currentFileProgress = 0
                End If
                RaiseET_command_progress((m_FTPFileCount * 100) + currentFileProgress, m_FTPMaxProgress)
            End If

        End If

        ' The state is written after the progress event, so run_upload_files cannot move to the
        ' next file before this file's final progress has been raised.
        If e.Complete Then
            If e.Error Then
                Exchange(m_FTPUploadState, FTPUploadStates.FTPUploadCompleteWithError)
            Else
                Exchange(m_FTPUploadState, FTPUploadStates.FTPUploadComplete)
            End If
        End If

    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so the flag is set with
    ''' Exchange, matching the atomic read-and-clear in OnUploadProgrss.
    ''' </summary>
    Private Sub TimerHandler(ByVal sender As Object, _
               ByVal e As ElapsedEventArgs)
        Exchange(ProgressTimerElapsed, True)
    End Sub

    ''' <summary>
    ''' Serves one splash file over HTTP and tells the player by SNMP to download it, then waits in
    ''' WaitTransfer for the result. Each failure path raises an error and an ETOperationComplete,
    ''' then returns False. Success raises only a message and returns True.
    ''' </summary>
    Private Function InternalRunLoadSpash(ByVal cfg As loadSPLASH) As Boolean
        'Create a simple http server with redirection using CLWebserver
        Dim player As PlayerObj = cfg.player
        Dim splashObjWebServer As New CLWebServer.HTTPRedirector("")
        Dim errorCount As Integer = 0
        Dim err As String = ""

        Dim splashFileName As String = OS.Path.GetFileName(cfg.splashFile)
        ' The file is published under its bare name, so the URL built below ends in that name and
        ' never in the local directory.
        splashObjWebServer.Add(splashFileName, cfg.splashFile, False)

        Dim snmpI7X As ISNMPCommander = Commander.SNMP
        Dim player_address As String = ""
        If cfg.bAutoDetectServerIP Then
            'attempt to detect
            If Not AutoDetectServerIP(player.IPAddress, _
                                      player_address) Then
                ' *** EVENT add some error to the event notification queue
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to detect HTTP server IP" _
                             & vbNewLine)
                errorCount = 1
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load splash screen failed!", _
                    New CompleteStatus(errorCount, False))
                Return False
            End If
        Else
            'take server end point passed
            player_address = cfg.serverIP
        End If

        ' The URL carries the server address and cfg.serverPort. The same port is passed to
        ' StartHttpServer, so the player's request reaches the server started below.
        Dim uploadUpdateUrl As String = "http://" + player_address + ":" & cfg.serverPort

        ' Cancellation is checked only here, before the server starts. Unlike the other failures,
        ' it names the player and passes (1, True).
        If (Me.IsCanceled()) Then
            Dim cstatus = New CompleteStatus(1, True)
            RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbNewLine, cstatus)
            Return False
        End If

        StartHttpServer(splashObjWebServer, cfg.serverPort)

        Dim http_filename As String = uploadUpdateUrl + "/" + splashFileName
        ' The command is the passcode, then the literal downloadsplash, then the full URL,
        ' separated by semicolons.
        Dim command As String = cfg.splash_passcode + ";downloadsplash;" + http_filename

        ' The command goes to the system.80 OID at port 161 with community "public"; an SNMP error
        ' ends the operation before any wait.
        If snmpI7X.SNMPSet(AppConfiguration.OIDPrefix + ".system.80.0", player.IPAddress, _
                           161, "public", command).snmpError Then
            RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set system command" & vbNewLine)
            errorCount = 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load splash screen failed!", _
                New CompleteStatus(errorCount, False))
            Return False
        End If
        ' errorCount is still 0 when this point is reached, so a failed transfer reports a count
        ' of 1.
        If WaitTransfer(player, err) Then
            RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for splash screen")
        Else
            RaiseTLEvent(TLEventType.ETError, player, "Download failed for load splash screen")
            errorCount = errorCount + 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load splash screen failed!", _
                New CompleteStatus(errorCount, False))
            Return False
        End If
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Reads one player's modulator state. On success, the detailed ET_get_modulator event has
    ''' already been raised inside internal_modulator_status, so only the completion is raised here.
    ''' </summary>
    Private Sub run_get_modulator(ByVal obj As args_get_modulator)
        Dim player As PlayerObj = obj.player
        Dim errmsg As String = ""
        If (Not internal_modulator_status(player, errmsg)) Then
            RaiseTLEvent(TLEventType.ETError, player, errmsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get modulator settings failed!", _
                New CompleteStatus(1, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get modulator settings completed successfully", _
                   New CompleteStatus(0, False))
        End If
    End Sub

    ''' <summary>
    ''' Builds an ed_get_modulator from up to three SNMP reads (presence, channel, output control)
    ''' and raises it with a summary text. It returns False only when a read fails or the channel is
    ''' not a number. An absent modulator still returns True.
    ''' </summary>
    Private Function internal_modulator_status(ByVal p As PlayerObj, ByRef errmsg As String) As Boolean
        Dim ed As New ed_get_modulator
        ed.modulatorChannel = 0
        ed.modulatorEnabled = False
        ed.modulatorPresent = False
        ed.outputControl = 0

        RaiseTLEvent(TLEventType.ETMessage, p, "Getting modulator information for " + p.PlayerName + "(" + p.IPAddress + ") ...")
        Dim r As SNMPResult = Me.Commander.SNMP.SNMPGet(AppConfiguration.OIDPrefix + ".system.modulatorPresence.0", p.IPAddress, 161, "public")
        If r.snmpError Then
            ' A "Result not found" error is read as "no modulator" rather than a failure. The flag
            ' then stays False, and the method goes on to report "Not present".
            If Not r.resultMessage.Contains("Result not found") Then
                errmsg = "Failed to detect modulator presence, " + r.resultMessage
                Return False
            End If
            
        Else
            Dim presentCode As Integer = 0
            ' A presence value that is not a number parses to 0 and counts as absent.
            Integer.TryParse(r.resultMessage, presentCode)
            If presentCode <> 0 Then ed.modulatorPresent = True
        End If
        If ed.modulatorPresent Then
            r = Me.Commander.SNMP.SNMPGet(AppConfiguration.OIDPrefix + ".system.modulatorChannel.0", p.IPAddress, 161, "public")
            If r.snmpError Then
                errmsg = "Failed to get modulator channel, " + r.resultMessage
                Return False
            Else
                Dim channel As Integer = -1
                ' A channel of 0 means disabled, and the output control is not read. For any other
                ' channel, the output control decides whether the modulator is enabled.
                If Integer.TryParse(r.resultMessage, channel) Then
                    '0=disabled,other=channel,
                    If channel = 0 Then
                        ed.modulatorChannel = channel
                        ed.modulatorEnabled = False

                    Else
                        ed.modulatorChannel = channel
                        r = Me.Commander.SNMP.SNMPGet(AppConfiguration.OIDPrefix + ".system.modulatorOutputControl.0", p.IPAddress, 161, "public")
                        If r.snmpError Then
                            errmsg = "Failed to get modulator output control, " + r.resultMessage
                            Return False
                        End If

                        '0 = enabled, 1=disable
                        Dim outputControl As Integer = -1
                        ' Integer.TryParse sets the result to 0 when it fails, so the -1 above is
                        ' lost. An unreadable output-control value therefore counts as enabled.
                        Integer.TryParse(r.resultMessage, outputControl)
                        ed.outputControl = outputControl
                        If outputControl = 0 Then ed.modulatorEnabled = True
                    End If
                Else
                    errmsg = "Invalid modulator channel, " + r.resultMessage
                    Return False
                End If
            End If

        End If

        'ok, we may have disabled, enabled status, it's highly assumed 
        'that the oids implements this logic
        'so here we check the disabled bit, the channel bit,
        'and assert that the channel actually exists for musc, we don't validate
        Dim modulator_settings As String = ""
        ' For example, presence 1, channel 5 and output control 0 give "Modulator: Enabled,
        ' Channel=5". The same values with output control 1 give "Modulator: Disabled" while
        ' keeping channel 5 in ed.
        If (Not ed.modulatorPresent) Then
            modulator_settings = "Modulator: Not present in player"
        Else
            If Not ed.modulatorEnabled Then
                modulator_settings = "Modulator: Disabled"
            Else
                modulator_settings = String.Format("Modulator: Enabled, Channel={0}", _
                                                   ed.modulatorChannel)
            End If
        End If

        ed.modulatorSettings = modulator_settings
        ' ed travels with the event, so listeners get the raw channel and output control as well
        ' as the summary text.
        RaiseTLEvent(TLEventType.ET_get_modulator, p, modulator_settings, ed)
        Return True
    End Function

    ''' <summary>
    ''' Applies one enable or disable setting to each player in turn, then saves the configuration
    ''' and reads the state back. A failed presence check ends the whole operation at once with
    ''' status 1. Players after that one are skipped, and errors already counted are not reported.
    ''' Failures while setting only count and move on to the next player.
    ''' </summary>
    Private Sub run_set_modulator(ByVal obj As args_set_modulator)
        With obj
            Dim players As List(Of PlayerObj) = .players
            Dim errCount As Integer = 0
            For Each p As PlayerObj In players
                Dim r As SNMPResult = Me.Commander.SNMP.SNMPGet( _
                                                AppConfiguration.OIDPrefix + ".system.modulatorPresence.0", _
                                                p.IPAddress, 161, "public")
                ' "Result not found" here is reported as a missing modulator, but it still fails
                ' the operation. internal_modulator_status instead treats the same reply as absent
                ' and successful.
                If r.snmpError Then
                    If (r.resultMessage.Contains("Result not found")) Then
                        RaiseTLEvent(TLEventType.ETError, p, "Modulator not present on player")
                        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set modulator settings failed!", _
                        New CompleteStatus(1, False))
                        Exit Sub
                    Else
                        RaiseTLEvent(TLEventType.ETError, p, "Failed to detect modulator presence, " + r.resultMessage)
                        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set modulator settings failed!", _
                        New CompleteStatus(1, False))
                        Exit Sub
                    End If
                End If
                ' TryParse turns a failed parse into 0, so a non-numeric presence reply is treated
                ' as "not present" despite the -1 default.
                Dim presentCode As Integer = -1
                Integer.TryParse(r.resultMessage, presentCode)
                If (presentCode = 0) Then
                    RaiseTLEvent(TLEventType.ETError, p, "Modulator not present on player")
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set modulator settings failed!", _
                    New CompleteStatus(1, False))
                    Exit Sub
                End If
                ' When enabling, the channel is written first and then output control 0. When
                ' disabling, only output control 1 is written and the channel is left as it was.
                If .bModulatorEnable Then

                    RaiseTLEvent(TLEventType.ETMessage, p, "Setting modulator for " + p.PlayerName + "(" + p.IPAddress + ") ...")
                    '0=disable,1=enable
                    r = Me.Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".system.modulatorChannel.0", p.IPAddress, 161, "public", .modulatorChannel, ISNMPCommander.Type.IntegerType)
                    ' A failed channel write skips the output-control write, the save and the
                    ' read-back for this player.
                    If r.snmpError Then
                        RaiseTLEvent(TLEventType.ETError, p, "Failed to set modulator channel, " + r.resultMessage)
                        errCount += 1
                        Continue For
                    Else
                        '0=enable,1=disable
                        r = Me.Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".system.modulatorOutputControl.0", p.IPAddress, 161, "public", 0, ISNMPCommander.Type.IntegerType)
                        ' On failure the channel has already been changed but the output stays as
                        ' it was, and the save below is skipped.
                        If r.snmpError Then
                            RaiseTLEvent(TLEventType.ETError, p, "Failed to enable modulator, " + r.resultMessage)
                            errCount += 1
                            Continue For
                        End If
                    End If

                Else
                    RaiseTLEvent(TLEventType.ETMessage, p, "Disabling modulator for " + p.PlayerName + "(" + p.IPAddress + ") ...")
                    '0=enable,1=disable
                    r = Me.Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".system.modulatorOutputControl.0", p.IPAddress, 161, "public", 1, ISNMPCommander.Type.IntegerType)
                    ' Like the enable path, a failure here skips the save and the read-back for
                    ' this player.
                    If r.snmpError Then
                        RaiseTLEvent(TLEventType.ETError, p, "Failed to disable modulator, " + r.resultMessage)
                        errCount += 1
                        Continue For
                    End If

                End If

                ' configSave is sent the string "1" with integer type, after the modulator writes
                ' succeed for this player.
                r = Me.Commander.SNMP.SNMPSet(AppConfiguration.OIDPrefix + ".system.configSave.0", p.IPAddress, 161, "public", "1", ISNMPCommander.Type.IntegerType)
                If r.snmpError Then
                    errCount += 1
                    RaiseTLEvent(TLEventType.ETError, p, "Failed to save modulator settings, " + r.resultMessage)
                Else
                    Dim internalErrMsg As String = ""
                    ' The read-back raises ET_get_modulator with the player's state as it stands
                    ' after the save. A failed read counts as one more error.
                    If (Not Me.internal_modulator_status(p, internalErrMsg)) Then
                        RaiseTLEvent(TLEventType.ETError, p, internalErrMsg)
                        errCount += 1
                    End If
                End If
            Next
            ' The final status carries the number of failed steps across all players, not the
            ' number of players that failed.
            If errCount <> 0 Then
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set modulator complete with errors", _
                             New CompleteStatus(errCount, False))
            Else
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set modulator completed successfully", _
                        New CompleteStatus(0, False))
            End If
        End With
    End Sub


End Class
