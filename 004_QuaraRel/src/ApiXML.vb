' Defines the XML data model passed through ObjectSerializer: classes whose public fields carry
' System.Xml.Serialization attributes, and those attributes, not the field names, fix the element
' and attribute names in the XML. The root types configuration, configuration_ch, content and
' dlrequest each have a Serialize and a shared DeSerialize that hand the type and a root element
' name to ObjectSerializer. The remaining classes are nested parts reached through those roots'
' fields, several levels deep in the case of content. Flags are mostly stored as Integer 0 or 1
' and unset indexes as -1, and the Boolean-taking constructors convert their arguments to those
' numbers.
Imports System.Xml.Serialization

''' <summary>Class that represents a configuration</summary>
Public Class configuration
    <XmlAttribute("id")>
    Public id As String = ""
    ''' <summary>
    ''' These nested element fields start as Nothing, and XmlSerializer leaves out a member that is
    ''' Nothing. So a configuration built with New(id) serializes to little more than its id
    ''' attribute until the caller assigns the sections it needs.
    ''' </summary>
    <XmlElement("auto_on_off")>
    Public auto_on_off As auto_on_off_element
    <XmlElement("pri_ts")>
    Public primary_time_server As time_server_element
    <XmlElement("sec_ts")>
    Public secondary_time_server As time_server_element
    <XmlElement("logging")>
    Public logging As logging_element
    <XmlElement("timezone")>
    Public timezone As timezone_element
    <XmlElement("reboot")>
    Public reboot As reboot_element
    <XmlElement("home_server")>
    Public home_server As home_server_element
    ''' <summary>
    ''' -1 is the default when no resolution has been chosen. Because it is an Integer, it is always
    ''' written as a resolution element, even when it still holds -1.
    ''' </summary>
    <XmlElement("resolution")>
    Public resolution As Integer = -1

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create the object while reading
    ''' XML. This applies to every class here, so empty constructors like this one must stay.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal id As String)
        Me.id = id
    End Sub

    Public Function Serialize() As String
        ' "configuration" is passed as the root element name. configuration_ch passes the same
        ' name, so both types produce XML with the same root tag.
        Return ObjectSerializer.Serialize(Me, "configuration")
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As configuration
        Return CType(ObjectSerializer.DeSerialize(GetType(configuration), xmlString, "configuration"), configuration)
    End Function

End Class

''' <summary>
''' Holds the same sections as configuration, including the same XML names, but has no home_server
''' or resolution fields. XML made from it therefore never carries those two elements, and when
''' DeSerialize reads them here they have no member to land in.
''' </summary>
Public Class configuration_ch

    <XmlAttribute("id")>
    Public id As String = ""
    <XmlElement("auto_on_off")>
    Public auto_on_off As auto_on_off_element
    <XmlElement("pri_ts")>
    Public primary_time_server As time_server_element
    <XmlElement("sec_ts")>
    Public secondary_time_server As time_server_element
    <XmlElement("logging")>
    Public logging As logging_element
    <XmlElement("timezone")>
    Public timezone As timezone_element
    <XmlElement("reboot")>
    Public reboot As reboot_element

    Public Sub New()

    End Sub

    Public Sub New(ByVal id As String)
        Me.id = id
    End Sub

    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "configuration")
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As configuration_ch
        Return CType(ObjectSerializer.DeSerialize(GetType(configuration_ch), xmlString, "configuration"), configuration_ch)
    End Function

End Class


