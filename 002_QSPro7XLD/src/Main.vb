' Main application window. On load it opens or creates the local database, fills the data tables
' and registers every stored preview. It then builds one docked panel per content kind (players,
' videos, playlists, templates, images, channels, schedules, music) and starts the loader's
' idle-status loop that polls the known players. The player table drives the selection:
' UpdateMainView turns it into SelectedPlayerChanged and the loop's hot player, while status
' callbacks from other threads are marshalled back through Invoke before they touch controls.
' Panels call the public New/Edit/Copy/Delete row methods, which open editors and raise the
' matching table-changed event only on success. Group membership is kept in a group-info table and
' a group/player pair table; each group action edits the DataTable, writes it to the database and
' only then mirrors the change in the player table control.
Imports TorriLix
Imports LayoutDesigner
Imports CLAppUpdate
Imports CodeProject.Dialog

Public Class Main

    Public Shared EXPIRE_DAYS As Integer = 30

    ''' <summary>
    ''' Raised once in Form1_Load, after the data tables are filled and every grid wrapper exists,
    ''' so handlers can read any table through the passed manager.
    ''' </summary>
    Public Event DataInitialized(ByVal dm As DataManagerQS)
    ''' <summary>
    ''' Raised only by UpdateMainView. enabled is True only for exactly one selected player; with
    ''' none or several, macAddr is empty and ip and player_name are "...", and multiEnabled is True
    ''' only when several are selected.
    ''' </summary>
    Public Event SelectedPlayerChanged(ByVal enabled As Boolean, ByVal macAddr As String, ByVal ip As String, ByVal player_name As String, ByVal multiEnabled As Boolean)


    ''' <summary>
    ''' These four events fire only after an editor reports success (OK result or a True delete
    ''' result) or after LayoutUpdated, so listeners refresh dependent lists only for real changes.
    ''' </summary>
    Public Event ChannelInfoTableChanged()
    Public Event PlaylistInfoTableChanged()
    Public Event TemplateInfoTableChanged()
    Public Event ScheduleInfoTableChanged()

    Public Shared dbase As DataSet

    ''' <summary>
    ''' Set only by SetDSLevel and read by PlayerLimitReached; Form1_Load ends up at level 3 through
    ''' DefaultSetup, so the limit is 1000 unless the default-setup menu item is used again.
    ''' </summary>
    Dim PlayerLimit As Integer
    ''' <summary>
    ''' Cached PlayerDataObj singleton, bound to the data manager during load; DeletePlayer uses
    ''' this field while most other methods call Instance() directly.
    ''' </summary>
    Private PDataObj As PlayerDataObj

    ''' <summary>
    ''' Each panel is a child of MainPanel and carries a PanelTag naming its toolbar button; the
    ''' image and music panels reuse UCVideoPanel with a different MediaType.
    ''' </summary>
    Private m_UCPlayerMain As UCPlayerMain
    Private m_UCVideoPanel As UCVideoPanel
    Private m_UCPlaylistPanel As UCPlaylistPanel
    Private m_UCTemplatePanel As UCTemplatePanel
    Private m_UCImagePanel As UCVideoPanel
    Private m_UCChannelPanel As UCChannel
    Private m_UCMusicPanel As UCVideoPanel
    Private m_UCSchedulePanel2 As UCSchedulePanel2
    ''' <summary>
    ''' Not constructed here: load takes it from the players panel, so it is only valid after
    ''' m_UCPlayerMain exists.
    ''' </summary>
    Private m_UCPlayerTable As UCPlayerTable

    ''' <summary>
    ''' Each wrapper binds one panel's DataGridView to one data table of the manager and is exposed
    ''' read-only through the properties below.
    ''' </summary>
    Private m_DGVVideos As DGVVideos
    Private m_DGVPlaylists As DGVPlaylists
    Private m_DGVTemplates As DGVTemplates
    Private m_DGVImages As DGVImages
    Private m_DGVChannel As DGVChannels
    Private m_DGVMusic As DGVMusic
    Private m_DGVSchedules2 As DGVSchedules2


    ''' <summary>
    ''' Created once in Form1_Load around a local DBI; every table, grid wrapper and editor dialog
    ''' reaches the database through this instance.
    ''' </summary>
    Private mDataManager As DataManagerQS
    Public ReadOnly Property DataManager() As DataManagerQS
        Get
            Return (mDataManager)
        End Get
    End Property

    ''' <summary>
    ''' Full path of the database file, placed in the parent of the per-user application data
    ''' folder.
    ''' </summary>
    Private mDBFullName As String

    Public ReadOnly Property DGVPlaylists() As DGVPlaylists
        Get
            Return (m_DGVPlaylists)
        End Get
    End Property

    Public ReadOnly Property DGVVideos() As DGVVideos
        Get
            Return (m_DGVVideos)
        End Get
    End Property

    Public ReadOnly Property DGVTemplates() As DGVTemplates
        Get
            Return (m_DGVTemplates)
        End Get
    End Property

    Public ReadOnly Property DGVImages() As DGVImages
        Get
            Return (m_DGVImages)
        End Get
    End Property

    Public ReadOnly Property DGVChannels() As DGVChannels
        Get
            Return (m_DGVChannel)
        End Get
    End Property

    Public ReadOnly Property DGVSchedules2() As DGVSchedules2
        Get
            Return (m_DGVSchedules2)
        End Get
    End Property

    Public ReadOnly Property DGVMusic() As DGVMusic
        Get
            Return (m_DGVMusic)
        End Get
    End Property


    ''' <summary>
    ''' SetPlayerState compares each status callback's MAC with this value to decide whether the
    ''' detail labels must be refreshed.
    ''' </summary>
    Public ReadOnly Property ActiveMACAddress() As String
        Get
            Return (m_UCPlayerMain.ActiveMACAddress)
        End Get
    End Property

    ''' <summary>
    ''' PanelSwitcher casts the Tag of every MainPanel child to this type and reads btn, so any
    ''' control added to MainPanel must carry a PanelTag or switching panels throws.
    ''' </summary>
    Public Class PanelTag
        Public btn As ToolStripButton

        Public Sub New(ByVal tsbtn As ToolStripButton)
            btn = tsbtn
        End Sub
    End Class


    ''' <summary>
    ''' The icon is applied after InitializeComponent so it replaces whatever the designer assigned.
    ''' </summary>
    Public Sub New()

        '' This call is required by the designer.
        InitializeComponent()
        '' Add any initialization after the InitializeComponent() call.

        Me.Icon = Rebrand.GetIcon()
    End Sub

    ''' <summary>
    ''' Startup in a fixed order: settings and database first, then previews, panels, the SNMP
    ''' commander and loader, the idle loop and menus, and finally the player-table event handlers,
    ''' which are attached last so selection changes made during load do not reach them.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Nothing in this class shows the test-server, web-loader or firmware-upgrade items again,
        ' so they stay hidden for the session.
        TESTServerTypeToolStripMenuItem.Visible = False
        ' ButtonSetup is shown again later by SetDorsaTiaOnlyItems; IdentifyScreen and
        ' FormatFlashCard stay hidden.
        ButtonSetupToolStripMenuItem.Visible = False
        WebLoaderToolStripMenuItem.Visible = False

        MaintenanceToolStripMenuItem.Visible = True

        FirmwareUpgradeToolStripMenuItem.Visible = False

        FormatFlashCardToolStripMenuItem.Visible = False
        IdentifyScreenToolStripMenuItem.Visible = False

        ' Application.UserAppDataPath ends in a version-numbered folder; taking its parent keeps
        ' the database, previews and layouts in one place across version changes.
        mDBFullName = IO.Path.GetDirectoryName(Application.UserAppDataPath) & "\qsp7XLD.vdb3"

        ' The configuration is bound to the database path, and the OID prefix set here is later
        ' passed to both MIB initializations of the commander.
        AppConfiguration.Initialize(mDBFullName)
        AppConfiguration.OIDPrefix = "enterprises.ce.tsiHD"


        ' Settings upgrade runs once after a version change: Upgrade copies the previous version's
        ' values, ShouldUpgrade is cleared and saved so it does not repeat, and the database
        ' schema is upgraded for the current product version. It runs before the window size and
        ' location are read so the carried-over values are used.
        If (My.Settings.ShouldUpgrade) Then
            My.Settings.Upgrade()
            My.Settings.UpdateID = "qspro7X"
            My.Settings.ShouldUpgrade = False
            My.Settings.Save()
            DatabaseManager.UpgradeDB(mDBFullName, Application.ProductVersion)
        End If
        Me.Size = My.Settings.MySize
        Me.Location = My.Settings.MyLoc

        ' A window saved while minimized is restored as Normal so the form never starts minimized.
        If (My.Settings.MyState = FormWindowState.Minimized) Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = My.Settings.MyState
        End If

        ' At most two passes. Example: file missing, created, FillDataTables fails → file deleted,
        ' numTries 1, second pass recreates it; another failure leaves 0 and ends the loop. A
        ' failed create plus a failed fill in one pass drops 2 to 0 at once. A delete exception
        ' leaves the loop immediately; success sets 0. Loop While treats any nonzero count as
        ' True.
        Dim numTries As Integer = 2
        Dim idb As IDBI = New DBILocal(("Data Source=" & mDBFullName))
        mDataManager = New DataManagerQS(idb)
        Dim errMsg As String
        Dim res As DatabaseManager.DBResult

        Do
            If (Not IO.File.Exists(mDBFullName)) Then

                res = DatabaseManager.CreateQSDB(mDBFullName)
                If (Not res.Success) Then
                    MsgBox.Show(Me, "Failed to create database " + mDBFullName + " : " + res.ErrorMsg)
                    numTries -= 1
                End If

            Else
                ' An existing file is packed with a backup first; PackDatabase swallows its own
                ' errors, so a failed pack still goes on to FillDataTables.
                PackDatabase(mDBFullName, True)

            End If

            errMsg = ""
            If (Not mDataManager.FillDataTables(errMsg)) Then
                MsgBox.Show(Me, "Database error: " + errMsg)
                Try
                    IO.File.Delete(mDBFullName)
                Catch ex As Exception
                    MsgBox.Show(Me, "Unable to delete database: " + mDBFullName + ", " + ex.Message)
                    Exit Do
                End Try
                numTries -= 1
            Else
                numTries = 0
            End If

        Loop While (numTries)

        ' The player singleton must be bound to the manager before PopulateTreeView,
        ' InitializePlayerStatus or the idle loop ask it for players.
        PDataObj = PlayerDataObj.Instance()
        PDataObj.SetData(mDataManager)

        Dim noPreviewFN As String = Application.StartupPath & "/Img/nopreview.gif"
        Dim MPlayerFN As String = MPlayerPath()

        ' The preview manager gets the preview folder, the placeholder image shipped under Img and
        ' the MPlayer path; the FFmpeg path is assigned separately and is reassigned whenever the
        ' setup dialog is confirmed.
        PreviewManager.Instance().Initialize(GetPreviewDir, noPreviewFN, MPlayerFN)
        Dim ff As String = FFmpegPath()
        PreviewManager.Instance().FFmpegPath = ff

        ' Every preview id referenced by media, images, templates and playlists is registered,
        ' empty ids included, and Cleanup is called only after all four loops have finished.
        Dim previewPath As String = ""
        For Each dr As DataRow In mDataManager.DataTableMedia.Table.Rows
            previewPath = mDataManager.DataTableMedia.GetData(dr, DTMedia.cIndex.preview_id, "")
            PreviewManager.Instance().AddPreview(previewPath)
        Next

        For Each dr As DataRow In mDataManager.DataTableImages.Table.Rows
            previewPath = mDataManager.DataTableImages.GetData(dr, DTImages.cIndex.preview_id, "")
            PreviewManager.Instance().AddPreview(previewPath)
        Next

        For Each dr As DataRow In mDataManager.DataTableTemplateInfo.Table.Rows
            previewPath = mDataManager.DataTableTemplateInfo.GetData(dr, DTTemplateInfo.cIndex.preview_id, "")
            PreviewManager.Instance().AddPreview(previewPath)

        Next

        Dim playlist As String
        For Each dr As DataRow In mDataManager.DataTablePlaylistInfo.Table.Rows
            previewPath = mDataManager.DataTablePlaylistInfo.GetData(dr, DTPlaylistInfo.cIndex.preview_id, "")
            ' A playlist without a preview gets one built by UpdatePlaylistPreview, and the id is
            ' read again from the same row so whatever that call stored is what gets registered.
            If (0 = previewPath.Length) Then
                playlist = mDataManager.DataTablePlaylistInfo.GetData(dr, DTPlaylistInfo.cIndex.playlist_name, "")
                DialogPlayListEditor2.UpdatePlaylistPreview(mDataManager, playlist)
                previewPath = mDataManager.DataTablePlaylistInfo.GetData(dr, DTPlaylistInfo.cIndex.preview_id, "")
            End If
            PreviewManager.Instance().AddPreview(previewPath)

        Next

        PreviewManager.Instance().Cleanup()

        Dim lds As New LayoutDesignerSettings()
        ' Layouts are kept in a folder beside the database and edited through the same data
        ' manager.
        LayoutDesignerManager.Instance().Initialize(IO.Path.GetDirectoryName(Application.UserAppDataPath) & "\layouts", mDataManager, lds)

        LayoutUtils.SetImagesPathsForLayoutSamples()

        ' MainPanel stays hidden while the panels, idle loop and menu visibility are prepared and
        ' is shown only after SetDorsaTiaOnlyItems.
        MainPanel.Hide()


        ' The players panel is the only one visible at start; its toolbar button is highlighted
        ' below to match what PanelSwitcher would do.
        m_UCPlayerMain = New UCPlayerMain
        m_UCPlayerMain.Dock = DockStyle.Fill
        m_UCPlayerMain.Tag = New PanelTag(ToolStripBtnPlayers)
        m_UCPlayerTable = m_UCPlayerMain.UcPlayerTable1
        MainPanel.Controls.Add(m_UCPlayerMain)


        'Add Tree View
        PopulateTreeView()

        ToolStripBtnPlayers.BackColor = SystemColors.ControlLightLight

        ' The splitter position saved by Main_FormClosing is restored here.
        m_UCPlayerMain.SplitContainer1.SplitterDistance = My.Settings.MySplitterDistance

        ' Every content panel follows the same recipe: created hidden, its grid wrapped with the
        ' matching table, the grid undocked and anchored on all four sides so it resizes with the
        ' panel, the panel docked to fill and tagged with its button.
        m_UCVideoPanel = New UCVideoPanel
        m_UCVideoPanel.MediaType = UCVideoPanel.PanelMediaTypes.VideosOnly
        m_UCVideoPanel.Visible = False
        m_UCVideoPanel.btnAddFiles.Text = "Add Videos"
        Dim dgvVideo As DGVVideos = New DGVVideos(m_UCVideoPanel.DataGridView1, mDataManager.DataTableMedia)
        m_DGVVideos = dgvVideo
        m_UCVideoPanel.DataGridView1.Dock = DockStyle.None
        m_UCVideoPanel.DataGridView1.Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
        m_UCVideoPanel.Dock = DockStyle.Fill
        m_UCVideoPanel.Tag = New PanelTag(ToolStripBtnVideo)
        MainPanel.Controls.Add(m_UCVideoPanel)

        m_UCPlaylistPanel = New UCPlaylistPanel
        m_UCPlaylistPanel.Visible = False
        Dim dgvPlaylist As DGVPlaylists = New DGVPlaylists(m_UCPlaylistPanel.DataGridView1, mDataManager.DataTablePlaylistInfo)
        m_DGVPlaylists = dgvPlaylist
        m_UCPlaylistPanel.DataGridView1.Dock = DockStyle.None
        m_UCPlaylistPanel.DataGridView1.Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
        m_UCPlaylistPanel.Dock = DockStyle.Fill
        m_UCPlaylistPanel.Tag = New PanelTag(ToolStripBtnPlaylists)
        MainPanel.Controls.Add(m_UCPlaylistPanel)

        m_UCTemplatePanel = New UCTemplatePanel
        With m_UCTemplatePanel
            .Visible = False
            Dim dgvTemplate As DGVTemplates = New DGVTemplates(.DataGridView1, mDataManager.DataTableTemplateInfo)
            m_DGVTemplates = dgvTemplate
            .DataGridView1.Dock = DockStyle.None
            .DataGridView1.Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
            .Dock = DockStyle.Fill
            .Tag = New PanelTag(ToolStripBtnTemplates)
        End With
        MainPanel.Controls.Add(m_UCTemplatePanel)


        m_UCImagePanel = New UCVideoPanel
        m_UCImagePanel.MediaType = UCVideoPanel.PanelMediaTypes.ImagesOnly
        m_UCImagePanel.Visible = False
        m_UCImagePanel.btnAddFiles.Text = "Add Images"
        Dim dgvImage As DGVImages = New DGVImages(m_UCImagePanel.DataGridView1, mDataManager.DataTableImages)
        m_DGVImages = dgvImage
        m_UCImagePanel.DataGridView1.Dock = DockStyle.None
        m_UCImagePanel.DataGridView1.Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
        m_UCImagePanel.Dock = DockStyle.Fill
        m_UCImagePanel.Tag = New PanelTag(ToolStripBtnImages)
        MainPanel.Controls.Add(m_UCImagePanel)

        m_UCChannelPanel = New UCChannel
        With m_UCChannelPanel
            .Visible = False
            Dim dgvChannel As DGVChannels = New DGVChannels(.DataGridView1, mDataManager.DataTableChannelInfo)
            m_DGVChannel = dgvChannel
            .DataGridView1.Dock = DockStyle.None
            .DataGridView1.Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
            .Dock = DockStyle.Fill
            .Tag = New PanelTag(ToolStripBtnChannels)
        End With
        MainPanel.Controls.Add(m_UCChannelPanel)


        m_UCSchedulePanel2 = New UCSchedulePanel2()
        m_UCSchedulePanel2.Visible = False
        Dim dgvSchedule2 As DGVSchedules2 = New DGVSchedules2(m_UCSchedulePanel2.DataGridView1, mDataManager.DataTableScheduleInfo2)
        m_DGVSchedules2 = dgvSchedule2
        m_UCSchedulePanel2.DataGridView1.Dock = DockStyle.None
        m_UCSchedulePanel2.DataGridView1.Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
        m_UCSchedulePanel2.Dock = DockStyle.Fill
        m_UCSchedulePanel2.Tag = New PanelTag(ToolStripBtnSchedules2)
        MainPanel.Controls.Add(m_UCSchedulePanel2)

        m_UCMusicPanel = New UCVideoPanel
        m_UCMusicPanel.MediaType = UCVideoPanel.PanelMediaTypes.MusicOnly
        m_UCMusicPanel.Visible = False
        m_UCMusicPanel.btnAddFiles.Text = "Add MP3 Files"
        Dim dgvMusic As DGVMusic = New DGVMusic(m_UCMusicPanel.DataGridView1, mDataManager.DataTableMusic)
        m_DGVMusic = dgvMusic
        m_UCMusicPanel.DataGridView1.Dock = DockStyle.None
        m_UCMusicPanel.DataGridView1.Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
        m_UCMusicPanel.Dock = DockStyle.Fill
        m_UCMusicPanel.Tag = New PanelTag(ToolStripBtnMusic)
        MainPanel.Controls.Add(m_UCMusicPanel)


        ' Raised only after all seven grid wrappers exist, so handlers may use any DGV property.
        RaiseEvent DataInitialized(mDataManager)

        ' The commander must exist first because the loader is constructed from it.
        InitializeMP400ACommander()
        mTnetLoader = New TNETLoader(Me.MP400ACommander)

        ' g_altmode mirrors the UseOldServer setting; the test server-type dialog keeps both in
        ' step later.
        If (My.Settings.UseOldServer) Then
            Me.TNETLoader.g_altmode = True
        Else
            Me.TNETLoader.g_altmode = False
        End If

        If (My.Settings.UseSendFile) Then
            Me.TNETLoader.UseSendFile = True
        Else
            Me.TNETLoader.UseSendFile = False
        End If

        Me.Text = "QuickSign 7XX/800"

        ' The form is shown and repainted before the status list is built and the first player row
        ' is selected.
        Me.Show()
        Me.Refresh()
        InitializePlayerStatus()

        m_UCPlayerTable.SelectItemByIndex(0)
        UpdateTreeViewMode()

        ' DefaultSetup selects level 3, giving a limit of 1000 players.
        DefaultSetup()


        ' Same sequence as ReloadIdleStatusMonitor: register the status callback, hand the loop
        ' every known player and use the IP shown in the players panel as the hot player.
        mTnetLoader.SetIdleLoopStatusHandler(AddressOf IdleStatusUpdate)
        Dim plist As List(Of PlayerObj)
        plist = PlayerDataObj.Instance().GetPlayerObjList()
        mIdleLoopData.players = plist
        mIdleLoopData.hotPlayerIP = m_UCPlayerMain.txtIPAddress.Text
        Me.TNETLoader.PerformAction("START_IDLE_LOOP", mIdleLoopData)


        ' The persisted maintenance flag picks the option code; only the exact maintenance code
        ' makes the CE7XX item visible, any other string hides it.
        If My.Settings.MaintenanceMode Then
            SetDorsaTiaOnlyItems("65CE1")
        Else
            SetDorsaTiaOnlyItems("anything")
        End If
        MainPanel.Show()

        ' The scan dialog runs after MainPanel is visible so the found players appear in the
        ' table.
        If (My.Settings.ScanOnStartup) Then
            RunPlayerSearch()
        End If


        If (My.Settings.bCheckForUpdates) Then
            Dim vv As String = Application.ProductVersion
            vv = vv.Replace(".", "")
            Dim updateURL As String = My.Settings.UpdateAddress & "/update.php?v=" & vv & "&id=" & My.Settings.UpdateID
            mUC = New UpdateChecker
            AddHandler mUC.UpdateCompleted, AddressOf CheckUpdateComplete
            mUC.StartCheckUpdate(updateURL)
        End If

        ' Catches exceptions on threads that are not handled elsewhere, such as loader callbacks.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException

        'make psd copies of schedules, then discard old data
        ConvertOldSchedulesToSchedules2()

        ' Handlers are attached last, so the load-time SelectItemByIndex(0) and any conversion
        ' above do not trigger them.
        AddHandler m_UCPlayerTable.SelectionChanged, AddressOf PlayerTable_SelectionChanged
        AddHandler m_UCPlayerTable.DeletePlayerRequested, AddressOf PlayerTable_DeletePlayerRequested
        AddHandler m_UCPlayerTable.EditPlayer, AddressOf PlayerTable_EditPlayer
        AddHandler m_UCPlayerTable.AddPlayerToGroupRequested, AddressOf PlayerTable_AddPlayerToGroupRequested
        AddHandler m_UCPlayerTable.RemovePlayerFromGroupRequest, AddressOf PlayerTable_RemovePlayerFromGroupRequest
        AddHandler m_UCPlayerTable.DeleteGroupRequest, AddressOf PlayerTable_DeleteGroupRequest
        AddHandler m_UCPlayerTable.EditGroupRequest, AddressOf PlayerTable_EditGroupRequest
    End Sub

    ''' <summary>
    ''' Shows the exception's message; if that throws, including when ExceptionObject is not an
    ''' Exception and DirectCast fails, a plain MessageBox is shown and Application.Exit runs.
    ''' </summary>
    Private Shared Sub CurrentDomain_UnhandledException(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        Try
            CodeProject.Dialog.MsgBox.Show(DirectCast(e.ExceptionObject, Exception).Message)
        Catch ex As Exception
            Try
                System.Windows.Forms.MessageBox.Show("Fatal Non-UI Error", "Fatal Non-UI Error. Could not write the error to the event log. Reason: " & ex.Message, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Stop)
            Finally
                Application.Exit()
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' Created by InitializeMP400ACommander during load and passed to the loader's constructor;
    ''' Nothing before that point.
    ''' </summary>
    Private mPC As PlayerMP7XX.MP400ACommander

    Public ReadOnly Property MP400ACommander() As PlayerMP7XX.MP400ACommander
        Get
            Return (mPC)
        End Get
    End Property

    Private mTnetLoader As TNETLoader
    Public ReadOnly Property TNETLoader() As TNETLoader
        Get
            Return (mTnetLoader)
        End Get
    End Property

    Private Sub AboutZENVAFENLiteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutZENVAFENLiteToolStripMenuItem.Click
        AboutBox1.ShowDialog()
    End Sub


    ''' <summary>
    ''' Refreshes one player's row and then recomputes the selection state, since the changed player
    ''' may be the selected one.
    ''' </summary>
    Public Sub UpdateTreeViewNode(ByVal p As PlayerObj)
        m_UCPlayerTable.UpdatePlayer(p)
        UpdateMainView()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole player table from the player list plus the group entries from
    ''' GetGroupList, then refreshes the selection state.
    ''' </summary>
    Public Sub PopulateTreeView()

        Dim plist As List(Of PlayerObj) = PlayerDataObj.Instance().GetPlayerObjList()
        Dim pdgvList As List(Of PlayerDGVObj) = GetGroupList()

        m_UCPlayerTable.Populate(plist, pdgvList)
        UpdateMainView()
    End Sub


    ''' <summary>
    ''' Maps the selection count to one event. Example: three players selected gives enabled False,
    ''' empty MAC, "..." for IP and name, multiEnabled True, and the first selected player's IP
    ''' becomes the idle loop's hot player.
    ''' </summary>
    Public Sub UpdateMainView()
        Dim plist As List(Of PlayerObj) = m_UCPlayerTable.GetSelectedPlayers()
        Dim p As PlayerObj

        If (plist.Count = 0) Then
            RaiseEvent SelectedPlayerChanged(False, "", "...", "...", False)
        Else
            If (plist.Count = 1) Then
                p = plist(0)
                RaiseEvent SelectedPlayerChanged(True, p.MACAddress, p.IPAddress, p.PlayerName, False)
                TNETLoader.SetIdleHotPlayer(p.IPAddress)
            Else
                p = plist(0)
                RaiseEvent SelectedPlayerChanged(False, "", "...", "...", True)
                TNETLoader.SetIdleHotPlayer(p.IPAddress)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fills the setup dialog from settings; VideoMode 3 selects the fill option, any other value
    ''' the normal one. On OK the port and send-file flag are saved, the loader follows the new
    ''' flag, and both tool paths are re-read from settings.
    ''' </summary>
    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        DialogSetup.txtPort.Text = My.Settings.httpServerPort
        DialogSetup.chkbFastUploading.Checked = My.Settings.UseSendFile
        If (My.Settings.VideoMode = 3) Then
            DialogSetup.rbVideoModeFill.Checked = True
        Else
            DialogSetup.rbVideoModeNormal.Checked = True
        End If

        DialogSetup.ShowDialog()
        If (DialogSetup.DialogResult = Windows.Forms.DialogResult.OK) Then
            My.Settings.httpServerPort = DialogSetup.txtPort.Text
            My.Settings.UseSendFile = DialogSetup.chkbFastUploading.Checked
            My.Settings.Save()
            If (My.Settings.UseSendFile) Then
                Me.TNETLoader.UseSendFile = True
            Else
                Me.TNETLoader.UseSendFile = False
            End If

            PreviewManager.Instance().FFmpegPath = FFmpegPath()
            PreviewManager.Instance().MPlayerPath = MPlayerPath()

        End If
    End Sub


    ''' <summary>
    ''' Selects the row with this MAC in the player table.
    ''' </summary>
    Public Sub SelectTreeNode(ByVal MACAddress As String)
        m_UCPlayerTable.SelectItem(MACAddress)
    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        HelpManager.ShowHelp()
    End Sub

    ''' <summary>
    ''' The players panel shows "..." when no single player is selected; that text is passed on as
    ''' an empty address.
    ''' </summary>
    Public Sub DoTNET300Configure()
        If (m_UCPlayerMain.txtIPAddress.Text <> "...") Then
            DialogSetVideoOutput.PresetSinglePlayer(m_UCPlayerMain.txtIPAddress.Text)
        Else
            DialogSetVideoOutput.PresetSinglePlayer("")
        End If
        DialogSetVideoOutput.ShowDialog()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Two-phase close. The first attempt cancels, hides the form, asks the loader to close with
    ''' CloseMeForReal as callback and saves window state; RestoreBounds is used when maximized so
    ''' the normal size and position are saved. The callback's second Close passes through because
    ''' the flag is then False.
    ''' </summary>
    Private firstCloseAttempt As Boolean = True
    Private Sub Main_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (firstCloseAttempt) Then
            firstCloseAttempt = False
            e.Cancel = True
            Me.Hide()
            Me.TNETLoader.Close(AddressOf CloseMeForReal)
            My.Settings.MyState = Me.WindowState
            If (Me.WindowState = FormWindowState.Normal) Then
                My.Settings.MySize = Me.Size
                My.Settings.MyLoc = Me.Location
            Else
                My.Settings.MySize = Me.RestoreBounds.Size
                My.Settings.MyLoc = Me.RestoreBounds.Location
            End If
            My.Settings.MySplitterDistance = m_UCPlayerMain.SplitContainer1.SplitterDistance
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' The dialog is preset with the active player, and the main view is refreshed afterwards in
    ''' case it changed player state.
    ''' </summary>
    Private Sub LoadAllPlayersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadAllPlayersToolStripMenuItem.Click
        DialogSelectPlayer.PresetSelectedPlayer(Me.ActiveMACAddress)
        DialogSelectPlayer.ShowDialog()
        UpdateMainView()
    End Sub

    ''' <summary>
    ''' Kept in a field so the update checker and its UpdateCompleted handler stay referenced until
    ''' the check completes.
    ''' </summary>
    Private mUC As UpdateChecker


    ''' <summary>
    ''' After confirmation the players are removed from the table, then from player data, then from
    ''' every group, and the idle loop is restarted so it no longer polls them. An empty list only
    ''' shows a prompt.
    ''' </summary>
    Private Sub DeletePlayer(ByVal pList As List(Of PlayerObj))
        Dim p As PlayerObj

        If (pList.Count = 0) Then
            JWMsgBox.ShowMsgBox(Me, "Player Delete", "Please select a player")
            Exit Sub
        End If

        If (Windows.Forms.DialogResult.Yes = JWMsgBox.ShowQuestionBox(Me, "Delete selected player(s)? These players will also be removed from groups.", "Yes", "No")) Then
            m_UCPlayerTable.DeletePlayers(pList)
            For Each p In pList
                PDataObj.DeletePlayer(p.MACAddress)
            Next
            DoRemovePlayerFromGroup(pList, "", True)
            ReloadIdleStatusMonitor()
        End If


    End Sub


    Private Sub EditNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditNameToolStripMenuItem.Click
        EditPlayer()
    End Sub

    ''' <summary>
    ''' Requires exactly one selected player; the player passed by the table event is not used, the
    ''' current selection is read instead.
    ''' </summary>
    Private Sub EditPlayer()
        Dim pList As List(Of PlayerObj)
        pList = m_UCPlayerTable.GetSelectedPlayers()
        If (pList.Count <> 1) Then
            JWMsgBox.ShowMsgBox(Me, "Edit Player", "Please select one player")
            Exit Sub
        End If
        Dim p As PlayerObj = pList(0)

        DialogEditPlayer.EditPlayer(p)

    End Sub

    ''' <summary>
    ''' Sets the status image of the player row with this MAC.
    ''' </summary>
    Private Sub SetNodeImage(ByVal macAddr As String, ByVal imgIndex As Integer)
        m_UCPlayerTable.SetNodeImage(macAddr, imgIndex)

    End Sub


    ''' <summary>
    ''' Reused by every START_IDLE_LOOP request; its player list and hot IP are overwritten each
    ''' time.
    ''' </summary>
    Private mIdleLoopData As New TNETLoader.IdleLoopData

    ''' <summary>
    ''' Call after any change to the set of players: it re-registers the status callback and
    ''' restarts the loop with the current list and hot IP.
    ''' </summary>
    Public Sub ReloadIdleStatusMonitor()
        With Me.TNETLoader
            .SetIdleLoopStatusHandler(AddressOf IdleStatusUpdate)
            Dim plist As List(Of PlayerObj)
            plist = PlayerDataObj.Instance().GetPlayerObjList()
            mIdleLoopData.players = plist
            mIdleLoopData.hotPlayerIP = m_UCPlayerMain.txtIPAddress.Text
            .PerformAction("START_IDLE_LOOP", mIdleLoopData)
        End With

    End Sub

    ''' <summary>
    ''' Changes which player the running idle loop treats as hot without restarting it.
    ''' </summary>
    Public Sub SetHotPlayer(ByVal hotip As String)
        Me.TNETLoader.PerformAction("SET_HOT_PLAYER", hotip)
    End Sub

    ''' <summary>
    ''' Handles only idle-status events; video on, video off and every other state each map to their
    ''' own image index before SetPlayerState.
    ''' </summary>
    Private Sub IdleStatusUpdate(ByVal eo As TNETLoader.TLEventObj)
        Dim istat As TNETLoader.IdleStatus

        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETIdleStatus
                istat = DirectCast(eo.EventTypeData, TNETLoader.IdleStatus)
                If (istat.PlayerState = TNETLoader.TLPlayerState.PSVideoOn) Then
                    SetPlayerState(eo.PlayerMACAddress, 13, istat)
                ElseIf (istat.PlayerState = TNETLoader.TLPlayerState.PSVideoOff) Then
                    SetPlayerState(eo.PlayerMACAddress, 18, istat)
                Else
                    SetPlayerState(eo.PlayerMACAddress, 11, istat)
                End If
        End Select

    End Sub

    Private Delegate Sub SetPlayerStateDelagate(ByVal IP As String, ByVal imgIndex As Integer, ByVal ISTATUS As TNETLoader.IdleStatus)
    ''' <summary>
    ''' Status arrives from the loader's thread, so the call is re-posted to the UI thread through
    ''' Invoke and the first pass exits. Template and video texts stay "?" unless the state is video
    ''' on or off.
    ''' </summary>
    Private Sub SetPlayerState(ByVal macAddr As String, ByVal imgIndex As Integer, ByVal ISTAT As TNETLoader.IdleStatus)
        If (Me.InvokeRequired) Then
            Me.Invoke(New SetPlayerStateDelagate(AddressOf SetPlayerState), New Object() {macAddr, imgIndex, ISTAT})
            Exit Sub
        End If

        SetNodeImage(macAddr, imgIndex)

        Dim ps As PlayerStatusObj = PlayerStatusObj.Instance()
        Dim psi As New PlayerStatusObj.StatusItem
        Dim t As String = "?"
        Dim v As String = "?"

        ' When the browser is playing, the URL's decoded name is cut at ".html"; the part before
        ' it is shown only if it is a template key. Example: a decoded "Lobby.html" shows "Lobby"
        ' when template "Lobby" exists, otherwise the raw URL stays. A name starting with ".html"
        ' (index 0) is not cut.
        If (ISTAT.PlayerState = TNETLoader.TLPlayerState.PSVideoOn OrElse ISTAT.PlayerState = TNETLoader.TLPlayerState.PSVideoOff) Then
            If (ISTAT.BrowserPlaying) Then
                v = ISTAT.BrowserURL
                Dim t2 As String = ""
                t2 = LayoutLib.WebsiteUtil.FromWebSafeName(v)
                Dim i1 As Integer = t2.IndexOf(".html")
                If (i1 > 0) Then
                    t2 = t2.Remove(i1)
                    If (Not IsNothing(DataManager.DataTableTemplateInfo.Table.Rows.Find(t2))) Then
                        v = t2
                    End If
                End If
            Else
                v = "<idle>"
            End If

            If (ISTAT.VideoPlaying) Then
                t = ISTAT.VideoFile
            Else
                t = "<idle>"

            End If
        End If
        psi.template = v
        psi.video = t

        ' Schedule fields are copied only when non-empty, so an empty report leaves the
        ' StatusItem's initial values.
        If (ISTAT.Schedule.Length) Then
            psi.schedule = ISTAT.Schedule
        End If
        If (ISTAT.SchedulePL.Length) Then
            psi.schedule_pl = ISTAT.SchedulePL
        End If
        If (ISTAT.ScheduleLayout.Length) Then
            psi.schedule_layout = ISTAT.ScheduleLayout
        End If

        ' Status is stored for every player, but the labels below change only for the active one,
        ' and each label is written only when its text differs.
        ps.SetCurrent(macAddr, psi)

        If (Me.ActiveMACAddress = macAddr) Then
            If (m_UCPlayerMain.lblCurrentTemplate.Text <> v) Then
                m_UCPlayerMain.lblCurrentTemplate.Text = v
            End If
            If (m_UCPlayerMain.lblCurrentVideo.Text <> t) Then
                m_UCPlayerMain.lblCurrentVideo.Text = t
            End If

            If (m_UCPlayerMain.lblCurrentSchedule.Text <> psi.schedule) Then
                m_UCPlayerMain.lblCurrentSchedule.Text = psi.schedule
                ' A schedule change also refreshes the last-loaded items shown for that player.
                m_UCPlayerMain.UpdateLastLoadedItemsForScheduleChange(macAddr, psi.schedule)
            End If

            If (m_UCPlayerMain.lblCurrentSchedulePL.Text <> psi.schedule_pl) Then
                m_UCPlayerMain.lblCurrentSchedulePL.Text = psi.schedule_pl
            End If

            If (m_UCPlayerMain.lblCurrentScheduleLayout.Text <> psi.schedule_layout) Then
                m_UCPlayerMain.lblCurrentScheduleLayout.Text = psi.schedule_layout
            End If
        End If
    End Sub

    Private Sub MonitorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogMonitor.Show()
    End Sub

    ''' <summary>
    ''' Registers every known MAC with the status singleton; it runs once during load.
    ''' </summary>
    Private Sub InitializePlayerStatus()
        Dim plist As List(Of PlayerObj)
        Dim ps As PlayerStatusObj

        plist = PlayerDataObj.Instance().GetPlayerObjList()

        ps = PlayerStatusObj.Instance()
        For Each p As PlayerObj In plist
            ps.AddPlayer(p.MACAddress)
        Next

    End Sub

    Private Delegate Sub UpdateLastLoadedPlayListDelegate(ByVal p As PlayerObj)
    ''' <summary>
    ''' Callable from worker threads: it re-invokes itself on the UI thread, records the player's
    ''' playlist as last loaded and refreshes the view.
    ''' </summary>
    Public Sub UpdateLastLoadedPlayList(ByVal p As PlayerObj)
        Dim pdo As PlayerDataObj

        If (Me.InvokeRequired) Then
            Me.Invoke(New UpdateLastLoadedPlayListDelegate(AddressOf UpdateLastLoadedPlayList), New Object() {p})
            Exit Sub
        End If
        pdo = PlayerDataObj.Instance()
        pdo.SetPlayList(p.MACAddress, p.PlayList, True)
        UpdateMainView()
    End Sub

    Private Delegate Sub UpdateLastLoadedLayoutDelegate(ByVal p As PlayerObj)
    ''' <summary>
    ''' Same threading pattern as above; a player without an enabled template is recorded with the
    ''' fixed fullscreen text instead of a canvas name.
    ''' </summary>
    Public Sub UpdateLastLoadedLayout(ByVal p As PlayerObj)
        Dim pdo As PlayerDataObj

        If (Me.InvokeRequired) Then
            Me.Invoke(New UpdateLastLoadedLayoutDelegate(AddressOf UpdateLastLoadedLayout), New Object() {p})
            Exit Sub
        End If
        pdo = PlayerDataObj.Instance()
        If (p.TemplateEnabled) Then
            pdo.SetLoadedLayout(p.MACAddress, p.Template.CanvasName)
        Else
            pdo.SetLoadedLayout(p.MACAddress, "Fullscreen (no layout)")
        End If

        UpdateMainView()
    End Sub

    Private Sub SetResolutionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetResolutionToolStripMenuItem.Click
        DoTNET300Configure()
    End Sub

    Private Sub DeleteAllPlayersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAllPlayersToolStripMenuItem.Click
        DeleteAllPlayersCommon()
    End Sub

    ''' <summary>
    ''' Group memberships are removed first, while GetPlayerObjList still returns the players; after
    ''' DeleteAllPlayers the table is rebuilt and the idle loop restarted with the now empty list.
    ''' </summary>
    Private Sub DeleteAllPlayersCommon()
        If (Windows.Forms.DialogResult.Yes = JWMsgBox.ShowQuestionBox(Me, "Are you sure you want to delete all players? All players will also be remove from groups.", "Yes", "No")) Then
            DoRemovePlayerFromGroup(PlayerDataObj.Instance().GetPlayerObjList(), "", True)
            PlayerDataObj.Instance().DeleteAllPlayers()
            PopulateTreeView()
            ReloadIdleStatusMonitor()
        End If
    End Sub

    ''' <summary>
    ''' Resets both menu items to enabled and the limit to 1, then applies the level: 0 keeps limit
    ''' 1 with default setup visible; 1 also disables search and load-all; 2 hides default setup
    ''' with limit 25; 3 hides it with limit 1000. Any other value keeps the reset values and leaves
    ''' visibility unchanged.
    ''' </summary>
    Private Sub SetDSLevel(ByVal lvl As Integer)
        PlayerSearchToolStripMenuItem.Enabled = True
        LoadAllPlayersToolStripMenuItem.Enabled = True
        PlayerLimit = 1

        Select Case lvl
            Case 0
                DefaultSetupToolStripMenuItem.Visible = True
            Case 1
                DefaultSetupToolStripMenuItem.Visible = True
                PlayerSearchToolStripMenuItem.Enabled = False
                LoadAllPlayersToolStripMenuItem.Enabled = False
            Case 2
                DefaultSetupToolStripMenuItem.Visible = False
                PlayerLimit = 25
            Case 3
                DefaultSetupToolStripMenuItem.Visible = False
                PlayerLimit = 1000

        End Select
    End Sub

    Private Sub DefaultSetup()
        SetDSLevel(3)
    End Sub

    Private Sub DefaultSetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultSetupToolStripMenuItem.Click
        DefaultSetup()
    End Sub

    ''' <summary>
    ''' True when the count is at or above the limit. Example: limit 25 with 25 players shows the
    ''' message and returns True; 24 returns False. The registration hint appears only for a limit
    ''' of 1.
    ''' </summary>
    Public Function PlayerLimitReached() As Boolean
        If (PlayerDataObj.Instance().GetPlayerCount() >= PlayerLimit) Then

            If (PlayerLimit = 1) Then
                MsgBox.Show(Me, "You have reached the player limit of " & PlayerLimit & ". Please register to increase limit.", "", System.Windows.Forms.MessageBoxButtons.OK)
            Else
                MsgBox.Show(Me, "You have reached the player limit of " & PlayerLimit, "", System.Windows.Forms.MessageBoxButtons.OK)
            End If

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Only the CE7XX item depends on the code; the load-application, button-setup and uploader
    ''' items are shown and the identify and format items hidden for every code.
    ''' </summary>
    Private Sub SetDorsaTiaOnlyItems(ByVal optionCode As String)

        If (optionCode = "65CE1") Then
            CE7XXApplicationManagerToolStripMenuItem.Visible = True
        Else
            CE7XXApplicationManagerToolStripMenuItem.Visible = False
        End If

        LoadApplicationToolStripMenuItem1.Visible = True
        IdentifyScreenToolStripMenuItem.Visible = False
        ButtonSetupToolStripMenuItem.Visible = True
        FormatFlashCardToolStripMenuItem.Visible = False

        FileUploaderToolStripMenuItem.Visible = True
    End Sub

    Private Sub InformationScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogInfoScreen.PresetSelectedPlayer(Me.ActiveMACAddress)
        DialogInfoScreen.ShowDialog()
    End Sub

#Region "Top Button Bar"
    Private Sub ToolStripBtnPlayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnPlayers.Click
        PanelSwitcher(m_UCPlayerMain)
    End Sub

    Private Sub ToolStripBtnVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnVideo.Click
        PanelSwitcher(m_UCVideoPanel)
    End Sub

    Private Sub ToolStripBtnPlaylists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnPlaylists.Click
        PanelSwitcher(m_UCPlaylistPanel)
    End Sub

    Private Sub ToolStripBtnTemplates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnTemplates.Click
        PanelSwitcher(m_UCTemplatePanel)
    End Sub
    Private Sub ToolStripBtnImages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnImages.Click
        PanelSwitcher(m_UCImagePanel)
    End Sub

    Private Sub ToolStripBtnChannels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnChannels.Click
        PanelSwitcher(m_UCChannelPanel)
    End Sub

    ''' <summary>
    ''' Shows only the control that is the same reference as ctrl and hides every other MainPanel
    ''' child, giving the matching toolbar button the highlight color and the others the normal one.
    ''' </summary>
    Private Sub PanelSwitcher(ByVal ctrl As Control)
        Dim c1 As Control
        For Each c1 In MainPanel.Controls
            If (Object.ReferenceEquals(c1, ctrl)) Then
                c1.Visible = True
                CType(c1.Tag, PanelTag).btn.BackColor = SystemColors.ControlLightLight
            Else
                c1.Visible = False
                CType(c1.Tag, PanelTag).btn.BackColor = SystemColors.Control
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Previews live beside the database, under the version-independent parent of the user data
    ''' folder.
    ''' </summary>
    Private Function GetPreviewDir() As String
        Return (IO.Path.GetDirectoryName(Application.UserAppDataPath) & "/previews")
    End Function

    ''' <summary>
    ''' The editor deletes the given rows; the view refresh and change event happen only when it
    ''' returns True.
    ''' </summary>
    Public Sub PlaylistDeleteRows(ByVal dgv As DGVPlaylists, ByVal lst As List(Of DataGridViewRow))
        Dim dg As New DialogPlayListEditor2(DataManager)
        If (dg.DeletePLRows(dgv, lst)) Then
            UpdateMainView()
            RaiseEvent PlaylistInfoTableChanged()
        End If
    End Sub

    ''' <summary>
    ''' Edit, new and copy below open the playlist editor and refresh only on an OK result.
    ''' </summary>
    Public Sub PlaylistEditRow(ByVal dr As DataRow)
        Dim dg As New DialogPlayListEditor2(DataManager, dr)
        If (dg.ShowDialog() = DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent PlaylistInfoTableChanged()
        End If

    End Sub

    Public Sub PlaylistNewRow()
        Dim dg As New DialogPlayListEditor2(DataManager)
        If (dg.ShowDialog() = DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent PlaylistInfoTableChanged()
        End If
    End Sub

    Public Sub PlaylistCopyRow(ByVal dr As DataRow)
        If (DialogPlayListEditor2.ShowMakeCopy(DataManager, dr) = DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent PlaylistInfoTableChanged()
        End If
    End Sub

    ''' <summary>
    ''' The given rows are reselected so GetSelectedRows returns their DataRows. After confirmation,
    ''' players whose loaded layout matches a deleted template are flagged, layout files are
    ''' removed, the rows are deleted and written; on a write error every pending change of the
    ''' template table is rejected.
    ''' </summary>
    Public Sub TemplateDeleteRows(ByVal dgv As DGVTemplates, ByVal RowsToDelete As List(Of DataGridViewRow))
        Dim myDGT As DGVTemplates = dgv
        myDGT.SelectNone()

        For Each dgr As DataGridViewRow In RowsToDelete
            dgr.Selected = True
        Next


        Dim lst As List(Of DataRow) = myDGT.GetSelectedRows()

        If (lst.Count = 0) Then
            CodeProject.Dialog.MsgBox.Show(myDGT.DGV, "Please select item(s) to delete")
        ElseIf (CodeProject.Dialog.MsgBox.Show(myDGT.DGV, "Are you sure you want to delete the selected item(s)?", "", System.Windows.Forms.MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes) Then
            Exit Sub
        End If


        Dim drtmp As DataRow
        Dim template_id As String
        Dim fn As String


        For Each dr As DataRow In lst

            For Each drtmp In mDataManager.DataTablePlayerInfo.Table.Rows
                template_id = mDataManager.DataTablePlayerInfo.GetData(drtmp, DTPlayerInfo.cIndex.loaded_layout, "")

                ' Every player row whose loaded_layout equals a deleted template's name gets
                ' layout_changed set to 'Y'. An empty loaded_layout never matches.
                If (template_id.Length AndAlso (template_id = mDataManager.DataTableTemplateInfo.GetData(dr, DTTemplateInfo.cIndex.template_name, ""))) Then
                    mDataManager.DataTablePlayerInfo.SetData(drtmp, DTPlayerInfo.cIndex.layout_changed, "Y"c)
                End If
            Next

            fn = mDataManager.DataTableTemplateInfo.GetData(dr, DTTemplateInfo.cIndex.template_base, "")
            ' A template_base starting with "<?xml" holds the layout inline rather than a file
            ' name, so there is no file to remove. Errors while deleting a file are ignored.
            If (Not fn.StartsWith("<?xml")) Then
                Try
                    If (IO.File.Exists(fn)) Then
                        IO.File.Delete(fn)
                    End If
                Catch ex As Exception
                End Try
            End If

        Next

        ' Rows are removed only after the player flags and files have been handled, because the
        ' loop above still reads each row's name and base.
        DGVEditor._DeleteSelectedRows(myDGT)
        Dim errMsg As String = ""
        If (Not myDGT.CCMDT.ApplyChangesToDB(errMsg)) Then

            CodeProject.Dialog.MsgBox.Show(myDGT.DGV, "Database error!" & errMsg)
            myDGT.CCMDT.Table.RejectChanges()
        Else
            UpdateMainView()
            RaiseEvent TemplateInfoTableChanged()

        End If

    End Sub

    ''' <summary>
    ''' Template editing, creation and copying are handed to the layout designer; LayoutUpdated is
    ''' the point where the view refreshes and the template event fires.
    ''' </summary>
    Public Sub TemplateEditRow(ByVal dr As DataRow)
        LayoutDesignerManager.Instance().EditLayout(dr)
    End Sub

    Public Sub LayoutUpdated()
        UpdateMainView()
        RaiseEvent TemplateInfoTableChanged()
    End Sub

    Public Sub TemplateNewRow()
        LayoutDesignerManager.Instance().NewLayout()
    End Sub


    Public Sub TemplateCopyRow(ByVal dr As DataRow)
        LayoutDesignerManager.Instance().CopyLayout(dr)
    End Sub

    ''' <summary>
    ''' Fixed values select SNMP v2c with the public community, 8000 ms send and receive timeouts
    ''' and no retries. Initialize is then called with both MIB folders, each using the OID prefix
    ''' set during load.
    ''' </summary>
    Private Sub InitializeMP400ACommander()
        Dim snmpLib As PlayerMP7XX.MP400ACommander.SNMPLib
        Dim snmp_version As Integer
        Dim o_tnet300 As String
        Dim p_tnet300 As String
        Dim pub_tnet300 As String
        Dim timeout As Integer
        Dim retries As Integer

        o_tnet300 = "tnet300"
        p_tnet300 = "SNMP_V3_PASSWORD"
        pub_tnet300 = "public"
        timeout = 8000
        retries = 0

        ' Zero converts to the SNMPLib enum member with value 0.
        snmpLib = 0
        snmp_version = 2
        mPC = New PlayerMP7XX.MP400ACommander(snmpLib)

        If (snmp_version = 2) Then
            mPC.SNMP.SetSNMPV2C(pub_tnet300)
            mPC.SNMP.ReceiveTimeOut = timeout
            mPC.SNMP.SendTimeOut = timeout
            mPC.SNMP.MaxRetries = retries
        ElseIf (snmp_version = 3) Then
            mPC.SNMP.SetSNMPV3(o_tnet300, p_tnet300)
            mPC.SNMP.ReceiveTimeOut = timeout
            mPC.SNMP.SendTimeOut = timeout
            mPC.SNMP.MaxRetries = retries
        End If

        Dim mibDir As String
        mibDir = Application.StartupPath & "\MIB700"
        mPC.Initialize(mibDir, AppConfiguration.OIDPrefix)
        mibDir = Application.StartupPath & "\MIB800"
        mPC.Initialize(mibDir, AppConfiguration.OIDPrefix)
    End Sub

    Private Sub PlayerSearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayerSearchToolStripMenuItem.Click
        RunPlayerSearch()
    End Sub

    Private Delegate Sub CloseMeForRealDelagate()
    ''' <summary>
    ''' Runs as the loader's close callback, possibly on another thread; it re-invokes on the UI
    ''' thread, and this Close is not cancelled because firstCloseAttempt is already False.
    ''' </summary>
    Private Sub CloseMeForReal()
        If (Me.InvokeRequired) Then
            Me.Invoke(New CloseMeForRealDelagate(AddressOf CloseMeForReal))
            Exit Sub
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the fixed placeholder for every MAC; GetGroupList uses the same text for players
    ''' without a name.
    ''' </summary>
    Public Shared Function MakePlayerNameFromMAC(ByVal MacAddr As String) As String
        Return ("<no label>")

    End Function

    ''' <summary>
    ''' Inserts a dash before every character at an even position after the first and uppercases.
    ''' Example: "0011aabbccdd" gives "00-11-AA-BB-CC-DD"; "abc" gives "AB-C"; an empty string gives
    ''' "".
    ''' </summary>
    Public Shared Function MakeFriendlyMAC(ByVal MacAddr As String) As String
        Dim mac As String = ""
        Dim i As Integer = 0

        For Each c In MacAddr
            If (i <> 0 AndAlso i Mod 2 = 0) Then
                mac &= "-"
            End If
            mac &= c
            i += 1
        Next

        Return (mac.ToUpper())
    End Function

    ''' <summary>
    ''' Passes the first selected player when there is one; with no selection the dialog keeps
    ''' whatever Player its default instance already holds.
    ''' </summary>
    Private Sub ButtonSetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetupToolStripMenuItem.Click
        Dim pList As List(Of PlayerObj)
        pList = m_UCPlayerTable.GetSelectedPlayers()
        If (pList.Count > 0) Then
            Dialog6ButtonCfg2.Player = pList(0)

        End If
        Dialog6ButtonCfg2.ShowDialog()
    End Sub


    ''' <summary>
    ''' IP-change warnings are shown and their rows refreshed even when the scan is cancelled. New
    ''' players are added until the limit is hit, existing MACs are skipped, the last one added is
    ''' selected, and the idle loop restarts in every non-cancelled case.
    ''' </summary>
    Private Sub RunPlayerSearch()
        Dim dr1 As DialogResult
        dr1 = DialogPlayerScan.ShowDialog
        Dim pdo As PlayerDataObj = PlayerDataObj.Instance()

        ' A nonzero Count counts as True here and at the other Count and Length tests below.
        If (DialogPlayerScan.UpdateWarningList.Count) Then
            Dim msg As String = ""
            For Each tmp As DialogPlayerScan.UpdatedPlayer In DialogPlayerScan.UpdateWarningList
                msg &= tmp.PlayerName & " : IP changed from " & tmp.oldIPAddress & " to " & tmp.newIPAddress & vbCrLf
                UpdateTreeViewNode(pdo.GetPlayerObj(tmp.MACAddress))
            Next
            MsgBox.Show(Me, msg)
        End If

        If (dr1 = Windows.Forms.DialogResult.Cancel) Then
            Exit Sub
        End If

        Dim selectMac As String = ""
        If (DialogPlayerScan.NewPlayerList.Count) Then


            For Each pt As DialogPlayerScan.ScannedPlayer In DialogPlayerScan.NewPlayerList
                If (PlayerLimitReached()) Then
                    Exit For
                End If

                Dim label As String = pt.PlayerName
                If (0 = label.Length) Then
                    label = MakePlayerNameFromMAC(pt.MACAddress)
                End If

                If (pdo.AddPlayer(pt.MACAddress, pt.IPAddress, label, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING)) Then
                    selectMac = pt.MACAddress

                End If
            Next
            If (selectMac.Length) Then
                PopulateTreeView()
                SelectTreeNode(selectMac)
            End If

        End If

        ReloadIdleStatusMonitor()
    End Sub

    ''' <summary>
    ''' A non-empty user override wins; otherwise the path is built under Program Files from the
    ''' MPlayerPath setting.
    ''' </summary>
    Public Shared Function MPlayerPath() As String

        Dim mplayepath As String

        If (My.Settings.UserMPlayerPath = "") Then
            mplayepath = MPlayerPathDefault()
        Else
            mplayepath = My.Settings.UserMPlayerPath
        End If

        Return (mplayepath)
    End Function

    Public Shared Function MPlayerPathDefault() As String
        Dim progpath As String = GetProgramDir()
        Dim mplayextern As String = My.Settings.MPlayerPath
        Return (progpath & "\" & mplayextern)
    End Function

    ''' <summary>
    ''' A 64-bit process (IntPtr.Size 8) or a 32-bit process on 64-bit Windows
    ''' (PROCESSOR_ARCHITEW6432 set) uses ProgramFiles(x86); only a 32-bit process on 32-bit Windows
    ''' uses ProgramFiles.
    ''' </summary>
    Public Shared Function GetProgramDir() As String
        Dim progfilesdir As String = ""

        If (IntPtr.Size = 8 OrElse Not [String].IsNullOrEmpty(Environment.GetEnvironmentVariable("PROCESSOR_ARCHITEW6432"))) Then
            progfilesdir = Environment.GetEnvironmentVariable("ProgramFiles(x86)")
        Else
            progfilesdir = Environment.GetEnvironmentVariable("ProgramFiles")
        End If

        Return (progfilesdir)
    End Function

    ''' <summary>
    ''' Storing the default path clears the override so the default keeps being computed; settings
    ''' are saved only when the stored value actually changes.
    ''' </summary>
    Public Shared Sub SetMPlayerPath(ByVal path As String)
        If (path = MPlayerPathDefault()) Then
            If (My.Settings.UserMPlayerPath <> "") Then
                My.Settings.UserMPlayerPath = ""
                My.Settings.Save()
            End If
        Else
            If (My.Settings.UserMPlayerPath <> path) Then
                My.Settings.UserMPlayerPath = path
                My.Settings.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same override rule as MPlayerPath, for the FFmpeg executable.
    ''' </summary>
    Public Shared Function FFmpegPath() As String


        If (My.Settings.UserFFmpegPath = "") Then
            Return (FFmpegPathDefault)
        Else
            Return (My.Settings.UserFFmpegPath)
        End If

    End Function

    Public Shared Function FFmpegPathDefault() As String
        Dim progpath As String = GetProgramDir()
        Dim ff As String = My.Settings.FFmpegPath
        Return (progpath & "\" & ff)

    End Function

    ''' <summary>
    ''' Same rule as SetMPlayerPath: the default clears the override, other paths replace it, and
    ''' saving happens only on change.
    ''' </summary>
    Public Shared Sub SetFFmpegPath(ByVal path As String)

        If (path = FFmpegPathDefault()) Then
            If (My.Settings.UserFFmpegPath <> "") Then
                My.Settings.UserFFmpegPath = ""
                My.Settings.Save()
            End If
        Else
            If (My.Settings.UserFFmpegPath <> path) Then
                My.Settings.UserFFmpegPath = path
                My.Settings.Save()
            End If

        End If
    End Sub


    Private Sub PerformDBUpgrade()

    End Sub

    ''' <summary>
    ''' Channel edits raise only ChannelInfoTableChanged; unlike playlists and schedules they do not
    ''' refresh the main view.
    ''' </summary>
    Public Sub ChannelDeleteRows(ByVal dgv As DGVChannels, ByVal lst As List(Of DataGridViewRow))
        Dim dg As New DialogChannelEditor(DataManager)
        If (dg.DeleteChannelRows(dgv, lst)) Then
            RaiseEvent ChannelInfoTableChanged()
        End If
    End Sub

    Public Sub ChannelEditRow(ByVal dr As DataRow)
        Dim dg As New DialogChannelEditor(DataManager, dr)
        If (dg.ShowDialog() = DialogResult.OK) Then
            RaiseEvent ChannelInfoTableChanged()
        End If

    End Sub

    Public Sub ChannelNewRow()
        Dim dg As New DialogChannelEditor(DataManager)
        If (dg.ShowDialog() = DialogResult.OK) Then
            RaiseEvent ChannelInfoTableChanged()
        End If
    End Sub


    ''' <summary>
    ''' Each view choice is saved first and then applied to the player table's columns.
    ''' </summary>
    Private Sub ViewPlayerNameOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewPlayerNameOnlyToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = PlayerObj.PlayerNameFormat.LABEL_ONLY
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

    Private Sub ViewPlayerNameAndIPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewPlayerNameAndIPToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = PlayerObj.PlayerNameFormat.LABEL_AND_IP
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

    Private Sub ViewIPAddressOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewIPAddressOnlyToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = PlayerObj.PlayerNameFormat.IP_ONLY
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

    Private Sub SetPlayerTimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetPlayerTimeToolStripMenuItem.Click
        Dim ip As String = ""

        If (m_UCPlayerMain.txtIPAddress.Text <> "...") Then
            ip = m_UCPlayerMain.txtIPAddress.Text
        End If

        DialogSetTime.RunDialog(ip)
    End Sub

    Private Sub BasicControlsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasicControlsToolStripMenuItem.Click
        Dim ip As String = ""

        If (m_UCPlayerMain.txtIPAddress.Text <> "...") Then
            ip = m_UCPlayerMain.txtIPAddress.Text
        End If

        DialogBasicControls.ShowBasicControlDialog(ip, DialogBasicControls.ControlSets.Basic)
    End Sub

    ''' <summary>
    ''' Ctrl+Alt+M opens the password dialog. On OK, the matching password turns maintenance mode on
    ''' and shows the CE7XX item; any other text turns it off. Both are saved. Cancel changes
    ''' nothing, and the key is marked handled either way.
    ''' </summary>
    Private Sub Main_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If ((e.KeyCode = Keys.M) AndAlso e.Control AndAlso e.Alt) Then
            If (DialogMaintenancePassword.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                If (DialogMaintenancePassword.tbPassword.Text = "MAINTENANCE_PASSWORD") Then
                    My.Settings.MaintenanceMode = True
                    My.Settings.Save()
                    SetDorsaTiaOnlyItems("65CE1")
                    CodeProject.Dialog.MsgBox.Show(Me, "Special Functions Enabled!")
                Else
                    My.Settings.MaintenanceMode = False
                    My.Settings.Save()
                    SetDorsaTiaOnlyItems("anything")
                    CodeProject.Dialog.MsgBox.Show(Me, "Special Functions Disabled")
                End If
            End If
            e.Handled = True
        Else
            e.Handled = False
        End If

    End Sub

    Public Function IsAutoIP() As Boolean
        Return (My.Settings.AutoDetect)
    End Function

    Public Function UserIP() As String
        Return (My.Settings.HTTPServerIP)
    End Function

    ''' <summary>
    ''' Setting is stored as an Integer and passed on to choose which player columns are shown.
    ''' </summary>
    Private Sub UpdateTreeViewMode()
        Dim pnt As Integer = My.Settings.PlayerNameFormat
        m_UCPlayerTable.ShowColumnsByPlayerObjFormat(pnt)
    End Sub

    ''' <summary>
    ''' All four marks are cleared first, so at most one is checked when the menu opens.
    ''' </summary>
    Private Sub ViewToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewToolStripMenuItem.DropDownOpening
        ViewPlayerNameAndIPToolStripMenuItem.Checked = False
        ViewPlayerNameOnlyToolStripMenuItem.Checked = False
        ViewIPAddressOnlyToolStripMenuItem.Checked = False
        PlayerNameIPandMACMenuItem.Checked = False

        ' Both MAC formats tick the same menu item, and clicking that item stores LABEL_IP_MAC.
        Select Case (My.Settings.PlayerNameFormat)
            Case PlayerObj.PlayerNameFormat.LABEL_AND_IP
                ViewPlayerNameAndIPToolStripMenuItem.Checked = True
            Case PlayerObj.PlayerNameFormat.LABEL_ONLY
                ViewPlayerNameOnlyToolStripMenuItem.Checked = True
            Case PlayerObj.PlayerNameFormat.IP_ONLY
                ViewIPAddressOnlyToolStripMenuItem.Checked = True
            Case PlayerObj.PlayerNameFormat.LABEL_IP_MAC
                PlayerNameIPandMACMenuItem.Checked = True
            Case PlayerObj.PlayerNameFormat.LABEL_AND_MAC
                PlayerNameIPandMACMenuItem.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Stores the enum as an Integer, matching how the other view handlers' values are read back.
    ''' </summary>
    Private Sub PlayerNameIPandMACMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayerNameIPandMACMenuItem.Click
        My.Settings.PlayerNameFormat = CInt(PlayerObj.PlayerNameFormat.LABEL_IP_MAC)
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub


    Private Sub VelvovanPCTestToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim s As String
        s = NetworkUtils.ShowNetworkInterfaces()
        Dim s1 As String
        s1 = vbCrLf & "**************************" & vbCrLf & "IP and MASKS" & vbCrLf
        Dim ips As List(Of NetworkUtils.IPandMask) = NetworkUtils.GetIPsAndMasks()
        For Each curr As NetworkUtils.IPandMask In ips
            s1 &= curr.IP.ToString() & ", " & curr.Mask.ToString() & vbCrLf
        Next

        Dim cr As String = ""

        Dim test As System.Net.IPAddress = System.Net.IPAddress.Parse("172.18.0.121")
        Dim prim As System.Net.IPAddress = System.Net.IPAddress.Parse("172.18.0.150")
        Dim mask As System.Net.IPAddress = System.Net.IPAddress.Parse("255.255.255.0")
        cr = NetworkUtils.CompareSubnet(test, prim, mask).ToString()

        DialogLongMessage.SetTitleAndMessage("TEST", s & s1 & " " & cr)
        DialogLongMessage.ShowDialog()
    End Sub


    ''' <summary>
    ''' Lets other windows add images through the image panel, with their own window as owner.
    ''' </summary>
    Public Sub AddImage(ByVal owner As IWin32Window)
        m_UCImagePanel.ExternalImageAddFiles(owner)

    End Sub

    Private Sub CheckForUpdatesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        DialogCheckForUpdates.ShowDialog()
    End Sub

    Private Sub FirmwareUpgradeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirmwareUpgradeToolStripMenuItem.Click
        DialogFirmwareUpgrade.PresetSelectedPlayer(Me.ActiveMACAddress)
        DialogFirmwareUpgrade.ShowDialog()
    End Sub

    Private Sub FormatFlashCardToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatFlashCardToolStripMenuItem.Click
    End Sub

    Private Sub LoadApplicationToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadApplicationToolStripMenuItem1.Click
        Dim ip As String = ""

        If (m_UCPlayerMain.txtIPAddress.Text <> "...") Then
            ip = m_UCPlayerMain.txtIPAddress.Text
        End If

        DialogLoadXAPP.RunDialog(ip)
    End Sub

    Private Sub IdentifyScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IdentifyScreenToolStripMenuItem.Click
        DialogInfoScreen.PresetSelectedPlayer(Me.ActiveMACAddress)
        DialogInfoScreen.ShowDialog()
    End Sub

    Private Delegate Sub CheckUpdateCompleteDelegate(ByVal r As CLAppUpdate.UpdateChecker.UpdateResult)

    ''' <summary>
    ''' The checker reports on its own thread, so the call is re-invoked on the UI thread. Errors
    ''' are ignored; an available update asks first and opens the update dialog only on OK.
    ''' </summary>
    Public Sub CheckUpdateComplete(ByVal r As CLAppUpdate.UpdateChecker.UpdateResult)
        If (Me.InvokeRequired) Then
            Me.Invoke(New CheckUpdateCompleteDelegate(AddressOf CheckUpdateComplete), r)
            Exit Sub
        End If

        If (Not r.gotError) Then
            Dim vv As String = Application.ProductVersion
            vv = vv.Replace(".", "")

            If (r.updateObj.update_available) Then
                If (MsgBox.Show(Me, "Update available! Click OK to get update info.", "", System.Windows.Forms.MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK) Then
                    DialogCheckForUpdates.ShowDialog()
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' The limit is checked only after the dialog returns OK. A MAC already known is reported and
    ''' not added; a successful add shows a message, rebuilds the table, selects the new player and
    ''' restarts the idle loop.
    ''' </summary>
    Private Sub AddPlayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPlayerToolStripMenuItem.Click
        Dim dlgres As DialogResult
        dlgres = DialogAddPlayer.ShowDialog()
        Dim add As String = ""
        Dim label As String = ""
        If (dlgres = Windows.Forms.DialogResult.OK) Then
            If PlayerLimitReached() Then
                Exit Sub
            End If

            Dim pdo As PlayerDataObj = PlayerDataObj.Instance()
            label = MakePlayerNameFromMAC(DialogAddPlayer.MACAddress)

            Dim p As PlayerObj = pdo.GetPlayerObj(DialogAddPlayer.MACAddress)
            If (p.MACAddress.Length()) Then
                MsgBox.Show(Me, "Player already exists " & p.PlayerName)
                Exit Sub
            End If

            If (pdo.AddPlayer(DialogAddPlayer.MACAddress, DialogAddPlayer.IPAddress, label, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING)) Then
                add = DialogAddPlayer.MACAddress
            End If
        End If

        If (add.Length) Then
            MsgBox.Show(Me, "Successfully added player " & label)

            PopulateTreeView()
            SelectTreeNode(add)
            ReloadIdleStatusMonitor()
        End If
    End Sub


    Private Sub WebLoaderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebLoaderToolStripMenuItem.Click
    End Sub


    ''' <summary>
    ''' Packs the VistaDB file in place, with a backup when requested; any exception is swallowed so
    ''' startup continues with the unpacked file.
    ''' </summary>
    Private Sub PackDatabase(ByVal DBPath As String, ByVal backup As Boolean)
        Try
            VistaDB.DDA.VistaDBEngine.Connections.OpenDDA().PackDatabase(DBPath, Nothing, backup, Nothing)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The dialog is preset from the UseOldServer setting; on OK the setting and the loader's
    ''' g_altmode are updated together and saved.
    ''' </summary>
    Private Sub TESTServerTypeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TESTServerTypeToolStripMenuItem.Click
        If (My.Settings.UseOldServer) Then
            DialogServerType.rbUseOld.Checked = True
        Else
            DialogServerType.rbUseNew.Checked = True
        End If

        If (DialogServerType.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            If (DialogServerType.rbUseNew.Checked) Then
                My.Settings.UseOldServer = False
                Me.TNETLoader.g_altmode = False
            Else
                My.Settings.UseOldServer = True
                Me.TNETLoader.g_altmode = True
            End If
            My.Settings.Save()
        End If
    End Sub

    Private Sub ToolStripBtnMusic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnMusic.Click
        PanelSwitcher(m_UCMusicPanel)
    End Sub

    ''' <summary>
    ''' Requires exactly one selected player and passes both update-file settings so the dialog can
    ''' use the one that fits the player.
    ''' </summary>
    Private Sub UpdatePlayerManagerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdatePlayerManagerToolStripMenuItem.Click
        Dim pl As List(Of PlayerObj) = m_UCPlayerTable.GetSelectedPlayers()

        If (pl.Count <> 1) Then
            MsgBox.Show(Me, "Please select one player", "", System.Windows.Forms.MessageBoxButtons.OK)
            Exit Sub
        End If

        DialogUpdateManager.RunDialog(pl.Item(0), DialogUpdateManager.UpdateType.ut_xapp_manager, My.Settings.XappManagerUpdateFile, My.Settings.MP800XappManagerUpdateFile)
    End Sub

    Private Sub UpdatePlayerFirmwareToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdatePlayerFirmwareToolStripMenuItem.Click
        Dim pl As List(Of PlayerObj) = m_UCPlayerTable.GetSelectedPlayers()

        If (pl.Count <> 1) Then
            MsgBox.Show(Me, "Please select one player", "", System.Windows.Forms.MessageBoxButtons.OK)
            Exit Sub
        End If

        DialogUpdateManager.RunDialog(pl.Item(0), DialogUpdateManager.UpdateType.ut_firmware, My.Settings.FirmwareUpdateFile, My.Settings.MP800FirmwareUpdateFile)
    End Sub

    Private Sub TunerControlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TunerControlToolStripMenuItem.Click
        Dim ip As String = ""

        If (m_UCPlayerMain.txtIPAddress.Text <> "...") Then
            ip = m_UCPlayerMain.txtIPAddress.Text
        End If
        DialogTunerSettings.RunDialog(ip)
    End Sub

    Private Sub CE7XXApplicationManagerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CE7XXApplicationManagerToolStripMenuItem.Click
        Dim ip As String = ""

        If (m_UCPlayerMain.txtIPAddress.Text <> "...") Then
            ip = m_UCPlayerMain.txtIPAddress.Text
        End If

        DialogCE7XXApps.RunDialog(Me, ip)
    End Sub

    Private Sub FileUploaderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileUploaderToolStripMenuItem.Click
        Dim ip As String = ""

        If (m_UCPlayerMain.txtIPAddress.Text <> "...") Then
            ip = m_UCPlayerMain.txtIPAddress.Text
        End If

        DialogFileUploader.RunDialog(Me, ip)
    End Sub

    Private Sub ToolStripBtnSchedules2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnSchedules2.Click
        PanelSwitcher(m_UCSchedulePanel2)
    End Sub

    ''' <summary>
    ''' Schedule methods follow the playlist pattern: the editor does the work and the refresh and
    ''' event happen only on success.
    ''' </summary>
    Public Sub Schedule2DeleteRows(ByVal dgv As DGVSchedules2, ByVal lst As List(Of DataGridViewRow))
        Dim dg As New DialogScheduleEditor2(DataManager)
        If (dg.DeleteSchedRows(dgv, lst)) Then
            UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If
    End Sub

    Public Sub Schedule2EditRow(ByVal dr As DataRow)
        Dim dg As New DialogScheduleEditor2(DataManager, dr)
        If (dg.ShowDialog() = DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If
    End Sub

    Public Sub Schedule2NewRow()
        Dim dg As New DialogScheduleEditor2(DataManager)
        If (dg.ShowDialog() = DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If
    End Sub

    Public Sub Schedule2CopyRow(ByVal dr As DataRow)
        If (DialogScheduleEditor2.ShowMakeCopy(DataManager, dr) = DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If
    End Sub

    ''' <summary>
    ''' Each old schedule whose data deserializes is converted, stored as a new row with the same
    ''' name and description, and written at once; a failed add is skipped. The old row is deleted
    ''' either way, and rows that fail to deserialize stay. Delete marks rows rather than removing
    ''' them, so the For Each over Rows continues; the final write removes them.
    ''' </summary>
    Private Sub ConvertOldSchedulesToSchedules2()
        Dim dt As DTScheduleInfo = Me.DataManager.DataTableScheduleInfo
        Dim dt2 As DTScheduleInfo2 = Me.DataManager.DataTableScheduleInfo2

        Dim err As String = ""


        For Each dr As DataRow In dt.Table.Rows

            Dim wlProj As WebLoaderProject = WebLoaderProject.DeSerialize(dt.GetData(dr, DTScheduleInfo.cIndex.schedule_data, ""))
            If (Not IsNothing(wlProj)) Then
                Dim wlProj2 As WebLoaderProject2
                wlProj2 = WebLoaderProject2.ConvertFromObsoleteWebLoaderProject(wlProj)

                Dim dr2 As DataRow = dt2.Table.NewRow()
                dr2(DTScheduleInfo2.cIndex.schedule_name) = dt.GetData(dr, DTScheduleInfo.cIndex.schedule_name, "")
                dr2(DTScheduleInfo2.cIndex.description) = dt.GetData(dr, DTScheduleInfo.cIndex.description, "")

                dr2(DTScheduleInfo2.cIndex.schedule_data) = wlProj2.Serialize()
                Try
                    'Its safe to add the row here because there is no masterid for schedules
                    dt2.Table.Rows.Add(dr2)
                    dt2.ApplyChangesToDB(err)

                Catch ex As Exception
                    'Just skip it
                End Try

                'Either way we try to delete the row from the old table
                dr.Delete()
            End If

        Next

        Try
            dt.ApplyChangesToDB(err)
        Catch ex As Exception
            'Not a problem if rows can't be deleted from the old table
        End Try

    End Sub

    Private Sub PlayersToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlayersToolStripMenuItem.DropDownOpening

    End Sub

    ''' <summary>
    ''' Every selection change in the table recomputes the main view and hot player.
    ''' </summary>
    Private Sub PlayerTable_SelectionChanged(ByVal sender As UCPlayerTable)
        UpdateMainView()
    End Sub

    Private Sub PlayerTable_DeletePlayerRequested(ByVal sender As UCPlayerTable, ByVal pList As List(Of PlayerObj))
        DeletePlayer(pList)
    End Sub

    ''' <summary>
    ''' The player argument is ignored; EditPlayer reads the table's current selection.
    ''' </summary>
    Private Sub PlayerTable_EditPlayer(ByVal sender As UCPlayerTable, ByVal player As PlayerObj)
        EditPlayer()
    End Sub

    ''' <summary>
    ''' Existing group names come from column 0 of the group-info table. A name not in that list
    ''' creates a group-info row first. Each player then gets a pair row unless Find with the
    ''' {group, MAC} key already has one. The table control is updated only when the player list is
    ''' non-empty.
    ''' </summary>
    Private Sub DoAddPlayersToGroup(ByVal pList As List(Of PlayerObj))
        Dim errMsg As String = ""
        Dim dt As DTGroupInfo = mDataManager.DataTableGroupInfo
        Dim existingList As New List(Of String)
        Dim dr As DataRow
        For Each dr In dt.Table.Rows
            existingList.Add(dr.Item(0))
        Next
        Dim gname As String = ""
        If (Windows.Forms.DialogResult.OK = DialogGroupPick.RunDialog(existingList, gname)) Then
            Dim isNewGroup As Boolean = False

            If (Not existingList.Contains(gname)) Then
                dr = dt.Table.NewRow()
                dt.SetData(dr, DTGroupInfo.cIndex.group_name, gname)
                dt.SetData(dr, DTGroupInfo.cIndex.description, "")
                Try
                    dt.Table.Rows.Add(dr)
                    dt.ApplyChangesToDB(errMsg)
                Catch ex As Exception
                    JWMsgBox.ShowMsgBox(Me, "Database error creating new group!")
                    Exit Sub
                End Try
                isNewGroup = True

            End If

            If (pList.Count) Then
                Dim groupsTable As DTGroups = mDataManager.DataTableGroups

                For Each p As PlayerObj In pList

                    Dim dr2 As DataRow = groupsTable.Table.Rows.Find(New String() {gname, p.MACAddress})
                    If (IsNothing(dr2)) Then
                        dr2 = groupsTable.Table.NewRow()
                        groupsTable.SetData(dr2, DTGroups.cIndex.GROUP_NAME, gname)
                        groupsTable.SetData(dr2, DTGroups.cIndex.player_id, p.MACAddress)
                        Try
                            groupsTable.Table.Rows.Add(dr2)
                            groupsTable.ApplyChangesToDB(errMsg)
                        Catch ex As Exception
                            JWMsgBox.ShowMsgBox(Me, "Database error adding players to group!")
                            Exit Sub
                        End Try
                    End If
                Next
                ' A new group is added to the table control with its players; for an existing
                ' group only the players are added.
                If (isNewGroup) Then
                    m_UCPlayerTable.AddGroup(gname, pList)
                Else
                    m_UCPlayerTable.AddPlayersToGroup(gname, pList)
                End If
            End If
        End If

    End Sub


    Private Sub PlayerTable_AddPlayerToGroupRequested(ByVal sender As UCPlayerTable, ByVal pList As List(Of PlayerObj))

        DoAddPlayersToGroup(pList)

    End Sub

    ''' <summary>
    ''' Deletes pair rows whose column 1 equals a player's MAC (exact, case-sensitive), either
    ''' across all groups or within the rows matched by the filter built from groupName. After a
    ''' successful write the table control is updated the same way; on a write exception False is
    ''' returned and the control is left unchanged.
    ''' </summary>
    Private Function DoRemovePlayerFromGroup(ByVal pList As List(Of PlayerObj), ByVal groupName As String, ByVal allGroups As Boolean) As Boolean

        Dim dtGroup As DTGroups = mDataManager.DataTableGroups
        Dim errMsg As String = ""
        Dim plystrs As New List(Of String)

        If (allGroups) Then
            For Each dr As DataRow In mDataManager.DataTableGroups.Table.Rows
                For Each p As PlayerObj In pList
                    If (0 = String.Compare(dr.Item(1), p.MACAddress)) Then
                        dr.Delete()
                        Exit For
                    End If
                Next
            Next

            Try
                dtGroup.ApplyChangesToDB(errMsg)
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Me, "Error removing players!")
                Return False
            End Try

            For Each p As PlayerObj In pList
                plystrs.Add(p.MACAddress)
            Next
            m_UCPlayerTable.RemovePlayersFromAllGroups(plystrs)

        Else
            Dim qstr As String
            Dim cidx As DTGroups.cIndex
            qstr = String.Format("[{0}]='{1}'", cidx.ToString(), Util.EscapeFilterValue(groupName, True))
            Dim drList() As DataRow = dtGroup.Table.Select(qstr)
            For Each dr As DataRow In drList
                For Each p As PlayerObj In pList
                    If (0 = String.Compare(dr.Item(1), p.MACAddress)) Then
                        dr.Delete()
                        Exit For
                    End If
                Next
            Next
            Try
                dtGroup.ApplyChangesToDB(errMsg)
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Me, "Error removing players!")
                Return (False)
            End Try

            For Each p As PlayerObj In pList
                plystrs.Add(p.MACAddress)
            Next
            m_UCPlayerTable.RemovePlayersFromGroup(groupName, plystrs)

        End If

        Return (True)
    End Function

    Private Sub PlayerTable_RemovePlayerFromGroupRequest(ByVal sender As UCPlayerTable, ByVal groupName As String, ByVal pList As List(Of PlayerObj))
        If (Windows.Forms.DialogResult.Yes = JWMsgBox.ShowQuestionBox(Me, "Remove player(s) from group?", "Yes", "No")) Then
            DoRemovePlayerFromGroup(pList, groupName, False)
        End If
    End Sub

    ''' <summary>
    ''' After confirmation the group's pair rows are deleted and written first, collecting their
    ''' MACs. Then the group-info row is deleted; if that write fails the group stays, and the table
    ''' control only drops its players. Otherwise the whole group is removed from the control.
    ''' </summary>
    Public Sub PlayerTable_DeleteGroupRequest(ByVal sender As UCPlayerTable, ByVal groupName As String)
        If (Windows.Forms.DialogResult.Yes = JWMsgBox.ShowQuestionBox(Me, "Delete group?", "Yes", "No")) Then
            Dim dg As DTGroups = mDataManager.DataTableGroups
            Dim errMsg As String = ""
            Dim qstr As String = String.Format("[{0}]='{1}'", DTGroups.cIndex.GROUP_NAME.ToString(), Util.EscapeFilterValue(groupName, True))

            Dim drlist() As DataRow = dg.Table.Select(qstr)
            Dim plystrs As New List(Of String)

            For Each dr As DataRow In drlist
                plystrs.Add(dr.Item(DTGroups.cIndex.player_id))
                dr.Delete()
            Next
            Try
                dg.ApplyChangesToDB(errMsg)
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Me, "Failed to delete players from group!")
                Return
            End Try

            Dim dginfo As DTGroupInfo = mDataManager.DataTableGroupInfo
            Dim dr2 As DataRow = dginfo.Table.Rows.Find(groupName)
            If Not IsNothing(dr2) Then
                dr2.Delete()
                Try
                    dginfo.ApplyChangesToDB(errMsg)
                Catch ex As Exception
                    JWMsgBox.ShowMsgBox(Me, "Failed to delete group!")
                    m_UCPlayerTable.RemovePlayersFromGroup(groupName, plystrs)
                    Exit Sub
                End Try
            End If

            m_UCPlayerTable.RemoveGroup(groupName)
        End If
    End Sub

    ''' <summary>
    ''' Reads all group names and the current description, then lets the dialog edit name and
    ''' description. If the edited name is found in group-info, only the description is written.
    ''' Otherwise it is a rename: the group-info row is renamed, then column 0 of every pair row of
    ''' the old name is updated, each step written before the next, and the control is renamed last.
    ''' </summary>
    Public Sub PlayerTable_EditGroupRequest(ByVal sender As UCPlayerTable, ByVal originalGroupName As String)
        Dim errMsg As String = ""
        Dim groupName As String = originalGroupName
        Dim desc As String = ""

        Dim dtgi As DTGroupInfo = mDataManager.DataTableGroupInfo,
            gname As String,
            dr As DataRow,
            drx As DataRow


        Dim currList As New List(Of String)

        For Each dr In dtgi.Table.Rows
            gname = dr.Item(0)
            currList.Add(gname)
        Next

        drx = dtgi.Table.Rows.Find(originalGroupName)

        If Not IsNothing(drx) Then
            desc = drx.Item(1)
        End If

        If (Windows.Forms.DialogResult.OK = DialogNewGroup.RunDialog(currList, groupName, desc, False)) Then
            dr = dtgi.Table.Rows.Find(groupName)
            If Not IsNothing(dr) Then
                dtgi.SetData(dr, DTGroupInfo.cIndex.description, desc)
                Try
                    dtgi.ApplyChangesToDB(errMsg)
                Catch ex As Exception
                    JWMsgBox.ShowMsgBox(Me, "Database error writing description")
                End Try
            Else
                'Name changed
                dr = dtgi.Table.Rows.Find(originalGroupName)
                If Not (IsNothing(dr)) Then

                    dtgi.SetData(dr, DTGroupInfo.cIndex.group_name, groupName)
                    dtgi.SetData(dr, DTGroupInfo.cIndex.description, desc)
                    Try
                        dtgi.ApplyChangesToDB(errMsg)
                    Catch ex As Exception
                        JWMsgBox.ShowMsgBox(Me, "Database error updating group!")
                        Exit Sub
                    End Try

                    Dim dtg As DTGroups = mDataManager.DataTableGroups
                    Dim qstr As String
                    qstr = String.Format("[{0}]='{1}'", DTGroups.cIndex.GROUP_NAME.ToString(), Util.EscapeFilterValue(originalGroupName, True))
                    Dim drlist() As DataRow = dtg.Table.Select(qstr)
                    For Each dr In drlist
                        dr.Item(0) = groupName
                    Next

                    Try
                        dtg.ApplyChangesToDB(errMsg)
                    Catch ex As Exception
                        JWMsgBox.ShowMsgBox(Me, "Database error renaming group!")
                        Exit Sub
                    End Try

                    m_UCPlayerTable.RenameGroup(originalGroupName, groupName)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Produces, for each group-info row, one group entry with its column 1 description followed by
    ''' one entry per pair row whose MAC resolves to a known player; pair rows for unknown MACs are
    ''' skipped, and players without a name get the placeholder label.
    ''' </summary>
    Private Function GetGroupList() As List(Of PlayerDGVObj)

        Dim dtginfo As DTGroupInfo = mDataManager.DataTableGroupInfo
        Dim dtg As DTGroups = mDataManager.DataTableGroups
        Dim retlist As New List(Of PlayerDGVObj)
        For Each dr As DataRow In dtginfo.Table.Rows
            Dim gname As String = dr.Item(0)
            retlist.Add(PlayerDGVObj.CreateGroup(gname, dr.Item(1)))
            Dim drlist() As DataRow = dtg.Table.Select(String.Format("[{0}]='{1}'", DTGroupInfo.cIndex.group_name.ToString, Util.EscapeFilterValue(gname, True)))
            For Each drr As DataRow In drlist
                Dim p As PlayerObj = PlayerDataObj.Instance().GetPlayerObj(drr.Item(1))
                Dim label As String = "<no label>"
                If (Not IsNothing(p) AndAlso p.MACAddress <> String.Empty) Then
                    If (p.PlayerName <> String.Empty) Then
                        label = p.PlayerName
                    End If
                    retlist.Add(PlayerDGVObj.CreateGroupedPlayer(gname, PlayerDGVObj.ItemTypes.P_NORMAL, label, p.MACAddress, p.IPAddress))
                End If

            Next
        Next

        Return (retlist)
    End Function

    ''' <summary>
    ''' Menu delete works on the table's current selection; an empty selection only shows a prompt.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem1.Click
        Dim pList As List(Of PlayerObj) = m_UCPlayerTable.GetSelectedPlayers()
        DeletePlayer(pList)
    End Sub

    ''' <summary>
    ''' Menu path requires a non-empty selection first; the table's own request goes straight to
    ''' DoAddPlayersToGroup.
    ''' </summary>
    Private Sub AddPlayersToGroupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPlayersToGroupToolStripMenuItem.Click
        Dim pList As List(Of PlayerObj) = m_UCPlayerTable.GetSelectedPlayers()
        If (pList.Count = 0) Then
            JWMsgBox.ShowMsgBox(Me, "Add Players To Group", "Please select one or more players")
            Exit Sub
        End If

        DoAddPlayersToGroup(pList)

    End Sub

    ''' <summary>
    ''' Names already shown in the player table are passed to the dialog. A group-info row is
    ''' created from the result and, once written, the group is added to the control with no
    ''' players.
    ''' </summary>
    Private Sub CreateGroupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateGroupToolStripMenuItem.Click
        Dim gname As String, desc As String
        Dim errMsg As String = ""
        Dim dt As DTGroupInfo = mDataManager.DataTableGroupInfo
        Dim currList As List(Of String) = m_UCPlayerTable.GetGroupNameList()
        gname = ""
        desc = ""
        Dim descEditable As Boolean = True
        If (Windows.Forms.DialogResult.OK = DialogNewGroup.RunDialog(currList, gname, desc, descEditable)) Then
            Dim dr As DataRow = dt.Table.NewRow()
            dt.SetData(dr, DTGroupInfo.cIndex.group_name, gname)
            dt.SetData(dr, DTGroupInfo.cIndex.description, desc)
            Try
                dt.Table.Rows.Add(dr)
                dt.ApplyChangesToDB(errMsg)
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Me, "Database error creating new group!")
                Exit Sub
            End Try

            m_UCPlayerTable.AddGroup(gname, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Same "..." placeholder rule as the other player dialogs, opening the MP800 video option set.
    ''' </summary>
    Private Sub MP800VideoOptsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MP800VideoOptsToolStripMenuItem.Click
        Dim ip As String = ""

        If (m_UCPlayerMain.txtIPAddress.Text <> "...") Then
            ip = m_UCPlayerMain.txtIPAddress.Text
        End If
        DialogBasicControls.ShowBasicControlDialog(ip, DialogBasicControls.ControlSets.MP800_Video_Options)
    End Sub
End Class
