' Turns a video layout zone into the pieces of a generated web page: a CSS rule for the video
' element, HTML from an embedded template, jQuery startup script with a playlist, and a resized
' copy of any background image. CreateWebsiteComponents is the entry point and calls the four
' private builders, each of which reads the zone's public fields and converts custom coordinates
' to delivery pixels through the supplied CoordConvert. The web-safe zone name links them: it is
' the element id in the CSS selector, the $WPC_NAME$ placeholder in both templates and the prefix
' of the shared script variables. The background image's output name is built identically in the
' styles and the file list, so the CSS URL points at the file that is emitted. AdjustCoordinates
' rescales the stored sizes in place, so each call applies the conversion again.
Option Explicit On
Option Strict On

Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Drawing
Imports System.IO


Public Class LZVideoHTML5
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions
    Public BackgroundImagePadding As New LayoutPadding(0)
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    Public BorderColor As New LayoutColor(Color.Black)
    Public GradientFirstColor As New LayoutColor(Color.Black)
    Public GradientLastColor As New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0
    ''' <summary>
    ''' Raw CSS text pasted verbatim inside the video rule after all generated declarations, so any
    ''' property repeated here takes precedence over the generated value.
    ''' </summary>
    Public CustomStyles As String = ""

    ''' <summary>
    ''' Video sources written in order into the script's playlist array.
    ''' </summary>
    Public VideoList As New List(Of String)
    ''' <summary>
    ''' Both rotation flags reach the script template only as "1" or "0".
    ''' </summary>
    Public RotateVideo As Boolean = False
    Public RotateClockwise As Boolean = True


    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        ' The following returns data in in this zone's custom coordinates (resolution-agnostic)
        Dim rv As New StringBuilder("")

        'Start generating the CSS -- convert everything from the custom coords (which may be any resolution) to the delivery coords (which
        ' should be no greater than 1920x1080).

        'Note that we are very generic in our styling of the div and assume the user has customized everything in custom styles.
        rv.AppendLine()
        ' The selector uses the same web-safe name the HTML template receives, so the rule targets
        ' the element whose id is that name.
        rv.AppendLine($"video#{WebsiteUtil.WebSafeName(Name)}")
        rv.AppendLine("{")
        'Generate the background

        If BackgroundImage.FileName.Length <> 0 Then
            Dim s2 As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            rv.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(s2, BackgroundColor, cc.ConvertPadding(BackgroundImagePadding), BackgroundImageOptions))
        ElseIf GradientEnable Then
            Dim bkgd As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor, GradientLastColor.ToSystemColor, GradientMode)
            rv.Append(WebsiteUtil.MakeCSSBackgroundStyle(bkgd))
        Else
            rv.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
        End If

        rv.AppendLine(" padding: 0px;")
        rv.AppendLine($" color: {ForegroundColor.ToHTMLHex};")
        rv.AppendLine(" position: absolute;")
        ' Position and size are in delivery pixels, converted from the zone's custom coordinates.
        rv.AppendLine($" top: {cc.ConvertY(TopY)}px;")
        rv.AppendLine($" left: {cc.ConvertX(LeftX)}px;")
        rv.AppendLine($" width: {cc.ConvertWidth(Width)}px;")
        rv.AppendLine($" height: {cc.ConvertHeight(Height)}px;")


        'border-box sizing is our friend. This allows us to not reduce the width of the div in cases where there is a border or padding since border/pading will no longer be additive
        'to the height/width values (instead included).

        If BorderSize <> 0 Then
            ' With border-box sizing the border lies inside the given width and height, so the
            ' outer size stays equal to the zone size.
            rv.Append(WebsiteUtil.MakeCSSBorderBoxSizing())

            Dim brd As New LayoutPadding(BorderSize)
            Dim bz As LayoutPadding = cc.ConvertPadding(brd)
            Dim v = bz.All
            ' When All comes back as -1 the four sides are written separately; any other value
            ' becomes a single border shorthand.
            If v = -1 Then
                rv.AppendLine($" border-left: {bz.Left}px solid {BorderColor.ToHTMLHex};")
                rv.AppendLine($" border-right: {bz.Right}px solid {BorderColor.ToHTMLHex};")
                rv.AppendLine($" border-top: {bz.Top}px solid {BorderColor.ToHTMLHex};")
                rv.AppendLine($" border-bottom: {bz.Bottom}px solid {BorderColor.ToHTMLHex};")
            Else
                rv.AppendLine($" border: {v}px solid {BorderColor.ToHTMLHex};")
            End If
        End If

        'set border radius

        If EnablePerCornerBorderRadius Then
            ' Radii are converted with the horizontal scale, including the vertical corners.
            rv.AppendLine($" border-top-left-radius: {cc.ConvertX(BorderRadiusTopLeft)}px;")
            rv.AppendLine($" border-top-right-radius: {cc.ConvertX(BorderRadiusTopRight)}px;")
            rv.AppendLine($" border-bottom-left-radius: {cc.ConvertX(BorderRadiusBottomLeft)}px;")
            rv.AppendLine($" border-bottom-right-radius: {cc.ConvertX(BorderRadiusBottomRight)}px;")
        Else
            If BorderRadius <> 0 Then
                rv.AppendLine($" border-radius: {cc.ConvertX(BorderRadius)}px;")
            End If
        End If

        ' Omitted at full opacity; InvariantCulture keeps a period decimal separator whatever the
        ' machine locale, e.g. 0.5 rather than 0,5.
        If Opacity < 1.0 Then
            'Note: opacity affects both the text and the background
            rv.AppendLine($" opacity: {Opacity.ToString(System.Globalization.CultureInfo.InvariantCulture)};")
        End If

        If CustomStyles <> String.Empty Then
            rv.Append(CustomStyles)
        End If


        rv.AppendLine("}")


        rv.AppendLine()


        Return rv.ToString


    End Function

    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim templatefilename As String = "html5_video_html.txt"

        'load the file
        Dim errmsg As String = ""
        Dim s As String
        ' The template must contain the $WPC_NAME$ and $ZONESETCLASS$ placeholders; only those two
        ' are replaced.
        s = EmbeddedResource.GetFile(templatefilename, errmsg)
        s = s.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))

        'add the tag for this element
        Dim elchunk As String
        elchunk = ""

        ' With no zone-set class, the placeholder is replaced by an empty string so no class
        ' attribute appears.
        If ZoneSetClass <> String.Empty Then
            elchunk = $"class='{ZoneSetClass}' "
        End If

        s = s.Replace("$ZONESETCLASS$", elchunk)

        Return s

    End Function

    Private Function GetJSComponents(ByVal cc As CoordConvert, outputFilePrefix As String) As List(Of JSComponent)
        Dim rv As New List(Of JSComponent)

        Dim pfx As String = WebsiteUtil.WebSafeName(Name)

        ' These script variables are prefixed with the zone name so several video zones on one
        ' page keep separate state; current, width and height all start at 0.
        Dim v1 As New JSCSharedVars()
        v1.AddVar($"{pfx}_current", CStr(0))
        v1.AddVar($"{pfx}_width", CStr(0))
        v1.AddVar($"{pfx}_height", CStr(0))

        ' Builds a script array literal by wrapping each entry in double quotes and joining with
        ' ",": VideoList {a.mp4, b.mp4} gives ["a.mp4","b.mp4"]; an empty list gives [""].
        Dim ss As String = "[" & Chr(34)

        Dim i As Integer = 0
        For Each f As String In VideoList
            If i <> 0 Then
                ss &= Chr(34) & "," & Chr(34)
            End If
            ss &= f
            i += 1
        Next
        ss &= Chr(34) & "]"

        v1.AddVar($"{pfx}_playlist", ss)

        rv.Add(v1)

        Dim jq As JSCJQueryDocReadyCode

        jq = New JSCJQueryDocReadyCode()
        Dim filename As String = "html5_video_js.txt"

        'now load the respective template
        Dim errmsg As String = ""
        Dim s As String = EmbeddedResource.GetFile(filename, errmsg)
        s = s.Replace("$WPC_NAME$", pfx)
        ' The script template receives the same converted position and size as the CSS rule.
        s = s.Replace("$TOPY$", $"{cc.ConvertY(TopY)}")
        s = s.Replace("$LEFTX$", $"{cc.ConvertX(LeftX)}")
        s = s.Replace("$WIDTH$", $"{cc.ConvertWidth(Width)}")
        s = s.Replace("$HEIGHT$", $"{cc.ConvertHeight(Height)}")
        ' IIf returns Object, so CStr is needed under Option Strict to get the "1"/"0" string.
        s = s.Replace("$ROTATED$", CStr(IIf(RotateVideo, "1", "0")))
        s = s.Replace("$CW$", CStr(IIf(RotateClockwise, "1", "0")))
        jq.SetCode(s)


        rv.Add(jq)

        Return rv
    End Function

    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)

        Dim bsz As New LayoutPadding(BorderSize)

        'assets: backgrounds for item window, text and background for zone
        Dim rv As New List(Of WebFile)

        If BackgroundImage.FileName.Length <> 0 Then
            Dim myH As Integer
            Dim myW As Integer
            ' Border thickness on both sides is removed from the target size: Height 200 with
            ' BorderSize 5 converts 190.
            If bsz.All <> 0 Then
                myH = cc.ConvertHeight(Height - (bsz.Top + bsz.Bottom))
                myW = cc.ConvertWidth(Width - (bsz.Left + bsz.Right))
            Else
                myH = cc.ConvertHeight(Height)
                myW = cc.ConvertWidth(Width)
            End If
            ' Same output name the CSS background uses, i.e. prefix plus the bare file name
            ' without its source folder.
            Dim s As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            ' Height is passed before width.
            Dim wf As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, s, myH, myW, BackgroundImageOptions.ResizingOption)
            rv.Add(wf)
        End If

        Return rv
    End Function

    ''' <summary>
    ''' Reports the background image path under the key "BackgroundImage" so the caller can relocate
    ''' the file and write it back through SetExternalRef; with no image the list is empty.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim rv As New List(Of ExternalFileRef)

        If BackgroundImage.FileName.Length <> 0 Then
            Dim efr As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            rv.Add(efr)
        End If

        Return rv
    End Function

    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' References with any other name are ignored.
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If

    End Sub

    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wc As New WebsiteComponents
        wc.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wc.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        ' Script components are produced for every website type.
        wc.JSComponents = GetJSComponents(cc, outputFilePrefix)
        wc.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Return wc
    End Function

    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        ' The base class converts its own fields first; the border sizes and radii here use
        ' ratio-preserving conversion.
        MyBase.AdjustCoordinates(cc)
        BackgroundImagePadding = BackgroundImagePadding.ConvertCoordinates(cc)

        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)

        BorderSize = cc.ConvertMaintainRatio(BorderSize)
        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)
    End Sub

End Class