''' <summary>Class that represents a content</summary>
Public Class content
    <XmlAttribute("id")>
    Public id As String = ""
    <XmlAttribute("name")>
    Public name As String = ""
    <XmlAttribute("sm")>
    Public sm As Integer = 0
    ''' <summary>
    ''' -1 means no sync group has been assigned.
    ''' </summary>
    <XmlAttribute("sync_id")>
    Public sync_id As Integer = -1
    <XmlAttribute("sdelay")>
    Public sdelay As Integer = 0
    <XmlElement("playlist")>
    Public playlists As List(Of content_playlist_element) = New List(Of content_playlist_element)()
    <XmlElement("smartpl")>
    Public smartpl As List(Of content_playlist_element) = New List(Of content_playlist_element)()
    <XmlElement("files")>
    Public files As content_file_element = New content_file_element()
    <XmlElement("schedule")>
    Public schedule As content_schedule_element = New content_schedule_element()
    <XmlElement("servers")>
    Public servers As content_server_element = New content_server_element()
    <XmlElement("layout")>
    Public layouts As List(Of content_layout_element) = New List(Of content_layout_element)()
    <XmlElement("kiosk")>
    Public kiosk As content_kiosk_element = New content_kiosk_element()
    <XmlElement("vbuttons")>
    Public vbuttons As content_vbuttons_element = New content_vbuttons_element()
    <XmlElement("cs")>
    Public cs As cs_element = New cs_element()

    Public Sub New()

    End Sub

    Public Sub New(ByVal id As String, ByVal name As String, ByVal valid As Boolean)
        Me.id = id
        Me.name = name
    End Sub

    Public Sub New(ByVal id As String, ByVal name As String, ByVal sync_master As Boolean, ByVal syncID As Integer)
        Me.id = id
        Me.name = name
        Me.sm = CInt(IIf(sync_master, 1, 0))
        Me.sync_id = syncID
    End Sub

    Public Function Serialize() As String
        ' Serialize names the root "content", while DeSerialize uses the overload without a root
        ' name. Any change to the root name has to be checked against how ObjectSerializer's
        ' two-argument DeSerialize resolves the root.
        Return ObjectSerializer.Serialize(Me, "content")
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As content
        Return CType(ObjectSerializer.DeSerialize(GetType(content), xmlString), content)
    End Function

End Class

