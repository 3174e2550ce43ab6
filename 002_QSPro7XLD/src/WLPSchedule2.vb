''' <summary>
''' One schedule entry of a WebLoaderProject2. A calendar or event entry starts playlist_name and
''' layout_name at start_time; a daily entry (daily_enabled) starts at start_time and then runs the
''' items of each weekday list every week. playlist_name and layout_name may be "&lt;default&gt;" or
''' "&lt;none&gt;". The XML names, not the field names, decide the stored format.
''' </summary>
Public Class WLPSchedule2
    <Xml.Serialization.XmlElement("schedule_type")> _
    Public schedule_type As String = "calendar"
    <Xml.Serialization.XmlElement("plname")> _
    Public playlist_name As String = ""
    <Xml.Serialization.XmlElement("layout_name")> _
    Public layout_name As String = ""
    <Xml.Serialization.XmlAttribute("start")> _
    Public start_time As Date = Now
    <Xml.Serialization.XmlElement("daily_enabled")> _
    Public daily_enabled As Boolean = False
    <Xml.Serialization.XmlElement("sunday")> _
    Public sunday_items As New List(Of DailyItem)
    <Xml.Serialization.XmlElement("monday")> _
    Public monday_items As New List(Of DailyItem)
    <Xml.Serialization.XmlElement("tuesday")> _
    Public tuesday_items As New List(Of DailyItem)
    <Xml.Serialization.XmlElement("wednesday")> _
    Public wednesday_items As New List(Of DailyItem)
    <Xml.Serialization.XmlElement("thursday")> _
    Public thursday_items As New List(Of DailyItem)
    <Xml.Serialization.XmlElement("friday")> _
    Public friday_items As New List(Of DailyItem)
    <Xml.Serialization.XmlElement("saturday")> _
    Public saturday_items As New List(Of DailyItem)

    Public Function Serialize() As String
        Return QuaraRel.ObjectSerializer.Serialize(Me, "WLPSchedule2")
    End Function

    ''' <summary>
    ''' Returns Nothing when xmlString does not hold a WLPSchedule2.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal xmlString As String) As WLPSchedule2
        Return QuaraRel.ObjectSerializer.DeSerialize(GetType(WLPSchedule2), xmlString)
    End Function

    ''' <summary>
    ''' Orders a day's items by their time of day, in place; items at the same time keep their
    ''' order. With optimize, an item equal to the one before it (same time, playlist and layout)
    ''' is dropped, since it changes nothing.
    ''' </summary>
    Public Shared Sub SortDailyItemList(ByVal list As List(Of DailyItem), ByVal optimize As Boolean)
        Dim sorted As List(Of DailyItem) = list.OrderBy(Function(d) d.start_time.TimeOfDay).ToList()
        list.Clear()
        For Each di As DailyItem In sorted
            If optimize AndAlso list.Count <> 0 Then
                Dim last As DailyItem = list(list.Count - 1)
                If last.start_time.TimeOfDay = di.start_time.TimeOfDay AndAlso last.playlist_name = di.playlist_name AndAlso last.layout_name = di.layout_name Then
                    Continue For
                End If
            End If
            list.Add(di)
        Next
    End Sub

    ''' <summary>
    ''' An obsolete schedule keeps its type, playlist, layout and start; it has no daily items.
    ''' </summary>
    Public Shared Function ConvertFromObsoleteWLPSchedule(ByVal old As WLPSchedule) As WLPSchedule2
        Dim sched As New WLPSchedule2
        sched.schedule_type = old.schedule_type
        sched.playlist_name = old.playlist_name
        sched.layout_name = old.layout_name
        sched.start_time = old.start_time
        Return sched
    End Function
End Class

''' <summary>
''' A schedule entry of the obsolete WebLoaderProject, read only to convert old databases.
''' </summary>
Public Class WLPSchedule
    <Xml.Serialization.XmlElement("schedule_type")> _
    Public schedule_type As String = "calendar"
    <Xml.Serialization.XmlElement("plname")> _
    Public playlist_name As String = ""
    <Xml.Serialization.XmlElement("layout_name")> _
    Public layout_name As String = ""
    <Xml.Serialization.XmlAttribute("start")> _
    Public start_time As Date = Now
End Class
