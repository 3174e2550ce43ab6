Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports NUnit.Framework
Imports QSPro7X_LD

''' <summary>
''' The Maintenance menu: X-App load and erase, the X-App manager and firmware updates, and
''' the maintenance password, run from the menu against a player stand-in on a loopback address.
''' </summary>
<TestFixture>
Public Class MaintenanceTests
    ''' <summary>
    ''' Loopback address the player is started on, typed into Add Player and used by PlayerValue for
    ''' its SNMP reads, so all three must agree.
    ''' </summary>
    Private Const PLAYER_IP As String = "127.0.74.1"
    ''' <summary>
    ''' Typed into Add Player and matched exactly against the PLAYER_ID cell by SelectPlayer, which
    ''' is how the tests find the player's grid row.
    ''' </summary>
    Private Const PLAYER_MAC As String = "02007F004A01"
    ''' <summary>
    ''' Folder returned by ProgramHost.StartPlayer; LoadApplicationThenEraseIt reads the fetched
    ''' package from its xapp subfolder and checks that the subfolder is gone after the erase.
    ''' </summary>
    Private storage As String
    ''' <summary>
    ''' Kept in a field so the serve callback can re-arm the listener and the teardown can close it.
    ''' </summary>
    Private updateFiles As HttpListener
    ''' <summary>
    ''' Base URL ending in /sw/; the tests append paths such as mp7XXupdate/Update.xml to it, and
    ''' the server matches only on the path's ending.
    ''' </summary>
    Private updateBase As String

    <OneTimeSetUp>
    Public Sub StartProgramAndPlayer()
        ' Runs once for the fixture, so every test shares the one player added here; the program
        ' must be started before its main form's menu can be clicked.
        ProgramHost.Start()
        storage = ProgramHost.StartPlayer(PLAYER_IP)
        updateBase = StartUpdateFiles()

        ' Players > Add Player, as a user adds a player by hand.
        ProgramHost.Post(Sub() ProgramHost.MainForm.AddPlayerToolStripMenuItem.PerformClick())
        ' The click is posted rather than run through Ui because it opens a modal dialog;
        ' WaitForForm then returns that dialog once it appears.
        Dim dlg As DialogAddPlayer = ProgramHost.WaitForForm(Of DialogAddPlayer)()
        ' Invoke runs the typing and the OK click on the dialog's own thread. The confirmation box
        ' must start with "Successfully added player", or the setup fails and no test in the
        ' fixture runs.
        dlg.Invoke(Sub()
                       dlg.tbMACAddress.Text = PLAYER_MAC
                       dlg.tbIPAddress.Text = PLAYER_IP
                       dlg.OK_Button.PerformClick()
                   End Sub)
        StringAssert.StartsWith("Successfully added player", ProgramHost.AnswerMessageBox(DialogResult.OK))
    End Sub

    <OneTimeTearDown>
    Public Sub StopUpdateFiles()
        ' The Nothing check covers a setup that failed in ProgramHost.Start, before
        ' StartUpdateFiles assigned the listener.
        If updateFiles IsNot Nothing Then updateFiles.Close()
    End Sub

    ''' <summary>
    ''' The vendor's update files, served on loopback: the X-App manager 1.3.0 and firmware 1.2.6
    ''' for MP7XX players.
    ''' </summary>
    Private Function StartUpdateFiles() As String
        ' Next's upper bound is exclusive, so the port is 40000 to 49999; if that port is taken,
        ' Start throws and the fixture setup fails.
        Dim port As Integer = New Random().Next(40000, 50000)
        updateFiles = New HttpListener()
        ' HttpListener prefixes must end in a slash; this one receives every path on the port.
        updateFiles.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        updateFiles.Start()
        ' serve is declared before it is assigned so the lambda can pass itself to BeginGetContext
        ' again, keeping exactly one request pending.
        Dim serve As AsyncCallback = Nothing
        serve = Sub(ar)
                    Dim ctx As HttpListenerContext
                    Try
                        ' Closing the listener at teardown completes the pending call with an
                        ' exception here; returning ends the loop without re-arming it.
                        ctx = updateFiles.EndGetContext(ar)
                    Catch ex As Exception
                        Return
                    End Try
                    Dim xml As String = ""
                    ' The leading slash in "/Update.xml" keeps ManagerUpdate.xml from matching the
                    ' second test, so the manager and firmware files get their own packages.
                    If ctx.Request.Url.AbsolutePath.EndsWith("/ManagerUpdate.xml") Then
                        ' The Url is relative: the manager test expects the player to be given
                        ' updateBase & "mp7XXupdate/xappmanager130.tgz", which is this name
                        ' resolved against the XML's folder.
                        xml = "<Update><Package Type=""X-App Manager"" Version=""1.3.0"" Url=""xappmanager130.tgz""/></Update>"
                    ElseIf ctx.Request.Url.AbsolutePath.EndsWith("/Update.xml") Then
                        xml = "<Update><Package Type=""System"" Version=""1.2.6"" Url=""firmware126.tar""/></Update>"
                    Else
                        ' Any other path, such as Missing.xml, gets a 404 with an empty body; the
                        ' missing-file test expects the program to show this as ERROR:.
                        ctx.Response.StatusCode = 404
                    End If
                    ' For a 404, xml is still "", so the body and ContentLength64 are both zero.
                    Dim body = Text.Encoding.UTF8.GetBytes(xml)
                    ctx.Response.ContentLength64 = body.Length
                    ctx.Response.OutputStream.Write(body, 0, body.Length)
                    ctx.Response.Close()
                    ' Re-armed only after the response is closed, so requests are served one at a
                    ' time.
                    updateFiles.BeginGetContext(serve, Nothing)
                End Sub
        updateFiles.BeginGetContext(serve, Nothing)
        Return String.Format("http://127.0.0.1:{0}/sw/", port)
    End Function

    ''' <summary>
    ''' Polls cond on the UI thread every 200 ms until it holds or the time runs out, and returns
    ''' False instead of failing; callers either assert on the result or ignore it, as the Finally
    ''' blocks do when waiting for Exit.
    ''' </summary>
    Private Shared Function WaitFor(cond As Func(Of Boolean), seconds As Integer) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do While Now < deadline
            If ProgramHost.Ui(cond) Then Return True
            Threading.Thread.Sleep(200)
        Loop
        Return False
    End Function

    ''' <summary>Selects the stand-in's row in the player table, as a user's click on it does.</summary>
    Private Shared Sub SelectPlayer()
        ProgramHost.Ui(Sub()
                           Dim table As UCPlayerTable = FindControl(Of UCPlayerTable)(ProgramHost.MainForm)
                           Dim grid As DataGridView = table.PlayerDataGridView1
                           ' Skips group rows (IS_GROUP true) and matches the PLAYER_ID cell to
                           ' PLAYER_MAC; First throws if no such row exists, for instance when the
                           ' setup did not add the player.
                           Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) Not CBool(r.Cells(UCPlayerTable.ColumnIndex.IS_GROUP).Value) AndAlso CStr(r.Cells(UCPlayerTable.ColumnIndex.PLAYER_ID).Value) = PLAYER_MAC)
                           ' Clearing first leaves this row as the only one selected; setting
                           ' CurrentCell moves the grid's current row to it before it is marked
                           ' Selected.
                           grid.ClearSelection()
                           grid.CurrentCell = row.Cells(UCPlayerTable.ColumnIndex.PLAYER_LABEL)
                           row.Selected = True
                       End Sub)
    End Sub

    ''' <summary>
    ''' Depth-first search of the control tree below parent (parent itself is not checked); returns
    ''' the first T found, or Nothing if there is none.
    ''' </summary>
    Private Shared Function FindControl(Of T As Control)(parent As Control) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then Return DirectCast(c, T)
            Dim found As T = FindControl(Of T)(c)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Function PlayerValue(name As String) As String
        ' SNMP get to the player on port 161 with community "public"; the OID is OIDPrefix
        ' followed by name, for example ".system.pushConfig.0", and resultMessage is returned as
        ' the value.
        Return ProgramHost.MainForm.MP400ACommander.SNMP.SNMPGet(QuaraRel.AppConfiguration.OIDPrefix & name, PLAYER_IP, 161, "public").resultMessage
    End Function

    ' The manager check finds 1.3.0 newer than the player's 120, also at the third check in a
    ' row, and Start Update hands the package address to the player and reboots it.
    <Test>
    Public Sub UpdatePlayerManagerPushesTheNewManager()
        ' The setting is assigned directly so the dialog fetches from the loopback server; it
        ' stays set after the test.
        QSPro7X_LD.My.MySettings.Default.XappManagerUpdateFile = updateBase & "mp7XXupdate/ManagerUpdate.xml"
        SelectPlayer()
        ' Two full check-and-exit rounds come before the checked one, so the third check in a row
        ' is the one asserted; Start Update being enabled means a check found a newer version.
        For i As Integer = 1 To 2
            ProgramHost.Post(Sub() ProgramHost.MainForm.UpdatePlayerManagerToolStripMenuItem.PerformClick())
            Dim check As DialogUpdateManager = ProgramHost.WaitForForm(Of DialogUpdateManager)()
            ' The dialog's message text serves as the failure message, so a failed check shows
            ' what the dialog reported.
            Assert.IsTrue(WaitFor(Function() check.btnStartUpdate.Enabled, 30), ProgramHost.Ui(Function() check.tbMessage.Text))
            ProgramHost.Ui(Sub() check.btnExit.PerformClick())
            ' Waits for the dialog to close before the menu is clicked again; a timeout here is
            ' not treated as a failure.
            WaitFor(Function() Not check.Visible AndAlso Not check.Modal, 10)
        Next
        ProgramHost.Post(Sub() ProgramHost.MainForm.UpdatePlayerManagerToolStripMenuItem.PerformClick())
        Dim dlg As DialogUpdateManager = ProgramHost.WaitForForm(Of DialogUpdateManager)()
        Try
            Assert.IsTrue(WaitFor(Function() dlg.btnStartUpdate.Enabled, 30), ProgramHost.Ui(Function() dlg.tbMessage.Text))
            ' The dialog shows the player's version as 120 and the package's 1.3.0 as 130.
            StringAssert.Contains("Current version: 120", ProgramHost.Ui(Function() dlg.tbMessage.Text))
            StringAssert.Contains("New version: 130", ProgramHost.Ui(Function() dlg.tbMessage.Text))
            ProgramHost.Ui(Sub() dlg.btnStartUpdate.PerformClick())
            Assert.IsTrue(WaitFor(Function() dlg.tbMessage.Text.Contains("New manager will be installed"), 40), ProgramHost.Ui(Function() dlg.tbMessage.Text))
            ' The player's pushConfig value must be the package URL resolved against the XML's
            ' folder.
            Assert.AreEqual(updateBase & "mp7XXupdate/xappmanager130.tgz", PlayerValue(".system.pushConfig.0"))
        Finally
            ' Closing the dialog in Finally, after waiting for Exit to be enabled, lets the next
            ' test open its own dialog even if this one failed.
            WaitFor(Function() dlg.btnExit.Enabled, 30)
            ProgramHost.Ui(Sub() dlg.btnExit.PerformClick())
        End Try
    End Sub

    ' The firmware check finds 1.2.6 newer than the player's 1.2.5, and Start Update gives
    ' the player the update file's address and follows the load until it waits for the reboot.
    <Test>
    Public Sub UpdatePlayerFirmwareStartsTheUpgrade()
        ' Points the firmware check at the XML that advertises system package 1.2.6.
        QSPro7X_LD.My.MySettings.Default.FirmwareUpdateFile = updateBase & "mp7XXupdate/Update.xml"
        SelectPlayer()
        ProgramHost.Post(Sub() ProgramHost.MainForm.UpdatePlayerFirmwareToolStripMenuItem.PerformClick())
        Dim dlg As DialogUpdateManager = ProgramHost.WaitForForm(Of DialogUpdateManager)()
        Try
            Assert.IsTrue(WaitFor(Function() dlg.btnStartUpdate.Enabled, 30), ProgramHost.Ui(Function() dlg.tbMessage.Text))
            StringAssert.Contains("Current version: 1.2.5", ProgramHost.Ui(Function() dlg.tbMessage.Text))
            StringAssert.Contains("New version: 1.2.6", ProgramHost.Ui(Function() dlg.tbMessage.Text))
            ProgramHost.Ui(Sub() dlg.btnStartUpdate.PerformClick())
            Assert.IsTrue(WaitFor(Function() dlg.tbMessage.Text.Contains("player is rebooting and installing firmware"), 40), ProgramHost.Ui(Function() dlg.tbMessage.Text))
            ' Unlike the manager update, the player is given the XML's own address, not the
            ' address of the tar named inside it.
            Assert.AreEqual(updateBase & "mp7XXupdate/Update.xml", PlayerValue(".system.systemUpgradeAddress.0"))
        Finally
            WaitFor(Function() dlg.btnExit.Enabled, 30)
            ProgramHost.Ui(Sub() dlg.btnExit.PerformClick())
        End Try
    End Sub

    ' An update file that is not on the server is reported as an error.
    <Test>
    Public Sub UpdatePlayerFirmwareReportsAMissingUpdateFile()
        ' Missing.xml gets the server's 404 branch.
        QSPro7X_LD.My.MySettings.Default.FirmwareUpdateFile = updateBase & "mp7XXupdate/Missing.xml"
        SelectPlayer()
        ProgramHost.Post(Sub() ProgramHost.MainForm.UpdatePlayerFirmwareToolStripMenuItem.PerformClick())
        Dim dlg As DialogUpdateManager = ProgramHost.WaitForForm(Of DialogUpdateManager)()
        Try
            Assert.IsTrue(WaitFor(Function() dlg.tbMessage.Text.Contains("ERROR:"), 30), ProgramHost.Ui(Function() dlg.tbMessage.Text))
        Finally
            WaitFor(Function() dlg.btnExit.Enabled, 30)
            ProgramHost.Ui(Sub() dlg.btnExit.PerformClick())
        End Try
    End Sub

    ' A .tgz package chosen with Browse is served to the player, which fetches it; Get Version
    ' then names it, and Erase Application removes it again.
    <Test>
    Public Sub LoadApplicationThenEraseIt()
        ' New Random(7) fills the package with the same 4096 bytes on every run; they are compared
        ' with the player's copy after the load.
        Dim package As String = Path.Combine(Path.GetTempPath(), "jobsj-app.tgz")
        Dim bytes As Byte() = New Byte(4095) {}
        Call New Random(7).NextBytes(bytes)
        File.WriteAllBytes(package, bytes)
        SelectPlayer()
        ProgramHost.Post(Sub() ProgramHost.MainForm.LoadApplicationToolStripMenuItem1.PerformClick())
        Dim dlg As DialogLoadXAPP = ProgramHost.WaitForForm(Of DialogLoadXAPP)()
        Try
            StringAssert.EndsWith(PLAYER_IP, ProgramHost.Ui(Function() dlg.cbPlayer.Text))
            ProgramHost.Post(Sub() dlg.btnBrowse.PerformClick())
            Dim picker As Form = Nothing
            Assert.IsTrue(WaitFor(Function()
                                      ' The file dialog is found by its form type name DialogForm
                                      ' because the dialog's own object is not a Form.
                                      picker = ProgramHost.OpenForms(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm")
                                      Return picker IsNot Nothing
                                  End Function, 30), "no file dialog was shown")
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
            ' Reflection reads the private owner field and FileDialog's private name box and Open
            ' button, then types the path and presses Open as a user would; if a field is not
            ' found, GetField returns Nothing and the test fails with an exception.
            Dim owner As Object = picker.GetType().GetField("owner", flags).GetValue(picker)
            ProgramHost.Ui(Sub()
                               CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(owner), ComboBox).Text = package
                               CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(owner), Button).PerformClick()
                           End Sub)
            ' The chosen path appearing in the box shows the dialog accepted it.
            Assert.IsTrue(WaitFor(Function() dlg.tbApplicationFile.Text = package, 10), "the chosen file is not in the box")
            ProgramHost.Ui(Sub() dlg.btnLoadApp.PerformClick())
            Assert.IsTrue(WaitFor(Function() dlg.tbMessage.Text.Contains("Load XAPP completed successfully"), 40), ProgramHost.Ui(Function() dlg.tbMessage.Text))
            ' The player stored the package under storage/xapp with its original name and
            ' identical bytes.
            CollectionAssert.AreEqual(bytes, File.ReadAllBytes(Path.Combine(storage, "xapp", "jobsj-app.tgz")))

            ProgramHost.Ui(Sub() dlg.btnGetVersion.PerformClick())
            ' Get Version reports the loaded package's file name, jobsj-app.tgz.
            Assert.IsTrue(WaitFor(Function() dlg.tbXAPPVersion.Text = "jobsj-app.tgz", 15), ProgramHost.Ui(Function() dlg.tbMessage.Text))

            ' Posted because Erase first shows a confirmation box, which is answered OK on the
            ' next line.
            ProgramHost.Post(Sub() dlg.btnEraseApplication.PerformClick())
            StringAssert.StartsWith("This will erase", ProgramHost.AnswerMessageBox(DialogResult.OK))
            Assert.IsTrue(WaitFor(Function() dlg.tbMessage.Text.Contains("Erase XAPP completed successfully"), 30), ProgramHost.Ui(Function() dlg.tbMessage.Text))
            ' The erase removes the whole xapp folder, not only the file.
            Assert.IsFalse(Directory.Exists(Path.Combine(storage, "xapp")))
        Finally
            WaitFor(Function() dlg.btnExit.Enabled, 30)
            ProgramHost.Ui(Sub() dlg.btnExit.PerformClick())
        End Try
    End Sub

    ' Ctrl+Alt+M with a wrong password leaves maintenance mode off
    ' and the CE 7XX Application Manager hidden.
    <Test>
    Public Sub WrongMaintenancePasswordKeepsSpecialFunctionsLocked()
        ' Calls Control.OnKeyDown on the main form through reflection with Ctrl+Alt+M, reaching
        ' the form's key handler without depending on focus.
        ProgramHost.Post(Sub() GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(ProgramHost.MainForm, New Object() {New KeyEventArgs(Keys.M Or Keys.Control Or Keys.Alt)}))
        Dim dlg As DialogMaintenancePassword = ProgramHost.WaitForForm(Of DialogMaintenancePassword)()
        dlg.Invoke(Sub()
                       dlg.tbPassword.Text = "not the password"
                       dlg.OK_Button.PerformClick()
                   End Sub)
        ' The box text must match exactly.
        Assert.AreEqual("Special Functions Disabled", ProgramHost.AnswerMessageBox(DialogResult.OK))
        Assert.IsFalse(QSPro7X_LD.My.MySettings.Default.MaintenanceMode)
        ' Available reflects the item's own setting whether or not its menu is open, unlike
        ' Visible.
        Assert.IsFalse(ProgramHost.Ui(Function() ProgramHost.MainForm.CE7XXApplicationManagerToolStripMenuItem.Available))
    End Sub

End Class
