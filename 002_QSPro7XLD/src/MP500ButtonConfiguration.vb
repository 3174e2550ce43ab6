' Holds a media player's button and idle-loop settings, stores them as XML, and writes them out as
' a key=value text file. Each button entry and the single idle-loop entry keep their source as
' plain strings (type, value, play mode). ButtonSourceType and IdleLoopSourceType map those
' strings onto an enum. The Parse/MakeFriendly pairs convert between readable value strings and
' their parts. MakeMP700ConfigFile walks the button list by index, uses ParseTunerString for tuner
' entries and the fixed playlist-name helpers for playlist entries, so a button's position decides
' its output key and playlist name.
Imports System.Xml.Serialization
Imports System.IO


Public Class MP500ButtonConfiguration

    Private m_Name As String = ""
    ''' <summary>
    ''' List position is the button number: index 0 becomes "video1" and "PL_gpio1" in the generated
    ''' file.
    ''' </summary>
    Private m_ButtonList As New List(Of MP500SingleButtonConfig)
    ''' <summary>
    ''' Starts as a default instance, so the idle-loop readers can use its fields without a null
    ''' check unless a caller assigns Nothing.
    ''' </summary>
    Private m_IdleLoop As New MP500IdleLoopConfig()

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the live list, so callers that add or remove entries change this
    ''' configuration directly.
    ''' </summary>
    Public Property ButtonConfigurationList() As List(Of MP500SingleButtonConfig)
        Get
            Return m_ButtonList
        End Get
        Set(ByVal value As List(Of MP500SingleButtonConfig))
            m_ButtonList = value
        End Set
    End Property

    Public Property IdleLoopConfiguration() As MP500IdleLoopConfig
        Get
            Return m_IdleLoop
        End Get
        Set(ByVal value As MP500IdleLoopConfig)
            m_IdleLoop = value
        End Set
    End Property

    ''' <summary>
    ''' playlist_layout stands for the stored string "playlist+layout", because "+" cannot appear in
    ''' an enum name.
    ''' </summary>
    Public Enum MP500SourceTypes
        video
        playlist
        tuner
        unknown
        playlist_layout
    End Enum

    ''' <summary>
    ''' An index at or beyond Count gives unknown. Matching is exact and case-sensitive, so "Video"
    ''' or " video" also gives unknown.
    ''' </summary>
    Public Function ButtonSourceType(ByVal ButtonIndex As Integer) As MP500SourceTypes
        If m_ButtonList.Count > ButtonIndex Then
            If m_ButtonList(ButtonIndex).SourceType = "playlist" Then
                Return MP500SourceTypes.playlist
            Else
                If m_ButtonList(ButtonIndex).SourceType = "video" Then
                    Return MP500SourceTypes.video
                Else
                    If m_ButtonList(ButtonIndex).SourceType = "tuner" Then
                        Return MP500SourceTypes.tuner
                    Else
                        If m_ButtonList(ButtonIndex).SourceType = "playlist+layout" Then
                            Return MP500SourceTypes.playlist_layout
                        Else
                            Return MP500SourceTypes.unknown
                        End If
                    End If
                End If
            End If
        Else
            Return MP500SourceTypes.unknown
        End If
    End Function

    ''' <summary>
    ''' Same string-to-enum mapping as ButtonSourceType, applied to the single idle-loop entry.
    ''' </summary>
    Public Function IdleLoopSourceType() As MP500SourceTypes
        If m_IdleLoop.SourceType = "playlist" Then
            Return MP500SourceTypes.playlist
        Else
            If m_IdleLoop.SourceType = "video" Then
                Return MP500SourceTypes.video
            Else
                If m_IdleLoop.SourceType = "tuner" Then
                    Return MP500SourceTypes.tuner
                Else
                    If m_IdleLoop.SourceType = "playlist+layout" Then
                        Return MP500SourceTypes.playlist_layout
                    Else
                        Return MP500SourceTypes.unknown
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds a new serializer on each call and writes to an in-memory StringWriter. The XML
    ''' declaration therefore names UTF-16, the writer's encoding.
    ''' </summary>
    Public Function Serialize() As String
        Dim x As New XmlSerializer(GetType(MP500ButtonConfiguration))
        Dim sw As New StringWriter
        x.Serialize(sw, Me)

        Return sw.ToString
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As MP500ButtonConfiguration
        Dim x As New XmlSerializer(GetType(MP500ButtonConfiguration))
        Dim sr As New StringReader(xmlString)
        Dim retVal As MP500ButtonConfiguration

        ' Any deserialization failure, such as malformed XML or the wrong root element, returns an
        ' empty default configuration instead of throwing. The caller cannot tell bad input from
        ' an empty configuration by the result alone.
        Try
            retVal = CType(x.Deserialize(sr), MP500ButtonConfiguration)
        Catch ex As Exception
            retVal = New MP500ButtonConfiguration
        End Try
        sr.Close()


        Return retVal
    End Function

    ''' <summary>
    ''' Needs exactly one comma; otherwise it returns False and leaves the ByRef arguments
    ''' unchanged. "5, 10 seconds" gives Channel "5", duration "10", playAlways False. "5, play
    ''' always" gives duration "0", playAlways True.
    ''' </summary>
    Public Shared Function ParseTunerString(ByVal tunerStr As String, ByRef Channel As String, ByRef duration As String, ByRef playAlways As Boolean) As Boolean
        'input string format : channel, 10 seconds
        'Note: in V1.2.6.0, the string was channel, 10 - <not set>
        Dim S As String
        'parse the string to create the tuner command
        Dim SList() As String = tunerStr.Split(CChar(","))

        If SList.Length = 2 Then
            Channel = SList(0).Trim
            If SList(1).Contains("play always") Then
                playAlways = True
                duration = "0"
            Else
                S = SList(1).Trim
                ' Strips the unit after trimming: "10 seconds" becomes "10". Text without "
                ' seconds" passes through unchanged.
                duration = S.Replace(" seconds", "")
                playAlways = False
            End If
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Inverse of ParseTunerString. In the play-always form the format string has no {1}, so
    ''' duration is dropped.
    ''' </summary>
    Public Shared Function MakeFriendlyTunerString(ByVal Channel As String, ByVal duration As String, ByVal playAlways As Boolean) As String
        If Not playAlways Then
            Return String.Format("{0}, {1} seconds", Channel, duration)
        Else
            Return String.Format("{0}, play always", Channel, duration)
        End If
    End Function

    ''' <summary>
    ''' "PL+TV, 15s timeout" yields plName "PL", layoutName "TV", timeout 15, and returns True.
    ''' Input with no comma, such as "PL+TV", still fills the names but returns False with timeout
    ''' 0.
    ''' </summary>
    Public Shared Function ParsePlaylistLayoutString(ByVal inputString As String,
                                                     ByRef plName As String,
                                                     ByRef layoutName As String,
                                                     ByRef timeout As Integer) As Boolean

        'params for mpConfig : layoutname=TV, video1=PL_Video2+TV, 15s timeout
        'params for ButtonConf file : playlist+layout+timeout = "Video 1 Lyt+Layou, 15 seconds"

        layoutName = ""
        ' Outputs are reset first, so every return path leaves defined values.
        plName = ""
        timeout = 0

        Dim SList() As String = inputString.Split(CChar(","))

        If SList.Length = 2 Then        ' Playlist+Layout, 15 seconds  OR just playlist or layout by itself
            Dim S As String

            If SList(0).Length <> 0 Then
                Dim SList2() As String = SList(0).Split(CChar("+"))
                ' Only the first two "+" parts are used, and names are not trimmed.
                If SList2.Length > 0 Then plName = SList2(0)
                If SList2.Length > 1 Then layoutName = SList2(1)
            End If

            S = SList(1).Trim
            ' Keeps the text before the first "s". "15s timeout" becomes "15", and "15 seconds"
            ' becomes "15 ", which still parses because trailing spaces are allowed. No "s", or an
            ' "s" at position 0, leaves timeout 0, as does a failed parse.
            Dim idx As Integer = S.IndexOf(CChar("s"))
            If idx > 0 Then
                S = S.Remove(idx)
                Integer.TryParse(S, timeout)
            End If
            ' Returns True whenever there is exactly one comma, even if the names or the timeout
            ' came out empty.
            Return True

        Else

            'no valid playlist or layout was entered
            If SList.Length = 1 AndAlso SList(0).Length <> 0 Then
                Dim SList2() As String = SList(0).Split(CChar("+"))
                If SList2.Length > 0 Then plName = SList2(0)
                If SList2.Length > 1 Then layoutName = SList2(1)
            End If
            Return False

        End If

    End Function

    ''' <summary>
    ''' A zero timeout drops the suffix. ParsePlaylistLayoutString reads the result "A+B" back with
    ''' both names but returns False.
    ''' </summary>
    Public Shared Function MakeFriendlyPlaylistLayoutString(ByVal playlistName As String, ByVal layoutName As String, ByVal timeout As Integer) As String
        If timeout <> 0 Then
            Return String.Format("{0}+{1}, {2}s timeout", playlistName, layoutName, timeout.ToString)
        Else
            Return String.Format("{0}+{1}", playlistName, layoutName)
        End If
    End Function

    ''' <summary>
    ''' Always emits eight video lines; entries past index 7 are ignored. Missing or disabled
    ''' buttons give an empty "videoN=" line. Loop mode adds a "modeN=1" line after the button's
    ''' line.
    ''' </summary>
    Public Function MakeMP700ConfigFile() As String

        Dim outputStr As String = ""
        Dim sourceType As String
        Dim sourceValue As String
        Dim playMode As String
        Dim ButtonEnabled As Boolean

        'build the MP700 button section
        For idx As Integer = 0 To 7

            ' The key is written before the checks, so skipped buttons still produce an empty key.
            outputStr &= "video" & (idx + 1).ToString & "="

            If idx >= m_ButtonList.Count Then
                outputStr &= vbCrLf
                Continue For
            End If

            ButtonEnabled = m_ButtonList(idx).Enabled
            sourceType = m_ButtonList(idx).SourceType
            sourceValue = m_ButtonList(idx).SourceValue
            playMode = m_ButtonList(idx).PlayMode

            If Not ButtonEnabled Then
                outputStr &= vbCrLf
                Continue For
            End If

            If sourceType = "video" Then
                If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then outputStr &= sourceValue
                If playMode = "loop" Then
                    outputStr &= vbCrLf
                    outputStr &= "mode" & (idx + 1).ToString & "=1"
                End If
            Else
                If sourceType = "playlist" Then
                    ' Writes the fixed name PL_gpioN, not the stored value. The value only decides
                    ' whether anything is written.
                    If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then outputStr &= GetButtonPLName(idx)
                Else
                    If sourceType = "playlist+layout" Then
                        If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then outputStr &= GetButtonPLName(idx)
                    Else
                        If sourceType = "tuner" Then
                            Dim Ch As String = ""
                            Dim duration As String = ""
                            Dim playAlways As Boolean
                            ' The result is ignored. If the string does not split into two parts,
                            ' Ch and duration stay empty and the line becomes "tuner,,".
                            ParseTunerString(sourceValue, Ch, duration, playAlways)

                            outputStr &= "tuner," & Ch & "," & duration

                            ' A duration of "0" comes from "play always"; that or a button set
                            ' to loop writes mode 1 below.
                            If duration = "0" OrElse playMode = "loop" Then
                                outputStr &= vbCrLf
                                outputStr &= "mode" & (idx + 1).ToString & "=1"
                            End If
                        End If
                    End If
                End If
            End If
            ' Each button's output ends here. A looping video button gives "video3=clip", a line
            ' break, "mode3=1", and a line break.
            outputStr &= vbCrLf
        Next

        'build the loopVideo line
        ButtonEnabled = m_IdleLoop.Enabled
        sourceType = m_IdleLoop.SourceType
        sourceValue = m_IdleLoop.SourceValue

        ' The idle loop gets no mode line, and its play mode is never read. A tuner source writes
        ' only the channel, with no duration.
        outputStr &= "loopVideo="
        If ButtonEnabled Then
            If sourceType = "video" Then
                If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then outputStr &= sourceValue
            Else
                If sourceType = "playlist" Then
                    If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then outputStr &= GetLoopPLName()
                Else
                    If sourceType = "playlist+layout" Then
                        If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then outputStr &= GetLoopPLName()
                    Else
                        If sourceType = "tuner" Then
                            Dim Ch As String = ""
                            Dim duration As String = ""
                            Dim playAlways As Boolean
                            ParseTunerString(sourceValue, Ch, duration, playAlways)


                            outputStr &= "tuner," & Ch
                        End If
                    End If
                End If
            End If
        End If
        outputStr &= vbCrLf


        Return outputStr

    End Function

    ''' <summary>
    ''' 1-based numbering: button 0 gives "PL_gpio1".
    ''' </summary>
    Public Shared Function GetButtonPLName(ByVal zeroBasedButton As Integer) As String
        'PL names for each button : PL_gpio<button_number>
        Return String.Format("PL_gpio{0}", zeroBasedButton + 1)
    End Function

    Public Shared Function GetLoopPLName() As String
        Return "PL_Loop"
    End Function

    Public Shared Function GetLoopLayoutVideoPLName() As String
        Return "PL_vidLoop"
    End Function

    ''' <summary>
    ''' Same 1-based numbering: button 0 gives "PL_vid1".
    ''' </summary>
    Public Shared Function GetButtonLayoutVideoPLName(ByVal zeroBasedButton As Integer) As String
        Return String.Format("PL_vid{0}", zeroBasedButton + 1)
    End Function

End Class


''' <summary>
''' Its public fields go to XML as elements. SourceType must hold one of "video", "playlist",
''' "tuner" or "playlist+layout" to map to a known type.
''' </summary>
Public Class MP500IdleLoopConfig

    Public Enabled As Boolean = False
    Public SourceType As String = ""
    Public SourceValue As String = ""
    Public PlayMode As String = ""

End Class

''' <summary>
''' Same shape as the idle-loop entry, with one instance per button in ButtonConfigurationList.
''' </summary>
Public Class MP500SingleButtonConfig

    Public Enabled As Boolean = False
    Public SourceType As String = ""
    Public SourceValue As String = ""
    Public PlayMode As String = ""

End Class
