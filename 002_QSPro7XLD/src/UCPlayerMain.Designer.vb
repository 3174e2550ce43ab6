<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCPlayerMain
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCPlayerMain))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("video playing", 13)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("no video", 18)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("no communication", 11)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.UcPlayerTable1 = New QSPro7X_LD.UCPlayerTable()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnClearSearch = New System.Windows.Forms.Button()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.tbPlayerFilter = New System.Windows.Forms.TextBox()
        Me.PanelLegend = New System.Windows.Forms.Panel()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblLayoutOutofDate = New System.Windows.Forms.Label()
        Me.lblPlaylistOutofDate = New System.Windows.Forms.Label()
        Me.lblLayoutOutofDateImage = New System.Windows.Forms.Label()
        Me.lblPlaylistOutofDateImage = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblCurrentVideo = New System.Windows.Forms.Label()
        Me.lblCurrentTemplate = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblLoadedLayout = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblLoadedPlaylist = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lboxLastLoadedPlayList = New System.Windows.Forms.ListBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnPickLayout = New System.Windows.Forms.Button()
        Me.btnPublishPLandLayout = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lbPlayList = New System.Windows.Forms.ListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pnlLayoutPreview = New System.Windows.Forms.Panel()
        Me.cboxTemplate = New System.Windows.Forms.ComboBox()
        Me.btnPlayerStatus = New System.Windows.Forms.Button()
        Me.btnLoadPlayer = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.lblPlaylist = New System.Windows.Forms.Label()
        Me.cboxPlaylist = New System.Windows.Forms.ComboBox()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnStopScheduler = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblCurrentScheduleLayout = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblCurrentSchedule = New System.Windows.Forms.Label()
        Me.lblCurrentSchedulePL = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btnPublish = New System.Windows.Forms.Button()
        Me.btnLoadedSchedule = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cbSchedules = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblLoadedSchedule = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtIPAddress = New System.Windows.Forms.Label()
        Me.txtPlayerName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelLegend.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.SplitContainer1.Panel1.Controls.Add(Me.UcPlayerTable1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelLegend)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtIPAddress)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtPlayerName)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Size = New System.Drawing.Size(955, 572)
        Me.SplitContainer1.SplitterDistance = 413
        Me.SplitContainer1.TabIndex = 0
        '
        'UcPlayerTable1
        '
        Me.UcPlayerTable1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcPlayerTable1.GroupMode = True
        Me.UcPlayerTable1.Location = New System.Drawing.Point(0, 5)
        Me.UcPlayerTable1.Name = "UcPlayerTable1"
        Me.UcPlayerTable1.SinglePlayerDelete = False
        Me.UcPlayerTable1.Size = New System.Drawing.Size(411, 463)
        Me.UcPlayerTable1.TabIndex = 3
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.btnClearSearch)
        Me.Panel1.Controls.Add(Me.PictureBox4)
        Me.Panel1.Controls.Add(Me.tbPlayerFilter)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 468)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(411, 31)
        Me.Panel1.TabIndex = 5
        '
        'btnClearSearch
        '
        Me.btnClearSearch.Location = New System.Drawing.Point(238, 5)
        Me.btnClearSearch.Name = "btnClearSearch"
        Me.btnClearSearch.Size = New System.Drawing.Size(20, 20)
        Me.btnClearSearch.TabIndex = 5
        Me.btnClearSearch.Text = "X"
        Me.ToolTip1.SetToolTip(Me.btnClearSearch, "Clear search and show all players.")
        Me.btnClearSearch.UseVisualStyleBackColor = True
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.InitialImage = Nothing
        Me.PictureBox4.Location = New System.Drawing.Point(6, 8)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(21, 15)
        Me.PictureBox4.TabIndex = 6
        Me.PictureBox4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox4, "Player search.  Show only players containing matching text.")
        '
        'tbPlayerFilter
        '
        Me.tbPlayerFilter.Location = New System.Drawing.Point(30, 5)
        Me.tbPlayerFilter.Name = "tbPlayerFilter"
        Me.tbPlayerFilter.Size = New System.Drawing.Size(202, 20)
        Me.tbPlayerFilter.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.tbPlayerFilter, "Show only players matching this text.")
        '
        'PanelLegend
        '
        Me.PanelLegend.BackColor = System.Drawing.Color.Gainsboro
        Me.PanelLegend.Controls.Add(Me.ListView1)
        Me.PanelLegend.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelLegend.Location = New System.Drawing.Point(0, 499)
        Me.PanelLegend.Name = "PanelLegend"
        Me.PanelLegend.Size = New System.Drawing.Size(411, 71)
        Me.PanelLegend.TabIndex = 6
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.Gainsboro
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        ListViewItem1.IndentCount = 23
        ListViewItem1.ToolTipText = "Player is online and playing"
        ListViewItem2.ToolTipText = "Player is online, but is not playing a video or layout."
        ListViewItem3.ToolTipText = "The player is offline. Player likely has lost network connectivity."
        Me.ListView1.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3})
        Me.ListView1.LabelWrap = False
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(3, 9)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Scrollable = False
        Me.ListView1.ShowItemToolTips = True
        Me.ListView1.Size = New System.Drawing.Size(261, 56)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 1
        Me.ListView1.TabStop = False
        Me.ListView1.TileSize = New System.Drawing.Size(128, 24)
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Tile
        '
        'ImageList1
        '
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images0"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images1"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images2"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images3"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images4"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images5"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images6"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images7"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images8"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images9"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images10"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images11"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images12"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images13"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images14"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images15"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images16"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images17"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images18"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images19"), System.Drawing.Image))
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "BD14691_.GIF")
        Me.ImageList1.Images.SetKeyName(1, "Folderclosed.gif")
        Me.ImageList1.Images.SetKeyName(2, "Folderopen.gif")
        Me.ImageList1.Images.SetKeyName(3, "warn16_1.gif")
        Me.ImageList1.Images.SetKeyName(4, "blck16_1.gif")
        Me.ImageList1.Images.SetKeyName(5, "alrt16_1.gif")
        Me.ImageList1.Images.SetKeyName(6, "blck16_1.gif")
        Me.ImageList1.Images.SetKeyName(7, "close12_1.gif")
        Me.ImageList1.Images.SetKeyName(8, "hlp16_1.gif")
        Me.ImageList1.Images.SetKeyName(9, "info16_1.gif")
        Me.ImageList1.Images.SetKeyName(10, "tip16_1.gif")
        Me.ImageList1.Images.SetKeyName(11, "no_comm_Icon_Sam.gif")
        Me.ImageList1.Images.SetKeyName(12, "error.gif")
        Me.ImageList1.Images.SetKeyName(13, "video_playing_Icon.gif")
        Me.ImageList1.Images.SetKeyName(14, "BlankSmall.png")
        Me.ImageList1.Images.SetKeyName(15, "Button_Convert.gif")
        Me.ImageList1.Images.SetKeyName(16, "alert.gif")
        Me.ImageList1.Images.SetKeyName(17, "warning.gif")
        Me.ImageList1.Images.SetKeyName(18, "no_video_playing_Icon.gif")
        Me.ImageList1.Images.SetKeyName(19, "no_comm_Icon.gif")
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(27, 64)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(484, 482)
        Me.TabControl1.TabIndex = 27
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblLayoutOutofDate)
        Me.TabPage1.Controls.Add(Me.lblPlaylistOutofDate)
        Me.TabPage1.Controls.Add(Me.lblLayoutOutofDateImage)
        Me.TabPage1.Controls.Add(Me.lblPlaylistOutofDateImage)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.lblLoadedLayout)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.lblLoadedPlaylist)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.lboxLastLoadedPlayList)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(476, 456)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Player Status"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblLayoutOutofDate
        '
        Me.lblLayoutOutofDate.AutoSize = True
        Me.lblLayoutOutofDate.Location = New System.Drawing.Point(140, 178)
        Me.lblLayoutOutofDate.Name = "lblLayoutOutofDate"
        Me.lblLayoutOutofDate.Size = New System.Drawing.Size(217, 13)
        Me.lblLayoutOutofDate.TabIndex = 33
        Me.lblLayoutOutofDate.Text = "Layout has changed, reload may be required"
        '
        'lblPlaylistOutofDate
        '
        Me.lblPlaylistOutofDate.AutoSize = True
        Me.lblPlaylistOutofDate.Location = New System.Drawing.Point(139, 131)
        Me.lblPlaylistOutofDate.Name = "lblPlaylistOutofDate"
        Me.lblPlaylistOutofDate.Size = New System.Drawing.Size(217, 13)
        Me.lblPlaylistOutofDate.TabIndex = 32
        Me.lblPlaylistOutofDate.Text = "Playlist has changed, reload may be required"
        '
        'lblLayoutOutofDateImage
        '
        Me.lblLayoutOutofDateImage.AutoSize = True
        Me.lblLayoutOutofDateImage.Image = CType(resources.GetObject("lblLayoutOutofDateImage.Image"), System.Drawing.Image)
        Me.lblLayoutOutofDateImage.Location = New System.Drawing.Point(113, 173)
        Me.lblLayoutOutofDateImage.MinimumSize = New System.Drawing.Size(20, 20)
        Me.lblLayoutOutofDateImage.Name = "lblLayoutOutofDateImage"
        Me.lblLayoutOutofDateImage.Size = New System.Drawing.Size(20, 20)
        Me.lblLayoutOutofDateImage.TabIndex = 31
        '
        'lblPlaylistOutofDateImage
        '
        Me.lblPlaylistOutofDateImage.AutoSize = True
        Me.lblPlaylistOutofDateImage.Image = CType(resources.GetObject("lblPlaylistOutofDateImage.Image"), System.Drawing.Image)
        Me.lblPlaylistOutofDateImage.Location = New System.Drawing.Point(113, 126)
        Me.lblPlaylistOutofDateImage.MinimumSize = New System.Drawing.Size(20, 20)
        Me.lblPlaylistOutofDateImage.Name = "lblPlaylistOutofDateImage"
        Me.lblPlaylistOutofDateImage.Size = New System.Drawing.Size(20, 20)
        Me.lblPlaylistOutofDateImage.TabIndex = 30
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblCurrentVideo)
        Me.GroupBox1.Controls.Add(Me.lblCurrentTemplate)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(13, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 100)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Currently Playing"
        '
        'lblCurrentVideo
        '
        Me.lblCurrentVideo.AutoSize = True
        Me.lblCurrentVideo.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrentVideo.Location = New System.Drawing.Point(52, 22)
        Me.lblCurrentVideo.MaximumSize = New System.Drawing.Size(340, 24)
        Me.lblCurrentVideo.MinimumSize = New System.Drawing.Size(340, 24)
        Me.lblCurrentVideo.Name = "lblCurrentVideo"
        Me.lblCurrentVideo.Size = New System.Drawing.Size(340, 24)
        Me.lblCurrentVideo.TabIndex = 24
        Me.lblCurrentVideo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCurrentTemplate
        '
        Me.lblCurrentTemplate.AutoSize = True
        Me.lblCurrentTemplate.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrentTemplate.Location = New System.Drawing.Point(52, 63)
        Me.lblCurrentTemplate.MaximumSize = New System.Drawing.Size(340, 24)
        Me.lblCurrentTemplate.MinimumSize = New System.Drawing.Size(340, 24)
        Me.lblCurrentTemplate.Name = "lblCurrentTemplate"
        Me.lblCurrentTemplate.Size = New System.Drawing.Size(340, 24)
        Me.lblCurrentTemplate.TabIndex = 21
        Me.lblCurrentTemplate.Text = " "
        Me.lblCurrentTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 28)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(34, 13)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Video"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 69)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 13)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "Layout"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 226)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(102, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Loaded Playlist Files"
        '
        'lblLoadedLayout
        '
        Me.lblLoadedLayout.AutoSize = True
        Me.lblLoadedLayout.BackColor = System.Drawing.SystemColors.Control
        Me.lblLoadedLayout.Location = New System.Drawing.Point(17, 193)
        Me.lblLoadedLayout.MinimumSize = New System.Drawing.Size(401, 24)
        Me.lblLoadedLayout.Name = "lblLoadedLayout"
        Me.lblLoadedLayout.Size = New System.Drawing.Size(401, 24)
        Me.lblLoadedLayout.TabIndex = 27
        Me.lblLoadedLayout.Text = " "
        Me.lblLoadedLayout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(17, 178)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 13)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "Loaded Layout"
        '
        'lblLoadedPlaylist
        '
        Me.lblLoadedPlaylist.AutoSize = True
        Me.lblLoadedPlaylist.BackColor = System.Drawing.SystemColors.Control
        Me.lblLoadedPlaylist.Location = New System.Drawing.Point(17, 146)
        Me.lblLoadedPlaylist.MinimumSize = New System.Drawing.Size(401, 24)
        Me.lblLoadedPlaylist.Name = "lblLoadedPlaylist"
        Me.lblLoadedPlaylist.Size = New System.Drawing.Size(401, 24)
        Me.lblLoadedPlaylist.TabIndex = 25
        Me.lblLoadedPlaylist.Text = " "
        Me.lblLoadedPlaylist.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(17, 131)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 13)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Loaded Playlist"
        '
        'lboxLastLoadedPlayList
        '
        Me.lboxLastLoadedPlayList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lboxLastLoadedPlayList.BackColor = System.Drawing.SystemColors.Control
        Me.lboxLastLoadedPlayList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lboxLastLoadedPlayList.FormattingEnabled = True
        Me.lboxLastLoadedPlayList.HorizontalScrollbar = True
        Me.lboxLastLoadedPlayList.Location = New System.Drawing.Point(17, 242)
        Me.lboxLastLoadedPlayList.Name = "lboxLastLoadedPlayList"
        Me.lboxLastLoadedPlayList.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lboxLastLoadedPlayList.Size = New System.Drawing.Size(401, 195)
        Me.lboxLastLoadedPlayList.TabIndex = 9
        Me.lboxLastLoadedPlayList.TabStop = False
        Me.lboxLastLoadedPlayList.UseTabStops = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnPickLayout)
        Me.TabPage2.Controls.Add(Me.btnPublishPLandLayout)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.cboxTemplate)
        Me.TabPage2.Controls.Add(Me.btnPlayerStatus)
        Me.TabPage2.Controls.Add(Me.btnLoadPlayer)
        Me.TabPage2.Controls.Add(Me.btnStop)
        Me.TabPage2.Controls.Add(Me.lblPlaylist)
        Me.TabPage2.Controls.Add(Me.cboxPlaylist)
        Me.TabPage2.Controls.Add(Me.lblTemplate)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(476, 456)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Player Control"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnPickLayout
        '
        Me.btnPickLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickLayout.Location = New System.Drawing.Point(380, 86)
        Me.btnPickLayout.Name = "btnPickLayout"
        Me.btnPickLayout.Size = New System.Drawing.Size(75, 23)
        Me.btnPickLayout.TabIndex = 27
        Me.btnPickLayout.Text = "Pick"
        Me.btnPickLayout.UseVisualStyleBackColor = True
        '
        'btnPublishPLandLayout
        '
        Me.btnPublishPLandLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPublishPLandLayout.AutoSize = True
        Me.btnPublishPLandLayout.Location = New System.Drawing.Point(268, 398)
        Me.btnPublishPLandLayout.Name = "btnPublishPLandLayout"
        Me.btnPublishPLandLayout.Size = New System.Drawing.Size(78, 32)
        Me.btnPublishPLandLayout.TabIndex = 27
        Me.btnPublishPLandLayout.Text = "Publish"
        Me.btnPublishPLandLayout.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.lbPlayList)
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(17, 130)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(245, 241)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Playlist Files"
        '
        'lbPlayList
        '
        Me.lbPlayList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbPlayList.BackColor = System.Drawing.SystemColors.Control
        Me.lbPlayList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbPlayList.FormattingEnabled = True
        Me.lbPlayList.HorizontalScrollbar = True
        Me.lbPlayList.Location = New System.Drawing.Point(11, 19)
        Me.lbPlayList.Name = "lbPlayList"
        Me.lbPlayList.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lbPlayList.Size = New System.Drawing.Size(219, 208)
        Me.lbPlayList.TabIndex = 8
        Me.lbPlayList.TabStop = False
        Me.lbPlayList.UseTabStops = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.pnlLayoutPreview)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(268, 130)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(190, 241)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Layout "
        '
        'pnlLayoutPreview
        '
        Me.pnlLayoutPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLayoutPreview.BackColor = System.Drawing.Color.Black
        Me.pnlLayoutPreview.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pnlLayoutPreview.Location = New System.Drawing.Point(38, 19)
        Me.pnlLayoutPreview.Name = "pnlLayoutPreview"
        Me.pnlLayoutPreview.Size = New System.Drawing.Size(115, 65)
        Me.pnlLayoutPreview.TabIndex = 24
        '
        'cboxTemplate
        '
        Me.cboxTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboxTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxTemplate.FormattingEnabled = True
        Me.cboxTemplate.Location = New System.Drawing.Point(19, 86)
        Me.cboxTemplate.Name = "cboxTemplate"
        Me.cboxTemplate.Size = New System.Drawing.Size(355, 21)
        Me.cboxTemplate.TabIndex = 23
        '
        'btnPlayerStatus
        '
        Me.btnPlayerStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPlayerStatus.AutoSize = True
        Me.btnPlayerStatus.Location = New System.Drawing.Point(380, 398)
        Me.btnPlayerStatus.Name = "btnPlayerStatus"
        Me.btnPlayerStatus.Size = New System.Drawing.Size(78, 32)
        Me.btnPlayerStatus.TabIndex = 5
        Me.btnPlayerStatus.Text = "File Manager"
        Me.btnPlayerStatus.UseVisualStyleBackColor = True
        '
        'btnLoadPlayer
        '
        Me.btnLoadPlayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLoadPlayer.AutoSize = True
        Me.btnLoadPlayer.Image = CType(resources.GetObject("btnLoadPlayer.Image"), System.Drawing.Image)
        Me.btnLoadPlayer.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnLoadPlayer.Location = New System.Drawing.Point(17, 398)
        Me.btnLoadPlayer.Name = "btnLoadPlayer"
        Me.btnLoadPlayer.Size = New System.Drawing.Size(86, 32)
        Me.btnLoadPlayer.TabIndex = 2
        Me.btnLoadPlayer.Text = "Load/Play"
        Me.btnLoadPlayer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLoadPlayer.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnLoadPlayer.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStop.AutoSize = True
        Me.btnStop.Image = CType(resources.GetObject("btnStop.Image"), System.Drawing.Image)
        Me.btnStop.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnStop.Location = New System.Drawing.Point(127, 398)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(54, 32)
        Me.btnStop.TabIndex = 3
        Me.btnStop.Text = "Stop"
        Me.btnStop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStop.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'lblPlaylist
        '
        Me.lblPlaylist.AutoSize = True
        Me.lblPlaylist.Location = New System.Drawing.Point(16, 15)
        Me.lblPlaylist.Name = "lblPlaylist"
        Me.lblPlaylist.Size = New System.Drawing.Size(78, 13)
        Me.lblPlaylist.TabIndex = 22
        Me.lblPlaylist.Text = "Playlist to Load"
        '
        'cboxPlaylist
        '
        Me.cboxPlaylist.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboxPlaylist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPlaylist.FormattingEnabled = True
        Me.cboxPlaylist.Location = New System.Drawing.Point(19, 38)
        Me.cboxPlaylist.Name = "cboxPlaylist"
        Me.cboxPlaylist.Size = New System.Drawing.Size(436, 21)
        Me.cboxPlaylist.TabIndex = 21
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Location = New System.Drawing.Point(16, 70)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(78, 13)
        Me.lblTemplate.TabIndex = 17
        Me.lblTemplate.Text = "Layout to Load"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btnStopScheduler)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.btnPublish)
        Me.TabPage3.Controls.Add(Me.btnLoadedSchedule)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.cbSchedules)
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Controls.Add(Me.Label12)
        Me.TabPage3.Controls.Add(Me.lblLoadedSchedule)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(476, 456)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Player Schedule"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'btnStopScheduler
        '
        Me.btnStopScheduler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStopScheduler.AutoSize = True
        Me.btnStopScheduler.Image = CType(resources.GetObject("btnStopScheduler.Image"), System.Drawing.Image)
        Me.btnStopScheduler.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnStopScheduler.Location = New System.Drawing.Point(150, 390)
        Me.btnStopScheduler.Name = "btnStopScheduler"
        Me.btnStopScheduler.Size = New System.Drawing.Size(111, 32)
        Me.btnStopScheduler.TabIndex = 46
        Me.btnStopScheduler.Text = "Stop Schedule"
        Me.btnStopScheduler.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStopScheduler.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnStopScheduler.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.lblCurrentScheduleLayout)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.lblCurrentSchedule)
        Me.GroupBox4.Controls.Add(Me.lblCurrentSchedulePL)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Location = New System.Drawing.Point(13, 13)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(412, 147)
        Me.GroupBox4.TabIndex = 45
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Active Schedule"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(19, 114)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(39, 13)
        Me.Label16.TabIndex = 47
        Me.Label16.Text = "Layout"
        '
        'lblCurrentScheduleLayout
        '
        Me.lblCurrentScheduleLayout.AutoSize = True
        Me.lblCurrentScheduleLayout.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrentScheduleLayout.Location = New System.Drawing.Point(60, 108)
        Me.lblCurrentScheduleLayout.MaximumSize = New System.Drawing.Size(340, 24)
        Me.lblCurrentScheduleLayout.MinimumSize = New System.Drawing.Size(340, 24)
        Me.lblCurrentScheduleLayout.Name = "lblCurrentScheduleLayout"
        Me.lblCurrentScheduleLayout.Size = New System.Drawing.Size(340, 24)
        Me.lblCurrentScheduleLayout.TabIndex = 46
        Me.lblCurrentScheduleLayout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(19, 76)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(39, 13)
        Me.Label13.TabIndex = 45
        Me.Label13.Text = "Playlist"
        '
        'lblCurrentSchedule
        '
        Me.lblCurrentSchedule.AutoSize = True
        Me.lblCurrentSchedule.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrentSchedule.Location = New System.Drawing.Point(60, 32)
        Me.lblCurrentSchedule.MaximumSize = New System.Drawing.Size(340, 24)
        Me.lblCurrentSchedule.MinimumSize = New System.Drawing.Size(340, 24)
        Me.lblCurrentSchedule.Name = "lblCurrentSchedule"
        Me.lblCurrentSchedule.Size = New System.Drawing.Size(340, 24)
        Me.lblCurrentSchedule.TabIndex = 40
        Me.lblCurrentSchedule.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCurrentSchedulePL
        '
        Me.lblCurrentSchedulePL.AutoSize = True
        Me.lblCurrentSchedulePL.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrentSchedulePL.Location = New System.Drawing.Point(60, 70)
        Me.lblCurrentSchedulePL.MaximumSize = New System.Drawing.Size(340, 24)
        Me.lblCurrentSchedulePL.MinimumSize = New System.Drawing.Size(340, 24)
        Me.lblCurrentSchedulePL.Name = "lblCurrentSchedulePL"
        Me.lblCurrentSchedulePL.Size = New System.Drawing.Size(340, 24)
        Me.lblCurrentSchedulePL.TabIndex = 44
        Me.lblCurrentSchedulePL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(23, 38)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(35, 13)
        Me.Label17.TabIndex = 39
        Me.Label17.Text = "Name"
        '
        'btnPublish
        '
        Me.btnPublish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPublish.Location = New System.Drawing.Point(327, 390)
        Me.btnPublish.Name = "btnPublish"
        Me.btnPublish.Size = New System.Drawing.Size(98, 32)
        Me.btnPublish.TabIndex = 42
        Me.btnPublish.Text = "Publish"
        Me.btnPublish.UseVisualStyleBackColor = True
        '
        'btnLoadedSchedule
        '
        Me.btnLoadedSchedule.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLoadedSchedule.AutoSize = True
        Me.btnLoadedSchedule.Image = CType(resources.GetObject("btnLoadedSchedule.Image"), System.Drawing.Image)
        Me.btnLoadedSchedule.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnLoadedSchedule.Location = New System.Drawing.Point(18, 390)
        Me.btnLoadedSchedule.Name = "btnLoadedSchedule"
        Me.btnLoadedSchedule.Size = New System.Drawing.Size(109, 32)
        Me.btnLoadedSchedule.TabIndex = 41
        Me.btnLoadedSchedule.Text = "Load Schedule"
        Me.btnLoadedSchedule.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLoadedSchedule.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnLoadedSchedule.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(13, 192)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(140, 13)
        Me.Label15.TabIndex = 38
        Me.Label15.Text = "Schedule to Load or Publish"
        '
        'cbSchedules
        '
        Me.cbSchedules.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbSchedules.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSchedules.FormattingEnabled = True
        Me.cbSchedules.Location = New System.Drawing.Point(16, 208)
        Me.cbSchedules.MaximumSize = New System.Drawing.Size(401, 0)
        Me.cbSchedules.MinimumSize = New System.Drawing.Size(401, 0)
        Me.cbSchedules.Name = "cbSchedules"
        Me.cbSchedules.Size = New System.Drawing.Size(401, 21)
        Me.cbSchedules.TabIndex = 37
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(137, 260)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(230, 13)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "Schedule has changed, reload may be required"
        Me.Label3.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(111, 255)
        Me.Label12.MinimumSize = New System.Drawing.Size(20, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(20, 20)
        Me.Label12.TabIndex = 35
        Me.Label12.Visible = False
        '
        'lblLoadedSchedule
        '
        Me.lblLoadedSchedule.AutoSize = True
        Me.lblLoadedSchedule.BackColor = System.Drawing.SystemColors.Control
        Me.lblLoadedSchedule.Location = New System.Drawing.Point(15, 275)
        Me.lblLoadedSchedule.MinimumSize = New System.Drawing.Size(401, 24)
        Me.lblLoadedSchedule.Name = "lblLoadedSchedule"
        Me.lblLoadedSchedule.Size = New System.Drawing.Size(401, 24)
        Me.lblLoadedSchedule.TabIndex = 34
        Me.lblLoadedSchedule.Text = " "
        Me.lblLoadedSchedule.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(15, 260)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(91, 13)
        Me.Label14.TabIndex = 33
        Me.Label14.Text = "Loaded Schedule"
        '
        'txtIPAddress
        '
        Me.txtIPAddress.AutoSize = True
        Me.txtIPAddress.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtIPAddress.Location = New System.Drawing.Point(325, 25)
        Me.txtIPAddress.MaximumSize = New System.Drawing.Size(140, 24)
        Me.txtIPAddress.MinimumSize = New System.Drawing.Size(140, 24)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(140, 24)
        Me.txtIPAddress.TabIndex = 26
        Me.txtIPAddress.Text = "Label5"
        Me.txtIPAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPlayerName
        '
        Me.txtPlayerName.AutoSize = True
        Me.txtPlayerName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtPlayerName.Location = New System.Drawing.Point(28, 25)
        Me.txtPlayerName.MaximumSize = New System.Drawing.Size(250, 24)
        Me.txtPlayerName.MinimumSize = New System.Drawing.Size(250, 24)
        Me.txtPlayerName.Name = "txtPlayerName"
        Me.txtPlayerName.Size = New System.Drawing.Size(250, 24)
        Me.txtPlayerName.TabIndex = 25
        Me.txtPlayerName.Text = "Label5"
        Me.txtPlayerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(325, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "IP Address"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Player Label"
        '
        'UCPlayerMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "UCPlayerMain"
        Me.Size = New System.Drawing.Size(955, 572)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelLegend.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lblCurrentVideo As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblCurrentTemplate As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lboxLastLoadedPlayList As System.Windows.Forms.ListBox

    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lbPlayList As System.Windows.Forms.ListBox
    Friend WithEvents btnPlayerStatus As System.Windows.Forms.Button
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents btnLoadPlayer As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents txtIPAddress As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblPlaylist As System.Windows.Forms.Label
    Friend WithEvents cboxPlaylist As System.Windows.Forms.ComboBox
    Friend WithEvents txtPlayerName As System.Windows.Forms.Label
    Friend WithEvents lblLoadedPlaylist As System.Windows.Forms.Label
    Friend WithEvents cboxTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblLoadedLayout As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblLayoutOutofDate As System.Windows.Forms.Label
    Friend WithEvents lblPlaylistOutofDate As System.Windows.Forms.Label
    Friend WithEvents lblLayoutOutofDateImage As System.Windows.Forms.Label
    Friend WithEvents lblPlaylistOutofDateImage As System.Windows.Forms.Label
    Friend WithEvents pnlLayoutPreview As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnPublishPLandLayout As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents btnPublish As System.Windows.Forms.Button
    Friend WithEvents btnLoadedSchedule As System.Windows.Forms.Button
    Friend WithEvents lblCurrentSchedule As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cbSchedules As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblLoadedSchedule As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblCurrentSchedulePL As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblCurrentScheduleLayout As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnStopScheduler As System.Windows.Forms.Button
    Friend WithEvents btnPickLayout As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnClearSearch As System.Windows.Forms.Button
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents tbPlayerFilter As System.Windows.Forms.TextBox
    Friend WithEvents PanelLegend As System.Windows.Forms.Panel
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents UcPlayerTable1 As QSPro7X_LD.UCPlayerTable
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
