' Lets the user pick a player from the shared player list and manage CE 7XX applications on it by
' sending text commands of the form "xmCommand:...". Each command button resolves the chosen
' player's IP through GetPlayerIP and passes it with the command string to DoXMCommand.
' DoXMCommand disables the buttons and runs the send on a BackgroundWorker. When the send
' finishes, taskCompleted re-enables the buttons and then either shows the error or runs that
' command's callback on the UI thread to update the list box or text boxes. One shared instance is
' reused: RunDialog refreshes and shows it, and FormClosing hides it rather than letting it close.
' File uploads go through XmSendFile instead, with progress reported to UpdateProgress and
' completion handled by SendFileComplete, which then refreshes the application list.
Option Strict On

Imports System.ComponentModel

Public Class DialogCE7XXApps

    ''' <summary>
    ''' Wraps a PlayerObj for the player combo box, where ToString supplies the displayed text with
    ''' the field chosen by formatType first.
    ''' </summary>
    Private Class PlayerItem
#Region "Player Item"
        Public Enum FormatTypes
            BY_IP
            BY_MAC
            BY_NAME
        End Enum

        ''' <summary>
        ''' The format is fixed per item at construction, so changing the display order means
        ''' rebuilding the items, as FillPlayers does.
        ''' </summary>
        Public Sub New(ByVal po As PlayerObj, ByVal ft As FormatTypes)
            m_po = po
            formatType = ft
        End Sub

        Public Sub SetFormat(ByVal ft As FormatTypes)
            formatType = ft
        End Sub

        Public Property PlayerObject() As PlayerObj
            Get
                Return m_po
            End Get
            Set(ByVal Value As PlayerObj)
                m_po = Value
            End Set
        End Property

        ''' <summary>
        ''' Example: for BY_MAC an item shows "MAC, IP, Name". The combo box is sorted by this text,
        ''' so the leading field also sets the order in which players appear.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case formatType
                Case FormatTypes.BY_IP
                    ToString = m_po.IPAddress & ", " & m_po.PlayerName & ", " & m_po.MACAddress
                Case FormatTypes.BY_NAME
                    ToString = m_po.PlayerName & ", " & m_po.IPAddress & ", " & m_po.MACAddress
                Case FormatTypes.BY_MAC
                    ToString = m_po.MACAddress & ", " & m_po.IPAddress & ", " & m_po.PlayerName
                Case Else
                    ToString = m_po.PlayerName & ", " & m_po.IPAddress & ", " & m_po.MACAddress
            End Select
        End Function

        Private m_po As PlayerObj
        Private mCurrentTime As String
        ''' <summary>
        ''' Starts as BY_IP but is always overwritten by the constructor's argument.
        ''' </summary>
        Private formatType As FormatTypes = FormatTypes.BY_IP
#End Region
    End Class

    Private Class PlayerItemComparer
#Region "PlayerItem Comparer"
        Implements IComparer(Of PlayerItem)

        Public Sub New(ByVal format As PlayerItem.FormatTypes)
            m_Format = format
        End Sub

        Public Function Compare(ByVal pi1 As PlayerItem, ByVal pi2 As PlayerItem) As Integer Implements System.Collections.Generic.IComparer(Of PlayerItem).Compare
            ' Stays 0, meaning equal, if m_Format matches none of the three branches.
            Compare = 0
            If (m_Format = PlayerItem.FormatTypes.BY_NAME) Then
                Compare = String.Compare(pi1.PlayerObject.PlayerName, pi2.PlayerObject.PlayerName)
            ElseIf (m_Format = PlayerItem.FormatTypes.BY_IP) Then
                Compare = String.Compare(pi1.PlayerObject.IPAddress, pi2.PlayerObject.IPAddress)
            ElseIf (m_Format = PlayerItem.FormatTypes.BY_MAC) Then
                Compare = String.Compare(pi1.PlayerObject.MACAddress, pi2.PlayerObject.MACAddress)
            End If
        End Function

        Private m_Format As PlayerItem.FormatTypes = PlayerItem.FormatTypes.BY_NAME
