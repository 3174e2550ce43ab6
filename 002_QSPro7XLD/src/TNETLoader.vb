' Drives a media player loader. Callers submit named actions through PerformAction, which rejects
' them while busy or when the name is not on the accepted list. Accepted actions lazily start the
' background loader thread and are pushed onto a blocking command queue. Shutdown uses the same
' queue: the idle-loop exit flag is set, an INT_EXIT_THREAD command is queued, and the closed
' callback is kept. Cancel and busy state are Integer flags accessed through Interlocked, and
' helpers turn idle-loop state codes and player status strings into display text and item records.
Imports PlayerMP7XX
Imports System.IO
Imports System.Threading
Imports LumiSoft.Net.SMTP.Client
Imports LumiSoft.Net.Mail

Partial Public Class TNETLoader

#Region "Declarations"
    Public UseSendFile As Boolean = False
    Friend WithEvents FtP_Server1 As LumiSoft.Net.FTP.Server.FTP_Server
    Private m_FtpRoot As String = ""
    Public g_altmode As Boolean = True

    ''' <summary>
    ''' Callback passed to Close, stored by StopBackGroundProcess when shutdown is requested.
    ''' </summary>
    Private mClosedCallback As LoaderClosed = Nothing

    Private Const MP700_BROWSER_PL As String = "h4"
    Private Const MP700_PL_NAME As String = "h4"
    Public Const FOREVER_DURATION As String = "999999999"
    Public Const BROWSER_FOREVER_DURATION As String = "99999999"

#Region "IdleLoop"

    Private Const TNET300_idleDetect As String = "10"
    Private Const TNET300_defaultIdlePlaylist As String = "F0"

    Private Const MINIMUM_IDLE_PING_TIME As Integer = 1

#End Region

#Region "Cancel Stuff"
    Private IdleLoopLock As Object = New Object()
    ''' <summary>
    ''' OldStopBackGroundProcess waits on this for up to 10000 ms once the loader thread has ended.
    ''' </summary>
    Private IdleLoopCompleteEvent As ManualResetEvent = New ManualResetEvent(False)

#End Region

#End Region

#Region "Events"

    Public Event IdleLoopStatus As IdleLoopStatusHandler

    Public Event TLEvent As TLEventHandler        'General Event

    Public Event SNMPResultEvent As SNMPResultEventHandler        'SNMP Event
#End Region

