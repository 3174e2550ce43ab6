Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports NUnit.Framework
Imports QSPro7X_LD
Imports TorriLix

''' <summary>
''' The program's channel and playlist jobs, run from its Channels and Playlists panels
''' through their buttons, grid icons and editor dialogs, against the program's database.
''' </summary>
<TestFixture>
Public Class ChannelsAndPlaylistsTests

    ''' <summary>
    ''' The program is started once for the whole fixture, so every test shares one main form and
    ''' one database; each test therefore uses its own channel names, playlist names and player MACs
    ''' so that rows left by another test do not collide.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub StartProgram()
        ProgramHost.Start()
    End Sub

    ''' <summary>
    ''' Read through the running main form each time, so tests always use the DataManager that the
    ''' program itself is using.
    ''' </summary>
    Private Shared ReadOnly Property DM As DataManagerQS
        Get
            Return ProgramHost.MainForm.DataManager
        End Get
    End Property

    ''' <summary>The rows of a table as the database file holds them.</summary>
    Private Shared Function DbRows(table As String) As DataRowCollection
        ' A separate connection on the database file, apart from the program's DataManager, so the
        ' asserts see what really reached disk rather than the program's in-memory tables.
        Dim dt As New DataTable()
        Using conn As New VistaDB.Provider.VistaDBConnection("Data Source=" & ProgramHost.DatabaseFile)
            conn.Open()
            ' The table name is pasted into the SQL, so only the fixed names the tests pass belong
            ' here.
            Using da As New VistaDB.Provider.VistaDBDataAdapter("SELECT * FROM " & table, conn)
                da.Fill(dt)
            End Using
        End Using
        Return dt.Rows
    End Function

    ''' <summary>Waits up to 10 s for the program to finish a handler that a test answered.</summary>
    Private Shared Function WaitFor(cond As Func(Of Boolean)) As Boolean
        ' Polls every 100 ms; it returns False on timeout instead of throwing, so the caller's
        ' Assert.IsTrue reports the failure.
        Dim deadline As Date = Now.AddSeconds(10)
        Do Until cond()
            If Now > deadline Then Return False
            Threading.Thread.Sleep(100)
        Loop
        Return True
    End Function

    Private Shared Function DbRow(table As String, key As String) As DataRow
        ' Matches on the first column, the key, as a string; FirstOrDefault gives Nothing when no
        ' row matches, which the deletion tests rely on.
        Return DbRows(table).Cast(Of DataRow).FirstOrDefault(Function(r) CStr(r(0)) = key)
    End Function

    ''' <summary>Shows a panel with its toolbar button and returns the panel (a private field of Main).</summary>
    Private Shared Function ShowPanel(Of T As Control)(button As ToolStripButton, field As String) As T
        ' The click and the field read both run on the UI thread, and the value comes back through
        ' Ui; a wrong field name makes GetField return Nothing and GetValue throw.
        Return ProgramHost.Ui(Function()
                                  button.PerformClick()
                                  Return CType(GetType(Main).GetField(field, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(ProgramHost.MainForm), T)
                              End Function)
    End Function

    ''' <summary>Clicks a grid icon of the row whose first column holds key, as a mouse click does.</summary>
    Private Shared Sub ClickIcon(grid As ZENVAFENDataGridView, key As String, column As String)
        ' Post returns without waiting, because the click may open a modal editor or a message box
        ' that blocks the UI thread until the test answers it.
        ProgramHost.Post(Sub()
                             ' First throws if no bound row has the key, so the row must already
                             ' be in the grid's data before the click.
                             Dim row = grid.DGV.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(CType(r.DataBoundItem, DataRowView).Row(0)) = key)
                             ' Calls DataGridView's protected OnCellClick through reflection,
                             ' which raises CellClick for that column and row just as a mouse
                             ' click would.
                             GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid.DGV, New Object() {New DataGridViewCellEventArgs(grid.DGV.Columns(column).Index, row.Index)})
                         End Sub)
    End Sub

    Private Shared Sub AddChannel(name As String, type As DTChannelInfo.Channel_Types, data As String)
        ProgramHost.Ui(Sub()
                           Dim t = DM.DataTableChannelInfo
                           Dim dr = t.Table.NewRow()
                           ' Columns are name, type (as the enum's name), description and data,
                           ' the order the editor tests later read back as channel_type,
                           ' description and channel_data.
                           dr(0) = name : dr(1) = type.ToString : dr(2) = "" : dr(3) = data
                           t.Table.Rows.Add(dr)
                           Dim err As String = ""
                           ' The row goes to the database through the program's own table object;
                           ' a failed write surfaces as an exception carrying the program's
                           ' message.
                           If Not t.ApplyChangesToDB(err) Then Throw New Exception(err)
                       End Sub)
    End Sub

    ''' <summary>A playlist of the video the start found, and a player that last loaded it.</summary>
    Private Shared Sub AddPlaylistInUse(name As String, playerMac As String)
        ProgramHost.Ui(Sub()
                           ' clip.mp4 is the video found when the program started, so the playlist
                           ' refers to a file the editor can list.
                           Dim items As New List(Of PlaylistItem) From {New PlaylistItem With {.FileName = "clip.mp4"}}
                           Dim xml As String = New PlayListObj(name, items).Serialize()
                           Dim pt = DM.DataTablePlaylistInfo
                           Dim dr = pt.Table.NewRow()
                           ' Column 3 is left unset; the preview column gets the "no preview" id,
                           ' so no preview file is needed.
                           dr(0) = name : dr(1) = "in use" : dr(2) = xml : dr(4) = PreviewManager.Instance.NoPreviewID
                           pt.Table.Rows.Add(dr)
                           Dim err As String = ""
                           If Not pt.ApplyChangesToDB(err) Then Throw New Exception(err)
                           Dim pl = DM.DataTablePlayerInfo
                           Dim pr = pl.Table.NewRow()
                           For Each c As DataColumn In pl.Table.Columns
                               ' Every string column starts as an empty string so that no string
                               ' column is left null; the columns set next overwrite their share.
                               If c.DataType Is GetType(String) Then pr(c) = ""
                           Next
                           pr("player_mac") = playerMac
                           pr("player_ip") = "127.0.0.9"
                           ' The player holds the same serialized playlist, standing for the
                           ' playlist it last loaded, and pl_changed starts at "N", so a later "Y"
                           ' can only come from the job under test.
                           pr("media_playlist") = xml
                           pr("pl_changed") = "N"c
                           pl.Table.Rows.Add(pr)
                           If Not pl.ApplyChangesToDB(err) Then Throw New Exception(err)
                       End Sub)
    End Sub

    ''' <summary>The player's "playlist changed" flag as the program reads it (PlayerObj).</summary>
    Private Shared Function PlChanged(playerMac As String) As String
        ' Reads the program's in-memory player table on the UI thread, not the file; Rows.Find
        ' needs that table's primary key to be the MAC.
        Return ProgramHost.Ui(Function() CStr(DM.DataTablePlayerInfo.Table.Rows.Find(playerMac)("pl_changed")))
    End Function

    ' New Channel opens the editor with the first free name; OK stores the channel.
    <Test>
    Public Sub NewChannelIsStored()
        Dim panel = ShowPanel(Of UCChannel)(ProgramHost.MainForm.ToolStripBtnChannels, "m_UCChannelPanel")
        ' Posted, since the editor opens modally and would block a Ui call; WaitForForm then picks
        ' up the open dialog.
        ProgramHost.Post(Sub() panel.btnNewChannel.PerformClick())
        Dim dlg = ProgramHost.WaitForForm(Of DialogChannelEditor)()
        ' The fields are filled and OK pressed on the dialog's own thread; DialogResult is read
        ' afterwards, once the click has been handled.
        dlg.Invoke(Sub()
                       StringAssert.StartsWith("Channel ", dlg.tbChannelName.Text)
                       dlg.tbChannelName.Text = "Lobby TV"
                       dlg.cboxChannelType.SelectedItem = "Tuner"
                       dlg.tbDescription.Text = "front desk"
                       dlg.tbChannelData.Text = "14-1"
                       dlg.OK_Button.PerformClick()
                   End Sub)
        ProgramHost.Ui(Sub() Assert.AreEqual(DialogResult.OK, dlg.DialogResult))
        Dim row = DbRow("tbl_channel_info", "Lobby TV")
        Assert.IsNotNull(row)
        ' NUnit compares the two arrays element by element, so all three stored values must match.
        Assert.AreEqual({"Tuner", "front desk", "14-1"}, {row("channel_type"), row("description"), row("channel_data")})
    End Sub

    ' The edit icon opens the channel in the editor; OK stores the changes under the new name.
    <Test>
    Public Sub EditedChannelIsStored()
        AddChannel("News", DTChannelInfo.Channel_Types.Tuner, "7-1")
        ShowPanel(Of UCChannel)(ProgramHost.MainForm.ToolStripBtnChannels, "m_UCChannelPanel")
        ClickIcon(ProgramHost.MainForm.DGVChannels, "News", "editbtn")
        Dim dlg = ProgramHost.WaitForForm(Of DialogChannelEditor)()
        dlg.Invoke(Sub()
                       Assert.AreEqual("7-1", dlg.tbChannelData.Text)
                       dlg.tbChannelName.Text = "News Stream"
                       dlg.cboxChannelType.SelectedItem = "Stream"
                       dlg.tbChannelData.Text = "udp://239.0.0.1:1234"
                       dlg.OK_Button.PerformClick()
                   End Sub)
        ProgramHost.Ui(Sub() Assert.AreEqual(DialogResult.OK, dlg.DialogResult))
        ' The old key must be gone and the new one present, which tells a rename apart from a
        ' stored copy.
        Assert.IsNull(DbRow("tbl_channel_info", "News"))
        Dim row = DbRow("tbl_channel_info", "News Stream")
        Assert.AreEqual({"Stream", "udp://239.0.0.1:1234"}, {row("channel_type"), row("channel_data")})
    End Sub

    ' The delete icon asks, and Yes deletes the channel; "All" deletes every channel.
    <Test>
    Public Sub ChannelsAreDeleted()
        AddChannel("Old", DTChannelInfo.Channel_Types.Browser, "http://127.0.0.1/")
        Dim panel = ShowPanel(Of UCChannel)(ProgramHost.MainForm.ToolStripBtnChannels, "m_UCChannelPanel")
        ClickIcon(ProgramHost.MainForm.DGVChannels, "Old", "deletebtn")
        ' AnswerMessageBox returns the box's text; the delete runs only after Yes, so the row's
        ' removal is polled rather than checked at once.
        StringAssert.StartsWith("Are you sure", ProgramHost.AnswerMessageBox(DialogResult.Yes))
        Assert.IsTrue(WaitFor(Function() DbRow("tbl_channel_info", "Old") Is Nothing))

        AddChannel("Other", DTChannelInfo.Channel_Types.Tuner, "2-1")
        ProgramHost.Post(Sub() panel.btnClearAll.PerformClick())
        ProgramHost.AnswerMessageBox(DialogResult.Yes)
        ' Count 0 covers any channels left by earlier tests too, as "All" clears the whole table.
        Assert.IsTrue(WaitFor(Function() DbRows("tbl_channel_info").Count = 0))
    End Sub

    ' New Playlist opens the editor on "Play List N"; a video and a channel at 10 s are saved
    ' with a preview strip; a second playlist of that name is refused.
    <Test>
    Public Sub NewPlaylistIsStored()
        ' The channel is added before the editor opens so that it shows in the editor's channel
        ' list.
        AddChannel("Lobby Tuner", DTChannelInfo.Channel_Types.Tuner, "14-1")
        Dim panel = ShowPanel(Of UCPlaylistPanel)(ProgramHost.MainForm.ToolStripBtnPlaylists, "m_UCPlaylistPanel")
        ProgramHost.Post(Sub() panel.btnNewPlaylist.PerformClick())
        Dim dlg = ProgramHost.WaitForForm(Of DialogPlayListEditor2)()
        dlg.Invoke(Sub()
                       StringAssert.StartsWith("Play List ", dlg.tbPlaylistName.Text)
                       dlg.tbPlaylistName.Text = "Entrance"
                       dlg.ListView1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "clip.mp4").Selected = True
                       dlg.btnMoveRight.PerformClick()
                       dlg.rbChannels.Checked = True
                       dlg.ListView1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Lobby Tuner").Selected = True
                       dlg.btnMoveRight.PerformClick()
                       ' The second item on the right is the channel, so the 10 s duration goes to
                       ' PlayList(1), as the asserts below check.
                       dlg.ListView2.Items(1).Selected = True
                       dlg.tbImageDuration.Text = "10"
                       dlg.btnApplyImageDuration.PerformClick()
                       dlg.OK_Button.PerformClick()
                   End Sub)
        ProgramHost.Ui(Sub() Assert.AreEqual(DialogResult.OK, dlg.DialogResult))
        Dim row = DbRow("tbl_playlist_info", "Entrance")
        Dim pl = PlayListObj.DeSerialize(CStr(row("media_playlist")))
        Assert.AreEqual({"clip.mp4", "Lobby Tuner"}, pl.PlayList.Select(Function(i) i.FileName).ToArray())
        Assert.AreEqual({PlaylistItem.PlaylistItemType.pliVideo, PlaylistItem.PlaylistItemType.pliChannelTuner}, pl.PlayList.Select(Function(i) i.Type).ToArray())
        Assert.AreEqual(10, pl.PlayList(1).Duration)
        Assert.AreEqual("14-1", pl.PlayList(1).channelData)
        Dim preview As String = CStr(row("preview_id"))
        ' A real preview id, and a file of that name in the previews folder beside the database,
        ' show the strip was made on save.
        Assert.AreNotEqual(PreviewManager.Instance.NoPreviewID, preview)
        Assert.IsTrue(File.Exists(Path.Combine(Path.GetDirectoryName(ProgramHost.DatabaseFile), "previews", preview)))

        ProgramHost.Post(Sub() panel.btnNewPlaylist.PerformClick())
        Dim again = ProgramHost.WaitForForm(Of DialogPlayListEditor2)()
        again.Invoke(Sub() again.tbPlaylistName.Text = "Entrance")
        ' Posted, because the refusal opens a message box that blocks until AnswerMessageBox
        ' closes it; the dialog stays open, so the same one is tried again.
        ProgramHost.Post(Sub() again.OK_Button.PerformClick())
        StringAssert.StartsWith("Playlist name Entrance already exists", ProgramHost.AnswerMessageBox(DialogResult.OK))
        again.Invoke(Sub() again.tbPlaylistName.Text = "a;b")
        ProgramHost.Post(Sub() again.OK_Button.PerformClick())
        StringAssert.Contains("unsupported characters", ProgramHost.AnswerMessageBox(DialogResult.OK))
        again.Invoke(Sub() again.Cancel_Button.PerformClick())
        ' After both refusals and Cancel, nothing under the rejected name reaches the database.
        Assert.IsNull(DbRow("tbl_playlist_info", "a;b"))
    End Sub

    ' The edit icon opens the playlist; a rename is stored and the player that last loaded it
    ' is told its playlist changed.
    <Test>
    Public Sub EditedPlaylistIsStoredAndFlagsItsPlayers()
        ' A MAC of its own keeps this player row apart from those of the other playlist tests.
        AddPlaylistInUse("Morning", "020012700E2")
        ShowPanel(Of UCPlaylistPanel)(ProgramHost.MainForm.ToolStripBtnPlaylists, "m_UCPlaylistPanel")
        ClickIcon(ProgramHost.MainForm.DGVPlaylists, "Morning", "editbtn")
        Dim dlg = ProgramHost.WaitForForm(Of DialogPlayListEditor2)()
        dlg.Invoke(Sub()
                       Assert.AreEqual(1, dlg.ListView2.Items.Count)
                       dlg.tbPlaylistName.Text = "Morning Loop"
                       dlg.OK_Button.PerformClick()
                   End Sub)
        ProgramHost.Ui(Sub() Assert.AreEqual(DialogResult.OK, dlg.DialogResult))
        Assert.IsNull(DbRow("tbl_playlist_info", "Morning"))
        ' The new name must also be inside the stored playlist XML, not only in the row's key.
        Assert.AreEqual("Morning Loop", PlayListObj.DeSerialize(CStr(DbRow("tbl_playlist_info", "Morning Loop")("media_playlist"))).PlayListName)
        ' The flag is read from the program's table, which shows the player was told of the
        ' rename.
        Assert.AreEqual("Y", PlChanged("020012700E2"))
    End Sub

    ' The copy icon opens the editor on "Copy 1 of <name>" with the same items; OK stores a new
    ' playlist beside the old one.
    <Test>
    Public Sub CopiedPlaylistIsStored()
        AddPlaylistInUse("Evening", "020012700E3")
        ShowPanel(Of UCPlaylistPanel)(ProgramHost.MainForm.ToolStripBtnPlaylists, "m_UCPlaylistPanel")
        ClickIcon(ProgramHost.MainForm.DGVPlaylists, "Evening", "copybtn")
        Dim dlg = ProgramHost.WaitForForm(Of DialogPlayListEditor2)()
        dlg.Invoke(Sub()
                       Assert.AreEqual("Copy 1 of Evening", dlg.tbPlaylistName.Text)
                       dlg.OK_Button.PerformClick()
                   End Sub)
        ProgramHost.Ui(Sub() Assert.AreEqual(DialogResult.OK, dlg.DialogResult))
        Assert.IsNotNull(DbRow("tbl_playlist_info", "Evening"))
        Dim copy = PlayListObj.DeSerialize(CStr(DbRow("tbl_playlist_info", "Copy 1 of Evening")("media_playlist")))
        Assert.AreEqual({"clip.mp4"}, copy.PlayList.Select(Function(i) i.FileName).ToArray())
        ' Copying leaves the original untouched, so the player that loaded it stays unflagged.
        Assert.AreEqual("N", PlChanged("020012700E3"))
    End Sub

    ' The delete icon asks, and Yes deletes the playlist and flags the player that last loaded it,
    ' in the database too.
    <Test>
    Public Sub DeletedPlaylistFlagsItsPlayers()
        AddPlaylistInUse("Night", "020012700E4")
        ShowPanel(Of UCPlaylistPanel)(ProgramHost.MainForm.ToolStripBtnPlaylists, "m_UCPlaylistPanel")
        ClickIcon(ProgramHost.MainForm.DGVPlaylists, "Night", "deletebtn")
        StringAssert.StartsWith("Are you sure", ProgramHost.AnswerMessageBox(DialogResult.Yes))
        Assert.IsTrue(WaitFor(Function() DbRow("tbl_playlist_info", "Night") Is Nothing))
        Assert.AreEqual("Y", PlChanged("020012700E4"))
        ' Checked in memory and in the file, so the flag must have been written to the database as
        ' well.
        Assert.AreEqual("Y", CStr(DbRow("tbl_player_info", "020012700E4")("pl_changed")))
    End Sub

End Class
