Imports NUnit.Framework
Imports TorriLix

''' <summary>
''' Each test gets its own temporary folder through MakeFolder and RemoveFolder, so the databases of
''' different tests never share a file.
''' </summary>
<TestFixture>
Public Class TorriLixTests

    ' The size text shown beside media files: decimal units, three digits kept, truncated.
    <Test>
    Public Sub BigNumbersKeepThreeDigitsInTheirUnit()
        Assert.AreEqual("999 bytes", UtilFormat.FormatBigNumber(999))
        Assert.AreEqual("1.23 MB", UtilFormat.FormatBigNumber(1234567))
        Assert.AreEqual("12.3 MB", UtilFormat.FormatBigNumber(12345678))
        Assert.AreEqual("123 MB", UtilFormat.FormatBigNumber(123456789))
        ' Units step by 1000: 1234567 bytes is 1.234567 MB, shown as 1.23 MB; 1999999999 gives
        ' 1.99 GB and not 2.00 GB, which shows the digits are cut rather than rounded.
        Assert.AreEqual("1.99 GB", UtilFormat.FormatBigNumber(1999999999))
    End Sub

    ''' <summary>
    ''' Set anew before each test and deleted with all its contents after it; DBFile puts every
    ''' database of a test here.
    ''' </summary>
    Private mFolder As String

    <SetUp>
    Public Sub MakeFolder()
        mFolder = IO.Path.Combine(IO.Path.GetTempPath(), "TorriLixTests-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(mFolder)
    End Sub

    <TearDown>
    Public Sub RemoveFolder()
        IO.Directory.Delete(mFolder, True)
    End Sub

    ' A database file in the test folder; the quote checks the quoting of CREATE DATABASE.
    Private Function DBFile(ByVal name As String) As String
        ' For example "site" gives o'site.vdb4 inside mFolder.
        Return IO.Path.Combine(mFolder, "o'" & name & ".vdb4")
    End Function

    ''' <summary>
    ''' Fills the tables in order and fails at the first one whose Fill returns False, with the
    ''' table name and the error text in the message.
    ''' </summary>
    Private Shared Sub AssertFills(ByVal dbi As IDBI, ByVal ParamArray tables() As ZENVAFENDataTable)
        For Each t As ZENVAFENDataTable In tables
            Dim err As String = ""
            Assert.IsTrue(t.Fill(err), t.Table.TableName & ": " & err)
        Next
    End Sub

    ' Each database that DatabaseManager creates holds every table its DT classes read, and
    ' tbl_last_update has one row, stamped today, per listed table. An existing file is replaced.
    <Test>
    Public Sub CreatedDatabasesLoadThroughTheirTables()
        Dim site As String = DBFile("site")
        Assert.IsTrue(DatabaseManager.CreateSiteDB(site).Success)
        ' The second create runs over the file just made; its ErrorMsg is shown if replacing
        ' fails.
        Dim res As DatabaseManager.DBResult = DatabaseManager.CreateSiteDB(site)
        Assert.IsTrue(res.Success, res.ErrorMsg)
        Dim dbi As New DBILocal(DBILocal.DBConnectionString(site))
        AssertFills(dbi, New DTPlayerInfo(dbi), New DTPlayerState(dbi), New DTGroupInfo(dbi), New DTGroups(dbi),
                    New DTContentInfo(dbi), New DTPlaylistInfo(dbi), New DTScheduleInfo(dbi), New DTSiteUser(dbi),
                    New DTSiteNotifications(dbi), New DTMedia(dbi), New DTTemplate(dbi), New DTDownloadLog(dbi), New DTAccounts(dbi))
        Dim lu As New DTLastUpdate(dbi)
        AssertFills(dbi, lu)
        ' Thirteen rows, one for each of the thirteen tables filled above.
        Assert.AreEqual(13, lu.Table.Rows.Count)
        ' Rows.Find goes through the primary key, so this table is keyed by table name; only the
        ' date part is compared, so the time of creation doesn't matter.
        Assert.AreEqual(Date.Today, CDate(lu.Table.Rows.Find("tbl_media")("timestamp")).Date)

        Dim admin As String = DBFile("admin")
        res = DatabaseManager.CreateAdminDB(admin)
        Assert.IsTrue(res.Success, res.ErrorMsg)
        dbi = New DBILocal(DBILocal.DBConnectionString(admin))
        AssertFills(dbi, New DTAdminUser(dbi), New DTSite(dbi), New DTSysConfig(dbi), New DTAdminNotifications(dbi),
                    New DTCustomer(dbi), New DTControlLog(dbi), New DTAdminLog(dbi), New DTPCountSummary(dbi))
        lu = New DTLastUpdate(dbi)
        AssertFills(dbi, lu)
        ' Eight rows, one for each of the eight admin tables filled above.
        Assert.AreEqual(8, lu.Table.Rows.Count)

        Dim callHome As String = DBFile("callhome")
        res = DatabaseManager.CreateCallHomeBasicDB(callHome)
        Assert.IsTrue(res.Success, res.ErrorMsg)
        dbi = New DBILocal(DBILocal.DBConnectionString(callHome))
        AssertFills(dbi, New DTPlayerInfo(dbi), New DTPlayerState(dbi), New DTGroupInfo(dbi), New DTGroups(dbi),
                    New DTContentInfo(dbi), New DTPlaylistInfo(dbi), New DTScheduleInfo(dbi), New DTSiteUser(dbi),
                    New DTSiteNotifications(dbi), New DTMedia(dbi), New DTTemplate(dbi), New DTDownloadLog(dbi), New DTAccounts(dbi),
                    New DTChCurrent(dbi), New DTDLRequestLog(dbi))
        lu = New DTLastUpdate(dbi)
        AssertFills(dbi, lu)
        Assert.AreEqual(14, lu.Table.Rows.Count)
    End Sub

    ' A file that isn't there fails to load and is not made; a database that can't be written
    ' reports which step failed.
    <Test>
    Public Sub MissingFilesFailWithTheirReason()
        Dim missing As String = DBFile("missing")
        Dim dbi As New DBILocal(DBILocal.DBConnectionString(missing))
        Dim err As String = ""
        Assert.IsFalse(New DTLastUpdate(dbi).Fill(err))
        StringAssert.Contains("Failed to fill database table tbl_last_update", err)
        ' Fill must fail without creating the file as a side effect.
        Assert.IsFalse(IO.File.Exists(missing))

        ' The parent folder doesn't exist, so creation fails and the result carries Success False
        ' and the message.
        Dim res = DatabaseManager.CreateSiteDB(IO.Path.Combine(mFolder, "no-such-folder", "site.vdb4"))
        Assert.IsFalse(res.Success)
        StringAssert.StartsWith("Error creating database ", res.ErrorMsg)
    End Sub

    ' DBILocal's row calls: the IDENTITY key numbers added rows, char(1) flags keep their
    ' character, updates go by key, deletes go by where clause and by integer key.
    <Test>
    Public Sub DBILocalAddsUpdatesAndDeletesRows()
        Dim site As String = DBFile("site")
        Assert.IsTrue(DatabaseManager.CreateSiteDB(site).Success)
        Dim conn As String = DBILocal.DBConnectionString(site)
        Dim dbi As New DBILocal(conn)
        Dim err As String = ""

        ' A DTScheduleInfo built without a DBI is used here only for its columns; DBNull in
        ' schedule_id leaves numbering to the IDENTITY column.
        Dim dt As DataTable = New DTScheduleInfo().Table
        dt.Rows.Add(DBNull.Value, "content", "morning", "<data/>", "Y"c, New Date(2026, 3, 1, 8, 0, 0))
        dt.Rows.Add(DBNull.Value, "content", "evening", "<data/>", "N"c, New Date(2026, 3, 1, 18, 0, 0))
        Assert.IsTrue(dbi.AddRows(conn, dt, err), err)

        Dim loaded As New DTScheduleInfo(dbi)
        AssertFills(dbi, loaded)
        ' In a new database the keys start at 1 and follow the order the rows were added.
        Assert.AreEqual({1, 2}, loaded.Table.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("schedule_id"))).ToArray())
        ' The char(1) column comes back as a Char, 'Y', not as a one-letter string.
        Assert.AreEqual("Y"c, loaded.Table.Rows(0)("isDefault"))
        Assert.AreEqual(New Date(2026, 3, 1, 18, 0, 0), loaded.Table.Rows(1)("start_date"))

        ' Clone copies the columns only; ImportRow brings the row with its values and its
        ' Unchanged state, and the edit below makes it Modified, so UpdateRows matches it on
        ' schedule_id 1.
        Dim changed As DataTable = loaded.Table.Clone()
        changed.ImportRow(loaded.Table.Rows(0))
        changed.Rows(0)("playlist_name") = "noon"
        Assert.IsTrue(dbi.UpdateRows(conn, changed, "schedule_id", err), err)
        ' Removes the evening row, the only one with isDefault 'N'.
        Assert.IsTrue(dbi.DeleteRows(conn, "tbl_schedule_info", "isDefault = 'N'", err), err)

        AssertFills(dbi, loaded)
        Assert.AreEqual(1, loaded.Table.Rows.Count)
        Assert.AreEqual("noon", loaded.Table.Rows(0)("playlist_name"))

        Assert.IsTrue(dbi.DeleteRows(conn, "tbl_schedule_info", "schedule_id", {"1"}, True, err), err)
        ' Starting at -1 means a call that never sets count cannot pass as 0.
        Dim count As Integer = -1
        Assert.IsTrue(dbi.TableRowCount(conn, "tbl_schedule_info", count, err), err)
        Assert.AreEqual(0, count)
    End Sub

    ' A table's added, edited and deleted rows reach the database with ApplyChangesToDB and are
    ' there on the next load; a read-only table keeps its changes to itself.
    <Test>
    Public Sub TableChangesAreSavedAndReadOnlyTablesRefuse()
        Dim site As String = DBFile("site")
        Assert.IsTrue(DatabaseManager.CreateSiteDB(site).Success)
        Dim dbi As New DBILocal(DBILocal.DBConnectionString(site))
        Dim err As String = ""

        Dim media As New DTMedia(dbi)
        AssertFills(dbi, media)
        ' Rows added after Fill are in the Added state, and the DBNull first value leaves the key
        ' to the database.
        media.Table.Rows.Add(DBNull.Value, "a.mp4", "c:\media", "Y"c, "", "video", 1000, "first", "", "N"c, "1 KB", "")
        media.Table.Rows.Add(DBNull.Value, "b.jpg", "c:\media", "Y"c, "", "image", 2000, "second", "", "N"c, "2 KB", "")
        Assert.IsTrue(media.ApplyChangesToDB(err), err)
        ' GetChanges returns Nothing only when no row is pending, so ApplyChangesToDB must also
        ' accept the changes in the table itself.
        Assert.IsNull(media.Table.GetChanges())

        ' Refilling gives the rows the keys the database assigned before they are edited or
        ' deleted.
        AssertFills(dbi, media)
        Assert.AreEqual(2, media.Table.Rows.Count)
        Dim a As DataRow = media.Table.Select("file_name = 'a.mp4'")(0)
        media.SetData(a, "preview_enable", "Y"c)
        media.SetData(a, "description", "edited")
        media.SetData(a, "file_path", DBNull.Value)
        ' Delete only marks the row as Deleted; ApplyChangesToDB sends it to the database as a
        ' delete.
        media.Table.Select("file_name = 'b.jpg'")(0).Delete()
        Assert.IsTrue(media.ApplyChangesToDB(err), err)

        Dim reloaded As New DTMedia(dbi)
        AssertFills(dbi, reloaded)
        Assert.AreEqual(1, reloaded.Table.Rows.Count)
        Assert.AreEqual("edited", reloaded.GetData(reloaded.Table.Rows(0), "description", ""))
        Assert.AreEqual("Y"c, reloaded.GetData(reloaded.Table.Rows(0), "preview_enable", "N"c))
        Assert.IsTrue(IsDBNull(reloaded.Table.Rows(0)("file_path")))

        reloaded.ReadOnlyTable = True
        reloaded.SetData(reloaded.Table.Rows(0), "description", "not saved")
        Assert.IsFalse(reloaded.ApplyChangesToDB(err))
        Assert.AreEqual("Table is read only.", err)
        ' The other DTMedia instance is refilled, so the check reads the database and not the
        ' in-memory edit made to reloaded.
        AssertFills(dbi, media)
        Assert.AreEqual("edited", media.Table.Rows(0)("description"))
    End Sub

    ' The admin server's data manager loads its tables, saves a site, and refreshes; its
    ' interface counts the play-count summary.
    <Test>
    Public Sub DataManagerAdminLoadsSavesAndRefreshes()
        Dim admin As String = DBFile("admin")
        Assert.IsTrue(DatabaseManager.CreateAdminDB(admin).Success)
        Dim conn As String = DBILocal.DBConnectionString(admin)
        Dim dm As New DataManagerAdmin(New DBILocal(conn))
        Dim err As String = ""
        Assert.IsTrue(dm.FillDataTables(err), err)
        Assert.AreEqual(8, dm.DataTableLastUpdate.Table.Rows.Count)

        ' "north" is the key later used by Rows.Find, and the last value, 8080, is the
        ' cassini_port read back below.
        dm.DataTableSite.Table.Rows.Add("north", "http://127.0.0.1:8080", "c:\sites\north", "north.vdb4", "", "vista_db", "local", "", 8080)
        Assert.IsTrue(dm.DataTableSite.ApplyChangesToDB(err), err)
        Assert.IsTrue(dm.UpdateDataTables(err), err)

        ' A second manager on a new DBILocal reads from the file, so finding the port there shows
        ' the save reached the database.
        Dim again As New DataManagerAdmin(New DBILocal(conn))
        Assert.IsTrue(again.FillDataTables(err), err)
        Assert.AreEqual(8080, again.DataTableSite.Table.Rows.Find("north")("cassini_port"))

        Dim summary As DataTable = New DTPCountSummary().Table
        summary.Rows.Add(DBNull.Value, "p1", "lobby", "a.mp4", Date.Now, Date.Now, 3)
        Assert.IsTrue(again.DBI.AddRows(conn, summary, err), err)
        Dim counted As New DataTable
        Assert.IsTrue(again.DBI.RowCount(conn, counted, err), err)
        ' One summary row was added, so the first cell of the first result row must be 1.
        Assert.AreEqual(1, CInt(counted.Rows(0)(0)))
    End Sub

    ' The program packs its database at start with a backup: the backup is left beside it and
    ' the packed file still loads.
    <Test>
    Public Sub PackedDatabaseKeepsABackupAndStillLoads()
        Dim site As String = DBFile("site")
        Assert.IsTrue(DatabaseManager.CreateSiteDB(site).Success)
        VistaDB.DDA.VistaDBEngine.Connections.OpenDDA().PackDatabase(site, Nothing, True, Nothing)
        ' The backup is looked for under the database's own name with .bak added.
        Assert.IsTrue(IO.File.Exists(site & ".bak"))
        Dim dbi As New DBILocal(DBILocal.DBConnectionString(site))
        Dim lu As New DTLastUpdate(dbi)
        AssertFills(dbi, lu)
        ' Still the thirteen rows that CreateSiteDB wrote, so packing kept the data.
        Assert.AreEqual(13, lu.Table.Rows.Count)
    End Sub

End Class
