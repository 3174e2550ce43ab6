' Implements a modal dialog that reads and changes the tuner settings of a player chosen from a
' combo box, and starts, stops or resets its channel scan. Each button handler checks that a
' player is selected, usually disables the controls, registers TunerEventMessage as the loader's
' event handler and then calls PerformAction. Results and progress come back as events through
' TunerEventMessage, which logs messages and stores fetched settings on the selected combo item.
' When an operation completes, the same handler re-enables the controls.
Imports TorriLix
Imports CodeProject.Dialog

Public Class DialogTunerSettings
    ''' <summary>
    ''' One shared instance serves every RunDialog call, so values set on it, such as the selected
    ''' IP, carry over from one call to the next.
    ''' </summary>
    Shared DLG As New DialogTunerSettings
    Private Loader As TNETLoader
    ''' <summary>
    ''' IP address of the player to preselect; an empty string means no preference and keeps the
    ''' default first-item selection.
    ''' </summary>
    Private m_SelectedPlayerIP As String = ""
    Private m_players As List(Of PlayerObj)
    Private mAllowClose As Boolean = False

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the requested IP before ShowDialog so that Initialize, reached through the Load
    ''' event, can select the matching player.
    ''' </summary>
    Public Shared Function RunDialog(ByVal selectedPlayerIP As String) As DialogResult
        DLG.m_SelectedPlayerIP = selectedPlayerIP
        Return DLG.ShowDialog()
    End Function

    Private Sub DialogTunerSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Main's shared loader is copied here, but the handlers register their event callback on
        ' Main.TNETLoader directly.
        Loader = Main.TNETLoader
        EnableItems(EnableState.es_start)
        tbMessages.Text = ""
        tbTunerSettings.Text = "?"
        Initialize()
    End Sub

    ''' <summary>
    ''' Rebuilds the player list from the PlayerDataObj singleton; a sorted combo shows the players
    ''' ordered by their "name, ip" text.
    ''' </summary>
    Private Sub Initialize()
        cbPlayer.Items.Clear()
        cbPlayer.Sorted = True

        Me.mAllowClose = True
        For Each item As PlayerObj In PlayerDataObj.Instance.GetPlayerObjList
            cbPlayer.Items.Add(New PlayerItem(item))
        Next
        ' Items.Count is converted to Boolean, so a nonzero count is True; the first item is
        ' selected only when the list is not empty.
        If cbPlayer.Text = Nothing And cbPlayer.Items.Count Then
            cbPlayer.SelectedIndex = 0
        End If

        ' A nonzero length is True; if no item's IPAddress matches, the first item chosen above
        ' stays selected.
        If m_SelectedPlayerIP.Length Then
            For Each item As PlayerItem In cbPlayer.Items
                If item.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                    cbPlayer.SelectedItem = item
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    ''' <summary>
    ''' Can be called from any thread; when off the UI thread it re-invokes itself through the
    ''' delegate so the textbox is only touched on the UI thread.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String)
        If InvokeRequired Then
            Dim d As New AddMessageDelegate(AddressOf AddMessage)
            Invoke(d, New Object() {msg})
        Else
            If tbMessages.Lines.Length > 1000 Then
                ' Last portion of textbox.lines, current message to bottom of stack
                Dim tempLines As List(Of String) = New List(Of String)
                For i As Integer = 0 To tbMessages.Lines.Length() - 1 - 10
                    tempLines.Add(tbMessages.Lines(i + 10))
                Next
                tbMessages.ResetText()
                tbMessages.Lines = tempLines.ToArray()
                tbMessages.AppendText(msg & vbNewLine)
            Else
                tbMessages.AppendText(msg & vbNewLine)
            End If
        End If
    End Sub

    Public Enum EnableState
        es_start
        es_start_get_settings
        es_load_app_error
        es_load_app_success
        es_start_get_ver
    End Enum
    ''' <summary>
    ''' es_start enables every control and es_start_get_settings disables them all while a command
    ''' runs; the remaining states change only btnExit.
    ''' </summary>
    Private Sub EnableItems(ByVal es As EnableState)
        Dim bState As Boolean = False
        If es = EnableState.es_start Then
            bState = True
            btnExit.Enabled = bState
            gbTunerSettings.Enabled = bState
            gbScannedChannels.Enabled = bState
            gbPlayTuner.Enabled = bState
            cbPlayer.Enabled = bState
        ElseIf es = EnableState.es_start_get_settings Then
            bState = False
            btnExit.Enabled = bState
            gbTunerSettings.Enabled = bState
            gbScannedChannels.Enabled = bState
            gbPlayTuner.Enabled = bState
            cbPlayer.Enabled = bState
        ElseIf es = EnableState.es_load_app_error Then
            btnExit.Enabled = True
            bState = True
        ElseIf es = EnableState.es_load_app_success Then
            btnExit.Enabled = True
            bState = True
        ElseIf es = EnableState.es_start_get_ver Then
            btnExit.Enabled = False
            bState = False
        End If
    End Sub

    Private Delegate Sub TunerEventMessagDelegate(ByVal eo As TNETLoader.TLEventObj)
    ''' <summary>
    ''' Entry point for loader events, registered by each button handler; events raised on another
    ''' thread are marshalled to the UI thread first.
    ''' </summary>
    Public Sub TunerEventMessage(ByVal eo As TNETLoader.TLEventObj)
        If InvokeRequired Then
            Dim d As New TunerEventMessagDelegate(AddressOf TunerEventMessage)
            Invoke(d, New Object() {eo})
        Else
            Dim tet As TNETLoader.TLEventType = eo.EventType
            Select Case tet
                Case TNETLoader.TLEventType.ETMessage
                    AddMessage(eo.Message)
                Case TNETLoader.TLEventType.ETError
                    AddMessage(eo.Message)
                ' Caches the fetched settings on the selected item so that switching back to that
                ' player in the combo box shows them again without a new request.
                Case TNETLoader.TLEventType.ET_get_tuner
                    Dim ed As TNETLoader.ed_get_tuner = eo.EventTypeData
                    Dim pi As PlayerItem = cbPlayer.SelectedItem()
                    If Not IsNothing(pi) Then
                        pi.mTunerSettings = ed
                    End If
                    UpdateSettings(ed)
                Case TNETLoader.TLEventType.ET_get_channel_scan_table
                    Dim ed As TNETLoader.ed_get_channel_scan_table = eo.EventTypeData
                    If ed.channelTable.Table.Rows.Count = 0 Then
                        AddMessage("Channel scan table is empty")
                    Else
                        ' Sorts the table's default view by channel_number, then logs columns 1 to
                        ' 3 of each row in that order.
                        ed.channelTable.Table.DefaultView.Sort = "channel_number ASC"
                        For Each rv As DataRowView In ed.channelTable.Table.DefaultView
                            Me.AddMessage(String.Format("channel({0}) sub-channel: count({1}) number({2})", rv.Item(1).ToString(), rv.Item(2).ToString(), rv.Item(3).ToString()))
                        Next
                    End If
                Case TNETLoader.TLEventType.ETOperationComplete
                    ' Operation completion is the point where controls disabled by a button
                    ' handler are re-enabled, whether the command succeeded or failed.
                    EnableItems(EnableState.es_start)
                    Dim cs As TNETLoader.CompleteStatus = eo.EventTypeData
                    ' A nonzero errorCount counts as failure; the command is identified by
                    ' comparing CommandName with the enum member's name.
                    If cs.errorCount Then
                        If cs.CommandName = TNETLoader.Commands.get_tuner.ToString() Then
                            AddMessage("Failed to retrieve tuner settings")
                        ElseIf cs.CommandName = TNETLoader.Commands.set_tuner.ToString() Then
                            AddMessage("Failed to set tuner")
                        ElseIf cs.CommandName = TNETLoader.Commands.get_channel_scan_table.ToString() Then
                            AddMessage("Failed to get the channel scan table")
                        ElseIf cs.CommandName = TNETLoader.Commands.channel_scan.ToString() Then
                            AddMessage("Failed to issue channel scan command")
                        ElseIf cs.CommandName = TNETLoader.Commands.play_tuner.ToString() Then
                            AddMessage("Failed to play tuner")
                        End If
                    Else
                        If cs.CommandName = TNETLoader.Commands.get_tuner.ToString() Then
                            AddMessage("Tuner settings successfully retrieved")
                        ElseIf cs.CommandName = TNETLoader.Commands.set_tuner.ToString() Then
                            AddMessage("Tuner set successfully")
                        ElseIf cs.CommandName = TNETLoader.Commands.get_channel_scan_table.ToString() Then
                            AddMessage("Get channel scan table completed successfully")
                        ElseIf cs.CommandName = TNETLoader.Commands.channel_scan.ToString() Then
                            AddMessage("Channel scan started, may take several minutes to complete")
                        ElseIf cs.CommandName = TNETLoader.Commands.play_tuner.ToString() Then
                            AddMessage("Play tuner command sent")
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Requests the selected player's tuner settings; the reply arrives later as an ET_get_tuner
    ''' event, followed by ETOperationComplete.
    ''' </summary>
    Private Sub btnGetTunerSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetTunerSettings.Click
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
        Else
            EnableItems(EnableState.es_start_get_settings)
            ' The handler is registered before PerformAction so that events raised by this command
            ' are delivered to this dialog.
            Main.TNETLoader.SetTLEventHandler(AddressOf TunerEventMessage)
            Dim pItem As PlayerItem = cbPlayer.SelectedItem()
            Dim args As New TNETLoader.args_get_tuner()
            args.player = pItem.PlayerObject
            Loader.PerformAction(TNETLoader.Commands.get_tuner, args)
        End If
    End Sub

    ''' <summary>
    ''' Shows the cached settings for the newly selected player, or "?" if none have been fetched
    ''' for it yet.
    ''' </summary>
    Private Sub cbPlayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPlayer.SelectedIndexChanged
        Dim pItem As PlayerItem = cbPlayer.SelectedItem()
        UpdateSettings(pItem.mTunerSettings)
    End Sub

    ''' <summary>
    ''' Combo box entry wrapping a PlayerObj; its ToString supplies the "name, ip" text, which is
    ''' also what the handlers check through cbPlayer.Text.
    ''' </summary>
    Private Class PlayerItem
        Private m_po As PlayerObj
        ''' <summary>
        ''' Stays Nothing until a get_tuner reply arrives while this item is selected.
        ''' </summary>
        Public mTunerSettings As TNETLoader.ed_get_tuner = Nothing

        Public Sub New(ByVal po As PlayerObj)
            m_po = po
        End Sub

        Public Property PlayerObject() As PlayerObj
            Get
                Return (m_po)
            End Get
            Set(ByVal value As PlayerObj)
                m_po = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return (m_po.PlayerName & ", " & m_po.IPAddress)
        End Function
    End Class

    ''' <summary>
    ''' Builds a one-line summary and sets the radio buttons from the fetched values. Example:
    ''' tunerMode 1, tunerChannelTable 4 and channel 5 produce "QAM(64) mode, Scanned channel table,
    ''' 5".
    ''' </summary>
    Private Sub UpdateSettings(ByVal ed As TNETLoader.ed_get_tuner)
        'update values based on what was retrieved from the Player
        If Not IsNothing(ed) Then
            Dim strCombinedSettings As String = ""
            Dim bValidChannel As Boolean = True
            Select Case ed.tunerMode
                Case 0
                    strCombinedSettings &= "ATSC mode, "
                Case 1
                    strCombinedSettings &= "QAM(64) mode, "
                Case 2
                    strCombinedSettings &= "QAM(256) mode, "
                ' Any mode other than 0 to 2 is shown as inactive, and the channel number is then
                ' left out.
                Case Else
                    strCombinedSettings &= "Tuner not active - click Apply Tuner Settings or Play Tuner Now to activate"
                    bValidChannel = False
            End Select
            Select Case ed.tunerChannelTable
                Case 1 'fixed atsc
                    strCombinedSettings &= "Fixed ATSC channel table"
                Case 2 'fixed qam64
                    strCombinedSettings &= "Fixed QAM(64) channel table"
                Case 3 'fixed qam256
                    strCombinedSettings &= "Fixed QAM(256) channel table"
                Case 4 'scanned
                    strCombinedSettings &= "Scanned channel table"
            End Select
            If bValidChannel Then
                strCombinedSettings &= ", " & ed.channel
            End If
            tbTunerSettings.Text = strCombinedSettings
            ' Radio buttons change only for recognized values; otherwise they keep their previous
            ' state.
            Select Case ed.tunerMode
                Case 0
                    rbModeATSC.Checked = True
                Case 1
                    rbQAM64.Checked = True
                Case 2
                    rbQAM256.Checked = True
            End Select
            Select Case ed.tunerChannelTable
                Case 1 'fixed atsc
                    rbFixedTable.Checked = True
                Case 2 'fixed qam64
                    rbFixedTable.Checked = True
                Case 3 'fixed qam256
                    rbFixedTable.Checked = True
                Case 4 'scanned
                    rbScannedTable.Checked = True
            End Select
        Else
            tbTunerSettings.Text = "?"
        End If

    End Sub

    ''' <summary>
    ''' Sends set_tuner built from the radio buttons. The channel table defaults to 4 and is
    ''' replaced by the fixed table that matches the mode when Fixed is checked; for example,
    ''' QAM(256) with Fixed gives tunerMode 2 and tunerChannelTable 3.
    ''' </summary>
    Private Sub btnApplyTuner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyTuner.Click
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
        Else
            EnableItems(EnableState.es_start_get_settings)
            Main.TNETLoader.SetTLEventHandler(AddressOf TunerEventMessage)
            Dim pItem As PlayerItem = cbPlayer.SelectedItem()
            Dim args As New TNETLoader.args_set_tuner()
            Dim listPlayers As New List(Of PlayerObj)
            listPlayers.Add(pItem.PlayerObject)
            args.players = listPlayers
            'set tuner_channel_table to 4 (scanned) 
            args.tunerChannelTable = 4

            If rbModeATSC.Checked Then
                args.tunerMode = 0
                If rbFixedTable.Checked Then
                    args.tunerChannelTable = 1
                End If
            ElseIf rbQAM64.Checked Then
                args.tunerMode = 1
                If rbFixedTable.Checked Then
                    args.tunerChannelTable = 2
                End If
            Else
                args.tunerMode = 2
                If rbFixedTable.Checked Then
                    args.tunerChannelTable = 3
                End If
            End If
            Loader.PerformAction(TNETLoader.Commands.set_tuner, args)
        End If
    End Sub

    Private Sub btnReadScannedChannels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadScannedChannels.Click
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
        Else
            EnableItems(EnableState.es_start_get_settings)
            Main.TNETLoader.SetTLEventHandler(AddressOf TunerEventMessage)
            Dim pItem As PlayerItem = cbPlayer.SelectedItem()
            Dim args As New TNETLoader.args_get_channel_scan_table()
            args.player = pItem.PlayerObject
            Loader.PerformAction(TNETLoader.Commands.get_channel_scan_table, args)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other command handlers, this one does not disable the controls before sending the
    ''' command, and nothing is sent if the user cancels the prompt.
    ''' </summary>
    Private Sub btnInitiateChannelScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitiateChannelScan.Click
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
        Else
            'prompt user with a confirmation dialog. Channel scanning takes several minutes and scan initiation returns result immediately
            Dim mr As DialogResult = MsgBox.Show(Me, "Channel scanning takes several minutes to complete. This will only start the scan. Results can be read a later time.", "", System.Windows.Forms.MessageBoxButtons.OKCancel)
            If mr = Windows.Forms.DialogResult.OK Then
                Main.TNETLoader.SetTLEventHandler(AddressOf TunerEventMessage)
                Dim pItem As PlayerItem = cbPlayer.SelectedItem()
                Dim args As New TNETLoader.args_channel_scan()
                Dim listPlayers As New List(Of PlayerObj)
                listPlayers.Add(pItem.PlayerObject)
                args.players = listPlayers
                ' This handler sends mode 1, the stop handler sends 0 and the reset handler sends
                ' 2; all three use the same channel_scan command.
                args.mode = 1
                Loader.PerformAction(TNETLoader.Commands.channel_scan, args)
            Else
                AddMessage("Scan not started")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only checks that the channel text is not empty; the text is passed to the loader exactly as
    ''' typed.
    ''' </summary>
    Private Sub btnPlayTuner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlayTuner.Click
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
        ElseIf tbTunerChannel.Text.Length = 0 Then
            MsgBox.Show(Me, "Please enter a valid tuner channel.", "")
        Else
            EnableItems(EnableState.es_start_get_settings)
            Main.TNETLoader.SetTLEventHandler(AddressOf TunerEventMessage)
            Dim pItem As PlayerItem = cbPlayer.SelectedItem()
            Dim args As New TNETLoader.args_play_tuner()
            Dim listPlayers As New List(Of PlayerObj)
            listPlayers.Add(pItem.PlayerObject)
            args.players = listPlayers
            args.channel = tbTunerChannel.Text()
            Loader.PerformAction(TNETLoader.Commands.play_tuner, args)
        End If

    End Sub

    ''' <summary>
    ''' Same flow as starting a scan but without the confirmation prompt, and the controls are
    ''' disabled until completion.
    ''' </summary>
    Private Sub btnStopChannelScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopChannelScan.Click
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
        Else
            EnableItems(EnableState.es_start_get_settings)
            Main.TNETLoader.SetTLEventHandler(AddressOf TunerEventMessage)
            Dim pItem As PlayerItem = cbPlayer.SelectedItem()
            Dim args As New TNETLoader.args_channel_scan()
            Dim listPlayers As New List(Of PlayerObj)
            listPlayers.Add(pItem.PlayerObject)
            args.players = listPlayers
            args.mode = 0
            Loader.PerformAction(TNETLoader.Commands.channel_scan, args)
        End If
    End Sub

    ''' <summary>
    ''' Sends channel_scan with mode 2 using the same disable, register and send order as the other
    ''' handlers.
    ''' </summary>
    Private Sub btnResetScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetScan.Click
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
        Else
            EnableItems(EnableState.es_start_get_settings)
            Main.TNETLoader.SetTLEventHandler(AddressOf TunerEventMessage)
            Dim pItem As PlayerItem = cbPlayer.SelectedItem()
            Dim args As New TNETLoader.args_channel_scan()
            Dim listPlayers As New List(Of PlayerObj)
            listPlayers.Add(pItem.PlayerObject)
            args.players = listPlayers
            args.mode = 2
            Loader.PerformAction(TNETLoader.Commands.channel_scan, args)
        End If
    End Sub

    Private Sub btnClearMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearMessages.Click
        tbMessages.Clear()
    End Sub
End Class
