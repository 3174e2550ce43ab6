''' <summary>
''' Lets the user pick players from a checked list and either show or remove an info screen on them
''' through the shared TNETLoader, logging progress to a text box. Each action button checks that a
''' player is selected, routes the loader's events to ExtStatusTlEvent and its cancel to
''' ExtCancelRequested, then locks the dialog. mAllowClose, set only by EnableOKButton, blocks
''' closing while an action runs, and an ETOperationComplete event unlocks it. AddMessage and
''' EnableOKButton marshal onto the UI thread when called from another thread.
''' </summary>
Public Class DialogInfoScreen
    Public Event CancelRequest As CancelRequestHandler
    Private Delegate Sub EnableOkButtonDelagate(ByVal enabled As Boolean)
    ''' <summary>
    ''' False until Load calls EnableOKButton(True); while False, FormClosing cancels every close
    ''' attempt.
    ''' </summary>
    Private mAllowClose As Boolean = False

    Private Loader As TNETLoader
    ''' <summary>
    ''' Holds the handler SetCancelRequestHandler last attached to CancelRequest, so that it can be
    ''' detached before a new one is attached.
    ''' </summary>
    Private lastCancelRequestHandler As CancelRequestHandler
    ''' <summary>
    ''' MAC to pre-check in FillPlayerList; it must be set through PresetSelectedPlayer before the
    ''' form loads.
    ''' </summary>
    Private m_SelectedPlayerMAC As String = ""
    Private MainForm As Main
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Keeps the default instance of Main, which receives the loaded layout and playlist
        ' updates.
        MainForm = Main
    End Sub

    ''' <summary>
    ''' Shares btnCancel.Click with btnCancel_Click. The button is enabled only while mAllowClose is
    ''' False, so the Close here is cancelled by FormClosing, and stopping the work rests on the
    ''' CancelRequest raised there.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Function CreateBitmapImage(ByVal sImageText As String) As Bitmap

        ' Draws the text in 20-pixel bold grey Arial at the top-left of an 800x600 white bitmap,
        ' so text wider than 800 pixels is clipped. The 1x1 bitmap only supplies a Graphics for
        ' measuring.
        Dim objBmpImage As New Bitmap(1, 1)

        Dim intWidth As Integer = 0

        Dim intHeight As Integer = 0

        ' Create the Font object for the image text drawing.

        Dim objFont As New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Pixel)

        ' Create a graphics object to measure the text's width and height.

        Dim objGraphics As Graphics = Graphics.FromImage(objBmpImage)

        ' Measure the text's width.

        intWidth = CInt(objGraphics.MeasureString(sImageText, objFont).Width)

        ' Measure the text's height.

        intHeight = CInt(objGraphics.MeasureString(sImageText, objFont).Height)

        ' Create the bmpImage again at a fixed size.

        objBmpImage = New Bitmap(objBmpImage, 800, 600)

        ' Add the colors to the new bitmap.

        objGraphics = Graphics.FromImage(objBmpImage)

        ' Set Background color

        objGraphics.Clear(Color.White)

        objGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias

        objGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias


        objGraphics.DrawString(sImageText, objFont, New SolidBrush(Color.FromArgb(102, 102, 102)), 0, 0)

        objGraphics.Flush()

        Return objBmpImage

    End Function
    Public Sub PresetSelectedPlayer(ByVal macAddr As String)
        m_SelectedPlayerMAC = macAddr

    End Sub
    Public Delegate Sub CancelRequestHandler()
    ''' <summary>
    ''' The previous handler is removed first, so calling this before every action keeps a single
    ''' subscriber rather than stacking cancel callbacks.
    ''' </summary>
    Public Sub SetCancelRequestHandler(ByVal cancelHandler As CancelRequestHandler)
        If lastCancelRequestHandler IsNot Nothing Then
            RemoveHandler CancelRequest, lastCancelRequestHandler

        End If
        lastCancelRequestHandler = cancelHandler
        AddHandler CancelRequest, cancelHandler
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'Okay button

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Delegate Sub AddMessageDelegate(ByVal msg As String, ByVal NoCR As Boolean)

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        RaiseCancelRequest()

    End Sub

    ''' <summary>
    ''' Invoke blocks the calling thread until the text is appended on the UI thread. With NoCR True
    ''' the text gets no line break, so the next call continues the same line.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String, Optional ByVal NoCR As Boolean = False)
        If Me.InvokeRequired Then
            Dim d As New AddMessageDelegate(AddressOf AddMessage)
            Me.Invoke(d, New Object() {msg, NoCR})
        Else
            If NoCR Then
                tbMessage.AppendText(msg)
            Else
                tbMessage.AppendText(msg & vbCrLf)
            End If

        End If

    End Sub


    Private Sub ExtLoaderStatusUpdate(ByVal message As String)


    End Sub

    Private Sub ExtLoaderComplete(ByVal err As Boolean, ByVal message As String)
        AddMessage(message)
        EnableOKButton(True)
    End Sub
    ''' <summary>
    ''' Loader is assigned in the action button handlers before this is subscribed, so it refers to
    ''' the loader running the current action.
    ''' </summary>
    Private Sub ExtCancelRequested()
        ' Override cancel request to clean up
        AddMessage("Canceling operation ...")
        Loader.Cancel()

    End Sub


    Private Sub ExtStatusTlEvent(ByVal eo As TNETLoader.TLEventObj)

        ' Only the cases with statements act; the rest are ignored. Only ETOperationComplete
        ' unlocks the dialog, so ETError just logs and the controls stay disabled.
        Select Case eo.EventType


            Case TNETLoader.TLEventType.ETFilesOnPlayer
            Case TNETLoader.TLEventType.ET_layout_loaded
                MainForm.UpdateLastLoadedLayout(eo.Player)
            Case TNETLoader.TLEventType.ETIdleStatus
            Case TNETLoader.TLEventType.ETOperationComplete
                AddMessage(eo.Message)
                EnableOKButton(True)
            Case TNETLoader.TLEventType.ETResolutionSet
            Case TNETLoader.TLEventType.ETMessage
                AddMessage(eo.Message)
            Case TNETLoader.TLEventType.ETError
                AddMessage(eo.Message)
            Case TNETLoader.TLEventType.ET_smart_get_files
            Case TNETLoader.TLEventType.ET_quick_delete_files
            Case TNETLoader.TLEventType.ETProgressCounter
                ' For this event type EventTypeData holds a ProgressCounterData;
                ' HumanReadableBytes "2 MB" with Percent 40 logs "... 2 MB (40)".
                Dim pcd As TNETLoader.ProgressCounterData = CType(eo.EventTypeData, TNETLoader.ProgressCounterData)

                AddMessage("... " & pcd.HumanReadableBytes & " (" & pcd.Percent & ")")

            Case TNETLoader.TLEventType.ETPlayListLoaded
                MainForm.UpdateLastLoadedPlayList(eo.Player)

        End Select

    End Sub


    Private Sub RaiseCancelRequest()
        RaiseEvent CancelRequest()
    End Sub
    ''' <summary>
    ''' True gives the idle state (OK, player list and action buttons on, Cancel off, closing
    ''' allowed); False gives the busy state, the inverse of each.
    ''' </summary>
    Public Sub EnableOKButton(ByVal enabled As Boolean)

        If Me.InvokeRequired Then
            Dim d As New EnableOkButtonDelagate(AddressOf EnableOKButton)
            Me.Invoke(d, New Object() {enabled})
        Else
            OK_Button.Enabled = enabled
            btnCancel.Enabled = Not enabled
            clbPlayers.Enabled = enabled
            btnLoadInfo.Enabled = enabled
            btnRemoveInfo.Enabled = enabled
            mAllowClose = enabled
        End If

    End Sub


    ''' <summary>
    ''' Each checked item is looked up again in PlayerDataObj by its MACAddress, so the list holds
    ''' what the store returns for that MAC.
    ''' </summary>
    Private Function GetPlayerObjList() As List(Of PlayerObj)
        Dim d As PlayerDataObj = PlayerDataObj.Instance
        Dim aList As New List(Of PlayerObj)
        For Each p As PlayerObj In clbPlayers.CheckedItems

            aList.Add(d.GetPlayerObj(p.MACAddress))
        Next
        Return aList
    End Function

    Private Sub DialogInfoScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EnableOKButton(True)
        FillPlayerList()
    End Sub

    Private Sub FillPlayerList()
        clbPlayers.Items.Clear()
        Dim pList As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList()

        For Each p As PlayerObj In pList
            p.ToStringFormat = 0
            Dim c As Integer = clbPlayers.Items.Add(p)
            If p.MACAddress = m_SelectedPlayerMAC Then
                clbPlayers.SetItemChecked(c, True)
            End If

        Next

    End Sub

    Private Sub btnLoadInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadInfo.Click

        Dim pList As List(Of PlayerObj) = GetPlayerObjList()
        If pList.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select a player.", "")
            Exit Sub
        End If


        Loader = Main.TNETLoader

        ' Events and cancellation are wired to this dialog before locking it, so the completion
        ' event that unlocks it reaches ExtStatusTlEvent.
        Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)
        SetCancelRequestHandler(AddressOf ExtCancelRequested)
        EnableOKButton(False)
        ' Button is reenabled in ExtStatusTlEvent()


        Dim mArgs As New TNETLoader.args_show_identify_screen
        mArgs.players = pList

        mArgs.serverPort = CInt(My.Settings.httpServerPort)
        ' With auto IP the server address is left empty and the loader is told to detect it;
        ' otherwise the user's IP is sent.
        If Main.IsAutoIP Then
            mArgs.ServerIP = ""
            mArgs.bAutoDetectServerIP = True
        Else
            mArgs.ServerIP = Main.UserIP
            mArgs.bAutoDetectServerIP = False
        End If

        Loader.PerformAction(TNETLoader.Commands.show_identify_screen, mArgs)


    End Sub

    Private Sub btnRemoveInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveInfo.Click
        Dim pList As List(Of PlayerObj) = GetPlayerObjList()
        If pList.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please select a player.", "")
            Exit Sub
        End If

        ' Same setup as btnLoadInfo_Click, but the command is given by name and the bare player
        ' list is its argument.
        Loader = Main.TNETLoader

        Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)
        SetCancelRequestHandler(AddressOf ExtCancelRequested)
        EnableOKButton(False)
        ' Button is reenabled in ExtStatusTlEvent()


        Loader.PerformAction("DELETE_INFO_SCREEN", pList)

    End Sub

    Private Sub DialogInfoScreen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' While an action runs this cancels every close, including the window's close box and the
        ' OK and Cancel handlers.
        If Not mAllowClose Then
            e.Cancel = True
        End If

    End Sub
End Class
