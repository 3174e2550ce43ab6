' A WinForms dialog that reads and sets the video output mode and the browser resolution of one
' player, or pushes the same setting to a preset group of players. The caller picks single or
' multi mode through PresetSinglePlayer or PresetMultiPlayer before showing the form, and Load
' then runs Initialize. Read buttons send SNMP gets to port 161, and apply buttons register
' ExtStatusTLEvent with Main.TNETLoader before calling PerformAction. Every callback first moves
' onto the UI thread with Invoke and then re-enables the controls through EnableActions.
' EnableActions also sets mAllowClose, and FormClosing uses that flag to decide whether the form
' may close.
Imports QuaraRel

Public Class DialogSetVideoOutput

    ''' <summary>
    ''' These delegates let background SNMP and loader callbacks re-enter their own handler through
    ''' Invoke on the thread that owns the form.
    ''' </summary>
    Private Delegate Sub SetSNMPResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    Private Delegate Sub GetSNMPResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    Private Delegate Sub ExtStatusTLEventDelegate(ByVal eo As TNETLoader.TLEventObj)

    ''' <summary>
    ''' Pairs a mode number with its display name; the mode number is the value sent to and read
    ''' from the player.
    ''' </summary>
    Private Class ResItem
        Private mName As String
        Private mValue As Integer
        Public Sub New(ByVal Value As Integer, ByVal Name As String)
            mName = Name
            mValue = Value
        End Sub

        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return mValue
            End Get
            Set(ByVal value As Integer)
                mValue = value
            End Set
        End Property

        ''' <summary>
        ''' The combo box calls ToString for display, so only the name appears in cbResolution.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Wraps a player for cbPlayer and caches the last known video and browser resolution, so
    ''' switching players can restore those values without another SNMP read.
    ''' </summary>
    Private Class PlayerItem
        Private m_po As PlayerObj
        Private mCurrentRes As String
        Private mBrowser As String

        Public Sub New(ByVal po As PlayerObj)
            m_po = po
            ' "?" means not read yet; the failure paths store the same marker.
            mCurrentRes = "?"
            mBrowser = "?"
        End Sub

        Public Property PlayerObject() As PlayerObj
            Get
                Return m_po
            End Get
            Set(ByVal val As PlayerObj)
                m_po = val
            End Set
        End Property

        Public Property CurrentRes() As String
            Get
                Return mCurrentRes
            End Get
            Set(ByVal value As String)
                mCurrentRes = value
            End Set
        End Property

        Public Property CurrentBrowser() As String
            Get
                Return mBrowser
            End Get
            Set(ByVal val As String)
                mBrowser = val
            End Set
        End Property

        ''' <summary>
        ''' The player combo shows each entry as "name, IP address".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return m_po.PlayerName & ", " & m_po.IPAddress
        End Function
    End Class

    ''' <summary>
    ''' Read by FormClosing; while it is False, closing is cancelled so the form cannot go away with
    ''' a request in flight.
    ''' </summary>
    Private mAllowClose As Boolean = False
    Private m_SelectedPlayerIP As String
    Private m_players As List(Of PlayerObj)
    Private bResolutionsInitialized As Boolean = False
    ''' <summary>
    ''' True when a preset list of players is the target; the player combo and the per-player read
    ''' buttons then stay disabled.
    ''' </summary>
    Private m_bMultiMode As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Call this before the form is shown; Initialize uses the IP to preselect the matching player.
    ''' </summary>
    Public Sub PresetSinglePlayer(ByVal selectedPlayerIP As String)

        m_SelectedPlayerIP = selectedPlayerIP
        m_bMultiMode = False

    End Sub

    Public Sub PresetMultiPlayer(ByVal players As List(Of PlayerObj))

        m_players = players
        m_bMultiMode = True

    End Sub

    ''' <summary>
    ''' Runs on every Load. It rebuilds the player list each time, but it adds the resolution list
    ''' only once, guarded by bResolutionsInitialized, so reopening the same instance adds no
    ''' duplicate modes.
    ''' </summary>
    Private Sub Initialize()
        cbPlayer.Items.Clear()
        cbPlayer.Sorted = True
        mAllowClose = True

        If m_bMultiMode = False Then
            Dim players As List(Of PlayerObj)
            players = PlayerDataObj.Instance.GetPlayerObjList()
            For Each p As PlayerObj In players
                cbPlayer.Items.Add(New PlayerItem(p))
            Next

            If (cbPlayer.Text = Nothing And cbPlayer.Items.Count) Then cbPlayer.SelectedIndex = 0

            ' Scans the items in the combo, which is sorted, and selects the first item whose IP
            ' matches the preset IP.
            If m_SelectedPlayerIP.Length Then
                Dim pi As PlayerItem
                For Each pi In cbPlayer.Items
                    If pi.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                        cbPlayer.SelectedItem = pi
                        Exit For
                    End If
                Next
            End If
        Else
            ' In multi mode the combo stays empty and shows only placeholder text, so SelectedItem
            ' is Nothing for the rest of the dialog's life.
            cbPlayer.Text = "<selected players>"
            cbPlayer.Enabled = False
            btnGetCurrent.Enabled = False
            lblCurrentVideo.Enabled = False
        End If

        ' The resolution list can be edited only when the Custom option is chosen;
        ' rbCustom_CheckedChanged keeps it in step after this.
        If (rbCustom.Checked) Then
            cbResolution.Enabled = True
        Else
            cbResolution.Enabled = False
        End If

        If bResolutionsInitialized = False Then
            Dim mode As MP700DEF.VideoMode

            ' Fills the list from MP700DEF.VideoModes in that order, so the items keep the order
            ' of that list.
            For Each mode In MP700DEF.VideoModes
                cbResolution.Items.Add(New ResItem(mode.modeNumber, mode.modeName))
            Next
            bResolutionsInitialized = True
        End If

        cbResolution.SelectedIndex = 2
        cbResolution.Text = ""
        btnApply.Enabled = True
        tbMessages.Clear()
    End Sub

    ''' <summary>
    ''' Handles the result of a set request. On success it shows the name of the item currently
    ''' selected in cbResolution, not anything taken from SNMPResult.
    ''' </summary>
    Private Sub SetSNMPResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        If InvokeRequired Then
            Invoke(New SetSNMPResultDelegate(AddressOf SetSNMPResult), New Object() {SNMPError, SNMPResult})
            Return
        End If

        EnableActions(True)
        Dim pi As PlayerItem = cbPlayer.SelectedItem
        If (SNMPError) Then
            txtCurrentRes.Text = "?"
            pi.CurrentRes = "?"
            CodeProject.Dialog.MsgBox.Show(Me, "Failed to set resolution!", "Player Configure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim res As ResItem = cbResolution.SelectedItem
        txtCurrentRes.Text = res.Name
        pi.CurrentRes = res.Name
    End Sub

    ''' <summary>
    ''' Handles the reply to btnGetCurrent. On success SNMPResult holds a mode number as text, which
    ''' is converted and looked up to a name, and the name is cached on the selected player.
    ''' </summary>
    Private Sub GetSNMPResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        If InvokeRequired Then
            Invoke(New GetSNMPResultDelegate(AddressOf GetSNMPResult), New Object() {SNMPError, SNMPResult})
            Return
        End If

        EnableActions(True)
        Dim pi As PlayerItem = cbPlayer.SelectedItem
        If (SNMPError) Then
            txtCurrentRes.Text = "?"
            pi.CurrentRes = "?"
            AddMessage("ERROR: Unable to read resolution!")
            Return
        End If

        txtCurrentRes.Text = GetResolutionText(CInt(SNMPResult))
        AddMessage("Get resolution successful")
        pi.CurrentRes = txtCurrentRes.Text
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Disables the controls and blocks closing until ExtStatusTLEvent receives the completion
        ' event.
        EnableActions(False)

        ' The handler is registered before the action starts so that progress and completion
        ' events come back to this dialog.
        Main.TNETLoader.SetTLEventHandler(AddressOf ExtStatusTLEvent)
        Dim res As ResItem = Nothing
        ' The preset options look up fixed mode codes 8, 9 and 10 in the loaded list; Custom takes
        ' whatever is selected in cbResolution.
        If (rbCustom.Checked) Then
            res = CType(cbResolution.SelectedItem, ResItem)
        ElseIf (rb1080p.Checked) Then
            res = GetResolutionItemByCode(8)
        ElseIf (rb1080i.Checked) Then
            res = GetResolutionItemByCode(9)
        ElseIf (rb720p.Checked) Then
            res = GetResolutionItemByCode(10)
        End If

        Dim pi As PlayerItem = cbPlayer.SelectedItem

        Dim rd As New TNETLoader.ResolutionData()
        rd.NewResolution = res.Value
        Dim p As New List(Of PlayerObj)
        ' Multi mode sends the whole preset list. In single mode with no player selected the
        ' controls are re-enabled and nothing is sent.
        If m_bMultiMode Then
            p.AddRange(m_players)
        ElseIf pi Is Nothing Then
            EnableActions(True)
            Return
        Else
            p.Add(pi.PlayerObject)
        End If
        rd.players = p
        rd.bReboot = False

        Main.TNETLoader.PerformAction("SET_RESOLUTION", rd)

    End Sub

    Private Sub DialogSetVideoOuput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Initialize()
    End Sub

    Private Sub btnGetCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetCurrent.Click
        ' Does nothing when no player is selected; GetSNMPResult re-enables the controls when the
        ' reply arrives.
        If (cbPlayer.SelectedIndex >= 0) Then
            EnableActions(False)
            Dim pi As PlayerItem = cbPlayer.SelectedItem
            Main.TNETLoader.SNMPGetCommand(pi.PlayerObject.IPAddress, 161, String.Format("{0}{1}", QuaraRel.AppConfiguration.OIDPrefix, ".monitor.videoDisplayResolution.0"), AddressOf GetSNMPResult)
            AddMessage("Getting resolution for " & pi.PlayerObject.PlayerName & "(" & pi.PlayerObject.IPAddress & ") ...")
        End If
    End Sub

    ''' <summary>
    ''' Compares the code with each item's Value and returns the first matching name. For example, a
    ''' reply of "9" returns the name of the item whose Value is 9, or "unknown mode: 9" if no item
    ''' matches.
    ''' </summary>
    Private Function GetResolutionText(ByVal code As String) As String
        For Each res As ResItem In cbResolution.Items
            If res.Value = CDbl(code) Then
                Return res.Name
            End If
        Next
        Return String.Format("unknown mode: {0}", code)
    End Function

    ''' <summary>
    ''' Restores the cached values for the newly selected player instead of querying it again.
    ''' </summary>
    Private Sub cbPlayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPlayer.SelectedIndexChanged
        Dim pi As PlayerItem = cbPlayer.SelectedItem
        txtCurrentRes.Text = pi.CurrentRes
        tbBrowserRes.Text = pi.CurrentBrowser
    End Sub

    ''' <summary>
    ''' Central switch for the busy state. When disabled, it also sets mAllowClose to False and
    ''' shows the wait cursor.
    ''' </summary>
    Private Sub EnableActions(ByVal enable As Boolean)
        lblCurrentVideo.Enabled = enable
        gbVideoOutput.Enabled = enable
        txtCurrentRes.Enabled = enable
        ' When re-enabling with Custom chosen, Apply is enabled only if a resolution is selected;
        ' for the preset options the list itself stays disabled.
        If enable Then
            If (rbCustom.Checked) Then
                cbResolution.Enabled = enable
                If IsNothing(cbResolution.SelectedItem) Then
                    btnApply.Enabled = False
                Else
                    btnApply.Enabled = enable
                End If
            Else
                cbResolution.Enabled = False
            End If
        End If

        lblCurrentModulator.Enabled = enable
        ' The browser group stays disabled whenever the browser field contains "Not present", even
        ' after controls are re-enabled.
        If tbBrowserRes.Text.Contains("Not present") Then
            gbModulator.Enabled = False
        Else
            gbModulator.Enabled = enable
        End If
        tbBrowserRes.Enabled = enable
        ' The per-player controls remain off in multi mode no matter which value is passed.
        If m_bMultiMode Then
            cbPlayer.Enabled = False
            btnGetCurrent.Enabled = False
            btnGetModulatorSettings.Enabled = False
        Else
            cbPlayer.Enabled = enable
            btnGetCurrent.Enabled = enable
            btnGetModulatorSettings.Enabled = enable
        End If
        lblCurrentVideo.Enabled = enable

        mAllowClose = enable

        If enable = False Then
            Cursor = Cursors.WaitCursor
        Else
            Cursor = Cursors.Default
        End If
    End Sub

    Private Sub cbResolution_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbResolution.SelectedIndexChanged
        btnApply.Enabled = True
    End Sub

    Public Sub AddMessage(ByVal msg As String)
        If tbMessages.Lines.Length > 100 Then
            Dim selFirstLines As New List(Of String)

            For x As Integer = 0 To tbMessages.Lines.Length - 1 - 10
                selFirstLines.Add(tbMessages.Lines(x + 10))
            Next

            tbMessages.ResetText()
            tbMessages.Lines = selFirstLines.ToArray()
            tbMessages.AppendText(msg & ControlChars.CrLf)
        Else
            tbMessages.AppendText(msg & ControlChars.CrLf)
        End If
    End Sub


    ''' <summary>
    ''' Called from ExtStatusTLEvent after a resolution is set. The player check matters in multi
    ''' mode, where no item is selected.
    ''' </summary>
    Public Sub SetCurrentRes(ByVal res As Integer)
        txtCurrentRes.Text = GetResolutionText(res)
        Dim pi As PlayerItem = cbPlayer.SelectedItem
        If pi IsNot Nothing Then pi.CurrentRes = txtCurrentRes.Text
    End Sub

    Private Sub DialogTNET300Configure_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        btnCancel.Focus()
    End Sub

    Private Sub DialogTNET300Configure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        btnCancel.Focus()
    End Sub


    ''' <summary>
    ''' Receives loader events for both apply buttons. Only ETOperationComplete re-enables the
    ''' controls, so the dialog stays busy and cannot close until that event arrives.
    ''' </summary>
    Private Sub ExtStatusTLEvent(ByVal eo As TNETLoader.TLEventObj)
        If InvokeRequired Then
            Invoke(New ExtStatusTLEventDelegate(AddressOf ExtStatusTLEvent), New Object() {eo})
            Return
        End If

        If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then
            Dim cs As TNETLoader.CompleteStatus = CType(eo.EventTypeData, TNETLoader.CompleteStatus)

            ' A browser change that succeeds is shown from the Tag set in btnApplyBrowser_Click,
            ' not from a new read of the player.
            If cs.CommandName = "set_browser_resolution" Then
                If cs.errorCount = 0 Then
                    If (Not IsNothing(cs.Tag)) Then
                        SetCurrentBrowserRes(cs.Tag)
                    End If
                End If
            End If

            AddMessage(eo.Message)
            EnableActions(True)
        ElseIf eo.EventType = TNETLoader.TLEventType.ETResolutionSet Then
            Dim rd As TNETLoader.ResolutionData = CType(eo.EventTypeData, TNETLoader.ResolutionData)
            SetCurrentRes(rd.NewResolution)
        Else
            AddMessage(eo.Message)
        End If

    End Sub

    ''' <summary>
    ''' Cancels any close, including Cancel and the title-bar close button, while a request is
    ''' pending.
    ''' </summary>
    Private Sub DialogTNET300Configure_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If mAllowClose = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub rbCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCustom.CheckedChanged
        If (rbCustom.Checked) Then
            cbResolution.Enabled = True
        Else
            cbResolution.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reads the browser (OSD) resolution id for the selected player; GetBrowserResResult turns the
    ''' id into text.
    ''' </summary>
    Private Sub btnGetBrowserResolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetModulatorSettings.Click
        If (cbPlayer.SelectedIndex >= 0) Then
            EnableActions(False)
            Dim pi As PlayerItem = cbPlayer.SelectedItem
            Main.TNETLoader.SNMPGetCommand(pi.PlayerObject.IPAddress, 161, String.Format("{0}{1}", QuaraRel.AppConfiguration.OIDPrefix, ".system.dispOsdResolutionId.0"), AddressOf GetBrowserResResult)
            AddMessage("Getting resolution for " & pi.PlayerObject.PlayerName & "(" & pi.PlayerObject.IPAddress & ") ...")
        End If
    End Sub


    Private Sub btnApplyBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyBrowser.Click

        ' The user must confirm before anything is sent; choosing Cancel leaves the controls
        ' untouched.
        If (CodeProject.Dialog.MsgBox.Show(Me, "Player will be automatically rebooted for this change.", "", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel) Then
            Return
        End If

        EnableActions(False)

        Main.TNETLoader.SetTLEventHandler(AddressOf ExtStatusTLEvent)

        Dim pi As PlayerItem = cbPlayer.SelectedItem

        Dim rd As New TNETLoader.args_set_browser_resolution()

        ' Neither 1024 nor 1366 checked falls through to 1920x1080.
        If (Me.rb1024.Checked) Then
            rd.NewBrowserResolution = TNETLoader.args_set_browser_resolution.SetVals.R1024x768
        ElseIf (rb1366.Checked) Then
            rd.NewBrowserResolution = TNETLoader.args_set_browser_resolution.SetVals.R1366x768
        Else
            rd.NewBrowserResolution = TNETLoader.args_set_browser_resolution.SetVals.R1920x1080
        End If

        Dim p As New List(Of PlayerObj)
        If m_bMultiMode Then
            p.AddRange(m_players)
        ElseIf pi Is Nothing Then
            EnableActions(True)
            Return
        Else
            p.Add(pi.PlayerObject)
        End If
        rd.players = p
        rd.bReboot = False
        ' The chosen value travels back in the completion status, where ExtStatusTLEvent passes it
        ' to SetCurrentBrowserRes.
        rd.Tag = rd.NewBrowserResolution

        Main.TNETLoader.PerformAction(TNETLoader.Commands.set_browser_resolution, rd)

    End Sub

    ''' <summary>
    ''' Returns the first item whose Value equals the code, or Nothing if the list has no such mode.
    ''' </summary>
    Private Function GetResolutionItemByCode(ByVal code As Integer) As ResItem
        For Each res As ResItem In cbResolution.Items
            If res.Value = code Then
                Return res
            End If
        Next
        Return Nothing
    End Function

    Private Delegate Sub GetBrowserResResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    Private Delegate Sub SetBrowserResResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)

    ''' <summary>
    ''' Same flow as SetSNMPResult: success shows the name of the item selected in cbResolution, and
    ''' failure shows a warning box.
    ''' </summary>
    Private Sub SetBrowserResResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        If InvokeRequired Then
            Invoke(New SetBrowserResResultDelegate(AddressOf SetBrowserResResult), New Object() {SNMPError, SNMPResult})
            Return
        End If

        EnableActions(True)
        Dim pi As PlayerItem = cbPlayer.SelectedItem
        If (SNMPError) Then
            txtCurrentRes.Text = "?"
            pi.CurrentRes = "?"
            CodeProject.Dialog.MsgBox.Show(Me, "Failed to set resolution!", "Player Configure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim res As ResItem = cbResolution.SelectedItem
        txtCurrentRes.Text = res.Name
        pi.CurrentRes = res.Name
    End Sub

    ''' <summary>
    ''' On success, the numeric id in SNMPResult is converted to text with GetBrowserResolutionText
    ''' and cached on the selected player.
    ''' </summary>
    Private Sub GetBrowserResResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        If InvokeRequired Then
            Invoke(New GetSNMPResultDelegate(AddressOf GetBrowserResResult), New Object() {SNMPError, SNMPResult})
            Return
        End If

        EnableActions(True)
        Dim pi As PlayerItem = cbPlayer.SelectedItem
        If (SNMPError) Then
            tbBrowserRes.Text = "?"
            pi.CurrentBrowser = "?"
            AddMessage("ERROR: Unable to read browser resolution!")
            Return
        End If

        tbBrowserRes.Text = GetBrowserResolutionText(CInt(SNMPResult))
        AddMessage("Get browser resolution successful")
        pi.CurrentBrowser = tbBrowserRes.Text
    End Sub

    ''' <summary>
    ''' Maps browser resolution ids: 0 gives "1024x768", 1 gives "1366x768", 2 gives "1920x1080",
    ''' and any other value, such as 3, gives "?".
    ''' </summary>
    Private Function GetBrowserResolutionText(ByVal code As Integer) As String
        If code = 0 Then
            Return "1024x768"
        ElseIf code = 1 Then
            Return "1366x768"
        ElseIf code = 2 Then
            Return "1920x1080"
        End If

        Return "?"
    End Function
    ''' <summary>
    ''' The player check covers multi mode, where no player is selected.
    ''' </summary>
    Public Sub SetCurrentBrowserRes(ByVal res As Integer)
        tbBrowserRes.Text = GetBrowserResolutionText(res)
        Dim pi As PlayerItem = cbPlayer.SelectedItem
        If pi IsNot Nothing Then pi.CurrentBrowser = tbBrowserRes.Text
    End Sub

End Class
