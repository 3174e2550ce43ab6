''' <summary>
''' Shows a dialog that scans the network for players on a thread-pool thread as soon as it loads,
''' then compares what was found with the player database. Results go into four lists: new MACs,
''' known players (found), known players whose IP changed (update warnings) and database players
''' absent from the scan (missing). The caller reads these through the read-only properties. The
''' worker thread writes to the lists and reaches the UI only through AddMessage and ScanComplete,
''' which marshal onto the form's thread with Invoke. Closing is refused until ScanComplete sets
''' mAllowClose, so results are complete before the caller reads them.
''' </summary>
Public Class DialogPlayerScan


    ''' <summary>
    ''' One result row; entries built from scan results carry the lowercased MAC, while missing
    ''' entries keep the MAC as stored in the database.
    ''' </summary>
    Public Class ScannedPlayer
        Public PlayerName As String = ""
        Public IPAddress As String = ""
        Public MACAddress As String = ""
    End Class
    ''' <summary>
    ''' Records a known MAC whose scanned IP differs from the database, keeping both addresses for
    ''' reporting.
    ''' </summary>
    Public Class UpdatedPlayer
        Public PlayerName As String = ""
        Public newIPAddress As String = ""
        Public oldIPAddress As String = ""
        Public MACAddress As String = ""
    End Class

    ''' <summary>
    ''' Filled only by run_scanner on the worker thread and cleared on each Load; the properties
    ''' hand out these same list objects, not copies.
    ''' </summary>
    Private mNewPlayerList As New List(Of ScannedPlayer)
    Private mPlayerFoundList As New List(Of ScannedPlayer)
    Private mUpdateWarningList As New List(Of UpdatedPlayer)
    Private mPlayerNotFoundList As New List(Of ScannedPlayer)

    ''' <summary>
    ''' Set true only by ScanComplete; FormClosing cancels every close attempt while it is false,
    ''' including the button handlers and the window's close box.
    ''' </summary>
    Private mAllowClose As Boolean = False

    ''' <summary>
    ''' Returns the live list, so callers see and can change the dialog's own data; the Nothing
    ''' branch returns a fresh empty list that is not stored.
    ''' </summary>
    Public ReadOnly Property NewPlayerList() As List(Of ScannedPlayer)
        Get
            If IsNothing(mNewPlayerList) Then
                Return New List(Of ScannedPlayer)
            Else
                Return mNewPlayerList
            End If
        End Get
    End Property

    Public ReadOnly Property PlayerFoundList() As List(Of ScannedPlayer)
        Get
            If IsNothing(mPlayerFoundList) Then
                Return New List(Of ScannedPlayer)
            Else
                Return mPlayerFoundList
            End If
        End Get
    End Property

    Public ReadOnly Property PlayerNotFoundList() As List(Of ScannedPlayer)
        Get
            If IsNothing(mPlayerNotFoundList) Then
                Return New List(Of ScannedPlayer)
            Else
                Return mPlayerNotFoundList
            End If
        End Get
    End Property

    Public ReadOnly Property UpdateWarningList() As List(Of UpdatedPlayer)
        Get
            If IsNothing(mUpdateWarningList) Then
                Return New List(Of UpdatedPlayer)
            Else
                Return mUpdateWarningList
            End If
        End Get
    End Property
    ''' <summary>
    ''' Setting Cancel does not close the form until the scan completes, because FormClosing vetoes
    ''' the Close call.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Controls are disabled and mAllowClose reset before the scan is queued, so OK cannot be
    ''' pressed on partial results.
    ''' </summary>
    Private Sub DialogPlayerScan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mNewPlayerList.Clear()
        mPlayerFoundList.Clear()
        mPlayerNotFoundList.Clear()
        mUpdateWarningList.Clear()

        tbMessages.Clear()
        chkbStartup.Enabled = False
        btnOK.Enabled = False
        mAllowClose = False

        chkbStartup.Checked = My.Settings.ScanOnStartup

        AddMessage("Searching for players, please wait ...")
        Threading.ThreadPool.QueueUserWorkItem(AddressOf run_scanner)
    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)

    ''' <summary>
    ''' Invoke is synchronous, so a worker-thread caller waits until the text is appended, keeping
    ''' messages in order.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String)
        If Me.InvokeRequired Then
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), msg)
            Return
        End If

        If Me.tbMessages.Lines.Length > 1000 Then
            Dim temp_list As New List(Of String)
            For index As Integer = 0 To (Me.tbMessages.Lines.Length - 1) - 10
                temp_list.Add(Me.tbMessages.Lines(index + 10))
            Next
            Me.tbMessages.ResetText()
            Me.tbMessages.Lines = temp_list.ToArray
            Me.tbMessages.AppendText(msg + vbCrLf)
        Else
            Me.tbMessages.AppendText(msg + vbCrLf)
        End If
    End Sub

    Private Delegate Sub ScanCompleteDelegate(ByVal player_count As Integer)
    ''' <summary>
    ''' Runs on the UI thread and unlocks OK, the startup checkbox and closing; it is the last step
    ''' of every run_scanner path, including the error path.
    ''' </summary>
    Public Sub ScanComplete(ByVal new_player_count As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New ScanCompleteDelegate(AddressOf ScanComplete), new_player_count)
            Return
        End If

        chkbStartup.Enabled = True
        btnOK.Enabled = True
        mAllowClose = True

        AddMessage("")
        AddMessage("Search Complete - Click OK to Continue.")
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. If PerformScan throws, the error is shown and the dialog is
    ''' unlocked with all lists still empty.
    ''' </summary>
    Private Sub run_scanner(ByVal obj As Object)
        Dim scanner As New Scanner()
        Dim scan_results() As Scanner.ScannedPlayer
        Dim timeout As Integer = My.Settings.PlayerSearchTimeout
        Try
            scan_results = scanner.PerformScan(timeout, "")
        Catch ex As Exception
            AddMessage("ERROR: Scanner failed, " + ex.Message)
            ScanComplete(mNewPlayerList.Count)
            Return
        End Try

        Dim db As PlayerDataObj = PlayerDataObj.Instance()
        For Each scanned_player As Scanner.ScannedPlayer In scan_results
            Dim mac As String = scanned_player.MAC.ToLower
            Dim db_player As PlayerObj = PlayerDataObj.Instance().GetPlayerObj(scanned_player.MAC.ToLower)
            ' The lookup result is treated as "not in the database" when its MACAddress is empty.
            If db_player.MACAddress = String.Empty Then
                'This MAC didn't show up in the DB yet
                Dim scanned As New ScannedPlayer
                Dim player_name As String = Main.MakePlayerNameFromMAC(mac)
                scanned.IPAddress = scanned_player.Ip
                scanned.PlayerName = player_name
                scanned.MACAddress = mac
                mNewPlayerList.Add(scanned)
            Else
                'MAC showed up in DB, are IPs same?
                If scanned_player.Ip <> db_player.IPAddress Then
                    Dim updated As New UpdatedPlayer
                    updated.newIPAddress = scanned_player.Ip
                    updated.PlayerName = db_player.PlayerName
                    updated.MACAddress = mac
                    updated.oldIPAddress = db_player.IPAddress
                    ' The new IP is written to the database here, keeping the stored name and
                    ' description. This happens during the scan, so closing with Cancel does not
                    ' undo it.
                    db.UpdatePlayer(mac, updated.PlayerName, scanned_player.Ip, db_player.Description)
                    mUpdateWarningList.Add(updated)
                End If

                ' Known players go into the found list whether or not their IP changed.
                Dim scanned As New ScannedPlayer
                scanned.IPAddress = scanned_player.Ip
                scanned.PlayerName = db_player.PlayerName
                scanned.MACAddress = mac
                mPlayerFoundList.Add(scanned)
            End If
        Next

        'Determine missing players
        Dim player_list As List(Of PlayerObj) = db.GetPlayerObjList
        For Each player As PlayerObj In player_list
            ' A database player counts as missing when no scan result's MAC equals this uppercased
            ' form; the inner loop stops at the first match.
            Dim mac As String = player.MACAddress.ToUpper
            Dim found As Boolean = False
            For Each scanned_player As Scanner.ScannedPlayer In scan_results
                If scanned_player.MAC = mac Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                Dim scanned As New ScannedPlayer
                scanned.IPAddress = player.IPAddress
                scanned.PlayerName = player.PlayerName
                scanned.MACAddress = player.MACAddress
                mPlayerNotFoundList.Add(scanned)
            End If
        Next

        'Now let's print some stuff
        AddMessage(vbCrLf + "Found Players: " + mPlayerFoundList.Count.ToString)
        ' The name column is at least 15 wide and widens to the longest found or missing name. For
        ' example, a 20-character name yields the format item {0,-20}, which left-aligns and pads
        ' names to 20 characters.
        Dim max_length As Integer = 15
        If mPlayerFoundList.Count > 0 Then
            For Each player As ScannedPlayer In mPlayerFoundList
                If player.PlayerName.Length > max_length Then
                    max_length = player.PlayerName.Length
                End If
            Next
            For Each player As ScannedPlayer In mPlayerFoundList
                Dim txt As String = String.Format(" {0,-" & max_length & "} MAC={1} IP={2}", player.PlayerName, player.MACAddress, player.IPAddress)
                AddMessage(txt)
            Next
        End If

        AddMessage(vbCrLf + "Missing Players: " + mPlayerNotFoundList.Count.ToString)
        If mPlayerNotFoundList.Count > 0 Then
            For Each player As ScannedPlayer In mPlayerNotFoundList
                If player.PlayerName.Length > max_length Then
                    max_length = player.PlayerName.Length
                End If
            Next
            For Each player As ScannedPlayer In mPlayerNotFoundList
                Dim txt As String = String.Format(" {0,-" & max_length & "} MAC={1},IP={2}", player.PlayerName, player.MACAddress, player.IPAddress)
                AddMessage(txt)
            Next
        End If

        AddMessage(vbCrLf + "New Players: " + mNewPlayerList.Count.ToString)
        If mNewPlayerList.Count > 0 Then
            For Each player As ScannedPlayer In mNewPlayerList
                Dim txt = String.Format(" {0,-" & max_length & "} MAC={1},IP={2}", player.PlayerName, player.MACAddress, player.IPAddress)
                AddMessage(txt)
            Next
        End If

        ' Called only after all output is printed, so OK becomes available once the report is
        ' complete.
        ScanComplete(mNewPlayerList.Count)
    End Sub

    Private Sub btnAddPlayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub DialogPlayerScan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'we don't want window closed until we are done using the results
        If Not mAllowClose Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only OK persists the startup checkbox; closing by other means leaves the setting as it
        ' was.
        My.Settings.ScanOnStartup = chkbStartup.Checked
        My.Settings.Save()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub btnSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Reloads the checkbox from the setting looked up by name, then stores it back and saves
        ' without closing the dialog.
        chkbStartup.Checked = CType(My.MySettings.Default.Item("ScanOnStartUp"), Boolean)

        My.Settings.ScanOnStartup = chkbStartup.Checked
        My.Settings.Save()

    End Sub
End Class