Public Class content_playlist_element
    <XmlAttribute("pindex")>
    Public pindex As Integer = 0
    <XmlAttribute("name")>
    Public name As String = ""
    <XmlAttribute("id")>
    Public id As String = ""
    <XmlElement("pl_item")>
    Public pl_items As List(Of pl_item_element) = New List(Of pl_item_element)()
    ''' <summary>
    ''' noloop is written only when ShouldSerializenoloop below returns True. When the attribute is
    ''' missing on reading, the field keeps its default of 0.
    ''' </summary>
    <XmlAttribute("noloop")>
    Public noloop As Integer = 0

    Public Sub New()

    End Sub

    Public Sub New(ByVal index As Integer, ByVal name As String)
        Me.pindex = index
        Me.name = name
    End Sub

    ''' <summary>
    ''' XmlSerializer calls a method named ShouldSerialize followed by the member name to decide
    ''' whether to write that member. For example, noloop=0 gives no noloop attribute at all, and
    ''' noloop=2 gives noloop="2". A negative value is also omitted, so it reads back as 0.
    ''' </summary>
    Public Function ShouldSerializenoloop() As Boolean
        Return CBool(IIf(noloop > 0, True, False))
    End Function
End Class

Public Class cs_element
    <XmlAttribute("ch_id")>
    Public ch_id As String = ""
    <XmlAttribute("ch_name")>
    Public ch_name As String = ""
    <XmlAttribute("cs_id")>
    Public cs_id As String = ""

    Public Sub New()

    End Sub

    Public Sub New(ByVal ch_id As String, ByVal ch_name As String)
        Me.ch_id = ch_id
        Me.ch_name = ch_name
    End Sub
End Class

Public Class content_layout_element
    ''' <summary>
    ''' -1 means the layout has no index yet. The two-argument constructor sets it, and
    ''' content_schedule_element.default_lindex refers to layouts by this number.
    ''' </summary>
    <XmlAttribute("lindex")>
    Public lindex As Integer = -1
    <XmlAttribute("name")>
    Public name As String = ""
    <XmlAttribute("id")>
    Public id As String = ""
    ''' <summary>
    ''' Each video-area variant starts as the full-size default of layout_vid_area_element, with x
    ''' and y at 0 and width and height at 100, until it is replaced.
    ''' </summary>
    <XmlElement("vid_area_720")>
    Public vid_area_720 As layout_vid_area_element = New layout_vid_area_element()
    <XmlElement("vid_area_1080")>
    Public vid_area_1080 As layout_vid_area_element = New layout_vid_area_element()
    <XmlElement("vid_area_pct")>
    Public vid_area_pct As layout_vid_area_element = New layout_vid_area_element()
    <XmlElement("layout_files")>
    Public layout_files As layout_file_element = New layout_file_element()
    <XmlElement("layout_playlist")>
    Public layout_playlist As layout_playlist_element = New layout_playlist_element()

    Public Sub New()

    End Sub

    Public Sub New(ByVal layout_index As Integer, ByVal name As String)

        Me.lindex = layout_index
        Me.name = name
    End Sub
End Class

Public Class layout_vid_area_element
    <XmlAttribute("x")>
    Public x As Integer = 0
    <XmlAttribute("y")>
    Public y As Integer = 0
    ''' <summary>
    ''' Width and height default to 100, not 0. An area built with the parameterless constructor, or
    ''' read from XML that lacks these attributes, is therefore 100 by 100 at the origin.
    ''' </summary>
    <XmlAttribute("width")>
    Public width As Integer = 100
    <XmlAttribute("height")>
    Public height As Integer = 100

    Public Sub New()

    End Sub

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        Me.x = x
        Me.y = y
        Me.width = width
        Me.height = height
    End Sub
End Class

Public Class layout_file_element
    ''' <summary>
    ''' The list is the only content of this class, so the XML is a layout_files element holding
    ''' repeated lo_file children.
    ''' </summary>
    <XmlElement("lo_file")>
    Public lo_files As List(Of lo_file_element) = New List(Of lo_file_element)()
End Class

Public Class layout_playlist_element
    <XmlElement("lo_pl_item")>
    Public lo_pl_items As List(Of lo_pl_item_element) = New List(Of lo_pl_item_element)()
End Class

Public Class lcs_action_item
    <XmlAttribute("index")>
    Public index As Integer = -1
    <XmlAttribute("type")>
    Public type As String = ""
    <XmlAttribute("tdata")>
    Public tdata As String = ""

    Public Sub New()

    End Sub

    Public Sub New(ByVal index As Integer, ByVal type As String, ByVal tdata As String)
        Me.index = index
        Me.type = type
        Me.tdata = tdata
    End Sub
End Class

Public Class content_file_element
    <XmlElement("f_item")>
    Public f_items As List(Of file_item_element) = New List(Of file_item_element)()
End Class

Public Class content_download_element
    <XmlElement("dl_item")>
    Public dl_items As List(Of dl_item_element) = New List(Of dl_item_element)()
End Class

Public Class dl_item_element
    <XmlAttribute("server_id")>
    Public server_id As String = ""
    <XmlAttribute("type")>
    Public type As String = ""
    <XmlAttribute("file")>
    Public file As String = ""
    ''' <summary>
    ''' size is UInt32 here but Long in file_item_element. A dl_item cannot hold a size above
    ''' 4294967295 or a negative size.
    ''' </summary>
    <XmlAttribute("size")>
    Public size As UInt32 = 0
    <XmlAttribute("path")>
    Public path As String = ""

    Public Sub New()

    End Sub

    Public Sub New(ByVal server_id As String, ByVal type As String, ByVal file As String, ByVal size As UInt32)
        Me.server_id = server_id
        Me.type = type
        Me.file = file
        Me.size = size
    End Sub
End Class

Public Class schedule_actions_element
    <XmlElement("sa")>
    Public sa As List(Of sa_element) = New List(Of sa_element)()
End Class

Public Class content_schedule_element

    <XmlAttribute("default_pindex")>
    Public default_pindex As Integer = -1
    <XmlAttribute("default_lindex")>
    Public default_lindex As Integer = -1
    <XmlElement("sched_item")>
    Public sched_items As List(Of sched_item_element) = New List(Of sched_item_element)()
    <XmlAttribute("sync")>
    Public sync As Integer = 0
    <XmlAttribute("cindex")>
    Public cindex As Integer = -1

    Public Sub New()

    End Sub

    Public Sub New(ByVal defaultPLIndex As Integer)
        Me.default_pindex = defaultPLIndex
    End Sub

    Public Sub New(ByVal defaultPLIndex As Integer, ByVal defaultLayoutIndex As Integer)
        Me.default_pindex = defaultPLIndex
        Me.default_lindex = defaultLayoutIndex
    End Sub

    Public Sub New(ByVal defaultPLIndex As Integer, ByVal defaultLayoutIndex As Integer, ByVal sync As Boolean, ByVal cIndex As Integer)
        Me.default_pindex = defaultPLIndex
        Me.default_lindex = defaultLayoutIndex
        Me.sync = CInt(IIf(sync, 1, 0))
        Me.cindex = cIndex
    End Sub
End Class


Public Class file_item_element
    <XmlAttribute("findex")>
    Public findex As Integer = 0
    <XmlAttribute("server_id")>
    Public server_id As Integer = 0
    <XmlAttribute("type")>
    Public type As String = ""
    <XmlAttribute("file")>
    Public file As String = ""
    <XmlAttribute("size")>
    Public size As Long = 0
    <XmlAttribute("path")>
    Public path As String = ""
    <XmlAttribute("md5")>
    Public md5 As String = ""
    <XmlAttribute("eol")>
    Public eol As String = ""
    <XmlAttribute("purge")>
    Public purge As Integer = 0

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The overloads each add more fields in the same order. Fields an overload does not take keep
    ''' their defaults, so md5 and eol stay "" and purge stays 0 unless the nine-argument form is
    ''' used.
    ''' </summary>
    Public Sub New(ByVal server_id As Integer, ByVal type As String, ByVal file As String, ByVal size As Long, ByVal path As String)
        Me.path = path
        Me.server_id = server_id
        Me.type = type
        Me.file = file
        Me.size = size
    End Sub

    Public Sub New(ByVal findex As Integer, ByVal server_id As Integer, ByVal type As String, ByVal file As String, ByVal size As Long, ByVal path As String)
        Me.path = path
        Me.findex = findex
        Me.server_id = server_id
        Me.type = type
        Me.file = file
        Me.size = size
    End Sub

    Public Sub New(ByVal findex As Integer, ByVal server_id As Integer, ByVal type As String, ByVal file As String, ByVal size As Long, ByVal path As String, ByVal md5 As String)
        Me.path = path
        Me.findex = findex
        Me.server_id = server_id
        Me.type = type
        Me.file = file
        Me.size = size
        Me.md5 = md5
    End Sub

    Public Sub New(ByVal findex As Integer, ByVal server_id As Integer, ByVal type As String, ByVal file As String, ByVal size As Long, ByVal path As String, ByVal md5 As String, ByVal eol As String, ByVal purge As Boolean)
        Me.path = path
        Me.findex = findex
        Me.server_id = server_id
        Me.type = type
        Me.file = file
        Me.size = size
        Me.md5 = md5
        Me.eol = eol
        ' Purge is kept as 1 or 0 in the XML, so purge=True becomes purge="1".
        Me.purge = CInt(IIf(purge, 1, 0))
    End Sub


