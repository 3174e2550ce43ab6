' Sets or reads the display resolution of one or more players through the shared TNETLoader. A
' caller first picks single or multi mode with PresetSinglePlayer or PresetMultiPlayer; Load then
' runs Initialize, which fills the player list and a fixed resolution table. Apply sends a
' SET_RESOLUTION action, and results come back through ExtStatusTLEvent. Get Current issues an
' SNMP get, and GetSNMPResult turns the returned code into text. Callbacks may arrive off the UI
' thread, so each one re-invokes itself on the form's thread. EnableActions locks the controls
' and, through mAllowClose, blocks closing until an operation finishes.
Imports System.Threading

Public Class DialogTNET300Configure

    ''' <summary>
    ''' Read by FormClosing. EnableActions(False) clears it when an operation starts, and only
    ''' EnableActions(True) from a completion callback sets it again, so the form cannot be closed
    ''' mid-operation.
    ''' </summary>
    Private mAllowClose As Boolean = False
    ''' <summary>
    ''' Initialize reads Length on this in single mode, so PresetSinglePlayer must have been called
    ''' with a non-Nothing string before the form loads; an empty string means no preselection.
    ''' </summary>
    Private m_SelectedPlayerIP As String
    ''' <summary>
    ''' Used only in multi mode, where Apply sends the whole list instead of the combo selection.
    ''' </summary>
    Private m_players As List(Of PlayerObj)

    ''' <summary>
    ''' Stops a repeated Initialize from appending the resolution table a second time.
    ''' </summary>
    Private bResolutionsInitialized As Boolean = False

    ''' <summary>
    ''' Set by whichever Preset call came last. In multi mode the player combo and Get Current stay
    ''' disabled throughout.
    ''' </summary>
    Private m_bMultiMode As Boolean

    ''' <summary>
    ''' Each delegate matches one method's signature, so that method can pass itself to Invoke and
    ''' run again on the UI thread.
    ''' </summary>
    Private Delegate Sub EnableActionsDelegate(ByVal enable As Boolean)
    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    Private Delegate Sub SetSNMPResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    Private Delegate Sub GetSNMPResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    Private Delegate Sub SetCurrentResDelegate(ByVal res As Integer)


    ''' <summary>
    ''' Pairs a numeric resolution code, the value exchanged with the device, with its display text;
    ''' ToString supplies the combo text.
    ''' </summary>
    Private Class ResItem

        Public Sub New(ByVal Value As Integer, ByVal Name As String)
            Me.mName = Name
            Me.mValue = Value
        End Sub

        Public Overrides Function ToString() As String
            Return Me.Name
        End Function

        Private mName As String
        Public Property Name() As String
            Get
                Return Me.mName
            End Get
            Set(value As String)
                Me.mName = value
            End Set
        End Property

        Private mValue As Integer
        Public Property Value() As Integer
            Get
                Return Me.mValue
            End Get
            Set(value As Integer)
                Me.mValue = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Wraps a PlayerObj for the player combo and caches the last known resolution text for that
    ''' player. "?" means unknown, so switching players shows the cached value without a new query.
    ''' </summary>
    Private Class PlayerItem

        Private m_po As PlayerObj
        Public Property PlayerObject() As PlayerObj
            Get
                Return Me.m_po
            End Get
            Set(value As PlayerObj)
                Me.m_po = value
            End Set
        End Property

        Private mCurrentRes As String
        Public Property CurrentRes() As String
            Get
                Return Me.mCurrentRes
            End Get
            Set(value As String)
                Me.mCurrentRes = value
            End Set
        End Property

        Public Sub New(ByVal po As PlayerObj)
            Me.m_po = po
            Me.mCurrentRes = "?"
        End Sub

        Public Overrides Function ToString() As String
            Return Me.m_po.PlayerName & ", " & Me.m_po.IPAddress
        End Function

    End Class

    Public Sub PresetSinglePlayer(ByVal selectedPlayerIP As String)
        Me.m_SelectedPlayerIP = selectedPlayerIP
        Me.m_bMultiMode = False
    End Sub

    Public Sub PresetMultiPlayer(ByVal players As List(Of PlayerObj))
        m_players = players
        Me.m_bMultiMode = True
    End Sub

   

    ''' <summary>
    ''' Called from Load. Clears and refills the player combo, applies the mode, and selects a
    ''' default resolution.
    ''' </summary>
    Private Sub Initialize()

        Me.cbPlayer.Items.Clear()

        mAllowClose = True

        If Not Me.m_bMultiMode Then
            'Generate a list of available player in a DropDown 

            Dim players As List(Of PlayerObj) = PlayerDataObj.Instance().GetPlayerObjList

            For Each p In players
                Me.cbPlayer.Items.Add(New PlayerItem(p))
            Next

            ' VB treats Nothing as an empty string here and a nonzero Count as True, so with three
            ' players and no text, index 0 is selected.
            If (cbPlayer.Text = Nothing) And (cbPlayer.Items.Count) Then
                cbPlayer.SelectedIndex = 0
            End If


            ' A zero Length converts to False and skips the search, which leaves the first player
            ' selected.
            If (Me.m_SelectedPlayerIP.Length) Then
                'Got preselected Player 
                For Each p As PlayerItem In Me.cbPlayer.Items
                    ' An exact string match selects the player, and the first match wins; with no
                    ' match the selection stays at index 0.
                    If p.PlayerObject.IPAddress = Me.m_SelectedPlayerIP Then
                        Me.cbPlayer.SelectedItem = p
                        Exit For
                    End If
                Next
            End If

        Else
            ' In multi mode nothing is selected, so cbPlayer.SelectedItem stays Nothing; Apply
            ' does not read it in that mode.
            Me.cbPlayer.Text = "<selected players>"
            Me.cbPlayer.Enabled = False
            Me.btnGetCurrent.Enabled = False
            Me.Label2.Enabled = False
        End If

        If Me.rbCustom.Checked Then
            Me.cbResolution.Enabled = True
        Else
            Me.cbResolution.Enabled = False
        End If

        If Me.bResolutionsInitialized = False Then
            ' Each item is added at the index equal to its code (0 through 68), so SelectedIndex n
            ' selects code n. GetResolutionText also searches this list to map device codes back
            ' to names.
            cbResolution.Items.Add(New ResItem(0, "VESA (1600x1200x60)"))
            cbResolution.Items.Add(New ResItem(1, "RGB (1360x768x60)"))
            cbResolution.Items.Add(New ResItem(2, "RGB (1280x1024x60)"))
            cbResolution.Items.Add(New ResItem(3, "RGB (1280x768x60)"))
            cbResolution.Items.Add(New ResItem(4, "RGB (1024x768x60)"))
            cbResolution.Items.Add(New ResItem(5, "RGB (800x600x60)"))
            cbResolution.Items.Add(New ResItem(6, "RGB (1080i50)"))
            cbResolution.Items.Add(New ResItem(7, "HDMI (1080i50)"))
            cbResolution.Items.Add(New ResItem(8, "HDMI (1080p60)"))
            cbResolution.Items.Add(New ResItem(9, "HDMI (1080i60)"))
            cbResolution.Items.Add(New ResItem(10, "HDMI (720p60)"))
            cbResolution.Items.Add(New ResItem(11, "HDMI (480p60)"))
            cbResolution.Items.Add(New ResItem(12, "HDMI (480i60)"))
            cbResolution.Items.Add(New ResItem(13, "HDMI (720p50)"))
            cbResolution.Items.Add(New ResItem(14, "HDMI (576p50)"))
            cbResolution.Items.Add(New ResItem(15, "HDMI (640x480p59)"))
            cbResolution.Items.Add(New ResItem(16, "HDMI (640x480p60)"))
            cbResolution.Items.Add(New ResItem(17, "HDMI (480p59)"))
            cbResolution.Items.Add(New ResItem(18, "HDMI (720p59)"))
            cbResolution.Items.Add(New ResItem(19, "HDMI (1080i59)"))
            cbResolution.Items.Add(New ResItem(20, "HDMI_VESA (800x600x60)"))
            cbResolution.Items.Add(New ResItem(21, "HDMI_VESA (1024x768x60)"))
            cbResolution.Items.Add(New ResItem(22, "HDMI_VESA (1280x768x60)"))
            cbResolution.Items.Add(New ResItem(23, "HDMI_VESA (1280x1024x60)"))
            cbResolution.Items.Add(New ResItem(24, "HDMI_VESA (1360x768x60)"))
            cbResolution.Items.Add(New ResItem(25, "HDMI_VESA (1600x1200x60)"))
            cbResolution.Items.Add(New ResItem(26, "HDMI (2880x240p60)"))
            cbResolution.Items.Add(New ResItem(27, "HDMI (1440x480p59)"))
            cbResolution.Items.Add(New ResItem(28, "HDMI (1440x480p60)"))
            cbResolution.Items.Add(New ResItem(29, "HDMI (1080p59)"))
            cbResolution.Items.Add(New ResItem(30, "HDMI (720x288p50)"))
            cbResolution.Items.Add(New ResItem(31, "HDMI (2880x576i50)"))
            cbResolution.Items.Add(New ResItem(32, "HDMI (2880x288p50)"))
            cbResolution.Items.Add(New ResItem(33, "HDMI (1440x576i50)"))
            cbResolution.Items.Add(New ResItem(34, "HDMI (1080p50)"))
            cbResolution.Items.Add(New ResItem(35, "HDMI (1080p23)"))
            cbResolution.Items.Add(New ResItem(36, "HDMI (1080p24)"))
            cbResolution.Items.Add(New ResItem(37, "HDMI (1080p25)"))
            cbResolution.Items.Add(New ResItem(38, "HDMI (1080p29)"))
            cbResolution.Items.Add(New ResItem(39, "HDMI (1080p30)"))
            cbResolution.Items.Add(New ResItem(40, "HDMI (2880x480p59)"))
            cbResolution.Items.Add(New ResItem(41, "HDMI (2880x480p60)"))
            cbResolution.Items.Add(New ResItem(42, "HDMI (2880x576p50)"))
            cbResolution.Items.Add(New ResItem(43, "HDMI (1080i50_1250)"))
            cbResolution.Items.Add(New ResItem(44, "HDMI (1080i100)"))
            cbResolution.Items.Add(New ResItem(45, "HDMI (720p100)"))
            cbResolution.Items.Add(New ResItem(46, "HDMI (576p100)"))
            cbResolution.Items.Add(New ResItem(47, "HDMI (576i100)"))
            cbResolution.Items.Add(New ResItem(48, "HDMI (1080i119)"))
            cbResolution.Items.Add(New ResItem(49, "HDMI (1080i120)"))
            cbResolution.Items.Add(New ResItem(50, "Component (1080p60)"))
            cbResolution.Items.Add(New ResItem(51, "Component (1080i60)"))
            cbResolution.Items.Add(New ResItem(52, "Component (720p60)"))
            cbResolution.Items.Add(New ResItem(53, "Component (480p60)"))
            cbResolution.Items.Add(New ResItem(54, "Component (480i60)"))
            cbResolution.Items.Add(New ResItem(55, "Component (720p119)"))
            cbResolution.Items.Add(New ResItem(56, "Component (720p120)"))
            cbResolution.Items.Add(New ResItem(57, "Component (480i119)"))
            cbResolution.Items.Add(New ResItem(58, "Component (480i120)"))
            cbResolution.Items.Add(New ResItem(59, "Component (480p240)"))
            cbResolution.Items.Add(New ResItem(60, "Component (1080p50)"))
            cbResolution.Items.Add(New ResItem(61, "Component (1080i50)"))
            cbResolution.Items.Add(New ResItem(62, "Component (720p50)"))
            cbResolution.Items.Add(New ResItem(63, "Component (576p50)"))
            cbResolution.Items.Add(New ResItem(64, "Component (720x288p50)"))
            cbResolution.Items.Add(New ResItem(65, "Component (2880x576i50)"))
            cbResolution.Items.Add(New ResItem(66, "Component (2880x288p50)"))
            cbResolution.Items.Add(New ResItem(67, "Component (1440x576p50)"))
            cbResolution.Items.Add(New ResItem(68, "Composite"))
            Me.bResolutionsInitialized = True
        End If

        ' Index 8 holds code 8, "HDMI (1080p60)", the same code the 1080p radio button sends.
        cbResolution.SelectedIndex = 8
        cbResolution.Text = ""
        btnApply.Enabled = True

        Me.tbMessages.Clear()

    End Sub

    ''' <summary>
    ''' On error it shows "?" and a message box. On success it takes the name from the currently
    ''' selected resolution item, not from SNMPResult, so the cache reflects what was requested.
    ''' </summary>
    Private Sub SetSNMPResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        If Me.InvokeRequired Then
            Me.Invoke(New SetSNMPResultDelegate(AddressOf SetSNMPResult), SNMPError, SNMPResult)
            Exit Sub
        End If

        EnableActions(True)

        Dim pi As PlayerItem = CType(Me.cbPlayer.SelectedItem, PlayerItem)

        If SNMPError Then
            txtCurrentRes.Text = "?"
            pi.CurrentRes = "?"
            CodeProject.Dialog.MsgBox.Show(Me, "Failed to set resolution!", "Player Configure", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Dim ri As ResItem = CType(Me.cbResolution.SelectedItem, ResItem)
            txtCurrentRes.Text = ri.Name
            pi.CurrentRes = ri.Name
        End If
    End Sub

    ''' <summary>
    ''' Callback passed to SNMPGetCommand. SNMPResult must be numeric text for the CType conversion;
    ''' for example, "8" becomes 8 and then "HDMI (1080p60)". An unknown code shows "?".
    ''' </summary>
    Private Sub GetSNMPResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        If Me.InvokeRequired Then
            Me.Invoke(New GetSNMPResultDelegate(AddressOf GetSNMPResult), SNMPError, SNMPResult)
            Exit Sub
        End If

        ' Re-enables controls first, ending the lock that btnGetCurrent_Click set before sending
        ' the query.
        EnableActions(True)
        Dim pi As PlayerItem = CType(Me.cbPlayer.SelectedItem, PlayerItem)

        If SNMPError Then
            txtCurrentRes.Text = "?"
            pi.CurrentRes = "?"
            Me.AddMessage("ERROR: Unable to read resolution!")
        Else
            Dim resCode As Integer
            resCode = CType(SNMPResult, Integer)
            Me.txtCurrentRes.Text = Me.GetResolutionText(resCode)
            Me.AddMessage("Get resolution successful")
            pi.CurrentRes = txtCurrentRes.Text
        End If
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Disables controls before starting, and ExtStatusTLEvent re-enables them when
    ''' ETOperationComplete arrives. The event handler is registered on the shared loader on every
    ''' click.
    ''' </summary>
    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) Handles btnApply.Click
        EnableActions(False)

        Dim loader As TNETLoader
        loader = Main.TNETLoader
        loader.SetTLEventHandler(AddressOf ExtStatusTLEvent)

        Dim ri As ResItem = Nothing
        ' The preset radio buttons map to codes 8, 9 and 10, the same codes as the matching combo
        ' entries.
        If rbCustom.Checked Then
            ri = CType(Me.cbResolution.SelectedItem, ResItem)
        ElseIf rb1080p.Checked Then
            ri = New ResItem(8, "HDMI (1080p60)")
        ElseIf rb1080i.Checked Then
            ri = New ResItem(9, "HDMI (1080i60)")
        ElseIf rb720p.Checked Then
            ri = New ResItem(10, "HDMI (720p60)")
        End If

        ' In multi mode this is Nothing, but it is only read in the single-mode branch below.
        Dim pi As PlayerItem = CType(Me.cbPlayer.SelectedItem, PlayerItem)

        Dim resData As New TNETLoader.ResolutionData
        resData.NewResolution = ri.Value

        Dim players As New List(Of PlayerObj)
        ' In multi-player mode the preset players are sent, otherwise only the one selected in
        ' the combo box.
        If Me.m_bMultiMode Then
            players.AddRange(m_players)
        Else
            players.Add(pi.PlayerObject)
        End If

        resData.players = players
        resData.bReboot = False

        ' Progress, completion and the applied resolution are reported back through
        ' ExtStatusTLEvent.
        loader.PerformAction("SET_RESOLUTION", resData)
    End Sub

    

    Private Sub DialogTNET300Configure_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Initialize()
    End Sub

    Private Sub btnGetCurrent_Click(sender As System.Object, e As System.EventArgs) Handles btnGetCurrent.Click
        ' With no player selected there is no IP to query, so nothing is locked or sent.
        If Me.cbPlayer.SelectedIndex < 0 Then Exit Sub

        EnableActions(False)

        Dim loader As TNETLoader = Main.TNETLoader
        Dim pi As PlayerItem = CType(Me.cbPlayer.SelectedItem, PlayerItem)
        ' Port 161 is the standard SNMP agent port. The ".0" suffix addresses the scalar instance
        ' of the resolution object, and GetSNMPResult receives the answer.
        loader.SNMPGetCommand(pi.PlayerObject.IPAddress, 161, AppConfiguration.OIDPrefix & ".monitor.videoDisplayResolution.0", AddressOf GetSNMPResult)
        Me.AddMessage("Getting resolution for " & pi.PlayerObject.PlayerName & "(" & pi.PlayerObject.IPAddress & ") ...")
    End Sub

    ''' <summary>
    ''' Takes a String but receives Integer codes by implicit conversion, and compares numerically
    ''' via CDbl. The search is linear over the combo items and returns "?" when no item has that
    ''' code.
    ''' </summary>
    Private Function GetResolutionText(ByVal code As String) As String
        For Each item In Me.cbResolution.Items
            If CType(item, ResItem).Value = CDbl(code) Then
                Return CType(item, ResItem).Name
            End If
        Next
        Return "?"
    End Function

    ''' <summary>
    ''' Shows the selected player's cached value rather than querying the device.
    ''' </summary>
    Private Sub cbPlayer_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbPlayer.SelectedIndexChanged
        Dim pi As PlayerItem = CType(Me.cbPlayer.SelectedItem, PlayerItem)
        Me.txtCurrentRes.Text = pi.CurrentRes
    End Sub

    ''' <summary>
    ''' Central lock used around every operation. Even with enable True, Apply stays off while no
    ''' resolution is selected, and in multi mode the player controls stay off regardless of enable.
    ''' </summary>
    Private Sub EnableActions(ByVal enable As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New EnableActionsDelegate(AddressOf EnableActions), enable)
            Exit Sub
        End If

        If rbCustom.Checked Then
            cbResolution.Enabled = enable
        Else
            cbResolution.Enabled = False
        End If

        If (IsNothing(cbResolution.SelectedItem)) Then
            btnApply.Enabled = False
        Else
            btnApply.Enabled = enable
        End If
        

        btnCancel.Enabled = enable

        If Me.m_bMultiMode Then
            Me.cbPlayer.Enabled = False
            Me.btnGetCurrent.Enabled = False
        Else
            Me.btnGetCurrent.Enabled = enable
            Me.cbPlayer.Enabled = enable
        End If

        Me.mAllowClose = enable

        If Not enable Then
            Cursor = Cursors.WaitCursor
        Else
            Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Any resolution pick turns Apply back on after EnableActions disabled it for lack of a
    ''' selection.
    ''' </summary>
    Private Sub cbResolution_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbResolution.SelectedIndexChanged
        btnApply.Enabled = True
    End Sub

    Public Sub AddMessage(ByVal msg As String)

        If Me.InvokeRequired Then
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), msg)
            Exit Sub
        End If

        If (tbMessages.Lines.Length > 100) Then

            Dim l As New List(Of String)
            For i As Integer = 0 To tbMessages.Lines.Length - 1 - 10
                l.Add(tbMessages.Lines(i + 10))
            Next

            tbMessages.ResetText()
            tbMessages.Lines = l.ToArray
            tbMessages.AppendText(msg + vbCrLf)

        Else
            tbMessages.AppendText(msg + vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Reached from ExtStatusTLEvent on ETResolutionSet. In multi mode no player is selected, so
    ''' only the text box is updated and no cache is written.
    ''' </summary>
    Public Sub SetCurrentRes(ByVal res As Integer)

        If Me.InvokeRequired Then
            Me.Invoke(New SetCurrentResDelegate(AddressOf SetCurrentRes), res)
            Exit Sub
        End If

        Me.txtCurrentRes.Text = Me.GetResolutionText(res)
        Dim pi As PlayerItem = CType(Me.cbPlayer.SelectedItem, PlayerItem)
        If pi IsNot Nothing Then
            pi.CurrentRes = Me.txtCurrentRes.Text
        End If
    End Sub

    ''' <summary>
    ''' Puts focus on Cancel when the dialog first appears.
    ''' </summary>
    Private Sub DialogTNET300Configure_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        Me.btnCancel.Focus()
    End Sub

    ''' <summary>
    ''' A click on the form background also moves focus to Cancel.
    ''' </summary>
    Private Sub DialogTNET300Configure_Click(sender As System.Object, e As System.EventArgs) Handles Me.Click
        Me.btnCancel.Focus()
    End Sub

  

    ''' <summary>
    ''' May be raised on the loader's thread. Every method it calls marshals itself to the UI
    ''' thread, so no Invoke is needed here.
    ''' </summary>
    Private Sub ExtStatusTLEvent(ByVal eo As TNETLoader.TLEventObj)
        If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then
            'Log message
            Me.AddMessage(eo.Message)

            ' Ends the operation begun in btnApply_Click, unlocking the controls and allowing the
            ' form to close.
            EnableActions(True)


        ElseIf eo.EventType = TNETLoader.TLEventType.ETResolutionSet Then
            Dim res As TNETLoader.ResolutionData
            ' For this event type, EventTypeData carries the ResolutionData whose NewResolution is
            ' the applied code.
            res = CType(eo.EventTypeData, TNETLoader.ResolutionData)
            Me.SetCurrentRes(res.NewResolution)

        Else
            Me.AddMessage(eo.Message)
        End If
    End Sub


    ''' <summary>
    ''' Cancels every close request, including Cancel and the window's close box, while an operation
    ''' holds mAllowClose False.
    ''' </summary>
    Private Sub DialogTNET300Configure_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If mAllowClose = False Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Same rule as EnableActions: the resolution combo is usable only while Custom is checked.
    ''' </summary>
    Private Sub rbCustom_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbCustom.CheckedChanged
        If Me.rbCustom.Checked Then
            Me.cbResolution.Enabled = True
        Else
            Me.cbResolution.Enabled = False
        End If
    End Sub
End Class
