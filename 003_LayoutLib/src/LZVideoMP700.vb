' Turns a layout zone into website parts for a media-player video area. The parts are a positioned
' CSS rule, an HTML fragment filled in from an embedded template, and JavaScript that plays a
' named playlist by trying a list of storage-device paths in order. CreateWebsiteComponents is the
' entry point. It returns empty components for Android, HTML and styles for the preview build, and
' adds the script parts for other builds. The background image path is exposed and replaced
' through the "BackgroundImage" external reference. AdjustCoordinates rescales the border values
' after the base zone is rescaled.
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Text

Public Class LZVideoMP700
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    ''' <summary>
    ''' Values 0 to 3 become paths under /MP7XX/ in GetJSComponents, and values 4 to 7 become the
    ''' same folder names under /mnt/MP7XX/.
    ''' </summary>
    Public Enum MP7XXStorageDevice
        SD_CARD = 0
        USB = 1
        HARD_DRIVE = 2
        INTERNAL_FLASH = 3
        MP800_SD_CARD = 4
        MP800_USB = 5
        MP800_HARD_DRIVE = 6
        MP800_INTERNAL_FLASH = 7
    End Enum
    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions
    Public BorderSize As Integer = 0
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    ''' <summary>
    ''' GetJSComponents writes any value outside 0 to 3 into the script as 0.
    ''' </summary>
    Public VideoMode As Integer = 0 '  -1 no scale, 0 - center, 1 - scale minimum, 2 - scale maximum, 3 - stretch
    Public PlaylistName As String = ""
    Public PlaylistFolder As String = ""
    ''' <summary>
    ''' When this list is empty, GetJSComponents searches all eight devices in a fixed default
    ''' order; otherwise the list is used as given, duplicates and order included.
    ''' </summary>
    Public StorageDevicesToSearch As New List(Of MP7XXStorageDevice)
    ''' <summary>
    ''' When true, the transition script template is used, and the two timing values below (in
    ''' seconds) are turned into millisecond placeholders.
    ''' </summary>
    Public TransitionImageEnable As Boolean = False
    Public TransitionImageDuration As Integer = 4
    Public TransitionVideoStart As Integer = 4
    Public BorderColor As New LayoutColor(Color.Black)
    Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0
    Public TransitionImageLeftXOffset As Integer = 1
    Public TransitionImageTopYOffset As Integer = 2

    ''' <summary>
    ''' Emits one CSS rule keyed by the zone's web-safe name, giving background, text color,
    ''' converted size and absolute position.
    ''' </summary>
    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim sb As New StringBuilder("")
        Dim EmptyPad As New LayoutPadding(BorderSize)
        sb.AppendLine()
        sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        sb.AppendLine("{")


        ' An empty file name means a plain color background with no image reference.
        If (BackgroundImage.FileName.Length <> 0) Then
            ' Only the file name part is kept, so "C:\img\bg.png" with prefix "p1_" becomes
            ' "p1_bg.png".
            Dim outputFileName As String = outputFilePrefix & IO.Path.GetFileName(BackgroundImage.FileName)
            sb.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(outputFileName, Me.BackgroundColor, New LayoutPadding(0), BackgroundImageOptions))
        Else
            sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
        End If

        sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))
        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        sb.AppendLine(String.Format(" position: absolute;"))
        sb.AppendLine(String.Format(" display: table;"))
        sb.AppendLine("}")
        sb.AppendLine()

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Preview builds use a generic panel template with an optional zone-set class; other builds
    ''' use the media-player plugin template.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal wsType As WebsiteCreator.WebSiteTypes) As String
        Dim HTMLFileName As String
        Dim outputString As String = ""
        Dim ef As String
        If (wsType = WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW) Then ' load from different wsf
            'WEBSITE_HTML_PREVIEW
            HTMLFileName = "panel_html.txt"
            ef = ""
            outputString = EmbeddedResource.GetFile(HTMLFileName, ef)
            Dim zonesetText As String = ""
            ' The class attribute and its trailing space are added only when a zone-set class is
            ' set; otherwise the placeholder is removed.
            If (ZoneSetClass <> String.Empty) Then
                zonesetText = String.Format("class='{0}' ", ZoneSetClass)
            End If
            outputString = outputString.Replace("$ZONESETCLASS$", zonesetText)
        Else
            HTMLFileName = "mp700_plugin_html.txt"
            ef = ""
            outputString = EmbeddedResource.GetFile(HTMLFileName, ef)
        End If

        outputString = outputString.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
        Dim BorderWidth As Integer = BorderSize

        ' Width and height go into the markup in output pixels, matching the values written by
        ' GeneratedStyles.
        outputString = outputString.Replace("$WIDTH$", cc.ConvertWidth(Width))
        outputString = outputString.Replace("$HEIGHT$", cc.ConvertHeight(Height))
        Return outputString
    End Function

    ''' <summary>
    ''' Returns three components in order: the shared MediaPlayerPlugin variable, the functions from
    ''' the chosen template with placeholders filled, and init code that starts playback.
    ''' </summary>
    Private Function GetJSComponents(ByVal plname As String,
                                     ByVal cc As CoordConvert) As List(Of JSComponent)
        Dim arr As New List(Of JSComponent)
        Dim safeName As String = WebsiteUtil.WebSafeName(Name)
        Dim jv As New JSCSharedVars
        jv.AddVar("MediaPlayerPlugin", "null")
        arr.Add(jv)

        Dim jf As JSCFunctions = New JSCFunctions()
        Dim str As String = ""
        Dim fName As String

        If (TransitionImageEnable) Then
            fName = "mp700_plugin_js_trans.txt"
        Else
            fName = "mp700_plugin_js.txt"
        End If

        Dim ef As String = ""


        str = EmbeddedResource.GetFile(fName, ef)

        ' Clamps the scaling mode, for example 2 stays 2 and 5 becomes 0.
        Dim sMode As Object = IIf((VideoMode >= 0) AndAlso (VideoMode <= 3), VideoMode, 0)
        str = str.Replace("$VIDEO_MODE$", sMode)

        If (TransitionImageEnable) Then

            ' The overlay is shown this many seconds before the restart point. With start 10 and
            ' duration 4, this gives 6000 ms to show and 10000 ms to restart; with start 4 and
            ' duration 6, the difference is clamped to 0.
            Dim ms As Integer = TransitionVideoStart - TransitionImageDuration
            If (ms < 0) Then
                ms = 0
            End If
            ms = (ms) * 1000
            str = str.Replace("$SHOW_OVERLAY_MS$", ms.ToString())

            Dim ms2 As Integer = (TransitionVideoStart) * 1000
            str = str.Replace("$RESTART_MS$", ms2.ToString())
        End If

        Dim path As String = ""
        ' With playlist "Lobby", an empty folder gives "Playlist/Lobby", and folder "Media" gives
        ' "Media/Lobby".
        If (PlaylistFolder = String.Empty) Then
            path = String.Format("Playlist/{0}", plname)
        Else
            path = String.Format("{0}/{1}", PlaylistFolder, plname)
        End If

        Dim devices As List(Of MP7XXStorageDevice)
        If (StorageDevicesToSearch.Count <> 0) Then
            devices = StorageDevicesToSearch
        Else
            devices = New List(Of MP7XXStorageDevice)
            devices.Add(MP7XXStorageDevice.USB)
            devices.Add(MP7XXStorageDevice.SD_CARD)
            devices.Add(MP7XXStorageDevice.MP800_USB)
            devices.Add(MP7XXStorageDevice.MP800_SD_CARD)
            devices.Add(MP7XXStorageDevice.HARD_DRIVE)
            devices.Add(MP7XXStorageDevice.INTERNAL_FLASH)
            devices.Add(MP7XXStorageDevice.MP800_HARD_DRIVE)
            devices.Add(MP7XXStorageDevice.MP800_INTERNAL_FLASH)
        End If

        ' Builds a comma-separated list of quoted script strings, one per device. For example, USB
        ' then SD gives '/MP7XX/UsbMedia1P1/Playlist/Lobby','/MP7XX/SdMedia1P1/Playlist/Lobby'.
        Dim PLarrayV2 As String = ""
        Dim first As Boolean = True
        For Each device As MP7XXStorageDevice In devices
            If (first = False) Then
                PLarrayV2 = PLarrayV2 & ","
            Else
                first = False
            End If

            Select Case device
                Case MP7XXStorageDevice.HARD_DRIVE
                    PLarrayV2 = PLarrayV2 & String.Format("'/MP7XX/Hdd/{0}'", path)
                Case MP7XXStorageDevice.INTERNAL_FLASH
                    PLarrayV2 = PLarrayV2 & String.Format("'/MP7XX/LocalMedia/{0}'", path)
                Case MP7XXStorageDevice.SD_CARD
                    PLarrayV2 = PLarrayV2 & String.Format("'/MP7XX/SdMedia1P1/{0}'", path)
                Case MP7XXStorageDevice.USB
                    PLarrayV2 = PLarrayV2 & String.Format("'/MP7XX/UsbMedia1P1/{0}'", path)
                Case MP7XXStorageDevice.MP800_HARD_DRIVE
                    PLarrayV2 = PLarrayV2 & String.Format("'/mnt/MP7XX/Hdd/{0}'", path)
                Case MP7XXStorageDevice.MP800_INTERNAL_FLASH
                    PLarrayV2 = PLarrayV2 & String.Format("'/mnt/MP7XX/LocalMedia/{0}'", path)
                Case MP7XXStorageDevice.MP800_SD_CARD
                    PLarrayV2 = PLarrayV2 & String.Format("'/mnt/MP7XX/SdMedia1P1/{0}'", path)
                Case MP7XXStorageDevice.MP800_USB
                    PLarrayV2 = PLarrayV2 & String.Format("'/mnt/MP7XX/UsbMedia1P1/{0}'", path)
            End Select


        Next
        ' The list is substituted as array contents, so the template is expected to supply the
        ' surrounding brackets.
        str = str.Replace("$PLARRAY$", PLarrayV2)

        jf.AppendCode(str)
        arr.Add(jf)

        Dim initz As New JSCInitCode
        Dim code1 As String = ""
        ' The video area is positioned before playback starts; both functions come from the
        ' template loaded above.
        code1 = "CalcVideoPosition();" & vbCrLf & "playPluginPlaylist();" & vbCrLf
        initz.SetCode(code1)
        arr.Add(initz)


        Return arr
    End Function

    ''' <summary>
    ''' Reports the background image only when a file is set, so a zone without an image has no
    ''' external files.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim rv As New List(Of ExternalFileRef)
        If (BackgroundImage.FileName.Length <> 0) Then
            Dim efr As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            rv.Add(efr)
        End If

        Return rv
    End Function

    ''' <summary>
    ''' Only the "BackgroundImage" name is acted on; any other reference is ignored.
    ''' </summary>
    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If (efr.Name = "BackgroundImage") Then
            BackgroundImage.FileName = efr.FileName
        End If

    End Sub

    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes,
                                            ByVal boptsMask As Integer,
                                            ByVal cc As CoordConvert,
                                            ByVal outputFilePrefix As String,
                                            ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wsComponents As New WebsiteComponents


        ' Android output gets empty components with no HTML, styles or script.
        If (websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_ANDROID) Then
            Return wsComponents
        End If

        wsComponents.htmlText = GeneratedHTML(cc, outputFilePrefix, websiteType)
        wsComponents.styles = GeneratedStyles(cc, outputFilePrefix)

        ' The preview shows layout only, so no playback script is attached.
        If (websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW) Then
            Dim components As List(Of JSComponent)
            components = GetJSComponents(PlaylistName, cc)
            wsComponents.JSComponents = components
        End If

        Return wsComponents
    End Function

    ''' <summary>
    ''' Border radius and size are scaled with the ratio-preserving conversion, so rounded corners
    ''' keep their shape.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)
    End Sub


End Class
