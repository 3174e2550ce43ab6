' Stands in for the player SDK: the commander object (SNMP access, MIB loading, and commands run in the background).
''' <summary>
''' A status the commander reports to a command's callback.
''' </summary>
Public Class MP400AStatus
    Public status_code As MP400ACommander.StatusCode
    Public command_name As String = ""
    ''' <summary>The userData given to Command.</summary>
    Public userDataObj As Object
    Public extStatusObj As Object
End Class

Public Class XAPPDef
    Public FriendlyName As String = ""
End Class

Public Class MP400ACommander

    Public Enum SNMPLib
        NTW = 0
    End Enum

    Public Enum Commands
        RUN_XAPP_MANAGER_COMMAND
        ENABLE_MP400A_MODE
        run_download
        GetDeviceInfo
        run_snmp_get_command
        run_snmp_set_command
        SystemReboot
        ChangeIP
        SystemUpdate
    End Enum

    Public Enum StatusCode
        end_of_command_result
        end_of_command_success
        es_snmp_get_result
        ERROR_TIMEOUT_RESPONSE
        MP400A_INFO_ERROR_RESPONSE
        MP400A_INFO_SUCCESS_RESPONSE
        MP400A_INFO_RESULT_RESPONSE
        MP400A_INFO_SNMP_DATA_RESPONSE
    End Enum

    Public Enum PlayerState
        PLAYER_IDLE
    End Enum

    Public Class es_current_status
        Public player_state As PlayerState = PlayerState.PLAYER_IDLE
        Public BrowserPlaying As Boolean
        Public BrowserURL As String = ""
        Public VideoPlaying As Boolean
        Public VideoFile As String = ""
    End Class

    Public Class args_run_snmp_get_command
        ''' <summary>The full object name, prefix included.</summary>
        Public snmp_command As String = ""
    End Class

    Public Class args_run_snmp_set_command
        Public snmp_command As String = ""
        Public value As Object
        Public valueType As ISNMPCommander.Type = ISNMPCommander.Type.String
        ''' <summary>Then sets system.configSave.0 to 1.</summary>
        Public doConfigSave As Boolean
        ''' <summary>Then sets system.rebootSystem.0 to 1.</summary>
        Public doReboot As Boolean
    End Class

    Public Class args_xapp_manager_command
        Public Command As String = ""
        Public port As Integer = 12889
    End Class

    Public Class es_snmp_get_result
        ''' <summary>The value as text.</summary>
        Public snmpResult As Object
    End Class

    Public Class es_xapp_manager_command_result
        Public result As String = ""
    End Class

    Public Delegate Sub StatusCallBack(ByVal ms As MP400AStatus)

    Private Const SNMPPort As Integer = 161

    Private ReadOnly mMIB As New MIBTree
    Private ReadOnly mSNMP As SNMPCommanderNTW
    Private mOIDPrefix As String = ""

    Public Sub New(ByVal snmpLib As SNMPLib)
        mSNMP = New SNMPCommanderNTW(mMIB)
    End Sub

    Public ReadOnly Property SNMP() As ISNMPCommander
        Get
            Return mSNMP
        End Get
    End Property

    ''' <summary>
    ''' Reads the MIB files of mibDir (a missing folder adds nothing); oidPrefix is the name path of the player objects,
    ''' used for the config save and reboot that a set command may ask for.
    ''' </summary>
    Public Sub Initialize(ByVal mibDir As String, ByVal oidPrefix As String)
        mMIB.LoadFolder(mibDir)
        mOIDPrefix = oidPrefix
    End Sub

    Public Shared Function StatusCodeToString(ByVal code As StatusCode) As String
        Select Case code
            Case StatusCode.end_of_command_result
                Return "Command ended without success"
            Case StatusCode.end_of_command_success
                Return "Command completed successfully"
            Case StatusCode.es_snmp_get_result
                Return "SNMP get result"
            Case StatusCode.ERROR_TIMEOUT_RESPONSE
                Return "No response from player"
            Case StatusCode.MP400A_INFO_ERROR_RESPONSE
                Return "Player reported an error"
            Case StatusCode.MP400A_INFO_SUCCESS_RESPONSE
                Return "Player reported success"
            Case StatusCode.MP400A_INFO_RESULT_RESPONSE
                Return "Player result"
            Case StatusCode.MP400A_INFO_SNMP_DATA_RESPONSE
                Return "Player SNMP data"
        End Select
        Return code.ToString()
    End Function

    Public Sub Command(ByVal commandName As String, ByVal ip As String, ByVal port As Integer, ByVal args As Object, ByVal userData As Object, ByVal callback As StatusCallBack, ByVal async As Boolean)
        Command(CType([Enum].Parse(GetType(Commands), commandName), Commands), ip, port, args, userData, callback, async)
    End Sub

    ''' <summary>
    ''' Runs a command (in the background when async) and reports its statuses to callback. port is the remote console
    ''' port; SNMP goes to 161 and an X-App manager command to args.port.
    ''' </summary>
    Public Sub Command(ByVal cmd As Commands, ByVal ip As String, ByVal port As Integer, ByVal args As Object, ByVal userData As Object, ByVal callback As StatusCallBack, ByVal async As Boolean)
        Dim work As WaitCallback = Sub(state As Object) RunCommand(cmd, ip, args, userData, callback)
        If async Then
            ThreadPool.QueueUserWorkItem(work)
        Else
            work(Nothing)
        End If
    End Sub

    Private Sub RunCommand(ByVal cmd As Commands, ByVal ip As String, ByVal args As Object, ByVal userData As Object, ByVal callback As StatusCallBack)
        Select Case cmd
            Case Commands.run_snmp_get_command
                Dim a As args_run_snmp_get_command = CType(args, args_run_snmp_get_command)
                Dim r As SNMPResult = mSNMP.SNMPGet(a.snmp_command, ip, SNMPPort, "")
                If r.snmpError Then
                    Report(callback, cmd, userData, StatusCode.end_of_command_result, r)
                Else
                    Dim es As New es_snmp_get_result
                    es.snmpResult = r.resultMessage
                    Report(callback, cmd, userData, StatusCode.es_snmp_get_result, es)
                    Report(callback, cmd, userData, StatusCode.end_of_command_success, r)
                End If
            Case Commands.run_snmp_set_command
                Dim a As args_run_snmp_set_command = CType(args, args_run_snmp_set_command)
                Dim r As SNMPResult = mSNMP.SNMPSet(a.snmp_command, ip, SNMPPort, "", a.value, a.valueType)
                If Not r.snmpError AndAlso a.doConfigSave Then
                    r = mSNMP.SNMPSet(mOIDPrefix & ".system.configSave.0", ip, SNMPPort, "", 1, ISNMPCommander.Type.Integer)
                End If
                If Not r.snmpError AndAlso a.doReboot Then
                    r = mSNMP.SNMPSet(mOIDPrefix & ".system.rebootSystem.0", ip, SNMPPort, "", 1, ISNMPCommander.Type.Integer)
                End If
                Report(callback, cmd, userData, If(r.snmpError, StatusCode.end_of_command_result, StatusCode.end_of_command_success), r)
            Case Commands.RUN_XAPP_MANAGER_COMMAND
                Dim a As args_xapp_manager_command = CType(args, args_xapp_manager_command)
                Dim response As String = ""
                Dim errorMessage As String = ""
                If Not XAPPManagerComm.SendCommand(ip, a.Command, response, errorMessage, a.port) Then
                    Report(callback, cmd, userData, StatusCode.ERROR_TIMEOUT_RESPONSE, errorMessage)
                Else
                    Dim es As New es_xapp_manager_command_result
                    es.result = response
                    If response = "ERROR" OrElse response = "UNKNOWN COMMAND" Then
                        Report(callback, cmd, userData, StatusCode.MP400A_INFO_ERROR_RESPONSE, es)
                    Else
                        Report(callback, cmd, userData, StatusCode.MP400A_INFO_RESULT_RESPONSE, es)
                        Report(callback, cmd, userData, StatusCode.MP400A_INFO_SUCCESS_RESPONSE, es)
                    End If
                End If
            Case Else
                Report(callback, cmd, userData, StatusCode.end_of_command_result, "Command not available: " & cmd.ToString())
        End Select
    End Sub

    Private Shared Sub Report(ByVal callback As StatusCallBack, ByVal cmd As Commands, ByVal userData As Object, ByVal code As StatusCode, ByVal ext As Object)
        If callback Is Nothing Then Return
        Dim ms As New MP400AStatus
        ms.status_code = code
        ms.command_name = cmd.ToString()
        ms.userDataObj = userData
        ms.extStatusObj = ext
        callback(ms)
    End Sub
End Class
