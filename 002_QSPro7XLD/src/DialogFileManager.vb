Imports PlayerMP7XX

''' <summary>
''' Lists the files on one player (HDD if it has one, else the SD card) and lets the user delete
''' them, copy them to this PC or start a playlist that is on the player. Each action runs as a
''' loader command behind the status dialog, as PlayerTNET300 runs its commands.
''' </summary>
Public Class DialogFileManager
    Private mPlayer As PlayerObj
    Private Loader As TNETLoader
    Private DStatus As DialogStatus
    Private mListing As TNETLoader.ed_smart_get_files_700
    Private mDeleted As TNETLoader.ed_quick_delete_files

    Private Sub New(ByVal player As PlayerObj)
        Me.InitializeComponent()
        mPlayer = player
        Loader = Main.TNETLoader
    End Sub

    ''' <summary>
    ''' arg is not used; the only caller passes "".
    ''' </summary>
    Public Shared Sub ShowFileManager(ByVal player As PlayerObj, ByVal title As String, ByVal arg As String)
        Dim dlg As New DialogFileManager(player)
        dlg.Text = String.Format("{0} - {1} ({2})", title, player.PlayerName, player.IPAddress)
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub DialogFileManager_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        RefreshList()
    End Sub

    ''' <summary>
    ''' Shows the status dialog, which starts the command when it loads, and returns when the user
    ''' closes it.
    ''' </summary>
    Private Sub RunLoaderCommand(ByVal title As String, ByVal cmd As TNETLoader.Commands, ByVal args As Object)
        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle(title)
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)
        DStatus.SetLoaderRequest(Loader, cmd, args)
        DStatus.ShowDialog(Me)
    End Sub

    Private Sub CancelRequested()
        DStatus.AddMessage("Canceling operation ...", False)
        Loader.Cancel()
    End Sub

    ''' <summary>
    ''' Runs on the loader thread. The file list and the delete result are only kept here; the
    ''' list view is updated on the UI thread once the status dialog is closed.
    ''' </summary>
    Private Sub TLEventHandler(ByVal eo As TNETLoader.TLEventObj)
        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETError, TNETLoader.TLEventType.ETMessage
                DStatus.AddMessage(eo.Message, False)
            Case TNETLoader.TLEventType.ETOperationComplete
                DStatus.AddMessage(vbCrLf & eo.Message, False)
                DStatus.EnableOKButton(True)
            Case TNETLoader.TLEventType.ET_command_progress
                Dim ecp As TNETLoader.ed_command_progress = CType(eo.EventTypeData, TNETLoader.ed_command_progress)
                DStatus.SetProgressBar(ecp.progressPercent)
            Case TNETLoader.TLEventType.ET_smart_get_files_700
                mListing = CType(eo.EventTypeData, TNETLoader.ed_smart_get_files_700)
            Case TNETLoader.TLEventType.ET_quick_delete_files
                mDeleted = CType(eo.EventTypeData, TNETLoader.ed_quick_delete_files)
        End Select
    End Sub

    Private Sub RefreshList()
        mListing = Nothing
        Dim args As New TNETLoader.args_smart_get_files
        args.player = mPlayer
        args.mac = mPlayer.MACAddress
        RunLoaderCommand("Get Files on Player", TNETLoader.Commands.smart_get_files_700, args)

        ListView1.Items.Clear()
        lblStorage.Text = "No file list"
        If Not IsNothing(mListing) Then
            For Each ml As TNETLoader.ed_smart_get_files_700.MediaFiles In mListing.mediaLists
                lblStorage.Text = String.Format("{0}: {1} KB free", ml.mediaTypeName, ml.freeSpace)
                For Each sfi As SmartFileItem In ml.filesOnPlayer.List
                    Dim lvi As New ListViewItem(sfi.Name)
                    lvi.SubItems.Add(CType(Convert.ToInt32(sfi.Tag), ExistingListObj.MP500FileTypes).ToString)
                    lvi.SubItems.Add(Utilities.FormatBigNumber(sfi.Size))
                    lvi.Tag = sfi
                    ListView1.Items.Add(lvi)
                Next
            Next
        End If
        EnableButtons()
    End Sub

    Private Function SelectedFiles() As SmartFileList
        Dim sfl As New SmartFileList
        For Each lvi As ListViewItem In ListView1.SelectedItems
            sfl.Add(CType(lvi.Tag, SmartFileItem))
        Next
        Return sfl
    End Function

    Private Sub EnableButtons()
        Dim n As Integer = ListView1.SelectedItems.Count
        btnDelete.Enabled = n > 0
        btnCopyToPC.Enabled = n > 0
        btnPlay.Enabled = n = 1 AndAlso Convert.ToInt32(CType(ListView1.SelectedItems(0).Tag, SmartFileItem).Tag) = ExistingListObj.MP500FileTypes.Playlist
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        EnableButtons()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefreshList()
    End Sub

    ''' <summary>
    ''' quick_delete_files takes its list from the player's Tag. Files the player reports deleted
    ''' are taken out of the list view.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If CodeProject.Dialog.MsgBox.Show(Me, "Delete the selected file(s) from the player?", "", MessageBoxButtons.YesNo) <> System.Windows.Forms.DialogResult.Yes Then
            Return
        End If
        mDeleted = Nothing
        mPlayer.Tag = SelectedFiles()
        Dim args As New TNETLoader.args_quick_delete_files
        args.player = mPlayer
        RunLoaderCommand("Delete Files", TNETLoader.Commands.quick_delete_files, args)

        If Not IsNothing(mDeleted) Then
            For Each sfi As SmartFileItem In mDeleted.deletedFiles.List
                For Each lvi As ListViewItem In ListView1.Items
                    Dim item As SmartFileItem = CType(lvi.Tag, SmartFileItem)
                    If item.Name = sfi.Name AndAlso Convert.ToInt32(item.Tag) = Convert.ToInt32(sfi.Tag) Then
                        ListView1.Items.Remove(lvi)
                        Exit For
                    End If
                Next
            Next
        End If
        EnableButtons()
    End Sub

    ''' <summary>
    ''' upload_files has the player put each file on this PC's FTP server, rooted at the folder
    ''' picked here.
    ''' </summary>
    Private Sub btnCopyToPC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyToPC.Click
        Using fbd As New FolderBrowserDialog
        fbd.Description = "Folder for the files copied from the player"
        If fbd.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return

        Dim args As New TNETLoader.args_upload_files
        args.player = mPlayer
        args.FilesToUpload = SelectedFiles()
        args.uploadPath = fbd.SelectedPath
        If Main.IsAutoIP Then
            args.ServerIP = ""
            args.bAutoDetectServerIP = True
        Else
            args.ServerIP = Main.UserIP
            args.bAutoDetectServerIP = False
        End If
        RunLoaderCommand("Copy Files to PC", TNETLoader.Commands.upload_files, args)
        End Using
    End Sub

    ''' <summary>
    ''' player_play_pl starts the playlist named in each player's PlayList, so the picked file name
    ''' is put there.
    ''' </summary>
    Private Sub btnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlay.Click
        Dim sfi As SmartFileItem = CType(ListView1.SelectedItems(0).Tag, SmartFileItem)
        mPlayer.PlayList = New PlayListObj(sfi.Name, New List(Of PlaylistItem))
        Dim args As New TNETLoader.args_play_player_pl
        args.players = New List(Of PlayerObj)
        args.players.Add(mPlayer)
        RunLoaderCommand("Play Playlist", TNETLoader.Commands.player_play_pl, args)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
