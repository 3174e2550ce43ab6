<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TESTServerTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewPlayerNameAndIPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewPlayerNameOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewIPAddressOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayerNameIPandMACMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteAllPlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadAllPlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddPlayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddPlayersToGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayerSearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BasicControlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ButtonSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileUploaderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetPlayerTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetResolutionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebLoaderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TunerControlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MP800VideoOptsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaintenanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FirmwareUpgradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FormatFlashCardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CE7XXApplicationManagerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadApplicationToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.IdentifyScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdatePlayerManagerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdatePlayerFirmwareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutZENVAFENLiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DefaultSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnPlayers = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnVideo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnImages = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnChannels = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnPlaylists = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnTemplates = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnMusic = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnSchedules2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(137, 26)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(136, 22)
        Me.ToolStripMenuItem1.Text = "Add Players"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(108, 48)
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ViewToolStripMenuItem, Me.PlayersToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.MaintenanceToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(706, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem5, Me.ExitToolStripMenuItem, Me.TESTServerTypeToolStripMenuItem})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(46, 20)
        Me.ToolStripMenuItem3.Text = "Main"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(171, 22)
        Me.ToolStripMenuItem5.Text = "Setup"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'TESTServerTypeToolStripMenuItem
        '
        Me.TESTServerTypeToolStripMenuItem.Name = "TESTServerTypeToolStripMenuItem"
        Me.TESTServerTypeToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.TESTServerTypeToolStripMenuItem.Text = "TEST - Server Type"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewPlayerNameAndIPToolStripMenuItem, Me.ViewPlayerNameOnlyToolStripMenuItem, Me.ViewIPAddressOnlyToolStripMenuItem, Me.PlayerNameIPandMACMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'ViewPlayerNameAndIPToolStripMenuItem
        '
        Me.ViewPlayerNameAndIPToolStripMenuItem.Name = "ViewPlayerNameAndIPToolStripMenuItem"
        Me.ViewPlayerNameAndIPToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.ViewPlayerNameAndIPToolStripMenuItem.Text = "Player Label and IP"
        '
        'ViewPlayerNameOnlyToolStripMenuItem
        '
        Me.ViewPlayerNameOnlyToolStripMenuItem.Name = "ViewPlayerNameOnlyToolStripMenuItem"
        Me.ViewPlayerNameOnlyToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.ViewPlayerNameOnlyToolStripMenuItem.Text = "Player Label Only"
        '
        'ViewIPAddressOnlyToolStripMenuItem
        '
        Me.ViewIPAddressOnlyToolStripMenuItem.Name = "ViewIPAddressOnlyToolStripMenuItem"
        Me.ViewIPAddressOnlyToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.ViewIPAddressOnlyToolStripMenuItem.Text = "Player IP Only"
        '
        'PlayerNameIPandMACMenuItem
        '
        Me.PlayerNameIPandMACMenuItem.Name = "PlayerNameIPandMACMenuItem"
        Me.PlayerNameIPandMACMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.PlayerNameIPandMACMenuItem.Text = "Player Label, MAC,  and IP"
        '
        'PlayersToolStripMenuItem
        '
        Me.PlayersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditNameToolStripMenuItem, Me.DeleteToolStripMenuItem1, Me.DeleteAllPlayersToolStripMenuItem, Me.LoadAllPlayersToolStripMenuItem, Me.AddPlayerToolStripMenuItem, Me.CreateGroupToolStripMenuItem, Me.AddPlayersToGroupToolStripMenuItem})
        Me.PlayersToolStripMenuItem.Name = "PlayersToolStripMenuItem"
        Me.PlayersToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.PlayersToolStripMenuItem.Text = "Players"
        '
        'EditNameToolStripMenuItem
        '
        Me.EditNameToolStripMenuItem.Name = "EditNameToolStripMenuItem"
        Me.EditNameToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.EditNameToolStripMenuItem.Text = "Edit Player"
        '
        'DeleteToolStripMenuItem1
        '
        Me.DeleteToolStripMenuItem1.Name = "DeleteToolStripMenuItem1"
        Me.DeleteToolStripMenuItem1.Size = New System.Drawing.Size(194, 22)
        Me.DeleteToolStripMenuItem1.Text = "Delete Player"
        '
        'DeleteAllPlayersToolStripMenuItem
        '
        Me.DeleteAllPlayersToolStripMenuItem.Name = "DeleteAllPlayersToolStripMenuItem"
        Me.DeleteAllPlayersToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.DeleteAllPlayersToolStripMenuItem.Text = "Delete All Players"
        '
        'LoadAllPlayersToolStripMenuItem
        '
        Me.LoadAllPlayersToolStripMenuItem.Name = "LoadAllPlayersToolStripMenuItem"
        Me.LoadAllPlayersToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.LoadAllPlayersToolStripMenuItem.Text = "Multi-Player"
        '
        'AddPlayerToolStripMenuItem
        '
        Me.AddPlayerToolStripMenuItem.Name = "AddPlayerToolStripMenuItem"
        Me.AddPlayerToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.AddPlayerToolStripMenuItem.Text = "Add Player"
        '
        'CreateGroupToolStripMenuItem
        '
        Me.CreateGroupToolStripMenuItem.Name = "CreateGroupToolStripMenuItem"
        Me.CreateGroupToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.CreateGroupToolStripMenuItem.Text = "Create Group"
        '
        'AddPlayersToGroupToolStripMenuItem
        '
        Me.AddPlayersToGroupToolStripMenuItem.Name = "AddPlayersToGroupToolStripMenuItem"
        Me.AddPlayersToGroupToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.AddPlayersToGroupToolStripMenuItem.Text = "Add Player(s) to Group"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlayerSearchToolStripMenuItem, Me.BasicControlsToolStripMenuItem, Me.ButtonSetupToolStripMenuItem, Me.FileUploaderToolStripMenuItem, Me.SetPlayerTimeToolStripMenuItem, Me.SetResolutionToolStripMenuItem, Me.WebLoaderToolStripMenuItem, Me.TunerControlToolStripMenuItem, Me.MP800VideoOptsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'PlayerSearchToolStripMenuItem
        '
        Me.PlayerSearchToolStripMenuItem.Name = "PlayerSearchToolStripMenuItem"
        Me.PlayerSearchToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.PlayerSearchToolStripMenuItem.Text = "Player Search"
        '
        'BasicControlsToolStripMenuItem
        '
        Me.BasicControlsToolStripMenuItem.Name = "BasicControlsToolStripMenuItem"
        Me.BasicControlsToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.BasicControlsToolStripMenuItem.Text = "Basic Controls"
        '
        'ButtonSetupToolStripMenuItem
        '
        Me.ButtonSetupToolStripMenuItem.Name = "ButtonSetupToolStripMenuItem"
        Me.ButtonSetupToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.ButtonSetupToolStripMenuItem.Text = "Button Setup"
        '
        'FileUploaderToolStripMenuItem
        '
        Me.FileUploaderToolStripMenuItem.Name = "FileUploaderToolStripMenuItem"
        Me.FileUploaderToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.FileUploaderToolStripMenuItem.Text = "File Uploader"
        '
        'SetPlayerTimeToolStripMenuItem
        '
        Me.SetPlayerTimeToolStripMenuItem.Name = "SetPlayerTimeToolStripMenuItem"
        Me.SetPlayerTimeToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.SetPlayerTimeToolStripMenuItem.Text = "Set Player Time"
        '
        'SetResolutionToolStripMenuItem
        '
        Me.SetResolutionToolStripMenuItem.Name = "SetResolutionToolStripMenuItem"
        Me.SetResolutionToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.SetResolutionToolStripMenuItem.Text = "Set Video Output"
        '
        'WebLoaderToolStripMenuItem
        '
        Me.WebLoaderToolStripMenuItem.Name = "WebLoaderToolStripMenuItem"
        Me.WebLoaderToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.WebLoaderToolStripMenuItem.Text = "Web Loader"
        '
        'TunerControlToolStripMenuItem
        '
        Me.TunerControlToolStripMenuItem.Name = "TunerControlToolStripMenuItem"
        Me.TunerControlToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.TunerControlToolStripMenuItem.Text = "Tuner Control"
        '
        'MP800VideoOptsToolStripMenuItem
        '
        Me.MP800VideoOptsToolStripMenuItem.Name = "MP800VideoOptsToolStripMenuItem"
        Me.MP800VideoOptsToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.MP800VideoOptsToolStripMenuItem.Text = "MP800 Video Options"
        '
        'MaintenanceToolStripMenuItem
        '
        Me.MaintenanceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FirmwareUpgradeToolStripMenuItem, Me.FormatFlashCardToolStripMenuItem, Me.CE7XXApplicationManagerToolStripMenuItem, Me.LoadApplicationToolStripMenuItem1, Me.IdentifyScreenToolStripMenuItem, Me.UpdatePlayerManagerToolStripMenuItem, Me.UpdatePlayerFirmwareToolStripMenuItem})
        Me.MaintenanceToolStripMenuItem.Name = "MaintenanceToolStripMenuItem"
        Me.MaintenanceToolStripMenuItem.Size = New System.Drawing.Size(88, 20)
        Me.MaintenanceToolStripMenuItem.Text = "Maintenance"
        '
        'FirmwareUpgradeToolStripMenuItem
        '
        Me.FirmwareUpgradeToolStripMenuItem.Enabled = False
        Me.FirmwareUpgradeToolStripMenuItem.Name = "FirmwareUpgradeToolStripMenuItem"
        Me.FirmwareUpgradeToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.FirmwareUpgradeToolStripMenuItem.Text = "Firmware Upgrade"
        '
        'FormatFlashCardToolStripMenuItem
        '
        Me.FormatFlashCardToolStripMenuItem.Enabled = False
        Me.FormatFlashCardToolStripMenuItem.Name = "FormatFlashCardToolStripMenuItem"
        Me.FormatFlashCardToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.FormatFlashCardToolStripMenuItem.Text = "Format Flash Card"
        '
        'CE7XXApplicationManagerToolStripMenuItem
        '
        Me.CE7XXApplicationManagerToolStripMenuItem.Name = "CE7XXApplicationManagerToolStripMenuItem"
        Me.CE7XXApplicationManagerToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.CE7XXApplicationManagerToolStripMenuItem.Text = "CE 7XX Application Manager"
        '
        'LoadApplicationToolStripMenuItem1
        '
        Me.LoadApplicationToolStripMenuItem1.Name = "LoadApplicationToolStripMenuItem1"
        Me.LoadApplicationToolStripMenuItem1.Size = New System.Drawing.Size(261, 22)
        Me.LoadApplicationToolStripMenuItem1.Text = "Load Application (TNET X-App)"
        '
        'IdentifyScreenToolStripMenuItem
        '
        Me.IdentifyScreenToolStripMenuItem.Enabled = False
        Me.IdentifyScreenToolStripMenuItem.Name = "IdentifyScreenToolStripMenuItem"
        Me.IdentifyScreenToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.IdentifyScreenToolStripMenuItem.Text = "Identify Screen"
        '
        'UpdatePlayerManagerToolStripMenuItem
        '
        Me.UpdatePlayerManagerToolStripMenuItem.Name = "UpdatePlayerManagerToolStripMenuItem"
        Me.UpdatePlayerManagerToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.UpdatePlayerManagerToolStripMenuItem.Text = "Update Player Application Manager"
        '
        'UpdatePlayerFirmwareToolStripMenuItem
        '
        Me.UpdatePlayerFirmwareToolStripMenuItem.Name = "UpdatePlayerFirmwareToolStripMenuItem"
        Me.UpdatePlayerFirmwareToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.UpdatePlayerFirmwareToolStripMenuItem.Text = "Update Player Firmware"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.AboutZENVAFENLiteToolStripMenuItem, Me.CheckForUpdatesToolStripMenuItem, Me.DefaultSetupToolStripMenuItem})
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.AboutToolStripMenuItem.Text = "Help"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutZENVAFENLiteToolStripMenuItem
        '
        Me.AboutZENVAFENLiteToolStripMenuItem.Name = "AboutZENVAFENLiteToolStripMenuItem"
        Me.AboutZENVAFENLiteToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.AboutZENVAFENLiteToolStripMenuItem.Text = "About QuickSign"
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check For Updates"
        '
        'DefaultSetupToolStripMenuItem
        '
        Me.DefaultSetupToolStripMenuItem.Name = "DefaultSetupToolStripMenuItem"
        Me.DefaultSetupToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.DefaultSetupToolStripMenuItem.Text = "Register"
        '
        'MainPanel
        '
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 49)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.MainPanel.Size = New System.Drawing.Size(706, 463)
        Me.MainPanel.TabIndex = 4
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator3, Me.ToolStripBtnPlayers, Me.ToolStripSeparator1, Me.ToolStripBtnVideo, Me.ToolStripSeparator2, Me.ToolStripBtnImages, Me.ToolStripSeparator6, Me.ToolStripBtnChannels, Me.ToolStripSeparator7, Me.ToolStripBtnPlaylists, Me.ToolStripSeparator4, Me.ToolStripBtnTemplates, Me.ToolStripSeparator9, Me.ToolStripBtnMusic, Me.ToolStripSeparator5, Me.ToolStripBtnSchedules2, Me.ToolStripSeparator8})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(706, 25)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnPlayers
        '
        Me.ToolStripBtnPlayers.Image = CType(resources.GetObject("ToolStripBtnPlayers.Image"), System.Drawing.Image)
        Me.ToolStripBtnPlayers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnPlayers.Name = "ToolStripBtnPlayers"
        Me.ToolStripBtnPlayers.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.ToolStripBtnPlayers.Size = New System.Drawing.Size(74, 22)
        Me.ToolStripBtnPlayers.Text = "Players"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnVideo
        '
        Me.ToolStripBtnVideo.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripBtnVideo.Image = CType(resources.GetObject("ToolStripBtnVideo.Image"), System.Drawing.Image)
        Me.ToolStripBtnVideo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnVideo.Name = "ToolStripBtnVideo"
        Me.ToolStripBtnVideo.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.ToolStripBtnVideo.Size = New System.Drawing.Size(72, 22)
        Me.ToolStripBtnVideo.Text = "Videos"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnImages
        '
        Me.ToolStripBtnImages.Image = CType(resources.GetObject("ToolStripBtnImages.Image"), System.Drawing.Image)
        Me.ToolStripBtnImages.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnImages.Name = "ToolStripBtnImages"
        Me.ToolStripBtnImages.Size = New System.Drawing.Size(65, 22)
        Me.ToolStripBtnImages.Text = "Images"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnChannels
        '
        Me.ToolStripBtnChannels.Image = CType(resources.GetObject("ToolStripBtnChannels.Image"), System.Drawing.Image)
        Me.ToolStripBtnChannels.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnChannels.Name = "ToolStripBtnChannels"
        Me.ToolStripBtnChannels.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripBtnChannels.Text = "Channels"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnPlaylists
        '
        Me.ToolStripBtnPlaylists.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripBtnPlaylists.Image = CType(resources.GetObject("ToolStripBtnPlaylists.Image"), System.Drawing.Image)
        Me.ToolStripBtnPlaylists.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnPlaylists.Name = "ToolStripBtnPlaylists"
        Me.ToolStripBtnPlaylists.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.ToolStripBtnPlaylists.Size = New System.Drawing.Size(79, 22)
        Me.ToolStripBtnPlaylists.Text = "Playlists"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnTemplates
        '
        Me.ToolStripBtnTemplates.Image = CType(resources.GetObject("ToolStripBtnTemplates.Image"), System.Drawing.Image)
        Me.ToolStripBtnTemplates.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnTemplates.Name = "ToolStripBtnTemplates"
        Me.ToolStripBtnTemplates.Size = New System.Drawing.Size(68, 22)
        Me.ToolStripBtnTemplates.Text = "Layouts"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnMusic
        '
        Me.ToolStripBtnMusic.Image = CType(resources.GetObject("ToolStripBtnMusic.Image"), System.Drawing.Image)
        Me.ToolStripBtnMusic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnMusic.Name = "ToolStripBtnMusic"
        Me.ToolStripBtnMusic.Size = New System.Drawing.Size(94, 22)
        Me.ToolStripBtnMusic.Text = "Music (mp3)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnSchedules2
        '
        Me.ToolStripBtnSchedules2.Image = CType(resources.GetObject("ToolStripBtnSchedules2.Image"), System.Drawing.Image)
        Me.ToolStripBtnSchedules2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnSchedules2.Name = "ToolStripBtnSchedules2"
        Me.ToolStripBtnSchedules2.Size = New System.Drawing.Size(80, 22)
        Me.ToolStripBtnSchedules2.Text = "Schedules"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(706, 512)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Main"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutZENVAFENLiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadAllPlayersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetResolutionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayerSearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAllPlayersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DefaultSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripBtnPlayers As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripBtnVideo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripBtnPlaylists As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripBtnTemplates As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripBtnImages As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripBtnChannels As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewPlayerNameOnlyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewPlayerNameAndIPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewIPAddressOnlyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetPlayerTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BasicControlsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayerNameIPandMACMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckForUpdatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaintenanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirmwareUpgradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormatFlashCardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadApplicationToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IdentifyScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddPlayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebLoaderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TESTServerTypeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripBtnSchedules2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripBtnMusic As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpdatePlayerManagerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdatePlayerFirmwareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TunerControlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CE7XXApplicationManagerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileUploaderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddPlayersToGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MP800VideoOptsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
