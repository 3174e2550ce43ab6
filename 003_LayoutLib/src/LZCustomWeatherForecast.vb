''' <summary>
''' Renders a weather forecast panel as a web zone: an absolutely positioned div whose CSS comes
''' from the background, border, corner radius and opacity settings, holding up to eighteen optional
''' child zones in fixed slots plus any zones in LayoutZones. CreateWebsiteComponents drives
''' generation by calling GeneratedStyles, GetJSComponents and GetAdditionalFileList for the panel,
''' then merging each child's HTML, styles, scripts and files in DisplayIndex order. The script
''' comes from an embedded text resource whose tokens are filled with the update function name, the
''' children's element ids, the weather URL and the refresh period. GetExternalRefs and
''' SetExternalRef pass file references to and from children under wz_ and lz_ prefixes built from
''' slot or list positions.
''' </summary>
Public Class LZCustomWeatherForecast
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

#Region "Layout Zone Definition"
    ''' <summary>
    ''' A non-empty FileName takes priority over the gradient and the plain color in
    ''' GeneratedStyles, and also adds a resized copy of the image to the output files.
    ''' </summary>
    Public BackgroundImage As LayoutImage = New LayoutImage
    Public BackgroundImageOptions As LayoutImageOptions = New LayoutImageOptions
    ''' <summary>
    ''' Used only when EnablePerCornerBorderRadius is False, and written only when non-zero; it is
    ''' scaled with the horizontal conversion like the per-corner values.
    ''' </summary>
    Public BorderRadius As Integer = 0
    ''' <summary>
    ''' Written to the CSS only when below 1.0, so the default of 1.0 emits no opacity rule.
    ''' </summary>
    Public Opacity As Double = 1.0
    ''' <summary>
    ''' Any non-zero value switches on box-sizing: border-box, so the border is drawn inside the
    ''' converted width and height rather than added to them.
    ''' </summary>
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(Drawing.Color.Black)
    Public TextOpacity As Double = 1.0
    Public IgnoreTextOpacity As Boolean = True

    Public GradientFirstColor As LayoutColor = New LayoutColor(Drawing.Color.Black)
    Public GradientLastColor As LayoutColor = New LayoutColor(Drawing.Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    ''' <summary>
    ''' Consulted only when BackgroundImage has no file name, so an image silently wins over an
    ''' enabled gradient.
    ''' </summary>
    Public GradientEnable As Boolean = False
    ''' <summary>
    ''' When True, the four corner fields replace BorderRadius entirely, and each corner is written
    ''' even when it is zero.
    ''' </summary>
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0
    Public CustomStyles As String = ""


    Public ScrollAreaWidth As Integer = 0
    Public ScrollAreaHeight As Integer = 0
    ''' <summary>
    ''' Chooses overflow: hidden over the default overflow: auto for the outer div.
    ''' </summary>
    Public OverFlowHidden As Boolean = False

    Public BackgroundTileMode As Boolean = False
    Public BackgroundTileScale As Boolean = False
    Public BackgroundTileSize As LayoutArea = New LayoutArea(0, 0, 100, 100)


    '   Weather update interval (minutes)

    Public WeatherUpdateMinutes As Integer = 10

    '   The URL of the weather data file

    Public WeatherURL As String = ""

    '   Copy versions of each of our contained LayoutZones

    Public LayoutZoneCityState As LZText = Nothing

    ''' <summary>
    ''' The order of these eighteen slots is the order of the zones arrays below, and a slot's
    ''' position becomes the number in its wz_ reference names, so reordering them would send saved
    ''' references to the wrong child.
    ''' </summary>
    Public LayoutZoneTodayIcon As LZImage = Nothing
    Public LayoutZoneTodayDegrees As LZText = Nothing
    Public LayoutZoneTodayHighDegrees As LZText = Nothing
    Public LayoutZoneTodayLowDegrees As LZText = Nothing
    Public LayoutZoneTodayText As LZText = Nothing

    Public LayoutZoneTomorrowIcon As LZImage = Nothing
    Public LayoutZoneTomorrowHighDegrees As LZText = Nothing
    Public LayoutZoneTomorrowLowDegrees As LZText = Nothing
    Public LayoutZoneTomorrowText As LZText = Nothing

    Public LayoutZoneWeekday1Icon As LZImage = Nothing
    Public LayoutZoneWeekday1HighDegrees As LZText = Nothing
    Public LayoutZoneWeekday1LowDegrees As LZText = Nothing
    Public LayoutZoneWeekday1Text As LZText = Nothing

    Public LayoutZoneWeekday2Icon As LZImage = Nothing
    Public LayoutZoneWeekday2HighDegrees As LZText = Nothing
    Public LayoutZoneWeekday2LowDegrees As LZText = Nothing
    Public LayoutZoneWeekday2Text As LZText = Nothing


    ''' <summary>
    ''' Extra child zones beyond the fixed slots; they are always rendered inside the panel and
    ''' their references use the lz_ prefix with their list index.
    ''' </summary>
    Public LayoutZones As New List(Of LayoutZone)

#End Region

#Region "Website File Generation"
    ''' <summary>
    ''' Builds the CSS rule block for the panel's outer div, converting position, size, border and
    ''' radii through cc so the rule matches the target screen coordinates.
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim sb As New Text.StringBuilder("")
        sb.AppendLine()
        ' Whatever IgnoreTextOpacity is set to, the rules target the outer div id written in
        ' CreateWebsiteComponents.
        If IgnoreTextOpacity = False Then
            sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Me.Name)))
        Else
            sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Me.Name)))
        End If
        sb.AppendLine("{")
        ' The Integer length is read as a Boolean, so any non-empty file name selects the image
        ' branch.
        If BackgroundImage.FileName.Length Then
            ' set up background image if necessary
            Dim fn As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            sb.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(fn, Me.BackgroundColor, New LayoutPadding(0), BackgroundImageOptions))
        ElseIf GradientEnable = True Then
            '   Using a gradient as the background..
            Dim lg As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), GradientLastColor.ToSystemColor(), GradientMode)
            sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(lg))
        Else
            sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
        End If
        sb.AppendLine(" padding: 0px;")
        sb.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex()))
        sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(Me.TopY)))
        sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(Me.LeftX)))
        sb.AppendLine(" position: absolute;")
        If Me.OverFlowHidden Then
            sb.AppendLine(" overflow: hidden;")
        Else
            sb.AppendLine(" overflow: auto;")
        End If
        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height)))
        ' Non-zero, including negative, counts as True here.
        If Me.BorderSize Then ' handle border
            sb.AppendLine(String.Format(" box-sizing: border-box;"))
            Dim lp As New LayoutPadding(Me.BorderSize)
            Dim clp As LayoutPadding = cc.ConvertPadding(lp)
            ' When the converted padding reports All as -1, each side is written from its own
            ' value; any other All value is emitted as a single shorthand border.
            Select Case clp.All
                Case -1
                    sb.AppendLine(String.Format(" border-left: {0}px solid {1};", clp.Left, Me.BorderColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(" border-right: {0}px solid {1};", clp.Right, Me.BorderColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(" border-top: {0}px solid {1};", clp.Top, Me.BorderColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", clp.Bottom, Me.BorderColor.ToHTMLHex()))
                Case Else
                    sb.AppendLine(String.Format(" border: {0}px solid {1};", clp.All, Me.BorderColor.ToHTMLHex()))
            End Select

        End If

        If Me.EnablePerCornerBorderRadius = True Then
            ' Every corner radius uses ConvertX, so radii follow horizontal scaling even for
            ' vertical-looking edges.
            sb.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopLeft)))
            sb.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopRight)))
            sb.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomLeft)))
            sb.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomRight)))
        Else
            If Me.BorderRadius Then ' handle rounded corners
                sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(Me.BorderRadius)))
            End If
        End If

        If Me.Opacity < 1.0 Then ' handle opacity stuff 
            ' Invariant culture keeps the decimal point a period, so 0.5 is written as "opacity:
            ' 0.5;" whatever the machine locale.
            sb.AppendLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.Opacity))
        End If
        sb.AppendLine("}")

        sb.AppendLine()
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Returns two script parts: a document-ready call that starts the weather update, and the
    ''' function code loaded from the embedded resource with every token filled in for this panel.
    ''' </summary>
    Private Function GetJSComponents(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of JSComponent)
        Dim retval As New List(Of JSComponent)
        Dim fn As String = WebsiteUtil.WebSafeName(Me.Name)
        Dim sb As New System.Text.StringBuilder()

        Dim jqsubmod As New JSCJQueryDocReadyCode()

        ' The called name uses the same web-safe zone name that replaces $WPC_NAME$ in the script
        ' below.
        sb.AppendLine(String.Format("  {0}_update_weather();", fn))

        jqsubmod.SetCode(sb.ToString)
        retval.Add(jqsubmod)

        Dim jsfunc As New JSCFunctions()

        Dim codeFileName As String = "custom_weather_forecast_js.txt"

        '   Get the JavaScript Code

        Dim jscode As String = ""

        ' The empty second argument is passed straight to EmbeddedResource.GetFile; the returned
        ' text is then edited only by string replacement.
        jscode = EmbeddedResource.GetFile(codeFileName, "")

        ' the code file uses a $WPC_NAME$ token which has to be resolved properly
        ' so do that now

        jscode = jscode.Replace("$WPC_NAME$", fn)

        '   This code figures out what to replace the $ID_??? tokens in the script with

        Dim tlo As Object(,) = {
        {"txt", LayoutZoneCityState, "$ID_CITYSTATE$"},
        {"icon", LayoutZoneTodayIcon, "$ID_ICON_TODAY$"},
        {"txt", LayoutZoneTodayDegrees, "$ID_TEMP_TODAY$"},
        {"txt", LayoutZoneTodayHighDegrees, "$ID_HITEMP_TODAY$"},
        {"txt", LayoutZoneTodayLowDegrees, "$ID_LOTEMP_TODAY$"},
        {"txt", LayoutZoneTodayText, "$ID_TEXT_TODAY$"},
        {"icon", LayoutZoneTomorrowIcon, "$ID_ICON_TOMORROW$"},
        {"txt", LayoutZoneTomorrowHighDegrees, "$ID_HITEMP_TOMORROW$"},
        {"txt", LayoutZoneTomorrowLowDegrees, "$ID_LOTEMP_TOMORROW$"},
        {"txt", LayoutZoneTomorrowText, "$ID_TEXT_TOMORROW$"},
        {"icon", LayoutZoneWeekday1Icon, "$ID_ICON_DAY1$"},
        {"txt", LayoutZoneWeekday1HighDegrees, "$ID_HITEMP_DAY1$"},
        {"txt", LayoutZoneWeekday1LowDegrees, "$ID_LOTEMP_DAY1$"},
        {"txt", LayoutZoneWeekday1Text, "$ID_TEXT_DAY1$"},
        {"icon", LayoutZoneWeekday2Icon, "$ID_ICON_DAY2$"},
        {"txt", LayoutZoneWeekday2HighDegrees, "$ID_HITEMP_DAY2$"},
        {"txt", LayoutZoneWeekday2LowDegrees, "$ID_LOTEMP_DAY2$"},
        {"txt", LayoutZoneWeekday2Text, "$ID_TEXT_DAY2$"}
        }

        ' handle zones

        For tli As Integer = 0 To tlo.GetUpperBound(0)
            ' Each row of tlo holds the kind, the child zone and the script token it replaces.
            Dim zone As LayoutZone = CType(tlo(tli, 1), LayoutZone)
            If IsNothing(zone) Then
                ' An absent slot replaces its token with an empty string, so the script receives
                ' no selector for that element.
                jscode = jscode.Replace(CType(tlo(tli, 2), String), "") ' missing zone, take them out of the element list in the script
                Continue For
            End If

            ' The kind is compared as an Object against "txt", and anything else, here only
            ' "icon", takes the second branch.
            If tlo(tli, 0) = "txt" Then
                ' text elements get a p prefix
                jscode = jscode.Replace(CType(tlo(tli, 2), String), String.Format("#p{0}", WebsiteUtil.WebSafeName(zone.Name)))
            Else
                ' icon elements plug in directly
                jscode = jscode.Replace(CType(tlo(tli, 2), String), String.Format("#{0}", WebsiteUtil.WebSafeName(zone.Name)))
            End If
        Next

        ' The URL is inserted as written, with no escaping for the script context.
        jscode = jscode.Replace("$WEATHER_URL$", Me.WeatherURL)

        ' Minutes to milliseconds: the default 10 gives 10 * 1000 * 60 = 600000. Integer
        ' arithmetic raises an OverflowException once the value passes 35791 minutes.
        Dim rInMS As Integer = Me.WeatherUpdateMinutes * 1000 * 60

        jscode = jscode.Replace("$UPDATE_MS$", rInMS.ToString())

        jsfunc.AppendCode(jscode)

        retval.Add(jsfunc)

        Return retval
    End Function

    ''' <summary>
    ''' Lists the resized background image as an extra output file sized to the panel's inner box,
    ''' or returns an empty list when no image is set.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim lp As New LayoutPadding(Me.BorderSize)
        Dim retval As New List(Of WebFile)
        If Me.BackgroundImage.FileName.Length Then
            ' set up background image if necessary
            Dim width As Integer
            Dim height As Integer
            ' The border is subtracted before conversion; with a padding of 5 on each side, a
            ' 200-high zone asks for an image 190 high, then converted by cc.
            If lp.All <> 0 Then
                height = cc.ConvertHeight(Me.Height - (lp.Top + lp.Bottom))
                width = cc.ConvertWidth(Me.Width - (lp.Left + lp.Right))
            Else
                height = cc.ConvertHeight(Me.Height)
                width = cc.ConvertWidth(Me.Width)
            End If
            Dim fn As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            ' Height is passed before width, matching the order of CreateResizableImageWebFile's
            ' parameters.
            retval.Add(WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, fn, height, width, Me.BackgroundImageOptions.ResizingOption))
        End If

        Return retval
    End Function