End Class


Public Class day_item_element
    <XmlAttribute("day")>
    Public day As String = ""
    <XmlAttribute("mode")>
    Public mode As String = ""
    <XmlAttribute("time")>
    Public time As String = ""
    <XmlAttribute("tod")>
    Public tod As Integer = 0

    Public Sub New()

    End Sub

    Public Sub New(ByVal day As String, ByVal mode As String, ByVal time As String)
        Me.day = day
        Me.mode = mode
        Me.time = time
    End Sub

    Public Sub New(ByVal day As String, ByVal mode As String, ByVal time As String, ByVal tod As Integer)
        Me.day = day
        Me.mode = mode
        Me.time = time
        Me.tod = tod
    End Sub

    ''' <summary>
    ''' The numbering runs from Sunday=0 to Saturday=6, the same order as System.DayOfWeek, so an
    ''' Integer cast of a DayOfWeek value maps directly. Any number outside 0–6 falls through to
    ''' "su", so 7 becomes "su" and reads back as 0.
    ''' </summary>
    Public Shared Function DayNumberToString(day As Integer) As String
        Select Case day
            Case 0
                Return "su"
            Case 1
                Return "m"
            Case 2
                Return "tu"
            Case 3
                Return "w"
            Case 4
                Return "th"
            Case 5
                Return "f"
            Case 6
                Return "sa"
        End Select
        Return "su"
    End Function

    ''' <summary>
    ''' The match is exact and case-sensitive. "Su", "mo" or "" all fall through to 0, which cannot
    ''' be told apart from a real Sunday.
    ''' </summary>
    Public Shared Function DayStringToNumber(day As String) As Integer
        Select Case day
            Case "su"
                Return 0
            Case "m"
                Return 1
            Case "tu"
                Return 2
            Case "w"
                Return 3
            Case "th"
                Return 4
            Case "f"
                Return 5
            Case "sa"
                Return 6
        End Select
        Return 0
    End Function

End Class


Public Class aoo_item_element
    <XmlAttribute("day")>
    Public day As String = ""
    <XmlAttribute("mode")>
    Public mode As String = ""
    <XmlAttribute("time")>
    Public time As String = ""

    Public Sub New()

    End Sub

    Public Sub New(ByVal day As String, ByVal mode As String, ByVal time As String)
        Me.day = day
        Me.mode = mode
        Me.time = time
    End Sub


    ''' <summary>
    ''' The same code table as day_item_element. The two pairs of functions must be changed
    ''' together, or aoo_item and day_item XML will disagree on day codes.
    ''' </summary>
    Public Shared Function DayNumberToString(day As Integer) As String
        Select Case day
            Case 0
                Return "su"
            Case 1
                Return "m"
            Case 2
                Return "tu"
            Case 3
                Return "w"
            Case 4
                Return "th"
            Case 5
                Return "f"
            Case 6
                Return "sa"
        End Select
        Return "su"
    End Function

    ''' <summary>
    ''' An unknown or differently cased code returns 0, the Sunday value.
    ''' </summary>
    Public Shared Function DayStringToNumber(day As String) As Integer
        Select Case day
            Case "su"
                Return 0
            Case "m"
                Return 1
            Case "tu"
                Return 2
            Case "w"
                Return 3
            Case "th"
                Return 4
            Case "f"
                Return 5
            Case "sa"
                Return 6
        End Select
        Return 0
    End Function
