' Lets the user pick a player, a file type and a storage device, then uploads one or more chosen
' files to that player while showing progress and a rolling message log. A single shared instance
' is reused. RunDialog resets and shows it modelessly, and a close request normally just hides it.
' EnableItems is called when an operation starts and again when it ends. It toggles the action
' buttons and the mCloseButtonDisabled flag, and FormClosing reads that flag to refuse closing
' while work is running. Worker-thread callbacks (progress, completion, command results) are
' marshalled back onto the UI thread before they touch controls.
Imports System.ComponentModel
Imports System.IO
Imports System.Net.Sockets
Imports System.Net

Imports PlayerMP7XX
Imports CodeProject.Dialog
Imports System.Collections.Generic

Public Class DialogFileUploader

    ''' <summary>
    ''' Wraps a PlayerObj for the player combo box, whose displayed text comes from ToString; the
    ''' format type picks which field comes first.
    ''' </summary>
    Private Class PlayerItem
        Public Enum FormatTypes
            BY_IP
            BY_MAC
            BY_NAME
        End Enum
        Public Sub New(ByVal po As PlayerObj, ByVal ft As FormatTypes)
            Me.m_po = po
            formatType = ft
        End Sub
        Public Sub SetFormat(ByVal ft As FormatTypes)
            formatType = ft
        End Sub
        Private formatType As FormatTypes = FormatTypes.BY_IP
        Private m_po As PlayerObj
        Private mCurrentTime As String
        Public Property PlayerObject() As PlayerObj
            Get
                Return Me.m_po
            End Get
            Set(ByVal Value As PlayerObj)
                Me.m_po = Value
            End Set
        End Property
        ''' <summary>
        ''' Example: with BY_MAC a player shows as "MAC, IP, name". Because cbPlayer.Sorted is True,
        ''' the list ends up ordered by that leading field as text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case formatType
                Case FormatTypes.BY_IP
                    Return PlayerObject.IPAddress & ", " & PlayerObject.PlayerName & ", " & PlayerObject.MACAddress
                Case FormatTypes.BY_NAME
                    Return PlayerObject.PlayerName & ", " & PlayerObject.IPAddress & ", " & PlayerObject.MACAddress
                Case FormatTypes.BY_MAC
                    Return PlayerObject.MACAddress & ", " & PlayerObject.IPAddress & ", " & PlayerObject.PlayerName
                Case Else
                    Return PlayerObject.PlayerName & ", " & PlayerObject.IPAddress & ", " & PlayerObject.MACAddress
            End Select
        End Function
    End Class
    ''' <summary>
    ''' Orders PlayerItems with String.Compare on the single field that the chosen format type puts
    ''' first.
    ''' </summary>
    Private Class PlayerItemComparer
        Implements IComparer(Of PlayerItem)
        Public Sub New(ByVal format As PlayerItem.FormatTypes)
            m_Format = format
        End Sub

        Private m_Format As PlayerItem.FormatTypes = PlayerItem.FormatTypes.BY_NAME
        Public Function Compare(ByVal pi1 As PlayerItem, ByVal pi2 As PlayerItem) As Integer Implements System.Collections.Generic.IComparer(Of PlayerItem).Compare
            If m_Format = PlayerItem.FormatTypes.BY_NAME Then
                Return String.Compare(pi1.PlayerObject.PlayerName, pi2.PlayerObject.PlayerName)
            End If
            If m_Format = PlayerItem.FormatTypes.BY_IP Then
                Return String.Compare(pi1.PlayerObject.IPAddress, pi2.PlayerObject.IPAddress)
            End If
            If m_Format = PlayerItem.FormatTypes.BY_MAC Then
                Return String.Compare(pi1.PlayerObject.MACAddress, pi2.PlayerObject.MACAddress)
            End If
        End Function

    End Class

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    Public Sub AddMessage(ByVal msg As String)
        If Me.InvokeRequired Then
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), msg)
            Return
        End If
        If tbMessages.Lines.Length > 100 Then
            Dim newLines As New List(Of String)
            For i As Integer = 10 To tbMessages.Lines.Length - 1
                newLines.Add(tbMessages.Lines(i))
            Next
            tbMessages.ResetText()
            tbMessages.Lines = newLines.ToArray
            tbMessages.AppendText(msg & vbCrLf)
        Else
            tbMessages.AppendText(msg & vbCrLf)
        End If
    End Sub
#Region "Member Data"
    ''' <summary>
    ''' mAllowClose decides whether the next FormClosing really closes the form.
    ''' mCloseButtonDisabled is set by EnableItems while an operation is in progress and blocks
    ''' closing outright.
    ''' </summary>
    Dim mAllowClose As Boolean = False
    Dim mCloseButtonDisabled As Boolean = False

