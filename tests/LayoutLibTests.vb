Imports System.Drawing
Imports NUnit.Framework
Imports LayoutLib

<TestFixture>
Public Class LayoutLibTests

    ''' <summary>
    ''' Finds every concrete subclass of LayoutZone in LayoutZone's assembly. Sorting by name keeps
    ''' the order fixed from run to run, so the round trip can compare zones by position.
    ''' </summary>
    Private Shared Function ZoneKinds() As List(Of Type)
        Return GetType(LayoutZone).Assembly.GetTypes().Where(Function(t) t.IsSubclassOf(GetType(LayoutZone)) AndAlso Not t.IsAbstract).OrderBy(Function(t) t.Name).ToList()
    End Function

    ' A layout as the designer saves it and 002 reads it back (Serialize / DeSerialize without
    ' extra types): every zone kind keeps its kind, place, size and colours, and a button keeps
    ' its click actions.
    <Test>
    Public Sub CanvasWithEveryZoneKindSavesAndLoadsBack()
        ' Alpha 255 with red, green and blue 1, 2 and 3 is what makes the later "#010203" check
        ' exact.
        Dim lc As New LayoutCanvas With {.CanvasName = "all", .BackgroundColor = New LayoutColor(Color.FromArgb(255, 1, 2, 3))}
        Dim i As Integer = 0
        For Each t As Type In ZoneKinds()
            ' Activator.CreateInstance needs every zone kind to have a public parameterless
            ' constructor.
            Dim z As LayoutZone = CType(Activator.CreateInstance(t), LayoutZone)
            z.Name = "zone " & i
            ' Geometry and colours are derived from i so that every zone differs. A lost or
            ' reordered zone then fails the comparison. For example, zone 3 gets left 30, top 16,
            ' width 103, height 53, background (128, 3, 6, 9) and foreground (255, 247, 0, 3).
            z.LeftX = 10 * i
            z.TopY = 5 * i + 1
            z.Width = 100 + i
            z.Height = 50 + i
            ' The background has alpha 128 and is later compared with ToArgb. The half-transparent
            ' alpha must therefore survive the round trip, not just the colour channels.
            z.BackgroundColor = New LayoutColor(Color.FromArgb(128, i, 2 * i, 3 * i))
            z.ForegroundColor = New LayoutColor(Color.FromArgb(255, 250 - i, 0, i))
            lc.LayoutZones.Add(z)
            i += 1
        Next
        ' Pins the number of concrete zone kinds at 30; adding or removing a kind changes it. With
        ' i at most 29, 3 * i stays within a colour byte (87).
        Assert.AreEqual(30, lc.LayoutZones.Count)
        ' Single() fails unless exactly one zone is an LZButton or derives from it.
        Dim btn = lc.LayoutZones.OfType(Of LZButton)().Single()
        ' Two different action types are added, so reloading must restore the concrete type of
        ' each action, not just the list's length.
        btn.ActionList.Add(New LCAGoTo With {.Url = "next.html"})
        btn.ActionList.Add(New LCAZoneSetChange With {.ShowZoneSets = New List(Of String) From {"setA"}})

        Dim back As LayoutCanvas = LayoutCanvas.DeSerialize(lc.Serialize())

        Assert.IsNotNull(back)
        Assert.AreEqual("#010203", back.BackgroundColor.ToHTMLHex())
        Assert.AreEqual(lc.LayoutZones.Count, back.LayoutZones.Count)
        For n As Integer = 0 To lc.LayoutZones.Count - 1
            ' Zones are compared index by index, so Serialize and DeSerialize must keep the zone
            ' order.
            Dim a As LayoutZone = lc.LayoutZones(n), b As LayoutZone = back.LayoutZones(n)
            Assert.AreEqual(a.GetType(), b.GetType())
            ' Comparing two string arrays covers the name and all four geometry values in a single
            ' assertion.
            Assert.AreEqual({a.Name, a.LeftX.ToString, a.TopY.ToString, a.Width.ToString, a.Height.ToString},
                            {b.Name, b.LeftX.ToString, b.TopY.ToString, b.Width.ToString, b.Height.ToString})
            Assert.AreEqual(a.BackgroundColor.ToSystemColor().ToArgb(), b.BackgroundColor.ToSystemColor().ToArgb())
            Assert.AreEqual(a.ForegroundColor.ToHTMLHex(), b.ForegroundColor.ToHTMLHex())
        Next
        Dim btnBack = back.LayoutZones.OfType(Of LZButton)().Single()
        ' The go-to action's script is a two-space indent, then location.href set to the URL in
        ' single quotes.
        Assert.AreEqual("  location.href='next.html';", btnBack.ActionList(0).CreateOnClickCode())
        ' The alert escapes the apostrophe as \' and turns the line feed into \n, so the message
        ' stays valid inside a single-quoted script string.
        Assert.AreEqual("  alert('Bob\'s\nx');", New LCAAlertBox With {.Message = "Bob's" & vbLf & "x"}.CreateOnClickCode())
        ' Only the zone-set action's type is checked after the reload; its list of zone sets is
        ' not.
        Assert.IsInstanceOf(Of LCAZoneSetChange)(btnBack.ActionList(1))
    End Sub

    ' 002's preview rescales a layout to another screen: positions and sizes follow each axis,
    ' fonts follow the height, borders the average of both, and padding per side; a formatted
    ' text zone with no text scales too.
    <Test>
    Public Sub ResetZoneDimensionsMovesAndScalesZones()
        ' Rescaling 1280x720 to 1920x360 gives a width factor of 1920/1280 = 1.5 and a height
        ' factor of 360/720 = 0.5.
        Dim lc As New LayoutCanvas With {.CanvasWidth = 1280, .CanvasHeight = 720}
        Dim txt As New LZText With {.LeftX = 100, .TopY = 60, .Width = 400, .Height = 120, .BorderSize = 4,
                                    .TextPadding = New LayoutPadding(10)}
        txt.TextProperties.FontSize = 30
        lc.LayoutZones.Add(txt)
        Dim ft As New LZFormattedText With {.Width = 400}
        lc.LayoutZones.Add(ft)

        lc.ResetZoneDimensions(1920, 360)

        Assert.AreEqual({1920, 360}, {lc.CanvasWidth, lc.CanvasHeight})
        ' Left 100 * 1.5 = 150, top 60 * 0.5 = 30, width 400 * 1.5 = 600, height 120 * 0.5 = 60.
        Assert.AreEqual({150, 30, 600, 60}, {txt.LeftX, txt.TopY, txt.Width, txt.Height})
        ' The font follows the height factor: 30 * 0.5 = 15.
        Assert.AreEqual(15, txt.TextProperties.FontSize)
        ' The border follows the mean of the two factors, (1.5 + 0.5) / 2 = 1, so 4 stays 4.
        Assert.AreEqual(4, txt.BorderSize)
        ' A uniform padding of 10 becomes 15 on the left and right and 5 on the top and bottom.
        ' Since the sides now differ, All reads -1.
        Assert.AreEqual({15, 5, 15, 5, -1}, {txt.TextPadding.Left, txt.TextPadding.Top, txt.TextPadding.Right, txt.TextPadding.Bottom, txt.TextPadding.All})
        ' The empty formatted text zone still scales: 400 * 1.5 = 600.
        Assert.AreEqual(600, ft.Width)
    End Sub

    ' The designer's edge snapping: edges within the tolerance of the canvas edge or of a
    ' neighbour's edge are moved onto it; the hit test includes edges.
    <Test>
    Public Sub AdjustZoneDimensionsSnapsEdgesAndFindZonesAtPointHitsThem()
        ' With a tolerance of 5, the left zone's left and top (3 and 2) move to 0 with its width
        ' kept, and its bottom (498) moves to 500. The right zone's left edge (499) lands on the
        ' left zone's new right edge (495) while its right edge stays at 899, so its width becomes
        ' 404.
        Dim lc As New LayoutCanvas With {.CanvasWidth = 1000, .CanvasHeight = 500}
        Dim left As New LZText With {.Name = "left", .LeftX = 3, .TopY = 2, .Width = 495, .Height = 496}
        Dim right As New LZText With {.Name = "right", .LeftX = 499, .TopY = 0, .Width = 400, .Height = 500}
        ' The far zone's right edge (970) is 30 from the canvas edge and its left edge (950) is 51
        ' from the right zone's 899. Both are beyond the tolerance, so it stays put.
        Dim far As New LZText With {.Name = "far", .LeftX = 950, .TopY = 100, .Width = 20, .Height = 20}
        lc.LayoutZones.AddRange({left, right, far})

        lc.AdjustZoneDimensions(5)

        Assert.AreEqual({0, 0, 495, 500}, {left.LeftX, left.TopY, left.Width, left.Height})
        Assert.AreEqual({495, 0, 404, 500}, {right.LeftX, right.TopY, right.Width, right.Height})
        Assert.AreEqual({950, 100, 20, 20}, {far.LeftX, far.TopY, far.Width, far.Height})

        ' x = 495 is both the left zone's right edge and the right zone's left edge. Both zones
        ' are returned, in list order, which shows that edges count as hits.
        Assert.AreEqual({"left", "right"}, lc.FindZonesAtPoint(495, 250).Select(Function(z) z.Name).ToArray())
        Assert.AreEqual({"right"}, lc.FindZonesAtPoint(700, 10).Select(Function(z) z.Name).ToArray())
        ' x = 930 is past the right zone (495 to 899), and y = 400 is below the far zone (100 to
        ' 120), so nothing is hit.
        Assert.IsEmpty(lc.FindZonesAtPoint(930, 400))
    End Sub

    ' ---- Websites (WebsiteCreator.GenerateWebSite, as 002's LayoutUtils calls it) ----

    Private tempDir As String

    ''' <summary>
    ''' NUnit runs this SetUp alongside the fixture's other SetUp methods. The GUID-named folder
    ''' keeps each test's output apart.
    ''' </summary>
    <SetUp>
    Public Sub MakeTempDir()
        tempDir = IO.Path.Combine(IO.Path.GetTempPath(), "lltest_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(tempDir)
    End Sub

    <TearDown>
    Public Sub RemoveTempDir()
        If IO.Directory.Exists(tempDir) Then IO.Directory.Delete(tempDir, True)
    End Sub

    ''' <summary>
    ''' Unlike the designer tests' helper, this one takes a size, so the test can check that the
    ''' site resizes the image.
    ''' </summary>
    Private Function MakeImage(ByVal name As String, ByVal w As Integer, ByVal h As Integer) As String
        Dim file As String = IO.Path.Combine(tempDir, name)
        Using bmp As New Bitmap(w, h)
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ' The zone's box as the page gives it: its CSS rule plus its element's inline style.
    Private Shared Function Box(ByVal html As String, ByVal tag As String, ByVal name As String) As Integer()
        ' Takes the body of the CSS rule for tag#name and the element's inline style attribute.
        ' They are joined with ";" so a property is found in either place. Regex.Match takes the
        ' first occurrence, so the rule's value wins when both give one.
        Dim rule As String = System.Text.RegularExpressions.Regex.Match(html, tag & "#" & name & "\s*\{([^}]*)\}").Groups(1).Value
        Dim inline As String = System.Text.RegularExpressions.Regex.Match(html, "id=""" & name & """ style=""([^""]*)""").Groups(1).Value
        ' The lookbehind keeps "left" from matching inside names such as "margin-left" or
        ' "border-top". A missing property gives an empty string, and CInt then throws, which
        ' fails the test.
        Return {"left", "top", "width", "height"}.Select(Function(p) CInt(System.Text.RegularExpressions.Regex.Match(rule & ";" & inline, "(?<![-\w])" & p & ":\s*(\d+)px").Groups(1).Value)).ToArray()
    End Function

    ' A layout of text, image, clock, ticker and video zones made into a site at half the canvas
    ' size: each zone's element sits at its scaled place and size, and every file the page names
    ' is in the folder, the image resized to its zone.
    <Test>
    Public Sub LayoutBecomesWebsiteWithZonesInPlaceAndItsFiles()
        ' The site is built at 640x360 from a 1280x720 canvas, so every position and size is
        ' halved.
        Dim lc As New LayoutCanvas With {.CanvasName = "Shop", .CanvasWidth = 1280, .CanvasHeight = 720}
        ' The "&" in the text checks that the page escapes it as &amp;.
        lc.LayoutZones.Add(New LZText With {.Name = "Title", .LeftX = 40, .TopY = 20, .Width = 800, .Height = 100, .Text = "Open & ready"})
        Dim img As New LZImage With {.Name = "Picture", .LeftX = 40, .TopY = 140, .Width = 400, .Height = 400}
        ' A 300x200 picture placed in a 400x400 zone.
        img.ImageFile.FileName = MakeImage("pic.png", 300, 200)
        lc.LayoutZones.Add(img)
        Dim clock As New LZCustomClock With {.Name = "Clock", .LeftX = 900, .TopY = 20, .Width = 340, .Height = 200}
        clock.LayoutZoneTime = New LZText With {.Name = "Time", .Width = 340, .Height = 100}
        lc.LayoutZones.Add(clock)
        Dim ticker As New LZTextTicker With {.Name = "News", .LeftX = 0, .TopY = 620, .Width = 1280, .Height = 100}
        ticker.TextList.AddRange({"one", "two"})
        lc.LayoutZones.Add(ticker)
        lc.LayoutZones.Add(New LZVideoHTML5 With {.Name = "Video", .LeftX = 500, .TopY = 240, .Width = 700, .Height = 360, .VideoList = New List(Of String) From {"clip.mp4"}})
        Dim site As String = IO.Path.Combine(tempDir, "site")
        Dim errmsg As String = ""

        Assert.IsTrue(New WebsiteCreator().GenerateWebSite(lc, New WebsiteDef With {.baseName = "Shop", .Width = 640, .Height = 360}, site, errmsg), errmsg)

        Dim html As String = IO.File.ReadAllText(IO.Path.Combine(site, "Shop.html"))
        ' Title 40, 20, 800, 100 halves to 20, 10, 400, 50.
        Assert.AreEqual({20, 10, 400, 50}, Box(html, "div", "Title"))
        StringAssert.Contains(">Open &amp; ready</p>", html)
        ' Picture 40, 140, 400, 400 halves to 20, 70, 200, 200.
        Assert.AreEqual({20, 70, 200, 200}, Box(html, "div", "Picture"))
        ' Clock 900, 20, 340, 200 halves to 450, 10, 170, 100.
        Assert.AreEqual({450, 10, 170, 100}, Box(html, "div", "Clock"))
        StringAssert.Contains("_cs_clocks.push(_clock_Clock);", html)
        ' News 0, 620, 1280, 100 halves to 0, 310, 640, 50, and the ticker gets its own timer
        ' function.
        Assert.AreEqual({0, 310, 640, 50}, Box(html, "div", "News"))
        StringAssert.Contains("setInterval(timer_News,", html)
        ' The video zone is matched as a video element: 500, 240, 700, 360 halves to 250, 120,
        ' 350, 180.
        Assert.AreEqual({250, 120, 350, 180}, Box(html, "video", "Video"))
        ' Collects every src or href value that contains no "#", plus every url() target. Only one
        ' of the two groups matches each time, so joining them yields the matched value.
        Dim refs = System.Text.RegularExpressions.Regex.Matches(html, "(?:src|href)=""([^""#]+)""|url\(""?([^)""]+)""?\)").Cast(Of System.Text.RegularExpressions.Match)().
            Select(Function(m) m.Groups(1).Value & m.Groups(2).Value).ToList()
        ' The image is copied under the site's base name as "Shop_pic.png", and the page loads
        ' jquery.min.js.
        CollectionAssert.IsSupersetOf(refs, {"Shop_pic.png", "jquery.min.js"})
        For Each f As String In refs
            Assert.IsTrue(IO.File.Exists(IO.Path.Combine(site, f)), f)
        Next
        Using pic As Image = Image.FromFile(IO.Path.Combine(site, "Shop_pic.png"))
            ' The 300x200 source is resized to the zone's scaled size of 200x200, not kept at its
            ' own aspect ratio.
            Assert.AreEqual({200, 200}, {pic.Width, pic.Height})
        End Using
    End Sub

    ' 002 publishes the player's page (Js: shared overlay, MP7xx video zone whose playlist name
    ' it edits in the page) and the PC preview (Normal) into their folders.
    <Test>
    Public Sub PlayerAndPcTypesEachProduceTheirPage()
        Dim lc As New LayoutCanvas With {.CanvasName = "Lobby"}
        ' The playlist name is a placeholder that the player page is expected to embed as is.
        lc.LayoutZones.Add(New LZVideoMP700 With {.Name = "Video", .Width = 640, .Height = 360, .PlaylistName = "___PL_NAME___"})
        Dim errmsg As String = ""
        ' The two definitions differ in type, overlay and scrollbar settings. They share the base
        ' name, so each writes Lobby.html into its own folder.
        Dim js As New WebsiteDef With {.wsType = WebsiteCreator.WebSiteTypes.WEBSITE_MP700, .SharedOverlay = True, .baseName = "Lobby", .Width = 1280, .Height = 720}
        Dim normal As New WebsiteDef With {.wsType = WebsiteCreator.WebSiteTypes.WEBSITE_NORMAL, .baseName = "Lobby", .Width = 1280, .Height = 720, .HideScrollbars = False}

        Assert.IsTrue(New WebsiteCreator().GenerateWebSite(lc, js, IO.Path.Combine(tempDir, "Html"), errmsg), errmsg)
        Assert.IsTrue(New WebsiteCreator().GenerateWebSite(lc, normal, IO.Path.Combine(tempDir, "Preview"), errmsg), errmsg)

        Dim player As String = IO.File.ReadAllText(IO.Path.Combine(tempDir, "Html", "Lobby.html"))
        Dim pc As String = IO.File.ReadAllText(IO.Path.Combine(tempDir, "Preview", "Lobby.html"))
        StringAssert.Contains("'/MP7XX/Hdd/Playlist/___PL_NAME___'", player)
        StringAssert.Contains("playHtmlTag_SharedOverlay();", player)
        StringAssert.Contains("id=""SharedOverlay""", player)
        ' The preview page has no trace of the shared overlay, while the player page both calls it
        ' and holds its element.
        StringAssert.DoesNotContain("SharedOverlay", pc)
        StringAssert.Contains("playPluginPlaylist();", pc)
        Assert.IsTrue(IO.File.Exists(IO.Path.Combine(tempDir, "Preview", "jquery.min.js")))
    End Sub

    ' Script parts that several zones need go on the page once: the cycle plugin and the clocks'
    ' common timer; each clock still registers its own function.
    <Test>
    Public Sub SharedScriptPartsAreWrittenOnce()
        Dim lc As New LayoutCanvas
        ' Two cycle zones and two clocks, so any script part that is shared but not deduplicated
        ' would appear twice.
        For Each n As String In {"A", "B"}
            Dim cyc As New LZTextTickerJQ With {.Name = "Cycle" & n}
            cyc.TextList.Add("x")
            lc.LayoutZones.Add(cyc)
            lc.LayoutZones.Add(New LZCustomClock With {.Name = "Clock" & n})
        Next
        Dim errmsg As String = ""

        Assert.IsTrue(New WebsiteCreator().GenerateWebSite(lc, New WebsiteDef With {.baseName = "p"}, tempDir, errmsg), errmsg)

        Dim html As String = IO.File.ReadAllText(IO.Path.Combine(tempDir, "p.html"))
        ' The cycle plugin's script tag appears exactly once, and the plugin file is copied once
        ' into the folder.
        Assert.AreEqual(1, System.Text.RegularExpressions.Regex.Matches(html, "src=""jquery.cycle.all.js""").Count)
        ' The clocks' shared array is declared once; each clock then pushes its own function onto
        ' it.
        Assert.AreEqual(1, System.Text.RegularExpressions.Regex.Matches(html, "var _cs_clocks").Count)
        StringAssert.Contains("_cs_clocks.push(_clock_ClockA);", html)
        StringAssert.Contains("_cs_clocks.push(_clock_ClockB);", html)
        Assert.IsTrue(IO.File.Exists(IO.Path.Combine(tempDir, "jquery.cycle.all.js")))
    End Sub

    ' Under a comma-decimal culture the page still writes CSS numbers with a point.
    <Test>
    Public Sub OpacityIsWrittenWithAPointUnderAnyCulture()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes 0.5 as "0,5". The Finally block restores the previous culture so later
        ' tests are unaffected.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim lc As New LayoutCanvas
            lc.LayoutZones.Add(New LZText With {.Name = "Faded", .Width = 100, .Height = 100, .Opacity = 0.5})
            Dim errmsg As String = ""

            Assert.IsTrue(New WebsiteCreator().GenerateWebSite(lc, New WebsiteDef With {.baseName = "p"}, tempDir, errmsg), errmsg)

            Dim html As String = IO.File.ReadAllText(IO.Path.Combine(tempDir, "p.html"))
            StringAssert.Contains("opacity: 0.5;", html)
            ' "0,5" must not appear anywhere in the page, not just in the opacity rule.
            StringAssert.DoesNotContain("0,5", html)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ' A zone whose image file is gone: no page, False and a message naming the file.
    <Test>
    Public Sub MissingImageFileFailsWithMessage()
        Dim lc As New LayoutCanvas
        Dim img As New LZImage With {.Name = "Picture", .Width = 100, .Height = 100}
        img.ImageFile.FileName = IO.Path.Combine(tempDir, "gone.png")
        lc.LayoutZones.Add(img)
        Dim errmsg As String = ""

        ' The image path never existed. The call must return False, and errmsg must name the
        ' missing file.
        Assert.IsFalse(New WebsiteCreator().GenerateWebSite(lc, New WebsiteDef With {.baseName = "p"}, IO.Path.Combine(tempDir, "out"), errmsg))

        StringAssert.Contains("gone.png", errmsg)
        ' No partial page is left behind in the output folder.
        Assert.IsFalse(IO.File.Exists(IO.Path.Combine(tempDir, "out", "p.html")))
    End Sub

End Class
