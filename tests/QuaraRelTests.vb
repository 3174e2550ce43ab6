Imports NUnit.Framework
Imports QuaraRel

<TestFixture>
Public Class QuaraRelTests

    ' The schedule document as SchedulerUtil.DoPublish2 builds it: servers, a playlist, a layout
    ' with its files and playlist, and a schedule item with a day item.
    <Test>
    Public Sub SchedulerContentSerialisesWithDeclaredNamesAndReadsBack()
        ' Serialize writes name as the root's name attribute, which both the first XML check and
        ' the round-trip check read back as "sched1".
        Dim c As New content("", "sched1", False)
        c.servers = New content_server_element()
        ' The address keeps its $...$ tokens as literal text: the addr attribute and the
        ' deserialized server item both expect it unchanged.
        c.servers.server_items.Add(New server_item_element(0, "$CCMSERVER$/$FILE$"))
        c.files.f_items.Add(New file_item_element(0, 0, "video", "a.mp4", 1234, ""))
        Dim pl As New content_playlist_element(0, "pl1")
        ' The 15 given here shows up as the dur attribute "15" in the XML and as duration 15 after
        ' reading back.
        pl.pl_items.Add(New pl_item_element("video", 0, 15))
        c.playlists.Add(pl)
        Dim lo As New content_layout_element(0, "lay1")
        lo.layout_files.lo_files.Add(New lo_file_element("html", 0))
        ' The first argument, "pl1", is what the layout playlist item's url attribute carries.
        lo.layout_playlist.lo_pl_items.Add(New lo_pl_item_element("pl1", -1))
        c.layouts.Add(lo)
        c.schedule.default_pindex = 0
        ' A start with nonzero seconds makes the round-trip equality show that the whole time of
        ' day survives, not just the date.
        Dim si As New sched_item_element(-1, New Date(2026, 1, 2, 3, 4, 5), New Date(2038, 1, 1))
        si.pindex = 0
        si.lindex = 0
        si.day_items.Add(New day_item_element(day_item_element.DayNumberToString(1), "pl", "08:00"))
        c.schedule.sched_items.Add(si)

        Dim xml As String = c.Serialize()
        Dim doc = XDocument.Parse(xml)
        Assert.AreEqual("content", doc.Root.Name.LocalName)
        Assert.AreEqual("sched1", doc.Root.@name)
        Assert.AreEqual("$CCMSERVER$/$FILE$", doc.Root.<servers>.<server_item>.First().@addr)
        Assert.AreEqual("15", doc.Root.<playlist>.<pl_item>.First().@dur)
        Assert.AreEqual("html", doc.Root.<layout>.<layout_files>.<lo_file>.First().@type)
        Assert.AreEqual("pl1", doc.Root.<layout>.<layout_playlist>.<lo_pl_item>.First().@url)
        ' Exactly one day item was added, so exactly one day_item element must sit under the
        ' schedule item.
        Assert.AreEqual(1, doc.Root.<schedule>.<sched_item>.<day_item>.Count)

        ' Reading the same text back checks that the declared element and attribute names map onto
        ' the same members.
        Dim back As content = content.DeSerialize(xml)
        Assert.AreEqual("sched1", back.name)
        Assert.AreEqual("a.mp4", back.files.f_items(0).file)
        Assert.AreEqual(15, back.playlists(0).pl_items(0).duration)
        Assert.AreEqual(New Date(2026, 1, 2, 3, 4, 5), back.schedule.sched_items(0).start)
        Assert.AreEqual(0, back.schedule.sched_items(0).lindex)
        Assert.AreEqual("$CCMSERVER$/$FILE$", back.servers.server_items(0).address)
    End Sub

End Class
