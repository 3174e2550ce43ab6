' Turns the player configuration classes below to and from XML text through the shared
' ObjectSerializer helpers. Each element class maps public fields onto XML attributes or child
' elements, with player at the top holding commands, playlist, content, configuration and option
' elements. Serialize and the root-name overload of DeSerialize draw from one lock-guarded cache
' of XmlSerializer instances keyed by type and root name. Every element class keeps a
' parameterless constructor so XmlSerializer can create instances while reading.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Public Class ObjectSerializer
    ''' <summary>
    ''' Shared by all callers, and entries are only ever added, so one serializer per type and
    ''' root-name pair is kept for the life of the process.
    ''' </summary>
    Private Shared ReadOnly serializerCache As New Dictionary(Of String, XmlSerializer)

    Private Shared Function GetSerializer(ByVal type As Type, ByVal rootname As String) As XmlSerializer
        ' The null character keeps the two parts apart, so player with root pstatus and player
        ' with root player become two distinct keys.
        Dim key As String = type.AssemblyQualifiedName & vbNullChar & rootname
        ' Lookup and insert share one lock because Dictionary is not safe for concurrent writes.
        SyncLock serializerCache
            Dim ser As XmlSerializer = Nothing
            If Not serializerCache.TryGetValue(key, ser) Then
                ' Runs only on a cache miss; the root attribute makes the outer element take the
                ' name rootname instead of the type name.
                ser = New XmlSerializer(type, New XmlRootAttribute(rootname))
                serializerCache(key) = ser
            End If
            Return ser
        End SyncLock
    End Function

    ''' <summary>
    ''' Serializes an object.
    ''' </summary>
    Public Shared Function Serialize(ByVal ObjectToSerialize As Object, ByVal rootname As String) As String
        Dim nameSpaces As XmlSerializerNamespaces
        Dim Result As String
        Dim ObjectType As Type = ObjectToSerialize.[GetType]()
        Dim xmlserial As XmlSerializer = GetSerializer(ObjectType, rootname)
        Dim setting As New XmlWriterSettings()
        setting.OmitXmlDeclaration = True
        setting.Indent = True
        setting.Encoding = System.Text.Encoding.UTF8

        Result = ""

        Dim stringWriter As New XMLStringWriter(System.Text.Encoding.UTF8)
        Dim xmlTW As XmlWriter = XmlWriter.Create(stringWriter, setting)
        nameSpaces = New XmlSerializerNamespaces()
        ' Registering the empty prefix for the empty namespace stops the serializer from adding
        ' its default xsi and xsd namespace declarations to the root element.
        nameSpaces.Add(String.Empty, String.Empty)
        xmlserial.Serialize(xmlTW, ObjectToSerialize, nameSpaces)
        Result = stringWriter.ToString()
        xmlTW.Close()
        stringWriter.Close()

        Return Result
    End Function

    ''' <summary>
    ''' Deserializes an object.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal type As Type, ByVal xmlString As String) As Object
        ' Builds a fresh serializer with no root override, so the root element must carry the
        ' type's own name; player XML works because player.Serialize writes the root player.
        Dim xmlserial As New XmlSerializer(type)
        Dim xmlTxtR As New StringReader(xmlString)

        Dim result As Object
        Try
            result = xmlserial.Deserialize(xmlTxtR)
        Catch ex As Exception
            result = Nothing
        End Try
        xmlTxtR.Close()

        Return result
    End Function

    ''' <summary>
    ''' Deserializes an object.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal type As Type, ByVal xmlString As String, ByVal rootname As String) As Object
        Dim xmlserial As XmlSerializer = GetSerializer(type, rootname)
        Dim xmlTxtR As New StringReader(xmlString)

        Dim result As Object

        Try
            result = xmlserial.Deserialize(xmlTxtR)
        Catch ex As Exception
            result = Nothing
        End Try
        xmlTxtR.Close()

        Return result
    End Function


End Class

''' <summary>
''' Player command element, i.e., the first tier.
''' </summary>
Public Class player

    <XmlAttribute("activated")> _
    Public activated As Boolean

    ''' <summary>
    ''' XmlElement on a list writes each entry as its own command element directly under player,
    ''' with no wrapper element, and reading collects every command element back into the list in
    ''' order.
    ''' </summary>
    <XmlElement("command")> _
    Public commands As New List(Of player_command_element)

    <XmlElement("current_playlist")> _
    Public current_playlist As player_current_playlist_element

    <XmlElement("next_playlist")> _
    Public next_playlist As player_next_playlist_element

    <XmlElement("content")> _
    Public content As player_content_element

    <XmlElement("configuration")> _
    Public configuration As player_configuration_element

    <XmlElement("options")> _
    Public options As player_options_element

    ' Assemble the resulting xml string
    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "player")
    End Function

    ' De-serializes an xml string into this object type
    Public Shared Function DeSerialize(ByVal xmlString As String) As player
        ' CType of a Nothing result stays Nothing, so callers must check for it when the XML could
        ' not be read.
        Return CType(ObjectSerializer.DeSerialize(GetType(player), xmlString), player)
    End Function

End Class

''' <summary>
''' Player command element (second tier).
''' </summary>
Public Class player_command_element

    ''' <summary>
    ''' Declaring the two-argument constructor removes the implicit parameterless one, so this empty
    ''' one is kept for XmlSerializer to create instances.
    ''' </summary>
    Sub New()
    End Sub

    Sub New(ByVal name As String, ByVal data As String)
        Me.name = name
        Me.data = data
    End Sub

    ''' <summary>
    ''' The empty-string default means an unset name is written as name="" rather than left out,
    ''' since only Nothing strings are skipped.
    ''' </summary>
    <XmlAttribute("name")> _
    Public name As String = ""

    <XmlElement("data")>
    Public data As String = ""

