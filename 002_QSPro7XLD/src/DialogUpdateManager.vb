' Runs a modal dialog that checks one player for a newer X-App manager or firmware and, if the
' user chooses, installs it through the shared loader. RunDialog stores the player, the update
' kind and two file addresses on the shared instance and shows it. The Load handler then starts a
' check-only action. The loader reports back through LoadEventMessage, which moves each call onto
' the UI thread, shows the text and enables Start Update when a completed check finds a newer
' version. Starting the update issues the same command with the check flag cleared, and the window
' cannot be closed while either operation runs.
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports PlayerMP7XX
Imports System
Imports System.Net.Sockets
Imports System.IO.StringReader
Imports System.IO.StringWriter
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Timers


Public Class DialogUpdateManager
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' One shared instance serves every RunDialog call, so fields set by an earlier call stay until
    ''' they are overwritten.
    ''' </summary>
    Private Shared DLG As New DialogUpdateManager
    Private mLoader As TNETLoader
    ''' <summary>
    ''' FormClosing reads this flag. Only EnableItems changes it, and it stays false while a check
    ''' or an update is running.
    ''' </summary>
    Private mAllowClose As Boolean = True
    Private mPlayer As PlayerObj = Nothing
    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    Private Delegate Sub LoadEventMessagDelegate(ByVal eo As TNETLoader.TLEventObj)
    Private mUpdateType As UpdateType = UpdateType.ut_xapp_manager
    Private mUpdateMP7XXFileURL As String = ""
    Private mUpdateMP800FileURL As String = ""
    ''' <summary>
    ''' Tells LoadEventMessage whether a completion ends a check, which may offer an update, or ends
    ''' the update itself, which only unlocks Exit.
    ''' </summary>
    Private myState As OpState = OpState.op_CheckForUpdates
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click, btnExit.Click
        Me.Close()
    End Sub

    Private Enum EnableState As Integer
        es_start = 0
        es_update_available = 1
        es_no_update_available = 2
        es_update_complete = 3
        es_update_in_process = 4
    End Enum

    Private Enum OpState As Integer
        op_CheckForUpdates = 0
        op_Updating = 1
    End Enum

    ''' <summary>
    ''' Maps each stage to button and close state. Start and in-process lock everything. Complete
    ''' and no-update allow only Exit. Update-available allows both Start Update and Exit.
    ''' </summary>
    Private Sub EnableItems(ByVal es As EnableState)
        Select Case (es)
            Case EnableState.es_start
                btnStartUpdate.Enabled = False
                btnExit.Enabled = False
                mAllowClose = False
            Case EnableState.es_update_in_process
                btnStartUpdate.Enabled = False
                btnExit.Enabled = False
                mAllowClose = False
            Case EnableState.es_update_complete
                btnStartUpdate.Enabled = False
                btnExit.Enabled = True
                mAllowClose = True
            Case EnableState.es_update_available
                btnStartUpdate.Enabled = True
                btnExit.Enabled = True
                mAllowClose = True
            Case EnableState.es_no_update_available
                btnStartUpdate.Enabled = False
                btnExit.Enabled = True
                mAllowClose = True
        End Select
    End Sub

    Public Sub AddMessage(ByVal msg As String)
        ' Loader events can arrive on other threads. Invoke runs the same method synchronously on
        ' the UI thread, which owns the text box.
        If Me.InvokeRequired = True Then
            Dim orw As AddMessageDelegate = AddressOf AddMessage
            Me.Invoke(orw, New Object() {msg})
        Else
            Dim i As Integer
            Dim m As String = msg
            Const MAX_LINE_COUNT As Integer = 10

            If tbMessage.Lines.Length > 100 Then
                Dim keepList As List(Of String) = New List(Of String)
                For i = 0 To tbMessage.Lines.Length - 1 - MAX_LINE_COUNT
                    keepList.Add(tbMessage.Lines(i + MAX_LINE_COUNT))
                Next
                tbMessage.ResetText()
                tbMessage.Lines = keepList.ToArray()
                tbMessage.AppendText(m + vbNewLine)
            Else
                tbMessage.AppendText(m + vbNewLine)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Messages are only shown. An error shows its text and unlocks Exit. A completion unlocks
    ''' Exit, and its version data is examined only while checking, with zero errors and a non-null
    ''' Tag.
    ''' </summary>
    Public Sub LoadEventMessage(ByVal eo As TNETLoader.TLEventObj)
        If Me.InvokeRequired = True Then
            Dim ld As LoadEventMessagDelegate = AddressOf LoadEventMessage
            Me.Invoke(ld, New Object() {eo})
        Else
            Select Case (eo.EventType)
                Case TNETLoader.TLEventType.ETMessage
                    AddMessage(eo.Message)
                Case TNETLoader.TLEventType.ETError
                    AddMessage(eo.Message)
                    EnableItems(EnableState.es_update_complete)
                Case TNETLoader.TLEventType.ETOperationComplete
                    ' The dialog is first set to Exit-only so that a check finding nothing newer
                    ' ends there. The branches below raise it to update-available.
                    EnableItems(EnableState.es_update_complete)
                    Dim cs As TNETLoader.CompleteStatus = eo.EventTypeData
                    If (cs.errorCount = 0) Then
                        If (myState = OpState.op_CheckForUpdates) Then
                            If (IsNothing(cs.Tag) = False) Then
                                If (Me.mUpdateType = UpdateType.ut_xapp_manager) Then
                                    ' The Tag's type follows the command that was issued, so the
                                    ' cast must match mUpdateType: the X-App manager result here
                                    ' and the firmware result in the other branch.
                                    Dim um_vi As TNETLoader.ct_update_xapp_manager = cs.Tag
                                    If (um_vi.bUpdateAvailable = True) Then
                                        ' An update is offered only when it is flagged available
                                        ' and the new version is strictly greater. An equal
                                        ' version leaves Start Update disabled.
                                        If (um_vi.NewVersion > um_vi.PlayerVersion) Then
                                            AddMessage("There is a new version available.")
                                            AddMessage("Click Start Update to update the player X-App manager." + vbNewLine)
                                            EnableItems(EnableState.es_update_available)
                                        End If
                                    End If
                                Else
                                    Dim um_vi As TNETLoader.ct_update_firmware = cs.Tag
                                    If (um_vi.bUpdateAvailable = True) Then
                                        If (um_vi.NewVersion > um_vi.PlayerVersion) Then
                                            AddMessage("There is a new version available.")
                                            AddMessage("Click Start Update to update the player firmware (update could take 5 or more minutes)" + vbNewLine)
                                            EnableItems(EnableState.es_update_available)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' The fields must be set before ShowDialog because the Load handler reads them to start the
    ''' check. The buttons only close the form, so the result comes from however it was closed.
    ''' </summary>
    Public Shared Function RunDialog(ByVal player As PlayerObj, ByVal type As UpdateType, ByVal updateMP700FileUrl As String, ByVal updateMP800FileUrl As String) As DialogResult
        DLG.mPlayer = player
        DLG.mUpdateType = type
        DLG.mUpdateMP7XXFileURL = updateMP700FileUrl
        DLG.mUpdateMP800FileURL = updateMP800FileUrl
        If type = UpdateType.ut_xapp_manager Then
            DLG.Text = "Update Player X-App Manager"
        Else
            DLG.Text = "Update Player Firmware"
        End If
        Return DLG.ShowDialog()
    End Function
    Public Enum UpdateType As Integer
        ut_firmware = 0
        ut_xapp_manager = 1
    End Enum


    ''' <summary>
    ''' Sends the same command as the check, but with bCheckForUpdateOnly false.
    ''' </summary>
    Private Sub btnStartUpdate_Click(sender As Object, e As EventArgs) Handles btnStartUpdate.Click

        If (Me.mUpdateType = UpdateType.ut_xapp_manager) Then
            mLoader.SetTLEventHandler(AddressOf LoadEventMessage)
            Dim args As New TNETLoader.args_update_xapp_manager
            args.player = mPlayer
            args.bCheckForUpdateOnly = False
            args.UpdateMP7XXFileAddress = Me.mUpdateMP7XXFileURL
            args.UpdateMP800FileAddress = Me.mUpdateMP800FileURL
            EnableItems(EnableState.es_update_in_process)
            ' The state changes before PerformAction, so the completion that follows is not
            ' treated as another check and cannot re-enable Start Update.
            myState = OpState.op_Updating
            mLoader.PerformAction(TNETLoader.Commands.update_xapp_manager, args)
        Else
            mLoader.SetTLEventHandler(AddressOf LoadEventMessage)
            Dim args As New TNETLoader.args_update_firmware
            args.player = mPlayer
            args.bCheckForUpdateOnly = False
            args.UpdateMP7XXFileAddress = Me.mUpdateMP7XXFileURL
            args.UpdateMP800FileAddress = Me.mUpdateMP800FileURL
            EnableItems(EnableState.es_update_in_process)
            myState = OpState.op_Updating
            mLoader.PerformAction(TNETLoader.Commands.update_firmware, args)
        End If
    End Sub

    Private Sub DialogUpdateManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The loader must be assigned before the check below, which calls mLoader.
        mLoader = Main.TNETLoader
        ' Locks the buttons and the close action before the check starts. The first completion or
        ' error unlocks them.
        EnableItems(EnableState.es_start)
        tbPlayerName.Text = Me.mPlayer.PlayerName
        tbMessage.Clear()
        If Me.mUpdateType = UpdateType.ut_xapp_manager Then
            StartCheckPlayerManagerVersion()
        Else
            StartCheckPlayerFirmwareVersion()
        End If
    End Sub

    Private Sub StartCheckPlayerManagerVersion()
        mLoader.SetTLEventHandler(AddressOf LoadEventMessage)
        Dim args As New TNETLoader.args_update_xapp_manager
        args.player = mPlayer
        args.bCheckForUpdateOnly = True
        args.UpdateMP7XXFileAddress = Me.mUpdateMP7XXFileURL
        args.UpdateMP800FileAddress = Me.mUpdateMP800FileURL
        ' Set before PerformAction so that the completion event is handled as the result of a
        ' check.
        myState = OpState.op_CheckForUpdates
        mLoader.PerformAction(TNETLoader.Commands.update_xapp_manager, args)
    End Sub

    Private Sub StartCheckPlayerFirmwareVersion()
        mLoader.SetTLEventHandler(AddressOf LoadEventMessage)
        Dim args As New TNETLoader.args_update_firmware
        args.player = mPlayer
        args.bCheckForUpdateOnly = True
        args.UpdateMP7XXFileAddress = Me.mUpdateMP7XXFileURL
        args.UpdateMP800FileAddress = Me.mUpdateMP800FileURL
        myState = OpState.op_CheckForUpdates
        mLoader.PerformAction(TNETLoader.Commands.update_firmware, args)
    End Sub

    ''' <summary>
    ''' While mAllowClose is false, every close request is cancelled, including the title-bar
    ''' button.
    ''' </summary>
    Private Sub DialogUpdateManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If mAllowClose = False Then
            e.Cancel = True
        End If
    End Sub
End Class