#End Region

#Region "IExternalReferences"

    ''' <summary>
    ''' Collects the panel's own background image reference plus every child's references, renaming
    ''' each child reference so SetExternalRef can route it back.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim retval As New List(Of ExternalFileRef)
        If Me.BackgroundImage.FileName.Length Then
            ' set up background image if necessary
            Dim efr As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            retval.Add(efr)
        End If

        ' Null slots stay in this array so that positions match the member order and the array in
        ' SetExternalRef.
        Dim zones() As LayoutZone = {LayoutZoneCityState,
                                     LayoutZoneTodayIcon,
                                     LayoutZoneTodayDegrees,
                                     LayoutZoneTodayHighDegrees,
                                     LayoutZoneTodayLowDegrees,
                                     LayoutZoneTodayText,
                                     LayoutZoneTomorrowIcon,
                                     LayoutZoneTomorrowHighDegrees,
                                     LayoutZoneTomorrowLowDegrees,
                                     LayoutZoneTomorrowText,
                                     LayoutZoneWeekday1Icon,
                                     LayoutZoneWeekday1HighDegrees,
                                     LayoutZoneWeekday1LowDegrees,
                                     LayoutZoneWeekday1Text,
                                     LayoutZoneWeekday2Icon,
                                     LayoutZoneWeekday2HighDegrees,
                                     LayoutZoneWeekday2LowDegrees,
                                     LayoutZoneWeekday2Text
                                     }
        Dim eza As Integer = -1

        For Each lz As LayoutZone In zones
            ' The counter advances before the null check, so a slot's number is fixed by its
            ' position, not by how many slots are filled.
            eza = eza + 1
            If IsNothing(lz) Then
                Continue For
            End If
            If TypeOf lz Is IExternalReferences Then
                Dim ezal = CType(lz, IExternalReferences).GetExternalRefs()
                If ezal.Count Then
                    For Each efr As ExternalFileRef In ezal
                        ' A reference named Pic from the today icon slot, position 1, becomes
                        ' "wz_1_Pic"; the name is changed on the object the child returned.
                        efr.Name = String.Format("wz_{0}_{1}", eza, efr.Name)
                    Next
                    retval.AddRange(ezal)
                End If
            End If
        Next

        ' Restarts numbering for the free list, whose references use the lz_ prefix and the list
        ' index.
        eza = -1

        ' Unlike the slots, LayoutZones entries are not checked for Nothing before the type test.
        For Each lz As LayoutZone In LayoutZones
            eza = eza + 1
            If TypeOf lz Is IExternalReferences Then
                Dim ezal = CType(lz, IExternalReferences).GetExternalRefs()
                If ezal.Count Then
                    For Each efr As ExternalFileRef In ezal
                        efr.Name = String.Format("lz_{0}_{1}", eza, efr.Name)
                    Next
                    retval.AddRange(ezal)
                End If
            End If
        Next

        Return retval
    End Function

    ''' <summary>
    ''' Reverses the naming of GetExternalRefs: the background image is matched by its exact name,
    ''' while wz_ and lz_ names are split to find the child and then passed on under the child's
    ''' original name.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If

        ' Must list the same slots in the same order as GetExternalRefs, or wz_ numbers resolve to
        ' the wrong child.
        Dim zones() As LayoutZone = {LayoutZoneCityState,
                                     LayoutZoneTodayIcon,
                                     LayoutZoneTodayDegrees,
                                     LayoutZoneTodayHighDegrees,
                                     LayoutZoneTodayLowDegrees,
                                     LayoutZoneTodayText,
                                     LayoutZoneTomorrowIcon,
                                     LayoutZoneTomorrowHighDegrees,
                                     LayoutZoneTomorrowLowDegrees,
                                     LayoutZoneTomorrowText,
                                     LayoutZoneWeekday1Icon,
                                     LayoutZoneWeekday1HighDegrees,
                                     LayoutZoneWeekday1LowDegrees,
                                     LayoutZoneWeekday1Text,
                                     LayoutZoneWeekday2Icon,
                                     LayoutZoneWeekday2HighDegrees,
                                     LayoutZoneWeekday2LowDegrees,
                                     LayoutZoneWeekday2Text
                                     }

        If efr.Name.StartsWith("wz") Then
            Dim sae() As String = Split(efr.Name, "_")
            ' Exactly three parts are required, so a child reference whose own name contains an
            ' underscore, such as "wz_2_Back_Img", splits into four and is ignored.
            If sae.Length = 3 Then
                Dim zone As Integer = -1
                Integer.TryParse(sae(1), zone)
                If zone <> -1 Then
                    If zone < zones.Length Then
                        Dim ezar As IExternalReferences = zones(zone)
                        ' The passed object's name is overwritten with the child's name before it
                        ' is forwarded; "wz_1_Pic" reaches slot 1 as "Pic".
                        efr.Name = sae(2)
                        ezar.SetExternalRef(efr)
                        Return
                    End If
                End If
            End If
        ElseIf efr.Name.StartsWith("lz") Then
            Dim sae() As String = Split(efr.Name, "_")
            If sae.Length = 3 Then
                Dim zone As Integer = -1
                Integer.TryParse(sae(1), zone)
                If zone <> -1 Then
                    If zone < LayoutZones.Count Then
                        ' The list entry is assigned to an IExternalReferences variable, which
                        ' needs the entry to implement that interface.
                        Dim ezar As IExternalReferences = LayoutZones(zone)
                        efr.Name = sae(2)
                        ezar.SetExternalRef(efr)
                        Return
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "IWebsiteCreator"

    ''' <summary>
    ''' Produces the panel's own styles, scripts and files first, then wraps every present child's
    ''' HTML in a div whose id is the selector used in GeneratedStyles.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim retval As New WebsiteComponents

        retval.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        retval.JSComponents = GetJSComponents(cc, outputFilePrefix)
        retval.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Dim sb As New System.Text.StringBuilder
        Dim wsn As String = WebsiteUtil.WebSafeName(Me.Name)
        Dim cls As String = ""
        ' A non-empty ZoneSetClass is written as a single-quoted class attribute ahead of the id.
        If Me.ZoneSetClass <> String.Empty Then
            cls = String.Format("class='{0}' ", Me.ZoneSetClass)
        End If
        sb.AppendLine(String.Format("    <div {0}id=""{1}"">", cls, wsn))

        Dim zones() As LayoutZone = {LayoutZoneCityState,
                                     LayoutZoneTodayIcon,
                                     LayoutZoneTodayDegrees,
                                     LayoutZoneTodayHighDegrees,
                                     LayoutZoneTodayLowDegrees,
                                     LayoutZoneTodayText,
                                     LayoutZoneTomorrowIcon,
                                     LayoutZoneTomorrowHighDegrees,
                                     LayoutZoneTomorrowLowDegrees,
                                     LayoutZoneTomorrowText,
                                     LayoutZoneWeekday1Icon,
                                     LayoutZoneWeekday1HighDegrees,
                                     LayoutZoneWeekday1LowDegrees,
                                     LayoutZoneWeekday1Text,
                                     LayoutZoneWeekday2Icon,
                                     LayoutZoneWeekday2HighDegrees,
                                     LayoutZoneWeekday2LowDegrees,
                                     LayoutZoneWeekday2Text
                                     }

        ' Present slot children come first and LayoutZones follow, but the sort below fixes the
        ' final order.
        Dim ea2 As New List(Of LayoutZone)
        For Each lz As LayoutZone In zones
            If IsNothing(lz) Then ' child zones are allowed to not exist, so just skip over null zones
                Continue For
            End If
            ea2.Add(lz)
        Next
        ea2.AddRange(LayoutZones)
        Dim ea = ea2.ToArray()


        ' Sorting by DisplayIndex sets the child order in the HTML and the order of their appended
        ' styles, scripts and files.
        Dim cos As IEnumerable(Of LayoutZone) = From item In ea
                                               Order By item.DisplayIndex
        For Each lz As LayoutZone In cos
            ' Each child must implement IWebsiteCreator for this cast. Its file prefix becomes
            ' outputFilePrefix plus "_" plus the panel's safe name, so prefix "site" and panel
            ' "Weather" give "site_Weather" and keep child file names apart from other panels.
            Dim wsc As WebsiteComponents = CType(lz, IWebsiteCreator).CreateWebsiteComponents(websiteType, boptsMask, cc, String.Format("{0}_{1}", outputFilePrefix, wsn), EditMode)
            sb.Append(wsc.htmlText)
            ' Child styles are concatenated after the panel's own rule block.
            retval.styles = retval.styles + wsc.styles
            retval.JSComponents.AddRange(wsc.JSComponents)
            retval.AdditionalFiles.AddRange(wsc.AdditionalFiles)
        Next

        sb.AppendLine("    </div>") ' end of zone


        retval.htmlText = sb.ToString()

        Return retval
    End Function

#End Region

#Region "NotSet"

    ''' <summary>
    ''' Rescales border size and every radius with the aspect-keeping conversion after the base
    ''' class has adjusted the position and size.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        '   Adjust the coordinates as appropriate
        ' for the current screen resolution

        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)

        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)

    End Sub

#End Region

End Class
