Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports NUnit.Framework
Imports QSPro7X_LD

''' <summary>
''' The layout and schedule jobs, run from the program's panels, grids and dialogs. The
''' layout designer is WPF and can't run here (New, Edit and Copy end in a TypeLoadException), so
''' layouts are made as it saves them, through the program's LayoutDesignerManager.SaveLayoutDesign.
''' </summary>
<TestFixture>
Public Class LayoutsAndSchedulesTests

    ''' <summary>
    ''' Starts the program once for the whole fixture. All tests share the running program and its
    ''' database, which is why each test uses its own layout and schedule names.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub StartProgram()
        ProgramHost.Start()
        ' The playlist the schedules play, as the playlist editor stores it.
        ProgramHost.Ui(Sub()
                           Dim t = DM.DataTablePlaylistInfo
                           ' Column 0 holds the playlist name. The check lets the setup run again
                           ' without adding a second "Foyer".
                           If t.Table.Rows.Cast(Of DataRow).Any(Function(x) CStr(x(0)) = "Foyer") Then Return
                           Dim r As DataRow = t.Table.NewRow()
                           r(0) = "Foyer"
                           r(1) = ""
                           t.Table.Rows.Add(r)
                           Dim err As String = ""
                           ' Any database error is thrown, which fails the fixture's setup.
                           If Not t.ApplyChangesToDB(err) Then Throw New Exception(err)
                       End Sub)
    End Sub

    Private Shared ReadOnly Property DM As DataManagerQS
        Get
            Return ProgramHost.MainForm.DataManager
        End Get
    End Property

    Private Shared Function MainPanel(Of T)(field As String) As T
        ' Reads a private instance field of the main form by name through reflection. A wrong
        ' field name makes GetField return Nothing, and GetValue then throws.
        Return CType(GetType(Main).GetField(field, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(ProgramHost.MainForm), T)
    End Function

    ''' <summary>Clicks a cell of the first row that matches, as the user does, without waiting.</summary>
    Private Shared Sub ClickCell(grid As DataGridView, column As String, match As Func(Of DataRow, Boolean))
        ' Posted rather than run and awaited, because the click may open a modal message box that
        ' the test answers afterwards.
        ProgramHost.Post(Sub()
                             ' First throws if no row matches. Each grid row is mapped back to its
                             ' DataRow through DataRowView.
                             Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) match(CType(r.DataBoundItem, DataRowView).Row))
                             ' Calls the grid's protected OnCellClick with the named column's
                             ' index and the row's index. This raises CellClick just as a user's
                             ' click would.
                             GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, New Object() {New DataGridViewCellEventArgs(grid.Columns(column).Index, row.Index)})
                         End Sub)
    End Sub

    ''' <summary>Clicks a button of a shown form without waiting, once the button can be clicked.</summary>
    Private Shared Sub Click(f As Form, b As Button)
        ' Polls until the button can be selected, meaning it is visible and enabled. CanSelect is
        ' read on the form's thread.
        WaitUntil(Function() CBool(f.Invoke(Function() b.CanSelect)))
        ' BeginInvoke returns at once, so a modal dialog opened by the click does not block the
        ' test thread.
        f.BeginInvoke(Sub() b.PerformClick())
    End Sub

    Private Shared Sub WaitUntil(condition As Func(Of Boolean))
        ' Polls every 100 ms and throws TimeoutException after 30 seconds.
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until condition()
            If Now > deadline Then Throw New TimeoutException()
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    Private Shared Sub WaitClosed(f As Form)
        ' A form counts as closed once it is disposed or merely hidden.
        WaitUntil(Function() f.IsDisposed OrElse Not f.Visible)
    End Sub

    Private Shared Sub SelectText(cb As ComboBox, text As String)
        ' FindIndex gives -1 when no item's text matches, which leaves the combo box with no
        ' selection.
        cb.SelectedIndex = cb.Items.Cast(Of Object).ToList().FindIndex(Function(o) o.ToString() = text)
    End Sub

    ''' <summary>Answers Mono's Save-As dialog with a file name.</summary>
    Private Shared Sub SaveAs(file As String)
        Dim dlg As Form = Nothing
        WaitUntil(Function()
                      ' Polls for a visible form whose type name is "DialogForm", that is, the
                      ' shown file dialog.
                      dlg = ProgramHost.OpenForms(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
                      Return dlg IsNot Nothing
                  End Function)
        ' The dialog's private owner field holds the FileDialog. The file name box and the save
        ' button are read from that FileDialog's private fields.
        Dim owner As Object = dlg.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dlg)
        Dim fd As Type = GetType(FileDialog)
        Dim name As ComboBox = CType(fd.GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(owner), ComboBox)
        Dim save As Button = CType(fd.GetField("openSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(owner), Button)
        ' The name is set and save is clicked on the dialog's own thread.
        dlg.Invoke(Sub()
                       name.Text = file
                       save.PerformClick()
                   End Sub)
    End Sub

    ''' <summary>
    ''' Saves a layout with a video zone as the designer does: its layout file, then
    ''' SaveLayoutDesign with a preview. Returns the layout file.
    ''' </summary>
    Private Shared Function MakeLayout(name As String) As String
        Dim lc As New LayoutLib.LayoutCanvas With {.CanvasName = name, .CanvasWidth = 1920, .CanvasHeight = 1080}
        lc.LayoutZones.Add(New LayoutLib.LZVideoMP700 With {.Name = "Video", .Width = 1920, .Height = 1080})
        ' The layout file goes into a "layouts" folder beside the database. A GUID file name keeps
        ' layouts from different tests apart.
        Dim ldfile As String = Path.Combine(Path.GetDirectoryName(ProgramHost.DatabaseFile), "layouts", Guid.NewGuid().ToString("N") & ".ld")
        Directory.CreateDirectory(Path.GetDirectoryName(ldfile))
        Dim err As String = ""
        Assert.IsTrue(LayoutDesigner.LayoutCanvasConversion.WriteLayoutFile(lc, ldfile, err), err)
        ' Runs on the UI thread. The description is the name plus " screen", which the export test
        ' reads back from description.txt, and a blank 32x18 bitmap serves as the preview.
        Dim saved As Boolean = ProgramHost.Ui(Function() LayoutDesignerManager.Instance().SaveLayoutDesign(New LayoutDesigner.QSLayoutDescriptor(name, name & " screen", ldfile), lc, New Drawing.Bitmap(32, 18), err))
        Assert.IsTrue(saved, err)
        Return ldfile
    End Function

    Private Shared Sub ShowLayouts()
        ProgramHost.Ui(Sub() ProgramHost.MainForm.ToolStripBtnTemplates.PerformClick())
    End Sub

    Private Shared Sub ShowSchedules()
        ProgramHost.Ui(Sub() ProgramHost.MainForm.ToolStripBtnSchedules2.PerformClick())
    End Sub

    ''' <summary>A schedule with one calendar item, stored as the schedule editor stores it.</summary>
    Private Shared Sub MakeSchedule(name As String)
        Dim wlp As New WebLoaderProject2 With {.default_pl = "Foyer", .default_layout = "<none>"}
        wlp.schedules.Add(New WLPSchedule2 With {.playlist_name = "Foyer", .layout_name = "<default>", .start_time = New Date(2027, 3, 1, 9, 30, 0)})
        ProgramHost.Ui(Sub()
                           Dim t As DTScheduleInfo2 = DM.DataTableScheduleInfo2
                           ' The row holds the name, the name plus " plan", and the serialized
                           ' project.
                           t.Table.Rows.Add(name, name & " plan", wlp.Serialize())
                           Dim err As String = ""
                           If Not t.ApplyChangesToDB(err) Then Throw New Exception(err)
                       End Sub)
    End Sub

    ''' <summary>The schedule as the database holds it, or Nothing.</summary>
    Private Shared Function Stored(name As String) As WebLoaderProject2
        ' A separate table filled over its own connection to the database file. The result
        ' therefore reflects what was written to the database, not the UI's in-memory table.
        Dim t As New DTScheduleInfo2(New TorriLix.DBILocal("Data Source=" & ProgramHost.DatabaseFile))
        Dim err As String = ""
        t.Fill(err)
        Dim r As DataRow = t.Table.Rows.Find(name)
        If r Is Nothing Then Return Nothing
        ' Rebuilds the project from the row's schedule_data column.
        Return WebLoaderProject2.DeSerialize(CStr(r(DTScheduleInfo2.cIndex.schedule_data)))
    End Function

    ' The delete icon asks, then removes the row and its layout file and flags the players
    ' showing the layout.
    <Test>
    Public Sub DeleteLayoutRemovesRowAndFileAndFlagsPlayers()
        Dim ldfile As String = MakeLayout("Doomed")
        Const MAC As String = "02:00:7F:00:00:F4"
        ProgramHost.Ui(Sub()
                           ' Registers a player and marks it as showing "Doomed", so deleting the
                           ' layout has a player to flag.
                           PlayerDataObj.Instance().AddPlayer(MAC, "127.0.0.244", "F4 player", PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING)
                           PlayerDataObj.Instance().SetLoadedLayout(MAC, "Doomed")
                       End Sub)
        ShowLayouts()
        ClickCell(ProgramHost.MainForm.DGVTemplates.DGV, "deletebtn", Function(r) CStr(r(0)) = "Doomed")
        ' AnswerMessageBox returns the box's text, which must be the delete confirmation.
        StringAssert.StartsWith("Are you sure", ProgramHost.AnswerMessageBox(DialogResult.Yes))
        ' The row disappears only after the answer is handled, so the test polls.
        WaitUntil(Function() ProgramHost.Ui(Function() DM.DataTableTemplateInfo.Table.Rows.Find("Doomed") Is Nothing))
        Assert.IsFalse(File.Exists(ldfile))
        ' The flag is read before the player is deleted and asserted afterwards. This way the
        ' player is removed even if the check fails.
        Dim flag As String = ProgramHost.Ui(Function() CStr(DM.DataTablePlayerInfo.Table.Rows.Find(MAC)(DTPlayerInfo.cIndex.layout_changed)))
        ProgramHost.Ui(Sub() PlayerDataObj.Instance().DeletePlayer(MAC))
        Assert.AreEqual("Y", flag)
    End Sub

    ' Export (ZENVAFEN) writes the chosen layout to the zip the user names, in both formats;
    ' the old format carries the description and the preview too.
    <Test>
    Public Sub ExportLayoutWritesZipInBothFormats()
        MakeLayout("Exported")
        ShowLayouts()
        Dim panel As UCTemplatePanel = MainPanel(Of UCTemplatePanel)("m_UCTemplatePanel")
        Dim dir As String = LayoutDesigner.FileIOUtils.MakeRandomTempDirectory()
        ' Exports the same layout twice; the old-format radio button decides the format. Each zip
        ' is unpacked into a folder named after its format.
        For Each format As String In {"new", "old"}
            ' Posted because the click opens a dialog that the test then drives.
            ProgramHost.Post(Sub() panel.btnExport.PerformClick())
            Dim dlg = ProgramHost.WaitForForm(Of DialogExportLayout)()
            dlg.Invoke(Sub()
                           dlg.cboxLayout.SelectedItem = "Exported"
                           dlg.rbZENVAFENOld.Checked = (format = "old")
                       End Sub)
            Click(dlg, dlg.btnExport)
            SaveAs(Path.Combine(dir, format & ".zip"))
            Assert.AreEqual("Export Succeeded!", ProgramHost.AnswerMessageBox(DialogResult.OK))
            WaitClosed(dlg)
            Dim zipper As New ICSharpCode.SharpZipLib.Zip.FastZip
            zipper.ExtractZip(Path.Combine(dir, format & ".zip"), Path.Combine(dir, format), "")
        Next
        For Each format As String In {"new", "old"}
            ' Both formats hold the serialized canvas as LayoutCanvas.xml.
            Assert.AreEqual("Exported", LayoutLib.LayoutCanvas.DeSerialize(File.ReadAllText(Path.Combine(dir, format, "LayoutCanvas.xml"))).CanvasName)
        Next
        ' Only the old format is checked for description.txt and preview.jpg.
        Assert.AreEqual("Exported screen", File.ReadAllText(Path.Combine(dir, "old", "description.txt")))
        Assert.IsTrue(File.Exists(Path.Combine(dir, "old", "preview.jpg")))
    End Sub

    ' A new schedule refuses a name with "/", then stores its default playlist and a calendar
    ' item.
    <Test>
    Public Sub NewScheduleWithCalendarItemIsStored()
        ShowSchedules()
        Dim panel As UCSchedulePanel2 = MainPanel(Of UCSchedulePanel2)("m_UCSchedulePanel2")
        ProgramHost.Post(Sub() panel.btnNewSchedule.PerformClick())
        Dim dlg = ProgramHost.WaitForForm(Of DialogScheduleEditor2)()
        ' A new schedule's suggested name starts with "Schedule ".
        StringAssert.StartsWith("Schedule ", CStr(dlg.Invoke(Function() dlg.tbScheduleName.Text)))
        dlg.Invoke(Sub()
                       dlg.tbScheduleName.Text = "Week/days"
                       SelectText(dlg.cbDefaultPL, "Foyer")
                   End Sub)
        Click(dlg, dlg.OK_Button)
        ' The rejection leaves the editor open, so the name can be corrected and OK pressed again.
        StringAssert.StartsWith("Invalid characters", ProgramHost.AnswerMessageBox(DialogResult.OK))
        dlg.Invoke(Sub() dlg.tbScheduleName.Text = "Weekdays")

        Click(dlg, dlg.btnAddSingle)
        Dim item = ProgramHost.WaitForForm(Of DialogWLScheduleSingle)()
        item.Invoke(Sub()
                        item.cboxPlaylist.SelectedItem = "Foyer"
                        item.dtpStartDate.Value = New Date(2027, 3, 1)
                        item.dtpStartTime.Value = New Date(2027, 3, 1, 9, 30, 0)
                    End Sub)
        Click(item, item.OK_Button)
        WaitClosed(item)
        Click(dlg, dlg.OK_Button)
        WaitClosed(dlg)

        Dim wlp As WebLoaderProject2 = Stored("Weekdays")
        Assert.AreEqual("Foyer", wlp.default_pl)
        Assert.AreEqual(1, wlp.schedules.Count)
        Assert.AreEqual("calendar", wlp.schedules(0).schedule_type)
        Assert.AreEqual("Foyer", wlp.schedules(0).playlist_name)
        Assert.AreEqual(New Date(2027, 3, 1, 9, 30, 0), wlp.schedules(0).start_time)
    End Sub

    ' "Add Daily Schedule" stores a day's items, and Copy To gives another day the same list.
    <Test>
    Public Sub DailyScheduleItemsAreStored()
        ShowSchedules()
        Dim panel As UCSchedulePanel2 = MainPanel(Of UCSchedulePanel2)("m_UCSchedulePanel2")
        ProgramHost.Post(Sub() panel.btnNewSchedule.PerformClick())
        Dim dlg = ProgramHost.WaitForForm(Of DialogScheduleEditor2)()
        dlg.Invoke(Sub() dlg.tbScheduleName.Text = "Daily plan")
        Click(dlg, dlg.btnAddDaily)
        Dim daily = ProgramHost.WaitForForm(Of DialogWLScheduleDaily)()
        ' Selects Monday's tab so its buttons become visible, which Click waits for.
        daily.Invoke(Sub() daily.TabControl1.SelectedTab = daily.tpMonday)
        Click(daily, daily.ucMonday.btnAddItem)
        Dim item = ProgramHost.WaitForForm(Of DialogDailyItem)()
        item.Invoke(Sub()
                        ' 8.5 hours after midnight is 08:30, the time checked below.
                        item.dtpStartTime.Value = Date.Today.AddHours(8.5)
                        item.cboxPlaylist.SelectedItem = "Foyer"
                    End Sub)
        Click(item, item.OK_Button)
        WaitClosed(item)
        Click(daily, daily.ucMonday.btnCopyTo)
        Dim pick = ProgramHost.WaitForForm(Of DialogDailyScheduleCopy)()
        ' Copy To with Tuesday gives Tuesday the same item as Monday.
        Click(pick, pick.btnTuesday)
        WaitClosed(pick)
        Click(daily, daily.OK_Button)
        WaitClosed(daily)
        Click(dlg, dlg.OK_Button)
        WaitClosed(dlg)

        Dim sched As WLPSchedule2 = Stored("Daily plan").schedules.Single()
        Assert.AreEqual("daily", sched.schedule_type)
        Assert.IsTrue(sched.daily_enabled)
        For Each day In {sched.monday_items, sched.tuesday_items}
            Assert.AreEqual(1, day.Count)
            Assert.AreEqual("Foyer", day(0).playlist_name)
            Assert.AreEqual(New TimeSpan(8, 30, 0), day(0).start_time.TimeOfDay)
        Next
        ' Days that were not touched stay empty.
        Assert.AreEqual(0, sched.sunday_items.Count)
    End Sub

    ' The edit icon opens the schedule; a rename and an edited calendar item are stored under
    ' the new name.
    <Test>
    Public Sub EditScheduleRenamesAndEditsItsItem()
        MakeSchedule("Evenings")
        ShowSchedules()
        ClickCell(ProgramHost.MainForm.DGVSchedules2.DGV, "editbtn", Function(r) CStr(r(0)) = "Evenings")
        Dim dlg = ProgramHost.WaitForForm(Of DialogScheduleEditor2)()
        Assert.AreEqual("Edit Schedule", CStr(dlg.Invoke(Function() dlg.Text)))
        dlg.Invoke(Sub() dlg.tbScheduleName.Text = "Late evenings")
        Dim grid As DataGridView = dlg.DataGridView1
        ' Waits until the editor's grid shows the schedule's single item.
        WaitUntil(Function() CInt(dlg.Invoke(Function() grid.Rows.Count)) = 1)
        ' BeginInvoke, because the edit click opens a modal dialog.
        dlg.BeginInvoke(Sub() GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, New Object() {New DataGridViewCellEventArgs(grid.Columns("editbtn").Index, 0)}))
        Dim item = ProgramHost.WaitForForm(Of DialogWLScheduleSingle)()
        item.Invoke(Sub() item.dtpStartTime.Value = New Date(2027, 3, 1, 19, 0, 0))
        Click(item, item.OK_Button)
        WaitClosed(item)
        Click(dlg, dlg.OK_Button)
        WaitClosed(dlg)

        ' After the rename, nothing is left under the old name.
        Assert.IsNull(Stored("Evenings"))
        Dim wlp As WebLoaderProject2 = Stored("Late evenings")
        Assert.AreEqual(New Date(2027, 3, 1, 19, 0, 0), wlp.schedules.Single().start_time)
        Assert.AreEqual("Foyer", wlp.schedules.Single().playlist_name)
    End Sub

    ' The copy icon opens "Copy 1 of <name>" with the same items, stored as a new schedule.
    <Test>
    Public Sub CopyScheduleStoresCopy()
        MakeSchedule("Mornings")
        ShowSchedules()
        ClickCell(ProgramHost.MainForm.DGVSchedules2.DGV, "copybtn", Function(r) CStr(r(0)) = "Mornings")
        Dim dlg = ProgramHost.WaitForForm(Of DialogScheduleEditor2)()
        Assert.AreEqual("Copy 1 of Mornings", CStr(dlg.Invoke(Function() dlg.tbScheduleName.Text)))
        Click(dlg, dlg.OK_Button)
        WaitClosed(dlg)
        ' Equal serialized projects mean the copy holds exactly the same items and settings.
        Assert.AreEqual(Stored("Mornings").Serialize(), Stored("Copy 1 of Mornings").Serialize())
    End Sub

    ' The delete icon asks, then removes the schedule.
    <Test>
    Public Sub DeleteScheduleRemovesIt()
        MakeSchedule("Nights")
        ShowSchedules()
        ClickCell(ProgramHost.MainForm.DGVSchedules2.DGV, "deletebtn", Function(r) CStr(r(0)) = "Nights")
        StringAssert.StartsWith("Are you sure", ProgramHost.AnswerMessageBox(DialogResult.Yes))
        ' The row disappears only after the answer is handled, so the test polls before checking
        ' the database.
        WaitUntil(Function() ProgramHost.Ui(Function() DM.DataTableScheduleInfo2.Table.Rows.Find("Nights") Is Nothing))
        Assert.IsNull(Stored("Nights"))
    End Sub

End Class