End Class


Public Class cfg_item_element
    <XmlAttribute("name")>
    Public name As String = ""
    <XmlAttribute("data")>
    Public data As String = ""

    Public Sub New()

    End Sub

    Public Sub New(ByVal name As String, ByVal data As String)
        Me.name = name
        Me.data = data
    End Sub
End Class

Public Class dlrequest
    <XmlAttribute("allow")>
    Public allow As Integer = 0

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Turns the Boolean into the 1 or 0 that is written as the allow attribute.
    ''' </summary>
    Public Sub New(ByVal allow_download As Boolean)
        If allow_download Then
            Me.allow = 1
        Else
            Me.allow = 0
        End If
    End Sub

    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "dlrequest")
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As dlrequest
        Return CType(ObjectSerializer.DeSerialize(GetType(dlrequest), xmlString), dlrequest)
    End Function
End Class

Public Class dlrequest_server_element
    <XmlAttribute("id")>
    Public id As String = ""
    <XmlElement("address")>
    Public address As String = ""

    Public Sub New()

    End Sub

    Public Sub New(ByVal id As String)
        Me.id = id
    End Sub
End Class

Public Class sa_element
    ''' <summary>
    ''' Both values are child elements, not attributes, so an sa item is written as an sa element
    ''' holding d and t children.
    ''' </summary>
    <XmlElement("d")>
    Public d As String = ""
    <XmlElement("t")>
    Public t As String = ""
End Class


Public Class content_kiosk_element
    <XmlElement("gpio")>
    Public gpio As kiosk_gpio_element = New kiosk_gpio_element()
End Class

Public Class kiosk_gpio_element
    <XmlElement("gpio_item")>
    Public gpio_items As List(Of gpio_item_element) = New List(Of gpio_item_element)()
End Class

Public Class gpio_item_element
    ''' <summary>
    ''' The XML names are shortened versions of the field names (enb, gidx, tidx). Renaming a field
    ''' here does not change the XML, but changing the attribute string does.
    ''' </summary>
    <XmlAttribute("enb")>
    Public enable As Integer = 0
    <XmlAttribute("gidx")>
    Public gpio_index As Integer = -1
    <XmlAttribute("mode")>
    Public mode As String = ""
    <XmlAttribute("type")>
    Public type As String = ""
    <XmlAttribute("tidx")>
    Public type_index As Integer = -1
    ''' <summary>
    ''' -1 is the default for dur, gpio_index and type_index until the constructor sets them.
    ''' </summary>
    <XmlAttribute("dur")>
    Public dur As Integer = -1

    Public Sub New()

    End Sub

    Public Sub New(ByVal enable As Boolean, ByVal gpio_index As Integer, ByVal mode As String, ByVal type As String, ByVal type_index As Integer, ByVal dur As Integer)
        Me.enable = CInt(IIf(enable, 1, 0))
        Me.gpio_index = gpio_index
        Me.mode = mode
        Me.type = type
        Me.type_index = type_index
        Me.dur = dur
    End Sub