End Class


''' <summary>
''' Player current_playlist element.
''' </summary>
Public Class player_current_playlist_element

    Sub New()
    End Sub

    Sub New(ByVal id As String)
        Me.id = id
    End Sub

    <XmlAttribute("id")> _
    Public id As String = ""

End Class


''' <summary>
''' Player next_playlist element.
''' </summary>
Public Class player_next_playlist_element

    Sub New()
    End Sub

    Sub New(ByVal id As String, ByVal startTime As DateTime)
        Me.id = id
        Me.start_time = startTime
    End Sub

    <XmlAttribute("id")> _
    Public id As String = ""

    <XmlAttribute("start_time")> _
    Public start_time As DateTime

End Class

''' <summary>
''' Player content element.
''' </summary>
Public Class player_content_element

    Sub New()
    End Sub

    Sub New(ByVal id As String)
        Me.id = id
    End Sub

    <XmlAttribute("id")> _
    Public id As String = ""

End Class


''' <summary>
''' Player configuration element.
''' </summary>
Public Class player_configuration_element

    Sub New()
    End Sub

    Sub New(ByVal id As String)
        Me.id = id
    End Sub

    <XmlAttribute("id")> _
    Public id As String = ""

End Class


''' <summary>
''' Player options element.
''' </summary>
Public Class player_options_element

    Sub New()
    End Sub

    Sub New(ByVal dl_permitted As Boolean, ByVal mode As String)
        Me.dl_permitted = dl_permitted
        Me.mode = mode
    End Sub


    <XmlAttribute("dl_permitted")> _
    Public dl_permitted As Boolean = False

    '' simple, advanced, dig_sig
    <XmlAttribute("mode")> _
    Public mode As String = ""

End Class

''' <summary>
''' Playlist item element.
''' </summary>
Public Class pl_item_element

    Sub New()
    End Sub

    Sub New(ByVal type As String, ByVal findex As Integer, ByVal duration As Long)
        Me.type = type
        Me.findex = findex
        Me.duration = duration
    End Sub

    <XmlAttribute("type")> _
    Public type As String = ""

    <XmlAttribute("findex")> _
    Public findex As Integer = 0

    ''' <summary>
    ''' Defaults to 30 when not given; the field is named duration but is written as the dur
    ''' attribute.
    ''' </summary>
    <XmlAttribute("dur")> _
    Public duration As Long = 30

End Class

''' <summary>
''' Layout file element.
''' </summary>
Public Class lo_file_element

    Sub New()
    End Sub

    Sub New(ByVal type As String, ByVal findex As Integer)
        Me.type = type
        Me.findex = findex
    End Sub

    <XmlAttribute("type")> _
    Public type As String = ""

    <XmlAttribute("findex")> _
    Public findex As Integer = 0

End Class

''' <summary>
''' Layout playlist item element.
''' </summary>
Public Class lo_pl_item_element

    Sub New()
    End Sub

    Sub New(ByVal url As String, ByVal dur As Integer)
        Me.url = url
        Me.dur = dur
    End Sub

    <XmlAttribute("url")> _
    Public url As String = ""

    ''' <summary>
    ''' Defaults to -1 when the constructor is not used, unlike pl_item_element, whose dur defaults
    ''' to 30.
    ''' </summary>
    <XmlAttribute("dur")> _
    Public dur As Integer = -1

End Class

''' <summary>
''' Logging element.
''' </summary>
Public Class logging_element

    Sub New()
    End Sub

    Sub New(ByVal enable As Boolean, ByVal server As String, ByVal interval As Integer, ByVal offset As Integer, ByVal autoOffset As Boolean)
        Me.enable = enable
        Me.server = server
        Me.interval = interval
        Me.offset = offset
        Me.auto_offset = autoOffset
    End Sub

    <XmlAttribute("enable")> _
    Public enable As Boolean = False

    ''' <summary>
    ''' With no initializer, server stays Nothing when unset and is then omitted from the XML, while
    ''' every other attribute here is always written.
    ''' </summary>
    <XmlAttribute("server")> _
    Public server As String

    <XmlAttribute("interval")> _
    Public interval As Integer = 0

    <XmlAttribute("offset")> _
    Public offset As Integer = 0

    ''' <summary>
    ''' Defaults to True, so a logging element read from XML without auto_offset still has it
    ''' switched on.
    ''' </summary>
    <XmlAttribute("auto_offset")> _
    Public auto_offset As Boolean = True

End Class
