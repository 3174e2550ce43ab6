Option Strict On
Option Explicit On

Imports System
Imports System.Xml.Serialization

''' <summary>
'''This describes a global LCS3 command, to be applied on all channel players under this LCS 3 server.
''' </summary>
Public Class lcs_command

    ' Element for channel list
    <XmlElement("channels")> _
    Public channels As New lcs_channels_element

    ' Element for channel configuration list
    <XmlElement("configs")> _
    Public configs As New lcs_configs_element

    ' Element for VBS configurations list
    <XmlElement("vbschedules")> _
    Public vbschedules As New lcs_vbschedules_element

    ' Assemble the resulting xml string
    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "cscommand")
    End Function

    ' De-serializes an xml string into this object type
    Public Shared Function DeSerialize(ByVal xmlString As String) As lcs_command
        Return CType(ObjectSerializer.DeSerialize(GetType(lcs_command), xmlString, "cscommand"), lcs_command)
    End Function

End Class

Public Class lcs_channels_element

    <XmlElement("ch_item")> _
    Public ch_items As New List(Of lcs_channel_item)

End Class

Public Class lcs_channel_item

    Sub New()

    End Sub

    Sub New(ByVal name As String, ByVal id As String)
        Me.name = name
        Me.id = id
    End Sub

    <XmlAttribute("name")> Public name As String = ""
    <XmlAttribute("id")> Public id As String = ""

End Class

Public Class lcs_configs_element

    <XmlElement("config_item")> _
    Public config_items As New List(Of lcs_config_item)

End Class

Public Class lcs_config_item

    Sub New()

    End Sub

    Sub New(ByVal name As String, ByVal id As String)
        Me.name = name
        Me.id = id
    End Sub

    <XmlAttribute("name")> Public name As String = ""
    <XmlAttribute("id")> Public id As String = ""

End Class


''' <summary>
''' Describes the LCS 3 status. It is an aggregate of various status of players under this LCS 3
''' described as each player's own status element.
''' </summary>
Public Class lcs_status

    Sub New()

    End Sub

    Sub New(ByVal channel_server_id As String)
        attr_cs_id = channel_server_id
    End Sub

    <XmlAttribute("cs_id")> Public attr_cs_id As String = ""

    <XmlElement("players")> Public players As New lcs_status_players

    <XmlElement("vbschedules")> Public vbschedules As New lcs_vbschedules_element

    <XmlElement("channels")> Public channels As New lcs_channels_element

    ' Assemble the resulting xml string
    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "lcsstat")
    End Function

    ' De-serializes an xml string into this object type
    Public Shared Function DeSerialize(ByVal xmlString As String) As lcs_status
        Return CType(ObjectSerializer.DeSerialize(GetType(lcs_status), xmlString, "lcsstat"), lcs_status)
    End Function

End Class


Public Class lcs_status_players

    <XmlElement("player_item")> Public player_items As New List(Of lcs_status_player_item)
End Class

Public Class lcs_status_player_item

    Sub New()

    End Sub

    Sub New(ByVal name As String, ByVal id As String, ByVal ch As String, ByVal cfg As String, ByVal descr As String)
        Me.name = name
        Me.id = id
        Me.ch = ch
        Me.cfg = cfg
        Me.descr = descr
    End Sub

    <XmlAttribute("name")> Public name As String = ""
    <XmlAttribute("id")> Public id As String = ""
    <XmlAttribute("ch")> Public ch As String = ""
    <XmlAttribute("cfg")> Public cfg As String = ""
    <XmlAttribute("descr")> Public descr As String = ""

End Class


''' <summary>
''' Describes the VBS schedule element found in both status and command elements for LCS3.
''' </summary>
Public Class lcs_vbschedule

    Sub New()

    End Sub

    Sub New(ByVal [id] As String, ByVal name As String)
        Me.[id] = [id]
        Me.name = name
    End Sub

    <XmlAttribute("id")> Public [id] As String = ""
    <XmlAttribute("name")> Public name As String = ""

    <XmlElement("schedule_events")> Public scheduled_events As New List(Of lcs_scheduled_event_element)
    <XmlElement("daily_events")> Public daily_events As New lcs_daily_events_element
    <XmlElement("one_time_events")> Public one_time_events As New lcs_onetime_events_element
    <XmlElement("repeat_events")> Public repeat_events As New lcs_repeat_events_element

    ' elements
    <XmlElement("actions")> Public actions As New lcs_actions_element

    <XmlElement("files")> Public files As New content_file_element
    <XmlElement("servers")> Public servers As New content_server_element

    ' Assemble the resulting xml string
    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "vbschedule")
    End Function

    ' De-serializes an xml string into this object type
    Public Shared Function DeSerialize(ByVal xmlString As String) As lcs_vbschedule
        Return CType(ObjectSerializer.DeSerialize(GetType(lcs_vbschedule), xmlString, "vbschedule"), lcs_vbschedule)
    End Function

