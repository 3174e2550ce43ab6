''' <summary>
''' A layout zone that acts as a container for a current-weather widget. It renders an absolutely
''' positioned div, fills it with its child zones, and adds a script built from an embedded template
''' that refreshes the linked text and image zones on a timer. CreateWebsiteComponents is the entry
''' point: it calls GeneratedStyles, GetJSComponents and GetAdditionalFileList, then merges the
''' output of the seven named child slots and LayoutZones in DisplayIndex order. GetExternalRefs
''' tags child refs with a wz_ or lz_ prefix and an index, and SetExternalRef parses that tag to
''' route a ref back to the same child. AdjustCoordinates scales border sizes and radii along with
''' the base geometry.
''' </summary>
Public Class LZCustomCurrentWeather : Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    ''' <summary>
    ''' A non-empty FileName takes priority over the gradient and the plain color in the CSS. It
    ''' also adds a resized copy of the image to the files written for the site.
    ''' </summary>
    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions

    ''' <summary>
    ''' Used only when EnablePerCornerBorderRadius is False and the value is non-zero. Otherwise the
    ''' four per-corner fields below are written instead.
    ''' </summary>
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    Public BorderColor As New LayoutColor(Drawing.Color.Black)
    Public TextOpacity As Double = 1.0
    Public IgnoreTextOpacity As Boolean = True
    Public GradientFirstColor As New LayoutColor(Drawing.Color.Black)
    Public GradientLastColor As New LayoutColor(Drawing.Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0
    Public CustomStyles As String = ""
    Public ScrollAreaWidth As Integer = 0
    Public ScrollAreaHeight As Integer = 0
    Public OverFlowHidden As Boolean = False
    Public BackgroundTileMode As Boolean = False
    Public BackgroundTileScale As Boolean = False
    Public BackgroundTileSize As New LayoutArea(0, 0, 100, 100)

    ''' <summary>
    ''' Converted to milliseconds for the $UPDATE_MS$ placeholder, so the default of 10 becomes
    ''' 600000. The product is Integer arithmetic, so values above 35791 minutes exceed the Integer
    ''' range.
    ''' </summary>
    Public WeatherUpdateMinutes As Integer = 10
    ''' <summary>
    ''' Substituted verbatim into the $WEATHER_URL$ placeholder, with no encoding applied here.
    ''' </summary>
    Public WeatherURL As String = ""

    ''' <summary>
    ''' Each slot may be Nothing. A Nothing slot gets an empty selector in the script and is skipped
    ''' when the HTML is rendered.
    ''' </summary>
    Public LayoutZoneCurrentDegrees As LZText = Nothing
    Public LayoutZoneHighDegrees As LZText = Nothing
    Public LayoutZoneLowDegrees As LZText = Nothing
    Public LayoutZoneCityState As LZText = Nothing
    Public LayoutZoneDayOfWeek As LZText = Nothing
    Public LayoutZoneWeatherIcon As LZImage = Nothing
    Public LayoutZoneSummary As LZText = Nothing

    ''' <summary>
    ''' Extra children are rendered and have their external refs collected under the lz_ prefix.
    ''' They get no placeholder in the weather script.
    ''' </summary>
    Public LayoutZones As New List(Of LayoutZone)


    ''' <summary>
    ''' Builds the single CSS rule for the outer div that CreateWebsiteComponents writes with the
    ''' same web-safe id. The websiteType, boptsMask and EditMode arguments are not read here.
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert,
                                     ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim temp As New System.Text.StringBuilder("")
        temp.AppendLine()
        ' These rules target the outer div written by CreateWebsiteComponents.
        If IgnoreTextOpacity = False Then
            temp.AppendLine($"div#{WebsiteUtil.WebSafeName(Name)}")
        Else
            temp.AppendLine($"div#{WebsiteUtil.WebSafeName(Name)}")
        End If

        temp.AppendLine("{")

        If (Me.BackgroundImage.FileName.Length) Then
            ' This path must match the fileOutPath built in GetAdditionalFileList, so that the CSS
            ' points at the resized file actually written.
            Dim fileOutPath As String = outputFilePrefix & IO.Path.GetFileName(Me.BackgroundImage.FileName)
            temp.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(fileOutPath, Me.BackgroundColor, New LayoutPadding(0), Me.BackgroundImageOptions))
        ElseIf (Me.GradientEnable) Then
            Dim gradMode As LayoutGradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor, Me.GradientLastColor.ToSystemColor, Me.GradientMode)
            temp.Append(WebsiteUtil.MakeCSSBackgroundStyle(gradMode))
        Else
            temp.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
        End If
        temp.AppendLine(" padding: 0px;")
        temp.AppendLine($" color: {Me.ForegroundColor.ToHTMLHex()};")

        ' Position and size go through cc so the layout coordinates map onto the output page's
        ' pixel space.
        temp.AppendLine($" top: {cc.ConvertY(Me.TopY)}px;")
        temp.AppendLine($" left: {cc.ConvertX(Me.LeftX)}px;")
        temp.AppendLine(" position: absolute;")

        If OverFlowHidden Then
            temp.AppendLine(" overflow: hidden;")
        Else
            temp.AppendLine(" overflow: auto;")
        End If

        temp.AppendLine($" width: {cc.ConvertWidth(Me.Width)}px;")
        temp.AppendLine($" height: {cc.ConvertHeight(Me.Height)}px;")

        If Me.BorderSize <> 0 Then
            ' Border-box keeps the border inside the converted width and height rather than
            ' growing the box.
            temp.AppendLine($" box-sizing: border-box;")
            Dim bpad As New LayoutPadding(Me.BorderSize)
            Dim cpad As LayoutPadding = cc.ConvertPadding(bpad)

            ' When the converted padding reports All as -1, the four sides are written as separate
            ' border rules.
            If cpad.All <> -1 Then
                temp.AppendLine($" border: {cpad.All}px solid {Me.BorderColor.ToHTMLHex()};")
            Else
                temp.AppendLine($" border-left: {cpad.left}px solid {Me.BorderColor.ToHTMLHex()};")
                temp.AppendLine($" border-right: {cpad.Right}px solid {Me.BorderColor.ToHTMLHex()};")
                temp.AppendLine($" border-top: {cpad.Top}px solid {Me.BorderColor.ToHTMLHex()};")
                temp.AppendLine($" border-bottom: {cpad.Bottom}px solid {Me.BorderColor.ToHTMLHex()};")
            End If
        End If

        If EnablePerCornerBorderRadius Then
            ' Every corner radius is converted with ConvertX, including the vertical extent of
            ' each corner.
            temp.AppendLine($" border-top-left-radius: {cc.ConvertX(Me.BorderRadiusTopLeft)}px;")
            temp.AppendLine($" border-top-right-radius: {cc.ConvertX(Me.BorderRadiusTopRight)}px;")
            temp.AppendLine($" border-bottom-left-radius: {cc.ConvertX(Me.BorderRadiusBottomLeft)}px;")
            temp.AppendLine($" border-bottom-right-radius: {cc.ConvertX(Me.BorderRadiusBottomRight)}px;")
        ElseIf (Me.BorderRadius <> 0) Then
            temp.AppendLine($" border-radius: {cc.ConvertX(Me.BorderRadius)}px;")
        End If

        If Me.Opacity < 1.0 Then
            ' The invariant culture forces a dot decimal separator, so 0.5 is never written as
            ' "0,5" under a comma culture. Full opacity writes nothing.
            temp.AppendLine($" opacity: {Me.Opacity.ToString(Globalization.CultureInfo.InvariantCulture)};")
        End If
        temp.AppendLine("}")
        temp.AppendLine()
        Return temp.ToString
    End Function

    ''' <summary>
    ''' Returns two components: a document-ready call and the function block filled in from the
    ''' template. The ready call's function name is built from the same web-safe name that replaces
    ''' $WPC_NAME$.
    ''' </summary>
    Private Function GetJSComponents(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of JSComponent)
        Dim temp As New List(Of JSComponent)
        Dim theName As String = WebsiteUtil.WebSafeName(Name)
        Dim JSCReady As New System.Text.StringBuilder

        Dim iniCode As New JSCJQueryDocReadyCode
        JSCReady.AppendLine($"  {theName}_update_weather();")
        iniCode.SetCode(JSCReady.ToString)
        temp.Add(iniCode)

        Dim jscc As New JSCFunctions
        Dim theCode As String = ""


        Dim cjs As String = "custom_weather_current_js.txt"
        Dim errMsg As String = ""
        ' The template is read from an embedded resource. Each placeholder below is then replaced
        ' with a jQuery selector or a setting.
        theCode = EmbeddedResource.GetFile(cjs, errMsg)

        theCode = theCode.Replace("$WPC_NAME$", theName)

        'day of week
        If Not IsNothing(LayoutZoneDayOfWeek) Then
            ' Text zones are addressed with a #p prefix on their web-safe name. The weather icon
            ' zone uses a bare # selector instead.
            theCode = theCode.Replace("$ID_DAYOFWEEK$", $"#p{WebsiteUtil.WebSafeName(LayoutZoneDayOfWeek.Name)}")
        Else
            ' A missing zone leaves an empty selector in place of the placeholder.
            theCode = theCode.Replace("$ID_DAYOFWEEK$", "")
        End If


        If Not IsNothing(LayoutZoneCityState) Then
            theCode = theCode.Replace("$ID_CITYSTATE$", $"#p{WebsiteUtil.WebSafeName(LayoutZoneCityState.Name)}")
        Else
            theCode = theCode.Replace("$ID_CITYSTATE$", "")
        End If

        If Not IsNothing(LayoutZoneCurrentDegrees) Then
            theCode = theCode.Replace("$ID_CURRENTTEMP$", $"#p{WebsiteUtil.WebSafeName(LayoutZoneCurrentDegrees.Name)}")
        Else
            theCode = theCode.Replace("$ID_CURRENTTEMP$", "")
        End If
        If Not IsNothing(LayoutZoneLowDegrees) Then
            theCode = theCode.Replace("$ID_LOTEMP$", $"#p{WebsiteUtil.WebSafeName(LayoutZoneLowDegrees.Name)}")
        Else
            theCode = theCode.Replace("$ID_LOTEMP$", "")
        End If
        If Not IsNothing(LayoutZoneHighDegrees) Then
            theCode = theCode.Replace("$ID_HITEMP$", $"#p{WebsiteUtil.WebSafeName(LayoutZoneHighDegrees.Name)}")
        Else
            theCode = theCode.Replace("$ID_HITEMP$", "")
        End If

        If Not IsNothing(LayoutZoneWeatherIcon) Then
            theCode = theCode.Replace("$ID_WEATHERICON$", $"#{WebsiteUtil.WebSafeName(LayoutZoneWeatherIcon.Name)}")
        Else
            theCode = theCode.Replace("$ID_WEATHERICON$", "")
        End If


        ' The summary zone is wired into the script and rendered, but it is left out of the arrays
        ' used for external refs.
        If Not IsNothing(LayoutZoneSummary) Then
            theCode = theCode.Replace("$ID_SUMMARY$", $"#p{WebsiteUtil.WebSafeName(LayoutZoneSummary.Name)}")
        Else
            theCode = theCode.Replace("$ID_SUMMARY$", "")
        End If

        theCode = theCode.Replace("$WEATHER_URL$", Me.WeatherURL)

        ' For example, 5 minutes gives 5 * 1000 * 60 = 300000 ms.
        Dim msec As Integer = Me.WeatherUpdateMinutes * 1000 * 60
        theCode = theCode.Replace("$UPDATE_MS$", msec.ToString)

        jscc.AppendCode(theCode)
        temp.Add(jscc)

        Return temp
    End Function

    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert,
                                           ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)

        ' The background image is resized to the inner area of the zone.
        Dim bpad As New LayoutPadding(Me.BorderSize)
        Dim temp As New List(Of WebFile)

        If (Me.BackgroundImage.FileName.Length) Then
            Dim height As Integer
            Dim width As Integer
            ' bpad.All is tested as a Boolean, so any non-zero value subtracts the borders before
            ' conversion. With sides of 5, a height of 200 converts as 190.
            If bpad.All Then
                height = cc.ConvertHeight(Me.Height - (bpad.Top + bpad.Bottom))
                width = cc.ConvertWidth(Me.Width - (bpad.Left + bpad.Right))
            Else
                height = cc.ConvertHeight(Me.Height)
                width = cc.ConvertWidth(Me.Width)
            End If

            Dim fileOutPath As String = outputFilePrefix & IO.Path.GetFileName(Me.BackgroundImage.FileName)
            ' The height is passed before the width in this call.
            Dim wf As WebFile = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, fileOutPath, height, width, Me.BackgroundImageOptions.ResizingOption)
            temp.Add(wf)
        End If


        Return temp
    End Function

    ''' <summary>
    ''' Collects refs from this zone and its children. Each child ref name is rewritten so
    ''' SetExternalRef can later route it back to the same child.
    ''' </summary>
    Public Shadows Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim temp As New List(Of ExternalFileRef)

        If (Me.BackgroundImage.FileName.Length) Then
            Dim efr As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            temp.Add(efr)
        End If

        ' These six slots exclude LayoutZoneSummary. Their positions, 0 to 5, must stay the same
        ' as the array in SetExternalRef, because the index is stored in the ref name.
        Dim jzones() As LayoutZone = {LayoutZoneCurrentDegrees, LayoutZoneHighDegrees, LayoutZoneLowDegrees, LayoutZoneCityState, LayoutZoneDayOfWeek, LayoutZoneWeatherIcon}

        Dim zoneNum As Integer = -1
        For Each za As LayoutZone In jzones
            ' The counter advances even for a Nothing slot, so the number always equals the slot's
            ' array position.
            zoneNum += 1
            If Not IsNothing(za) Then
                If TypeOf za Is IExternalReferences Then
                    Dim zones As List(Of ExternalFileRef) = (CType(za, IExternalReferences)).GetExternalRefs
                    If (zones.Count) Then
                        For Each efr As ExternalFileRef In zones
                            ' The child's ref objects are renamed in place. For example, the
                            ' BackgroundImage ref of LayoutZoneLowDegrees becomes
                            ' wz_2_BackgroundImage.
                            efr.Name = $"wz_{zoneNum}_{efr.Name}"
                        Next
                        temp.AddRange(zones)
                    End If
                End If
            End If
        Next

        zoneNum = -1
        ' Entries here are not checked for Nothing before the type test.
        For Each za As LayoutZone In Me.LayoutZones
            zoneNum += 1
            If TypeOf za Is IExternalReferences Then
                Dim zones As List(Of ExternalFileRef) = (CType(za, IExternalReferences)).GetExternalRefs
                If (zones.Count) Then
                    For Each efr As ExternalFileRef In zones
                        efr.Name = $"lz_{zoneNum}_{efr.Name}"
                    Next
                    temp.AddRange(zones)
                End If
            End If
        Next

        Return temp
    End Function

    ''' <summary>
    ''' Reverses the naming done by GetExternalRefs. An unprefixed BackgroundImage ref updates this
    ''' zone, and wz_/lz_ refs are handed to the indexed child after the prefix is stripped.
    ''' </summary>
    Public Shadows Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If

        Dim jzones() As LayoutZone = {LayoutZoneCurrentDegrees, LayoutZoneHighDegrees, LayoutZoneLowDegrees, LayoutZoneCityState, LayoutZoneDayOfWeek, LayoutZoneWeatherIcon}

        ' The name must split on "_" into exactly three parts. For example, wz_2_BackgroundImage
        ' yields index 2 and the child name BackgroundImage. A child ref whose own name contains
        ' an underscore does not match.
        If efr.Name.StartsWith("wz") Then
            Dim terms() As String = Split(efr.Name, "_")
            If terms.Length = 3 Then
                Dim zoneNum As Integer = -1
                Integer.TryParse(terms(1), zoneNum)
                If zoneNum <> -1 Then
                    If zoneNum < jzones.Length Then
                        ' The index selects from the same slot order used in GetExternalRefs. It
                        ' is cast to IExternalReferences and given the stripped name.
                        Dim ixr As IExternalReferences = CType(jzones(zoneNum), IExternalReferences)
                        efr.Name = terms(2)

                        ixr.SetExternalRef(efr)
                        Return
                    End If
                End If
            End If
        ElseIf efr.Name.StartsWith("lz") Then
            ' The same parsing is used for the lz_ prefix, indexing into LayoutZones instead.
            Dim terms() As String = Split(efr.Name, "_")
            If terms.Length = 3 Then
                Dim zoneNum As Integer = -1
                Integer.TryParse(terms(1), zoneNum)
                If zoneNum <> -1 Then
                    If zoneNum < Me.LayoutZones.Count Then
                        Dim ixr As IExternalReferences = CType(Me.LayoutZones(zoneNum), IExternalReferences)
                        efr.Name = terms(2)

                        ixr.SetExternalRef(efr)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Produces this zone's own styles, scripts and files, then wraps every child's HTML in the
    ''' outer div and appends the child's styles, scripts and files to the same result.
    ''' </summary>
    Public Shadows Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert,
                                                    ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim temp As New WebsiteComponents
        temp.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        temp.JSComponents = GetJSComponents(cc, outputFilePrefix)
        temp.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

        Dim sb As New System.Text.StringBuilder
        Dim theName As String = WebsiteUtil.WebSafeName(Name)
        Dim theClass As String = ""
        ' A class attribute is emitted only when ZoneSetClass is non-empty.
        If (Me.ZoneSetClass <> String.Empty) Then theClass = $"class='{Me.ZoneSetClass}' "
        ' This id is the one the div# selector in GeneratedStyles targets.
        sb.AppendLine($"    <div {theClass}id=""{theName}"">")

        'add the zones included into this component and render them
        Dim TL() As LayoutZone = {LayoutZoneCurrentDegrees, LayoutZoneHighDegrees, LayoutZoneLowDegrees, LayoutZoneCityState, LayoutZoneDayOfWeek, LayoutZoneWeatherIcon, LayoutZoneSummary}
        ' The non-Nothing named slots go first, followed by LayoutZones in list order.
        Dim TLL As New List(Of LayoutZone)
        For Each i As LayoutZone In TL
            If Not IsNothing(i) Then TLL.Add(i)
        Next
        TLL.AddRange(Me.LayoutZones)

        ' The LINQ ordering is stable, so children with equal DisplayIndex keep the slot-then-list
        ' order built above.
        Dim vt As IEnumerable(Of LayoutZone) = From item In TLL Order By item.DisplayIndex

        For Each za As LayoutZone In vt
            ' Each child gets the prefix extended with _name, which keeps its output file paths
            ' apart from this zone's. Each child must implement IWebsiteCreator for the cast to
            ' succeed.
            Dim ch As WebsiteComponents = CType(za, IWebsiteCreator).CreateWebsiteComponents(websiteType, boptsMask, cc, $"{outputFilePrefix}_{theName}", EditMode)
            sb.Append(ch.htmlText)
            ' Child styles are appended after this zone's own rule.
            temp.styles &= ch.styles
            temp.JSComponents.AddRange(ch.JSComponents)
            temp.AdditionalFiles.AddRange(ch.AdditionalFiles)
        Next

        sb.AppendLine("    </div>")
        temp.htmlText = sb.ToString
        Return temp
    End Function

    Public Overloads Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        ' The base call handles position and size. Border widths and radii are then scaled with
        ' ConvertMaintainRatio so corners and borders keep their proportions.
        MyBase.AdjustCoordinates(cc)
        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)
        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)

    End Sub

End Class
