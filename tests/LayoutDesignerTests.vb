Imports NUnit.Framework
Imports LayoutDesigner

<TestFixture>
Public Class LayoutDesignerTests

    Private mDir As String

    <SetUp>
    Public Sub MakeFolder()
        mDir = FileIOUtils.MakeRandomTempDirectory()
    End Sub

    <TearDown>
    Public Sub DeleteFolder()
        IO.Directory.Delete(mDir, True)
    End Sub

    ''' <summary>
    ''' Writes a blank 8x8 PNG under mDir and returns its full path. Only a real image file is
    ''' needed for the layout to point at; its pixels are never checked.
    ''' </summary>
    Private Function MakeImage(ByVal name As String) As String
        Dim file As String = IO.Path.Combine(mDir, name)
        Using bmp As New System.Drawing.Bitmap(8, 8)
            bmp.Save(file, System.Drawing.Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ' A layout with a background image, an image zone and a video zone playing "main".
    Private Function MakeLayout() As LayoutLib.LayoutCanvas
        ' Builds a layout whose zones exactly fill the canvas width: the image zone covers x 0 to
        ' 400 and the video zone 400 + 1520 = 1920. Each image is written first, so the layout
        ' always points at files that exist.
        Dim lc As New LayoutLib.LayoutCanvas
        lc.CanvasWidth = 1920
        lc.CanvasHeight = 1080
        lc.BackgroundImage.FileName = MakeImage("bg.png")
        Dim image As New LayoutLib.LZImage With {.Name = "Logo", .LeftX = 0, .TopY = 0, .Width = 400, .Height = 300}
        image.ImageFile.FileName = MakeImage("logo.png")
        ' The publish and export tests expect "f9" in the output, not "main". This shows that the
        ' playlist named in the options replaces the zone's own playlist name.
        Dim video As New LayoutLib.LZVideoMP700 With {.Name = "Video", .LeftX = 400, .TopY = 0, .Width = 1520, .Height = 1080, .PlaylistName = "main"}
        lc.LayoutZones.Add(image)
        lc.LayoutZones.Add(video)
        Return lc
    End Function

    ' The designer's layout file, its source images then deleted: it must carry them itself.
    Private Function SaveLayout() As String
        Dim ldfile As String = IO.Path.Combine(mDir, "lobby.ld")
        Dim errmsg As String = ""
        ' WriteLayoutFile reports failure through its Boolean result and the ByRef errmsg. Passing
        ' errmsg as the assertion message makes a failed write show its reason.
        Assert.IsTrue(LayoutCanvasConversion.WriteLayoutFile(MakeLayout(), ldfile, errmsg), errmsg)
        ' The source images are deleted after the write. Any later step that still produces them
        ' must therefore be reading copies stored inside the .ld file.
        IO.File.Delete(IO.Path.Combine(mDir, "bg.png"))
        IO.File.Delete(IO.Path.Combine(mDir, "logo.png"))
        Return ldfile
    End Function

    ''' <summary>
    ''' layoutText is either a path to a layout file (the first and third tests) or the layout XML
    ''' itself (the second test). All three tests publish with the same name, playlist, folder and
    ''' type.
    ''' </summary>
    Private Function PublishLobby(ByVal layoutText As String, ByVal results As LayoutCanvasConversion.PublishResults, ByRef errmsg As String) As Boolean
        Dim options As New LayoutCanvasConversion.PublishOptionsLayout
        options.LayoutName = "Lobby Screen"
        options.PlaylistName = "f9"
        options.PublishFolder = IO.Path.Combine(mDir, "publish")
        options.PublishType = "MP7XX_SCHEDULE_FIX"
        Return LayoutCanvasConversion.PublishLayout(layoutText, options, results, errmsg)
    End Function

    <Test>
    Public Sub PublishedLayoutGivesWebsiteAndMediaList()
        Dim results As New LayoutCanvasConversion.PublishResults
        Dim errmsg As String = ""
        Assert.IsTrue(PublishLobby(SaveLayout(), results, errmsg), errmsg)

        ' The layout name "Lobby Screen" yields the page "Lobby_Screen.html", so the space becomes
        ' an underscore.
        Dim page As String = IO.Path.Combine(mDir, "publish", "Html", "Lobby_Screen.html")
        Assert.IsTrue(IO.File.Exists(page))
        StringAssert.Contains("f9", IO.File.ReadAllText(page))
        ' At this point logo.png no longer exists in mDir. A file named with "logo" in the Html
        ' folder can only come from the copy carried inside the layout file.
        Assert.IsTrue(IO.Directory.GetFiles(IO.Path.Combine(mDir, "publish", "Html")).Any(Function(f) IO.Path.GetFileName(f).Contains("logo")))
        ' No action of the layout plays media.
        Assert.IsEmpty(results.MediaItems)
    End Sub

    <Test>
    Public Sub InlineLayoutXmlIsPublished()
        ' Puts an XML declaration before the serialized canvas, so PublishLayout gets the layout
        ' text itself rather than a path. MakeLayout's images are still on disk here.
        Dim layoutXml As String = "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & MakeLayout().Serialize()
        Dim errmsg As String = ""
        Assert.IsTrue(PublishLobby(layoutXml, New LayoutCanvasConversion.PublishResults, errmsg), errmsg)
        Assert.IsTrue(IO.File.Exists(IO.Path.Combine(mDir, "publish", "Html", "Lobby_Screen.html")))
    End Sub

    <Test>
    Public Sub MissingLayoutFileFailsWithMessage()
        Dim errmsg As String = ""
        ' A path to a file that was never created must give False and a message, not an exception.
        Assert.IsFalse(PublishLobby(IO.Path.Combine(mDir, "missing.ld"), New LayoutCanvasConversion.PublishResults, errmsg))
        Assert.IsNotEmpty(errmsg)
    End Sub

    <Test>
    Public Sub ExportZipHoldsLayoutAndItsFiles()
        Dim eo As New Publish.PerformZENVAFEN2ExportFromLDParmeters
        eo.layoutName = "Lobby Screen"
        eo.playlistName = "f9"
        ' SaveLayout has already deleted bg.png and logo.png, so the zip can only get them from
        ' the .ld file.
        eo.ldfile = SaveLayout()
        Dim zipFile As String = IO.Path.Combine(mDir, "Lobby Screen.zip")
        Dim errmsg As String = ""
        Assert.IsTrue(Publish.PerformZENVAFEN2ExportFromLD(eo, zipFile, errmsg), errmsg)

        Dim unpacked As String = IO.Path.Combine(mDir, "unpacked")
        IO.Directory.CreateDirectory(unpacked)
        ' ReadLayoutFile also accepts the exported zip. It unpacks into the given folder and
        ' returns a canvas whose file names point into that folder.
        Dim lc As LayoutLib.LayoutCanvas = LayoutCanvasConversion.ReadLayoutFile(zipFile, unpacked, errmsg)
        Assert.IsNotNull(lc, errmsg)
        ' The background image ends up under an "images" subfolder of the unpack folder, and
        ' FileName is repointed to it.
        Assert.AreEqual(IO.Path.Combine(unpacked, "images", "bg.png"), lc.BackgroundImage.FileName)
        Assert.IsTrue(IO.File.Exists(IO.Path.Combine(unpacked, "images", "logo.png")))
        ' Index 1 is the video zone, the second zone added by MakeLayout. Its playlist "main" has
        ' been replaced by the export's playlistName.
        Assert.AreEqual("f9", CType(lc.LayoutZones(1), LayoutLib.LZVideoMP700).PlaylistName)
    End Sub
End Class
