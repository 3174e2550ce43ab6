' Edits the button setup for a media player: a grid of eight button rows plus one inactivity-loop
' row, each with an enable box, a source value, a source type and a play mode. Load builds the
' rows once, and clicks on a row's buttons open picker dialogs that write that row's source and
' type cells. MakeMP700Configuration turns the grid into an MP500ButtonConfiguration, and Fill
' does the reverse using the same cell positions. That object is then saved to or loaded from the
' button-configuration table, written to a text file, handed to the USB loader, or sent to the
' player picked in cboxPlayer.
Imports CodeProject.Dialog

Public Class Dialog6ButtonCfg2

    ''' <summary>
    ''' Guards the one-time grid build in Load, so rows are not added a second time if Load runs
    ''' again on the same instance. It is set only after the whole build finishes.
    ''' </summary>
    Private mbInitialized As Boolean = False
    Private mPlayer As PlayerObj
    ''' <summary>
    ''' Name of the configuration last opened or saved. The save dialog is prefilled with it, and it
    ''' stays empty until an open or save succeeds.
    ''' </summary>
    Private m_LastLoadedConfiguration As String = ""

    ''' <summary>
    ''' Number of button rows, which sit at grid rows 0 to 7. The inactivity-loop row always follows
    ''' them, at index BUTTON_COUNT (row 8, the ninth row).
    ''' </summary>
    Private Const BUTTON_COUNT = 8
    '
    Public Property Player As PlayerObj
        Get
            Return mPlayer
        End Get
        Set(value As PlayerObj)
            ' Setting this before the form is shown lets FillPlayerList preselect the matching
            ' player by IP address and lets Load enable the player buttons.
            mPlayer = value
        End Set
    End Property
    '
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dialog6ButtonCfg2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mbInitialized = False Then
            ' EditOnEnter puts a cell into edit mode as soon as it gets focus, so the play-mode
            ' combo can be changed without an extra click.
            DataGridView1.EditMode = DataGridViewEditMode.EditOnEnter
            Dim mb As Boolean = False
            Dim ButtonName As String = "Button 1"
            Dim Source As String = "<not set>"
            Dim PlaylistName As String = "<not set>"
            Dim btnVideo As String = "Video"
            Dim btnPlaylist As String = "Playlist"
            Dim btnPlaylistPlusLayout As String = "Playlist+Layout"
            Dim btnTuner As String = "Tuner"
            Dim btnClear As String = "Reset"
            Dim PlayModes As New List(Of String)()
            PlayModes.Add("play once")
            PlayModes.Add("loop")
            ' Every button row starts enabled, named "Button n", with both value cells "<not set>"
            ' and play mode "play once". The last five cells hold the captions that
            ' CellContentClick compares against.
            For index As Integer = 1 To BUTTON_COUNT
                mb = True
                ButtonName = "Button " & index
                Source = "<not set>"
                PlaylistName = "<not set>"
                Dim newRow As New List(Of Object)
                newRow.Add(mb)
                newRow.Add(ButtonName)
                newRow.Add(Source)
                newRow.Add(PlaylistName)
                newRow.Add("play once")
                ' These caption strings are the keys CellContentClick dispatches on, so changing
                ' one here needs the same change there.
                newRow.Add(btnVideo)
                newRow.Add(btnPlaylist)
                newRow.Add(btnPlaylistPlusLayout)
                newRow.Add(btnTuner)
                newRow.Add(btnClear)
                DataGridView1.Rows.Add(newRow.ToArray())
            Next
            '
            '   Add Idle Loop button
            mb = True
            ' The inactivity row is built like a button row, but it defaults to "loop" instead of
            ' "play once".
            ButtonName = "Inactivity Loop"
            Source = "<not set>"
            PlaylistName = "<not set>"
            Dim newRow2 As New List(Of Object)
            newRow2.Add(mb)
            newRow2.Add(ButtonName)
            newRow2.Add(Source)
            newRow2.Add(PlaylistName)
            newRow2.Add("loop")
            newRow2.Add(btnVideo)
            newRow2.Add(btnPlaylist)
            newRow2.Add(btnPlaylistPlusLayout)
            newRow2.Add(btnTuner)
            newRow2.Add(btnClear)
            DataGridView1.Rows.Add(newRow2.ToArray())
            '
            '   Here is where I make the combo box editable.
            '   this has to be done in code, after everything has been initialized.
            For Each r As DataGridViewRow In DataGridView1.Rows
                ' Each row's play-mode cell is made editable one by one, after all rows exist.
                CType(r.Cells("colPlayMode"), DataGridViewComboBoxCell).ReadOnly = False
            Next
            '
            '   turn off scroll bars in the data grid view
            '
            Dim dgvheight As Integer = 0
            ' The grid is sized to fit every row so it never scrolls. For example, nine 22-pixel
            ' rows and a 23-pixel header give 9*22+23+4 = 225 pixels. The height is fixed here, so
            ' rows added later would not be counted.
            For Each r As DataGridViewRow In DataGridView1.Rows
                dgvheight += r.Height
            Next
            dgvheight += DataGridView1.ColumnHeadersHeight
            dgvheight += 4
            DataGridView1.Height = dgvheight
            '
            '   Turn off row highlight in the data grid view
            '
            DataGridView1.DefaultCellStyle.SelectionBackColor = DataGridView1.DefaultCellStyle.BackColor
            DataGridView1.DefaultCellStyle.SelectionForeColor = DataGridView1.DefaultCellStyle.ForeColor
            '
            mbInitialized = True
        End If
        '
        '   fill player list
        '
        FillPlayerList()
        ' The send and disable buttons need a target player. When none was set they stay off until
        ' the user picks one from cboxPlayer.
        If Not IsNothing(mPlayer) Then
            btnSetVideos.Enabled = True
            btnDisable6Button.Enabled = True
        Else
            btnSetVideos.Enabled = False
            btnDisable6Button.Enabled = False
        End If
        '
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        ' RowIndex is -1 for a header click, which is ignored.
        If e.RowIndex >= 0 Then
            Dim cell As Object = Me.DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
            ' The check box is toggled by hand here. The type test is exact, so only plain
            ' DataGridViewCheckBoxCell cells are toggled.
            If (cell.GetType() Is GetType(DataGridViewCheckBoxCell)) Then
                Dim c As DataGridViewCheckBoxCell = cell
                ' An empty cell converts to False, so the first click on it sets it to True.
                If CType(c.Value, Boolean) Then
                    c.Value = False
                Else
                    c.Value = True
                End If

            ElseIf Me.DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).GetType() Is GetType(DataGridViewButtonCell) Then
                Dim mycell As DataGridViewButtonCell = Me.DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
                ' Dispatch is on the button cell's text, which is one of the five captions set in
                ' Load.
                If mycell.Value = "Video" Then
                    ' After OK the source is replaced only if a video was actually returned. The
                    ' type is set to "video" either way.
                    If DialogSelectVideo.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Dim scol As DataGridViewColumn = Me.DataGridView1.Columns("colSource")
                        Dim c As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(scol.Index)
                        Dim s As String = DialogSelectVideo.SelectedVideo()
                        If Not IsNothing(s) Then
                            c.Value = s
                        End If
                        '
                        '   set the type field
                        Dim tcol As DataGridViewColumn = Me.DataGridView1.Columns("colType")
                        Dim t As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(tcol.Index)
                        t.Value = "video"
                    End If
                ElseIf mycell.Value = "Playlist" Then
                    ' Same pattern as Video: the source changes only for a non-null selection, and
                    ' the type becomes "playlist" on any OK.
                    If DialogSelectPlaylist.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Dim scol As DataGridViewColumn = Me.DataGridView1.Columns("colSource")
                        Dim c As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(scol.Index)
                        Dim s As String = DialogSelectPlaylist.SelectedPlaylist()
                        If Not IsNothing(s) Then
                            c.Value = s
                        End If
                        '
                        '   set the type field
                        Dim tcol As DataGridViewColumn = Me.DataGridView1.Columns("colType")
                        Dim t As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(tcol.Index)
                        t.Value = "playlist"

                    End If
                ElseIf mycell.Value = "Playlist+Layout" Then
                    Dim Playlist As String = ""
                    Dim Layout As String = ""
                    Dim MediaDevice As Integer = 0

                    ' Playlist, Layout and MediaDevice start as empty strings and zero and are
                    ' read back after OK.
                    Dim result As System.Windows.Forms.DialogResult = DialogSelectPlaylistAndLayout.RunDialog(Playlist, Layout, MediaDevice)
                    If result = Windows.Forms.DialogResult.OK Then
                        Dim scol As DataGridViewColumn = Me.DataGridView1.Columns("colSource")
                        Dim c As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(scol.Index)
                        ' String lengths are used as Booleans, where nonzero means True. If both
                        ' names are set, the source gets the combined friendly string. Otherwise
                        ' only the playlist name is stored, e.g. playlist "A" with no layout gives
                        ' source "A".
                        If Playlist.Length AndAlso Layout.Length Then
                            c.Value = MP500ButtonConfiguration.MakeFriendlyPlaylistLayoutString(Playlist, Layout, MediaDevice)
                        Else
                            c.Value = Playlist
                        End If
                        '   set the type field
                        Dim tcol As DataGridViewColumn = Me.DataGridView1.Columns("colType")
                        Dim t As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(tcol.Index)
                        ' The type depends only on whether a layout came back, so
                        ' "playlist+layout" is set even when the playlist name is empty.
                        If Layout.Length Then
                            t.Value = "playlist+layout"
                        Else
                            t.Value = "playlist"
                        End If
                    End If

                ElseIf mycell.Value = "Tuner" Then

                    '   set the type field
                    Dim scol As DataGridViewColumn = Me.DataGridView1.Columns("colSource")
                    Dim tcol As DataGridViewColumn = Me.DataGridView1.Columns("colType")
                    Dim s As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(scol.Index)
                    Dim t As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(tcol.Index)
                    ' A row that is already a tuner has its source string parsed to prefill the
                    ' dialog. If parsing fails, the dialog keeps whatever values it last held. Any
                    ' other row starts from channel "14-1", duration "30" and PlayAlways off.
                    If t.Value = "tuner" Then
                        Dim Channel As String = ""
                        Dim Duration As String = ""
                        Dim PlayAlways As Boolean
                        If MP500ButtonConfiguration.ParseTunerString(CType(s.Value, String), Channel, Duration, PlayAlways) Then
                            DialogSelectTuner.Channel = Channel
                            DialogSelectTuner.Duration = Duration
                            DialogSelectTuner.PlayAlways = PlayAlways
                        End If

                    Else
                        DialogSelectTuner.Channel = "14-1"
                        DialogSelectTuner.Duration = "30"
                        DialogSelectTuner.PlayAlways = False
                    End If

                    ' Only on OK is the source rebuilt from the dialog's three values and the type
                    ' set to "tuner". Cancel leaves the row unchanged.
                    If DialogSelectTuner.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Dim Channel As String = DialogSelectTuner.Channel
                        Dim Duration As String = DialogSelectTuner.Duration
                        Dim PlayAlways As Boolean = DialogSelectTuner.PlayAlways
                        s.Value = MP500ButtonConfiguration.MakeFriendlyTunerString(Channel, Duration, PlayAlways)
                        t.Value = "tuner"
                    End If
                ElseIf mycell.Value = "Reset" Then
                    ' Reset clears source and type to "<not set>" and re-checks the enable box.
                    ' The play mode is left as it was.
                    Dim scol As DataGridViewColumn = Me.DataGridView1.Columns("colSource")
                    Dim c As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(scol.Index)
                    Dim tcol As DataGridViewColumn = Me.DataGridView1.Columns("colType")
                    Dim t As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(tcol.Index)
                    Dim ecol As DataGridViewColumn = Me.DataGridView1.Columns("colEnable")
                    Dim e2 As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(ecol.Index)
                    c.Value = "<not set>"
                    t.Value = "<not set>"
                    e2.Value = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The configuration is built from the grid only after a file name is chosen. Any write failure
    ''' is shown in a message box and not rethrown.
    ''' </summary>
    Private Sub btnExport_Click(sender As System.Object, e As System.EventArgs)
        Dim saveFileDialog1 As New System.Windows.Forms.SaveFileDialog()

        '   default to the xappcfg.txt file
        saveFileDialog1.FileName = "xappcfg.txt"

        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim sVideoCfgFile As String = MakeMP700Configuration().MakeMP700ConfigFile()
            '
            '   attempt to write the file
            Try
                Using streamwriter As New System.IO.StreamWriter(saveFileDialog1.FileName)
                    streamwriter.Write(sVideoCfgFile)
                    streamwriter.Close()
                End Using
            Catch e1 As Exception
                MsgBox.Show(Me, "File write error: " & e1.Message, "", MessageBoxButtons.OK)
            End Try
        End If
    End Sub
    '
    Private Sub FillPlayerList()
        '
        'Fill the Player list in the combo box
        '
        cboxPlayer.Items.Clear()
        ' Sorting uses each item's ToString, which is set to name-only just before the item is
        ' added, so the list is alphabetical by player name.
        cboxPlayer.Sorted = True

        ' The player list is re-read from the shared PlayerDataObj instance each time the dialog
        ' loads.
        Dim PlayerObjList As List(Of PlayerObj) = PlayerDataObj.Instance().GetPlayerObjList()
        '
        For Each p As PlayerObj In PlayerObjList
            p.ToStringFormat = PlayerObj.FORMAT_NAME_ONLY
            Dim i As Integer = cboxPlayer.Items.Add(p)
            ' Each item's Tag points back to the player itself, and the selection handler reads it
            ' through Tag.
            cboxPlayer.Items(i).Tag = p
        Next
        ' With no current player, the first entry is selected. Setting SelectedIndex in code does
        ' not raise SelectionChangeCommitted, so mPlayer stays Nothing and the player buttons stay
        ' off until the user picks one. With a known player, the first entry with the same IP is
        ' selected, and an empty IP selects nothing.
        If IsNothing(mPlayer) Then
            If PlayerObjList.Count Then
                cboxPlayer.SelectedIndex = 0
            End If
        ElseIf mPlayer.IPAddress.Length Then
            For Each p As PlayerObj In cboxPlayer.Items
                If p.IPAddress = mPlayer.IPAddress Then
                    cboxPlayer.SelectedItem = p
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads rows 0 to 7 in order into the button list and row 8 into the idle-loop setup. Cell 0
    ''' is read as enabled, 2 as source type, 3 as source value and 4 as play mode. The name in cell
    ''' 1 is not stored.
    ''' </summary>
    Private Function MakeMP700Configuration() As MP500ButtonConfiguration
        Dim bc As New MP500ButtonConfiguration()
        Dim enabled As Boolean
        Dim sourcetype As String
        Dim sourcevalue As String
        Dim playmode As String
        '
        '   The first button (Button 1) starts at row 0
        For y As Integer = 0 To BUTTON_COUNT - 1
            Dim bottoncfg As MP500SingleButtonConfig = New MP500SingleButtonConfig()
            Dim row As DataGridViewRow = DataGridView1.Rows(y)
            ' An empty enable cell converts to False.
            enabled = CBool(row.Cells(0).Value)
            sourcetype = CStr(row.Cells(2).Value)
            sourcevalue = CStr(row.Cells(3).Value)
            playmode = CStr(row.Cells(4).Value)
            '
            bottoncfg.Enabled = enabled
            bottoncfg.SourceType = sourcetype
            bottoncfg.SourceValue = sourcevalue
            bottoncfg.PlayMode = playmode
            bc.ButtonConfigurationList.Add(bottoncfg)
        Next
        '
        '   the idle loop setup is one more row
        Dim row2 As DataGridViewRow = DataGridView1.Rows(BUTTON_COUNT)
        enabled = CBool(row2.Cells(0).Value)
        sourcetype = CStr(row2.Cells(2).Value)
        sourcevalue = CStr(row2.Cells(3).Value)
        playmode = CStr(row2.Cells(4).Value)
        Dim idle As New MP500IdleLoopConfig()
        idle.Enabled = enabled
        idle.SourceType = sourcetype
        idle.SourceValue = sourcevalue
        idle.PlayMode = playmode
        bc.IdleLoopConfiguration = idle
        Return bc
    End Function

    Private Sub btnSetVideos_Click(sender As System.Object, e As System.EventArgs) Handles btnSetVideos.Click
        ' Sends whatever the grid holds now, not the last saved configuration.
        LoadButtonConfigToPlayer()
    End Sub

    Private Sub cboxPlayer_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles cboxPlayer.SelectionChangeCommitted
        ' Stores the user's pick as the target player. This is the only place the player buttons
        ' are turned on after Load.
        Dim p As PlayerObj = cboxPlayer.SelectedItem.Tag
        mPlayer = p
        btnSetVideos.Enabled = True
        btnDisable6Button.Enabled = True
    End Sub

    Private Sub btnOpen_Click(sender As System.Object, e As System.EventArgs) Handles btnOpen.Click
        If DialogOpenButtonConfig.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim bFailed As Boolean = False
            Dim DataTableButtonConfig As DTButtonConfig = Main.DataManager.DataTableButtonConfig
            Dim ConfigurationName As String = DialogOpenButtonConfig.SelectedConfiguration()
            ' Rows.Find looks the name up on the table's primary key and returns Nothing when
            ' there is no match.
            Dim row As DataRow = DataTableButtonConfig.Table.Rows.Find(ConfigurationName)
            If Not IsNothing(row) Then
                Dim sButtoncfg As String = DataTableButtonConfig.GetData(row, DTButtonConfig.Columns.ButtonConfigurationData, "")
                ' An empty stored string counts as a failure, just like a missing row.
                If sButtoncfg.Length Then
                    Dim cfg As MP500ButtonConfiguration = MP500ButtonConfiguration.DeSerialize(sButtoncfg)
                    '
                    '   fill the grid
                    Fill(cfg)
                    '   Set last loaded configuration
                    m_LastLoadedConfiguration = ConfigurationName
                    ' The remembered name and the label change only after the grid has been
                    ' filled.
                    Label1.Text = "Button Configuration: " & ConfigurationName
                Else
                    bFailed = True
                End If
            Else
                bFailed = True
            End If
            If bFailed Then
                MsgBox.Show(Me, "Error opening configuration", "")
            End If
        End If
    End Sub
    '
    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        ' Prefilled with the last opened or saved name, which the user may change.
        DialogSaveButtonConfig.ConfigurationName = m_LastLoadedConfiguration
        If DialogSaveButtonConfig.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim cfg As MP500ButtonConfiguration = MakeMP700Configuration()
            Dim DataTableButtonConfig As DTButtonConfig = Main.DataManager.DataTableButtonConfig
            Dim newName As String = DialogSaveButtonConfig.ConfigurationName
            Dim row As DataRow = DataTableButtonConfig.Table.Rows.Find(DialogSaveButtonConfig.ConfigurationName)
            ' For an existing name, the user is asked to confirm. Answering No returns before
            ' anything is written.
            If Not IsNothing(row) Then
                If MsgBox.Show(Me, newName & " exists. Overwrite?", "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                    Return
                End If
                Dim buttoncfg As String = cfg.Serialize()
                DataTableButtonConfig.SetData(row, DTButtonConfig.Columns.ButtonConfigurationData, buttoncfg)
            Else
                ' A new row gets both its name and its data before it is added to the table.
                row = DataTableButtonConfig.Table.NewRow()
                DataTableButtonConfig.SetData(row, DTButtonConfig.Columns.ButtonConfigurationName, DialogSaveButtonConfig.ConfigurationName)
                Dim buttoncfg As String = cfg.Serialize()
                DataTableButtonConfig.SetData(row, DTButtonConfig.Columns.ButtonConfigurationData, buttoncfg)
                DataTableButtonConfig.Table.Rows.Add(row)
            End If
            Dim newerror As String = ""
            ' Changes reach the database only here. The error text that comes back is not shown,
            ' only a general failure message.
            If Not DataTableButtonConfig.ApplyChangesToDB(newerror) Then
                MsgBox.Show(Me, "Failed to save configuration.", "")
            Else
                '
                '   Save succeeded, so set the last loaded configuration name
                '   so that if we save again we will default to this name.
                If m_LastLoadedConfiguration <> newName Then
                    m_LastLoadedConfiguration = newName
                    Label1.Text = "Button Configuration: " & newName
                End If
            End If
        End If
    End Sub
    '
    Private Sub Fill(bc As MP500ButtonConfiguration)
        ' Mirror of MakeMP700Configuration, using the same cell positions 0, 2, 3 and 4 and
        ' leaving the name cell alone. Item(index) throws if the list holds fewer than
        ' BUTTON_COUNT buttons.
        For index As Integer = 0 To BUTTON_COUNT - 1
            Dim buttoncfg As MP500SingleButtonConfig = bc.ButtonConfigurationList.Item(index)
            Dim viewrow As DataGridViewRow = DataGridView1.Rows(index)
            viewrow.Cells(0).Value = buttoncfg.Enabled
            viewrow.Cells(2).Value = buttoncfg.SourceType
            viewrow.Cells(3).Value = buttoncfg.SourceValue
            viewrow.Cells(4).Value = buttoncfg.PlayMode
        Next
        Dim idlerow As DataGridViewRow = DataGridView1.Rows.Item(BUTTON_COUNT)
        idlerow.Cells(0).Value = bc.IdleLoopConfiguration.Enabled
        idlerow.Cells(2).Value = bc.IdleLoopConfiguration.SourceType
        idlerow.Cells(3).Value = bc.IdleLoopConfiguration.SourceValue
        idlerow.Cells(4).Value = bc.IdleLoopConfiguration.PlayMode
    End Sub
    '
    Private Sub btnDisable6Button_Click(sender As System.Object, e As System.EventArgs) Handles btnDisable6Button.Click
        ' Acts on the current player only. The button is enabled only once mPlayer is set by Load
        ' or by a user selection.
        Dim pl As New List(Of PlayerObj)
        pl.Add(mPlayer)
        Dim mp As New PlayerTNET300
        ' The player helper is set up the same way as in LoadButtonConfigToPlayer, with an empty
        ' first argument and the HTTP port from settings.
        mp.Initialize("", My.Settings.httpServerPort)
        mp.Disable6ButtonConfig(pl)
    End Sub

    Private Sub btnUSBFlashDriveLoader_Click(sender As System.Object, e As System.EventArgs) Handles btnUSBFlashDriveLoader.Click
        ' The USB loader gets a configuration built from the grid as it is now.
        Dim buttonconfig As MP500ButtonConfiguration = MakeMP700Configuration()
        DialogButtonUSBLoader.RunDialog(buttonconfig)
    End Sub

    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
        ' Path.Combine joins "tools" and the page with its anchor, giving
        ' "tools\index.html#button-setup" on Windows.
        HelpManager.ShowHelp(System.IO.Path.Combine("tools", "index.html#button-setup"))
    End Sub
    ''' <summary>
    ''' Loads the named playlist and points each image and video item at a file path. Each such item
    ''' is replaced with a new PlaylistItem whose file name is resolved through the media or image
    ''' tables, and tuner items are replaced with copies. An unknown name or empty stored data
    ''' returns a new, empty PlayListObj.
    ''' </summary>
    Public Function GetPLO(dtm As DTMedia, dti As DTImages, plname As String) As PlayListObj

        Dim mediaFilename As String = ""
        Dim MediaRow As DataRow
        Dim DataTablePlaylistInfo As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
        Dim row As DataRow = DataTablePlaylistInfo.Table.Rows.Find(plname)
        Dim plo As New PlayListObj()
        If Not IsNothing(row) Then
            Dim data As String = DataTablePlaylistInfo.GetData(row, DTPlaylistInfo.cIndex.media_playlist, "")
            If data.Length Then
                plo = PlayListObj.DeSerialize(data)
                For Index As Integer = 0 To plo.PlayList.Count - 1
                    Dim pli As PlaylistItem = plo.PlayList(Index)
                    ' Image items keep their duration. They are looked up by file name in the
                    ' image table, and the path is then read with the media table's column index.
                    If pli.Type = PlaylistItem.PlaylistItemType.pliImage Then
                        mediaFilename = pli.FileName
                        MediaRow = dti.Table.Rows.Find(mediaFilename)
                        Dim p2 As New PlaylistItem()
                        p2.Type = PlaylistItem.PlaylistItemType.pliImage
                        p2.Duration = pli.Duration
                        If Not IsNothing(MediaRow) Then
                            ' The stored file name is passed as the fallback value when the path
                            ' column gives nothing.
                            p2.FileName = dtm.GetData(MediaRow, DTMedia.cIndex.file_path, mediaFilename)
                            plo.PlayList(Index) = p2
                        Else
                            p2.FileName = mediaFilename
                            plo.PlayList(Index) = p2
                        End If
                    ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                        mediaFilename = pli.FileName
                        ' Video items are looked up in the media table. When no row matches, the
                        ' new item keeps the stored file name unchanged.
                        MediaRow = dtm.Table.Rows.Find(mediaFilename)
                        Dim p1 As New PlaylistItem()
                        If Not IsNothing(MediaRow) Then
                            p1.FileName = dtm.GetData(MediaRow, DTMedia.cIndex.file_path, mediaFilename)
                            plo.PlayList(Index) = p1
                        Else
                            p1.FileName = mediaFilename
                            plo.PlayList(Index) = p1
                        End If
                    ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                        ' Tuner items carry no file, so a copy replaces the original entry. Items
                        ' of any other type stay as deserialized.
                        Dim p As PlaylistItem = pli.Copy()
                        plo.PlayList(Index) = p
                    End If
                Next
            End If
        End If
        Return plo
    End Function


    ''' <summary>
    ''' Builds a one-player list with the current player and pushes a configuration made from the
    ''' grid's current contents to it.
    ''' </summary>
    Private Sub LoadButtonConfigToPlayer()
        Dim l As New List(Of PlayerObj)
        l.Add(mPlayer)
        Dim p As MP500ButtonConfiguration = MakeMP700Configuration()
        Dim mp As New PlayerTNET300
        mp.Initialize("", My.Settings.httpServerPort)
        mp.LoadButtonConfiguration(l, p)
    End Sub

End Class
