Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports NUnit.Framework
Imports QSPro7X_LD

''' <summary>
''' Publishing a playlist, a layout or a schedule to players over the network (player
''' stand-ins on loopback addresses) or to a folder, and the player file manager.
''' </summary>
<TestFixture>
Public Class PublishingTests

    Private Const PLAYER1 As String = "127.0.8.2"
    Private Const PLAYER2 As String = "127.0.8.3"
    Private Const PLAYLIST As String = "Lobby"
    Private Const LAYOUT As String = "Lobby layout"
    Private Const SCHEDULE As String = "Lobby week"
    Private Shared ReadOnly Videos As String() = {"lobby1.mp4", "lobby2.mp4"}

    Private storage1 As String
    Private storage2 As String
    Private mac1 As String
    Private mac2 As String
    Private mediaDir As String

    ''' <summary>Closes what a failed test left open.</summary>
    <TearDown>
    Public Sub CloseDialogs()
        For Each f In ProgramHost.OpenForms(Of Form)().Where(Function(x) x.Visible AndAlso Not TypeOf x Is Main).Reverse()
            Try
                f.Invoke(Sub() f.DialogResult = DialogResult.Cancel)
            Catch ex As Exception
            End Try
        Next
    End Sub

    <OneTimeSetUp>
    Public Sub StartProgramAndPlayers()
        ProgramHost.Start()
        storage1 = ProgramHost.StartPlayer(PLAYER1)
        storage2 = ProgramHost.StartPlayer(PLAYER2)
        MakeLibrary()
        mac1 = AddPlayer(PLAYER1)
        mac2 = AddPlayer(PLAYER2)
        ProgramHost.Ui(Sub() ProgramHost.MainForm.ToolStripBtnPlayers.PerformClick())
    End Sub

#Region "helpers"

    Private Shared ReadOnly Property PlayerPanel As UCPlayerMain
        Get
            Return CType(GetType(Main).GetField("m_UCPlayerMain", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(ProgramHost.MainForm), UCPlayerMain)
        End Get
    End Property

    ''' <summary>
    ''' Two videos, the playlist "Lobby" of them, a layout saved by the designer whose video zone
    ''' plays a playlist, and a schedule of both, as the library's editors store them.
    ''' </summary>
    Private Sub MakeLibrary()
        mediaDir = Path.Combine(ProgramHost.Home, "media")
        Directory.CreateDirectory(mediaDir)
        Dim rnd As New Random(7)
        For Each v In Videos
            ' 10240 * 20 + 1 bytes: copied 10 KB at a time, the last pass holds one byte
            Dim data(10240 * 20) As Byte
            rnd.NextBytes(data)
            File.WriteAllBytes(Path.Combine(mediaDir, v), data)
        Next
        Dim layoutFile As String = Path.Combine(Path.GetDirectoryName(ProgramHost.DatabaseFile), "layouts", "lobby.ld")
        Directory.CreateDirectory(Path.GetDirectoryName(layoutFile))
        Dim lc As New LayoutLib.LayoutCanvas With {.CanvasWidth = 1280, .CanvasHeight = 720}
        lc.LayoutZones.Add(New LayoutLib.LZText With {.Name = "Welcome", .LeftX = 0, .TopY = 0, .Width = 1280, .Height = 120, .Text = "Welcome"})
        lc.LayoutZones.Add(New LayoutLib.LZVideoMP700 With {.Name = "Video", .LeftX = 0, .TopY = 120, .Width = 1280, .Height = 600})
        Dim err As String = ""
        Assert.IsTrue(LayoutDesigner.LayoutCanvasConversion.WriteLayoutFile(lc, layoutFile, err), err)

        ProgramHost.Ui(Sub()
                           Dim dm As DataManagerQS = ProgramHost.MainForm.DataManager
                           For Each v In Videos
                               Dim mr As DataRow = dm.DataTableMedia.Table.NewRow()
                               For Each c As DataColumn In dm.DataTableMedia.Table.Columns
                                   If c.DataType Is GetType(String) Then mr(c) = ""
                               Next
                               mr(DTMedia.cIndex.file_name) = v
                               mr(DTMedia.cIndex.file_path) = Path.Combine(mediaDir, v)
                               mr(DTMedia.cIndex.media_type) = "video"
                               mr(DTMedia.cIndex.media_size) = New FileInfo(Path.Combine(mediaDir, v)).Length
                               mr(DTMedia.cIndex.duration) = 10
                               dm.DataTableMedia.Table.Rows.Add(mr)
                           Next
                           Dim items As New List(Of PlaylistItem)
                           For Each v In Videos
                               items.Add(New PlaylistItem With {.FileName = v, .Type = PlaylistItem.PlaylistItemType.pliVideo})
                           Next
                           Dim pr As DataRow = dm.DataTablePlaylistInfo.Table.NewRow()
                           pr(DTPlaylistInfo.cIndex.playlist_name) = PLAYLIST
                           pr(DTPlaylistInfo.cIndex.description) = ""
                           pr(DTPlaylistInfo.cIndex.media_playlist) = New PlayListObj(PLAYLIST, items).Serialize()
                           dm.DataTablePlaylistInfo.Table.Rows.Add(pr)

                           Dim layoutErr As String = ""
                           Using preview As New Drawing.Bitmap(160, 90)
                               Assert.IsTrue(LayoutDesignerManager.Instance().SaveLayoutDesign(New LayoutDesigner.QSLayoutDescriptor(LAYOUT, "", layoutFile), lc, preview, layoutErr), layoutErr)
                           End Using

                           Dim project As New WebLoaderProject2 With {.default_pl = PLAYLIST, .default_layout = LAYOUT}
                           project.schedules.Add(New WLPSchedule2 With {.playlist_name = PLAYLIST, .layout_name = LAYOUT, .start_time = New Date(2026, 1, 5, 8, 0, 0)})
                           Dim sr As DataRow = dm.DataTableScheduleInfo2.Table.NewRow()
                           sr(DTScheduleInfo2.cIndex.schedule_name) = SCHEDULE
                           sr(DTScheduleInfo2.cIndex.description) = ""
                           sr(DTScheduleInfo2.cIndex.schedule_data) = project.Serialize()
                           dm.DataTableScheduleInfo2.Table.Rows.Add(sr)

                           For Each t As TorriLix.ZENVAFENDataTable In New TorriLix.ZENVAFENDataTable() {dm.DataTableMedia, dm.DataTablePlaylistInfo, dm.DataTableTemplateInfo, dm.DataTableScheduleInfo2}
                               Dim dbErr As String = ""
                               Assert.IsTrue(t.ApplyChangesToDB(dbErr), dbErr)
                           Next
                           ' what the playlist and schedule editors raise once they have saved
                           ProgramHost.MainForm.LayoutUpdated()
                           PlayerPanel.PlaylistInfoTableChanged()
                           PlayerPanel.ScheduleInfoTableChanged()
                       End Sub)
    End Sub

    ''' <summary>Players > Add Player with the stand-in's address and MAC; returns the MAC.</summary>
    Private Shared Function AddPlayer(ip As String) As String
        Dim b As Byte() = Net.IPAddress.Parse(ip).GetAddressBytes()
        Dim mac As String = String.Format("0200{0:X2}{1:X2}{2:X2}{3:X2}", b(0), b(1), b(2), b(3))
        ProgramHost.Post(Sub() ProgramHost.MainForm.AddPlayerToolStripMenuItem.PerformClick())
        Dim dlg = ProgramHost.WaitForForm(Of DialogAddPlayer)()
        dlg.Invoke(Sub()
                       dlg.tbMACAddress.Text = mac
                       dlg.tbIPAddress.Text = ip
                       dlg.OK_Button.PerformClick()
                   End Sub)
        StringAssert.StartsWith("Successfully added player", ProgramHost.AnswerMessageBox(DialogResult.OK))
        Return mac
    End Function

    ''' <summary>Selects the players in the player table, as a click (and Ctrl+click) does.</summary>
    Private Shared Sub SelectPlayers(ParamArray macs As String())
        Dim deadline As Date = Now.AddSeconds(20)
        Do
            Dim selected As Integer = ProgramHost.Ui(Function()
                                                         Dim table = PlayerPanel.UcPlayerTable1
                                                         table.PlayerDataGridView1.ClearSelection()
                                                         For Each r As DataGridViewRow In table.PlayerDataGridView1.Rows
                                                             If macs.Contains(CStr(r.Cells(UCPlayerTable.ColumnIndex.PLAYER_ID).Value)) Then r.Selected = True
                                                         Next
                                                         Return table.GetSelectedPlayers().Count
                                                     End Function)
            If selected = macs.Length Then Return
            If Now > deadline Then Throw New TimeoutException("players not in the player table")
            Threading.Thread.Sleep(300)
        Loop
    End Sub

    ''' <summary>
    ''' Starts an action that shows the loader's status dialog, waits until the command is over
    ''' (OK enabled), closes it and returns its log.
    ''' </summary>
    Private Shared Function RunStatus(start As Action, Optional seconds As Integer = 120) As String
        ProgramHost.Post(start)
        Return CloseStatus(seconds)
    End Function

    Private Shared Function CloseStatus(Optional seconds As Integer = 120) As String
        Dim dlg = ProgramHost.WaitForForm(Of DialogStatus)()
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until ProgramHost.Ui(Function() dlg.OK_Button.Enabled)
            If Now > deadline Then Throw New TimeoutException("the command did not end: " & ProgramHost.Ui(Function() dlg.TextBox1.Text))
            Threading.Thread.Sleep(200)
        Loop
        Dim log As String = ProgramHost.Ui(Function() dlg.TextBox1.Text)
        ProgramHost.Ui(Sub() dlg.OK_Button.PerformClick())
        ' the same dialog shows the next command once its modal loop is over
        Do While ProgramHost.Ui(Function() dlg.Visible OrElse dlg.Modal)
            Threading.Thread.Sleep(100)
        Loop
        Return log
    End Function

    ''' <summary>
    ''' Answers the folder picker (Mono shows it as a form of its own) with a folder and OK.
    ''' </summary>
    Private Shared Sub AnswerFolderPicker(folder As String)
        Dim deadline As Date = Now.AddSeconds(30)
        Do
            Dim picker As Form = ProgramHost.OpenForms(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm")
            If picker IsNot Nothing Then
                picker.Invoke(Sub()
                                  ' the folder a click in its tree chooses
                                  Dim dialog As Object = picker.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(picker)
                                  dialog.GetType().GetField("selectedPath", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(dialog, folder)
                                  picker.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                              End Sub)
                Return
            End If
            If Now > deadline Then Throw New TimeoutException("no folder picker was shown")
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>Empties the player's hard disk, so that what a test finds there it sent.</summary>
    Private Shared Sub ClearPlayer(storage As String)
        For Each f In Directory.GetFiles(Path.Combine(storage, "HDD"), "*", SearchOption.AllDirectories)
            File.Delete(f)
        Next
    End Sub

    Private Shared Function NewFolder(name As String) As String
        Dim folder As String = Path.Combine(ProgramHost.Home, name & "-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Chooses the playlist and layout on the Player Control tab.</summary>
    Private Shared Sub ChoosePlaylistAndLayout(layoutName As String)
        Dim panel = PlayerPanel
        ProgramHost.Ui(Sub()
                           panel.TabControl1.SelectedTab = panel.TabPage2
                           panel.cboxPlaylist.SelectedItem = PLAYLIST
                           For Each item In panel.cboxTemplate.Items
                               If item.ToString() = layoutName Then panel.cboxTemplate.SelectedItem = item
                           Next
                       End Sub)
    End Sub

    ''' <summary>Polls a condition on the program's UI thread for up to 30 seconds.</summary>
    ''' <summary>Player Status on the player's Status tab opens its File Manager; waits until the file is listed.</summary>
    Private Shared Function OpenFileManager(mac As String, fileName As String) As DialogFileManager
        SelectPlayers(mac)
        Dim panel = PlayerPanel
        ProgramHost.Ui(Sub() panel.TabControl1.SelectedTab = panel.TabPage2)
        ProgramHost.Post(Sub() panel.btnPlayerStatus.PerformClick())
        Dim status As String = CloseStatus()
        Dim fm = ProgramHost.WaitForForm(Of DialogFileManager)()
        ' the list is filled once the status dialog has closed
        Assert.IsTrue(WaitUntil(Function() fm.ListView1.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = fileName)), status)
        Return fm
    End Function

    Private Shared Function WaitUntil(condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until ProgramHost.Ui(condition)
            If Now > deadline Then Return False
            Threading.Thread.Sleep(200)
        Loop
        Return True
    End Function

    ''' <summary>Waits for the status icon the idle loop gives the player in the player table.</summary>
    Private Shared Function WaitForStatusIcon(mac As String, icon As UCPlayerTable.StatusImgIndex) As Boolean
        Return WaitUntil(Function() PlayerPanel.UcPlayerTable1.GetNodeImage(mac) = icon)
    End Function

    ''' <summary>
    ''' Runs f with Fast Uploading off, as the Setup dialog's OK leaves it when unticked, so the
    ''' players fetch the files from the program's web server.
    ''' </summary>
    Private Shared Function WithoutFastUploading(Of T)(f As Func(Of T)) As T
        Dim fast As Boolean = QSPro7X_LD.My.MySettings.Default.UseSendFile
        ProgramHost.Ui(Sub()
                           QSPro7X_LD.My.MySettings.Default.UseSendFile = False
                           ProgramHost.MainForm.TNETLoader.UseSendFile = False
                       End Sub)
        Try
            Return f()
        Finally
            ProgramHost.Ui(Sub()
                               QSPro7X_LD.My.MySettings.Default.UseSendFile = fast
                               ProgramHost.MainForm.TNETLoader.UseSendFile = fast
                           End Sub)
        End Try
    End Function

#End Region

    ' Load/Play of the playlist "Lobby" in a layout chosen with Pick: the player receives the
    ' videos, the playlist and the layout page (Fast Uploading, then over HTTP) and shows the page;
    ' the program records what it loaded.
    <Test>
    Public Sub LoadPlaySendsPlaylistAndLayoutAndStartsIt()
        ClearPlayer(storage1)
        SelectPlayers(mac1)
        ChoosePlaylistAndLayout("Fullscreen (no layout)")
        Dim panel = PlayerPanel
        ProgramHost.Post(Sub() panel.btnPickLayout.PerformClick())
        Dim picker = ProgramHost.WaitForForm(Of DialogPickLayout)()
        ProgramHost.Ui(Sub() picker.ListView1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = LAYOUT).Selected = True)
        ProgramHost.Ui(Sub() picker.OK_Button.PerformClick())
        Assert.IsTrue(WaitUntil(Function() panel.cboxTemplate.Text = LAYOUT), "the picked layout is not chosen")
        Dim log As String = RunStatus(Sub() panel.btnLoadPlayer.PerformClick())
        StringAssert.Contains("Load/Play successful", log)
        For Each v In Videos
            FileAssert.AreEqual(Path.Combine(mediaDir, v), Path.Combine(storage1, "HDD", "video", v))
        Next
        Assert.IsTrue(File.Exists(Path.Combine(storage1, "HDD", "playlist", PLAYLIST)))
        StringAssert.Contains("/Playlist/Lobby'", File.ReadAllText(Path.Combine(storage1, "HDD", "browser", "Lobby_layout.html")))
        Assert.AreEqual(PLAYLIST, ProgramHost.Ui(Function() panel.lblLoadedPlaylist.Text))
        Assert.AreEqual(LAYOUT, ProgramHost.Ui(Function() panel.lblLoadedLayout.Text))
        ' the player status the idle loop reads back from the player
        Assert.IsTrue(WaitUntil(Function() panel.lblCurrentTemplate.Text = LAYOUT), "the player does not show the layout")
        ' over HTTP (Fast Uploading off) the playlist is stored as "h4": the page's video zone plays that
        ClearPlayer(storage1)
        StringAssert.Contains("Load/Play successful", WithoutFastUploading(Function() RunStatus(Sub() panel.btnLoadPlayer.PerformClick())))
        Assert.IsTrue(File.Exists(Path.Combine(storage1, "HDD", "playlist", "h4")))
        StringAssert.Contains("/Playlist/h4'", File.ReadAllText(Path.Combine(storage1, "HDD", "browser", "Lobby_layout.html")))
    End Sub

    ' Cancel while the player fetches the files stops the load.
    <Test>
    Public Sub LoadPlayCanceledMidUploadStops()
        ClearPlayer(storage2)
        SelectPlayers(mac2)
        ChoosePlaylistAndLayout(LAYOUT)
        Dim panel = PlayerPanel
        Dim log As String = WithoutFastUploading(Function()
                                                      ProgramHost.Post(Sub() panel.btnLoadPlayer.PerformClick())
                                                      Dim dlg = ProgramHost.WaitForForm(Of DialogStatus)()
                                                      ProgramHost.Ui(Sub() dlg.btnCancel.PerformClick())
                                                      Return CloseStatus()
                                                  End Function)
        StringAssert.Contains("ERROR: Operation canceled", log)
        Assert.IsFalse(File.Exists(Path.Combine(storage2, "HDD", "browser", "Lobby_layout.html")))
    End Sub

    ' When the playlist chosen on the Player Control tab is deleted and one playlist is
    ' left, the tab shows that one.
    <Test>
    Public Sub DeletedChosenPlaylistGivesWayToTheOnlyOneLeft()
        Dim panel = PlayerPanel
        ProgramHost.Ui(Sub()
                           Dim t As DTPlaylistInfo = ProgramHost.MainForm.DataManager.DataTablePlaylistInfo
                           Dim pr As DataRow = t.Table.NewRow()
                           pr(DTPlaylistInfo.cIndex.playlist_name) = "Spare"
                           pr(DTPlaylistInfo.cIndex.description) = ""
                           pr(DTPlaylistInfo.cIndex.media_playlist) = New PlayListObj("Spare", New List(Of PlaylistItem)).Serialize()
                           t.Table.Rows.Add(pr)
                           Assert.IsTrue(t.ApplyChangesToDB(""))
                           panel.PlaylistInfoTableChanged()
                           panel.cboxPlaylist.SelectedItem = "Spare"
                           t.Table.Rows.Find("Spare").Delete()
                           Assert.IsTrue(t.ApplyChangesToDB(""))
                           ' what the playlist panel raises once it has deleted a playlist
                           panel.PlaylistInfoTableChanged()
                       End Sub)
        Assert.AreEqual(PLAYLIST, ProgramHost.Ui(Function() panel.cboxPlaylist.Text))
    End Sub

    ' Stop on a playing player stops it; the idle loop then shows it without video.
    <Test>
    Public Sub StopStopsThePlayer()
        SelectPlayers(mac2)
        ChoosePlaylistAndLayout("Fullscreen (no layout)")
        Dim panel = PlayerPanel
        StringAssert.Contains("Load/Play successful", RunStatus(Sub() panel.btnLoadPlayer.PerformClick()))
        Assert.IsTrue(WaitForStatusIcon(mac2, UCPlayerTable.StatusImgIndex.VideoOn), "not playing")
        StringAssert.Contains("Stop operation complete", RunStatus(Sub() panel.btnStop.PerformClick()))
        Assert.IsTrue(WaitForStatusIcon(mac2, UCPlayerTable.StatusImgIndex.VideoOff), "still playing")
    End Sub

    ' Players > Multi-Player loads both ticked players, here with Fast Uploading off, so each
    ' player fetches the files from the program's web server; with none ticked it says so.
    <Test>
    Public Sub MultiPlayerLoadsEveryTickedPlayerOverHttp()
        ' the second player gets every file; the first may have the videos already
        ClearPlayer(storage2)
        File.Delete(Path.Combine(storage1, "HDD", "playlist", "h4"))
        ProgramHost.Post(Sub() ProgramHost.MainForm.LoadAllPlayersToolStripMenuItem.PerformClick())
        Dim dlg = ProgramHost.WaitForForm(Of DialogSelectPlayer)()
        ProgramHost.Ui(Sub() dlg.btnSelectNone.PerformClick())
        ProgramHost.Post(Sub() dlg.btnStop.PerformClick())
        Assert.AreEqual("No Players Selected", ProgramHost.AnswerMessageBox(DialogResult.OK))
        ProgramHost.Ui(Sub()
                           For i As Integer = 0 To dlg.clbPlayers.Items.Count - 1
                               Dim mac As String = CType(dlg.clbPlayers.Items(i), PlayerObj).MACAddress
                               dlg.clbPlayers.SetItemChecked(i, mac = mac1 OrElse mac = mac2)
                           Next
                           dlg.cboxPlaylist.SelectedItem = PLAYLIST
                           dlg.cboxTemplate.SelectedIndex = 0
                       End Sub)
        Dim log As String = WithoutFastUploading(Function() RunStatus(Sub() dlg.btnLoadPlayer.PerformClick(), 180))
        ProgramHost.Ui(Sub() dlg.OK_Button.PerformClick())
        StringAssert.Contains("Load/Play successful", log)
        For Each v In Videos
            FileAssert.AreEqual(Path.Combine(mediaDir, v), Path.Combine(storage2, "HDD", "video", v))
        Next
        For Each storage In {storage1, storage2}
            Assert.IsTrue(File.Exists(Path.Combine(storage, "HDD", "playlist", "h4")))
        Next
    End Sub

    ' Publish of "Lobby" in the layout to an empty folder writes the player's folder tree, and
    ' mp7xx.conf starts the layout's page.
    <Test>
    Public Sub PublishToFolderWritesThePlayersTree()
        Dim dest As String = NewFolder("publish")
        ChoosePlaylistAndLayout(LAYOUT)
        ProgramHost.Post(Sub() PlayerPanel.btnPublishPLandLayout.PerformClick())
        Dim dlg = ProgramHost.WaitForForm(Of DialogPublish)()
        ProgramHost.Post(Sub() dlg.btnCopyToFlashDrive.PerformClick())
        AnswerFolderPicker(dest)
        Assert.AreEqual("Publish successful!", ProgramHost.AnswerMessageBox(DialogResult.OK))
        ProgramHost.Ui(Sub() dlg.Cancel_Button.PerformClick())
        For Each v In Videos
            FileAssert.AreEqual(Path.Combine(mediaDir, v), Path.Combine(dest, "Video", v))
        Next
        StringAssert.Contains("lobby1.mp4", File.ReadAllText(Path.Combine(dest, "Playlist", "Lobby.pl")))
        Assert.IsTrue(File.Exists(Path.Combine(dest, "Html", "Lobby_layout.html")))
        StringAssert.StartsWith("StartupItem,Html,Lobby_layout.html", File.ReadAllText(Path.Combine(dest, "MP7XXConfig", "mp7xx.conf")))
    End Sub

    ' Load Schedule publishes the schedule, sends it with its media and has the player load
    ' it; the player status then shows it running.
    <Test>
    Public Sub LoadScheduleSendsTheScheduleAndStartsIt()
        ClearPlayer(storage1)
        SelectPlayers(mac1)
        Dim panel = PlayerPanel
        ProgramHost.Ui(Sub()
                           panel.TabControl1.SelectedTab = panel.TabPage3
                           For Each item As CBoxItem In panel.cbSchedules.Items
                               If item.Name = SCHEDULE Then panel.cbSchedules.SelectedItem = item
                           Next
                       End Sub)
        Dim log As String = RunStatus(Sub() panel.btnLoadedSchedule.PerformClick(), 180)
        StringAssert.Contains("Load/Play successful", log)
        Dim config As String = Path.Combine(storage1, "HDD", "config")
        StringAssert.Contains(SCHEDULE, File.ReadAllText(Path.Combine(config, "SchedulerContent.xml")))
        StringAssert.StartsWith("StartUpItem,schedule,SchedulerContent.xml", File.ReadAllText(Path.Combine(config, "mp7xx.conf")))
        For Each v In Videos
            Assert.IsTrue(File.Exists(Path.Combine(storage1, "HDD", "video", v)), v)
        Next
        Assert.IsTrue(WaitUntil(Function() panel.lblCurrentSchedule.Text = SCHEDULE AndAlso panel.lblCurrentSchedulePL.Text = PLAYLIST AndAlso
                                    panel.lblCurrentScheduleLayout.Text = LAYOUT AndAlso panel.lblLoadedSchedule.Text = SCHEDULE),
                      "the player status does not show the schedule: " & ProgramHost.Ui(Function() panel.lblCurrentSchedule.Text))
    End Sub

    ' Stop Schedule deletes the player's start-up file and stops it.
    <Test>
    Public Sub StopScheduleRemovesTheStartupFile()
        Dim conf As String = Path.Combine(storage2, "HDD", "config", "mp7xx.conf")
        File.WriteAllText(conf, "StartUpItem,schedule,SchedulerContent.xml" & vbCrLf)
        SelectPlayers(mac2)
        Dim panel = PlayerPanel
        ProgramHost.Ui(Sub() panel.TabControl1.SelectedTab = panel.TabPage3)
        StringAssert.Contains("Stop scheduler successful", RunStatus(Sub() panel.btnStopScheduler.PerformClick()))
        Assert.IsFalse(File.Exists(conf))
    End Sub

    ' The Player Schedule tab's Publish writes the schedule, its pages, playlists and media to
    ' a folder.
    <Test>
    Public Sub PublishScheduleToFolderWritesScheduleAndMedia()
        Dim dest As String = NewFolder("schedpublish")
        Dim panel = PlayerPanel
        ProgramHost.Ui(Sub()
                           panel.TabControl1.SelectedTab = panel.TabPage3
                           For Each item As CBoxItem In panel.cbSchedules.Items
                               If item.Name = SCHEDULE Then panel.cbSchedules.SelectedItem = item
                           Next
                       End Sub)
        ProgramHost.Post(Sub() panel.btnPublish.PerformClick())
        Dim dlg = ProgramHost.WaitForForm(Of DialogSchedulePublish)()
        ProgramHost.Post(Sub() dlg.btnPublish.PerformClick())
        AnswerFolderPicker(dest)
        Assert.AreEqual("Published succeeded!", ProgramHost.AnswerMessageBox(DialogResult.OK))
        ProgramHost.Ui(Sub() dlg.btnExit.PerformClick())
        StringAssert.Contains(SCHEDULE, File.ReadAllText(Path.Combine(dest, "MP7XXConfig", "SchedulerContent.xml")))
        Assert.IsTrue(File.Exists(Path.Combine(dest, "MP7XXConfig", "mp7xx.conf")))
        Assert.IsTrue(File.Exists(Path.Combine(dest, "Html", "Lobby_layout.html")))
        For Each v In Videos
            FileAssert.AreEqual(Path.Combine(mediaDir, v), Path.Combine(dest, "Video", v))
        Next
    End Sub

    ' The File Manager lists the player's files, copies one to this PC (the player puts it on
    ' the program's FTP server, which turns away a client at another address), plays a playlist
    ' that is on the player and deletes a file.
    <Test>
    Public Sub FileManagerListsCopiesPlaysAndDeletesPlayerFiles()
        Dim old As String = Path.Combine(storage2, "HDD", "video", "old.mp4")
        Dim oldData(99999) As Byte
        Call New Random(3).NextBytes(oldData)
        File.WriteAllBytes(old, oldData)
        File.WriteAllText(Path.Combine(storage2, "HDD", "playlist", "Morning"), "old.mp4" & vbCrLf)
        Dim fm = OpenFileManager(mac2, "old.mp4")
        Dim choose = Sub(name As String) ProgramHost.Ui(Sub()
                                                            fm.ListView1.SelectedItems.Clear()
                                                            fm.ListView1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = name).Selected = True
                                                        End Sub)

        choose("old.mp4")
        Dim pc As String = NewFolder("frompc")
        ProgramHost.Post(Sub() fm.btnCopyToPC.PerformClick())
        AnswerFolderPicker(pc)
        Dim copying = ProgramHost.WaitForForm(Of DialogStatus)()
        ' the server stays up a few seconds after the file is in
        Assert.IsTrue(WaitUntil(Function() copying.TextBox1.Text.Contains("Upload complete for old.mp4")), "not uploaded")
        Using other As New Net.Sockets.TcpClient("127.0.0.1", 21)
            StringAssert.StartsWith("421", New StreamReader(other.GetStream()).ReadLine())
        End Using
        StringAssert.Contains("All uploads completed successfully", CloseStatus())
        FileAssert.AreEqual(old, Path.Combine(pc, "old.mp4"))

        choose("Morning")
        Dim panel = PlayerPanel
        StringAssert.Contains("Start playlist successful", RunStatus(Sub() fm.btnPlay.PerformClick()))
        Assert.IsTrue(WaitUntil(Function() panel.lblCurrentVideo.Text = "Morning"), "the player does not play the playlist")

        choose("old.mp4")
        ProgramHost.Post(Sub() fm.btnDelete.PerformClick())
        ProgramHost.AnswerMessageBox(DialogResult.Yes)
        CloseStatus()
        Assert.IsFalse(File.Exists(old))
        Assert.IsTrue(WaitUntil(Function() Not fm.ListView1.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = "old.mp4")))
        ProgramHost.Ui(Sub() fm.btnClose.PerformClick())
    End Sub

    ' A player on a subnet that no address of this PC is on: Copy Files to PC finds no server
    ' address for it and says so.
    <Test>
    Public Sub CopyToPCReportsThatNoServerAddressWasFound()
        ' a local route makes 10.77.0.x this machine's without an interface address on that subnet
        Process.Start("ip", "route replace local 10.77.0.0/24 dev lo").WaitForExit()
        Dim storage As String = ProgramHost.StartPlayer("10.77.0.2")
        File.WriteAllBytes(Path.Combine(storage, "HDD", "video", "far.mp4"), New Byte(99) {})
        Dim mac As String = AddPlayer("10.77.0.2")
        Try
            Dim fm = OpenFileManager(mac, "far.mp4")
            ProgramHost.Ui(Sub() fm.ListView1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "far.mp4").Selected = True)
            ProgramHost.Post(Sub() fm.btnCopyToPC.PerformClick())
            AnswerFolderPicker(NewFolder("frompc"))
            StringAssert.Contains("Failed to detect FTP server IP", CloseStatus())
            ProgramHost.Ui(Sub() fm.btnClose.PerformClick())
        Finally
            ProgramHost.Ui(Sub()
                               PlayerDataObj.Instance().DeletePlayer(mac)
                               ProgramHost.MainForm.PopulateTreeView()
                               ProgramHost.MainForm.ReloadIdleStatusMonitor()
                           End Sub)
        End Try
    End Sub

End Class