#End Region
    End Class

    ''' <summary>
    ''' Bundles everything the worker thread needs into the single object that RunWorkerAsync
    ''' accepts.
    ''' </summary>
    Private Class DoXMCommandArgs
#Region "DoXMCommand"
        Public ip As String = ""
        Public xmCommand As String = ""
        Public UserCallBack As DoXMCommandCallback
        Public UserData As Object
#End Region
    End Class

    ''' <summary>
    ''' Carries the caller's callback and UserData back out of the worker, so taskCompleted can
    ''' dispatch the reply without reading any form state.
    ''' </summary>
    Private Class DoXMCommandResult
#Region "DoXMCommand"
        Public resultMessage As String = ""
        Public GotError As Boolean = False
        Public errorMessage As String = ""
        Public UserCallBack As DoXMCommandCallback
        Public UserData As Object
#End Region
    End Class

    ''' <summary>
    ''' Created once when the type is first used and reused by every RunDialog call, so control
    ''' state carries over between showings except for what Initialize resets.
    ''' </summary>
    Private Shared DLG As New DialogCE7XXApps
    ''' <summary>
    ''' Does nothing if the dialog is already visible. Otherwise it resets the close flag, stores
    ''' the IP to preselect, rebuilds the player list and shows the dialog modelessly. The owner
    ''' must be a Form, or the CType cast fails.
    ''' </summary>
    Public Shared Sub RunDialog(ByVal owner As IWin32Window, ByVal selectedPlayerIP As String)
#Region "Init Dialog And Run"
        If (DLG.Visible = False) Then
            ' With this flag False, the next close request only hides the dialog, so the shared
            ' instance survives for later RunDialog calls.
            DLG.mAllowClose = False
            DLG.m_SelectedPlayerIP = selectedPlayerIP
            DLG.Initialize()
            DLG.Owner = CType(owner, Form)
            DLG.Visible = True
        End If
#End Region
    End Sub

    ''' <summary>
    ''' Hides the dialog instead of closing it, so the shared instance stays usable for RunDialog.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Visible = False
        mAllowClose = True
    End Sub

    ''' <summary>
    ''' Falls back to BY_NAME whenever neither the IP nor the MAC radio button is checked.
    ''' </summary>
    Private Function GetFormatType() As PlayerItem.FormatTypes
        Dim ft As PlayerItem.FormatTypes
        If (rbByIP.Checked = True) Then
            ft = PlayerItem.FormatTypes.BY_IP
        ElseIf (rbByMAC.Checked = True) Then
            ft = PlayerItem.FormatTypes.BY_MAC
        Else
            ft = PlayerItem.FormatTypes.BY_NAME
        End If
        GetFormatType = ft
    End Function

    ''' <summary>
    ''' Sorted is True, so the combo box lists players by their ToString text, not in the order the
    ''' player list returns them.
    ''' </summary>
    Private Sub Initialize()
        cbPlayer.Items.Clear()
        cbPlayer.Sorted = True
        lbAllApps.Items.Clear()
        ProgressBar1.Value = 0

        Dim ft As PlayerItem.FormatTypes = GetFormatType()
        FillPlayers(ft)

        EnableItems(True)
    End Sub

    ''' <summary>
    ''' The radio handlers rebuild the combo box rather than re-sorting it, because each item's
    ''' format is fixed when the item is created.
    ''' </summary>
    Private Sub rbByIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbByIP.Click
        FillPlayers(PlayerItem.FormatTypes.BY_IP)
    End Sub

    Private Sub rbByName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbByName.Click
        FillPlayers(PlayerItem.FormatTypes.BY_NAME)
    End Sub

    Private Sub rbByMAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbByMAC.Click
        FillPlayers(PlayerItem.FormatTypes.BY_MAC)
    End Sub

    ''' <summary>
    ''' Builds one item per player and selects the player whose IP matches m_SelectedPlayerIP, which
    ''' only RunDialog sets. Changing the format therefore returns the selection to that player, or
    ''' to the first item after sorting, rather than keeping the user's last choice. If several
    ''' players share that IP, the last one found is selected. An empty player list leaves nothing
    ''' selected, so later GetPlayerIP calls report no selection.
    ''' </summary>
    Private Sub FillPlayers(ByVal ft As PlayerItem.FormatTypes)
        'get a list of players
        Dim pdo As PlayerDataObj = PlayerDataObj.Instance()
        Dim plist As List(Of PlayerObj) = pdo.GetPlayerObjList()
        Dim tlist As New List(Of PlayerItem)()
        Dim target As PlayerItem = Nothing
        For Each po As PlayerObj In plist
            Dim pi As New PlayerItem(po, ft)
            ' An empty preselect IP skips matching, so the first sorted item is chosen.
            If (m_SelectedPlayerIP.Length <> 0) Then
                If (m_SelectedPlayerIP = pi.PlayerObject.IPAddress) Then
                    target = pi
                End If
            End If
            tlist.Add(pi)
        Next
        ' Clearing first makes a format switch replace the items rather than add duplicates.
        cbPlayer.Items.Clear()
        cbPlayer.Items.AddRange(tlist.ToArray())
        If (IsNothing(target) = False) Then
            cbPlayer.SelectedItem = target
        Else
            If (cbPlayer.Items.Count <> 0) Then
                cbPlayer.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first close request is cancelled and turned into a hide. Setting the flag here lets the
    ''' following close request go through.
    ''' </summary>
    Private Sub DialogCE7XXApps_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Visible = False
        If (mAllowClose = False) Then
            mAllowClose = True
            e.Cancel = True
        End If
    End Sub

    Private Sub btnGetAppList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetAppList.Click
        Dim xMessage As String = String.Format("xmCommand:CE7XXAPP_LISTALL")
        Dim IP As String = ""
        If (GetPlayerIP(IP) = True) Then
            DoXMCommand(IP, xMessage, AddressOf GetAppListCallback, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Shared signature for every command callback. Because taskCompleted only invokes a callback
    ''' when no error occurred, gotError is always False when called along that path.
    ''' </summary>
    Private Delegate Sub DoXMCommandCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)

    ''' <summary>
    ''' The reply is either the literal "&lt;no applications&gt;", which leaves the list empty, or
    ''' comma-separated names. For example, "a.7xx,b.7xx" gives two entries. Spaces are not trimmed,
    ''' so "a, b" yields " b".
    ''' </summary>
    Private Sub GetAppListCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
        If (gotError = False) Then
            lbAllApps.Items.Clear()
            If (resultMessage <> "<no applications>") Then
                Dim strList() As String = resultMessage.Split(","c)
                lbAllApps.Items.AddRange(strList)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the IP back through the ByRef parameter. When nothing is selected, it leaves IP
    ''' untouched, shows a message and returns False, so callers only need to return.
    ''' </summary>
    Private Function GetPlayerIP(ByRef IP As String) As Boolean
        Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
        If (IsNothing(pi) = False) Then
            IP = pi.PlayerObject.IPAddress
            Return True
        End If
        CodeProject.Dialog.MsgBox.Show(Me, "Player IP address not selected", "")
        Return False
    End Function

    ''' <summary>
    ''' The selected name is inserted between the parentheses as it stands. No callback is given, so
    ''' success only re-enables the buttons.
    ''' </summary>
    Private Sub btnStartSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartSelected.Click
        Dim selected As String = CType(lbAllApps.SelectedItem, String)
        If (IsNothing(selected) = True) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select an application", "")
            Return
        End If
        Dim xMessage As String = String.Format("xmCommand:CE7XXAPP_START({0})", selected)
        Dim IP As String = ""
        If (GetPlayerIP(IP) = True) Then
            DoXMCommand(IP, xMessage, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The reply text is shown unchanged in tbRunningApp.
    ''' </summary>
    Private Sub btnGetRunning_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetRunning.Click
        Dim xMessage As String = String.Format("xmCommand:CE7XXAPP_GET_ACTIVE()")
        Dim IP As String = ""
        If (GetPlayerIP(IP) = True) Then
            DoXMCommand(IP, xMessage, AddressOf GetRunningCallback, Nothing)
        End If
    End Sub

    Private Sub GetRunningCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
        If (gotError = False) Then
            tbRunningApp.Text = resultMessage
        End If
    End Sub

    Private Sub btnStopApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopApp.Click
        Dim xMessage As String = String.Format("xmCommand:CE7XXAPP_STOP_ACTIVE()")
        Dim IP As String = ""
        If (GetPlayerIP(IP) = True) Then
            DoXMCommand(IP, xMessage, AddressOf StopAppCallback, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Appends the marker only once. For example, "app.7xx" becomes "app.7xx - stopped", and a
    ''' second stop leaves it as it is. An empty box becomes " - stopped".
    ''' </summary>
    Private Sub StopAppCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
        If (gotError = False) Then
            If (tbRunningApp.Text.EndsWith("- stopped") = False) Then
                tbRunningApp.Text &= " - stopped"
            End If
        End If
    End Sub

    ''' <summary>
    ''' The name is passed as userData so the callback removes exactly the entry that was sent.
    ''' </summary>
    Private Sub btnDeleteSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteSelected.Click
        Dim selected As String = CType(lbAllApps.SelectedItem, String)
        If (IsNothing(selected) = True) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select an application", "")
            Return
        End If
        Dim xMessage As String = String.Format("xmCommand:CE7XXAPP_DELETE({0})", selected)
        Dim IP As String = ""
        If (GetPlayerIP(IP) = True) Then
            DoXMCommand(IP, xMessage, AddressOf DeleteSelectedCallback, selected)
        End If
    End Sub

    ''' <summary>
    ''' Removes the name that was sent, passed as userData, not whatever is selected when the reply
    ''' arrives, because the list box stays enabled during the command.
    ''' </summary>
    Private Sub DeleteSelectedCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
        If (gotError = False) Then
            Dim selected As String = CType(userData, String)
            If (IsNothing(selected) = False) Then
                lbAllApps.Items.Remove(selected)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns silently when the list box is empty, so the list must be fetched before Delete All
    ''' can do anything. The user must also confirm before the command is sent.
    ''' </summary>
    Private Sub bntDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAll.Click
        Dim xMessage As String = String.Format("xmCommand:CE7XXAPP_DELETEALL()")
        If (lbAllApps.Items.Count = 0) Then
            Return
        End If
        Dim ans As DialogResult = MessageBox.Show("Are you sure you want to delete all applications?", "", MessageBoxButtons.YesNo)
        If (ans = Windows.Forms.DialogResult.No) Then
            Return
        End If
        Dim IP As String = ""
        If (GetPlayerIP(IP) = True) Then
            DoXMCommand(IP, xMessage, AddressOf DeleteAllCallback, Nothing)
        End If
    End Sub

    Private Sub DeleteAllCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
        If (gotError = False) Then
            lbAllApps.Items.Clear()
        End If
    End Sub

    Private Sub btnDEBUGSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDEBUGSelected.Click
        Dim selected As String = CType(lbAllApps.SelectedItem, String)
        Dim dbgIP As String = tbDebugServer.Text
        If (dbgIP.Length = 0) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a debug server IP address", "")
            Return
        End If
        If (IsNothing(selected) = True) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select an application", "")
            Return
        End If
        Dim xMessage As String = String.Format("xmCommand:CE7XXAPP_DEBUG({0},{1})", selected, dbgIP)
        Dim IP As String = ""
        If (GetPlayerIP(IP) = True) Then
            DoXMCommand(IP, xMessage, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Read by FormClosing to decide between hiding and letting the close proceed. RunDialog resets
    ''' it, and btnExit and FormClosing set it.
    ''' </summary>
    Private mAllowClose As Boolean = False
    Private m_SelectedPlayerIP As String = ""

    ''' <summary>
    ''' Creates a new BackgroundWorker for each call, so several commands can be in flight if
    ''' unlisted controls are used. The disabled buttons and wait cursor set here are undone in
    ''' taskCompleted.
    ''' </summary>
    Private Sub DoXMCommand(ByVal ip As String, ByVal xmCommand As String, ByVal cb As DoXMCommandCallback, ByVal userData As Object)
        Dim bwAppComm As New BackgroundWorker()
        AddHandler bwAppComm.DoWork, AddressOf OnDoWork
        AddHandler bwAppComm.RunWorkerCompleted, AddressOf taskCompleted
        Dim args As New DoXMCommandArgs()
        args.ip = ip
        args.xmCommand = xmCommand
        args.UserCallBack = cb
        args.UserData = userData
        EnableItems(False)
        Me.Cursor = Cursors.WaitCursor
        bwAppComm.RunWorkerAsync(args)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and touches no controls. It maps three outcomes to errors: the
    ''' send itself failing, a reply of "UNKNOWN COMMAND", and a reply of "ERROR". Any other reply
    ''' counts as success.
    ''' </summary>
    Private Sub OnDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim args As DoXMCommandArgs = TryCast(e.Argument, DoXMCommandArgs)
        Dim resultMessage As String = ""
        Dim errorMessage As String = ""
        Dim dxcr As New DoXMCommandResult()
        dxcr.UserCallBack = args.UserCallBack
        dxcr.UserData = args.UserData
        If (PlayerMP7XX.XAPPManagerComm.SendCommand(args.ip, args.xmCommand, resultMessage, errorMessage, MP700DEF.XMPORT) = False) Then
            dxcr.GotError = True
            dxcr.errorMessage = String.Format("Communication error! {0}", errorMessage)
        Else
            If (resultMessage = "UNKNOWN COMMAND") Then
                dxcr.GotError = True
                dxcr.errorMessage = "Selected player does not support CE 7XX Applications. Please insure Application Manager v116 or higher is loaded on player."
            ElseIf (resultMessage = "ERROR") Then
                dxcr.GotError = True
                dxcr.errorMessage = "command returned: " & resultMessage
            End If
            ' The raw reply is kept even when it was classified as an error, although callbacks
            ' never see it in that case.
            dxcr.resultMessage = resultMessage
        End If
        e.Result = dxcr
    End Sub

    ''' <summary>
    ''' Raised back on the UI thread, so controls can be used directly here. The Invoke then runs
    ''' the callback synchronously. The UI is restored first, so an error message appears with the
    ''' buttons already enabled again.
    ''' </summary>
    Private Sub taskCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        EnableItems(True)
        Me.Cursor = Cursors.Default
        Dim dxcr As DoXMCommandResult = TryCast(e.Result, DoXMCommandResult)
        If (dxcr.GotError = True) Then
            CodeProject.Dialog.MsgBox.Show(Me, dxcr.errorMessage, "")
        Else
            If (IsNothing(dxcr.UserCallBack) = False) Then
                Me.Invoke(dxcr.UserCallBack, New Object() {dxcr.resultMessage, dxcr.GotError, dxcr.errorMessage, dxcr.UserData})
            End If
        End If
    End Sub

    Private Delegate Sub EnableItemsDelegate(ByVal enable As Boolean)

    ''' <summary>
    ''' Safe to call from any thread: off the UI thread it queues itself with BeginInvoke and
    ''' returns at once. Only the eight buttons listed are toggled. The startup buttons, player
    ''' combo box and application list stay enabled while a command runs.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)
        If (Me.InvokeRequired = True) Then
            Me.BeginInvoke(New EnableItemsDelegate(AddressOf EnableItems), enable)
        Else
            Dim allControls As Control() = {btnDEBUGSelected, btnDeleteAll, btnDeleteSelected, btnExit, btnGetAppList, btnGetRunning, btnSendFile, btnStartSelected}
            For Each ctl As Control In allControls
                ctl.Enabled = enable
            Next
        End If
    End Sub

    Private Delegate Sub UpdateProgressDelagate(ByVal CurrentFile As String, _
                                    ByVal CurrentFileProgress As Double, _
                                    ByVal OverallProgress As Double, _
                                    ByVal PC As XmSendFile.ProgressCode)

    ''' <summary>
    ''' XmSendFile may call this from another thread. Invoke blocks the caller until the bar is
    ''' updated. OverallProgress is rounded, so 42.6 becomes 43, and it must land within the bar's
    ''' range because ProgressBar.Value rejects values outside it. The result is always True.
    ''' </summary>
    Private Function UpdateProgress(ByVal CurrentFile As String, _
                                    ByVal CurrentFileProgress As Double, _
                                    ByVal OverallProgress As Double, _
                                    ByVal PC As XmSendFile.ProgressCode) As Boolean
        If (Me.InvokeRequired = True) Then
            Me.Invoke(New UpdateProgressDelagate(AddressOf UpdateProgress), CurrentFile, CurrentFileProgress, OverallProgress, PC)
        Else
            If (ProgressBar1.Value >= ProgressBar1.Maximum) Then
                ProgressBar1.Value = ProgressBar1.Maximum
            End If
            ProgressBar1.Value = CInt(Math.Round(OverallProgress))
        End If
        Return True
    End Function

    ''' <summary>
    ''' On success it chains a list-all command through DoXMCommand. The buttons disabled in
    ''' btnSendFile_Click then stay disabled until that command completes. The two failure paths
    ''' restore the buttons and cursor themselves, since no worker will do it.
    ''' </summary>
    Private Sub SendFileComplete(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String)
        If (gotError = False) Then
            Dim xMessage As String = String.Format("xmCommand:CE7XXAPP_LISTALL")
            Dim IP As String = ""
            If (GetPlayerIP(IP) = True) Then
                DoXMCommand(IP, xMessage, AddressOf GetAppListCallback, Nothing)
            Else
                EnableItems(True)
                Me.Cursor = Cursors.Default
                CodeProject.Dialog.MsgBox.Show(Me, "Failed to read back application list")
            End If
        Else
            EnableItems(True)
            Me.Cursor = Cursors.Default
            CodeProject.Dialog.MsgBox.Show(Me, "Application upload error: " & errorMessage, "")
        End If
    End Sub

    ''' <summary>
    ''' Multiselect is on, and every chosen file is queued as a CE 7XX application for the SD card.
    ''' A cancelled dialog leaves FileName empty, so nothing is sent and the UI stays enabled.
    ''' </summary>
    Private Sub btnSendFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendFile.Click

        Dim xsf As New XmSendFile()
        Dim IP As String = ""
        If (GetPlayerIP(IP) = True) Then
            Dim openFileDialog1 As New OpenFileDialog()
            openFileDialog1.Title = "Open File"
            openFileDialog1.Filter = "CE 7XX App (*.7xx)|*.7xx|All files|*.*"
            openFileDialog1.FileName = ""
            openFileDialog1.Multiselect = True
            openFileDialog1.ShowDialog()
            If (openFileDialog1.FileName <> "") Then

                EnableItems(False)
                Me.Cursor = Cursors.WaitCursor

                Dim sfiList As New List(Of XmSendFile.SendFileItem)()
                For Each fn As String In openFileDialog1.FileNames
                    Dim item As New XmSendFile.SendFileItem(fn, XmSendFile.SendFileTypes.ce7xxApp)
                    sfiList.Add(item)
                Next
                xsf.SendFiles(IP, sfiList, AddressOf UpdateProgress, AddressOf SendFileComplete, Nothing, XmSendFile.SendFileStorageDevice.sd)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires only on user changes, not on the programmatic selection made in FillPlayers. It clears
    ''' data that belonged to the previously selected player.
    ''' </summary>
    Private Sub cbPlayer_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPlayer.SelectionChangeCommitted
        lbAllApps.Items.Clear()
        tbRunningApp.Text = ""
        tbStartUp.Text = ""
    End Sub

    ''' <summary>
    ''' Queries the player's storage devices synchronously on the UI thread before the background
    ''' command. If that query fails or finds no HDD, the plain "GET_STARTUP()" form is sent.
    ''' </summary>
    Private Sub btnGetStartUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetStartUp.Click
        Dim IP As String = ""
        If (GetPlayerIP(IP) = False) Then
            Return
        End If
        Dim sds As New TNETLoader.StorageDevices()
        Dim err As String = ""
        Dim IsHDD As Boolean = False
        If (TNETLoader.GetStorageDevices(IP, sds, err) = True) Then
            If (sds.HasHDD = True) Then
                IsHDD = True
            End If
        End If

        Dim cmdMsg As String = ""
        If (IsHDD = True) Then
            cmdMsg = String.Format("xmCommand:GET_STARTUP(HDD)")
        Else
            cmdMsg = String.Format("xmCommand:GET_STARTUP()")
        End If
        DoXMCommand(IP, cmdMsg, AddressOf GetStartUpCallback, Nothing)
    End Sub

    Private Sub GetStartUpCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
        If (gotError = False) Then
            Dim resultParams() As String = resultMessage.Split(","c)
            If (resultParams.Count() >= 3) Then
                If (String.Compare(resultParams(1), "ce7xxApp", True) = 0) Then
                    tbStartUp.Text = resultParams(2)
                    Return
                End If
                tbStartUp.Text = "<none>"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the startup entry by deleting mp7xx.conf on the HDD if one is reported, otherwise on
    ''' the SD card.
    ''' </summary>
    Private Sub btnClearStartUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearStartUp.Click
        Dim IP As String = ""
        If (GetPlayerIP(IP) = False) Then
            Return
        End If
        Dim sds As New TNETLoader.StorageDevices()
        Dim err As String = ""
        Dim IsHDD As Boolean = False
        If (TNETLoader.GetStorageDevices(IP, sds, err) = True) Then
            If (sds.HasHDD = True) Then
                IsHDD = True
            End If
        End If

        Dim cmdMsg As String = ""
        If (IsHDD = True) Then
            cmdMsg = String.Format("xmCommand:DELETE_FILE(HDD,mp7xx.conf)")
        Else
            cmdMsg = String.Format("xmCommand:DELETE_FILE(SD,mp7xx.conf)")
        End If
        DoXMCommand(IP, cmdMsg, AddressOf ClearStartUpCallback, Nothing)
    End Sub

    Private Sub ClearStartUpCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
        If (gotError = False) Then
            tbStartUp.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Checks the selection before the IP, then picks HDD or SD the same way as the other startup
    ''' commands. It sends the device, the type "ce7xxApp", the selected name and "stored".
    ''' </summary>
    Private Sub btnSetAsStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetAsStartup.Click
        Dim selected As String = CType(lbAllApps.SelectedItem, String)
        If (IsNothing(selected) = True) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select an application", "")
            Return
        End If
        Dim IP As String = ""
        If (GetPlayerIP(IP) = False) Then
            Return
        End If
        
        Dim sds As New TNETLoader.StorageDevices()
        Dim err As String = ""
        Dim IsHDD As Boolean = False
        If (TNETLoader.GetStorageDevices(IP, sds, err) = True) Then
            If (sds.HasHDD = True) Then
                IsHDD = True
            End If
        End If

        Dim cmdMsg As String = ""
        If (IsHDD = True) Then
            cmdMsg = String.Format("xmCommand:SET_STARTUP(HDD,ce7xxApp,{0},stored)", selected)
        Else
            cmdMsg = String.Format("xmCommand:SET_STARTUP(SD,ce7xxApp,{0},stored)", selected)
        End If
        DoXMCommand(IP, cmdMsg, AddressOf SetAsStartUpCallback, selected)
    End Sub

    ''' <summary>
    ''' Shows the name passed as userData, not the list selection at reply time.
    ''' </summary>
    Private Sub SetAsStartUpCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
        If (gotError = False) Then
            Dim selected As String = CType(userData, String)
            If (IsNothing(selected) = False) Then
                tbStartUp.Text = selected
            End If
        End If
    End Sub

End Class
