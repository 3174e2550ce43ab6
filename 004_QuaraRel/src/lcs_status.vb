' Describes one player's status report as XML, with player_status as the root, serialized as
' pstatus, nesting content, download, error, playing, storage, network and extended-status
' elements. Its Serialize and DeSerialize both pass the root name pstatus to ObjectSerializer, so
' the cached serializer is used and the root differs from the class name. Flags travel as 0/1
' integers rather than Booleans. Every child element field starts as a new instance, so a fresh
' status writes each element.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Xml.Serialization

''' <summary>Describes the current status of an individual player.</summary>
Public Class player_status

    Sub New()

    End Sub

    Sub New(ByVal id As String, ByVal videoOn As Boolean, ByVal haveError As Boolean, ByVal tstamp As DateTime, ByVal downloading As Boolean)
        attr_id = id
        ' Booleans become 1 or 0 here, so videoOn True writes video="1"; the same mapping applies
        ' to error and dl.
        attr_video = If(videoOn, 1, 0)
        attr_error = If(haveError, 1, 0)
        attr_tstamp = tstamp
        attr_downloading = If(downloading, 1, 0)
    End Sub

    <XmlAttribute("id")> Public attr_id As String = ""
    <XmlAttribute("video")> Public attr_video As Integer = 0
    <XmlAttribute("error")> Public attr_error As Integer = 0
    ''' <summary>
    ''' Written in XML Schema dateTime form under the short attribute name t.
    ''' </summary>
    <XmlAttribute("t")> Public attr_tstamp As DateTime
    <XmlAttribute("dl")> Public attr_downloading As Integer = 0
    ''' <summary>
    ''' aoff, nopl, schpl and empl are set by neither constructor and stay 0 until assigned
    ''' directly.
    ''' </summary>
    <XmlAttribute("aoff")> Public attr_auto_off As Integer = 0
    <XmlAttribute("nopl")> Public attr_no_pl As Integer = 0
    <XmlAttribute("schpl")> Public attr_scheduled_pl As Integer = 0
    <XmlAttribute("empl")> Public attr_empty_pl As Integer = 0
    <XmlAttribute("xv")> Public xapp_version As String = ""
    <XmlAttribute("fw")> Public fw_version As String = ""
    <XmlAttribute("cs_id")> Public cs_id As String = ""
    <XmlAttribute("cfg_id")> Public cfg_id As String = ""

    ''' <summary>Active content identification.</summary>
    <XmlElement("active_content")> Public active_content As New player_status_content

    ''' <summary>Pending content identification.</summary>
    <XmlElement("pending_content")> Public pending_content As New player_status_content

    ''' <summary>Download element.</summary>
    <XmlElement("download")> Public download As New player_status_download

    ''' <summary>Errors list.</summary>
    <XmlElement("error")> Public errors As New List(Of player_status_error)

    ''' <summary>Playing element.</summary>
    <XmlElement("playing")> Public playing As New player_status_playing

    ''' <summary>Storage elements.</summary>
    <XmlElement("storage")> Public storage As New player_status_storage

    ''' <summary>Network elements.</summary>
    <XmlElement("network")> Public network As New player_status_network

    ''' <summary>Extended status elements.</summary>
    <XmlElement("extstat")> Public extstat As New player_status_extstat

    ''' <summary>
    ''' Though declared after the elements, this is still written as the mus attribute on the
    ''' pstatus root, since attributes do not follow field order.
    ''' </summary>
    <XmlAttribute("mus")> Public attr_music As Integer = 0

    ' Assemble the resulting xml string
    Public Function Serialize() As String
        ' The root name pstatus must match the one DeSerialize passes below, or reading back fails
        ' and returns Nothing.
        Return ObjectSerializer.Serialize(Me, "pstatus")
    End Function

    ' De-serializes an xml string into this object type
    Public Shared Function DeSerialize(ByVal xmlString As String) As player_status
        ' Needs the root-name overload because the class name player_status differs from the
        ' pstatus root; a failed read comes back as Nothing.
        Return CType(ObjectSerializer.DeSerialize(GetType(player_status), xmlString, "pstatus"), player_status)
    End Function

End Class

