Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports NUnit.Framework
Imports QSPro7X_LD

''' <summary>
''' The media library. Videos, images and music are added and removed through the
''' panels' own buttons and file picker, with small media files that ffmpeg makes.
''' </summary>
<TestFixture>
Public Class MediaLibraryTests
    ''' <summary>
    ''' Used both in the Setup dialog and by MakeMedia, so the tests need ffmpeg at this path.
    ''' </summary>
    Private Const FFMPEG As String = "/usr/bin/ffmpeg"
    Private media As String

    <OneTimeSetUp>
    Public Sub StartProgram()
        ProgramHost.Start()
        ' Each run gets its own folder, named with a GUID in "N" format (32 hex digits, no
        ' hyphens).
        media = Path.Combine(Path.GetTempPath(), "qsmedia-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(media)
        ' Main > Setup: the user points the program at ffmpeg.
        ProgramHost.Post(Sub() ProgramHost.MainForm.ToolStripMenuItem5.PerformClick())
        Dim setup = ProgramHost.WaitForForm(Of DialogSetup)()
        setup.Invoke(Sub()
                         setup.tbFFmpegPath.Text = FFMPEG
                         setup.OK_Button.PerformClick()
                     End Sub)
        ' Tests start only after PreviewManager.Instance() reports the same path; otherwise
        ' WaitUntil fails the setup after 60 s.
        WaitUntil(Function() PreviewManager.Instance().FFmpegPath = FFMPEG)
    End Sub

    ''' <summary>Makes a media file in the test folder with ffmpeg.</summary>
    Private Function MakeMedia(name As String, args As String) As String
        Dim target As String = Path.Combine(media, name)
        ' -nostdin stops ffmpeg reading the console, -y overwrites an existing target, and the
        ' target is quoted. For example, MakeVideo("lobby.mp4") runs ffmpeg -nostdin -loglevel
        ' error -y -f lavfi -i testsrc=... -c:v mpeg4 "<media>/lobby.mp4".
        Dim psi As New ProcessStartInfo(FFMPEG, String.Format("-nostdin -loglevel error -y {0} ""{1}""", args, target))
        psi.UseShellExecute = False
        Using p As Process = Process.Start(psi)
            p.WaitForExit()
        End Using
        ' ffmpeg's exit code is not read; only the output file's existence is checked.
        Assert.IsTrue(File.Exists(target), "ffmpeg made no " & name)
        Return target
    End Function

    Private Function MakeVideo(name As String) As String
        ' A 10-second 160x120 test pattern at 5 frames per second; AddVideos expects the library
        ' to record its duration as 10.
        Return MakeMedia(name, "-f lavfi -i testsrc=duration=10:size=160x120:rate=5 -c:v mpeg4")
    End Function

    ''' <summary>
    ''' Polls condition on the UI thread every 100 ms and fails the test with "timed out" after the
    ''' given seconds (60 by default).
    ''' </summary>
    Private Shared Sub WaitUntil(condition As Func(Of Boolean), Optional seconds As Integer = 60)
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until ProgramHost.Ui(condition)
            If Now > deadline Then Assert.Fail("timed out")
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>Shows a panel with its toolbar button, as the user does, and returns it.</summary>
    Private Shared Function ShowPanel(button As ToolStripButton) As UCVideoPanel
        Return ProgramHost.Ui(Function()
                                  button.PerformClick()
                                  ' Single throws unless exactly one UCVideoPanel in MainPanel is
                                  ' visible, so showing one panel must hide the others.
                                  Return ProgramHost.MainForm.MainPanel.Controls.OfType(Of UCVideoPanel).Single(Function(p) p.Visible)
                              End Function)
    End Function

    ''' <summary>Answers the open file dialog (Mono's own form) with these files.</summary>
    Private Shared Sub PickFiles(ParamArray files As String())
        ' A single 30-second deadline covers both waiting for the dialog to appear and waiting for
        ' it to close.
        Dim deadline As Date = Now.AddSeconds(30)
        Dim form As Form = Nothing
        Do While form Is Nothing
            If Now > deadline Then Assert.Fail("no file dialog was shown")
            Threading.Thread.Sleep(100)
            form = ProgramHost.OpenForms(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
        Loop
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        ' Reaches the same private FileDialog fields as the maintenance load test: the owner
        ' behind the form, then its name box and Open button.
        Dim dialog As Object = form.GetType().GetField("owner", flags).GetValue(form)
        Dim nameBox As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox)
        Dim openButton As Button = CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button)
        form.Invoke(Sub()
                        ' Each path is quoted and the paths are joined by spaces, for example
                        ' "a.mp4" "b.mp4", so names with spaces stay whole and several files go in
                        ' one entry.
                        nameBox.Text = String.Join(" ", files.Select(Function(f) """" & f & """"))
                        openButton.PerformClick()
                    End Sub)
        ' Returns once the dialog is hidden; the import may still be running.
        Do While form.Visible
            If Now > deadline Then Assert.Fail("the file dialog did not take the files")
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>Clicks the panel's add button and picks the files; returns once the batch is done.</summary>
    Private Shared Sub AddFiles(panel As UCVideoPanel, ParamArray files As String())
        ' Posted because the button opens the modal file dialog; callers that need the import
        ' finished then call WaitForBatch.
        ProgramHost.Post(Sub() panel.btnAddFiles.PerformClick())
        PickFiles(files)
    End Sub

    Private Shared Sub WaitForBatch()
        ' The batch counts as done when the main form is enabled again and no DialogSimpleProgress
        ' is visible.
        WaitUntil(Function() ProgramHost.MainForm.Enabled AndAlso Not ProgramHost.OpenForms(Of DialogSimpleProgress)().Any(Function(f) f.Visible))
    End Sub

    ''' <summary>The row as the database holds it now.</summary>
    Private Shared Function DbRow(table As TorriLix.ZENVAFENDataTable, name As String) As DataRow
        Dim err As String = ""
        ' Fill reloads the table from the database and writes any error into err, which becomes
        ' the assert message; Rows.Find returns Nothing when the name is absent.
        Assert.IsTrue(table.Fill(err), err)
        Return table.Table.Rows.Find(name)
    End Function

    Private Shared Function Db() As TorriLix.DBILocal
        ' Each call makes a new database object on the program's file, so checks read what was
        ' written rather than the program's in-memory tables.
        Return New TorriLix.DBILocal("Data Source=" & ProgramHost.DatabaseFile)
    End Function

    Private Shared Function PreviewFile(id As String) As String
        ' Thumbnails are files in a previews folder next to the database, named by their preview
        ' id.
        Return Path.Combine(Path.GetDirectoryName(ProgramHost.DatabaseFile), "previews", id)
    End Function

    ''' <summary>Selects the grid rows of these files, as a click (with Ctrl) does.</summary>
    Private Shared Sub SelectRows(grid As TorriLix.ZENVAFENDataGridView, ParamArray names As String())
        ProgramHost.Ui(Sub()
                           grid.DGV.ClearSelection()
                           For Each r As DataGridViewRow In grid.DGV.Rows
                               ' Rows are matched on the first cell's value.
                               If names.Contains(CStr(r.Cells(0).Value)) Then r.Selected = True
                           Next
                       End Sub)
    End Sub

    ' A batch with a name holding "&" is refused whole; the video then goes in with its size,
    ' length and a thumbnail, and adding it again asks before it is overwritten, also when its
    ' row has no preview id.
    <Test>
    Public Sub AddVideos()
        Dim video As String = MakeVideo("lobby.mp4")
        ' A valid copy of the video whose name contains "&"; since the whole batch is refused,
        ' even lobby.mp4 must stay out of the database.
        Dim bad As String = Path.Combine(media, "a&b.mp4")
        File.Copy(video, bad)
        Dim panel = ShowPanel(ProgramHost.MainForm.ToolStripBtnVideo)

        AddFiles(panel, video, bad)
        StringAssert.Contains("unsupported characters", ProgramHost.AnswerMessageBox(DialogResult.OK))
        Assert.IsNull(DbRow(New DTMedia(Db()), "lobby.mp4"))

        AddFiles(panel, video)
        WaitForBatch()
        Dim row As DataRow = DbRow(New DTMedia(Db()), "lobby.mp4")
        Assert.AreEqual(video, row(DTMedia.cIndex.file_path))
        Assert.AreEqual(New FileInfo(video).Length, row(DTMedia.cIndex.media_size))
        ' 10 matches the duration=10 given to testsrc.
        Assert.AreEqual(10, row(DTMedia.cIndex.duration))
        Dim firstPreview As String = CStr(row(DTMedia.cIndex.preview_id))
        StringAssert.StartsWith("pv", firstPreview)
        Assert.IsTrue(File.Exists(PreviewFile(firstPreview)))
        ' The program remembers the folder the video came from.
        Assert.AreEqual(media, QSPro7X_LD.My.MySettings.Default.LastFolder_Video)

        AddFiles(panel, video)
        ' Adding the same name again brings up the overwrite question; after Yes the row gets a
        ' new preview id that is different from the first.
        Dim ask = ProgramHost.WaitForForm(Of DialogAskOverwrite)()
        StringAssert.Contains("lobby.mp4 is already in table", ask.Invoke(Function() ask.tbMessage.Text))
        ask.Invoke(Sub() ask.btnYes.PerformClick())
        WaitForBatch()
        Dim secondPreview As String = CStr(DbRow(New DTMedia(Db()), "lobby.mp4")(DTMedia.cIndex.preview_id))
        Assert.AreNotEqual(firstPreview, secondPreview)
        Assert.IsTrue(File.Exists(PreviewFile(secondPreview)))

        ' a row without a preview id is overwritten too
        ProgramHost.Ui(Sub()
                           Dim t As DTMedia = ProgramHost.MainForm.DataManager.DataTableMedia
                           ' The preview id is cleared in the program's own table and written
                           ' back, so the next add finds a row with DBNull as its preview id.
                           t.Table.Rows.Find("lobby.mp4")(DTMedia.cIndex.preview_id) = DBNull.Value
                           Assert.IsTrue(t.ApplyChangesToDB(""))
                       End Sub)
        AddFiles(panel, video)
        ask = ProgramHost.WaitForForm(Of DialogAskOverwrite)()
        ask.Invoke(Sub() ask.btnYes.PerformClick())
        WaitForBatch()
        StringAssert.StartsWith("pv", CStr(DbRow(New DTMedia(Db()), "lobby.mp4")(DTMedia.cIndex.preview_id)))
    End Sub

    ' A double-click on the thumbnail opens the preview picker; a frame chosen from the
    ' generated ones becomes the video's thumbnail.
    <Test>
    Public Sub ChangeVideoThumbnail()
        Dim panel = ShowPanel(ProgramHost.MainForm.ToolStripBtnVideo)
        AddFiles(panel, MakeVideo("hall.mp4"))
        WaitForBatch()
        Dim before As String = CStr(DbRow(New DTMedia(Db()), "hall.mp4")(DTMedia.cIndex.preview_id))
        Dim grid As DGVVideos = ProgramHost.MainForm.DGVVideos
        SelectRows(grid, "hall.mp4")

        ProgramHost.Post(Sub()
                             Dim r As Integer = grid.DGV.SelectedRows(0).Index
                             Dim c As Integer = grid.DGV.Columns("previews").Index
                             ' OnCellMouseDoubleClick is called through reflection on the previews
                             ' column of the selected row, with a two-click left-button mouse
                             ' event at 5,5.
                             GetType(DataGridView).GetMethod("OnCellMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid.DGV,
                                 New Object() {New DataGridViewCellMouseEventArgs(c, r, 5, 5, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))})
                         End Sub)
        Dim dlg = ProgramHost.WaitForForm(Of DialogPreviewGenerate)()
        dlg.Invoke(Sub() dlg.btnGeneratePreviews.PerformClick())
        Dim frames = dlg.Invoke(Function() dlg.FlowLayoutPanel1.Controls.OfType(Of PictureBox).ToList())
        ' Generating produces five frames; the third one is clicked through OnClick before OK.
        Assert.AreEqual(5, frames.Count)
        dlg.Invoke(Sub()
                       GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frames(2), New Object() {EventArgs.Empty})
                       dlg.OK_Button.PerformClick()
                   End Sub)

        Dim after As String = CStr(DbRow(New DTMedia(Db()), "hall.mp4")(DTMedia.cIndex.preview_id))
        Assert.AreNotEqual(before, after)
        Assert.IsTrue(File.Exists(PreviewFile(after)))
    End Sub

    ' "Selected" takes the chosen video out of the library after the question; the file stays.
    <Test>
    Public Sub ClearSelectedVideos()
        Dim panel = ShowPanel(ProgramHost.MainForm.ToolStripBtnVideo)
        Dim gone As String = MakeVideo("gone.mp4")
        AddFiles(panel, gone, MakeVideo("kept.mp4"))
        WaitForBatch()
        SelectRows(ProgramHost.MainForm.DGVVideos, "gone.mp4")

        ProgramHost.Post(Sub() panel.btnClearSelected.PerformClick())
        StringAssert.Contains("The actual file on computer will not be deleted", ProgramHost.AnswerMessageBox(DialogResult.Yes))
        ' Waits for the program's in-memory table to drop the row, then checks the database and
        ' that the file on disk is still there.
        WaitUntil(Function() ProgramHost.MainForm.DataManager.DataTableMedia.Table.Rows.Find("gone.mp4") Is Nothing)
        Assert.IsNull(DbRow(New DTMedia(Db()), "gone.mp4"))
        Assert.IsNotNull(DbRow(New DTMedia(Db()), "kept.mp4"))
        Assert.IsTrue(File.Exists(gone))
    End Sub

    ' An image goes in with its size and an 80 pixel thumbnail.
    <Test>
    Public Sub ImagesAreAdded()
        Dim picture As String = MakeMedia("poster.png", "-f lavfi -i testsrc=size=320x240 -frames:v 1")
        AddFiles(ShowPanel(ProgramHost.MainForm.ToolStripBtnImages), picture)
        WaitForBatch()
        Dim row As DataRow = DbRow(New DTImages(Db()), "poster.png")
        Assert.AreEqual(New FileInfo(picture).Length, row(DTImages.cIndex.media_size))
        Using thumb As New Drawing.Bitmap(PreviewFile(CStr(row(DTImages.cIndex.preview_id))))
            ' The 320x240 picture gives an 80x60 thumbnail: the width is 80 and the 4:3 shape is
            ' kept.
            Assert.AreEqual(New Drawing.Size(80, 60), thumb.Size)
        End Using
    End Sub

    ' "Selected" takes the chosen image out of the library after the question.
    <Test>
    Public Sub ImagesAreClearedWhenSelected()
        Dim panel = ShowPanel(ProgramHost.MainForm.ToolStripBtnImages)
        AddFiles(panel, MakeMedia("old.png", "-f lavfi -i testsrc=size=64x48 -frames:v 1"))
        WaitForBatch()
        SelectRows(ProgramHost.MainForm.DGVImages, "old.png")
        ProgramHost.Post(Sub() panel.btnClearSelected.PerformClick())
        ProgramHost.AnswerMessageBox(DialogResult.Yes)
        WaitUntil(Function() ProgramHost.MainForm.DataManager.DataTableImages.Table.Rows.Find("old.png") Is Nothing)
        Assert.IsNull(DbRow(New DTImages(Db()), "old.png"))
    End Sub

    ' An mp3 goes in with its size and its length in seconds, and no thumbnail.
    <Test>
    Public Sub MusicIsAdded()
        Dim song As String = MakeMedia("song.mp3", "-f lavfi -i sine=duration=3 -c:a libmp3lame")
        AddFiles(ShowPanel(ProgramHost.MainForm.ToolStripBtnMusic), song)
        WaitForBatch()
        Dim row As DataRow = DbRow(New DTMusic(Db()), "song.mp3")
        Assert.AreEqual(New FileInfo(song).Length, row(DTMusic.cIndex.media_size))
        Assert.AreEqual(3, row(DTMusic.cIndex.duration))
        ' Music rows hold an empty string as preview id, not DBNull.
        Assert.AreEqual("", row(DTMusic.cIndex.preview_id))
    End Sub

    ' "All" empties the music library after the question.
    <Test>
    Public Sub MusicIsClearedWithAll()
        Dim panel = ShowPanel(ProgramHost.MainForm.ToolStripBtnMusic)
        AddFiles(panel, MakeMedia("tune.mp3", "-f lavfi -i sine=duration=2 -c:a libmp3lame"))
        WaitForBatch()
        ProgramHost.Post(Sub() panel.btnClearAll.PerformClick())
        StringAssert.Contains("delete all the files", ProgramHost.AnswerMessageBox(DialogResult.Yes))
        ' Waits for the in-memory table to empty, then reloads from the database to check that it
        ' is empty too.
        WaitUntil(Function() ProgramHost.MainForm.DataManager.DataTableMusic.Table.Rows.Count = 0)
        Dim err As String = ""
        Dim music As New DTMusic(Db())
        Assert.IsTrue(music.Fill(err), err)
        Assert.AreEqual(0, music.Table.Rows.Count)
    End Sub

End Class
