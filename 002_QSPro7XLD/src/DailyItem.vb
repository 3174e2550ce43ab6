''' <summary>
''' Scheduled entry naming a playlist and layout, serialized as XML with its start time as an
''' attribute.
''' </summary>
Public Class DailyItem
    <Xml.Serialization.XmlElement("schedule_type")> _
   Public schedule_type As String = "calendar"
    <Xml.Serialization.XmlElement("plname")> _
    Public playlist_name As String = ""
    <Xml.Serialization.XmlElement("layout_name")> _
    Public layout_name As String = ""
    <Xml.Serialization.XmlAttribute("start")> _
    Public start_time As Date = Now
End Class
