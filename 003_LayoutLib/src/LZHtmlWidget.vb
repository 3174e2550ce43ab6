' Turns a layout zone that holds raw HTML into website output: CreateWebsiteComponents gathers the
' markup, one CSS rule, JavaScript pieces and the extra files to export. Without auto-update, the
' Html is placed inline in an absolutely positioned div. When ScaleToFit is on, that content is
' wrapped in an inner div that the outer div centres and a script from an embedded resource
' handles. With auto-update, the zone becomes an iframe whose page CreateIFrameHTML builds from a
' template; the page is exported as an extra file, and shared minute variables plus a ticker
' script are added. The markup, styles, scripts and exported file names are all built from the
' same web-safe zone name and prefixes, so ids, selectors and URLs line up. GetExternalRefs and
' SetExternalRef expose the file paths under fixed names so they can be read and rewritten, and
' AdjustCoordinates rescales the stored sizes.
Imports System.Drawing

Public Class LZHtmlWidget
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    ''' <summary>
    ''' Raw markup inserted verbatim into the div or the iframe page; any $WPC_NAME$ inside it is
    ''' replaced too, because the substitution runs over the whole assembled string.
    ''' </summary>
    Public Html As String = ""
    Public PreviewLabel As String = ""
    Public PreviewImage As New LayoutImage
    Public TextPadding As New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As New LayoutTextProperties

    ''' <summary>
    ''' When its FileName is non-empty, the image takes precedence over the gradient and the plain
    ''' colour in both style generators. It is exported as a resized copy named outputFilePrefix
    ''' plus its file name.
    ''' </summary>
    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions
    Public BackgroundImagePadding As New LayoutPadding(0)

    'BackgroundColor defined in base class
    Public BorderRadius As Integer = 0
    ''' <summary>
    ''' Values below 1.0 add an opacity rule; 1.0 or above adds none.
    ''' </summary>
    Public Opacity As Double = 1.0
    ''' <summary>
    ''' Zero means no border rule at all; otherwise it seeds a LayoutPadding whose converted sides
    ''' become the CSS border widths.
    ''' </summary>
    Public BorderSize As Integer = 0

    Public GradientFirstColor As New LayoutColor(Drawing.Color.Black)
    Public GradientLastColor As New LayoutColor(Drawing.Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    ''' <summary>
    ''' Only consulted when there is no background image file.
    ''' </summary>
    Public GradientEnable As Boolean = False

    Public BorderColor As New LayoutColor(Drawing.Color.Black)

    ''' <summary>
    ''' When True, the Html is wrapped in an inner div with id i plus the web-safe name, the outer
    ''' div becomes a centring box, and the scaling script is added; it wins over AutoAlignEnable.
    ''' </summary>
    Public ScaleToFit As Boolean = True
    Public MaintainAspectRatio As Boolean = True
    Public AutoAlignEnable As Boolean = False
    ''' <summary>
    ''' The alignment values only matter when AutoAlignEnable is True and ScaleToFit is False; any
    ''' value outside the listed cases falls back to center.
    ''' </summary>
    Public AutoAlignVertical As LayoutLib.LayoutTextProperties.VerticalAlignments = LayoutTextProperties.VerticalAlignments.middle
    Public AutoAlignHorizontal As LayoutLib.LayoutTextProperties.HorizontalAlignments = LayoutTextProperties.HorizontalAlignments.center

    ''' <summary>
    ''' Switches all output to the iframe form: iframe markup, iframe styles, ticker scripts and a
    ''' generated page file.
    ''' </summary>
    Public EnableAutoUpdate As Boolean = False
    ''' <summary>
    ''' Zero or negative values make GetJSComponents return no scripts for the iframe.
    ''' </summary>
    Public AutoUpdateMinutes As Integer = 60 ' auto update every hour by default

    ''' <summary>
    ''' When True, each corner is converted with ConvertX on its own and BorderRadius is skipped in
    ''' the div styles.
    ''' </summary>
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0

    Public AdditionalFiles As New List(Of String) ' to export in addition to main file (add more html, images, javascript etc.)
    ''' <summary>
    ''' Applied only to AdditionalFiles destinations; the background image and the iframe page use
    ''' outputFilePrefix instead.
    ''' </summary>
    Public AdditionalFilePrefix As String = "" ' if we want to add a prefix for the name


    ''' <summary>
    ''' Builds the CSS rule for the inline div, used only when EnableAutoUpdate is off. Its selector
    ''' must match the div id that GeneratedHTML writes, since both come from WebSafeName(Name).
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, _
                                     ByVal boptsMask As Integer, _
                                     ByVal cc As CoordConvert, _
                                      ByVal outputFilePrefix As String, _
                                      ByVal EditMode As Boolean) As String
        Dim retval As New System.Text.StringBuilder("")
        ' Built from BorderSize; after conversion through cc, its sides give the border widths
        ' below.
        Dim defaultStyles As New LayoutPadding(BorderSize)


        retval.AppendLine()
        retval.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        retval.AppendLine("{")


        ' A non-zero Length converts to True, so an empty file name falls through to the gradient
        ' or plain colour. The image URL here must equal the destination name in
        ' GetAdditionalFileList, which builds it the same way from outputFilePrefix.
        If (BackgroundImage.FileName.Length) Then
            Dim outPutImageFileName As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            retval.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(outPutImageFileName, Me.BackgroundColor, New LayoutPadding(0), Me.BackgroundImageOptions))

        ElseIf (Me.GradientEnable) Then
            Dim grad As LayoutGradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor(), Me.GradientLastColor.ToSystemColor(), Me.GradientMode)

            retval.Append(WebsiteUtil.MakeCSSBackgroundStyle(grad))

        Else
            retval.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))

        End If

        retval.AppendLine(" padding: 0px;")

        retval.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex))
        ' The position comes from the zone's layout coordinates run through cc, so the div lands
        ' where the zone sits on the converted page.
        retval.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        retval.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        retval.AppendLine(" position: absolute;")

        ' display: table is only written when neither centring mode applies; the centring branches
        ' below write their own display values.
        If (Not Me.ScaleToFit AndAlso Not AutoAlignEnable) Then
            retval.AppendLine(" display: table;")
        End If

        retval.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        retval.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))

        ' border-box keeps the border inside the converted width and height, so a 200px zone with
        ' a 2px border still occupies 200px overall.
        If (BorderSize <> 0) Then
            retval.AppendLine(String.Format(" box-sizing: border-box;"))


            Dim convertedDS As LayoutPadding = cc.ConvertPadding(defaultStyles)
            Dim allbval As Integer = convertedDS.All
            ' An All value of -1 is handled as sides that differ, so each side gets its own rule;
            ' any other value is written as one shared border width.
            If (allbval = -1) Then
                retval.AppendLine(String.Format(" border-left: {0}px solid {1};", convertedDS.Left, BorderColor.ToHTMLHex))
                retval.AppendLine(String.Format(" border-right: {0}px solid {1};", convertedDS.Right, BorderColor.ToHTMLHex))
                retval.AppendLine(String.Format(" border-top: {0}px solid {1};", convertedDS.Top, BorderColor.ToHTMLHex))
                retval.AppendLine(String.Format(" border-bottom: {0}px solid {1};", convertedDS.Bottom, BorderColor.ToHTMLHex))
            Else
                retval.AppendLine(String.Format(" border: {0}px solid {1};", allbval, BorderColor.ToHTMLHex))
            End If

        End If

        ' Corner radii go through ConvertX like the single radius, so they scale with the
        ' horizontal conversion only.
        If (EnablePerCornerBorderRadius) Then
            retval.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopLeft)))
            retval.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopRight)))
            retval.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomLeft)))
            retval.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomRight)))
        Else
            If (Me.BorderRadius <> 0) Then
                retval.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(Me.BorderRadius)))
            End If
        End If


        If (Opacity < 1.0) Then
            ' InvariantCulture keeps the decimal point, so 0.5 is written as 0.5 even under a
            ' culture that would print 0,5 and so produce invalid CSS.
            retval.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.Opacity))
        End If

        ' Old-style flexbox rules for WebKit, IE10, Firefox and the W3C draft all centre the inner
        ' div on both axes. Each browser keeps the last display value it understands in the rule.
        If (Me.ScaleToFit) Then

            retval.AppendLine(" display: -webkit-box;")
            retval.AppendLine(" -webkit-box-align: center;")
            retval.AppendLine(" -webkit-box-pack: center;")

            retval.AppendLine(" /* Internet Explorer 10 */")
            retval.AppendLine(" display:-ms-flexbox;")

            retval.AppendLine(" -ms-flex-pack:center;")
            retval.AppendLine(" -ms-flex-align:center;")

            retval.AppendLine(" /* Firefox */")
            retval.AppendLine(" display:-moz-box;")

            retval.AppendLine(" -moz-box-pack:center;")
            retval.AppendLine(" -moz-box-align:center;")

            retval.AppendLine(" /* W3C */")
            retval.AppendLine(" display:box;")

            retval.AppendLine(" box-pack:center;")
            retval.AppendLine(" box-align:center;")

        ElseIf (AutoAlignEnable) Then
            retval.AppendLine(" display: -webkit-box;")


            Select Case AutoAlignVertical
                Case LayoutTextProperties.VerticalAlignments.top
                    retval.AppendLine(" -webkit-box-align: start;")
                Case LayoutTextProperties.VerticalAlignments.middle
                    retval.AppendLine(" -webkit-box-align: center;")
                Case LayoutTextProperties.VerticalAlignments.bottom
                    retval.AppendLine(" -webkit-box-align: end;")
                Case Else
                    retval.AppendLine(" -webkit-box-align: center;")
            End Select


            Select Case AutoAlignHorizontal
                Case LayoutTextProperties.HorizontalAlignments.left
                    retval.AppendLine(" -webkit-box-pack: start;")
                Case LayoutTextProperties.HorizontalAlignments.center
                    retval.AppendLine(" -webkit-box-pack: center;")
                Case LayoutTextProperties.HorizontalAlignments.right
                    retval.AppendLine(" -webkit-box-pack: end;")
                Case Else
                    retval.AppendLine(" -webkit-box-pack: center;")
            End Select


            ' alt
            retval.AppendLine(" /* Internet Explorer 10 */")
            retval.AppendLine(" display:-ms-flexbox;")


            Select Case AutoAlignVertical
                Case LayoutTextProperties.VerticalAlignments.top
                    retval.AppendLine(" -ms-flex-align: start;")
                Case LayoutTextProperties.VerticalAlignments.middle
                    retval.AppendLine(" -ms-flex-align: center;")
                Case LayoutTextProperties.VerticalAlignments.bottom
                    retval.AppendLine(" -ms-flex-align: end;")
                Case Else
                    retval.AppendLine(" -ms-flex-align: center;")
            End Select

            Select Case AutoAlignHorizontal
                Case LayoutTextProperties.HorizontalAlignments.left
                    retval.AppendLine(" -ms-flex-pack: start;")
                Case LayoutTextProperties.HorizontalAlignments.center
                    retval.AppendLine(" -ms-flex-pack: center;")
                Case LayoutTextProperties.HorizontalAlignments.right
                    retval.AppendLine(" -ms-flex-pack: end;")
                Case Else
                    retval.AppendLine(" -ms-flex-pack: center;")
            End Select

            ' alt
            retval.AppendLine(" /* Firefox */")
            retval.AppendLine(" display:-moz-box;")

            Select Case AutoAlignVertical
                Case LayoutTextProperties.VerticalAlignments.top
                    retval.AppendLine(" -moz-box-align: start;")
                Case LayoutTextProperties.VerticalAlignments.middle
                    retval.AppendLine(" -moz-box-align: center;")
                Case LayoutTextProperties.VerticalAlignments.bottom
                    retval.AppendLine(" -moz-box-align: end;")
                Case Else
                    retval.AppendLine(" -moz-box-align: center;")
            End Select

            Select Case AutoAlignHorizontal
                Case LayoutTextProperties.HorizontalAlignments.left
                    retval.AppendLine(" -moz-box-pack: start;")
                Case LayoutTextProperties.HorizontalAlignments.center
                    retval.AppendLine(" -moz-box-pack: center;")
                Case LayoutTextProperties.HorizontalAlignments.right
                    retval.AppendLine(" -moz-box-pack: end;")
                Case Else
                    retval.AppendLine(" -moz-box-pack: center;")
            End Select

            ' alt
            retval.AppendLine(" /* W3C */")
            retval.AppendLine(" display:box;")

            Select Case AutoAlignVertical
                Case LayoutTextProperties.VerticalAlignments.top
                    retval.AppendLine(" box-align: start;")
                Case LayoutTextProperties.VerticalAlignments.middle
                    retval.AppendLine(" box-align: center;")
                Case LayoutTextProperties.VerticalAlignments.bottom
                    retval.AppendLine(" box-align: end;")
                Case Else
                    retval.AppendLine(" box-align: center;")
            End Select

            Select Case AutoAlignHorizontal
                Case LayoutTextProperties.HorizontalAlignments.left
                    retval.AppendLine(" box-pack: start;")
                Case LayoutTextProperties.HorizontalAlignments.center
                    retval.AppendLine(" box-pack: center;")
                Case LayoutTextProperties.HorizontalAlignments.right
                    retval.AppendLine(" box-pack: end;")
                Case Else
                    retval.AppendLine(" box-pack: center;")
            End Select

        End If

        retval.AppendLine("}")
        retval.AppendLine()
        Return retval.ToString
    End Function

    ''' <summary>
    ''' Returns the zone's markup: either an inline div holding Html, or a single iframe pointing at
    ''' the page file that GetAdditionalFileList writes.
    ''' </summary>
    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, _
                                   ByVal boptsMask As Integer, _
                                   ByVal cc As CoordConvert, _
                                      ByVal outputFilePrefix As String, _
                                      ByVal EditMode As Boolean) As String

        Dim retval As New System.Text.StringBuilder("")
        Dim retstring As String = ""

        If (Not EnableAutoUpdate) Then
            retval.AppendLine("  <div id=""$WPC_NAME$"">")
            retval.AppendLine()
            If (Not Me.ScaleToFit) Then
                retval.AppendLine(Html)
            Else
                ' The inner id is i plus the web-safe name, the same string GetInputTagName
                ' returns for this zone.
                retval.AppendLine("    <div id=""i$WPC_NAME$"">")
                retval.AppendLine(Html)
                retval.AppendLine("    </div>")
            End If

            retval.AppendLine("  </div>")
            retval.AppendLine()
            retstring = retval.ToString
            ' Replacing after assembly substitutes the placeholder in both wrapper ids and
            ' anywhere inside Html.
            retstring = retstring.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))

        Else
            ' The src is the prefix, an underscore, the web-safe name and .html. With prefix p and
            ' safe name News it is p_News.html, the same name the generated page file is given.
            retstring = String.Format("  <iframe id='{1}' src='{0}_{1}.html' frameborder=0/>not supported</iframe>{2}", outputFilePrefix, WebsiteUtil.WebSafeName(Name), vbCrLf)

        End If

        Return retstring
    End Function

    ''' <summary>
    ''' Lists the files exported beside the page: the resized background image, the iframe page in
    ''' auto-update mode, then each AdditionalFiles entry in list order.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, _
                                       ByVal boptsMask As Integer, _
                                       ByVal cc As CoordConvert, _
                                    ByVal outputFilePrefix As String, _
                                    ByVal EditMode As Boolean) As List(Of WebFile)
        Dim defaultStyles As New LayoutPadding(BorderSize)

        Dim want As New List(Of WebFile)

        If (BackgroundImage.FileName.Length) Then


            Dim adjustedImageHeight As Integer
            Dim adjustedImageWidth As Integer

            ' All converts to True for any non-zero value, including -1, so the image shrinks on
            ' both axes whenever there is a border. If Height is 200 and each side is 5, the
            ' height becomes ConvertHeight(190); the subtraction happens in layout units before
            ' conversion.
            If (defaultStyles.All) Then
                adjustedImageHeight = cc.ConvertHeight(Me.Height - (defaultStyles.Top + defaultStyles.Bottom))
                adjustedImageWidth = cc.ConvertWidth(Me.Width - (defaultStyles.Left + defaultStyles.Right))
            Else
                adjustedImageHeight = cc.ConvertHeight(Me.Height)
                adjustedImageWidth = cc.ConvertWidth(Me.Width)
            End If

            Dim outPutImageFileName As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            ' The size arguments go height first, then width; the resizing option from
            ' BackgroundImageOptions is passed through unchanged.
            Dim wf As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, outPutImageFileName, adjustedImageHeight, adjustedImageWidth, BackgroundImageOptions.ResizingOption)

            want.Add(wf)

        End If

        If (EnableAutoUpdate) Then
            ' The page is generated at export time from the current fields, so its Html and sizes
            ' agree with the iframe styles produced in the same call.
            Dim htmlData As String = CreateIFrameHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
            Dim wf As WebFile = WebFile.CreateStringDataWebFile(String.Format("{0}_{1}.html", outputFilePrefix, WebsiteUtil.WebSafeName(Name)), htmlData)
            want.Add(wf)
        End If

        If AdditionalFiles.Count Then
            For Each fileSrc In AdditionalFiles
                ' Only the file name is kept, behind AdditionalFilePrefix, so two sources with the
                ' same name in different folders map to the same destination.
                Dim pathDest As String = String.Format("{0}{1}", AdditionalFilePrefix, System.IO.Path.GetFileName(fileSrc))
                Dim wf As WebFile = WebFile.CreateWebFile(fileSrc, pathDest)
                want.Add(wf)
            Next
        End If
        Return want
    End Function

    ''' <summary>
    ''' Reports each external path under a fixed name: BackgroundImage, then AdditionalFile_0,
    ''' AdditionalFile_1 and so on in list order. SetExternalRef parses these names back.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim retval As New List(Of ExternalFileRef)

        Dim efr As ExternalFileRef
        If (BackgroundImage.FileName.Length) Then
            efr = New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            retval.Add(efr)
        End If

        If (AdditionalFiles.Count) Then
            Dim i As Integer = 0
            For Each s In AdditionalFiles
                Dim nf As String = String.Format("AdditionalFile_{0}", i)
                i += 1
                efr = New ExternalFileRef(nf, s)
                retval.Add(efr)
            Next
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Writes a rewritten path back by name. An index outside the list is ignored, so this can
    ''' update entries but never add them.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If (efr.Name = "BackgroundImage") Then
            BackgroundImage.FileName = efr.FileName
        End If


        Dim pre As String = "AdditionalFile_"
        If (efr.Name.StartsWith(pre)) Then
            ' For example, AdditionalFile_2 gives suffix 2, which replaces the third entry.
            Dim sfx As String = efr.Name.Substring(pre.Length)
            Dim indx As Integer = -1
            Integer.TryParse(sfx, indx)
            If (indx >= 0 AndAlso indx < AdditionalFiles.Count) Then
                AdditionalFiles(indx) = efr.FileName
            End If
        End If

    End Sub

    ''' <summary>
    ''' Assembles every output part. EnableAutoUpdate picks the iframe or div style rule here, and
    ''' the other helpers branch on the same flag, so markup, styles, scripts and files stay in one
    ''' mode.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, _
                                        ByVal boptsMask As Integer, _
                                        ByVal cc As CoordConvert, _
                                        ByVal outputFilePrefix As String, _
                                        ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim retval As New WebsiteComponents
        retval.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

        If (EnableAutoUpdate) Then
            retval.styles = GeneratedStylesForIframe(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Else
            retval.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        End If
        retval.JSComponents = GetJSComponents(websiteType)
        retval.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Return retval
    End Function

    ''' <summary>
    ''' Shared, so callers can get the inner div id from a zone name without an instance; it matches
    ''' the id GeneratedHTML writes when ScaleToFit is on.
    ''' </summary>
    Public Shared Function GetInputTagName(ByVal NameOfZone As String) As String
        Dim wpcObjName As String = WebsiteUtil.WebSafeName(NameOfZone)
        Return String.Format("i{0}", wpcObjName)
    End Function

    ''' <summary>
    ''' Returns the scripts for the current mode: shared variables, a ticker script and a start-up
    ''' reload call for auto-update, or the scaling script for ScaleToFit, or nothing.
    ''' </summary>
    Private Function GetJSComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes) As List(Of JSComponent)
        Dim wpcObjName As String = WebsiteUtil.WebSafeName(Name)
        Dim components As New List(Of JSComponent)

        If (EnableAutoUpdate) Then
            'First, do we need auto update code
            If (AutoUpdateMinutes <= 0) Then
                ' A non-positive interval yields an empty list, so the iframe markup is still
                ' emitted but gets no variables, ticker or start-up call.
                Return components
            End If

            'Create global variables for the minute ticker and the update interval
            Dim ssvar As New JSCSharedVars()
            ' The names carry the web-safe name so several widgets on one page keep separate
            ' values. Safe name News with 60 minutes gives News_minute_ticker at 0 and
            ' News_update_minutes at 60.
            ssvar.AddVar(String.Format("{0}_minute_ticker", wpcObjName), "0")
            ssvar.AddVar(String.Format("{0}_update_minutes", wpcObjName), Me.AutoUpdateMinutes.ToString)
            components.Add(ssvar)

            'Create functions
            Dim f As New JSCFunctions
            Dim funcString As String
            ' The ticker text is a template whose $WPC_NAME$ placeholders take the web-safe name,
            ' matching the variable names above.
            funcString = EmbeddedResource.GetFile("html_widget_ticker_js.txt", "")
            funcString = funcString.Replace("$WPC_NAME$", wpcObjName)
            f.AppendCode(funcString)
            components.Add(f)

            'Function call to load the iframe on start
            Dim initCode As New JSCInitCode
            Dim initCodeString As String = ""
            ' Calls name_reloadIframe once at start-up; the function name is built from the same
            ' web-safe name substituted into the ticker script.
            initCodeString = String.Format(" {0}_reloadIframe();{1}", wpcObjName, vbCrLf)
            initCode.SetCode(initCodeString)
            components.Add(initCode)

            Return components
        Else


            ' Without ScaleToFit, the inline div gets no script.
            If Not ScaleToFit Then
                Return components
            End If

            Dim f As New JSCFunctions
            Dim funcString As String
            funcString = EmbeddedResource.GetFile("html_widget_js.txt", "")
            funcString = funcString.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
            ' IIf returns Object, so CStr turns the choice into the JavaScript literal true or
            ' false.
            funcString = funcString.Replace("$MAINTAIN_RATIO$", CStr(IIf(Me.MaintainAspectRatio, "true", "false")))
            f.AppendCode(funcString)
            components.Add(f)

            ' android devices have a problem with re-sizing after rotation...
            ' this fixes it
            If (WebsiteUtil.IsAndroidOrMP700(websiteType)) Then
                Dim initCode As New JSCInitCode
                Dim initCodeString As String = ""

                initCodeString = " htmlwidget_scale_" & WebsiteUtil.WebSafeName(Name) & "();" & vbCrLf
                initCode.SetCode(initCodeString)

                components.Add(initCode)
            End If

            Return components
        End If

    End Function

    ''' <summary>
    ''' Style rule for iframe#name, used instead of GeneratedStyles in auto-update mode. It writes
    ''' no box-sizing and no centring rules, and only the single BorderRadius.
    ''' </summary>
    Private Function GeneratedStylesForIframe(ByVal websiteType As WebsiteCreator.WebSiteTypes, _
                                               ByVal boptsMask As Integer, _
                                               ByVal cc As CoordConvert, _
                                                  ByVal outputFilePrefix As String, _
                                                  ByVal EditMode As Boolean) As String
        Dim retval As New System.Text.StringBuilder("")

        Dim defaultStyles As New LayoutPadding(BorderSize)


        retval.AppendLine()
        retval.AppendLine(String.Format("iframe#{0}", WebsiteUtil.WebSafeName(Name)))
        retval.AppendLine("{")


        If (BackgroundImage.FileName.Length) Then
            Dim outPutImageFileName As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            retval.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(outPutImageFileName, Me.BackgroundColor, New LayoutPadding(0), Me.BackgroundImageOptions))
        ElseIf (Me.GradientEnable) Then
            Dim grad As LayoutGradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor(), Me.GradientLastColor.ToSystemColor(), Me.GradientMode)

            retval.Append(WebsiteUtil.MakeCSSBackgroundStyle(grad))

        Else
            retval.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
        End If

        retval.AppendLine(" padding: 0px;")
        retval.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex))
        retval.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        retval.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        retval.AppendLine(" position: absolute;")

        If (Not Me.ScaleToFit AndAlso Not AutoAlignEnable) Then
            retval.AppendLine(" display: table;")
        End If

        Dim convertedDS As LayoutPadding
        convertedDS = cc.ConvertPadding(defaultStyles)

        Dim allbval As Integer = convertedDS.All
        ' With no converted border, the full converted zone size is used.
        If (allbval = 0) Then
            retval.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
            retval.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height)))

        Else
            ' On Android or MP700 targets the full size is kept. Elsewhere the border widths are
            ' subtracted so that content plus border fills the zone; for example, width 300 with
            ' left and right borders of 3 gives 294px.
            If (WebsiteUtil.IsAndroidOrMP700(websiteType)) Then
                retval.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
                retval.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height)))
            Else
                retval.AppendLine(String.Format(" width: {0}px;", (cc.ConvertWidth(Me.Width) - (convertedDS.Left + convertedDS.Right))))
                retval.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height) - (convertedDS.Top + convertedDS.Bottom)))
            End If

            ' Same -1 per-side handling as in GeneratedStyles.
            If (allbval = -1) Then
                retval.AppendLine(String.Format(" border-left: {0}px solid {1};", convertedDS.Left, BorderColor.ToHTMLHex))
                retval.AppendLine(String.Format(" border-right: {0}px solid {1};", convertedDS.Right, BorderColor.ToHTMLHex))
                retval.AppendLine(String.Format(" border-top: {0}px solid {1};", convertedDS.Top, BorderColor.ToHTMLHex))
                retval.AppendLine(String.Format(" border-bottom: {0}px solid {1};", convertedDS.Bottom, BorderColor.ToHTMLHex))
            Else
                retval.AppendLine(String.Format(" border: {0}px solid {1};", allbval, BorderColor.ToHTMLHex))
            End If

        End If

        If (Me.BorderRadius <> 0) Then
            retval.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(Me.BorderRadius)))
        End If

        If (Opacity < 1.0) Then
            retval.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.Opacity))
        End If


        retval.AppendLine("}")
        retval.AppendLine()

        Return retval.ToString
    End Function

    ''' <summary>
    ''' Builds the standalone page the iframe loads, from an embedded template whose style, markup,
    ''' ratio and name placeholders are filled in.
    ''' </summary>
    Private Function CreateIFrameHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, _
                                     ByVal boptsMask As Integer, _
                                     ByVal cc As CoordConvert, _
                                        ByVal outputFilePrefix As String, _
                                        ByVal EditMode As Boolean) As String

        Dim wpcObjName As String = WebsiteUtil.WebSafeName(Name)

        Dim mainHTML As New System.Text.StringBuilder("")
        Dim pageHtml As String
        Dim stylesBlock As String

        pageHtml = EmbeddedResource.GetFile("html_widget_external_html.txt", "")
        stylesBlock = ""

        ' The body rule hides overflow and removes margin and padding so the div starts at the
        ' page origin inside the iframe.
        mainHTML.AppendLine("body")
        mainHTML.AppendLine("{")
        mainHTML.AppendLine(String.Format(" background-color: {0};", Me.BackgroundColor.ToHTMLHex))
        mainHTML.AppendLine(" overflow: hidden;")
        mainHTML.AppendLine(" margin: 0px;")
        mainHTML.AppendLine(" padding: 0px;")
        mainHTML.AppendLine("}")
        mainHTML.AppendLine()

        ' the actual div we are in...

        mainHTML.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        mainHTML.AppendLine("{")

        ' Only the plain background colour is used here; the image or gradient goes on the iframe
        ' element itself through GeneratedStylesForIframe.
        mainHTML.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))

        mainHTML.AppendLine(" padding: 0px;")
        mainHTML.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex))

        ' Inside its own page the div sits at 0,0; the zone's placement on the main page is
        ' carried by the iframe's styles.
        mainHTML.AppendLine(String.Format(" top: 0px;"))
        mainHTML.AppendLine(String.Format(" left: 0px;"))
        mainHTML.AppendLine(" position: absolute;")

        If (Not Me.ScaleToFit AndAlso Not AutoAlignEnable) Then
            mainHTML.AppendLine(" display: table;")
        End If

        mainHTML.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
        mainHTML.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height)))


        ' Only the WebKit centring rules are written here, unlike the four prefixed sets in
        ' GeneratedStyles.
        If (Me.ScaleToFit) Then

            mainHTML.AppendLine(" display: -webkit-box;")
            mainHTML.AppendLine(" -webkit-box-align: center;")
            mainHTML.AppendLine(" -webkit-box-pack: center;")

        ElseIf (AutoAlignEnable) Then
            mainHTML.AppendLine(" display: -webkit-box;")

            Select Case AutoAlignVertical

                Case LayoutTextProperties.VerticalAlignments.top
                    mainHTML.AppendLine(" -webkit-box-align: start;")

                Case LayoutTextProperties.VerticalAlignments.middle
                    mainHTML.AppendLine(" -webkit-box-align: center;")

                Case LayoutTextProperties.VerticalAlignments.bottom
                    mainHTML.AppendLine(" -webkit-box-align: end;")

                Case Else
                    mainHTML.AppendLine(" -webkit-box-align: center;")

            End Select

            Select Case AutoAlignHorizontal

                Case LayoutTextProperties.HorizontalAlignments.left
                    mainHTML.AppendLine(" -webkit-box-pack: start;")
                    Exit Select
                Case LayoutTextProperties.HorizontalAlignments.center
                    mainHTML.AppendLine(" -webkit-box-pack: center;")
                    Exit Select
                Case LayoutTextProperties.HorizontalAlignments.right
                    mainHTML.AppendLine(" -webkit-box-pack: end;")
                    Exit Select
                Case Else
                    mainHTML.AppendLine(" -webkit-box-pack: center;")
                    Exit Select

            End Select
        End If

        mainHTML.AppendLine("}")
        mainHTML.AppendLine()

        stylesBlock &= mainHTML.ToString

        ' Styles are merged into the page before the builder is reused; any placeholders they
        ' contain are resolved by the final $WPC_NAME$ replacement.
        pageHtml = pageHtml.Replace("$INSERTED_STYLES$", stylesBlock)

        ' Clears the builder so it can be reused for the markup; the styles were already merged
        ' into pageHtml.
        mainHTML.Length = 0

        mainHTML.AppendLine("  <div id=""$WPC_NAME$"">")
        mainHTML.AppendLine()
        If (Not Me.ScaleToFit) Then
            mainHTML.AppendLine(Html)
        Else
            mainHTML.AppendLine("    <div id=""i$WPC_NAME$"">")
            mainHTML.AppendLine(Html)
            mainHTML.AppendLine("    </div>")
        End If

        mainHTML.AppendLine("  </div>")
        mainHTML.AppendLine()

        ' Order matters here. $MAINTAIN_RATIO$ is replaced before the markup is inserted, so only
        ' the template's own occurrences change. $WPC_NAME$ is replaced last, so it also reaches
        ' the styles and the Html.
        pageHtml = pageHtml.Replace("$MAINTAIN_RATIO$", CStr(IIf(Me.MaintainAspectRatio, "true", "false")))
        pageHtml = pageHtml.Replace("$INSERTED_HTML$", mainHTML.ToString)
        pageHtml = pageHtml.Replace("$WPC_NAME$", wpcObjName)

        Return pageHtml
    End Function

    ''' <summary>
    ''' Rescales stored sizes after the base class converts the zone. Border size, the single radius
    ''' and all four corner radii go through ConvertMaintainRatio, and text padding and properties
    ''' are replaced by what their ConvertCoordinates returns.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)

        TextPadding = TextPadding.ConvertCoordinates(cc)
        TextProperties = TextProperties.ConvertCoordinates(cc)

        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)

        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)


    End Sub



End Class
