Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports NUnit.Framework
Imports QSPro7X_LD

''' <summary>
''' The player settings and tools dialogs of the Tools menu, each run from its menu item
''' against a player stand-in on a loopback address.
''' </summary>
<TestFixture>
Public Class PlayerToolsTests
    ''' <summary>
    ''' Most tests target this player. MacOf turns it into the MAC "02007F000901", which ClickMenu
    ''' then looks for in the player list.
    ''' </summary>
    Private Const PLAYER_IP As String = "127.0.9.1"
    ''' <summary>
    ''' This address is registered with the model "MP800", and only the colour-space test targets
    ''' it.
    ''' </summary>
    Private Const MP800_IP As String = "127.0.9.2"
    ''' <summary>
    ''' This is the folder that ProgramHost.StartPlayer returned for PLAYER_IP. It is set once in
    ''' the one-time setup. The button-setup and uploader tests then read the player's files under
    ''' its HDD and SD subfolders.
    ''' </summary>
    Private storage As String

    <OneTimeSetUp>
    Public Sub StartProgramAndPlayers()
        ProgramHost.Start()
        ' Only the first player's folder is kept, because no test reads the MP800 player's files.
        storage = AddPlayer(PLAYER_IP, "")
        AddPlayer(MP800_IP, "MP800")
    End Sub

    ''' <summary>
    ''' Starts a stand-in and stores it as the Add Player handler does; returns its storage folder.
    ''' </summary>
    Private Shared Function AddPlayer(ip As String, model As String) As String
        Dim folder As String = ProgramHost.StartPlayer(ip, model)
        Dim mac As String = MacOf(ip)
        ProgramHost.Ui(Sub()
                           ' The label comes from Main.MakePlayerNameFromMAC, so the stored row
                           ' takes the same name that the program's own Add Player gives.
                           PlayerDataObj.Instance().AddPlayer(mac, ip, Main.MakePlayerNameFromMAC(mac), PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING)
                           ' The tree view is repopulated and the status monitor reloaded, so the
                           ' new row appears in the player list before ClickMenu searches it.
                           ProgramHost.MainForm.PopulateTreeView()
                           ProgramHost.MainForm.ReloadIdleStatusMonitor()
                       End Sub)
        Return folder
    End Function

    Private Shared Function MacOf(ip As String) As String
        Return "0200" & String.Concat(ip.Split("."c).Select(Function(b) CInt(b).ToString("X2")))
    End Function

    ''' <summary>Selects the player's row in the player list, as a click does, and clicks a Tools menu item.</summary>
    Private Shared Sub ClickMenu(ip As String, item As Func(Of Main, ToolStripItem))
        ProgramHost.Ui(Sub()
                           Dim table = CType(GetType(Main).GetField("m_UCPlayerTable", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(ProgramHost.MainForm), UCPlayerTable)
                           ' Clearing the selection first and then setting Selected on every row
                           ' leaves only the rows whose PLAYER_ID cell equals the MAC selected. If
                           ' no row matches, the menu item runs with nothing selected.
                           table.PlayerDataGridView1.ClearSelection()
                           For Each r As DataGridViewRow In table.PlayerDataGridView1.Rows
                               r.Selected = CStr(r.Cells(UCPlayerTable.ColumnIndex.PLAYER_ID).Value) = MacOf(ip)
                           Next
                       End Sub)
        ' The click is queued with Post rather than run with Invoke. The item's handler may show a
        ' modal dialog, and Invoke would wait until that dialog closed. Each test then finds the
        ' dialog with WaitForForm.
        ProgramHost.Post(Sub() item(ProgramHost.MainForm).PerformClick())
    End Sub

    Private Shared Sub Click(f As Form, b As Button)
        ' Invoke runs the click on the form's thread and waits for its handler to return. That is
        ' why clicks that raise a message box, such as btnApplyBrowser, go through
        ' ProgramHost.Post instead.
        f.Invoke(Sub() b.PerformClick())
    End Sub

    ''' <summary>Waits until the condition, read on the form's thread, holds.</summary>
    Private Shared Sub WaitUntil(f As Form, cond As Func(Of Boolean), what As Func(Of String), Optional seconds As Integer = 40)
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do
            ' The condition is read through Invoke, so the control state is always read on the UI
            ' thread. It is checked before the deadline, so a condition that becomes true on the
            ' last pass still succeeds.
            If CBool(f.Invoke(cond)) Then Return
            ' The what function runs only on timeout. It puts the dialog's current text into the
            ' failure message.
            If Now > deadline Then Assert.Fail("timed out: " & CStr(f.Invoke(what)))
            Threading.Thread.Sleep(200)
        Loop
    End Sub

    ' A user time set on the player reads back.
    <Test>
    Public Sub SetPlayerTimeReadsBack()
        ClickMenu(PLAYER_IP, Function(m) m.SetPlayerTimeToolStripMenuItem)
        Dim dlg = ProgramHost.WaitForForm(Of DialogSetTime)()
        dlg.Invoke(Sub()
                       dlg.rbUseUserTime.Checked = True
                       ' The date and the time are set on two separate pickers. Both are given the
                       ' same day so that the combined value is unambiguous.
                       dlg.dtpDate.Value = New Date(2030, 1, 1)
                       dlg.dtpTime.Value = New Date(2030, 1, 1, 12, 0, 0)
                   End Sub)
        Click(dlg, dlg.btnApply)
        ' The test waits for any "Set time" message, whether it reports success or failure, and
        ' only then asserts success. A failed set therefore shows its message instead of timing
        ' out.
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Set time"), Function() dlg.tbMessages.Text)
        StringAssert.Contains("Set time successful", dlg.Invoke(Function() dlg.tbMessages.Text))
        Click(dlg, dlg.btnGetCurrent)
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Get time"), Function() dlg.tbMessages.Text)
        ' CDate parses the shown text using the current culture.
        Dim shown As Date = CDate(dlg.Invoke(Function() dlg.tbPlayerTime.Text))
        ' The 30-second tolerance allows for the player's clock running on between the set and the
        ' get.
        Assert.That(shown, [Is].EqualTo(New Date(2030, 1, 1, 12, 0, 0)).Within(TimeSpan.FromSeconds(30)))
        Click(dlg, dlg.btnCancel)
    End Sub

    ''' <summary>The group box of a Basic Controls dialog with that title.</summary>
    Private Shared Function Group(dlg As DialogBasicControls, title As String) As GroupBox
        ' First throws if no group box has that title. The search runs inside Invoke so the
        ' control collection is read on the dialog's thread.
        Return CType(dlg.Invoke(Function() dlg.Panel1.Controls.OfType(Of GroupBox)().First(Function(g) g.Text = title)), GroupBox)
    End Function

    ' The time zone set in Basic Controls reads back, and the resolution reads as its name.
    <Test>
    Public Sub BasicControlsSetAndGetTimeZone()
        ClickMenu(PLAYER_IP, Function(m) m.BasicControlsToolStripMenuItem)
        Dim dlg = ProgramHost.WaitForForm(Of DialogBasicControls)()
        Dim time As GroupBox = Group(dlg, "Time")
        Dim buttons As Button() = CType(dlg.Invoke(Function() time.Controls.OfType(Of Button)().ToArray()), Button())
        dlg.Invoke(Sub() time.Controls.OfType(Of ComboBox)().First().SelectedItem = "-5")
        ' The buttons are taken in Controls order. Index 1 sets the time zone, and index 0 reads
        ' it back into the text box checked below.
        Click(dlg, buttons(1))
        ' OK_Button becoming enabled again is what marks the set operation as finished.
        WaitUntil(dlg, Function() dlg.OK_Button.Enabled, Function() "set")
        Click(dlg, buttons(0))
        WaitUntil(dlg, Function() time.Controls.OfType(Of TextBox)().First().Text = "-5", Function() time.Controls.OfType(Of TextBox)().First().Text)

        Dim monitor As GroupBox = Group(dlg, "Monitor")
        Click(dlg, CType(dlg.Invoke(Function() monitor.Controls.OfType(Of Button)().First()), Button))
        ' The resolution only has to contain "1080" in its text, which shows it is reported by
        ' name.
        WaitUntil(dlg, Function() monitor.Controls.OfType(Of TextBox)().First().Text.Contains("1080"), Function() monitor.Controls.OfType(Of TextBox)().First().Text)
        Click(dlg, dlg.OK_Button)
    End Sub

    ' Apply Video Output sets the player's mode and Get reads it; Apply Browser Resolution sets the
    ' browser resolution after the reboot warning.
    <Test>
    Public Sub SetVideoOutputAndBrowserResolution()
        ClickMenu(PLAYER_IP, Function(m) m.SetResolutionToolStripMenuItem)
        Dim dlg = ProgramHost.WaitForForm(Of DialogSetVideoOutput)()
        dlg.Invoke(Sub() dlg.rb720p.Checked = True)
        Click(dlg, dlg.btnApply)
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Set resolution operation"), Function() dlg.tbMessages.Text)
        StringAssert.Contains("completed successfully", dlg.Invoke(Function() dlg.tbMessages.Text))
        ' Clearing the field first means the 720p check can only pass from the fresh Get result.
        dlg.Invoke(Sub() dlg.txtCurrentRes.Text = "")
        Click(dlg, dlg.btnGetCurrent)
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Get resolution successful"), Function() dlg.tbMessages.Text)
        StringAssert.Contains("720p", dlg.Invoke(Function() dlg.txtCurrentRes.Text))

        dlg.Invoke(Sub() dlg.rb1366.Checked = True)
        ' Posting lets AnswerMessageBox dismiss the reboot warning with OK and return its text,
        ' which is checked for "rebooted".
        ProgramHost.Post(Sub() dlg.btnApplyBrowser.PerformClick())
        StringAssert.Contains("rebooted", ProgramHost.AnswerMessageBox(DialogResult.OK))
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Set browser resolution operation"), Function() dlg.tbMessages.Text)
        Click(dlg, dlg.btnGetModulatorSettings)
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Get browser resolution successful"), Function() dlg.tbMessages.Text)
        ' The 1366 radio button must read back as exactly "1366x768".
        Assert.AreEqual("1366x768", dlg.Invoke(Function() dlg.tbBrowserRes.Text))
        Click(dlg, dlg.btnCancel)
    End Sub

    ' MP800 Video Options sets the colour space of an MP800 and reads it back by name.
    <Test>
    Public Sub MP800ColorSpaceSetAndGet()
        ClickMenu(MP800_IP, Function(m) m.MP800VideoOptsToolStripMenuItem)
        Dim dlg = ProgramHost.WaitForForm(Of DialogBasicControls)()
        Dim options As GroupBox = Group(dlg, "Video Options")
        Dim buttons As Button() = CType(dlg.Invoke(Function() options.Controls.OfType(Of Button)().ToArray()), Button())
        ' rows: depth get/set, space get/set, matrix get/set
        dlg.Invoke(Sub()
                       ' Going by the row order in the comment above, the second combo box selects
                       ' the colour space. buttons(3) sets it and buttons(2) reads it into the
                       ' second text box.
                       Dim space As ComboBox = options.Controls.OfType(Of ComboBox)().ElementAt(1)
                       ' This test expects index 3 of the colour-space list to read back as
                       ' "YCbCr444".
                       space.SelectedIndex = 3
                   End Sub)
        Click(dlg, buttons(3))
        WaitUntil(dlg, Function() dlg.OK_Button.Enabled, Function() "set")
        Click(dlg, buttons(2))
        WaitUntil(dlg, Function() options.Controls.OfType(Of TextBox)().ElementAt(1).Text = "YCbCr444", Function() options.Controls.OfType(Of TextBox)().ElementAt(1).Text)
        Click(dlg, dlg.OK_Button)
    End Sub

    ' Tuner settings applied read back, a channel scan fills the table and a channel plays.
    <Test>
    Public Sub TunerControlSettingsScanAndPlay()
        ClickMenu(PLAYER_IP, Function(m) m.TunerControlToolStripMenuItem)
        Dim dlg = ProgramHost.WaitForForm(Of DialogTunerSettings)()
        dlg.Invoke(Sub()
                       dlg.rbQAM64.Checked = True
                       dlg.rbFixedTable.Checked = True
                   End Sub)
        Click(dlg, dlg.btnApplyTuner)
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Tuner set"), Function() dlg.tbMessages.Text)
        Click(dlg, dlg.btnGetTunerSettings)
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Tuner settings successfully"), Function() dlg.tbMessages.Text)
        ' Both choices must appear in the readback: the QAM(64) mode and the fixed QAM(64) channel
        ' table.
        StringAssert.StartsWith("QAM(64) mode, Fixed QAM(64) channel table", dlg.Invoke(Function() dlg.tbTunerSettings.Text))

        ' The scan asks for confirmation in a message box first, so the click is posted and the
        ' box is answered with OK.
        ProgramHost.Post(Sub() dlg.btnInitiateChannelScan.PerformClick())
        ProgramHost.AnswerMessageBox(DialogResult.OK)
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Channel scan started"), Function() dlg.tbMessages.Text)
        Click(dlg, dlg.btnReadScannedChannels)
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Get channel scan table completed"), Function() dlg.tbMessages.Text)
        ' The test expects the table read after the scan to report "channel(27)" in the messages.
        StringAssert.Contains("channel(27)", dlg.Invoke(Function() dlg.tbMessages.Text))

        dlg.Invoke(Sub() dlg.tbTunerChannel.Text = "14-1")
        Click(dlg, dlg.btnPlayTuner)
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Play tuner command sent"), Function() dlg.tbMessages.Text)
        ' Reaching "Play tuner command sent" is not enough on its own; the messages must also
        ' contain no failure report.
        StringAssert.DoesNotContain("Play tuner failed", dlg.Invoke(Function() dlg.tbMessages.Text))
        Click(dlg, dlg.btnExit)
    End Sub

    ' A tuner button loaded to the player (which has a hard drive) lands in its button configuration, and Remove deletes
    ' the start-up file.
    <Test>
    Public Sub ButtonSetupLoadAndRemove()
        ClickMenu(PLAYER_IP, Function(m) m.ButtonSetupToolStripMenuItem)
        Dim dlg = ProgramHost.WaitForForm(Of Dialog6ButtonCfg2)()
        ' The grid cell is not a button that PerformClick can press. Instead, the dialog's private
        ' cell-click handler is called by reflection with an event for the tuner column of row 0.
        Dim cellClick As MethodInfo = GetType(Dialog6ButtonCfg2).GetMethod("DataGridView1_CellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim tunerColumn As Integer = CInt(dlg.Invoke(Function() dlg.colBtnTuner.Index))
        ' The call is posted because the handler opens DialogSelectTuner modally.
        ProgramHost.Post(Sub() cellClick.Invoke(dlg, {dlg.DataGridView1, New DataGridViewCellEventArgs(tunerColumn, 0)}))
        Dim tuner = ProgramHost.WaitForForm(Of DialogSelectTuner)()
        tuner.Invoke(Sub()
                         tuner.tbChannel.Text = "27-1"
                         tuner.OK_Button.PerformClick()
                     End Sub)
        ' Row 0 switching to type "tuner" shows that the chosen channel was taken into the button
        ' table.
        WaitUntil(dlg, Function() CStr(dlg.DataGridView1.Rows(0).Cells(dlg.colType.Index).Value) = "tuner", Function() "tuner not set")

        ProgramHost.Post(Sub() dlg.btnSetVideos.PerformClick())
        Dim status = ProgramHost.WaitForForm(Of DialogStatus)()
        ' Loading files to the player can take a while, so this wait allows 90 seconds. The status
        ' dialog's OK becoming enabled marks the end.
        WaitUntil(status, Function() status.OK_Button.Enabled, Function() status.TextBox1.Text, 90)
        StringAssert.Contains("successful", status.Invoke(Function() status.TextBox1.Text))
        Click(status, status.OK_Button)
        ' The test waits for the status dialog to close before reading the player's files and
        ' going on to the next button.
        WaitUntil(dlg, Function() Not status.Visible AndAlso Not status.Modal, Function() "the status dialog is still shown")
        Dim config As String = Path.Combine(storage, "HDD", "config")
        ' The config files are read straight from the player's storage folder. The channel must be
        ' in xappcfg.txt, and mp7xx.conf must contain "kiosk".
        StringAssert.Contains("27-1", File.ReadAllText(Path.Combine(config, "xappcfg.txt")))
        StringAssert.Contains("kiosk", File.ReadAllText(Path.Combine(config, "mp7xx.conf")))

        ProgramHost.Post(Sub() dlg.btnDisable6Button.PerformClick())
        ' A new status dialog is shown for the removal, so it is looked up again.
        status = ProgramHost.WaitForForm(Of DialogStatus)()
        WaitUntil(status, Function() status.OK_Button.Enabled, Function() status.TextBox1.Text, 60)
        StringAssert.Contains("Disable button interface successful", status.Invoke(Function() status.TextBox1.Text))
        Click(status, status.OK_Button)
        ' Remove is checked only by mp7xx.conf no longer existing.
        Assert.IsFalse(File.Exists(Path.Combine(config, "mp7xx.conf")))
        Click(dlg, dlg.OK_Button)
    End Sub

    ' Two SNMP reads queued together: each answer goes only to the caller that asked for it.
    <Test>
    Public Sub QueuedSnmpReadsAnswerOnlyTheirOwnCaller()
        ' The full OID is the configured prefix followed by the display-resolution path.
        Dim oid As String = QuaraRel.AppConfiguration.OIDPrefix & ".monitor.videoDisplayResolution.0"
        Dim fromNowhere As New List(Of Boolean), fromPlayer As New List(Of Boolean)
        Dim answered As New Threading.ManualResetEventSlim()
        ' no player answers at 127.0.9.250, so the first read fails
        ProgramHost.MainForm.TNETLoader.SNMPGetCommand("127.0.9.250", 161, oid, Sub(failed, result) fromNowhere.Add(failed))
        ' Each callback records its failed flag in its own list. That way, a wrongly routed answer
        ' would show up as an extra or missing entry.
        ProgramHost.MainForm.TNETLoader.SNMPGetCommand(PLAYER_IP, 161, oid, Sub(failed, result)
                                                                                fromPlayer.Add(failed)
                                                                                answered.Set()
                                                                            End Sub)
        ' Only the player's callback sets the event. The checks below expect that the unanswered
        ' read, queued first, has already finished by then, with exactly one failure.
        Assert.IsTrue(answered.Wait(60000), "no answer")
        Assert.AreEqual({True}, fromNowhere.ToArray())
        Assert.AreEqual({False}, fromPlayer.ToArray())
    End Sub

    ' A picture uploaded to the SD card lands in the player's picture folder.
    <Test>
    Public Sub FileUploaderSendsAPicture()
        ' A unique 16x16 JPEG in the temp folder keeps repeated runs from finding an earlier
        ' upload.
        Dim picture As String = Path.Combine(Path.GetTempPath(), "upload-" & Guid.NewGuid().ToString("N") & ".jpg")
        Using bmp As New Drawing.Bitmap(16, 16)
            bmp.Save(picture, Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        ClickMenu(PLAYER_IP, Function(m) m.FileUploaderToolStripMenuItem)
        Dim dlg = ProgramHost.WaitForForm(Of DialogFileUploader)()
        dlg.Invoke(Sub()
                       dlg.rbPicture.Checked = True
                       dlg.cboxStorageType.SelectedItem = "SD Card"
                   End Sub)
        ' Sending opens a file dialog, so the click is posted and ChooseFile answers that dialog
        ' from this thread.
        ProgramHost.Post(Sub() dlg.btnSendFile.PerformClick())
        ChooseFile(picture)
        WaitUntil(dlg, Function() dlg.tbMessages.Text.Contains("Upload file operation complete"), Function() dlg.tbMessages.Text, 60)
        ' FileAssert compares the bytes of the upload with the file under the SD card's picture
        ' folder, saved under the same name.
        FileAssert.AreEqual(picture, Path.Combine(storage, "SD", "picture", Path.GetFileName(picture)))
        Click(dlg, dlg.btnExit)
    End Sub

    ''' <summary>
    ''' Answers the open file dialog that is showing with a file path (Mono's file dialog is a form
    ''' with a file name box and an Open button).
    ''' </summary>
    Private Shared Sub ChooseFile(fileName As String)
        Dim deadline As Date = Now.AddSeconds(30)
        Dim box As Form = Nothing
        Do While box Is Nothing
            ' The test polls every 100 ms for a visible form titled "Open File", and fails after
            ' 30 seconds.
            box = ProgramHost.OpenForms(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "Open File")
            If Now > deadline Then Assert.Fail("no file dialog")
            Threading.Thread.Sleep(100)
        Loop
        box.Invoke(Sub()
                       Dim all As New List(Of Control)
                       Dim walk As Action(Of Control) = Nothing
                       ' Controls lists only direct children, so this recursive walk gathers every
                       ' nested control of the dialog.
                       walk = Sub(c)
                                  all.Add(c)
                                  For Each child As Control In c.Controls
                                      walk(child)
                                  Next
                              End Sub
                       walk(box)
                       ' The editable combo box (DropDown style) is taken to be the file-name box.
                       ' First throws if there is none.
                       all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                       all.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                   End Sub)
    End Sub

End Class
