' Reports upload progress, records how a file send ended, and lets a worker block until that
' happens. It also disables the button interface on players, starts playlists on them, reads a
' player's storage devices, sets its video mode, and guesses its hardware type over SNMP, plus the
' many argument, event-data and enum types the loader's commands use. UpdateProgress,
' SendFileStart and SendFileComplete report against the shared SendFilePlayer. SendFileComplete
' must store its outcome in SendFileError and SendFileErrorMessage before it signals
' sendFileEvent, because WaitForSendFile only returns after that signal. The player commands
' report through RaiseTLEvent and always finish with one ETOperationComplete event carrying a
' CompleteStatus.
Option Strict On
Imports LayoutDesigner.MetaData
Imports System.Net.Sockets
Imports System.Xml.Schema
Imports System.Threading
Imports System.Web
Imports PlayerMP7XX
Imports System.Deployment.Application
Imports CloudUploader

Partial Public Class TNETLoader

    ''' <summary>
    ''' Signature for handlers that receive loader events; every event is wrapped in one TLEventObj.
    ''' </summary>
    Delegate Sub TLEventHandler(ByVal eo As TLEventObj)
    ''' <summary>
    ''' Signature for SNMP result callbacks: an error flag plus the result text
    ''' (SNMPCommandParms.callerHandler holds one).
    ''' </summary>
    Delegate Sub SNMPResultEventHandler(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    Public Delegate Sub IdleLoopStatusHandler(ByVal eo As TLEventObj)
    Public Delegate Sub LoaderClosed()

    ''' <summary>
    ''' Progress callback for a file send. FileComplete codes only log a message, and an error with
    ''' an empty CurrentFile logs nothing. InProgress maps OverallProgress (0 to 100) into the upper
    ''' 80 points of a 100-point bar, so the first 20 points stay for earlier steps. The return
    ''' value is False once IsCanceled reports cancellation, and True otherwise.
    ''' </summary>
    Private Function UpdateProgress(ByVal CurrentFile As String, ByVal CurrentFileProgress As Double, ByVal OverallProgress As Double, ByVal PC As XmSendFile.ProgressCode) As Boolean
        Dim keepGoing As Boolean
        If PC = XmSendFile.ProgressCode.FileCompleteNoError Then
            RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, String.Format("Upload complete for {0}", CurrentFile), Nothing)
        ElseIf PC = XmSendFile.ProgressCode.FileCompleteWithError Then
            If CurrentFile.Length <> 0 Then
                RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, String.Format("ERROR uploading {0}", CurrentFile), Nothing)
            End If
        ElseIf PC = XmSendFile.ProgressCode.InProgress Then
            Dim total As Integer = 100
            ' Scales to 80 percent and rounds to a whole number: OverallProgress 50 gives 40, sent
            ' as 60 of 100; OverallProgress 100 gives 80, sent as 100.
            Dim uploadPercent As Integer = Convert.ToInt32(Math.Round(OverallProgress * 80.0 / 100.0, 0))
            RaiseET_command_progress(20 + uploadPercent, total)
        End If
        If IsCanceled() Then
            keepGoing = False
        Else
            keepGoing = True
        End If
        Return keepGoing
    End Function

    ''' <summary>
    ''' Completion callback for a send. Stores the outcome in the shared fields first, then signals
    ''' sendFileEvent, so a thread released from WaitForSendFile already sees the result.
    ''' </summary>
    Private Sub SendFileComplete(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String)
        If Not gotError Then
            ' On success only the flag is cleared and SendFileErrorMessage keeps whatever it held
            ' before, so readers should test SendFileError first.
            SendFileError = False
        Else
            SendFileError = True
            SendFileErrorMessage = errorMessage
        End If
        sendFileEvent.Set()
    End Sub

    ''' <summary>
    ''' Blocks the calling thread with no timeout until SendFileComplete signals sendFileEvent; if
    ''' the completion callback never runs, this call never returns.
    ''' </summary>
    Private Sub WaitForSendFile()
        sendFileEvent.WaitOne()
    End Sub

    Private Sub SendFileStart(ByVal CurrentFile As String)
        RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, String.Format("Uploading {0} ...", CurrentFile), Nothing)
    End Sub

    ''' <summary>
    ''' Calls StopScheduler on each player in turn and counts failures. A failure on one player does
    ''' not stop the loop, and the final ETOperationComplete carries the failure count.
    ''' </summary>
    Private Sub run_stop_button_interface(ByVal args As args_stop_button_interface)
        Dim players As List(Of PlayerObj) = args.players
        Dim errorCount As Integer = 0
        Dim errMsg As String = ""
        For Each p As PlayerObj In players
            RaiseTLEvent(TLEventType.ETMessage, p, "Disabling button interface ...", Nothing)
            ' errMsg is not cleared between players, so its text comes from whatever StopScheduler
            ' wrote on this call or an earlier one.
            If Not StopScheduler(p, errMsg) Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to disable button interface:" & errMsg, Nothing)
                errorCount += 1
            Else
                RaiseTLEvent(TLEventType.ETMessage, p, "Disable button interface for " & p.PlayerName & "(" & p.IPAddress & ") ...", Nothing)
            End If
        Next
        ' With exactly one player the idle loop is reset for that player's IP; with zero or
        ' several players it is reset without arguments, so an empty list never reaches
        ' players(0).
        If players.Count = 1 Then
            ResetIdleLoop(players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If
        If errorCount <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Disable button interface failed, one or more errors occurred!", New CompleteStatus(errorCount, False))
            Return
        End If
        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Disable button interface successful", New CompleteStatus(0, False))
    End Sub

    ''' <summary>
    ''' Overload that only passes the player's IP address to the string version.
    ''' </summary>
    Public Shared Function GetStorageDevices(ByVal p As PlayerObj, ByRef sd As StorageDevices, ByRef err As String) As Boolean
        Return GetStorageDevices(p.IPAddress, sd, err)
    End Function

    ''' <summary>
    ''' Sends GET_STORAGE_DEVICES on the XAPP manager port and fills sd from the reply. Returns
    ''' False with err set when the send fails or the reply does not split into exactly three
    ''' comma-separated fields; sd is then left unchanged.
    ''' </summary>
    Public Shared Function GetStorageDevices(ByVal ip As String, ByRef sd As StorageDevices, ByRef err As String) As Boolean
        Dim ok As Boolean = True
        Dim commErr As String = ""
        Dim response As String = ""
        If PlayerMP7XX.XAPPManagerComm.SendCommand(ip, "xmCommand:GET_STORAGE_DEVICES", response, commErr, MP700DEF.XMPORT) Then
            Dim parts As String() = response.Split(New Char() {","c})
            ' Fields are read by position in the fixed order SD, USB, HDD, and each flag is True
            ' only on an exact match. "SD=1,USB=0,HDD=1" gives SD and HDD True and USB False,
            ' while "USB=1,SD=1,HDD=0" gives all three False because each field is in the wrong
            ' slot.
            If parts.Count() = 3 Then
                If parts(0) = "SD=1" Then
                    sd.HasSD = True
                Else
                    sd.HasSD = False
                End If
                If parts(1) = "USB=1" Then
                    sd.HasUSB = True
                Else
                    sd.HasUSB = False
                End If
                If parts(2) = "HDD=1" Then
                    sd.HasHDD = True
                Else
                    sd.HasHDD = False
                End If
            Else
                err = "inavlid data"
                ok = False
            End If
        Else
            err = "network communication error"
            ok = False
        End If
        Return ok
    End Function

    ''' <summary>
    ''' Writes the video mode stored in the application settings to the player over SNMP, on port
    ''' 161 with the "public" community, as an integer value. errmsg is written only on failure.
    ''' </summary>
    Private Function SetDefaultVideoMode(ByVal IPAddress As String, ByRef errmsg As String) As Boolean
        Dim ok As Boolean
        Dim videoMode As Integer = My.Settings.VideoMode
        If Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".player.videoMode.0"), IPAddress, 161, "public", CStr(videoMode), PlayerMP7XX.ISNMPCommander.Type.[Integer]).snmpError Then
            errmsg = "error setting video mode"
            ok = False
        Else
            ok = True
        End If
        Return ok
    End Function

    ''' <summary>
    ''' Returns "MP7XX", "MP800", or "" when the player cannot be classified. MP800Variant is set to
    ''' "S or D" before any query, so it keeps that value on the "" and MP7XX paths and whenever the
    ''' variant cannot be read.
    ''' </summary>
    Private Function GuessHardwareType(ByVal p As PlayerObj, ByRef MP800Variant As String) As String
        Dim hardwareType As String
        Dim tnetVersion As Integer = 0
        Dim versionText As String = "Unknown"
        MP800Variant = "S or D"
        Dim result As PlayerMP7XX.SNMPResult = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.tnetVersion.0"), p.IPAddress, 161, "public")
        ' Only a NoSuchName error or a "No response was received" message ends the guess with "".
        ' Any other SNMP error, or a reply that is not an integer, leaves versionText as
        ' "Unknown", which falls through to the MP800 branch.
        If result.snmpError Then
            If result.ErrorType = PlayerMP7XX.SNMPErrorType.NoSuchName Then
                Return ""
            End If
            If result.resultMessage.Contains("No response was received") Then
                Return ""
            End If
        ElseIf Integer.TryParse(result.resultMessage, tnetVersion) Then
            ' Takes the top three bytes as major.minor.patch and ignores the low byte. For
            ' example, 0x01020500 (16909568) becomes "1.2.5".
            versionText = String.Format("{0}.{1}.{2}", tnetVersion >> 24, (tnetVersion And &HFF0000) >> 16, (tnetVersion And &HFF00) >> 8)
        End If
        ' This is a prefix test on the text, so "1.2.5" gives MP7XX, and so does any version whose
        ' text begins with "1.2", such as "1.20.0" from 0x01140000.
        If versionText.StartsWith("1.2") Then
            hardwareType = "MP7XX"
        Else
            Dim model As String = "MP800"
            result = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".5.51.0"), p.IPAddress, 161, "public")
            ' Only a no-response error returns "" here; any other error on this query keeps model
            ' "MP800" with the default variant.
            If result.snmpError Then
                If result.resultMessage.Contains("No response was received") Then
                    Return ""
                End If
            Else
                Dim variantCode As Integer = -1
                If Integer.TryParse(result.resultMessage, variantCode) Then
                    ' Code 2 sets variant "S" and code 1 sets "D"; any other code, or a
                    ' non-integer reply, keeps "S or D". The model itself is "MP800" on every path
                    ' through this branch.
                    Select Case variantCode
                        Case 2
                            model = "MP800"
                            MP800Variant = "S"
                        Case 1
                            model = "MP800"
                            MP800Variant = "D"
                    End Select
                End If
            End If
            hardwareType = model
        End If
        Return hardwareType
    End Function

    ''' <summary>
    ''' Starts each player's assigned playlist through the XAPP manager, choosing HDD or SD storage
    ''' per player. Failures are collected and the loop goes on to the next player; the end of the
    ''' method lists the failures and reports them in one ETOperationComplete.
    ''' </summary>
    Private Sub run_play_player_pl(ByVal obj As args_play_player_pl)
        Dim players As List(Of PlayerObj) = obj.players
        Dim errors As New List(Of String)
        Dim errMsg As String = ""
        ' The progress scale is 100 units per player, so 3 players give a maximum of 300. An empty
        ' list gives a maximum of 0, and only the initial and final progress calls are made.
        Dim progressMax As Integer = players.Count * 100
        Dim playerIndex As Integer = 0
        RaiseET_command_progress(1, progressMax)
        Dim errorCount As Integer
        For Each p As PlayerObj In players
            Dim response As String = ""
            playerIndex += 1
            Dim sd As New StorageDevices()
            Dim sdErr As String = ""
            Dim useHDD As Boolean = False
            ' HDD is chosen only when the storage query succeeds and reports an HDD; a failed
            ' query falls back to SD like a player without an HDD.
            If GetStorageDevices(p, sd, sdErr) AndAlso sd.HasHDD Then
                useHDD = True
            End If
            If p.PlayerName.Length <> 0 Then
                RaiseTLEvent(TLEventType.ETMessage, p, String.Format("Starting playlist {0} for {1} ({2}) ...", p.PlayList.PlayListName, p.PlayerName, p.IPAddress), Nothing)
            Else
                RaiseTLEvent(TLEventType.ETMessage, p, String.Format("Starting playlist {0} for player IP {1} ...", p.PlayList.PlayListName, p.IPAddress), Nothing)
            End If
            ' Cancellation is checked after each player's start message. It reports a canceled
            ' completion and returns at once, which skips the idle-loop reset and the error
            ' summary.
            If IsCanceled() Then
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Return
            End If
            ' Progress at the start of player n is (n-1)*100, so the second of three players
            ' reports 100 of 300.
            RaiseET_command_progress((playerIndex - 1) * 100, progressMax)
            Dim playListName As String = p.PlayList.PlayListName
            If useHDD Then
                If Not PlayerMP7XX.XAPPManagerComm.SendCommand(p.IPAddress, String.Format("xmCommand:START(HDD,Playlist,{0})", playListName), response, errMsg, MP700DEF.XMPORT) Then
                    RaiseTLErrorEvent(p, "ERROR: Failed to start playlist due to communication error", errors)
                    ' A communication failure skips the response check and the success events for
                    ' this player only.
                    Continue For
                End If
            Else
                If Not PlayerMP7XX.XAPPManagerComm.SendCommand(p.IPAddress, String.Format("xmCommand:START(SD,Playlist,{0})", playListName), response, errMsg, MP700DEF.XMPORT) Then
                    RaiseTLErrorEvent(p, "ERROR: Failed to start playlist due to communication error", errors)
                    Continue For
                End If
            End If
            ' The reply must be exactly "OK" (the comparison is case-sensitive); anything else
            ' counts as a player-side failure.
            If String.Compare(response, "OK") <> 0 Then
                RaiseTLErrorEvent(p, "ERROR: Player failed to start playlist", errors)
            Else
                RaiseTLEvent(TLEventType.ETMessage, p, "Playlist started" & vbCrLf, Nothing)
                RaiseTLEvent(TLEventType.ETPlayListLoaded, p, "loaded play list", Nothing)
                RaiseTLEvent(TLEventType.ET_layout_loaded, p, "loaded layout", Nothing)
            End If
        Next
        If players.Count = 1 Then
            ResetIdleLoop(players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If
        ' Equals playerIndex*100, which is the full scale when the loop finished: for 3 players,
        ' (3-1)*100+100 = 300 of 300.
        RaiseET_command_progress((playerIndex - 1) * 100 + 100, progressMax)
        ' The error count is the number of entries in the list that RaiseTLErrorEvent received
        ' during the loop.
        errorCount = errors.Count
        If errorCount <> 0 Then
            RaiseTLEvent(TLEventType.ETMessage, Nothing, vbCrLf & "Error List: ", Nothing)
            For Each errText As String In errors
                RaiseTLEvent(TLEventType.ETMessage, Nothing, errText, Nothing)
            Next
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, vbCrLf & "Start playlist failed! May need to try again.", New CompleteStatus(errorCount, False))
            Return
        End If
        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Start playlist successful", New CompleteStatus(0, False))
    End Sub

    ''' <summary>
    ''' Holds the four values of one event (type, player, message, data) in a single object.
    ''' </summary>
    Private Class EventParms
        Public et As TLEventType
        Public po As PlayerObj
        Public msg As String
        Public EventData As Object
    End Class

    ''' <summary>
    ''' Describes the item a player is currently showing; Valid separates a usable reading from a
    ''' failed one.
    ''' </summary>
    Private Class CurrentItemData
        Public Valid As Boolean
        Public PlaylistFileName As String
        Public PlayListName As String
        Public StateText As String
        Public ItemName As String
        Public StateCode As Integer
    End Class
    ''' <summary>
    ''' Files found on a player together with its free space, held as a 64-bit count.
    ''' </summary>
    Public Class FilesOnPlayerData
        Public FilesOnPlayer As PlayerMP7XX.SmartFileList
        Public FreeSpace As Int64
    End Class
    Public Class GetFileParms
        Public player As PlayerObj
    End Class
    ''' <summary>
    ''' Input for a smart file listing; forceUpdate defaults to False, so an update is only forced
    ''' when the caller asks for it.
    ''' </summary>
    Public Class args_smart_get_files
        Public player As PlayerObj
        Public mac As String
        Public forceUpdate As Boolean = False
    End Class
    Public Class args_quick_delete_files
        Public player As PlayerObj
    End Class
    ''' <summary>
    ''' Input for a load-and-play command. The delete-extra-files, no-loop and force-update options
    ''' all default to False.
    ''' </summary>
    Public Class args_load_play
        Public players As List(Of PlayerObj)
        Public serverFilePath As String
        Public serverCopyFiles As Boolean
        Public bAutoDetectServerIP As Boolean
        Public bDeleteFilesNotInPlayList As Boolean = False
        Public bDoNotLoop As Boolean = False
        Public forceUpdate As Boolean = False
        Public ServerIP As String
        Public ServerPort As Integer
    End Class
    Public Class args_show_identify_screen
        Public players As List(Of PlayerObj)
        Public serverPort As Integer
        Public bAutoDetectServerIP As Boolean = True
        Public ServerIP As String
    End Class
    ''' <summary>
    ''' Input for set_time. With the defaults useCurrent is True and time is Date.MinValue, so time
    ''' only matters once useCurrent is set to False.
    ''' </summary>
    Public Class args_set_time
        Public players As List(Of PlayerObj)
        Public time As Date = Date.MinValue
        Public useCurrent As Boolean = True
        Public bReboot As Boolean = False
    End Class
    Public Class args_get_time
        Public players As List(Of PlayerObj)
    End Class
    Public Class args_upload_files
        Public player As PlayerObj
        Public FilesToUpload As PlayerMP7XX.SmartFileList
        Public uploadPath As String
        Public bAutoDetectServerIP As Boolean = True
        Public ServerIP As String
    End Class
    Public Class args_stop_scheduler
        Public players As List(Of PlayerObj)
    End Class
    ''' <summary>
    ''' Unlike args_load_button_configuration, the three copy lists here start as Nothing, so the
    ''' caller must assign them before adding names.
    ''' </summary>
    Public Class args_load_scheduler
        Public players As List(Of PlayerObj)
        Public serverFilePath As String
        Public serverCopyFiles As Boolean
        Public bAutoDetectServerIP As Boolean
        Public bDeleteFilesNotInPlayList As Boolean = False
        Public bDoNotLoop As Boolean = False
        Public forceUpdate As Boolean = False
        Public ServerIP As String
        Public ServerPort As Integer
        Public VideosToCopy As List(Of String)
        Public ImagesToCopy As List(Of String)
        Public MusicToCopy As List(Of String)
        Public schedulePublishDir As String = ""
    End Class
    ''' <summary>
    ''' Both update file addresses default to "", and bCheckForUpdateOnly defaults to True, so a new
    ''' instance only checks for an update.
    ''' </summary>
    Public Class args_update_xapp_manager
        Public player As PlayerObj
        Public UpdateMP7XXFileAddress As String = ""
        Public bCheckForUpdateOnly As Boolean = True
        Public UpdateMP800FileAddress As String = ""
    End Class
    ''' <summary>
    ''' Result of an xapp manager update check, holding the player's version and the new version as
    ''' integers.
    ''' </summary>
    Public Class ct_update_xapp_manager
        Public bUpdateAvailable As Boolean = False
        Public PlayerVersion As Integer = 0
        Public NewVersion As Integer = 0
        Public Sub New(ByVal UpdateAvailable As Boolean, ByVal playerV As Integer, ByVal newV As Integer)
            bUpdateAvailable = UpdateAvailable
            PlayerVersion = playerV
            NewVersion = newV
        End Sub
    End Class
    Public Class args_update_firmware
        Public player As PlayerObj
        Public UpdateMP7XXFileAddress As String = ""
        Public UpdateMP800FileAddress As String = ""
        Public bCheckForUpdateOnly As Boolean = True
    End Class
    Public Class args_load_button_configuration
        Public players As List(Of PlayerObj)
        Public serverFilePath As String
        Public serverCopyFiles As Boolean
        Public bAutoDetectServerIP As Boolean
        Public bDeleteFilesNotInPlayList As Boolean = False
        Public bDoNotLoop As Boolean = False
        Public forceUpdate As Boolean = False
        Public ServerIP As String
        Public ServerPort As Integer
        ''' <summary>
        ''' These lists are created with the object, so callers can add file names without first
        ''' assigning a list.
        ''' </summary>
        Public VideosToCopy As New List(Of String)
        Public ImagesToCopy As New List(Of String)
        Public AudioFilesToCopy As New List(Of String)
        Public buttonConfigPublishDir As String = ""
    End Class
    Public Class args_stop_button_interface
        Public players As List(Of PlayerObj)
    End Class
    Public Class args_play_player_pl
        Public players As List(Of PlayerObj)
    End Class
    Public Class ct_update_firmware
        Public bUpdateAvailable As Boolean = False
        Public PlayerVersion As Integer = 0
        Public NewVersion As Integer = 0
        Public Sub New(ByVal UpdateAvailable As Boolean, ByVal playerV As Integer, ByVal newV As Integer)
            bUpdateAvailable = UpdateAvailable
            PlayerVersion = playerV
            NewVersion = newV
        End Sub
    End Class
    Public Class ed_smart_get_files
        Public inSync As Boolean
        Public mac As String
        Public filesOnPlayer As PlayerMP7XX.SmartFileList
        Public freeSpace As Long
    End Class
    Public Class ed_quick_delete_files
        Public deletedFiles As New PlayerMP7XX.SmartFileList()
        Public failedFiles As New PlayerMP7XX.SmartFileList()
    End Class
    Public Class ed_get_time
        Public playerTime As Date
        Public timezone As Integer
    End Class
    Public Class ed_command_progress
        Public progressPercent As Integer = 0
    End Class
    ''' <summary>
    ''' Listing result with one MediaFiles entry per media type. inSync starts True and the list
    ''' starts empty.
    ''' </summary>
    Public Class ed_smart_get_files_700
        Public inSync As Boolean = True
        Public mac As String = ""
        Public mediaLists As New List(Of MediaFiles)

        Public Class MediaFiles
            Public haveError As Boolean = False
            Public errMsg As String = ""
            Public filesOnPlayer As New PlayerMP7XX.SmartFileList()
            Public freeSpace As Long = 0
            ''' <summary>
            ''' Stays -1 until a media type index is assigned.
            ''' </summary>
            Public mediaTypeIndex As Integer = -1
            Public mediaTypeName As String = ""
        End Class
    End Class
    ''' <summary>
    ''' Formats a byte count through Utilities.FormatBigNumber and turns the percentage into text,
    ''' so pct 42 becomes "42%".
    ''' </summary>
    Public Class ProgressCounterData
        Public HumanReadableBytes As String
        Public Percent As String
        Public Sub New(ByVal downloaded_size As Int64, ByVal pct As Integer)
            HumanReadableBytes = Utilities.FormatBigNumber(downloaded_size)
            Percent = pct.ToString & "%"
        End Sub
    End Class

    Public Class ResolutionSet
        Public NewResolution As Integer
    End Class
    ''' <summary>
    ''' Input for a media format. UD and splash are Nothing by default, and UpgradeAfterFormat is
    ''' False.
    ''' </summary>
    Public Class FormatMediaData
        Public PlayerIP As String
        Public UpgradeAfterFormat As Boolean = False
        Public UD As UpgradeData = Nothing
        Public splash As loadSPLASH = Nothing
    End Class
    ''' <summary>
    ''' Snapshot of a player's state while idle; the strings default to "" rather than Nothing.
    ''' </summary>
    Public Class IdleStatus
        Public PlayerState As TLPlayerState
        Public BrowserPlaying As Boolean = False
        Public BrowserURL As String = ""
        Public VideoPlaying As Boolean = False
        Public VideoFile As String = ""
        Public Schedule As String = ""
        Public SchedulePL As String = ""
        Public ScheduleLayout As String = ""
    End Class

    ''' <summary>
    ''' The single payload passed to every TLEventHandler, identifying the player by IP, name, MAC
    ''' address and object, with a time stamp and event-specific data in EventTypeData.
    ''' </summary>
    Public Class TLEventObj
        Public EventType As TLEventType
        Public PlayerIP As String
        Public PlayerName As String
        Public Player As PlayerObj
        Public TimeStamp As Date
        Public EventTypeData As Object
        Public Message As String
        Public PlayerMACAddress As String
    End Class

    ''' <summary>
    ''' This class is used to store a message to be sent to 
    ''' a Player to perform an action.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class CommandObj
        Public cmd As String
        Public arg As Object
    End Class
    ''' <summary>
    ''' Everything needed for one SNMP get or set, including the handler that receives the result;
    ''' SetValue and snmptype apply to sets.
    ''' </summary>
    Private Class SNMPCommandParms
        Public OIDstr As String
        Public IPAddress As String
        Public Port As Integer
        Public callerHandler As SNMPResultEventHandler
        Public SetValue As String
        Public snmptype As PlayerMP7XX.ISNMPCommander.Type
    End Class
    ''' <summary>
    ''' The numbering starts at 2, so a default (zero) value of this type matches none of the named
    ''' states.
    ''' </summary>
    Public Enum TLPlayerState
        PSUnknown = 2
        PSNoComm = 3
        PSVideoOn = 4
        PSVideoOff = 5
    End Enum
    ''' <summary>
    ''' No explicit values are given, so the members are numbered from 0 in declaration order;
    ''' inserting a member renumbers every member after it.
    ''' </summary>
    Public Enum TLEventType
        'The silent update will fire state each update loop
        ETPlayerStatus
        'The silent state will fire only when the state changes
        ETState
        ETMessage
        ETError
        ETFilesOnPlayer
        ETIdleStatus
        ETResolutionSet
        ETPlayListLoaded
        ETOperationComplete
        ETProgressCounter 'tells status bar how complete the background loader is
        ET_smart_get_files ' indicates the "get files on player" command sent to lddriver is complete - private event
        ET_quick_delete_files ' indicates the "quick delete files on player" command sent to lddriver is complete - private event
        ET_layout_loaded 'tells caller that a layout has been loaded
        ET_run_load_progress
        ET_player_loaded 'tells caller that the player has has the scheduled files uploaded - intendend for convert then load func
        ET_command_progress '20130521-show progress while any command is processing
        ET_get_time 'returns time from get time command
        ET_get_modulator 'get modulator info
        ET_smart_get_files_700
        ET_get_tuner '20140121
        ET_get_channel_scan_table '20140127
    End Enum
    ''' <summary>
    ''' Command identifiers, numbered from 0 in declaration order.
    ''' </summary>
    Public Enum Commands
        quick_delete_files
        load_play
        stop_play
        load_xapp
        erase_xapp
        show_identify_screen
        set_time
        get_time
        upload_files
        get_modulator
        set_modulator
        smart_get_files_700
        set_browser_resolution
        stop_scheduler
        load_scheduler
        update_xapp_manager
        update_firmware
        get_tuner ' 20140121
        set_tuner ' 20140121
        get_channel_scan_table ' 20140125
        channel_scan
        play_tuner
        load_button_configuration
        stop_button_interface
        player_play_pl
    End Enum
    ''' <summary>
    ''' Input for loading a button configuration onto one player. configFile defaults to "", and the
    ''' media list starts as Nothing.
    ''' </summary>
    Public Class args_load_button_config_MP7XX
        Public player As PlayerObj
        Public serverPort As Integer
        Public bAutoDetectServerIP As Boolean = True
        Public serverIP As String
        Public configFile As String = ""
        Public MediaFilesToDownload As PlayerMP7XX.SmartFileList
    End Class
    Public Class StatusData
        Public players As List(Of PlayerObj)
    End Class
    Public Class AutoModeData
        Public players As List(Of PlayerObj)
        Public serverFilePath As String
        Public serverPort As Integer
        Public serverIP As String
        Public serverCopyFiles As Boolean
    End Class
    Public Class DownloadData
        Public players As List(Of PlayerObj)
        Public serverFilePath As String
        Public serverPort As Integer
        Public serverIP As String
        Public serverCopyFiles As Boolean
        Public bAutoDetectServerIP As Boolean
        Public bDeleteFilesNotInPlayList As Boolean = False
        Public bDoNotLoop As Boolean = False
    End Class


    Public Class UpgradeData
        Public players As List(Of PlayerObj)
        Public serverPort As Integer
        Public IsFirmware As Boolean = True
        Public fileName As String
        Public bAutoDetectServerIP As Boolean = True
        Public serverIP As String
    End Class
    Public Class loadXAPP
        Public player As PlayerObj
        Public serverPort As Integer
        Public XappFile As String
        Public xapp_passcode As String
        Public bAutoDetectServerIP As Boolean = True
        Public serverIP As String
    End Class
    Public Class loadSPLASH
        Public player As PlayerObj
        Public serverPort As Integer
        Public splashFile As String
        Public splash_passcode As String
        Public bAutoDetectServerIP As Boolean = True
        Public serverIP As String
    End Class
    Public Class eraseXAPP
        Public player As PlayerObj
        Public xapp_passcode As String
    End Class
    Public Class IdleLoopData
        Public players As List(Of PlayerObj)
        ''' <summary>
        ''' Passing an empty string or Nothing means no player is given priority.
        ''' </summary>
        Public hotPlayerIP As String 'if specified cycle this player to the top
    End Class
    Public Class DeleteFileData
        Public players As List(Of PlayerObj)
    End Class
    ''' <summary>
    ''' Input for a resolution change; bReboot defaults to True, so the players reboot unless the
    ''' caller clears it.
    ''' </summary>
    Public Class ResolutionData
        Public players As List(Of PlayerObj)
        Public NewResolution As Integer
        Public bReboot As Boolean = True
    End Class
    Public Class args_get_modulator
        Public player As PlayerObj
    End Class
    Public Class args_set_modulator
        Public players As List(Of PlayerObj)
        Public bModulatorEnable As Boolean = True
        ''' <summary>
        ''' Defaults: the modulator is enabled on channel 14.
        ''' </summary>
        Public modulatorChannel As Integer = 14
    End Class
    Public Class ed_get_modulator
        Public modulatorPresent As Boolean = False
        Public modulatorEnabled As Boolean = False
        Public modulatorChannel As Integer = 0
        Public outputControl As Integer = 0
        Public modulatorSettings As String = ""
    End Class
    Public Class args_set_browser_resolution
        ''' <summary>
        ''' Browser resolution codes; the same numbers GetBrowserResolutionText in DialogSetVideoOutput reads.
        ''' </summary>
        Public Enum SetVals
            R1024x768 = 0
            R1366x768 = 1
            R1920x1080 = 2
        End Enum
        Public players As List(Of PlayerObj)
        Public NewBrowserResolution As Integer
        Public bReboot As Boolean = True
        Public Tag As Object = Nothing
    End Class
    Public Class args_get_tuner
        Public player As PlayerObj
    End Class
    Public Class ed_get_tuner
        Public tunerMode As Integer = 0
        Public tunerChannelTable As Integer = 0
        Public channel As String = ""
    End Class
    Public Class args_set_tuner
        Public players As List(Of PlayerObj)
        Public tunerMode As Integer = 0 'default to DTV tuner
        Public tunerChannelTable As Integer = 4 'DTV XMAX channel table
    End Class

    Public Class args_get_channel_scan_table
        Public player As PlayerObj
    End Class
    Public Class ed_get_channel_scan_table
        Public channelTable As DTChannelScanTable
    End Class
    Public Class args_channel_scan
        Public players As List(Of PlayerObj)
        Public mode As Integer = 0
    End Class
    Public Class args_play_tuner
        Public players As List(Of PlayerObj)
        Public channel As String = ""
    End Class

    Public Enum FTPUploadStates
        FTPWaiting
        FTPUploadInProgress
        FTPUploadComplete
        FTPUploadCompleteWithError
    End Enum
    ''' <summary>
    ''' Bookkeeping for the idle polling loop: the players it cycles through, the current position,
    ''' ping timing counters, and an optional priority player index.
    ''' </summary>
    Private Class IdleStateData
        Public players As New System.Collections.Generic.List(Of PlayerObj)
        Public currentPlayerIndex As Integer
        Public pingTimeCounter As Integer
        Public pingTime As Integer
        Public HotPlayerIndex As Integer
        Public bCheckHotPlayer As Boolean
    End Class
    Public Class PlayerStatus
        Public BrowserPlaying As Boolean
        Public BrowserURL As String
        Public VideoPlaying As Boolean
        Public VideoFile As String
    End Class
    ''' <summary>
    ''' Payload of ETOperationComplete events. errorCount 0 with Canceled False means success.
    ''' </summary>
    Public Class CompleteStatus
        Public errorCount As Integer = 0
        Public Canceled As Boolean = False
        Public CommandName As String = "unknown"
        Public Tag As Object = Nothing
        ''' <summary>
        ''' This constructor leaves CommandName as "unknown" and Tag as Nothing; use the
        ''' four-argument form to set them.
        ''' </summary>
        Public Sub New(Optional ByVal errCount As Integer = 0, Optional ByVal iscanceled As Boolean = False)
            errorCount = errCount
            Canceled = iscanceled
        End Sub

        Public Sub New(ByVal errCount As Integer, ByVal iscanceled As Boolean, ByVal cmdName As String, ByVal Tag As Object)
            errorCount = errCount
            Canceled = iscanceled
            CommandName = cmdName
            Me.Tag = Tag
        End Sub
    End Class
    ''' <summary>
    ''' All three flags start False, so a new instance that GetStorageDevices fails to fill reports
    ''' no devices.
    ''' </summary>
    Public Class StorageDevices
        Public HasUSB As Boolean = False
        Public HasSD As Boolean = False
        Public HasHDD As Boolean = False
    End Class
End Class