#Region "Local Variables"

    Private m_threadBGLoader As Thread
    ''' <summary>
    ''' Cancel flag: 0 means not requested. Cancel stores True, which converts to -1, and IsCanceled
    ''' treats any nonzero value as set.
    ''' </summary>
    Private m_bCancel As Integer
    Private WithEvents ALT_cHTTPServer As CLWebServer.MyWebServer
    Dim ReDirObj As CLWebServer.HTTPRedirector = Nothing
    Private cHTTPServer As WeOnlyDo.Server.WebServer = Nothing

    ''' <summary>
    ''' Busy flag; while nonzero, IsBusy returns True and PreChecks rejects every new action.
    ''' </summary>
    Private m_bBusy As Integer
    ''' <summary>
    ''' Set nonzero by both stop methods to ask the idle loop to exit.
    ''' </summary>
    Private m_bExitIdleLoop As Integer = 0
    Private m_IdleLoopComplete As Integer = 0
    ''' <summary>
    ''' Holds action name and data pairs pushed by PerformAction and by the stop methods.
    ''' </summary>
    Private CommandQueue As BlockingQueue
    Private m_bServerDownloadActive As Integer
    Private m_FilePath As String
    Private m_ServerPort As Integer
    Private m_lastFilePath As String
    Private m_lastServerPort As Integer
    Private m_bAutoMode As Boolean
    Private m_bIdleLoopEnabled As Boolean = False

    Private m_IdleStateData As IdleStateData
    Private m_Commander As MP400ACommander
    Private lastIdleLoopStatusHandler As IdleLoopStatusHandler
    Private lastTLEventHandler As TLEventHandler

    Private m_threadIdleLoop As Thread
    Private ftpPlayer As PlayerObj
    Private m_FTPUploadState As Integer
    Private ProgressTimerElapsed As Boolean = True
    Private m_TotalBytesThisFile As Long = 0
    Private m_FTPFileCount As Integer = 0
    Private m_FTPMaxProgress As Integer = 0

    'send file thread
    Dim sendFileEvent As New ManualResetEvent(False)
    Dim SendFilePlayer As PlayerObj
    Dim SendFileError As Boolean = False
    Dim SendFileErrorMessage As String = ""

#End Region

#Region "Player State String"
    ''' <summary>
    ''' Maps an idle-loop state code to its name for display. Any code not listed, including values
    ''' outside the enum, yields the literal UnkownState rather than an exception.
    ''' </summary>
    Private Function CodeToString(ByVal code As Integer) As String

        Dim mystring As String

        Select Case code
            Case QSPro7X_LD.IdleLoopStatus.StateCode.Idle
                mystring = "Idle"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.IdleWithStreamAddress
                mystring = "IdleWithStreamAddress"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.Image
                mystring = "Image"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.ImageWithStreamAddress
                mystring = "ImageWithStreamAddress"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.ImageWhileStreaming
                mystring = "ImageWhileStreaming"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.Streaming
                mystring = "Streaming"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.PlayerError
                mystring = "PlayerError"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.StreamServerError
                mystring = "StreamServerError"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.NetworkError
                mystring = "NetworkError"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.UnknownError
                mystring = "UnknownError"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.PlayingVideoFile
                mystring = "PlayingVideoFile"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.PlayingAudioFile
                mystring = "PlayingAudioFile"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.PlayingPictureFile
                mystring = "PlayingPictureFile"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.PlayingBrowserFile
                mystring = "PlayingBrowserFile"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.PlayingTuner
                mystring = "PlayingTuner"
            Case QSPro7X_LD.IdleLoopStatus.StateCode.FilePlayError
                mystring = "FilePlayError"
            Case Else
                mystring = "UnkownState"
        End Select

        Return mystring

    End Function

#End Region

#Region "Idle Loop Stuff"

#Region "Current Status Conversion Stuff"

    'Status string for current or next item looks like this
    '"F0.txt,Full Screen,Warning,sysmsgX.jpg,2",F0.txt,Full Screen,warning,sysmsgX.jpg,2"
    Private Sub ParseCurrentItemString(ByVal status_string As String, ByRef cid1 As CurrentItemData, ByRef cid2 As CurrentItemData)

        ' Only leading and trailing quotes, spaces, CR and LF are stripped, so the quote between
        ' the two items stays in the string and is trimmed from fields 4 and 5 after the split.
        Dim a_tocheck() As Char = {Chr(&H22), Chr(&H20), Chr(&HD), Chr(&HA)}
        Dim mystring As String = status_string.Trim(a_tocheck)

        ' Both records start invalid, so any string that does not split into exactly ten fields
        ' leaves them marked unusable.
        cid1.Valid = False
        cid2.Valid = False

        'Split the string. into an array using comaa(,)
        Dim AStr() As String = mystring.Split(",")
        ' Exactly ten comma-separated fields are needed, five per item. A comma inside a field, or
        ' a missing item, changes the count and both records stay invalid. With the sample above,
        ' fields 0-4 are F0.txt, Full Screen, Warning, sysmsgX.jpg and 2 for the current item, and
        ' fields 5-9 hold the same for the next.
        If AStr.Length = 10 Then
            AStr(4) = AStr(4).Trim(a_tocheck)
            AStr(5) = AStr(5).Trim(a_tocheck)

            cid1.Valid = True
            cid1.PlaylistFileName = AStr(0)
            cid1.PlayListName = AStr(1)
            cid1.StateText = AStr(2)

            cid1.ItemName = AStr(3)
            cid1.StateCode = 0

            ' An empty state field leaves StateCode at 0, and a plain number is stored as is. When
            ' TryParse fails it sets 0, but a field such as 26x that starts with 26 is forced to
            ' 26 and the item name is prefixed, so sysmsgX.jpg becomes Tuner sysmsgX.jpg.
            If AStr(4).Length Then
                If Not Integer.TryParse(AStr(4), cid1.StateCode) Then
                    If AStr(4).StartsWith("26") Then
                        cid1.StateCode = 26
                        cid1.ItemName = String.Format("Tuner {0}", AStr(3))
                    End If
                End If
            End If
            cid2.Valid = True
            cid2.PlaylistFileName = AStr(5)
            cid2.PlayListName = AStr(6)
            cid2.StateText = AStr(7)

            cid2.ItemName = AStr(8)
            cid2.StateCode = 0

            ' Same rules for the next item, using fields 8 and 9.
            If AStr(9).Length Then
                If Not Integer.TryParse(AStr(9), cid2.StateCode) Then
                    If AStr(9).StartsWith("26") Then
                        cid2.StateCode = 26
                        cid2.ItemName = String.Format("Tuner {0}", AStr(8))
                    End If
                End If
            End If

        End If

    End Sub


#End Region

#End Region

#Region "Construction and Control"

    Private ReadOnly Property Commander() As MP400ACommander
        Get
            Return m_Commander
        End Get
    End Property

    ''' <summary>
    ''' Replaces rather than adds: the handler from the previous call is detached first. At most one
    ''' handler registered through this method is attached at a time, and registering the same one
    ''' twice does not make it fire twice.
    ''' </summary>
    Public Sub SetIdleLoopStatusHandler(ByVal idleStatusHandler As IdleLoopStatusHandler)
        If lastIdleLoopStatusHandler IsNot Nothing Then
            RemoveHandler IdleLoopStatus, lastIdleLoopStatusHandler
        End If
        lastIdleLoopStatusHandler = idleStatusHandler
        AddHandler IdleLoopStatus, idleStatusHandler
    End Sub

    ''' <summary>
    ''' Same replacement rule for the general TLEvent handler.
    ''' </summary>
    Public Sub SetTLEventHandler(ByVal TLEventHandler As TLEventHandler)
        If lastTLEventHandler IsNot Nothing Then
            RemoveHandler TLEvent, lastTLEventHandler
        End If
        lastTLEventHandler = TLEventHandler
        AddHandler TLEvent, TLEventHandler
    End Sub

    ''' <summary>
    ''' Both worker threads are created as background threads, so they do not keep the process
    ''' alive, but neither is started here. The loader thread starts on the first accepted action,
    ''' and the FTP server is only configured, not started.
    ''' </summary>
    Public Sub New(ByVal commander As MP400ACommander)
        m_Commander = commander
        m_threadBGLoader = New Thread(AddressOf BGLoaderThread)
        m_threadBGLoader.IsBackground = True
        CommandQueue = New BlockingQueue()
        m_bBusy = 0
        m_bCancel = 0
        m_bAutoMode = False
        m_IdleStateData = New IdleStateData()
        m_threadIdleLoop = New Thread(AddressOf NewRunIdleLoop)
        m_threadIdleLoop.IsBackground = True
        FtP_Server1 = New LumiSoft.Net.FTP.Server.FTP_Server()
        FtP_Server1.CommandIdleTimeOut = 60000
        FtP_Server1.LogCommands = False
        FtP_Server1.MaxBadCommands = 30
        FtP_Server1.SessionIdleTimeOut = 30000
    End Sub

    ''' <summary>
    ''' Returns a Boolean boxed as Object. When busy, or when the name is not accepted, it raises
    ''' ETOperationComplete with an error text and CompleteStatus(1, False) and returns False.
    ''' ActionData is not inspected.
    ''' </summary>
    Private Function PreChecks(ByVal Action As String, ByVal ActionData As Object) As Object
        If IsBusy() Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Loader is busy", New CompleteStatus(1, False))
            Return False
        Else
            Dim ok As Boolean = True
            Select Case Action
                ' Names in these empty branches are accepted and fall through to return True.
                ' Besides the Commands values, several upper-case literal names are accepted as
                ' plain strings.
                Case Commands.stop_play.ToString(), "START_IDLE_LOOP", "STOP_IDLE_LOOP", "SET_RESOLUTION", "SET_HOT_PLAYER", "FORMAT_MEDIA", "FIRMWARE_UPGRADE", "SOFTWARE_UPGRADE", "DELETE_INFO_SCREEN"
                Case Commands.quick_delete_files.ToString()
                Case Commands.load_play.ToString()
                Case Commands.load_xapp.ToString()
                Case Commands.erase_xapp.ToString()
                Case Commands.show_identify_screen.ToString()
                Case Commands.set_time.ToString()
                Case Commands.get_time.ToString()
                Case Commands.upload_files.ToString()
                Case Commands.get_modulator.ToString()
                Case Commands.set_modulator.ToString()
                Case Commands.smart_get_files_700.ToString()
                Case Commands.set_browser_resolution.ToString()
                Case Commands.stop_scheduler.ToString()
                Case Commands.load_scheduler.ToString()
                Case Commands.update_xapp_manager.ToString()
                Case Commands.update_firmware.ToString()
                Case Commands.get_tuner.ToString()
                Case Commands.set_tuner.ToString()
                Case Commands.get_channel_scan_table.ToString()
                Case Commands.channel_scan.ToString()
                Case Commands.play_tuner.ToString()
                Case Commands.load_button_configuration.ToString()
                Case Commands.stop_button_interface.ToString()
                Case Commands.player_play_pl.ToString()
                Case Else
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Invalid request", New CompleteStatus(1, False))
                    ok = False
            End Select
            Return ok
        End If
    End Function

    ''' <summary>
    ''' True means only that the action passed PreChecks and was queued. Rejections have already
    ''' been reported through TLEvent by PreChecks.
    ''' </summary>
    Public Function PerformAction(ByVal Action As String, ByVal ActionData As Object) As Boolean
        If Not PreChecks(Action, ActionData) Then
            Return False
        Else
            StartBackGroundProcess()
            PushCommand(Action, ActionData)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Enum overload: the action name is the member's ToString, so it follows the same path as the
    ''' string overload.
    ''' </summary>
    Public Function PerformAction(ByVal Action As Commands, ByVal ActionData As Object) As Boolean
        If Not PreChecks(Action.ToString(), ActionData) Then
            Return False
        Else
            StartBackGroundProcess()
            PushCommand(Action.ToString(), ActionData)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns as soon as the exit request is queued; it does not wait for the loader to stop.
    ''' </summary>
    Public Sub Close(ByVal callback As LoaderClosed)
        StopBackGroundProcess(callback)
    End Sub

    Public Sub Cancel()
        ' Only sets the flag read by IsCanceled; nothing here stops work directly.
        Interlocked.Exchange(m_bCancel, True)
    End Sub

    Public Function IsBusy() As Boolean
        If Interlocked.Read(m_bBusy) <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsCanceled() As Boolean
        If Interlocked.Read(m_bCancel) <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub StartBackGroundProcess()
        ' Starts the loader thread only when it is not alive, since the constructor creates it
        ' without starting it.
        If Not m_threadBGLoader.IsAlive Then
            m_threadBGLoader.Start()
        End If
    End Sub

    ''' <summary>
    ''' Does not wait. It records the callback, flags the idle loop to exit, and queues
    ''' INT_EXIT_THREAD with data 0.
    ''' </summary>
    Public Sub StopBackGroundProcess(ByVal callback As LoaderClosed)
        mClosedCallback = callback
        Interlocked.Exchange(m_bExitIdleLoop, True)
        PushCommand("INT_EXIT_THREAD", 0)
    End Sub

    ''' <summary>
    ''' Blocking variant: detaches both event handlers, flags exit, and, if the loader is running,
    ''' queues INT_EXIT_THREAD. It then polls every 100 ms up to 200 times, about 20 seconds. If the
    ''' thread ends in time, it waits up to another 10 seconds for IdleLoopCompleteEvent; otherwise
    ''' the thread is aborted.
    ''' </summary>
    Private Sub OldStopBackGroundProcess()
        If lastTLEventHandler IsNot Nothing Then
            RemoveHandler TLEvent, lastTLEventHandler
        End If
        If lastIdleLoopStatusHandler IsNot Nothing Then
            RemoveHandler IdleLoopStatus, lastIdleLoopStatusHandler
        End If
        Interlocked.Exchange(m_bExitIdleLoop, True)
        If m_threadBGLoader.IsAlive Then
            PushCommand("INT_EXIT_THREAD", 0)
            Dim count As Integer = 200
            Do
                Thread.Sleep(100)
                If Not m_threadBGLoader.IsAlive Then
                    IdleLoopCompleteEvent.WaitOne(10000, False)
                    Return
                End If
                count -= 1
            Loop While count <> 0
            m_threadBGLoader.Abort()
        End If
    End Sub

#End Region

End Class
