Imports System.IO
Imports System.Text

''' <summary>
''' Turns a layout into a website: one page, baseName.html, with its styles and scripts inline, and
''' every file it uses beside it in the output folder (no subfolders).
''' </summary>
Public Class WebsiteCreator

    ''' <summary>
    ''' WEBSITE_MP700 is the media player's page, WEBSITE_NORMAL a page for a PC browser,
    ''' WEBSITE_HTML_PREVIEW a page without scripts.
    ''' </summary>
    Public Enum WebSiteTypes
        ''' <summary>
        ''' The chosen value reaches each zone unchanged through CreateWebsiteComponents; nothing in
        ''' this class branches on it.
        ''' </summary>
        WEBSITE_NORMAL = 0
        WEBSITE_HTML_PREVIEW = 1
        WEBSITE_ANDROID = 2
        WEBSITE_MP700 = 3
    End Enum

    Public Enum WebsiteLayoutOptions
        ABSOLUTE_POSITIONING = 0
    End Enum

    ''' <summary>
    ''' The jQuery file every page with script loads.
    ''' </summary>
    Public Const JQUERY_FILE As String = "jquery.min.js"
    ''' <summary>
    ''' The page shared by all layouts of a player that a shared overlay shows over the layout; the
    ''' player keeps it, the layout's page only loads it when it is there.
    ''' </summary>
    Public Const SHARED_OVERLAY_FILE As String = "sharedoverlay.html"

    ''' <summary>
    ''' The class keeps no fields, and each GenerateWebSite call builds its own buffers, so one
    ''' instance can produce several sites in turn.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Writes the website of lc into outputFolder. Zone coordinates are scaled from the canvas size
    ''' to options.Width x options.Height; output files are named baseName_... so that several
    ''' layouts can share one folder. Returns False with errmsg set when a file can't be read or
    ''' written.
    ''' </summary>
    Public Function GenerateWebSite(ByVal lc As LayoutCanvas, ByVal options As WebsiteDef, ByVal outputFolder As String, ByRef errmsg As String) As Boolean
        ' Every later read goes through the copy opt, and options itself is not touched again.
        Dim opt As WebsiteDef = options.Copy()
        ' Worked example: a 1920x1080 canvas written at 1280x720 gives both ratios 2/3, so a zone
        ' at LeftX 300 ends up at 200.
        Dim cc As New CoordConvert(New LayoutSize(lc.CanvasWidth, lc.CanvasHeight), New LayoutSize(opt.Width, opt.Height))
        ' With baseName lobby, a source image bg.png is written as lobby_bg.png, and the page is
        ' lobby.html.
        Dim prefix As String = opt.baseName & "_"
        Dim styles As New StringBuilder
        Dim zonesHtml As New StringBuilder
        Dim components As New List(Of JSComponent)
        ' Files from the canvas, the zones and the libraries all collect here; repeats are
        ' harmless because WriteFiles writes only the first entry for each output name.
        Dim files As New List(Of WebFile)

        Try
            ' The body and font-face rules come before any zone style; CanvasStyles also adds the
            ' background and font files to files.
            styles.Append(CanvasStyles(lc, opt, cc, prefix, files))

            ' Zones are sorted by DisplayIndex, lowest first, and LINQ ordering is stable, so
            ' zones with equal indices keep their list order; this order is the order of the zone
            ' markup.
            Dim zones As New List(Of LayoutZone)(From z In lc.LayoutZones Order By z.DisplayIndex)
            ' The shared overlay is added after the sort, so its markup follows every zone; it is
            ' sized in canvas units like the others because it gets the same cc.
            If opt.SharedOverlay Then
                zones.Add(New LZSharedOverlay With {.Name = "SharedOverlay", .Width = lc.CanvasWidth, .Height = lc.CanvasHeight,
                                                    .OverlayFileName = SHARED_OVERLAY_FILE})
            End If
            For Each z As LayoutZone In zones
                ' A zone is in edit mode when all zones are, or when its Name appears in
                ' EditModeZones.
                Dim editMode As Boolean = opt.EditModeAllZones OrElse opt.EditModeZones.Contains(z.Name)
                ' Every zone must implement IWebsiteCreator; a zone kind that does not throws
                ' InvalidCastException, which the Catch below turns into errmsg.
                Dim wc As WebsiteComponents = CType(z, IWebsiteCreator).CreateWebsiteComponents(opt.wsType, opt.BrowserOptions, cc, prefix, editMode)
                zonesHtml.Append(wc.htmlText)
                styles.Append(wc.styles)
                ' A zone may return Nothing for its script components or its extra files; those
                ' lists are then skipped.
                If Not IsNothing(wc.JSComponents) Then components.AddRange(wc.JSComponents)
                If Not IsNothing(wc.AdditionalFiles) Then files.AddRange(wc.AdditionalFiles)
            Next
            ' AdditionalCSS follows all zone styles, so at equal specificity its rules win.
            styles.AppendLine(lc.AdditionalCSS)

            Dim head As New StringBuilder
            Dim onload As New JSOnload
            ' PageScript fills head with library links and onload with start-up code; both are
            ' used only after it returns.
            Dim script As String = PageScript(lc, zones, components, files, head, onload, prefix)

            ' Each Replace changes every occurrence of its placeholder; only the title is made
            ' HTML-safe, and the other values go in as they are.
            Dim page As String = EmbeddedResource.GetFile("base_html.txt")
            page = page.Replace("$WPC_NAME$", opt.baseName)
            page = page.Replace("$MYTITLE$", ToolBox.MakeHTMLSafeText(opt.HtmlTitle))
            page = page.Replace("$INSERTED_STYLES$", styles.ToString())
            ' initializePage and unloadPage exist only when there is script, so the body gets the
            ' onload and onunload attributes only in that case.
            If script.Length <> 0 Then
                head.AppendLine("<script type=""text/javascript"">")
                head.Append(script)
                head.Append(onload.GenerateJSCode())
                head.AppendLine("</script>")
                page = page.Replace("$BODY_ATTRIBUTES$", "onload=""initializePage();"" onunload=""unloadPage();""")
            Else
                page = page.Replace("$BODY_ATTRIBUTES$", "")
            End If
            ' AdditionalHeaderText is always the last thing in head, after the inline script when
            ' there is one.
            head.AppendLine(lc.AdditionalHeaderText)
            page = page.Replace("$INSERTED_JAVASCRIPT$", head.ToString())
            ' The margins come straight from the options and are not scaled through cc.
            page = page.Replace("$LEFTMARGIN$", opt.LeftXOffset.ToString())
            page = page.Replace("$TOPMARGIN$", opt.TopYOffset.ToString())
            page = page.Replace("$INSERTED_ZONES$", zonesHtml.ToString())

            ' Files are written before the page, so when a file fails the page is not written;
            ' files written before the failure stay in the folder.
            Directory.CreateDirectory(outputFolder)
            If Not WriteFiles(files, outputFolder, errmsg) Then Return False
            File.WriteAllText(Path.Combine(outputFolder, opt.baseName & ".html"), page)
        Catch ex As Exception
            errmsg = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The page-wide rules: size, background, cursor, scroll bars, text selection, rotation and
    ''' font faces.
    ''' </summary>
    Private Function CanvasStyles(ByVal lc As LayoutCanvas, ByVal opt As WebsiteDef, ByVal cc As CoordConvert, ByVal prefix As String, ByVal files As List(Of WebFile)) As String
        Dim sb As New StringBuilder
        sb.AppendLine("body")
        sb.AppendLine("{")
        ' The body uses the output size directly, since opt.Width and opt.Height are already in
        ' pixels.
        sb.AppendLine(String.Format(" width: {0}px;", opt.Width))
        sb.AppendLine(String.Format(" height: {0}px;", opt.Height))
        sb.AppendLine(String.Format(" background-color: {0};", lc.BackgroundColor.ToHTMLHex()))
        If lc.BackgroundImage.FileName.Length <> 0 Then
            ' Only the file name is kept, so two source images with the same name in different
            ' folders map to one output name, and only the first is written.
            Dim bgName As String = prefix & Path.GetFileName(lc.BackgroundImage.FileName)
            sb.AppendLine(String.Format(" background-image: url(""{0}"");", bgName))
            If lc.BackgroundTileMode Then
                files.Add(WebFile.CreateWebFile(lc.BackgroundImage.FileName, bgName))
                sb.AppendLine(" background-repeat: repeat;")
                ' Example: a 100x50 tile on a 1920x1080 canvas written at 1280x720 becomes 67px
                ' 33px (66.67 and 33.33 rounded).
                If lc.BackgroundTileScale Then
                    sb.AppendLine(String.Format(" background-size: {0}px {1}px;", cc.ConvertWidth(lc.BackgroundTileSize.Width), cc.ConvertHeight(lc.BackgroundTileSize.Height)))
                End If
            ElseIf lc.ResizeBGImageToFit Then
                ' The file is created as resizable to the output size with ResizeToFit, so the
                ' image itself is scaled and no CSS size is needed.
                files.Add(WebFile.CreateResizableImageWebFile(lc.BackgroundImage.FileName, bgName, opt.Height, opt.Width, ResizingOptions.ResizeToFit))
                sb.AppendLine(" background-repeat: no-repeat;")
            Else
                files.Add(WebFile.CreateWebFile(lc.BackgroundImage.FileName, bgName))
                sb.AppendLine(" background-repeat: no-repeat;")
                ' Only the left and top of BackgroundImagePadding are used, scaled as a position.
                sb.AppendLine(String.Format(" background-position: {0}px {1}px;", cc.ConvertX(lc.BackgroundImagePadding.Left), cc.ConvertY(lc.BackgroundImagePadding.Top)))
            End If
        End If
        If opt.HideScrollbars Then sb.AppendLine(" overflow: hidden;")
        If opt.HideCursor Then sb.AppendLine(" cursor: none;")
        If opt.DisableTextSelection Then
            sb.AppendLine(" -webkit-user-select: none;")
            sb.AppendLine(" -moz-user-select: none;")
            sb.AppendLine(" user-select: none;")
        End If
        If opt.WebKitRotate90 Then
            ' Turned clockwise about the top left corner, then moved back onto the screen.
            sb.AppendLine(" -webkit-transform-origin: 0px 0px;")
            ' With Height 1080, a point on the body's top edge lands at x 1080 and one on the
            ' bottom edge at x 0, so the turned page spans 0 to 1080 across the screen.
            sb.AppendLine(String.Format(" -webkit-transform: rotate(90deg) translate(0px, -{0}px);", opt.Height))
            sb.AppendLine(" transform-origin: 0px 0px;")
            sb.AppendLine(String.Format(" transform: rotate(90deg) translate(0px, -{0}px);", opt.Height))
        End If
        sb.AppendLine("}")
        sb.AppendLine()

        ' An entry without a font file is skipped; an empty family falls back to the file name, so
        ' C:\fonts\Title.ttf gives the family Title and the output file baseName_Title.ttf.
        If opt.UseFontFace Then
            For Each ffd As FontFaceDef In lc.FontFaceDefs
                If ffd.FontFile.Length = 0 Then Continue For
                Dim fontName As String = prefix & Path.GetFileName(ffd.FontFile)
                Dim family As String = ffd.FontFamily
                If family.Length = 0 Then family = Path.GetFileNameWithoutExtension(ffd.FontFile)
                files.Add(WebFile.CreateWebFile(ffd.FontFile, fontName))
                sb.AppendLine("@font-face")
                sb.AppendLine("{")
                sb.AppendLine(String.Format(" font-family: '{0}';", family))
                sb.AppendLine(String.Format(" src: url(""{0}"");", fontName))
                sb.AppendLine("}")
                sb.AppendLine()
            Next
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Puts the zones' script parts in page order and returns the inline script: variables, then
    ''' functions, then the dynamic data update, the unload function and AdditionalJavascript.
    ''' Timers, init code and the canvas start-up actions go to onload's initializePage. Library
    ''' scripts and style sheets are linked in head and their files added to files.
    ''' </summary>
    Private Function PageScript(ByVal lc As LayoutCanvas, ByVal zones As List(Of LayoutZone), ByVal components As List(Of JSComponent),
                                ByVal files As List(Of WebFile), ByVal head As StringBuilder, ByVal onload As JSOnload, ByVal prefix As String) As String
        Dim vars As New StringBuilder, funcs As New StringBuilder, unload As New StringBuilder, dyn As New StringBuilder

        ' The canvas's own actions do not wait for a click: their code is added to initializePage
        ' and runs at load.
        For Each action As LayoutClickAction In lc.ActionList
            components.AddRange(action.GetJSComponents())
            onload.AddGenericJSCode(action.CreateOnClickCode())
        Next
        Dim eofCode As New StringBuilder
        ' The end-of-file actions' code is gathered into eofCode, which becomes the body of the
        ' default end-of-file handler below.
        For Each action As LayoutClickAction In lc.EOFActionList
            components.AddRange(action.GetJSComponents())
            eofCode.AppendLine(action.CreateOnClickCode())
        Next
        If lc.EOFActionList.Count <> 0 Then components.Add(New JSCEofHandler)

        ' Only the first JSCEofHandler and the first JSCZoneSetCommands are kept, and later ones
        ' are skipped entirely; the kept ones get their contents filled in here, even one that
        ' came from a zone.
        Dim singletons As New List(Of Type)
        Dim clocks As New List(Of String)
        Dim scriptFiles As New List(Of String), libFiles As New List(Of String)
        For Each jsc As JSComponent In components
            If TypeOf jsc Is JSCEofHandler OrElse TypeOf jsc Is JSCZoneSetCommands Then
                If singletons.Contains(jsc.GetType()) Then Continue For
                singletons.Add(jsc.GetType())
                If TypeOf jsc Is JSCEofHandler Then CType(jsc, JSCEofHandler).DefaultHandlerCode = eofCode.ToString()
                If TypeOf jsc Is JSCZoneSetCommands Then
                    ' Classes are taken in zone order without repeats: zones with s1, none, s1 and
                    ' s2 give s1, s2.
                    CType(jsc, JSCZoneSetCommands).ZoneSetClasses.AddRange((From z In zones Where z.ZoneSetClass.Length <> 0 Select z.ZoneSetClass).Distinct())
                End If
            End If
            If TypeOf jsc Is JSCDateTimeSync Then
                ' CommonCode is appended before the first clock's push line, which goes to funcs
                ' through Case Else, so _cs_clocks is declared before anything pushes to it; a
                ' repeated function name is skipped so it runs once a second, not twice.
                If clocks.Count = 0 Then funcs.Append(JSCDateTimeSync.CommonCode())
                If clocks.Contains(CType(jsc, JSCDateTimeSync).FunctionName) Then Continue For
                clocks.Add(CType(jsc, JSCDateTimeSync).FunctionName)
            End If
            If TypeOf jsc Is JSCJQueryPlugin Then
                Dim plugin As JSCJQueryPlugin = CType(jsc, JSCJQueryPlugin)
                If plugin.ExternalCSS.Length <> 0 AndAlso Not libFiles.Contains(plugin.ExternalCSS) Then
                    head.AppendLine(String.Format("<link rel=""stylesheet"" type=""text/css"" href=""{0}"" />", plugin.ExternalCSS))
                End If
                If plugin.ExternalScript.Length <> 0 AndAlso Not scriptFiles.Contains(plugin.ExternalScript) Then scriptFiles.Add(plugin.ExternalScript)
                For Each f As String In {plugin.ExternalScript, plugin.ExternalCSS}.Concat(plugin.ExternalImages)
                    If f.Length <> 0 AndAlso Not libFiles.Contains(f) Then libFiles.Add(f)
                Next
            End If

            ' The component type decides where the code goes: variables first, functions next, and
            ' the rest to onload, unloadPage or the dynamic data update.
            Select Case jsc.ComponentType
                Case JSComponent.jscType.jsc_variable
                    vars.Append(jsc.MakeJSCode())
                Case JSComponent.jscType.jsc_timer
                    ' A jsc_timer component must be a JSCTimer or the cast throws; a one-time
                    ' timer's code runs once at load, and any other timer repeats every TimerMS.
                    Dim t As JSCTimer = CType(jsc, JSCTimer)
                    If t.OneTime Then
                        onload.AddGenericJSCode(t.MakeJSCode())
                    Else
                        onload.AddTimerInMilliSeconds(t.HandlerName, t.HandlerName, t.TimerMS)
                    End If
                Case JSComponent.jscType.jsc_init_code
                    onload.AddGenericJSCode(jsc.MakeJSCode())
                Case JSComponent.jscType.jsc_unload_code
                    unload.AppendLine(jsc.MakeJSCode())
                Case JSComponent.jscType.jsc_dynamic_data
                    dyn.AppendLine(jsc.MakeJSCode())
                Case Else
                    funcs.AppendLine(jsc.MakeJSCode())
            End Select
        Next

        ' Example: items temp=21 and city=Oslo give {"temp":"21","city":"Oslo"}, with every value
        ' written as a string; the comma check works because only { is in json before the first
        ' item.
        If lc.enableDynamicData AndAlso dyn.Length <> 0 Then
            ' The page reads its dynamic data from baseName_data.json (written here from the
            ' canvas's sample values) every dynamicDataInterval seconds.
            Dim dataFile As String = prefix & "data.json"
            Dim json As New StringBuilder("{")
            For Each item As DynamicDataTable.DataItem In lc.dynamicData.Items
                If json.Length > 1 Then json.Append(",")
                json.AppendFormat("""{0}"":""{1}""", JsonEscape(item.Name), JsonEscape(item.Value))
            Next
            json.Append("}")
            files.Add(WebFile.CreateStringDataWebFile(dataFile, json.ToString()))
            funcs.AppendLine("function updateDynamicData(data) {")
            funcs.Append(dyn.ToString())
            funcs.AppendLine("}")
            funcs.AppendLine("function loadDynamicData() {")
            funcs.AppendLine(String.Format(" $.getJSON('{0}', function(data) {{ updateDynamicData(data); }});", dataFile))
            funcs.AppendLine("}")
            ' loadDynamicData is registered with onload both as a function and as a timer, so an
            ' interval of 30 seconds gives 30000 ms.
            onload.AddFunction("loadDynamicData", "")
            onload.AddTimerInMilliSeconds("loadDynamicData", "loadDynamicData", lc.dynamicDataInterval * 1000)
        End If

        Dim script As New StringBuilder
        script.Append(vars.ToString())
        script.Append(funcs.ToString())
        ' With no components, canvas actions or extra script, the page gets no inline script, no
        ' jQuery and no library files, although a plugin style sheet link already in head stays.
        If components.Count = 0 AndAlso lc.ActionList.Count = 0 AndAlso lc.AdditionalJavascript.Length = 0 Then Return ""
        script.AppendLine("function unloadPage()")
        script.AppendLine("{")
        script.Append(unload.ToString())
        script.AppendLine("}")
        ' AdditionalJavascript comes last, after every generated function it may call.
        script.AppendLine(lc.AdditionalJavascript)

        ' jQuery first, then the plugins in the order the zones asked for them.
        Dim links As New StringBuilder
        links.AppendLine(String.Format("<script type=""text/javascript"" src=""{0}""></script>", JQUERY_FILE))
        For Each f As String In scriptFiles
            links.AppendLine(String.Format("<script type=""text/javascript"" src=""{0}""></script>", f))
        Next
        ' The links go to the front of head, ahead of any plugin style sheets and of the inline
        ' script that GenerateWebSite appends later.
        head.Insert(0, links.ToString())
        libFiles.Insert(0, JQUERY_FILE)
        For Each f As String In libFiles
            ' Each library file is read from the embedded resources by name; if no data comes
            ' back, WriteFiles fails with No data for file.
            files.Add(WebFile.CreateStreamWebFile(f, EmbeddedResource.GetByteArray(f)))
        Next
        Return script.ToString()
    End Function

    ''' <summary>
    ''' Writes each file once under its output name: existing files copied (images resized as the
    ''' zone asks, through ImageScaler), strings, bitmaps and bytes written.
    ''' </summary>
    Private Function WriteFiles(ByVal files As List(Of WebFile), ByVal outputFolder As String, ByRef errmsg As String) As Boolean
        Dim written As New List(Of String)
        For Each wf As WebFile In files
            ' The first entry wins for each output name, even when a later entry has a different
            ' source.
            If written.Contains(wf.OutputFileName) Then Continue For
            written.Add(wf.OutputFileName)
            Dim target As String = Path.Combine(outputFolder, wf.OutputFileName)
            Select Case wf.FileDataType
                Case WebFile.fileDataTypes.existing_file
                    ' A zone with no file set (an image viewer without its image) has nothing to copy.
                    If wf.ExistingFileName.Length = 0 Then Continue For
                    ' A missing source stops all writing and returns False; files already written
                    ' stay.
                    If Not File.Exists(wf.ExistingFileName) Then
                        errmsg = "File not found: " & wf.ExistingFileName
                        Return False
                    End If
                    Dim scaled As Boolean = False
                    ' Resizing needs both sizes positive; any other resizing option leaves scaled
                    ' False, and the file is copied as is.
                    If wf.ResizeWidth > 0 AndAlso wf.ResizeHeight > 0 Then
                        Select Case wf.ResizeOption
                            Case ResizingOptions.ResizeToFit
                                scaled = ImageScaler.ScaleImageMaintainFormat(wf.ExistingFileName, target, wf.ResizeWidth, wf.ResizeHeight)
                            Case ResizingOptions.MaintainRatio
                                ' The last argument is True only for MaintainRatioCrop.
                                scaled = ImageScaler.ScaleImageMaintainFormatAndAspectRatio(wf.ExistingFileName, target, wf.ResizeWidth, wf.ResizeHeight, False)
                            Case ResizingOptions.MaintainRatioCrop
                                scaled = ImageScaler.ScaleImageMaintainFormatAndAspectRatio(wf.ExistingFileName, target, wf.ResizeWidth, wf.ResizeHeight, True)
                        End Select
                    End If
                    ' Not resized, or not an image the scaler reads: the page gets the original.
                    If Not scaled Then File.Copy(wf.ExistingFileName, target, True)
                Case WebFile.fileDataTypes.string_data
                    File.WriteAllText(target, wf.StringData)
                Case WebFile.fileDataTypes.bitmap_object
                    Dim bmp As Drawing.Bitmap = wf.BitmapObj
                    ' A bitmap is resized only when both sizes are positive; otherwise it is saved
                    ' at its own size.
                    If wf.ResizeWidth > 0 AndAlso wf.ResizeHeight > 0 Then bmp = ImageScaler.ResizeImage(wf.ResizeWidth, wf.ResizeHeight, bmp)
                    bmp.Save(target)
                Case WebFile.fileDataTypes.stream_data
                    If IsNothing(wf.StreamData) Then
                        errmsg = "No data for file: " & wf.OutputFileName
                        Return False
                    End If
                    File.WriteAllBytes(target, wf.StreamData)
            End Select
        Next
        Return True
    End Function

    ''' <summary>
    ''' Backslashes are escaped first so that the ones added for quotes and line breaks are not
    ''' doubled: a"b\c becomes a\"b\\c.
    ''' </summary>
    Private Shared Function JsonEscape(ByVal s As String) As String
        Return s.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function
End Class
