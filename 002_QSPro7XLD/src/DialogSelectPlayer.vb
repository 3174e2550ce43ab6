''' <summary>
''' Dialog for choosing one or more players and running LoadPlay or StopPlayer on them through
''' PlayerTNET300. On load it fills a checked player list from the PlayerDataObj singleton,
''' pre-checking the player whose MAC was set by PresetSelectedPlayer. It then fills the playlist
''' and layout combo boxes from Main.DataManager tables, labelling each entry as "name -
''' description". The load and stop buttons build a player list from the checked entries and create
''' a PlayerTNET300 on the configured HTTP port. For loading, the labels are cut back at " - " to
''' get the names sent with the players.
''' </summary>
Public Class DialogSelectPlayer

	''' <summary>
	''' Compared with each player's MACAddress when the list is filled; set only through
	''' PresetSelectedPlayer.
	''' </summary>
	Private m_SelectedPlayerMAC As String = ""

	Public Sub PresetSelectedPlayer(ByVal playerMAC As String)
		' Only read by FillPlayerList, which runs from Load, so this must be called before the
		' form is shown to take effect.
		m_SelectedPlayerMAC = playerMAC
	End Sub

	Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub DialogSelectPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		FillPlayerList()
		FillComboBoxes()
	End Sub

	Private Sub FillPlayerList()

		clbPlayers.Items.Clear()
		Dim playerList As List(Of PlayerObj) = PlayerDataObj.Instance().GetPlayerObjList
		For Each player As PlayerObj In playerList
			' Each player gets format 0 before it is added, so every entry in the list uses the
			' same ToStringFormat.
			player.ToStringFormat = 0
			Dim ind As Integer = clbPlayers.Items.Add(player)
			' Add returns the new entry's index, which is used to check it; every player whose MAC
			' equals the preset gets checked.
			If player.MACAddress = m_SelectedPlayerMAC Then clbPlayers.SetItemChecked(ind, True)
		Next

	End Sub

	Private Sub FillComboBoxes()

		'Playlist and layout combo
		Dim dm As DataManagerQS = Main.DataManager
		For Each plinfoRow As DataRow In dm.DataTablePlaylistInfo.Table.Rows
			Dim FriendlyPLName As String = MakeFriendlyPLName(dm.DataTablePlaylistInfo, plinfoRow)
			cboxPlaylist.Items.Add(FriendlyPLName)
		Next
		' Count converts to Boolean, so any nonzero row count selects the first playlist; with no
		' rows nothing is selected and Text stays empty.
		If dm.DataTablePlaylistInfo.Table.Rows.Count Then cboxPlaylist.SelectedIndex = 0

		' Kept before Clear so the same layout label can be selected again after the list is
		' rebuilt.
		Dim curSelectedTemplate As String = cboxTemplate.Text
        cboxTemplate.Items.Clear()

        cboxTemplate.Items.Add("Fullscreen (no layout)") 'Add template to fill entire screen

        'Add templates from DB
		For Each templateRow As DataRow In dm.DataTableTemplateInfo.Table.Rows
			Dim friendlyName As String = MakeFriendlyLayoutName(dm.DataTableTemplateInfo, templateRow)
            cboxTemplate.Items.Add(friendlyName)
        Next

		' If the old label is gone, index 0 selects the fullscreen entry.
		If cboxTemplate.Items.Contains(curSelectedTemplate) Then
			cboxTemplate.SelectedItem = curSelectedTemplate
		Else
			cboxTemplate.SelectedIndex = 0
		End If

	End Sub

	'--------------------------------------------------------------------------
	Private Sub btnLoadPlayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadPlayer.Click

		If clbPlayers.CheckedItems.Count = 0 Then
			NoPlayerSelectedBox()
			Exit Sub
		End If

		Dim playerList As List(Of PlayerObj) = GetPlayerObjList()
		Dim tnet As New PlayerTNET300
		tnet.Initialize("", My.Settings.httpServerPort) 'We are not worried about obtaining the media library here.
		Dim PLname As String = GetPLNameFromFriendlyName(cboxPlaylist.Text)
		' The layout label is trimmed the same way; "Fullscreen (no layout)" has no " - " and
		' passes through whole.
		Dim templateName As String = GetPLNameFromFriendlyName(cboxTemplate.Text)
		tnet.LoadPlay(playerList, PLname, templateName)

	End Sub

	Private Sub btnAssignPlaylist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

	End Sub

	Private Sub btnConfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

		If clbPlayers.CheckedItems.Count = 0 Then
			NoPlayerSelectedBox()
			Exit Sub
		End If

		Dim playerList As List(Of PlayerObj) = GetPlayerObjList()

	End Sub

	Private Function GetPlayerObjList() As List(Of PlayerObj)

		Dim pdo As PlayerDataObj = PlayerDataObj.Instance()
		Dim playerList As New List(Of PlayerObj)
		For Each player As PlayerObj In clbPlayers.CheckedItems
			' Each checked entry is fetched again by MAC from PlayerDataObj, so the list holds the
			' objects that store returns, not the list entries themselves.
			playerList.Add(pdo.GetPlayerObj(player.MACAddress))
		Next

		Return playerList
	End Function

	Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click

		If clbPlayers.CheckedItems.Count = 0 Then
			NoPlayerSelectedBox()
			Exit Sub
		End If

		Dim playerList As List(Of PlayerObj) = GetPlayerObjList()
		Dim tnet As New PlayerTNET300
		tnet.Initialize("", My.Settings.httpServerPort) 'We are not worried about obtaining the media library here.
		tnet.StopPlayer(playerList)
	End Sub

	Private Sub NoPlayerSelectedBox()
		CodeProject.Dialog.MsgBox.Show(Me, "No Players Selected", "")
	End Sub

	Private Function GetPLNameFromFriendlyName(ByVal FriendlyName As String) As String
		' Everything from the first " - " on is dropped, so "Lobby - Morning loop" gives "Lobby";
		' IndexOf of -1 (no separator) or 0 (label starting with it) leaves the label whole.
		Dim index As Integer = FriendlyName.IndexOf(" - ")
		Dim PLname As String = FriendlyName
		If index > 0 Then PLname = FriendlyName.Remove(index)
		Return PLname
	End Function

	Private Function MakeFriendlyPLName(ByVal dtp As DTPlaylistInfo, ByVal plinfoRow As DataRow) As String
		Dim PLName As String = dtp.GetData(plinfoRow, 0, "?")
		Dim PLDescription As String = dtp.GetData(plinfoRow, 1, "?")
		' With name "Promo" and description "Weekend ads" this gives "Promo - Weekend ads"; an
		' empty description leaves "Promo", which GetPLNameFromFriendlyName returns unchanged.
		If PLDescription.Length > 0 Then PLName = PLName & " - " & PLDescription
		Return PLName
	End Function

	Private Function MakeFriendlyLayoutName(ByVal dtp As DTTemplateInfo, ByVal templateRow As DataRow) As String
		Dim LayoutName As String = dtp.GetData(templateRow, 0, "?")
		Dim LayoutDescription As String = dtp.GetData(templateRow, 1, "?")
		' Uses the same " - " joining as playlist labels, so layout labels are cut back the same
		' way.
		If LayoutDescription.Length > 0 Then LayoutName = LayoutName & " - " & LayoutDescription
		Return LayoutName
	End Function

    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectAll.Click
        For i As Integer = 0 To clbPlayers.Items.Count - 1
            clbPlayers.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub btnSelectNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectNone.Click
        For i As Integer = 0 To clbPlayers.Items.Count - 1
            clbPlayers.SetItemChecked(i, False)
        Next
    End Sub

	Private Sub btnPickLayout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPickLayout.Click

		Dim LayoutName As String = ""
		' The current label is passed in as the starting choice; on OK, LayoutName receives the
		' label that was picked.
		If DialogPickLayout.ShowLayoutPicker(CStr(cboxTemplate.SelectedItem), LayoutName) = System.Windows.Forms.DialogResult.OK Then
			For i As Integer = 0 To cboxTemplate.Items.Count - 1
				' Only an exact text match is selected; if none matches, the combo keeps its
				' previous selection.
				If CStr(cboxTemplate.Items(i)) = LayoutName Then
					cboxTemplate.SelectedIndex = i
					Exit Sub
				End If
			Next
		End If

	End Sub

End Class
