Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports NUnit.Framework
Imports QSPro7X_LD

''' <summary>
''' Starts 002 once in this test process as its users start it: its own entry point (My.Application,
''' whose main form is the default instance of Main) on an STA thread, with its user data under a
''' temporary home, the start-up player search off and the update check pointed at a local stand-in (stubs/UpdateServer).
''' The program's default form instances belong to its UI thread, so tests reach them through Ui.
''' </summary>
Public NotInheritable Class ProgramHost
    Public Shared MainForm As Main
    Public Shared Home As String
    Public Shared UpdateMessage As String

    ''' <summary>The database file the program opens (Main.vb builds the same path).</summary>
    Public Shared ReadOnly Property DatabaseFile As String
        Get
            Return Path.Combine(Path.GetDirectoryName(Application.UserAppDataPath), "qsp7XLD.vdb3")
        End Get
    End Property

    ''' <summary>Starts the program unless it runs already.</summary>
    Public Shared Sub Start()
        If MainForm IsNot Nothing Then Return
        Home = Path.Combine(Path.GetTempPath(), "qshome-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Home)
        Environment.SetEnvironmentVariable("HOME", Home)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Home, ".config"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Home, ".local", "share"))

        ' The program reads Img, HelpFiles and the MIB folders beside its start path, which here is
        ' the test runner's folder.
        Dim programDir As String = Path.GetDirectoryName(GetType(Main).Assembly.Location)
        If Not String.Equals(programDir, Application.StartupPath) Then
            For Each folder In New String() {"Img", "HelpFiles", "MIB700", "MIB800"}
                CopyFolder(Path.Combine(programDir, folder), Path.Combine(Application.StartupPath, folder))
            Next
        End If

        Dim port As Integer = New Random().Next(20000, 40000)
        StartStandIn("UpdateServer", String.Format("http://127.0.0.1:{0}/sw/update/ 9.0.0.0", port))
        ' Mono saves a setting that was never read as empty, and reads it back so: read them all first.
        For Each p As Configuration.SettingsProperty In QSPro7X_LD.My.MySettings.Default.Properties
            Dim value As Object = QSPro7X_LD.My.MySettings.Default(p.Name)
        Next
        With QSPro7X_LD.My.MySettings.Default
            ' Not the first start of this build: Mono's settings upgrade would blank every setting.
            .ShouldUpgrade = False
            .ScanOnStartup = False
            .bCheckForUpdates = True
            .UpdateAddress = String.Format("http://127.0.0.1:{0}/sw/update", port)
        End With
        PrepareOlderData()

        Dim t As New Thread(Sub() GetType(Main).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}}))
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        Dim deadline As Date = Now.AddSeconds(90)
        Do While Now < deadline
            Dim f As Main = OpenForms(Of Main)().FirstOrDefault()
            If f IsNot Nothing AndAlso f.IsHandleCreated AndAlso f.Visible AndAlso f.DataManager IsNot Nothing Then
                MainForm = f
                Exit Do
            End If
            Thread.Sleep(200)
        Loop
        If MainForm Is Nothing Then Throw New TimeoutException("the program's main form did not load")
        ' The start-up update check finds the stand-in's update and asks whether to show it.
        UpdateMessage = AnswerMessageBox(DialogResult.Cancel)
    End Sub

    Public Const OLD_SCHEDULE As String = "old schedule"
    Public Const KEPT_PREVIEW As String = "pvkept.jpg"
    Public Const ORPHAN_PREVIEW As String = "pvorphan.jpg"

    ''' <summary>
    ''' The start finds the database of an older version: a schedule in the old table and a video
    ''' whose preview lies in the preview folder beside one that nothing uses.
    ''' </summary>
    Private Shared Sub PrepareOlderData()
        Directory.CreateDirectory(Path.GetDirectoryName(DatabaseFile))
        If Not DatabaseManager.CreateQSDB(DatabaseFile).Success Then Throw New Exception("database not created")
        Dim idb As New TorriLix.DBILocal("Data Source=" & DatabaseFile)
        Dim err As String = ""
        Dim old As New DTScheduleInfo(idb)
        old.Fill(err)
        Dim project As New WebLoaderProject()
        project.default_pl = "<none>"
        project.schedules.Add(New WLPSchedule With {.playlist_name = "pl1", .start_time = New Date(2026, 1, 5, 8, 0, 0)})
        Dim dr As DataRow = old.Table.NewRow()
        dr(DTScheduleInfo.cIndex.schedule_name) = OLD_SCHEDULE
        dr(DTScheduleInfo.cIndex.description) = ""
        dr(DTScheduleInfo.cIndex.schedule_data) = project.Serialize()
        old.Table.Rows.Add(dr)
        If Not old.ApplyChangesToDB(err) Then Throw New Exception(err)

        Dim previews As String = Path.Combine(Path.GetDirectoryName(DatabaseFile), "previews")
        Directory.CreateDirectory(previews)
        For Each name In New String() {KEPT_PREVIEW, ORPHAN_PREVIEW}
            Using bmp As New Drawing.Bitmap(8, 8)
                bmp.Save(Path.Combine(previews, name), Drawing.Imaging.ImageFormat.Jpeg)
            End Using
        Next
        Dim media As New DTMedia(idb)
        media.Fill(err)
        Dim mr As DataRow = media.Table.NewRow()
        For Each c As DataColumn In media.Table.Columns
            If c.DataType Is GetType(String) Then mr(c) = ""
        Next
        mr(DTMedia.cIndex.file_name) = "clip.mp4"
        mr(DTMedia.cIndex.file_path) = "/tmp/clip.mp4"
        mr(DTMedia.cIndex.use_system_server) = "N"c
        mr(DTMedia.cIndex.preview_enable) = "Y"c
        mr(DTMedia.cIndex.media_size) = 0
        mr(DTMedia.cIndex.duration) = 0
        mr(DTMedia.cIndex.preview_id) = KEPT_PREVIEW
        media.Table.Rows.Add(mr)
        If Not media.ApplyChangesToDB(err) Then Throw New Exception(err)
    End Sub

    Private Shared ReadOnly standIns As New List(Of Process)

    ''' <summary>
    ''' Starts a player stand-in on a loopback address (the tests run in a network namespace of their
    ''' own) with a fresh storage folder, and returns that folder; it stops when the test run ends.
    ''' </summary>
    Public Shared Function StartPlayer(address As String, Optional model As String = "") As String
        Dim storage As String = Path.Combine(Path.GetTempPath(), "qsplayer-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(storage)
        StartStandIn("PlayerStandIn", String.Format("{0} ""{1}"" {2}", address, storage, model))
        Return storage
    End Function

    ''' <summary>Starts a stand-in program of stubs/ and waits for the line it prints once it answers.</summary>
    Private Shared Sub StartStandIn(name As String, args As String)
        Dim exe As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "stubs", name, "bin", "Debug", name & ".exe"))
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" {1}", exe, args))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Dim p As Process = Process.Start(psi)
        SyncLock standIns
            standIns.Add(p)
        End SyncLock
        Dim ready = p.StandardOutput.ReadLineAsync()
        If Not ready.Wait(30000) OrElse ready.Result Is Nothing Then Throw New TimeoutException(name & " did not start: " & args)
    End Sub

    Public Shared Sub StopStandIns()
        SyncLock standIns
            For Each p In standIns
                Try
                    p.Kill()
                Catch ex As Exception
                End Try
            Next
            standIns.Clear()
        End SyncLock
    End Sub

    Private Shared Sub CopyFolder(src As String, dest As String)
        If Not Directory.Exists(src) Then Return
        For Each f In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
            Dim target As String = Path.Combine(dest, f.Substring(src.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            If Not File.Exists(target) Then File.Copy(f, target)
        Next
    End Sub

    Public Shared Function OpenForms(Of T As Form)() As List(Of T)
        Dim found As New List(Of T)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf f Is T Then found.Add(DirectCast(f, T))
        Next
        Return found
    End Function

    ''' <summary>Runs code on the program's UI thread and returns its result.</summary>
    Public Shared Function Ui(Of T)(f As Func(Of T)) As T
        Return CType(MainForm.Invoke(f), T)
    End Function

    Public Shared Sub Ui(a As Action)
        MainForm.Invoke(a)
    End Sub

    ''' <summary>Starts code on the UI thread without waiting, for code that opens a modal dialog.</summary>
    Public Shared Sub Post(a As Action)
        MainForm.BeginInvoke(a)
    End Sub

    ''' <summary>Waits until a form of type T is shown and returns it.</summary>
    Public Shared Function WaitForForm(Of T As Form)(Optional seconds As Integer = 30) As T
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do While Now < deadline
            Dim f As T = OpenForms(Of T)().FirstOrDefault(Function(x) x.Visible)
            If f IsNot Nothing Then Return f
            Thread.Sleep(100)
        Loop
        Throw New TimeoutException("no " & GetType(T).Name & " was shown; open: " & String.Join(", ", OpenForms(Of Form)().Where(Function(x) x.Visible).Select(Function(x) x.GetType().Name & " " & x.Text)))
    End Function

    ''' <summary>
    ''' Waits for a message box (Mono shows one as a form of its own), closes it with the given
    ''' answer and returns its text.
    ''' </summary>
    Public Shared Function AnswerMessageBox(answer As DialogResult, Optional seconds As Integer = 30) As String
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do While Now < deadline
            Dim box As Form = OpenForms(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso x.Visible)
            If box IsNot Nothing Then
                Dim text As String = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box))
                box.Invoke(Sub() box.DialogResult = answer)
                Return text
            End If
            Thread.Sleep(100)
        Loop
        Throw New TimeoutException("no message box was shown; open: " & String.Join(", ", OpenForms(Of Form)().Select(Function(x) x.GetType().Name & "/" & x.Text)))
    End Function

    ''' <summary>Closes a dialog with the given result, on its own thread.</summary>
    Public Shared Sub CloseDialog(f As Form, result As DialogResult)
        f.Invoke(Sub() f.DialogResult = result)
    End Sub
End Class

''' <summary>Stops the stand-ins that tests started, once every test has run.</summary>
<SetUpFixture>
Public Class ProgramHostTeardown
    <OneTimeTearDown>
    Public Sub StopStandIns()
        ProgramHost.StopStandIns()
    End Sub
End Class
