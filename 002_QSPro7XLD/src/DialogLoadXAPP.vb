' Modal dialog that installs, erases, or reads the version of an application package on a
' networked player chosen from a combo box. Load and erase go through the loader taken from Main:
' each click installs its own event handler on the loader, locks the controls, and starts the
' command. Loader events are marshalled to the UI thread, where they append progress text and
' unlock the controls when an error or completion arrives. Version queries go through Main's
' MP400A commander instead, whose status callback carries the command arguments back in a
' user-data object so each reply can be matched to its request.
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports WeOnlyDo.API
Imports System.Net.Sockets

Imports PlayerMP7XX
Imports EncryptionClassLibrary
Imports Oli.Controls
Public Class DialogLoadXAPP
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Wraps an application definition so a list control shows its friendly name through ToString.
    ''' </summary>
    Private Class XAPPItem
        Public xd As XAPPDef
        Public Overrides Function ToString() As String
            Return xd.FriendlyName
        End Function
    End Class

    Private Loader As TNETLoader
    ''' <summary>
    ''' Combo box entry for one player, holding the PlayerObj that load, erase and version actions
    ''' send to.
    ''' </summary>
    Private Class PlayerItem

        Private m_po As PlayerObj
        Private mCurrentTime As String

        Public Property PlayerObject() As PlayerObj
            Get
                Return m_po
            End Get
            Set(ByVal value As PlayerObj)
                m_po = value
            End Set
        End Property

        ''' <summary>
        ''' Text shown in cbPlayer as "name, ip"; the sorted combo orders players by this string,
        ''' and the empty-selection checks read it back through cbPlayer.Text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return m_po.PlayerName & ", " & m_po.IPAddress
        End Function

        Public Sub New(ByVal po As PlayerObj)
            m_po = po
        End Sub

    End Class

    Private m_SelectedPlayerIP As String = ""
    Private m_players As List(Of PlayerObj)

    Private mAllowClose As Boolean = False
    Private bXAPPInitialized As Boolean = False
    ''' <summary>
    ''' One shared instance is reused by every RunDialog call, so field values such as
    ''' m_SelectedPlayerIP carry over between showings unless they are overwritten.
    ''' </summary>
    Private Shared DLG As New DialogLoadXAPP

    ''' <summary>
    ''' Stores the IP that Initialize uses to preselect a player, then shows the dialog modally and
    ''' returns how it was closed.
    ''' </summary>
    Public Shared Function RunDialog(ByVal selectedPlayerIP As String) As Windows.Forms.DialogResult
        DLG.m_SelectedPlayerIP = selectedPlayerIP
        Return DLG.ShowDialog()
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Dim OpenFileDialog1 As New System.Windows.Forms.OpenFileDialog()
        OpenFileDialog1.Filter = "MP7XX Application File (*.tgz)|*.tgz"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            tbApplicationFile.Text = OpenFileDialog1.FileName

        End If
    End Sub

    ''' <summary>
    ''' Maps each phase to control states: start, error and success all unlock everything except
    ''' Cancel; a running load or erase leaves only Cancel enabled; a version query disables every
    ''' button, including Cancel.
    ''' </summary>
    Private Sub EnableItems(ByVal es As EnableState)
        Dim bItemsToChange As Boolean = False

        Select Case es
            Case EnableState.es_start
                Me.btnExit.Enabled = True
                Me.btnLoadApp.Enabled = True
                Me.btnCancel.Enabled = False
                bItemsToChange = True

            Case EnableState.es_start_load_app
                Me.btnExit.Enabled = False
                Me.btnLoadApp.Enabled = False
                Me.btnCancel.Enabled = True
                bItemsToChange = False

            Case EnableState.es_load_app_error
                Me.btnExit.Enabled = True
                Me.btnLoadApp.Enabled = True
                Me.btnCancel.Enabled = False
                bItemsToChange = True
            Case EnableState.es_load_app_success
                Me.btnExit.Enabled = True
                Me.btnLoadApp.Enabled = True
                Me.btnCancel.Enabled = False
                bItemsToChange = True
            Case EnableState.es_start_get_ver
                Me.btnExit.Enabled = False
                Me.btnLoadApp.Enabled = False
                Me.btnCancel.Enabled = False
                bItemsToChange = False

        End Select

        ' Erase, Get Version, Browse, the file box and the player list all follow the same flag,
        ' so none of them can be used while a command is running.
        Me.btnEraseApplication.Enabled = bItemsToChange
        Me.btnGetVersion.Enabled = bItemsToChange

        If bItemsToChange Then
            Me.btnBrowse.Enabled = True
            Me.tbApplicationFile.Enabled = True
        Else
            Me.btnBrowse.Enabled = False
            Me.tbApplicationFile.Enabled = False
        End If
        Me.cbPlayer.Enabled = bItemsToChange
    End Sub

    ''' <summary>
    ''' Cancel is disabled at once so it cannot be clicked twice; the loader then reports the
    ''' outcome through the handler installed by the last load or erase.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        AddMessage("Canceling operation ...")
        Me.btnCancel.Enabled = False

        Loader.Cancel()
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Public Enum EnableState
        es_start
        es_start_load_app

        es_load_app_error
        es_load_app_success
        es_start_get_ver


    End Enum

    ''' <summary>
    ''' Checks that a player is chosen, builds the load arguments from the selected player, the
    ''' server port setting and the file path, then hands them to the loader.
    ''' </summary>
    Private Sub btnLoadApp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoadApp.Click

        If Me.cbPlayer.Text.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select a player", "")
            Exit Sub
        End If

        ' The loader keeps one handler at a time, so this replaces any erase handler and routes
        ' this command's events to LoadXAPPEventMessage.
        Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf LoadXAPPEventMessage))
        Dim fxapp As String = ""
        If Me.tbApplicationFile.Text.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select a valid application file!", "")
            Exit Sub
        End If

        fxapp = Me.tbApplicationFile.Text

        Dim args As New TNETLoader.loadXAPP
        Dim pi As PlayerItem

        pi = Me.cbPlayer.SelectedItem
        args.player = pi.PlayerObject
        args.serverPort = My.Settings.httpServerPort
        args.XappFile = fxapp
        args.xapp_passcode = "XAPP_PASSCODE_PLACEHOLDER"

        ' In auto-IP mode the server address is left empty and the loader is told to detect it;
        ' otherwise the user's configured IP from Main is passed.
        If Main.IsAutoIP Then
            args.serverIP = ""
            args.bAutoDetectServerIP = True
        Else
            args.serverIP = Main.UserIP()
            args.bAutoDetectServerIP = False
        End If

        ' Controls are locked before the command starts, so no second action can begin until an
        ' error or completion event unlocks them.
        EnableItems(EnableState.es_start_load_app)
        AddMessage("Loading application ...")
        Loader.PerformAction(TNETLoader.Commands.load_xapp, args)

    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    ''' <summary>
    ''' Appends one line to the log; calls from other threads are re-posted to the UI thread with a
    ''' blocking Invoke.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String)

        If Me.InvokeRequired Then
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), New Object() {msg})
            Return
        End If

        ' Keeps the log bounded by dropping the oldest 10 lines once there are more than 100; for
        ' example, with 101 lines the loop copies entries 10 to 100 (91 lines) before the new
        ' message is appended.
        If Me.tbMessage.Lines.Length > 100 Then
            Dim nlines As New List(Of String)
            'dont delete.
            For i As Integer = 0 To Me.tbMessage.Lines.Length - 1 - 10
                nlines.Add(Me.tbMessage.Lines(i + 10))
            Next
            Me.tbMessage.ResetText()
            Me.tbMessage.Lines = nlines.ToArray
            Me.tbMessage.AppendText(msg + vbCrLf)
        Else
            Me.tbMessage.AppendText(msg + vbCrLf)
        End If
    End Sub

    Private Delegate Sub LoadXAPPEventMessagDelegate(ByVal eo As TNETLoader.TLEventObj)
    ''' <summary>
    ''' Receives loader events for a load; it runs on the UI thread because it may change controls,
    ''' and uses a blocking Invoke when called from another thread.
    ''' </summary>
    Public Sub LoadXAPPEventMessage(ByVal eo As TNETLoader.TLEventObj)
        If Me.InvokeRequired Then
            Me.Invoke(New LoadXAPPEventMessagDelegate(AddressOf LoadXAPPEventMessage), New Object() {eo})
            Return
        End If
        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETMessage
                Me.AddMessage(eo.Message)

            Case TNETLoader.TLEventType.ETError
                Me.AddMessage(eo.Message)
                EnableItems(EnableState.es_load_app_error)

            ' A completion event carries a CompleteStatus; a nonzero errorCount is treated as true
            ' and selects the error state, while zero selects success and adds the reboot notice.
            Case TNETLoader.TLEventType.ETOperationComplete
                Me.AddMessage(eo.Message)

                Me.btnExit.Enabled = True

                Dim cp As TNETLoader.CompleteStatus
                cp = eo.EventTypeData
                If cp.errorCount Then
                    EnableItems(EnableState.es_load_app_error)
                Else
                    EnableItems(EnableState.es_load_app_success)
                    AddMessage("New application will be in place after player has completed reboot")
                End If

            ' State events are accepted but produce no output.
            Case TNETLoader.TLEventType.ETState

        End Select
    End Sub

    ''' <summary>
    ''' Takes the loader from Main before anything can use it, resets the message and version boxes,
    ''' and fills the player list.
    ''' </summary>
    Private Sub DialogLoadXAPP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Loader = Main.TNETLoader
        EnableItems(EnableState.es_start)
        Me.tbMessage.Text = ""
        Me.tbXAPPVersion.Text = "?"
        Initialize()

    End Sub

    ''' <summary>
    ''' Asks for confirmation before erasing, then mirrors the load flow: it installs the erase
    ''' handler, locks the controls, and starts erase_xapp for the selected player.
    ''' </summary>
    Private Sub btnEraseApplication_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEraseApplication.Click
        If Me.cbPlayer.Text.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select a player", "")
            Exit Sub
        End If

        If CodeProject.Dialog.MsgBox.Show(Me, "This will erase any current application in the player. Click OK to continue.", "", _
           MessageBoxButtons.OKCancel) <> Windows.Forms.DialogResult.OK Then Return


        Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf EraseXAPPEventMessage))

        Dim args As New TNETLoader.eraseXAPP
        Dim pi As PlayerItem

        pi = Me.cbPlayer.SelectedItem
        args.player = pi.PlayerObject
        args.xapp_passcode = "XAPP_PASSCODE_PLACEHOLDER"

        EnableItems(EnableState.es_start_load_app)
        AddMessage("Erasing application ...")
        Loader.PerformAction(TNETLoader.Commands.erase_xapp, args)

    End Sub

    Private Delegate Sub EraseXAPPEventMessagDelegate(ByVal eo As TNETLoader.TLEventObj)
    ''' <summary>
    ''' Same handling as LoadXAPPEventMessage, except that a successful completion reports that the
    ''' application will be removed after reboot.
    ''' </summary>
    Public Sub EraseXAPPEventMessage(ByVal eo As TNETLoader.TLEventObj)
        If Me.InvokeRequired Then
            Me.Invoke(New EraseXAPPEventMessagDelegate(AddressOf EraseXAPPEventMessage), New Object() {eo})
            Return
        End If
        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETMessage
                Me.AddMessage(eo.Message)

            Case TNETLoader.TLEventType.ETError
                Me.AddMessage(eo.Message)
                EnableItems(EnableState.es_load_app_error)

            Case TNETLoader.TLEventType.ETOperationComplete
                Me.AddMessage(eo.Message)

                Me.btnExit.Enabled = True

                Dim cp As TNETLoader.CompleteStatus
                cp = eo.EventTypeData
                If cp.errorCount Then
                    EnableItems(EnableState.es_load_app_error)
                Else
                    EnableItems(EnableState.es_load_app_success)
                    AddMessage("Application will be removed once player has completed reboot")
                End If

            Case TNETLoader.TLEventType.ETState

        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the player list from PlayerDataObj. It selects the first entry in sorted order,
    ''' then switches to the entry whose IP matches m_SelectedPlayerIP when one was given.
    ''' </summary>
    Private Sub Initialize()

        Dim p As PlayerItem
        Dim pobj As PlayerObj

        Me.cbPlayer.Items.Clear()
        Me.cbPlayer.Sorted = True
        ' mAllowClose is set here; nothing shown in this dialog reads it.
        mAllowClose = True

        Dim players As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList()
        'from the list of player objects, populate the combo box.
        For Each pobj In players
            cbPlayer.Items.Add(New PlayerItem(pobj))
        Next

        ' Comparing with Nothing is true for an empty string, and a nonzero Count counts as true,
        ' so the first item is picked only when the list has entries and nothing is selected yet.
        If cbPlayer.Text = Nothing And cbPlayer.Items.Count Then
            cbPlayer.SelectedIndex = 0
        End If

        ' A nonzero length means a target IP was passed in; the first item whose IP matches it
        ' becomes the selection, and if none matches the earlier default stays.
        If m_SelectedPlayerIP.Length Then
            For Each p In cbPlayer.Items
                If p.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                    cbPlayer.SelectedItem = p
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' User data passed through the commander and returned with each status, so the handler can
    ''' recover the player address and the original command arguments.
    ''' </summary>
    Private Class MP400AUserData
        Public IPAddress As String
        Public Port As Integer
        Public PlayerID As String
        Public args As Object   'used to keep the args used for the command.
        Public Sub New(ByVal PlayerID As String, ByVal IPAddress As String, ByVal Port As Integer, ByVal cmdArgs As Object)
            Me.PlayerID = PlayerID
            Me.IPAddress = IPAddress
            Me.Port = Port
            Me.args = cmdArgs
        End Sub
    End Class

    Private Delegate Sub CommandStatusDelegate(ByVal ms As MP400AStatus, ByVal ud As MP400AUserData)

    ''' <summary>
    ''' Sends an xmCommand:GET_XAPP_VERSION request to the selected player on the manager port. The
    ''' reply arrives through CB_run_download, and the controls stay locked until DoCommandStatus
    ''' handles a success or error status.
    ''' </summary>
    Private Sub btnGetVersion_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetVersion.Click

        If Me.cbPlayer.Text.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select a player", "")
            Exit Sub
        End If

        Dim pi As PlayerItem

        pi = Me.cbPlayer.SelectedItem
        EnableItems(EnableState.es_start_get_ver)
        AddMessage("Getting version for " & Me.cbPlayer.Text & " ...")

        Dim args As New MP400ACommander.args_xapp_manager_command
        Dim cmd As MP400ACommander.Commands = MP400ACommander.Commands.RUN_XAPP_MANAGER_COMMAND
        Dim ip As String = pi.PlayerObject.IPAddress
        Dim port As Integer = 0

        args.Command = "xmCommand:GET_XAPP_VERSION"
        args.port = MP700DEF.XMPORT
        ' The args object is passed both as the command and inside the user data, which lets
        ' DoCommandStatus check which command a reply belongs to.
        Main.MP400ACommander.Command(cmd, ip, port, args, New MP400AUserData("", ip, port, args), New MP400ACommander.StatusCallBack(AddressOf CB_run_download), True)


    End Sub

    ''' <summary>
    ''' Uses BeginInvoke, so the commander's thread posts the status to the UI thread and continues
    ''' without waiting for it to be handled.
    ''' </summary>
    Private Sub CommandStatus(ByVal ms As PlayerMP7XX.MP400AStatus, ByVal ud As MP400AUserData)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New CommandStatusDelegate(AddressOf CommandStatus), New Object() {ms, ud})
            Return
        End If

        DoCommandStatus(ms, ud)


    End Sub

    ''' <summary>
    ''' Commander callback; it forwards the status and its user data to CommandStatus for handling
    ''' on the UI thread.
    ''' </summary>
    Private Sub CB_run_download(ByVal ms As PlayerMP7XX.MP400AStatus)

        Dim ipaddress As String
        Dim playerID As String
        Dim ud As MP400AUserData

        If IsNothing(ms.userDataObj) = False Then
            ud = ms.userDataObj
            ipaddress = ud.IPAddress
            playerID = ud.PlayerID
        End If
        CommandStatus(ms, ms.userDataObj)

    End Sub

    ''' <summary>
    ''' Handles commander status on the UI thread. Timeout and error replies unlock the controls
    ''' and, for a version request, report failure and reset the version box to "?". Result and
    ''' SNMP-data replies put the returned text into the version box.
    ''' </summary>
    Private Sub DoCommandStatus(ByVal ms As PlayerMP7XX.MP400AStatus, ByVal ud As MP400AUserData)

        Dim ipaddress As String
        Dim playerID As String
        Dim port As String


        If IsNothing(ud) = False Then
            ipaddress = ud.IPAddress
            playerID = ud.PlayerID
            port = ud.Port
        End If
        Dim scMessage As String = PlayerMP7XX.MP400ACommander.StatusCodeToString(ms.status_code)

        Select Case ms.status_code
            ' Both a timeout and an explicit error reply restore the controls using the success
            ' state, which enables the same controls as the error state.
            Case MP400ACommander.StatusCode.ERROR_TIMEOUT_RESPONSE, MP400ACommander.StatusCode.MP400A_INFO_ERROR_RESPONSE
                EnableItems(EnableState.es_load_app_success)
                Dim args As Object
                Select Case ms.command_name
                    Case MP400ACommander.Commands.ENABLE_MP400A_MODE.ToString
                    Case MP400ACommander.Commands.RUN_XAPP_MANAGER_COMMAND.ToString

                        args = CType(ud.args, PlayerMP7XX.MP400ACommander.args_xapp_manager_command)
                        If args.Command.Contains("GET_XAPP_VERSION") Then
                            AddMessage("Failed to get version for " & Me.cbPlayer.Text)
                            tbXAPPVersion.Text = "?"
                        End If
                End Select

            Case MP400ACommander.StatusCode.MP400A_INFO_SUCCESS_RESPONSE
                EnableItems(EnableState.es_load_app_success)
                Select Case ms.command_name
                    Case MP400ACommander.Commands.RUN_XAPP_MANAGER_COMMAND.ToString
                        Dim args As PlayerMP7XX.MP400ACommander.args_xapp_manager_command
                        args = ud.args
                        If Not args.Command.Contains("SET_TOKEN") _
                        AndAlso Not args.Command.Contains("ERASE_XAPP") _
                        AndAlso Not args.Command.Contains("GET_XAPP_VERSION") Then

                        End If

                End Select

            ' The result payload arrives in extStatusObj as an xapp manager result, and its text
            ' is shown as the version.
            Case MP400ACommander.StatusCode.MP400A_INFO_RESULT_RESPONSE
                Dim xresp As MP400ACommander.es_xapp_manager_command_result = ms.extStatusObj
                Dim msg As String
                msg = String.Format("Got version for {0}: {1}", Me.cbPlayer.Text, xresp.result)
                AddMessage(msg)
                Me.tbXAPPVersion.Text = xresp.result

            ' When the reply comes as SNMP data, the version is read from snmpResult instead.
            Case MP400ACommander.StatusCode.MP400A_INFO_SNMP_DATA_RESPONSE
                Dim xresp As MP400ACommander.es_snmp_get_result = ms.extStatusObj
                Dim args As MP400ACommander.args_run_snmp_get_command = ud.args

                AddMessage("Got version for " & Me.cbPlayer.Text & ": " & xresp.snmpResult)
                Me.tbXAPPVersion.Text = xresp.snmpResult

        End Select


    End Sub

End Class