#End Region
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Created once and shared by every RunDialog call, so settings such as the checked radio
    ''' buttons carry over between showings.
    ''' </summary>
    Private Shared DLG As New DialogFileUploader
    Private m_SelectedPlayerIP As String = ""
    ''' <summary>
    ''' Returns early if the dialog is already visible, so a second call cannot reinitialize it
    ''' during an upload. The IP is stored before Initialize because FillPlayers reads it to
    ''' preselect a player.
    ''' </summary>
    Public Shared Sub RunDialog(ByVal owner As IWin32Window, ByVal selectedPlayerIP As String)
        If DLG.Visible Then
            Return
        End If

        DLG.mAllowClose = False
        DLG.m_SelectedPlayerIP = selectedPlayerIP
        DLG.Initialize()
        DLG.Owner = owner
        DLG.Visible = True
    End Sub
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Visible = False
        mAllowClose = True

    End Sub
    ''' <summary>
    ''' Falls back to BY_NAME when neither the IP nor the MAC radio button is checked.
    ''' </summary>
    Private Function GetFormatType() As PlayerItem.FormatTypes
        If rbByIP.Checked Then
            Return PlayerItem.FormatTypes.BY_IP
        End If
        If rbByMAC.Checked Then
            Return PlayerItem.FormatTypes.BY_MAC
        End If
        Return PlayerItem.FormatTypes.BY_NAME
    End Function
    ''' <summary>
    ''' Rebuilds the player list and storage choices on every showing. The storage strings must
    ''' match those tested in GetStorageDevice.
    ''' </summary>
    Private Sub Initialize()
        cbPlayer.Items.Clear()
        ' With Sorted on, the combo orders items by their ToString text, not in the order
        ' FillPlayers adds them.
        cbPlayer.Sorted = True
        ProgressBar1.Value = 0
        Dim ft As PlayerItem.FormatTypes = GetFormatType()
        FillPlayers(ft)

        cboxStorageType.Items.Clear()
        cboxStorageType.Items.Add("SD Card")
        cboxStorageType.Items.Add("Local Media")
        cboxStorageType.Items.Add("Hard Drive")
        cboxStorageType.Items.Add("USB Drive")
        cboxStorageType.SelectedIndex = 0

        EnableItems(True)
    End Sub
    Private Sub rbByIP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbByIP.Click
        FillPlayers(PlayerItem.FormatTypes.BY_IP)
    End Sub
    Private Sub rbByName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbByName.Click
        FillPlayers(PlayerItem.FormatTypes.BY_NAME)

    End Sub
    Private Sub rbByMAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbByMAC.Click
        FillPlayers(PlayerItem.FormatTypes.BY_MAC)

    End Sub
    ''' <summary>
    ''' Builds one PlayerItem per entry in the shared player list and preselects the one whose IP
    ''' equals m_SelectedPlayerIP. If several match, the last one wins. An empty stored IP matches
    ''' nothing, so the first item is selected instead, and an empty player list leaves nothing
    ''' selected.
    ''' </summary>
    Private Sub FillPlayers(ByVal ft As PlayerItem.FormatTypes)
        Dim spoList As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList
        Dim playerItemList As New List(Of PlayerItem)
        Dim selectedPlayerItem As PlayerItem = Nothing
        For Each spo As PlayerObj In spoList
            Dim pi As New PlayerItem(spo, ft)
            If m_SelectedPlayerIP.Length <> 0 Then
                If m_SelectedPlayerIP = pi.PlayerObject.IPAddress Then
                    selectedPlayerItem = pi
                End If
            End If
            playerItemList.Add(pi)
        Next
        cbPlayer.Items.Clear()
        cbPlayer.Items.AddRange(playerItemList.ToArray)
        If Not IsNothing(selectedPlayerItem) Then
            cbPlayer.SelectedItem = selectedPlayerItem
        Else
            If cbPlayer.Items.Count <> 0 Then
                cbPlayer.SelectedIndex = 0
            End If
        End If
    End Sub
 
    ''' <summary>
    ''' While mAllowClose is False (RunDialog sets it so), a close request is cancelled and only
    ''' hides the form, keeping the shared instance alive. It also flips the flag, so a following
    ''' close request goes through.
    ''' </summary>
    Private Sub DialogFileUploader_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mCloseButtonDisabled Then
            e.Cancel = True
            Return
        End If
        Me.Visible = False
        If mAllowClose = False Then
            mAllowClose = True
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Returns the selected player's IP through the ByRef argument. With no selection it shows a
    ''' message and returns False, leaving IP unchanged.
    ''' </summary>
    Private Function GetPlayerIP(ByRef IP As String) As Boolean
        Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
        If Not IsNothing(pi) Then
            IP = pi.PlayerObject.IPAddress
            Return True
        End If
        MsgBox.Show(Me, "Player IP address not selected", "")
        Return False
    End Function
    ''' <summary>
    ''' Signature of the caller-supplied continuation that runs on the UI thread after a command
    ''' succeeds.
    ''' </summary>
    Private Delegate Sub DoXMCommandCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)

    Private Class DoXMCommandArgs
        Public ip As String = ""
        Public xmCommand As String = ""
        Public UserCallBack As DoXMCommandCallback
        Public UserData As Object
    End Class

    Private Class DoXMCommandResult
        Public resultMessage As String = ""
        Public GotError As Boolean = False
        Public errorMessage As String = ""
        Public UserCallBack As DoXMCommandCallback
        Public UserData As Object
    End Class

    Private Delegate Sub EnableItemsDelegate(ByVal enable As Boolean)
    ''' <summary>
    ''' Runs one command on a fresh BackgroundWorker, with controls disabled and a wait cursor in
    ''' the meantime; taskCompleted restores both. userData is carried through untouched to the
    ''' callback.
    ''' </summary>
    Private Sub DoXMCommand(ByVal ip As String, ByVal xmCommand As String, ByVal cb As DoXMCommandCallback, ByVal userData As Object)
        Dim backgroundWorker1 As New BackgroundWorker
        AddHandler backgroundWorker1.DoWork, AddressOf OnDoWork
        AddHandler backgroundWorker1.RunWorkerCompleted, AddressOf taskCompleted

        Dim cmdArgs As New DoXMCommandArgs
        cmdArgs.ip = ip
        cmdArgs.xmCommand = xmCommand
        cmdArgs.UserCallBack = cb
        cmdArgs.UserData = userData

        EnableItems(False)
        Me.Cursor = Cursors.WaitCursor

        backgroundWorker1.RunWorkerAsync(cmdArgs)
    End Sub
    ''' <summary>
    ''' Runs on the worker thread, so it touches no controls and reports only through e.Result. A
    ''' send failure, an "UNKNOWN COMMAND" reply or an "ERROR" reply each mark the result as an
    ''' error. Any other reply counts as success.
    ''' </summary>
    Private Sub OnDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Dim cmdArgs As DoXMCommandArgs = TryCast(e.Argument, DoXMCommandArgs)
        Dim resultMessage As String = ""
        Dim errorMessage As String = ""
        Dim r As New DoXMCommandResult
        r.UserCallBack = cmdArgs.UserCallBack
        r.UserData = cmdArgs.UserData
        If XAPPManagerComm.SendCommand(cmdArgs.ip, cmdArgs.xmCommand, resultMessage, errorMessage, MP700DEF.XMPORT) = False Then
            r.GotError = True
            r.errorMessage = String.Format("Communication error! {0}", errorMessage)
            e.Result = r
            Return
        End If
        If resultMessage = "UNKNOWN COMMAND" Then
            r.GotError = True
            r.errorMessage = "Selected player does not support CE 7XX Applications. Please insure Application Manager v116 or higher is loaded on player."
            r.resultMessage = resultMessage
            e.Result = r
            Return
        End If
        If resultMessage = "ERROR" Then
            r.GotError = True
            r.errorMessage = "command returned: " & resultMessage
            r.resultMessage = resultMessage
            e.Result = r
            Return
        End If
        r.resultMessage = resultMessage
        e.Result = r
    End Sub

    ''' <summary>
    ''' Re-enables controls before examining the result. Errors go to a message box and return
    ''' early, so the user callback runs only on success and always receives gotError as False.
    ''' </summary>
    Private Sub taskCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        EnableItems(True)
        Me.Cursor = Cursors.Default
        Dim r As DoXMCommandResult = TryCast(e.Result, DoXMCommandResult)
        If (r.GotError) Then
            MsgBox.Show(Me, r.errorMessage, "")
            Return
        End If
        If IsNothing(r.UserCallBack) = False Then
            ' Invoke runs the callback on the UI thread with arguments in the order the
            ' DoXMCommandCallback signature declares.
            Me.Invoke(r.UserCallBack, New Object() {r.resultMessage, r.GotError, r.errorMessage, r.UserData})
        End If

    End Sub

    ''' <summary>
    ''' Off the UI thread it posts itself asynchronously with BeginInvoke. Disabling the buttons
    ''' also sets mCloseButtonDisabled, which makes FormClosing cancel every close request until the
    ''' buttons are enabled again.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)
        If (Me.InvokeRequired) Then
            Me.BeginInvoke(New EnableItemsDelegate(AddressOf EnableItems), enable)
            Return
        End If

        Dim ctlList() As Control = {btnExit, btnSendFile}

        For Each ctl As Control In ctlList
            ctl.Enabled = enable
        Next

        mCloseButtonDisabled = Not enable

    End Sub
    Private Delegate Sub UpdateProgressDelagate(ByVal CurrentFile As String, ByVal CurrentFileProgress As Double, ByVal OverallProgress As Double, ByVal PC As XmSendFile.ProgressCode)

    ''' <summary>
    ''' Progress callback for XmSendFile, marshalled synchronously onto the UI thread; it returns
    ''' True on every path. Overall progress is rounded with Math.Round's default banker's rounding:
    ''' 42.6 becomes 43 and 42.5 becomes 42.
    ''' </summary>
    Private Function UpdateProgress(ByVal CurrentFile As String, ByVal CurrentFileProgress As Double, ByVal OverallProgress As Double, ByVal PC As XmSendFile.ProgressCode) As Boolean
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateProgressDelagate(AddressOf UpdateProgress), CurrentFile, CurrentFileProgress, OverallProgress, PC)
            Return True
        End If
        If ProgressBar1.Value >= ProgressBar1.Maximum Then
            ProgressBar1.Value = ProgressBar1.Maximum
        End If
        ProgressBar1.Value = CInt(Math.Round(OverallProgress))
        ' A log line is written only when a file finishes, and a failed file is logged only if its
        ' name is non-empty.
        If PC = XmSendFile.ProgressCode.FileCompleteNoError Then
            AddMessage(String.Format("Uploaded {0}", CurrentFile))
        ElseIf PC = XmSendFile.ProgressCode.FileCompleteWithError Then
            If CurrentFile.Length <> 0 Then
                AddMessage(String.Format("ERROR uploading {0}", CurrentFile))
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Both branches re-enable the controls and restore the cursor that btnSendFile_Click changed.
    ''' Success is logged, while failure pops up a message box.
    ''' </summary>
    Private Sub SendFileComplete(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String)
        If Not gotError Then
            EnableItems(True)
            Me.Cursor = Cursors.Default
            AddMessage("Upload file operation complete")
        Else
            EnableItems(True)
            Me.Cursor = Cursors.Default
            MsgBox.Show(Me, "Application upload error: " & errorMessage, "")
        End If
    End Sub
    ''' <summary>
    ''' Flow: get the player IP, let the user pick files (several allowed), map the checked radio
    ''' button to a file type, disable the controls, then hand the list to SendFiles. The controls
    ''' stay disabled until SendFileComplete runs.
    ''' </summary>
    Private Sub btnSendFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendFile.Click
        Dim sf As New XmSendFile

        Dim IP As String = ""
        If GetPlayerIP(IP) = False Then
            Return
        End If
        Dim ofd As New OpenFileDialog
        ofd.Title = "Open File"
        ofd.Filter = "All Files|*.*"
        ofd.FileName = ""
        ofd.Multiselect = True
        ofd.ShowDialog()
        ' A cancelled file dialog leaves FileName empty, so nothing is sent and the controls are
        ' never disabled.
        If ofd.FileName = "" Then
            Return
        End If

        ' Video is the type used when none of the type radio buttons is checked.
        Dim sendFileType As XmSendFile.SendFileTypes = XmSendFile.SendFileTypes.video
        If rbConfig.Checked Then
            sendFileType = XmSendFile.SendFileTypes.config
        ElseIf rbHtml.Checked Then
            sendFileType = XmSendFile.SendFileTypes.html
        ElseIf rbMusic.Checked Then
            sendFileType = XmSendFile.SendFileTypes.music
        ElseIf rbPicture.Checked Then
            sendFileType = XmSendFile.SendFileTypes.picture
        ElseIf rbPlaylist.Checked Then
            sendFileType = XmSendFile.SendFileTypes.playlist
        ElseIf rbVideo.Checked Then
            sendFileType = XmSendFile.SendFileTypes.video
        ElseIf rbCE7XXApp.Checked Then
            sendFileType = XmSendFile.SendFileTypes.ce7xxApp
        End If
        EnableItems(False)
        Me.Cursor = Cursors.WaitCursor


        ' Every selected file is sent with the same file type.
        Dim sfiList As New List(Of XmSendFile.SendFileItem)
        For Each s As String In ofd.FileNames
            Dim sfi As New XmSendFile.SendFileItem(s, sendFileType)
            sfiList.Add(sfi)
        Next


        ' UpdateProgress and SendFileComplete are passed as callbacks, and the storage device is
        ' read from the combo at the moment of sending.
        sf.SendFiles(IP, sfiList, AddressOf UpdateProgress, AddressOf SendFileComplete, Nothing, GetStorageDevice)


    End Sub

    Private Sub cbPlayer_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPlayer.SelectionChangeCommitted
    End Sub

    Private Sub btnExit_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Visible = False
        mAllowClose = True
    End Sub

    ''' <summary>
    ''' Maps the storage combo's text back to the device enum by exact string match against the
    ''' entries Initialize adds.
    ''' </summary>
    Private Function GetStorageDevice() As XmSendFile.SendFileStorageDevice
        Select Case cboxStorageType.SelectedItem
            Case "SD Card"
                Return XmSendFile.SendFileStorageDevice.sd
            Case "Local Media"
                Return XmSendFile.SendFileStorageDevice.flash
            Case "Hard Drive"
                Return XmSendFile.SendFileStorageDevice.hdd
            Case "USB Drive"
                Return XmSendFile.SendFileStorageDevice.usb
        End Select
    End Function
End Class
