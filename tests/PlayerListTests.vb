Imports System.Windows.Forms
Imports NUnit.Framework
Imports QSPro7X_LD

''' <summary>
''' The program's player jobs: the player search, adding, editing and deleting players, and
''' player groups, each run from its menu item through the program's dialogs to the database.
''' </summary>
<TestFixture>
Public Class PlayerListTests

    <OneTimeSetUp>
    Public Sub StartProgram()
        ProgramHost.Start()
    End Sub

    ''' <summary>Takes the players (127.0.2.x) and groups ("B<n> ...") that these tests made out of the program.</summary>
    <OneTimeTearDown>
    Public Sub RemoveWhatTheTestsAdded()
        ProgramHost.Ui(Sub()
                           For Each p In PlayerDataObj.Instance().GetPlayerObjList().Where(Function(x) x.IPAddress.StartsWith("127.0.2."))
                               PlayerDataObj.Instance().DeletePlayer(p.MACAddress)
                           Next
                           Dim dm As DataManagerQS = ProgramHost.MainForm.DataManager
                           For Each t As TorriLix.ZENVAFENDataTable In New TorriLix.ZENVAFENDataTable() {dm.DataTableGroups, dm.DataTableGroupInfo}
                               For Each r In t.Table.Rows.Cast(Of DataRow).Where(Function(x) CStr(x(0)) Like "B#* *").ToList()
                                   r.Delete()
                               Next
                               t.ApplyChangesToDB("")
                           Next
                           ProgramHost.MainForm.PopulateTreeView()
                           ProgramHost.MainForm.ReloadIdleStatusMonitor()
                       End Sub)
    End Sub

    ' A search finds a player on the local subnet and adds it as "<no label>"; after the
    ' player's address changes, a new search reports the change and stores the new address.
    ' The search broadcasts, so the player answers from a namespace of this test's own, reached
    ' through a veth pair.
    <Test>
    Public Sub PlayerSearchAddsNewPlayersAndUpdatesChangedAddresses()
        Dim id As String = Process.GetCurrentProcess().Id.ToString()
        Dim peer As String = "qsb1p" & id, here As String = "qsb1a" & id, there As String = "qsb1b" & id
        Dim mac As String = "0200c6120002"
        Dim player As Process = Nothing
        Try
            Ip("netns add " & peer)
            Ip(String.Format("link add {0} type veth peer name {1} netns {2}", here, there, peer))
            Ip("addr add 198.18.0.1/24 dev " & here)
            Ip("link set " & here & " up")
            Ip(String.Format("-n {0} addr add 198.18.0.2/24 dev {1}", peer, there))
            Ip(String.Format("-n {0} link set {1} up", peer, there))
            player = StartPlayerIn(peer)
            QSPro7X_LD.My.MySettings.Default.PlayerSearchTimeout = 1000

            StringAssert.Contains("New Players: 1", Search())
            WaitUntil(Function() Listed().Exists(Function(o) o.ID = mac))
            Dim row As DataRow = Stored(New DTPlayerInfo(Db())).Rows.Find(mac)
            Assert.AreEqual({"198.18.0.2", "<no label>"}, {row(1), row(3)})
            Assert.AreEqual("198.18.0.2", Listed().Single(Function(o) o.ID = mac).IP)
            SelectRows(UCPlayerTable.ALL_PLAYERS_GROUP_NAME, mac)

            Ip(String.Format("-n {0} addr del 198.18.0.2/24 dev {1}", peer, there))
            Ip(String.Format("-n {0} addr add 198.18.0.3/24 dev {1}", peer, there))
            StringAssert.Contains("New Players: 0", Search())
            StringAssert.Contains("<no label> : IP changed from 198.18.0.2 to 198.18.0.3", ProgramHost.AnswerMessageBox(DialogResult.OK))
            WaitUntil(Function() Listed().Exists(Function(o) o.ID = mac AndAlso o.IP = "198.18.0.3"))
            Assert.AreEqual("198.18.0.3", Stored(New DTPlayerInfo(Db())).Rows.Find(mac)(1))
        Finally
            If player IsNot Nothing Then
                player.Kill()
                player.WaitForExit()
            End If
            Ip("netns del " & peer)
            ProgramHost.Ui(Sub()
                               PlayerDataObj.Instance().DeletePlayer(mac)
                               ProgramHost.MainForm.PopulateTreeView()
                               ProgramHost.MainForm.ReloadIdleStatusMonitor()
                           End Sub)
        End Try
    End Sub

    ' Add Player stores the entered player; the same MAC again is refused.
    <Test>
    Public Sub AddPlayerStoresThePlayerOnceOnly()
        Assert.AreEqual("Successfully added player <no label>", AddPlayer("02-00-7F-00-02-02", "127.0.2.2"))
        WaitUntil(Function() Listed().Exists(Function(o) o.ID = "02007F000202" AndAlso o.IP = "127.0.2.2"))
        Assert.AreEqual("127.0.2.2", Stored(New DTPlayerInfo(Db())).Rows.Find("02007F000202")(1))
        Assert.AreEqual("Player already exists <no label>", AddPlayer("0200:7f00:0202", "127.0.2.9"))
        Assert.AreEqual("127.0.2.2", Stored(New DTPlayerInfo(Db())).Rows.Find("02007F000202")(1))
    End Sub

    ' Edit Player saves the label, address and description of the selected player.
    <Test>
    Public Sub EditPlayerSavesLabelAddressAndDescription()
        Dim mac As String = NewPlayer("0200:7f00:0203", "127.0.2.3")
        SelectRows(UCPlayerTable.ALL_PLAYERS_GROUP_NAME, mac)
        Click(ProgramHost.MainForm.EditNameToolStripMenuItem)
        Dim dlg As DialogEditPlayer = ProgramHost.WaitForForm(Of DialogEditPlayer)()
        dlg.Invoke(Sub()
                       dlg.tbLabel.Text = "Lobby screen"
                       dlg.tbIPAddress.Text = "127.0.2.33"
                       dlg.tbDescription.Text = "by the door"
                       dlg.OK_Button.PerformClick()
                   End Sub)
        WaitUntil(Function() Listed().Exists(Function(o) o.ID = mac AndAlso o.Label = "Lobby screen" AndAlso o.IP = "127.0.2.33"))
        Dim row As DataRow = Stored(New DTPlayerInfo(Db())).Rows.Find(mac)
        Assert.AreEqual({"127.0.2.33", "Lobby screen", "by the door"}, {row(1), row(3), row(4)})
    End Sub

    ' Delete Player removes the selected player and its group memberships, and the status
    ' monitor stops polling it.
    <Test>
    Public Sub DeletePlayerRemovesThePlayerAndItsMemberships()
        Dim mac As String = NewPlayer("0200:7f00:0204", "127.0.2.4")
        AddToGroup("B4 group", mac)
        SelectRows(UCPlayerTable.ALL_PLAYERS_GROUP_NAME, mac)
        Click(ProgramHost.MainForm.DeleteToolStripMenuItem1)
        StringAssert.StartsWith("Delete selected player(s)?", Confirm())
        WaitUntil(Function() Not Listed().Exists(Function(o) o.ID = mac))
        Assert.IsNull(Stored(New DTPlayerInfo(Db())).Rows.Find(mac))
        Assert.IsNull(Stored(New TorriLix.DTGroups(Db())).Rows.Find(New String() {"B4 group", mac}))
        Dim monitored = CType(GetType(Main).GetField("mIdleLoopData", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(ProgramHost.MainForm), TNETLoader.IdleLoopData)
        Assert.IsFalse(monitored.players.Exists(Function(p) p.MACAddress = mac), "the status monitor still polls the deleted player")
    End Sub

    ' Delete All Players empties the player table and takes the players out of their groups.
    <Test>
    Public Sub DeleteAllPlayersRemovesEveryPlayerAndMembership()
        Dim mac As String = NewPlayer("0200:7f00:0205", "127.0.2.5")
        NewPlayer("0200:7f00:0215", "127.0.2.15")
        AddToGroup("B5 group", mac)
        Click(ProgramHost.MainForm.DeleteAllPlayersToolStripMenuItem)
        StringAssert.StartsWith("Are you sure you want to delete all players?", Confirm())
        WaitUntil(Function() Not Listed().Exists(Function(o) Not o.IsGroup))
        Assert.AreEqual(0, Stored(New DTPlayerInfo(Db())).Rows.Count)
        Assert.IsNull(Stored(New TorriLix.DTGroups(Db())).Rows.Find(New String() {"B5 group", mac}))
    End Sub

    ' Create Group stores a group with its description and shows its empty header.
    <Test>
    Public Sub CreateGroupStoresAnEmptyGroup()
        Click(ProgramHost.MainForm.CreateGroupToolStripMenuItem)
        Dim dlg As DialogNewGroup = ProgramHost.WaitForForm(Of DialogNewGroup)()
        dlg.Invoke(Sub()
                       dlg.tbGroupName.Text = "B6 group"
                       dlg.tbDescription.Text = "ground floor"
                       dlg.OK_Button.PerformClick()
                   End Sub)
        WaitUntil(Function() Listed().Exists(Function(o) o.IsGroup AndAlso o.GroupName = "B6 group"))
        Assert.AreEqual("ground floor", Stored(New TorriLix.DTGroupInfo(Db())).Rows.Find("B6 group")(1))
        Assert.IsFalse(Listed().Exists(Function(o) Not o.IsGroup AndAlso o.GroupName = "B6 group"))
    End Sub

    ' Add Player(s) to Group with a new name makes the group and puts the selected players in
    ' it; a player then selected under both is one selected player.
    <Test>
    Public Sub AddPlayersToGroupMakesTheGroupAndItsMembers()
        Dim a As String = NewPlayer("0200:7f00:0207", "127.0.2.7")
        Dim b As String = NewPlayer("0200:7f00:0217", "127.0.2.17")
        AddToGroup("B7 group", a, b)
        Assert.IsNotNull(Stored(New TorriLix.DTGroupInfo(Db())).Rows.Find("B7 group"))
        Dim members As DataTable = Stored(New TorriLix.DTGroups(Db()))
        Assert.IsNotNull(members.Rows.Find(New String() {"B7 group", a}))
        Assert.IsNotNull(members.Rows.Find(New String() {"B7 group", b}))
        Assert.AreEqual(2, Listed().Where(Function(o) Not o.IsGroup AndAlso o.GroupName = "B7 group").Count())
        SelectRows("B7 group", a)
        ProgramHost.Ui(Sub() Table().PlayerDataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) CType(r.DataBoundItem, PlayerDGVObj).ID = a).ToList().ForEach(Sub(r) r.Selected = True))
        Assert.AreEqual({a}, ProgramHost.Ui(Function() Table().GetSelectedPlayers().Select(Function(p) p.MACAddress).ToArray()))
    End Sub

    ' Remove From Group takes a grouped player out of the group and keeps the player.
    <Test>
    Public Sub RemoveFromGroupKeepsThePlayer()
        Dim mac As String = NewPlayer("0200:7f00:0208", "127.0.2.8")
        AddToGroup("B8 group", mac)
        SelectRows("B8 group", mac)
        Click(Table().RemoveFromGroupToolStripMenuItem)
        Assert.AreEqual("Remove player(s) from group?", Confirm())
        WaitUntil(Function() Not Listed().Exists(Function(o) Not o.IsGroup AndAlso o.GroupName = "B8 group"))
        Assert.IsNull(Stored(New TorriLix.DTGroups(Db())).Rows.Find(New String() {"B8 group", mac}))
        Assert.IsNotNull(Stored(New DTPlayerInfo(Db())).Rows.Find(mac))
    End Sub

    ' Edit Group renames the group, and its members move with it.
    <Test>
    Public Sub EditGroupRenamesTheGroupWithItsMembers()
        Dim mac As String = NewPlayer("0200:7f00:0209", "127.0.2.9")
        AddToGroup("B9 group", mac)
        SelectRows("B9 group")
        Click(Table().EditGroupToolStripMenuItem)
        Dim dlg As DialogNewGroup = ProgramHost.WaitForForm(Of DialogNewGroup)()
        dlg.Invoke(Sub()
                       dlg.tbGroupName.Text = "B9 renamed"
                       dlg.OK_Button.PerformClick()
                   End Sub)
        WaitUntil(Function() Listed().Exists(Function(o) o.IsGroup AndAlso o.GroupName = "B9 renamed"))
        Dim groups As DataTable = Stored(New TorriLix.DTGroupInfo(Db()))
        Assert.IsNull(groups.Rows.Find("B9 group"))
        Assert.IsNotNull(groups.Rows.Find("B9 renamed"))
        Assert.IsNotNull(Stored(New TorriLix.DTGroups(Db())).Rows.Find(New String() {"B9 renamed", mac}))
        Assert.IsTrue(Listed().Exists(Function(o) o.ID = mac AndAlso o.GroupName = "B9 renamed"))
    End Sub

    ' Delete Group removes the group and its memberships; its players stay.
    <Test>
    Public Sub DeleteGroupKeepsItsPlayers()
        Dim mac As String = NewPlayer("0200:7f00:020a", "127.0.2.10")
        AddToGroup("B10 group", mac)
        SelectRows("B10 group")
        Click(Table().DeleteGroupToolStripMenuItem)
        Assert.AreEqual("Delete group?", Confirm())
        WaitUntil(Function() Not Listed().Exists(Function(o) o.GroupName = "B10 group"))
        Assert.IsNull(Stored(New TorriLix.DTGroupInfo(Db())).Rows.Find("B10 group"))
        Assert.IsNull(Stored(New TorriLix.DTGroups(Db())).Rows.Find(New String() {"B10 group", mac}))
        Assert.IsNotNull(Stored(New DTPlayerInfo(Db())).Rows.Find(mac))
        ' The deleted header was the list's last row and the current one: the list still works.
        SelectRows(UCPlayerTable.ALL_PLAYERS_GROUP_NAME, mac)
        Assert.AreEqual(mac, ProgramHost.Ui(Function() Table().GetSelectedPlayers().Single().MACAddress))
    End Sub

    ' View > Player Label, MAC, and IP shows the label, ID and IP columns.
    <Test>
    Public Sub LabelMacAndIpShowsAllThreeColumns()
        Click(ProgramHost.MainForm.PlayerNameIPandMACMenuItem)
        WaitUntil(Function() ProgramHost.Ui(Function() Table().PlayerDataGridView1.Columns(6).Visible))
        Assert.AreEqual({True, True}, ProgramHost.Ui(Function() {Table().PlayerDataGridView1.Columns(4).Visible, Table().PlayerDataGridView1.Columns(5).Visible}))
    End Sub

    ' The filter box keeps only the matching players, also when a player row is the current
    ' one; its X shows every player again.
    <Test>
    Public Sub FilterShowsOnlyMatchingPlayers()
        Dim mac As String = NewPlayer("0200:7f00:020c", "127.0.2.12")
        Dim other As String = NewPlayer("0200:7f00:021c", "127.0.2.28")
        Click(ProgramHost.MainForm.ViewPlayerNameAndIPToolStripMenuItem)
        SelectRows(UCPlayerTable.ALL_PLAYERS_GROUP_NAME, other)
        Dim panel As UCPlayerMain = CType(GetType(Main).GetField("m_UCPlayerMain", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(ProgramHost.MainForm), UCPlayerMain)
        ProgramHost.Ui(Sub() panel.tbPlayerFilter.Text = "127.0.2.12")
        WaitUntil(Function() Not Shown().Contains(other))
        Assert.AreEqual({mac}, Shown())
        ProgramHost.Ui(Sub() panel.btnClearSearch.PerformClick())
        WaitUntil(Function() Shown().Contains(other))
        Assert.IsTrue(Shown().Contains(mac))
    End Sub

    ' ---- helpers ----

    ''' <summary>The IDs of the player rows the list shows.</summary>
    Private Shared Function Shown() As List(Of String)
        Return ProgramHost.Ui(Function() Table().PlayerDataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible AndAlso Not CType(r.DataBoundItem, PlayerDGVObj).IsGroup).Select(Function(r) CType(r.DataBoundItem, PlayerDGVObj).ID).ToList())
    End Function

    Private Shared Function Db() As TorriLix.IDBI
        Return New TorriLix.DBILocal("Data Source=" & ProgramHost.DatabaseFile)
    End Function

    ''' <summary>What the database file holds now for that table.</summary>
    Private Shared Function Stored(t As TorriLix.ZENVAFENDataTable) As DataTable
        Dim err As String = ""
        If Not t.Fill(err) Then Throw New Exception(err)
        Return t.Table
    End Function

    Private Shared Function Table() As UCPlayerTable
        Return CType(GetType(Main).GetField("m_UCPlayerTable", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(ProgramHost.MainForm), UCPlayerTable)
    End Function

    ''' <summary>The entries of the player list, group headers included.</summary>
    Private Shared Function Listed() As List(Of PlayerDGVObj)
        Return ProgramHost.Ui(Function() Table().PlayerDataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, PlayerDGVObj)).ToList())
    End Function

    ''' <summary>
    ''' Selects the given players' rows under a group, or the group's header when none are given;
    ''' the first of them becomes the current row, as a click makes it.
    ''' </summary>
    Private Shared Sub SelectRows(group As String, ParamArray ids As String())
        ProgramHost.Ui(Sub()
                           Dim grid As DataGridView = Table().PlayerDataGridView1
                           Dim rows = grid.Rows.Cast(Of DataGridViewRow).Where(Function(r)
                                                                                   Dim o As PlayerDGVObj = CType(r.DataBoundItem, PlayerDGVObj)
                                                                                   Return o.GroupName = group AndAlso If(ids.Length = 0, o.IsGroup, Not o.IsGroup AndAlso ids.Contains(o.ID))
                                                                               End Function).ToList()
                           grid.CurrentCell = rows(0).Cells(grid.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.Visible).Index)
                           grid.ClearSelection()
                           rows.ForEach(Sub(r) r.Selected = True)
                       End Sub)
    End Sub

    Private Shared Sub Click(item As ToolStripItem)
        ProgramHost.Post(Sub() item.PerformClick())
    End Sub

    ''' <summary>Answers the program's yes/no question with Yes and returns the question.</summary>
    Private Shared Function Confirm() As String
        Dim q As DialogQuickQuestion = ProgramHost.WaitForForm(Of DialogQuickQuestion)()
        Dim text As String = CStr(q.Invoke(Function() q.TextBox1.Text))
        q.Invoke(Sub() q.OK_Button.PerformClick())
        Return text
    End Function

    Private Shared Sub WaitUntil(condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until condition()
            If Now > deadline Then Assert.Fail("timed out")
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>Players > Add Player with that MAC and address; returns the program's answer.</summary>
    Private Shared Function AddPlayer(mac As String, address As String) As String
        Click(ProgramHost.MainForm.AddPlayerToolStripMenuItem)
        Dim dlg As DialogAddPlayer = ProgramHost.WaitForForm(Of DialogAddPlayer)()
        dlg.Invoke(Sub()
                       dlg.tbMACAddress.Text = mac
                       dlg.tbIPAddress.Text = address
                       dlg.OK_Button.PerformClick()
                   End Sub)
        Return ProgramHost.AnswerMessageBox(DialogResult.OK)
    End Function

    ''' <summary>Adds a player through Add Player and returns its MAC as stored.</summary>
    Private Shared Function NewPlayer(mac As String, address As String) As String
        AddPlayer(mac, address)
        Dim id As String = mac.Replace(":", "").ToUpper()
        WaitUntil(Function() Listed().Exists(Function(o) o.ID = id))
        Return id
    End Function

    ''' <summary>Players > Add Player(s) to Group with the given players selected.</summary>
    Private Shared Sub AddToGroup(group As String, ParamArray macs As String())
        SelectRows(UCPlayerTable.ALL_PLAYERS_GROUP_NAME, macs)
        Click(ProgramHost.MainForm.AddPlayersToGroupToolStripMenuItem)
        Dim dlg As DialogGroupPick = ProgramHost.WaitForForm(Of DialogGroupPick)()
        dlg.Invoke(Sub()
                       dlg.cboxGroup.Text = group
                       dlg.OK_Button.PerformClick()
                   End Sub)
        WaitUntil(Function() Listed().Where(Function(o) o.GroupName = group AndAlso Not o.IsGroup).Count() = macs.Length)
    End Sub

    Private Shared Sub Ip(args As String)
        Using p As Process = Process.Start(New ProcessStartInfo("ip", args) With {.UseShellExecute = False, .RedirectStandardError = True})
            Dim err As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception("ip " & args & ": " & err)
        End Using
    End Sub

    ''' <summary>Starts a player stand-in on 0.0.0.0 inside the namespace, as README's Players part says.</summary>
    Private Shared Function StartPlayerIn(ns As String) As Process
        Dim exe As String = IO.Path.GetFullPath(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "stubs", "PlayerStandIn", "bin", "Debug", "PlayerStandIn.exe"))
        Dim storage As String = IO.Path.Combine(IO.Path.GetTempPath(), "qsplayer-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(storage)
        Dim p As Process = Process.Start(New ProcessStartInfo("ip", String.Format("netns exec {0} mono ""{1}"" 0.0.0.0 ""{2}""", ns, exe, storage)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim ready = p.StandardOutput.ReadLineAsync()
        If Not ready.Wait(30000) OrElse ready.Result Is Nothing Then Throw New TimeoutException("player stand-in did not start in " & ns)
        Return p
    End Function

    ''' <summary>Tools > Player Search; waits for the search to end, clicks OK and returns the dialog's text.</summary>
    Private Shared Function Search() As String
        Click(ProgramHost.MainForm.PlayerSearchToolStripMenuItem)
        Dim dlg As DialogPlayerScan = ProgramHost.WaitForForm(Of DialogPlayerScan)()
        WaitUntil(Function() CBool(dlg.Invoke(Function() dlg.btnOK.Enabled)))
        Dim text As String = CStr(dlg.Invoke(Function() dlg.tbMessages.Text))
        dlg.Invoke(Sub() dlg.btnOK.PerformClick())
        Return text
    End Function

End Class
