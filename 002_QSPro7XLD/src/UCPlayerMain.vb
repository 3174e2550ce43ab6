' A user control that lets the operator choose players in the embedded player table, pick a
' playlist, layout or schedule, and send load or stop commands to those players through
' PlayerTNET300. All refreshing is driven by events from Main. DataInitialized builds the
' fullscreen preview and fills the three dropdowns. The table-changed events refill one dropdown
' each, and SelectedPlayerChanged redraws the status side for one player. Two fields carry state
' between handlers: the active MAC address set by UpdatePlayer, and the fullscreen bitmap that
' InitializePanel must create before the template dropdown can show it. Dropdown texts follow a
' "name - description" format that GetPLNameFromFriendlyName splits back into the table key.
Option Strict On
Public Class UCPlayerMain
    ''' <summary>
    ''' MAC address of the player last passed to UpdatePlayer. It is empty until the first selection
    ''' event, and it is stored even when that player is disabled.
    ''' </summary>
    Private mActiveMacAddr As String = ""
    ''' <summary>
    ''' A 160x90 black bitmap used as the thumbnail of the "Fullscreen (no layout)" entry. It stays
    ''' Nothing until InitializePanel runs.
    ''' </summary>
    Private fscreenPreview As Bitmap = Nothing

    Public ReadOnly Property ActiveMACAddress() As String
        Get
            Return mActiveMacAddr
        End Get
    End Property

    Public Sub New()
        InitializeComponent()

        ' All dropdown refreshes and player updates arrive through these Main events, so the
        ' control shows nothing useful until Main raises DataInitialized.
        AddHandler Main.DataInitialized, AddressOf InitializePanel
        AddHandler Main.SelectedPlayerChanged, AddressOf UpdatePlayer
        AddHandler Main.PlaylistInfoTableChanged, AddressOf PlaylistInfoTableChanged
        AddHandler Main.TemplateInfoTableChanged, AddressOf TemplateInfoTableChanged
        AddHandler Main.ScheduleInfoTableChanged, AddressOf ScheduleInfoTableChanged
    End Sub

    ''' <summary>
    ''' Sends the chosen playlist and layout to every player currently selected in the table, not
    ''' only to the active one. The PlayerTNET300 is initialised with an empty first argument and
    ''' the configured HTTP server port.
    ''' </summary>
    Private Sub btnLoadPlayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadPlayer.Click
        Dim lst As List(Of PlayerObj) = UcPlayerTable1.GetSelectedPlayers()
        Dim ptnet As New PlayerTNET300()
        ptnet.Initialize("", CInt(My.Settings.httpServerPort))

        Dim plName As String = GetPLNameFromFriendlyName(cboxPlaylist.Text)
        ' Value holds the template key, not the display text. For the fullscreen entry both are
        ' "Fullscreen (no layout)".
        Dim templateName As String = CType(cboxTemplate.SelectedItem, cbLayoutItem).Value

        ptnet.LoadPlay(lst, plName, templateName)
    End Sub

    Private Sub btnPlayerStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlayerStatus.Click
        ' Works on the single player shown in the panel (mActiveMacAddr), unlike the load and stop
        ' buttons, which use the table selection.
        Dim pobj As PlayerObj = PlayerDataObj.Instance().GetPlayerObj(mActiveMacAddr)
        Dim ptnet As New PlayerTNET300()
        ptnet.FileManager(pobj)
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Dim lst As List(Of PlayerObj) = UcPlayerTable1.GetSelectedPlayers()
        Dim ptnet As New PlayerTNET300()
        ptnet.Initialize("", CInt(My.Settings.httpServerPort))
        ptnet.StopPlayer(lst)
    End Sub

    ''' <summary>
    ''' The preview bitmap is built first because TemplateInfoTableChanged inserts it as the
    ''' fullscreen entry's image. The three dropdowns are then filled from the current tables.
    ''' </summary>
    Public Sub InitializePanel(ByVal dm As DataManagerQS)
        Dim gp As New LayoutLib.LayoutGraphicsPanel(160, 90)
        fscreenPreview = gp.GenerateBitmapImage(160, 90, Color.Black)

        PlaylistInfoTableChanged()
        TemplateInfoTableChanged()
        ScheduleInfoTableChanged()
    End Sub

    ''' <summary>
    ''' When several players are selected (multiEnabled), the group commands stay enabled whatever
    ''' the active player's state. In single mode every control follows enabled.
    ''' </summary>
    Private Sub UpdatePlayer(ByVal enabled As Boolean, ByVal macAddr As String, ByVal ip As String, ByVal player_name As String, ByVal multiEnabled As Boolean)
        'display player macaddr, ip address, and names
        'display player current status
        'enable player control buttons
        If multiEnabled Then
            btnLoadPlayer.Enabled = True
            btnStop.Enabled = True
            ' The status button acts only on mActiveMacAddr, so even in multi mode it depends on
            ' whether that one player is enabled.
            btnPlayerStatus.Enabled = enabled
            cboxPlaylist.Enabled = True
            cboxTemplate.Enabled = True
            btnPickLayout.Enabled = True
            lbPlayList.Enabled = True
            btnStopScheduler.Enabled = True
            btnLoadedSchedule.Enabled = True
            cbSchedules.Enabled = True
        Else
            btnLoadPlayer.Enabled = enabled
            btnStop.Enabled = enabled
            btnPlayerStatus.Enabled = enabled
            cboxPlaylist.Enabled = enabled
            cboxTemplate.Enabled = enabled
            btnPickLayout.Enabled = enabled
            lbPlayList.Enabled = enabled
            btnStopScheduler.Enabled = enabled
            btnLoadedSchedule.Enabled = enabled
            cbSchedules.Enabled = enabled
        End If

        'update the labels
        txtIPAddress.Text = ip
        txtPlayerName.Text = player_name
        mActiveMacAddr = macAddr
        If enabled = True Then
            ' Reads the cached status of this player by MAC address. It supplies both the
            ' "currently playing" labels and the schedule labels.
            Dim psobj As PlayerStatusObj.StatusItem = PlayerStatusObj.Instance.GetStatusItem(macAddr)

            'load the "currently playing" displays
            lblCurrentTemplate.Text = psobj.template
            lblCurrentVideo.Text = psobj.video
            'load the Schedule status dispaly
            lblCurrentSchedule.Text = psobj.schedule
            lblCurrentSchedulePL.Text = psobj.schedule_pl
            lblCurrentScheduleLayout.Text = psobj.schedule_layout

            'if a schedule is loaded, show the schedule instead of the playlist and layout
            If psobj.schedule.Length <> 0 AndAlso psobj.schedule <> "<none>" Then
                FillLoadedPlayListAndTemplateForSchedule(psobj.schedule)
                Exit Sub
            Else
                ' Clears any schedule name left from the previously shown player.
                lblLoadedSchedule.Text = ""
            End If

            'load the playlist from config database
            FillLoadedPlayList(macAddr)
            FillLoadedLayout(macAddr)

            'write the "out of date" display
            SetChangeStatus(macAddr)
        Else
            ' A disabled player shows "..." placeholders, and its last-loaded list is reset to a
            ' single "..." entry.
            txtIPAddress.Text = "..."
            txtPlayerName.Text = "..."

            lblCurrentTemplate.Text = "..."
            lblCurrentVideo.Text = "..."
            lblLoadedPlaylist.Text = "..."
            lblLoadedLayout.Text = "..."
            lboxLastLoadedPlayList.Items.Clear()
            lboxLastLoadedPlayList.Items.Add("...")
            lblLoadedSchedule.Text = "..."

            ' Hides the out-of-date markers so a disabled panel shows no stale warnings.
            SetPlaylistOutOfDate(False)
            SetLayoutOutOfDate(False)
        End If
    End Sub

    ''' <summary>
    ''' Shows the playlist last stored for this player in PlayerDataObj: its name in the label and
    ''' each item's FileName in the list. An empty playlist shows a single placeholder line.
    ''' </summary>
    Private Sub FillLoadedPlayList(ByVal macAddr As String)
        lboxLastLoadedPlayList.Items.Clear()

        Dim pllo As PlayListObj = PlayerDataObj.Instance.GetPlayListObj(macAddr)
        lblLoadedPlaylist.Text = pllo.PlayListName
        If pllo.PlayList.Count = 0 Then
            lboxLastLoadedPlayList.Items.Add("<empty play list>")
            Exit Sub
        End If

        For Each pli As PlaylistItem In pllo.PlayList
            Dim plName As String = pli.FileName
            lboxLastLoadedPlayList.Items.Add(plName)
        Next
    End Sub

    Private Sub cboxPlaylist_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxPlaylist.SelectedIndexChanged
        'populate the PLMember list of media titles with the names of the selected play list
        Dim plName As String = GetPLNameFromFriendlyName(cboxPlaylist.Text)
        FillPlaylist(plName)
    End Sub

    ''' <summary>
    ''' Looks up a playlist by primary key and deserialises column 2 of its row. An unknown name
    ''' returns a new empty PlayListObj. With insertFullNames, each entry that matches a row in the
    ''' media table, found by using the entry as key, is replaced by column 1 of that row; entries
    ''' with no match stay as they are.
    ''' </summary>
    Private Function GetPlayListObjFromPlaylistTable(ByVal playlist_name As String, ByVal insertFullNames As Boolean) As PlayListObj
        'get the playlist object for the given name
        Dim pi_dr As DataRow = Main.DataManager.DataTablePlaylistInfo.Table.Rows.Find(playlist_name)
        If Not IsNothing(pi_dr) Then
            Dim pllo As PlayListObj = PlayListObj.DeSerialize(CStr(Main.DataManager.DataTablePlaylistInfo.GetData(pi_dr, 2, "")))

            'get the actual file name from the media list based on the short file name
            If insertFullNames Then
                With Main.DataManager.DataTableMedia
                    For i As Integer = 0 To pllo.PlayList.Count - 1
                        Dim med_dr As DataRow = .Table.Rows.Find(pllo.PlayList.Item(i))
                        If Not IsNothing(med_dr) Then pllo.PlayList.Item(i) = CType(med_dr(1), PlaylistItem)
                    Next
                End With
            End If

            Return pllo
        Else
            Return New PlayListObj
        End If
    End Function

    Public Sub PlaylistInfoTableChanged()
        'the playlist data table has changed, update the dropdown with current playlist list
        Dim curPl As String = cboxPlaylist.Text
        cboxPlaylist.Items.Clear()
        Dim itemlist As New List(Of String)

        For Each row As DataRow In Main.DataManager.DataTablePlaylistInfo.Table.Rows
            Dim eitem As String = MakeFriendlyPLName(Main.DataManager.DataTablePlaylistInfo, row)
            itemlist.Add(eitem)
        Next

        itemlist.Sort()
        itemlist.Insert(0, "<none>")
        cboxPlaylist.Items.AddRange(itemlist.ToArray())

        cboxPlaylist.SelectedIndex = 0
        If curPl.Length <> 0 Then
            If cboxPlaylist.Items.Contains(curPl) Then
                cboxPlaylist.SelectedItem = curPl
            ElseIf Main.DataManager.DataTablePlaylistInfo.Table.Rows.Count > 0 Then
                cboxPlaylist.SelectedIndex = 1
            End If
        ElseIf Main.DataManager.DataTablePlaylistInfo.Table.Rows.Count > 0 Then
            'selectedIndex := 1 selects the first entry, make sure there is an entry before selecting
            cboxPlaylist.SelectedIndex = 1
        End If
        ' Refills the member list from whatever is now selected, using the key rather than the
        ' display text.
        Dim plName As String = GetPLNameFromFriendlyName(cboxPlaylist.Text)
        FillPlaylist(plName)
    End Sub

    Private Sub FillPlaylist(ByVal plname As String)
        'populate the PLMember list of media titles with the names of the selected play list
        lbPlayList.Items.Clear()

        Dim plo As PlayListObj
        Dim pi_dr As DataRow = Main.DataManager.DataTablePlaylistInfo.Table.Rows.Find(plname)
        If Not IsNothing(pi_dr) Then
            plo = PlayListObj.DeSerialize(CStr(Main.DataManager.DataTablePlaylistInfo.GetData(pi_dr, 2, "")))
        Else
            plo = New PlayListObj
        End If

        If plo.PlayList.Count = 0 Then
            lbPlayList.Items.Add("<empty play list>")
            Exit Sub
        End If

        For Each pli As PlaylistItem In plo.PlayList
            Dim plItemName As String = pli.FileName
            lbPlayList.Items.Add(plItemName)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the layout dropdown from the template table: column 0 is the key, and column 4 is
    ''' the file path used to fetch a preview. Items are sorted by display text, then the fullscreen
    ''' entry is put at index 0. The previous choice is matched by display Text, and if nothing
    ''' matches the selection stays on fullscreen.
    ''' </summary>
    Public Sub TemplateInfoTableChanged()
        Dim curTemplate As String = cboxTemplate.Text
        cboxTemplate.Items.Clear()
        Dim itemlist As New List(Of cbLayoutItem)
        Dim eitem As cbLayoutItem = Nothing

        For Each row As DataRow In Main.DataManager.DataTableTemplateInfo.Table.Rows
            Dim tname As String = CType(Main.DataManager.DataTableTemplateInfo.GetData(row, 0, "?"), String)
            Dim filepath As String = CType(Main.DataManager.DataTableTemplateInfo.GetData(row, 4, ""), String)
            Dim friendlyName As String = MakeFriendlyLayoutName(Main.DataManager.DataTableTemplateInfo, row)
            Dim pbImage As Bitmap = PreviewManager.Instance.GetPreview(filepath)
            eitem = New cbLayoutItem(friendlyName, tname, pbImage)
            itemlist.Add(eitem)
        Next

        Dim llc As New LayoutItemComparer
        itemlist.Sort(llc)
        cboxTemplate.Items.AddRange(itemlist.ToArray())
        ' Inserted after sorting so the fullscreen entry stays first. Its image is Nothing if
        ' InitializePanel has not run yet.
        eitem = New cbLayoutItem("Fullscreen (no layout)", "Fullscreen (no layout)", fscreenPreview)
        cboxTemplate.Items.Insert(0, eitem)


        cboxTemplate.SelectedIndex = 0
        For Each item1 As cbLayoutItem In cboxTemplate.Items
            If item1.Text = curTemplate Then
                cboxTemplate.SelectedItem = item1
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Orders layout entries by their display text using String.Compare, which is case- and
    ''' culture-sensitive.
    ''' </summary>
    Private Class LayoutItemComparer
        Implements IComparer(Of cbLayoutItem)

        Public Function Compare(ByVal li1 As cbLayoutItem, ByVal li2 As cbLayoutItem) As Integer Implements System.Collections.Generic.IComparer(Of cbLayoutItem).Compare
            Return String.Compare(li1.Text, li2.Text)
        End Function
    End Class

    ''' <summary>
    ''' One dropdown entry. ToString supplies the shown Text, Value is the template key sent to
    ''' players and dialogs, and previewImg feeds the thumbnail panel.
    ''' </summary>
    Private Class cbLayoutItem
        Public Text As String = ""
        Public Value As String = ""
        Public previewImg As Bitmap

        Public Overrides Function ToString() As String
            Return Text
        End Function

        Public Sub New(ByVal cbText As String, ByVal cbValue As String, ByVal pimg As Bitmap)
            Text = cbText
            Value = cbValue
            previewImg = pimg
        End Sub
    End Class

    Private Sub FillLoadedLayout(ByVal macaddr As String)
        Dim lobj As String = PlayerDataObj.Instance.GetLoadedLayout(macaddr)
        lblLoadedLayout.Text = lobj
    End Sub

    Private Sub TreeView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' Cuts at the first " - " found after position 0. "Lobby - Main hall" gives "Lobby", and a
    ''' name without the separator is returned whole. A playlist whose own name contains " - " is
    ''' cut at that point too.
    ''' </summary>
    Private Function GetPLNameFromFriendlyName(ByVal FriendlyName As String) As String
        Dim index As Integer = FriendlyName.IndexOf(" - ")
        Dim retval As String = FriendlyName
        If index > 0 Then
            retval = FriendlyName.Remove(index)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Builds "name - description" from columns 0 and 1. An empty description gives the bare name,
    ''' which GetPLNameFromFriendlyName then returns unchanged.
    ''' </summary>
    Private Function MakeFriendlyPLName(ByVal dtp As DTPlaylistInfo, ByVal plinfoRow As DataRow) As String
        Dim plName As String = CStr(dtp.GetData(plinfoRow, 0, "?"))
        Dim desc As String = CStr(dtp.GetData(plinfoRow, 1, "?"))
        If desc.Length > 0 Then plName = plName & " - " & desc
        Return plName
    End Function
    Private Function MakeFriendlyLayoutName(ByVal dtp As DTTemplateInfo, ByVal templateRow As DataRow) As String
        Dim tmpName As String = CStr(dtp.GetData(templateRow, 0, "?"))
        Dim desc As String = CStr(dtp.GetData(templateRow, 1, "?"))
        If desc.Length > 0 Then tmpName = tmpName & " - " & desc
        Return tmpName
    End Function

    Private Sub SetPlaylistOutOfDate(ByVal setval As Boolean)
        lblPlaylistOutofDate.Visible = setval
        lblPlaylistOutofDateImage.Visible = setval
    End Sub

    Private Sub SetLayoutOutOfDate(ByVal setval As Boolean)
        lblLayoutOutofDate.Visible = setval
        lblLayoutOutofDateImage.Visible = setval
    End Sub

    ''' <summary>
    ''' Asks PlayerDataObj for this player's two change flags and shows or hides the playlist and
    ''' layout out-of-date markers to match.
    ''' </summary>
    Private Sub SetChangeStatus(ByVal macAddr As String)
        Dim PLdf As Boolean, Ldf As Boolean
        PlayerDataObj.Instance.GetPLandLayoutChangeStatus(macAddr, PLdf, Ldf)
        SetPlaylistOutOfDate(PLdf)
        SetLayoutOutOfDate(Ldf)
    End Sub

    ''' <summary>
    ''' Shows the thumbnail stored with the chosen entry. For fullscreen this is the black bitmap
    ''' from InitializePanel.
    ''' </summary>
    Private Sub cboxTemplate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxTemplate.SelectedIndexChanged
        'update the preview thumnail with the template selected
        Dim cbo As cbLayoutItem = CType(cboxTemplate.SelectedItem, cbLayoutItem)
        pnlLayoutPreview.BackgroundImage = cbo.previewImg
    End Sub

    Private Sub btnPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublish.Click
        ' Acts only when a schedule is selected, and passes the schedule's Name key rather than
        ' its friendly text.
        If IsNothing(cbSchedules.SelectedItem) = False Then
            Dim SelectedScheduleItem As CBoxItem = CType(cbSchedules.SelectedItem, CBoxItem)
            DialogSchedulePublish.RunDialog(SelectedScheduleItem.Name)
        End If
    End Sub

    ''' <summary>
    ''' Derives the playlist key and template key the same way btnLoadPlayer does, but hands them to
    ''' the publish dialog instead of sending them to players.
    ''' </summary>
    Private Sub btnPublishPLAndLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublishPLandLayout.Click
        'get playlist xml from PL info table
        Dim plname As String = GetPLNameFromFriendlyName(cboxPlaylist.Text)

        'get the template from the cboxTemplate selection
        Dim templateName As String = CType(cboxTemplate.SelectedItem, cbLayoutItem).Value

        DialogPublish.RunDialog(plname, templateName)
    End Sub

    ''' <summary>
    ''' Rebuilds the schedule dropdown from columns 0 (name) and 1 (description), sorted with
    ''' CBoxItemComparer. The previous item is searched by IndexOf. If it is not found and rows
    ''' exist, the first schedule is selected. An empty table leaves no selection, which the publish
    ''' and load buttons check for.
    ''' </summary>
    Public Sub ScheduleInfoTableChanged()
        Dim curSchedule As CBoxItem = CType(cbSchedules.SelectedItem, CBoxItem)
        Dim itemlist As New List(Of CBoxItem)
        cbSchedules.Items.Clear()

        For Each row As DataRow In Main.DataManager.DataTableScheduleInfo2.Table.Rows
            Dim sname As String = CType(Main.DataManager.DataTableScheduleInfo2.GetData(row, 0, "?"), String)
            Dim desc As String = CType(Main.DataManager.DataTableScheduleInfo2.GetData(row, 1, "?"), String)
            Dim eitem As New CBoxItem(sname, CBoxItem.MakeFriendlyName(sname, desc), Nothing)
            itemlist.Add(eitem)
        Next

        Dim llc As New CBoxItem.CBoxItemComparer
        itemlist.Sort(llc)
        cbSchedules.Items.AddRange(itemlist.ToArray())

        Dim selIdx As Integer = -1
        If IsNothing(curSchedule) = False Then selIdx = cbSchedules.Items.IndexOf(curSchedule)
        If selIdx < 0 AndAlso Main.DataManager.DataTableScheduleInfo2.Table.Rows.Count() <> 0 Then selIdx = 0
        If selIdx >= 0 Then cbSchedules.SelectedIndex = selIdx
    End Sub

    ''' <summary>
    ''' Loads the chosen schedule on every selected player. With no schedule chosen, a message box
    ''' is shown and nothing is sent.
    ''' </summary>
    Private Sub btnLoadedSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadedSchedule.Click
        Dim lst As List(Of PlayerObj) = UcPlayerTable1.GetSelectedPlayers()
        Dim sel As CBoxItem = CType(cbSchedules.SelectedItem, CBoxItem)
        If IsNothing(sel) Then
            CodeProject.Dialog.MsgBox.Show("Invalid schedule", "")
            Return
        End If

        Dim ScheduleName As String = sel.Name
        Dim ptnet As New PlayerTNET300()
        ptnet.Initialize("", CInt(My.Settings.httpServerPort))
        ptnet.LoadSchedule(lst, ScheduleName)
    End Sub

    ''' <summary>
    ''' Stops the scheduler on every player selected in the table.
    ''' </summary>
    Private Sub btnStopScheduler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopScheduler.Click
        Dim lst As List(Of PlayerObj) = UcPlayerTable1.GetSelectedPlayers()
        Dim ptnet As New PlayerTNET300()
        ptnet.Initialize("", CInt(My.Settings.httpServerPort))
        ptnet.StopScheduler(lst)
    End Sub

    ''' <summary>
    ''' Opens the picker with the current template key. On OK the returned key is matched against
    ''' each entry's Value; if none matches, the selection is left unchanged.
    ''' </summary>
    Private Sub btnPickLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickLayout.Click
        Dim retValue As String = ""
        If DialogPickLayout.ShowLayoutPicker(CType(cboxTemplate.SelectedItem, cbLayoutItem).Value, retValue) = DialogResult.OK Then
            For i As Integer = 0 To cboxTemplate.Items.Count - 1
                If CType(cboxTemplate.Items(i), cbLayoutItem).Value = retValue Then
                    cboxTemplate.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows the schedule view: placeholders for playlist and layout, the schedule name, and both
    ''' out-of-date markers hidden.
    ''' </summary>
    Private Sub FillLoadedPlayListAndTemplateForSchedule(ByVal ScheduleName As String)
        'a schedule is loaded: the player reports no playlist files, and the schedule can change the layout
        lboxLastLoadedPlayList.Items.Clear()
        lblLoadedPlaylist.Text = "<schedule loaded>"
        lboxLastLoadedPlayList.Items.Add("<empty play list>")
        lblLoadedLayout.Text = "<schedule loaded>"
        lblLoadedSchedule.Text = ScheduleName
        SetPlaylistOutOfDate(False)
        SetLayoutOutOfDate(False)
    End Sub

    Public Sub UpdateLastLoadedItemsForScheduleChange(ByVal macaddr As String, ByVal schedule As String)
        If Not (schedule.Length <> 0 AndAlso schedule <> "<none>") Then
            FillLoadedPlayList(macaddr)
            FillLoadedLayout(macaddr)
            SetChangeStatus(macaddr)
            Return
        End If
        FillLoadedPlayListAndTemplateForSchedule(schedule)
    End Sub

    ''' <summary>
    ''' Filters the player table live on each keystroke.
    ''' </summary>
    Private Sub tbPlayerFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPlayerFilter.TextChanged
        UcPlayerTable1.ApplyFilter(tbPlayerFilter.Text)
    End Sub

    Private Sub btnClearSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSearch.Click
        ' Setting the text raises TextChanged, which passes the empty filter on to the player
        ' table.
        tbPlayerFilter.Text = ""
    End Sub
End Class