''' <summary>Player status content element, indicating content in the status.</summary>
Public Class player_status_content

    Sub New()

    End Sub

    Sub New(ByVal name As String, ByVal pl As String, ByVal layout As String)
        attr_name = name
        attr_pl = pl
        attr_layout = layout
        ' The three-argument form clears id explicitly; pl_id, layout_id, ch_name and ch_id are
        ' set by neither constructor and stay empty strings, written as empty attributes.
        attr_id = ""
    End Sub

    Sub New(ByVal name As String, ByVal pl As String, ByVal layout As String, ByVal id As String)
        attr_name = name
        attr_pl = pl
        attr_layout = layout
        attr_id = id
    End Sub

    <XmlAttribute("name")> Public attr_name As String = ""
    <XmlAttribute("pl")> Public attr_pl As String = ""
    <XmlAttribute("pl_id")> Public attr_pl_id As String = ""
    <XmlAttribute("layout")> Public attr_layout As String = ""
    <XmlAttribute("id")> Public attr_id As String = ""
    <XmlAttribute("layout_id")> Public attr_layout_id As String = ""
    <XmlAttribute("ch_name")> Public attr_ch_name As String = ""
    <XmlAttribute("ch_id")> Public attr_ch_id As String = ""

End Class

''' <summary>Player error element.</summary>
Public Class player_status_error

    Sub New()

    End Sub

    Sub New(ByVal errCode As Integer, ByVal errText As String)
        attr_code = errCode
        attr_text = errText
    End Sub

    ''' <summary>
    ''' Each instance in errors becomes one error element under pstatus; the error attribute on the
    ''' same root does not clash, since XML keeps attribute and element names apart.
    ''' </summary>
    <XmlAttribute("code")> Public attr_code As Integer = 0
    <XmlAttribute("text")> Public attr_text As String = ""

End Class

''' <summary>
''' Written as the extstat element carrying ptype and plabel attributes.
''' </summary>
Public Class player_status_extstat

    Sub New()

    End Sub

    Sub New(ByVal player_type As String, ByVal player_label As String)
        attr_player_type = player_type
        attr_player_label = player_label
    End Sub

    <XmlAttribute("ptype")> Public attr_player_type As String = ""
    <XmlAttribute("plabel")> Public attr_player_label As String = ""

End Class

Public Class player_status_download

    ''' <summary>
    ''' Values mirror the integer codes stored in state, so CInt(DL_STATE.COMPLETE) gives 2; state
    ''' itself stays Integer, so nothing limits it to 0 to 3.
    ''' </summary>
    Public Enum DL_STATE
        IDLE = 0
        ACTIVE = 1
        COMPLETE = 2
        DL_ERROR = 3
    End Enum

    Sub New()

    End Sub

    Sub New(ByVal state As Integer, ByVal enabled As Integer, ByVal file As String, ByVal total_count As Integer, ByVal priority_count As String, ByVal error_code As Integer)
        Me.state = state
        Me.enabled = enabled
        Me.file = file
        ' total_count is stored in pending_count, which is written as the tot attribute.
        Me.pending_count = total_count
        Me.priority_count = priority_count
        Me.error_code = error_code
    End Sub

    <XmlAttribute("state")> Public state As Integer = 0 ' 0 idle, 1 active, 2 complete, 3 error
    <XmlAttribute("enb")> Public enabled As Integer = 0 ' 0 - disabled, 1 enabled
    <XmlAttribute("file")> Public file As String = ""
    <XmlAttribute("tot")> Public pending_count As Integer = 0
    <XmlAttribute("pri")> Public priority_count As String = "" ' non-zero if there are files to be downloaded are programmatic (time critical)
    <XmlAttribute("ec")> Public error_code As Integer = 0

End Class

''' <summary>Player playing element.</summary>
Public Class player_status_playing

    Sub New()

    End Sub

    Sub New(ByVal video_name As String, ByVal layout_name As String)
        attr_video_name = video_name
        attr_layout_name = layout_name
    End Sub

    <XmlAttribute("video")> Public attr_video_name As String = ""
    <XmlAttribute("layout")> Public attr_layout_name As String = ""

End Class

''' <summary>Player storage element.</summary>
Public Class player_status_storage

    Sub New()

    End Sub

    ''' <summary>
    ''' Sizes are whole megabytes held as Integer.
    ''' </summary>
    Sub New(ByVal totalMB As Integer, ByVal freeMB As Integer)
        attr_totalMB = totalMB
        attr_freeMB = freeMB
    End Sub

    <XmlAttribute("totalMB")> Public attr_totalMB As Integer = 0
    <XmlAttribute("freeMB")> Public attr_freeMB As Integer = 0

End Class