End Class

Public Class lcs_vbschedules_element

    <XmlElement("vbs_item")> Public vbs_items As New List(Of vbschedule_item)
End Class

' Represents the action list of a VBS
Public Class lcs_actions_element

    <XmlElement("action_item")> Public actions_items As New List(Of lcs_action_item)
End Class


' Represents a weekly schedule event, referenced by a VBS in LCS 2
Public Class lcs_scheduled_event_element
    <XmlAttribute("stime")> Public stime As DateTime
    <XmlAttribute("etime")> Public etime As DateTime

    <XmlElement("se_item")> Public se_items As New List(Of lcs_se_item)
End Class


' Represents a se_item
Public Class lcs_se_item

    Sub New()

    End Sub


    Sub New(ByVal day As String, ByVal action As Integer, ByVal time As String)
        Me.day = day
        Me.action = action
        Me.time = time
    End Sub

    <XmlAttribute("day")> Public day As String = ""
    <XmlAttribute("time")> Public time As String = ""

    ' An action index from the action list
    <XmlAttribute("action")> Public action As Integer = -1


End Class

' Represents a daily event, referenced by a VBS in LCS 3
Public Class lcs_daily_events_element
    <XmlElement("daily_item")> Public daily_items As New List(Of lcs_daily_event_item)
End Class

' Represents a daily_item
Public Class lcs_daily_event_item
    <XmlAttribute("stime")> Public stime As DateTime
    <XmlAttribute("etime")> Public etime As DateTime

    ' The number of seconds this event should be active
    <XmlAttribute("ns")> Public ns As Integer = 0
    <XmlAttribute("time")> Public time As String = CStr(0)

    ' The actual index to sequence of list
    <XmlAttribute("aindex")> Public aindex As Integer = -1
    <XmlElement("dayfilter")> Public dayfilter As New lcs_day_filter_element
End Class

' Represents a onetime_events, referenced by a VBS in LCS 3
Public Class lcs_onetime_events_element
    <XmlElement("onetime_item")> Public onetime_items As New List(Of lcs_onetime_event_item)
End Class

' Represents a onetime_item
Public Class lcs_onetime_event_item
    <XmlAttribute("stime")> Public stime As DateTime
    ' The actual index to sequence of list
    <XmlAttribute("aindex")> Public aindex As Integer = -1

End Class

' Represents a repeat_events, referenced by a VBS in LCS 3
Public Class lcs_repeat_events_element
    <XmlElement("repeat_item")> Public repeat_items As New List(Of lcs_repeat_event_item)
End Class

' Represents a repeat_item
Public Class lcs_repeat_event_item
    <XmlAttribute("stime")> Public stime As DateTime
    <XmlAttribute("etime")> Public etime As DateTime
    <XmlAttribute("ns")> Public ns As Integer = 0
    <XmlAttribute("isecs")> Public isecs As Integer = 0
    ' The actual index to sequence of list
    <XmlAttribute("aindex")> Public aindex As Integer = -1
    <XmlElement("dayfilter")> Public dayfilter As New lcs_day_filter_element
End Class

' A filter item
Public Class lcs_day_filter_element
    <XmlAttribute("enb")> Public enb As Integer = 0
    <XmlAttribute("su")> Public su As Integer = 0
    <XmlAttribute("m")> Public m As Integer = 0
    <XmlAttribute("tu")> Public tu As Integer = 0
    <XmlAttribute("w")> Public w As Integer = 0
    <XmlAttribute("th")> Public th As Integer = 0
    <XmlAttribute("f")> Public f As Integer = 0
    <XmlAttribute("sa")> Public sa As Integer = 0
End Class
