Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports NUnit.Framework
Imports QSPro7X_LD

''' <summary>Settings, help, about, update check and exit.</summary>
<TestFixture>
Public Class SettingsHelpAndExitTests

    ''' <summary>
    ''' One shared program instance is started for the whole fixture; the exit test launches a
    ''' separate process instead, so this one keeps running.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub StartProgram()
        ProgramHost.Start()
    End Sub

    ' Main > Setup shows the saved values, and OK saves every one of them where the program
    ' reads it (the video mode too, which Load/Play sends to players).
    <Test>
    Public Sub SetupSavesEachSettingWhereTheProgramReadsIt()
        ' The six values are saved in a fixed order because the Finally block restores each one by
        ' its index in this array.
        Dim s = QSPro7X_LD.My.MySettings.Default
        Dim before = New Object() {s.httpServerPort, s.UseSendFile, s.VideoMode, s.AutoDetect, s.HTTPServerIP, s.UserFFmpegPath}
        Try
            ' The click is posted rather than run through Ui, so this thread can go on to
            ' WaitForForm while the menu handler shows the dialog.
            ProgramHost.Post(Sub() ProgramHost.MainForm.ToolStripMenuItem5.PerformClick())
            Dim dlg = ProgramHost.WaitForForm(Of DialogSetup)()
            Dim shownPort As String = Nothing
            ' On the UI thread, the displayed port is read before it is overwritten, and the
            ' fast-upload box is set to the opposite of the saved value so a change shows up
            ' whatever the starting value was.
            dlg.Invoke(Sub()
                           shownPort = dlg.txtPort.Text
                           dlg.txtPort.Text = "7901"
                           dlg.chkbFastUploading.Checked = Not s.UseSendFile
                           dlg.rbVideoModeFill.Checked = True
                           dlg.chkbAutoDetect.Checked = False
                           dlg.tbServerIP.Text = "127.0.0.9"
                           dlg.tbFFmpegPath.Text = "/usr/bin/ffmpeg"
                           dlg.OK_Button.PerformClick()
                       End Sub)
            ' The loader's UseSendFile may change only after OK returns, so this polls every 100
            ' ms for up to 10 seconds until it differs from the old value; if it never does, the
            ' loop ends at the deadline and the assertion below fails.
            Dim deadline As Date = Now.AddSeconds(10)
            Do While ProgramHost.Ui(Function() ProgramHost.MainForm.TNETLoader.UseSendFile = CBool(before(1))) AndAlso Now < deadline
                Threading.Thread.Sleep(100)
            Loop
            Assert.AreEqual(before(0), shownPort)
            Assert.AreEqual("7901", s.httpServerPort)
            Assert.AreEqual(Not CBool(before(1)), ProgramHost.Ui(Function() ProgramHost.MainForm.TNETLoader.UseSendFile))
            ' Choosing the Fill radio button is expected to store VideoMode 3.
            Assert.AreEqual(3, s.VideoMode)
            ' With auto-detect cleared, the main form must report that it is not using an
            ' automatic IP and must return the typed address as the user IP.
            Assert.IsFalse(ProgramHost.Ui(Function() ProgramHost.MainForm.IsAutoIP()))
            Assert.AreEqual("127.0.0.9", ProgramHost.Ui(Function() ProgramHost.MainForm.UserIP()))
            Assert.AreEqual("/usr/bin/ffmpeg", ProgramHost.Ui(Function() PreviewManager.Instance().FFmpegPath))
        Finally
            ' Restoring happens on the UI thread even when an assertion has failed. The loader's
            ' flag is set directly alongside the setting, and the FFmpeg path goes through
            ' Main.SetFFmpegPath and is then copied from Main.FFmpegPath, so the preview manager
            ' and Main agree again.
            ProgramHost.Ui(Sub()
                               s.httpServerPort = CStr(before(0))
                               s.UseSendFile = CBool(before(1))
                               ProgramHost.MainForm.TNETLoader.UseSendFile = s.UseSendFile
                               s.VideoMode = CInt(before(2))
                               s.AutoDetect = CBool(before(3))
                               s.HTTPServerIP = CStr(before(4))
                               Main.SetFFmpegPath(CStr(before(5)))
                               PreviewManager.Instance().FFmpegPath = Main.FFmpegPath()
                           End Sub)
        End Try
    End Sub

    ' Help > Help opens the help window on the help's start page, and a dialog's Help button
    ' opens its page at its section.
    <Test>
    Public Sub HelpOpensThePageAndSection()
        ProgramHost.Post(Sub() ProgramHost.MainForm.HelpToolStripMenuItem.PerformClick())
        ' The start page must be an existing local file, and its path must end with the site's
        ' index page.
        Dim start As Uri = HelpWindowUri(ProgramHost.WaitForForm(Of DialogWebHelp)())
        Assert.IsTrue(File.Exists(start.LocalPath), start.ToString())
        StringAssert.EndsWith("/HelpFiles/site/index.html", start.AbsolutePath)

        ' As DialogBasicControls' Help button calls it.
        Dim shown = ProgramHost.OpenForms(Of DialogWebHelp)()
        ProgramHost.Ui(Sub() HelpManager.ShowHelp(Path.Combine("tools", "index.html#basic-controls")))
        Dim section As Uri = HelpWindowUri(ProgramHost.OpenForms(Of DialogWebHelp)().Except(shown).Single())
        Assert.AreEqual("#basic-controls", section.Fragment)
        ' The fragment is only useful if the page really has an element with that id, so the
        ' file's text is searched for it.
        Assert.IsTrue(File.ReadAllText(section.LocalPath).Contains("id=""basic-controls"""), section.ToString())
        ' Every help window is closed, including the first one, so later tests start with none
        ' open.
        ProgramHost.Ui(Sub()
                           For Each f In ProgramHost.OpenForms(Of DialogWebHelp)()
                               f.Close()
                           Next
                       End Sub)
    End Sub

    ''' <summary>The address the help window gives its browser (Mono's browser has no engine to keep it).</summary>
    Private Shared Function HelpWindowUri(dlg As DialogWebHelp) As Uri
        ' This reads the private instance field startFile by reflection; if the field is renamed,
        ' GetField returns Nothing and the call throws.
        Return New Uri(CStr(GetType(DialogWebHelp).GetField("startFile", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(dlg)))
    End Function

    ' Help > About shows the program's name and version, and OK closes it.
    <Test>
    Public Sub AboutShowsNameAndVersion()
        ProgramHost.Post(Sub() ProgramHost.MainForm.AboutZENVAFENLiteToolStripMenuItem.PerformClick())
        Dim box = ProgramHost.WaitForForm(Of AboutBox1)()
        ' All three texts are read in one UI call, before OK closes the box.
        Dim texts = ProgramHost.Ui(Function() New String() {box.Text, box.LabelProductName.Text, box.LabelVersion.Text})
        box.Invoke(Sub() box.OKButton.PerformClick())
        ' The expected version is the full four-part assembly version of the program, prefixed
        ' with "Version ".
        Assert.AreEqual(New String() {"About QSPro7X LD", "QSPro7X LD", "Version " & GetType(Main).Assembly.GetName().Version.ToString()}, texts)
        Assert.IsFalse(ProgramHost.Ui(Function() box.Visible))
    End Sub

    ' Help > Check For Updates asks the update address and shows the update it offers.
    <Test>
    Public Sub CheckForUpdatesShowsTheOfferedUpdate()
        ProgramHost.Post(Sub() ProgramHost.MainForm.CheckForUpdatesToolStripMenuItem.PerformClick())
        Dim dlg = ProgramHost.WaitForForm(Of DialogCheckForUpdates)()
        Dim deadline As Date = Now.AddSeconds(30)
        ' The dialog fills lblVersion only once the check answers, so this polls every 100 ms for
        ' up to 30 seconds; the four shown values are then compared together.
        Do While ProgramHost.Ui(Function() dlg.lblVersion.Text = "") AndAlso Now < deadline
            Threading.Thread.Sleep(100)
        Loop
        Dim shown = ProgramHost.Ui(Function() New Object() {dlg.lblStatus.Text, dlg.lblVersion.Text, dlg.tbDescription.Text, dlg.llInstaller.Visible})
        dlg.Invoke(Sub() dlg.btnClose.PerformClick())
        Assert.AreEqual(New Object() {"An update is available.", "9.0.0.0", "Update for qspro7X", True}, shown)
    End Sub

    ' Closing the window (as a window manager asks it to) hides it, saves its size, place,
    ' state and splitter, and the program ends once its loader has stopped. A program of its own
    ' is closed here, under a home of its own, since the shared one must keep running.
    <Test>
    Public Sub ClosingTheWindowSavesItsStateAndEnds()
        ' A fresh directory with a unique name under temp ensures the child process sees only the
        ' settings written here.
        Dim home As String = Path.Combine(Path.GetTempPath(), "qsexit-" & Guid.NewGuid().ToString("N"))
        Dim exe As String = GetType(Main).Assembly.Location
        ' Mono keeps user settings under the company and a hash of the program's location.
        Dim hash As String = BitConverter.ToString(Security.Cryptography.SHA1.Create().ComputeHash(Text.Encoding.UTF8.GetBytes("file://" & exe))).Replace("-", "").ToLower()
        ' The path sits under the XDG_DATA_HOME given to the child below, inside the company
        ' folder and a folder named from the executable name and the hash.
        Dim config As String = Path.Combine(home, ".local", "share", "MediaVendor", "QSPro7XLD.exe_Url_" & hash, "user.config")
        Directory.CreateDirectory(Path.GetDirectoryName(config))
        ' A window saved while minimized reopens as Normal, and its place and splitter come back.
        Dim values As New Dictionary(Of String, String) From {{"ShouldUpgrade", "False"}, {"ScanOnStartup", "False"}, {"bCheckForUpdates", "False"},
            {"MyState", "Minimized"}, {"MySize", "800, 600"}, {"MyLoc", "30, 40"}, {"MySplitterDistance", "250"}}
        ' Each name/value pair becomes a setting element serialized as String, and these are
        ' joined into the user settings section written next.
        Dim settings As String = String.Join("", values.Select(Function(v) String.Format("<setting name=""{0}"" serializeAs=""String""><value>{1}</value></setting>", v.Key, v.Value)))
        File.WriteAllText(config, "<?xml version=""1.0"" encoding=""utf-8""?><configuration><configSections><sectionGroup name=""userSettings"" type=""System.Configuration.UserSettingsGroup, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089""><section name=""QSPro7X_LD.My.MySettings"" type=""System.Configuration.ClientSettingsSection, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089"" requirePermission=""false"" /></sectionGroup></configSections><userSettings><QSPro7X_LD.My.MySettings>" & settings & "</QSPro7X_LD.My.MySettings></userSettings></configuration>")

        ' The new process gets the same title as the shared host's window, so windows that already
        ' have that title are recorded now and the child's window is later found by difference.
        Dim title As String = ProgramHost.Ui(Function() ProgramHost.MainForm.Text)
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim others As List(Of IntPtr) = TopWindows(display, title)
        ' The path is quoted so that spaces in it survive; UseShellExecute must be False for
        ' EnvironmentVariables to apply to the child.
        Dim psi As New ProcessStartInfo("mono", """" & exe & """")
        psi.UseShellExecute = False
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(home, ".config")
        psi.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(home, ".local", "share")
        Using p As Process = Process.Start(psi)
            Try
                Dim window As IntPtr = IntPtr.Zero
                Dim deadline As Date = Now.AddSeconds(60)
                ' The list of windows is polled every half second for up to 60 seconds until a
                ' window with the title appears that was not there before.
                Do While window = IntPtr.Zero AndAlso Now < deadline
                    Threading.Thread.Sleep(500)
                    window = TopWindows(display, title).Except(others).FirstOrDefault()
                Loop
                Assert.AreNotEqual(IntPtr.Zero, window, "the program's window did not show")
                Threading.Thread.Sleep(2000)
                ' The window manager's close: WM_PROTOCOLS with WM_DELETE_WINDOW.
                Dim ev As IntPtr = Marshal.AllocHGlobal(192)
                For i = 0 To 191 Step 8
                    Marshal.WriteInt64(ev, i, 0)
                Next
                ' Following the 64-bit XClientMessageEvent layout: type ClientMessage at 0, window
                ' at 32, message type at 40, format 32 at 48, and the first data long at 56.
                Marshal.WriteInt32(ev, 0, 33)
                Marshal.WriteInt64(ev, 32, window.ToInt64())
                Marshal.WriteInt64(ev, 40, XInternAtom(display, "WM_PROTOCOLS", False).ToInt64())
                Marshal.WriteInt32(ev, 48, 32)
                Marshal.WriteInt64(ev, 56, XInternAtom(display, "WM_DELETE_WINDOW", False).ToInt64())
                ' With an empty event mask, Xlib delivers the event to the client that created the
                ' window, which here is the child program.
                XSendEvent(display, window, False, IntPtr.Zero, ev)
                ' The flush sends the request to the server before the buffer is freed and before
                ' the test waits for the process to end.
                XFlush(display)
                Marshal.FreeHGlobal(ev)
                Assert.IsTrue(p.WaitForExit(60000), "the program did not end")
            Finally
                XCloseDisplay(display)
                ' A child that did not end is killed, so a failed run leaves no stray process
                ' behind.
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
        ' The same user.config is read back after exit, and each setting name is mapped to its
        ' saved value.
        Dim saved = XDocument.Load(config).Descendants("setting").ToDictionary(Function(x) x.@name, Function(x) x.<value>.Value)
        ' A window saved while Minimized must come back as Normal, while size, location and
        ' splitter distance keep the values written before launch.
        Assert.AreEqual(New String() {"Normal", "800, 600", "30, 40", "250"}, {saved("MyState"), saved("MySize"), saved("MyLoc"), saved("MySplitterDistance")})
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (display As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11.so.6" (display As IntPtr, w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11.so.6" (display As IntPtr, w As IntPtr, ByRef name As IntPtr) As Integer
    Private Declare Function XInternAtom Lib "libX11.so.6" (display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (display As IntPtr, w As IntPtr, propagate As Boolean, mask As IntPtr, ev As IntPtr) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (display As IntPtr) As Integer

    ''' <summary>The top-level windows of the display with the given title.</summary>
    Private Shared Function TopWindows(display As IntPtr, title As String) As List(Of IntPtr)
        Dim root, parent, children As IntPtr
        Dim count As Integer
        Dim found As New List(Of IntPtr)
        ' XQueryTree lists only the root window's direct children, so only top-level windows are
        ' searched.
        XQueryTree(display, XDefaultRootWindow(display), root, parent, children, count)
        For i = 0 To count - 1
            ' The children result is an array of window ids, each as wide as a pointer, read one
            ' by one.
            Dim w As IntPtr = Marshal.ReadIntPtr(children, i * IntPtr.Size)
            Dim name As IntPtr
            ' XFetchName returns nonzero only when the window has a name, so unnamed windows are
            ' skipped before the ANSI comparison.
            If XFetchName(display, w, name) <> 0 AndAlso Marshal.PtrToStringAnsi(name) = title Then found.Add(w)
        Next
        Return found
    End Function

End Class
