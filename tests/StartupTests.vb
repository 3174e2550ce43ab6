Imports System.IO
Imports System.Windows.Forms
Imports NUnit.Framework
Imports QSPro7X_LD

''' <summary>
''' Every test but the first relies on the program state made ready once by StartProgram; the first
''' test launches its own separate process instead.
''' </summary>
<TestFixture>
Public Class StartupTests

    <OneTimeSetUp>
    Public Sub StartProgram()
        ' Runs once before any test of the fixture, so MainForm, DatabaseFile, the preview names,
        ' OLD_SCHEDULE and UpdateMessage read by the later tests come from this single start.
        ProgramHost.Start()
    End Sub

    ''' <summary>
    ''' Opens the database at db and returns the TABLE_NAME of each row of its TABLES schema; Using
    ''' closes the connection even when the read throws, and any exception goes to the caller.
    ''' </summary>
    Private Shared Function TableNames(db As String) As List(Of String)
        Dim names As New List(Of String)
        Using conn As New VistaDB.Provider.VistaDBConnection("Data Source=" & db)
            conn.Open()
            For Each r As DataRow In conn.GetSchema("TABLES").Rows
                names.Add(CStr(r("TABLE_NAME")))
            Next
        End Using
        Return names
    End Function

    ' A first start on an empty home creates the database with every table, before anything
    ' else of the start needs the user.
    <Test>
    Public Sub FirstStartCreatesTheDatabaseWithEveryTable()
        ' A GUID in "N" format (32 hex digits, no dashes) gives an empty home that no earlier run
        ' can have filled.
        Dim home As String = Path.Combine(Path.GetTempPath(), "qsfirst-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(home)
        ' The program's own assembly runs under mono as a child process, and its path is quoted so
        ' spaces survive argument splitting; UseShellExecute must be False for
        ' EnvironmentVariables to take effect.
        Dim psi As New ProcessStartInfo("mono", """" & GetType(Main).Assembly.Location & """")
        psi.UseShellExecute = False
        ' Pointing HOME and both XDG folders into the empty home makes the program see a first
        ' start, and keeps its files under the folder searched below.
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(home, ".config")
        psi.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(home, ".local", "share")
        Dim expected As String() = {"tbl_button_configs", "tbl_channel_info", "tbl_download_log", "tbl_group_info", "tbl_groups", "tbl_images", "tbl_media", "tbl_music", "tbl_player_info", "tbl_player_log", "tbl_playlist_info", "tbl_schedule_info", "tbl_schedules", "tbl_schedules2", "tbl_sys_config", "tbl_template"}
        Dim found As New List(Of String)
        Using p As Process = Process.Start(psi)
            Try
                Dim deadline As Date = Now.AddSeconds(60)
                ' Polls every half second for up to 60 seconds and ends early once found has at
                ' least as many names as the sixteen expected; the subset check after the loop is
                ' what decides.
                Do While Now < deadline AndAlso found.Count < expected.Length
                    Threading.Thread.Sleep(500)
                    ' The database may be created at any depth under the home, so every directory
                    ' is searched; FirstOrDefault gives Nothing until the file exists.
                    Dim db = Directory.GetFiles(home, "qsp7XLD.vdb3", SearchOption.AllDirectories).FirstOrDefault()
                    If db IsNot Nothing Then
                        Try
                            ' While the file is still being written the read can throw; the error
                            ' is dropped, found keeps its last list and the next pass tries again.
                            found = TableNames(db)
                        Catch ex As Exception
                        End Try
                    End If
                Loop
            Finally
                ' Kill sits in Finally so the child process is ended whether the loop finished,
                ' timed out or threw.
                p.Kill()
            End Try
        End Using
        ' Extra tables in the file are allowed; only an expected name that is missing fails the
        ' test.
        CollectionAssert.IsSubsetOf(expected, found)
    End Sub

    ' The older version's schedule is moved into the new table and leaves the old one.
    <Test>
    Public Sub OldSchedulesAreConverted()
        Dim names = ProgramHost.Ui(Function() ProgramHost.MainForm.DataManager.DataTableScheduleInfo2.Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(DTScheduleInfo2.cIndex.schedule_name))).ToList())
        Assert.Contains(ProgramHost.OLD_SCHEDULE, names)
        ' The old row is matched on column 0, while the names above are read through the
        ' schedule_name index; First throws if no row matches.
        Dim converted = ProgramHost.Ui(Function() WebLoaderProject2.DeSerialize(CStr(ProgramHost.MainForm.DataManager.DataTableScheduleInfo2.Table.Rows.Cast(Of DataRow).First(Function(r) CStr(r(0)) = ProgramHost.OLD_SCHEDULE)(DTScheduleInfo2.cIndex.schedule_data))))
        Assert.AreEqual("pl1", converted.schedules(0).playlist_name)
        ' An empty old table shows the rows were moved rather than copied.
        Assert.AreEqual(0, ProgramHost.Ui(Function() ProgramHost.MainForm.DataManager.DataTableScheduleInfo.Table.Rows.Count))
    End Sub

    ' Previews that the library uses stay; the ones nothing uses are cleaned away.
    <Test>
    Public Sub MediaPreviewsAreKeptAndOrphansRemoved()
        Dim previews As String = Path.Combine(Path.GetDirectoryName(ProgramHost.DatabaseFile), "previews")
        Assert.IsTrue(File.Exists(Path.Combine(previews, ProgramHost.KEPT_PREVIEW)))
        Assert.IsFalse(File.Exists(Path.Combine(previews, ProgramHost.ORPHAN_PREVIEW)))
    End Sub

    ' The start-up check asks the update address for this version and offers the newer one.
    <Test>
    Public Sub UpdateCheckReportsAnAvailableUpdate()
        StringAssert.StartsWith("Update available!", ProgramHost.UpdateMessage)
    End Sub

    ' Every form and panel of the program builds with its resources.
    <Test>
    Public Sub EveryFormAndPanelOpens()
        Dim failures As New List(Of String)
        For Each t As Type In GetType(Main).Assembly.GetTypes()
            ' Only concrete Form or UserControl types are tried; a type without a public
            ' parameterless constructor is skipped because Activator.CreateInstance could not
            ' build it.
            If t.IsAbstract OrElse Not (GetType(Form).IsAssignableFrom(t) OrElse GetType(UserControl).IsAssignableFrom(t)) Then Continue For
            If t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
            Dim err As String = ProgramHost.Ui(Function()
                                                   Try
                                                       ' The control is disposed right after construction,
                                                       ' so only building it and loading its resources is
                                                       ' checked; Activator wraps a constructor's
                                                       ' exception, hence InnerException is preferred for
                                                       ' the message.
                                                       Using c As Control = CType(Activator.CreateInstance(t), Control)
                                                       End Using
                                                       Return Nothing
                                                   Catch ex As Exception
                                                       Return t.Name & ": " & If(ex.InnerException, ex).Message
                                                   End Try
                                               End Function)
            ' Failures are collected instead of stopping at the first one, so a single run names
            ' every broken type, one per line in the assert message.
            If err IsNot Nothing Then failures.Add(err)
        Next
        Assert.IsEmpty(failures, String.Join(vbLf, failures))
    End Sub

End Class
