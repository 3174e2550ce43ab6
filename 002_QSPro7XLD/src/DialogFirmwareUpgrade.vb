''' <summary>
''' Lets the user check players and choose a .bin or .tar file, then hands a firmware or software
''' upgrade request to the shared TNETLoader and logs its events into a timestamped message box.
''' Starting a run hooks ExtStatusTlEvent to the loader's events and routes the Cancel button
''' through the CancelRequest event to ExtCancelRequested, which calls Loader.Cancel. EnableOKButton
''' switches the controls and mAllowClose together: false while a run is active, true again when the
''' loader reports ETOperationComplete. FormClosing refuses to close while mAllowClose is false.
''' AddMessage and EnableOKButton use Invoke so they can be called from threads other than the one
''' that owns the form.
''' </summary>
Public Class DialogFirmwareUpgrade

    Public Delegate Sub CancelRequestHandler()
    Public Event CancelRequest As CancelRequestHandler

    Private Delegate Sub AddMessageDelegate(ByVal msg As String, ByVal NoCR As Boolean)
    Private Delegate Sub EnableOkButtonDelagate(ByVal enabled As Boolean)

    Private Loader As TNETLoader

    ''' <summary>
    ''' Remembers the handler attached by SetCancelRequestHandler so the next call can detach it
    ''' first; repeated runs therefore leave one handler from this method on CancelRequest, not one
    ''' per run.
    ''' </summary>
    Private lastCancelRequestHandler As CancelRequestHandler
    ''' <summary>
    ''' Set by PresetSelectedPlayer before the form loads; FillPlayerList checks the list entry
    ''' whose MACAddress equals it.
    ''' </summary>
    Private m_SelectedPlayerMAC As String = ""

    Private mAllowClose As Boolean ' set when ALL operations have been complete

    Public Sub PresetSelectedPlayer(ByVal playerMAC As String)
        m_SelectedPlayerMAC = playerMAC
    End Sub

    ''' <summary>
    ''' Replaces the previous handler rather than adding to it, so a single Cancel click calls
    ''' Loader.Cancel once even after several runs.
    ''' </summary>
    Public Sub SetCancelRequestHandler(ByVal cancelHandler As CancelRequestHandler)
        If lastCancelRequestHandler IsNot Nothing Then RemoveHandler CancelRequest, lastCancelRequestHandler
        lastCancelRequestHandler = cancelHandler
        AddHandler CancelRequest, cancelHandler
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RaiseCancelRequest()
    End Sub


    ''' <summary>
    ''' Prefixes msg with the current local time as yyyy-MM-dd HH:mm:ss and ": ". With NoCR set, no
    ''' line break is added, so the next message continues on the same line.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String, Optional ByVal NoCR As Boolean = False)
        Dim strDate As String
        Dim dnow As Date
        ' Invoke is synchronous: it re-enters this method on the form's thread with the same
        ' arguments and makes the calling thread wait until the text is appended.
        If Me.InvokeRequired Then
            Invoke(New AddMessageDelegate(AddressOf AddMessage), msg, NoCR)
        Else
            dnow = Now()
            strDate = dnow.ToString("yyyy-MM-dd HH:mm:ss") & ": " & msg
            If (NoCR) Then
                Me.tbMessage.AppendText(strDate)
            Else
                Me.tbMessage.AppendText(strDate & Microsoft.VisualBasic.vbCrLf)
            End If
        End If
    End Sub

    Private Sub RunFirmwareUpgrade( _
            ByVal IsFirmware As Boolean, _
            ByVal plist As List(Of PlayerObj), _
            ByVal filename As String)
        ' The loader is the application-wide Main.TNETLoader. Its event handler and the cancel
        ' handler are set again on every run.
        Loader = Main.TNETLoader
        Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)
        SetCancelRequestHandler(AddressOf ExtCancelRequested)
        ' Puts the dialog into the running state before the action starts, which locks the inputs
        ' and blocks closing. Only an ETOperationComplete event switches it back.
        EnableOKButton(False)

        Dim udata As New TNETLoader.UpgradeData
        udata.players = plist
        udata.serverPort = CInt(My.Settings.httpServerPort)
        udata.IsFirmware = IsFirmware
        udata.fileName = filename
        ' In auto-IP mode, serverIP is left empty and the flag asks the loader to find the server
        ' address. Otherwise the user's configured IP is passed.
        If (Main.IsAutoIP()) Then
            udata.serverIP = ""
            udata.bAutoDetectServerIP = True
        Else
            udata.serverIP = Main.UserIP()
            udata.bAutoDetectServerIP = False
        End If
        ' The action name string chooses the upgrade kind; IsFirmware is also carried inside
        ' udata.
        If (IsFirmware) Then
            Loader.PerformAction("FIRMWARE_UPGRADE", udata)
        Else
            Loader.PerformAction("SOFTWARE_UPGRADE", udata)
        End If
    End Sub

    Private Sub ExtLoaderStatusUpdate(ByVal message As String)
    End Sub

    Private Sub ExtLoaderComplete(ByVal err As Boolean, ByVal message As String)
        AddMessage(message, False)
        EnableOKButton(True)
    End Sub

    Private Sub ExtCancelRequested()
        AddMessage("Canceling operation ...", False)
        Loader.Cancel()
    End Sub

    Private Sub ExtStatusTlEvent(ByVal eo As TNETLoader.TLEventObj)
        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETOperationComplete
                AddMessage(eo.Message, False)
                EnableOKButton(True)
            Case TNETLoader.TLEventType.ETMessage
                ' Download progress text is logged without a player prefix. Other messages, and
                ' errors below, are prefixed as "name, ip: message".
                If (eo.Message.Contains("Downloading file")) Then
                    AddMessage(eo.Message, False)
                Else
                    AddMessage(eo.PlayerName & ", " & eo.PlayerIP & ": " & eo.Message, False)
                End If
            Case TNETLoader.TLEventType.ETError
                AddMessage(eo.PlayerName & ", " & eo.PlayerIP & ": " & eo.Message, False)
            Case TNETLoader.TLEventType.ETProgressCounter
                AddMessage(eo.Message, False)
            Case Else
                ' Event types not handled above are logged with their numeric value, so new loader
                ' event types still appear in the log.
                AddMessage("UNKNOWN MESSAGE TYPE:" & CInt(eo.EventType) & "," & eo.Message, False)
        End Select
    End Sub

    Private Sub RaiseCancelRequest()
        RaiseEvent CancelRequest()
    End Sub
    ''' <summary>
    ''' true means idle: OK, the file groups and the player list are enabled, Cancel is disabled and
    ''' closing is allowed. false means the reverse.
    ''' </summary>
    Public Sub EnableOKButton(ByVal enabled As Boolean)
        If (Me.InvokeRequired) Then
            Invoke(New EnableOkButtonDelagate(AddressOf EnableOKButton), enabled)
        Else
            OK_Button.Enabled = enabled
            btnCancel.Enabled = Not enabled
            GroupBox1.Enabled = enabled
            GroupBox2.Enabled = enabled
            clbPlayers.Enabled = enabled
            mAllowClose = enabled
        End If
    End Sub

    ''' <summary>
    ''' Looks up each checked entry again in PlayerDataObj by its MACAddress, so the list passed to
    ''' the loader holds the objects the store returns. It is empty when nothing is checked.
    ''' </summary>
    Private Function GetPlayerObjList() As List(Of PlayerObj)
        Dim pdbobj As PlayerDataObj = PlayerDataObj.Instance()
        Dim pobjlist As New List(Of PlayerObj)
        Dim playerO As PlayerObj
        For Each playerO In clbPlayers.CheckedItems
            pobjlist.Add(pdbobj.GetPlayerObj(playerO.MACAddress))
        Next
        Return pobjlist
    End Function

    Private Sub DialogFirmwareUpgrade_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' mAllowClose starts False, so this idle-state call is what lets a freshly opened dialog
        ' be closed at all.
        EnableOKButton(True)
        FillPlayerList()
    End Sub

    Private Sub FillPlayerList()
        Dim idx As Integer
        clbPlayers.Items.Clear()
        Dim playerList As List(Of PlayerObj) = PlayerDataObj.Instance().GetPlayerObjList()
        For Each playerO As PlayerObj In playerList
            playerO.ToStringFormat = 0
            idx = clbPlayers.Items.Add(playerO)
            If (playerO.MACAddress = m_SelectedPlayerMAC) Then
                clbPlayers.SetItemChecked(idx, True)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Checks that a player is selected before checking the file path. Only an empty path is
    ''' rejected; whether the file exists is not checked here.
    ''' </summary>
    Private Sub btnStartFirmware_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartFirmware.Click
        Dim pobjlist As List(Of PlayerObj) = GetPlayerObjList()
        If (pobjlist.Count = 0) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select a player.", "")
            Return
        End If

        If (tbFirmware.Text.Length = 0) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Firmware file is empty.", "")
            Return
        End If
        RunFirmwareUpgrade(True, pobjlist, tbFirmware.Text)
    End Sub

    Private Sub btnStartSoftware_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartSoftware.Click
        Dim pobjlist As List(Of PlayerObj) = GetPlayerObjList()
        If (pobjlist.Count = 0) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select a player.", "")
            Return
        End If

        If (tbSoftware.Text.Length = 0) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Software file is empty.", "")
            Return
        End If
        RunFirmwareUpgrade(False, pobjlist, tbSoftware.Text)
    End Sub

    Private Sub btnBrowseFirmware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseFirmware.Click
        Dim dlg As New System.Windows.Forms.OpenFileDialog
        dlg.Filter = "Firmware File (*.bin)|*.bin"
        If (dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            tbFirmware.Text = dlg.FileName
        End If
    End Sub

    Private Sub btnBrowseSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseSoftware.Click
        Dim dlg As New System.Windows.Forms.OpenFileDialog
        dlg.Filter = "Software File (*.tar)|*.tar"
        If (dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            tbSoftware.Text = dlg.FileName
        End If
    End Sub

    Private Sub DialogFirmwareUpgrade_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancels every close attempt, including the title-bar button, while an upgrade is
        ' running. OK cannot trigger this because it is disabled during a run.
        If Not (mAllowClose) Then
            e.Cancel = True
        End If
    End Sub

End Class