End Class

Public Class content_vbuttons_element
    <XmlAttribute("vbport")>
    Public vbport As Integer = 0
    <XmlAttribute("vbdelay")>
    Public vbdelay As Integer = 0

    <XmlElement("vb_item")>
    Public vb_items As List(Of vb_item_element) = New List(Of vb_item_element)()
End Class

Public Class content_server_element
    <XmlElement("server_item")>
    Public server_items As List(Of server_item_element) = New List(Of server_item_element)()
End Class

Public Class home_server_element
    <XmlAttribute("server")>
    Public server As String = ""
    <XmlElement("server")>
    Public interval As Integer = 0

    Public Sub New()

    End Sub

    Public Sub New(server As String, interval As Integer)
        Me.server = server
        Me.interval = interval
    End Sub
End Class

Public Class auto_on_off_element
    ''' <summary>
    ''' This flag is a Boolean, so XmlSerializer writes it as "true" or "false", not the 0 or 1 used
    ''' by the Integer flags in the other classes.
    ''' </summary>
    <XmlAttribute("enable")>
    Public enable As Boolean = False
    <XmlElement("aoo_item")>
    Public aoo_items As List(Of aoo_item_element) = New List(Of aoo_item_element)()

    Public Sub New()

    End Sub

    Public Sub New(ByVal enable As Boolean)
        Me.enable = enable
    End Sub
End Class

''' <summary>
''' Each command field is Nothing by default, and XmlSerializer omits members that are Nothing. A
''' command_element therefore serializes to only the commands the caller has filled in, which may be
''' none.
''' </summary>
Public Class command_element
    <XmlElement("stop")>
    Public stopCommand As String
    <XmlElement("firmwareUpgrade")>
    Public firmwareUpgrade As String
    <XmlElement("softwareUpgrade")>
    Public softwareUpgrade As String
    <XmlElement("loadApplication")>
    Public loadApplication As String
    <XmlElement("uploadLogs")>
    Public uploadLogs As String
    <XmlElement("playlist")>
    Public playlist As content_playlist_element
    <XmlElement("play")>
    Public playCommand As player_command_element

    Public Sub New()

    End Sub

End Class
