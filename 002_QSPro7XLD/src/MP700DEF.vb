''' <summary>
''' Holds player-side constants and the table of video modes. The shared constructor calls
''' PopulateVideoModes once, filling the shared VideoModes list in a fixed order before VideoModes
''' is first read. VideoMode has two constructors taking the same name and number in either order,
''' and every entry here passes the name first. Numbers are unique across the list, but five names
''' occur twice, such as VESA_1280x768x60 with 3 and 22, so a name alone does not pick one number.
''' The HDMI_CAV 1080p60, 1080i60 and 720p60 entries carry 8, 9 and 10, the STANDARD_*_MODE_NUM
''' values.
''' </summary>
Public Class MP700DEF

    Public Structure VideoMode
        Public modeNumber As Integer
        Public modeName As String
        Public Sub New(ByVal Num As Integer, ByVal Name As String)
            modeNumber = Num
            modeName = Name
        End Sub
        Public Sub New(ByVal Name As String, ByVal Num As Integer)
            modeNumber = Num
            modeName = Name
        End Sub
    End Structure

    Public Shared VideoModes As New List(Of VideoMode)

    'the port number the QSPro can connect to the player on
    Public Const XMPORT As Integer = 12889
    Public Const BROWSER_FULL_WIDTH As Integer = 1366    'how wide should we configure the html browser for
    Public Const BROWSER_FULL_HEIGHT As Integer = 768    '(ditto height)
    Public Const STANDARD_1080p_MODE_NUM As Integer = 8
    Public Const STANDARD_1080i_MODE_NUM As Integer = 9
    Public Const STANDARD_720p_MODE_NUM As Integer = 10

    'define the various video modes
    Shared Sub New()
        'base video modes
        PopulateVideoModes()
    End Sub

    Public Enum MP700VideoModes

        Normal
        Wide
        Anamorphic
        Fill
    End Enum

    Private Shared Sub PopulateVideoModes()
        VideoModes.Add(New VideoMode("HDMI_720p50", 13))
        VideoModes.Add(New VideoMode("RGB_1080i50", 6))
        VideoModes.Add(New VideoMode("HDMI_1080i50", 7))
        VideoModes.Add(New VideoMode("HDMI_1080p50", 34))
        VideoModes.Add(New VideoMode("HDMI_480p60", 11))
        VideoModes.Add(New VideoMode("HDMI_480i60", 12))
        VideoModes.Add(New VideoMode("HDMI_576p50", 14))
        VideoModes.Add(New VideoMode("640x480p59", 15))
        VideoModes.Add(New VideoMode("640x480p60", 16))
        VideoModes.Add(New VideoMode("HDMI_480p59", 17))
        VideoModes.Add(New VideoMode("HDMI_720p59", 18))
        VideoModes.Add(New VideoMode("HDMI_1080i59", 19))
        VideoModes.Add(New VideoMode("2880x240", 26))
        VideoModes.Add(New VideoMode("1440x480p59", 27))
        VideoModes.Add(New VideoMode("1440x480p60", 28))
        VideoModes.Add(New VideoMode("HDMI_1080p59", 29))
        VideoModes.Add(New VideoMode("720x288p", 30))
        VideoModes.Add(New VideoMode("2880x576i50", 31))
        VideoModes.Add(New VideoMode("HDMI_2880x288p50", 32))
        VideoModes.Add(New VideoMode("1440x576i50", 33))
        VideoModes.Add(New VideoMode("HDMI_1080p23", 35))
        VideoModes.Add(New VideoMode("1080p24", 36))
        VideoModes.Add(New VideoMode("1080p25", 37))
        VideoModes.Add(New VideoMode("1080p29", 38))
        VideoModes.Add(New VideoMode("1080p30", 39))
        VideoModes.Add(New VideoMode("2880x480p59", 40))
        VideoModes.Add(New VideoMode("2880x480p", 41))
        VideoModes.Add(New VideoMode("2880x576p50", 42))
        VideoModes.Add(New VideoMode("1080i50_1250", 43))
        VideoModes.Add(New VideoMode("1080i100", 44))
        VideoModes.Add(New VideoMode("720p100", 45))
        VideoModes.Add(New VideoMode("576p100", 46))
        VideoModes.Add(New VideoMode("576i100", 47))
        VideoModes.Add(New VideoMode("1080i119", 48))
        VideoModes.Add(New VideoMode("1080i120", 49))
        VideoModes.Add(New VideoMode("HDMI_CAV_1080p60", 8))
        VideoModes.Add(New VideoMode("HDMI_CAV_1080i60", 9))
        VideoModes.Add(New VideoMode("HDMI_CAV_720p60", STANDARD_720p_MODE_NUM))
        VideoModes.Add(New VideoMode("COMPONENT_480p60", 53))
        VideoModes.Add(New VideoMode("COMPONENT_1080p60", 50))
        VideoModes.Add(New VideoMode("COMPONENT_1080i60", 51))
        VideoModes.Add(New VideoMode("COMPONENT_720p60", 52))
        VideoModes.Add(New VideoMode("COMPONENT_1080p50", 60))
        VideoModes.Add(New VideoMode("COMPONENT_1080i50", 61))
        VideoModes.Add(New VideoMode("COMPONENT_720p50", 62))
        VideoModes.Add(New VideoMode("COMPONENT_576p50", 63))
        VideoModes.Add(New VideoMode("VESA_1280x768x60", 3))
        VideoModes.Add(New VideoMode("VESA_1280x768x60", 22))
        VideoModes.Add(New VideoMode("VESA_1280x1024x60", 2))
        VideoModes.Add(New VideoMode("VESA_1280x1024x60", 23))
        VideoModes.Add(New VideoMode("VESA_800x600x60", 5))
        VideoModes.Add(New VideoMode("VESA_800x600x60", 20))
        VideoModes.Add(New VideoMode("VESA_1024x768x60", 4))
        VideoModes.Add(New VideoMode("VESA_1024x768x60", 21))
        VideoModes.Add(New VideoMode("VESA_1360x768x60", 1))
        VideoModes.Add(New VideoMode("VESA_1360x768x60", 24))
        VideoModes.Add(New VideoMode("VESA_1366x768x60", 80))
        VideoModes.Add(New VideoMode("VESA_1600x1200x60", 25))
        VideoModes.Add(New VideoMode("CVBS", 68))
        VideoModes.Add(New VideoMode("SPLIT_HdmiVcr_VgaMain", 90))
        VideoModes.Add(New VideoMode("SPLIT_HdmiVcr_1080p60_VgaMain", 91))
        VideoModes.Add(New VideoMode("HDMI_2160p24 4K (MP800 only)", 100))
        VideoModes.Add(New VideoMode("HDMI_2160p30 4K (MP800 only)", 102))
        VideoModes.Add(New VideoMode("HDMI_2160p50 4K (MP800 only)", 103))
        VideoModes.Add(New VideoMode("HDMI_2160p60 4K (MP800 only)", 104))
    End Sub

    Public Enum FileTypeIndexes
        VIDEO
        AUDIO
        PICTURE
        PLAYLIST
        BROWSER
    End Enum

    Public Enum ActiveMediaTypes

        FLASH
        USB
        SDCARD
        HDRIVE
    End Enum

End Class
