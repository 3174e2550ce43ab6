''' <summary>
''' Turns one layout zone into a web page fragment that shows an RSS feed, producing markup, CSS,
''' JavaScript components and the extra files the page needs. CreateWebsiteComponents drives the
''' work: it fills an embedded HTML template, builds CSS for the outer div and for four stacked text
''' bands, adds a timer, shared variables and an embedded script unless the output is a preview, and
''' gathers the background image and feed file. GetOtherAdditionalFiles and GetJSComponents resolve
''' the feed location by the same rules and must stay in step. An empty RssFeedFile means a
''' zone-named .xml built from RSSData, the demo URL maps to a bundled topNews.xml, other http URLs
''' are used as they are, and any other value is a local file copied beside the output.
''' AdjustCoordinates rescales every size-bearing field before output is generated at a new
''' resolution.
''' </summary>
Public Class LZRssFeed2
    Inherits LayoutZone
    Implements IExternalReferences, IWebsiteCreator
    ''' <summary>
    ''' Each member takes the next integer after rss_feed = 0, so the main title block runs 2 to 9,
    ''' bg_image_file is 34 and rss_data is 40. Inserting a member renumbers every later one.
    ''' </summary>
    Private Enum Opts
        rss_feed = 0
        timer_ms
        main_title_font_family
        main_title_font_size
        main_title_font_weight
        main_title_font_style
        main_title_text_align
        main_title_Y_offset
        main_title_enable
        main_title_vert_align
        item_title_font_family
        item_title_font_size
        item_title_font_weight
        item_title_font_style
        item_title_text_align
        item_title_Y_offset
        item_title_enable
        item_title_vert_align
        description_font_family
        description_font_size
        description_font_weight
        description_font_style
        description_text_align
        description_Y_offset
        description_enable
        description_vert_align
        pubdate_font_family
        pubdate_font_size
        pubdate_font_weight
        pubdate_font_style
        pubdate_text_align
        pubdate_Y_offset
        pubdate_enable
        pubdate_vert_align
        bg_image_file
        text_padding
        feed_display_option
        max_chars
        feed_update_minutes
        user_defined_main_title
        rss_data

    End Enum

    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions
    Public BackgroundImagePadding As New LayoutPadding(0)
    ''' <summary>
    ''' This default equals the string IsDemoURL tests for, so a new zone points at the bundled
    ''' sample feed.
    ''' </summary>
    Public RssFeedFile As String = "http://internaldemo"
    ''' <summary>
    ''' This is the script's update interval in milliseconds, and it also turns FeedUpdateMinutes
    ''' into a tick count in GetJSComponents.
    ''' </summary>
    Public TimerMS As Integer = 20500
    Public MainTitleTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.Left, LayoutTextProperties.VerticalAlignments.Top)
    ''' <summary>
    ''' Y offsets are percentages of the zone's inner height, not pixels. The defaults 0, 25, 50 and
    ''' 75 split the zone into four equal bands.
    ''' </summary>
    Public MainTitleYOffset As Integer = 0
    Public MainTitleEnable As Boolean = True

    Public ItemTitleTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.Left, LayoutTextProperties.VerticalAlignments.Top)
    Public ItemTitleYOffset As Integer = 25
    Public ItemTitleEnable As Boolean = True

    Public DescriptionTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.Left, LayoutTextProperties.VerticalAlignments.Top)
    Public DescriptionYOffset As Integer = 50
    Public DescriptionEnable As Boolean = True

    Public PubDateTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.Left, LayoutTextProperties.VerticalAlignments.Top)
    Public PubDateYOffset As Integer = 75
    Public PubDateEnable As Boolean = True

    Public TextPadding As New LayoutPadding(0)


    ''' <summary>
    ''' This value is substituted for $MAXCHARS$ in the feed script.
    ''' </summary>
    Public MaxCharacters As Integer = 200
    Public FeedUpdateMinutes As Integer = 60
    ''' <summary>
    ''' When this is empty and the main title is on, the markup shows the placeholder "Main Title"
    ''' instead.
    ''' </summary>
    Public UserDefinedMainTitle As String = ""


    ''' <summary>
    ''' This text is written out as the zone's own .xml feed, and only when RssFeedFile is empty and
    ''' this is not empty.
    ''' </summary>
    Public RSSData As String = ""
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0R
    Public BorderSize As Integer = 0
    Public BorderColor As New LayoutColor(Drawing.Color.Black)
    Public GradientFirstColor As New LayoutColor(Drawing.Color.Black)
    Public GradientLastColor As New LayoutColor(Drawing.Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False
    ''' <summary>
    ''' When true, the four corner radii are written and BorderRadius is ignored.
    ''' </summary>
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0

    ''' <summary>
    ''' The zone's outer div and two rules per text band are written to one string. The bands are
    ''' placed by sorting their percentage offsets, and each band reaches down to the start of the
    ''' next one.
    ''' </summary>
    Private Function GeneratedStyles(cc As CoordConvert, outputFilePrefix As String, wsType As WebsiteCreator.WebsiteTypes) As String


        Dim Scss As New System.Text.StringBuilder("")
        Scss.AppendLine()
        Scss.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        Scss.AppendLine("{")

        ' The background comes from the image if a file is set, otherwise from the gradient if
        ' enabled, otherwise from the solid BackgroundColor.
        If BackgroundImage.FileName.Length <> 0 Then
            Dim imageFileName As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            Scss.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(imageFileName, BackgroundColor, New LayoutPadding(0), BackgroundImageOptions))
        ElseIf GradientEnable = True Then
            Dim bgGrad As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), GradientLastColor.ToSystemColor(), GradientMode)
            Scss.Append(WebsiteUtil.MakeCSSBackgroundStyle(bgGrad))
        Else
            Scss.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
        End If
        Scss.AppendLine(" padding: 0px;")
        Scss.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))
        Scss.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        Scss.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        Scss.AppendLine(String.Format(" position: absolute;"))
        Scss.AppendLine(String.Format(" display: block;"))
        Scss.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        Scss.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        ' Border-box sizing keeps the border inside the declared width and height, so the zone
        ' does not grow by twice the border size.
        If BorderSize <> 0 Then
            Scss.AppendLine(String.Format(" box-sizing: border-box;"))
            Scss.AppendLine(String.Format(" -moz-box-sizing: border-box;"))
            Scss.AppendLine(String.Format(" -webkit-box-sizing: border-box;"))
            Dim bsPadding As New LayoutPadding(BorderSize)
            Dim cBSPadding As LayoutPadding = cc.ConvertPadding(bsPadding)
            Dim bsAll As Integer = cBSPadding.All
            ' An All of -1 is treated here as sides that differ after conversion, so each side is
            ' written separately. Otherwise one shorthand border rule is enough.
            If (bsAll = -1) Then
                Scss.AppendLine(String.Format(" border-left: {0}px solid {1};", cBSPadding.Left, BorderColor.ToHTMLHex()))
                Scss.AppendLine(String.Format(" border-right: {0}px solid {1};", cBSPadding.Right, BorderColor.ToHTMLHex()))
                Scss.AppendLine(String.Format(" border-top: {0}px solid {1};", cBSPadding.Top, BorderColor.ToHTMLHex()))
                Scss.AppendLine(String.Format(" border-bottom: {0}px solid {1};", cBSPadding.Bottom, BorderColor.ToHTMLHex()))
            Else
                Scss.AppendLine(String.Format(" border: {0}px solid {1};", bsAll, BorderColor.ToHTMLHex()))
            End If
        End If
        If (EnablePerCornerBorderRadius = True) Then
            ' All radii are scaled with the horizontal conversion, whichever corner they belong
            ' to.
            Scss.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(BorderRadiusTopLeft)))
            Scss.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(BorderRadiusTopRight)))
            Scss.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(BorderRadiusBottomLeft)))
            Scss.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(BorderRadiusBottomRight)))
        Else
            If BorderRadius <> 0 Then
                Scss.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
            End If
        End If
        ' Opacity is written only below 1. The invariant culture keeps the decimal separator a
        ' period in CSS, for example 0.5 rather than 0,5.
        If (Opacity < 1.0R) Then
            Scss.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.Opacity))
        End If
        Scss.AppendLine("}")
        Scss.AppendLine()

        'ok get our y offsets and sort them from low->high
        Dim mainTitleY As Integer = If(MainTitleEnable = True, MainTitleYOffset, -1)
        ' A disabled section is marked -1, so it sorts ahead of any non-negative offset.
        Dim itemTitleY As Integer = If(ItemTitleEnable = True, ItemTitleYOffset, -1)
        Dim descY As Integer = If(DescriptionEnable = True, DescriptionYOffset, -1)
        Dim pubDateY As Integer = If(PubDateEnable = True, PubDateYOffset, -1)
        'create our array of just the y offsets to sort
        Dim srt_YOffsets() As Integer = {mainTitleY, itemTitleY, descY, pubDateY}
        ' Array.Sort(keys, items) reorders these names together with their offsets. For example,
        ' main 0, item disabled (-1), description 50 and pub date 75 give the order item, main,
        ' description, pub date. Equal offsets end in no guaranteed order.
        Dim srt_TitleNames() As String = {"mainTitle_", "itemTitle_", "description_", "pubDate_"}
        'sort by Y offsets, low->high 
        Array.Sort(srt_YOffsets, srt_TitleNames)


        'get the width of the space we can render the text
        Dim txtWidth As Integer = cc.ConvertWidth(Width - BorderSize * 2)

        'next, we will render the styles for our p (paragraph) sections
        For i As Integer = 0 To 3
            ' The available text width is the zone width minus a border on each side. Each pass of
            ' the loop emits the rules for one band in top-to-bottom order.
            Dim sectionTopY As Integer = -1
            Dim sectionHeight As Integer = 0
            Dim nextTitleY As Integer = -1
            Dim txtProps As LayoutTextProperties = Nothing

            ' The text style is chosen by the band's name after sorting, because the position in
            ' the array no longer identifies the section.
            Select Case srt_TitleNames(i)
                Case "mainTitle_"
                    txtProps = MainTitleTextProperties
                Case "itemTitle_"
                    txtProps = ItemTitleTextProperties
                Case "pubDate_"
                    txtProps = PubDateTextProperties
                Case "description_"
                    txtProps = DescriptionTextProperties
                Case Else
            End Select
            ' Disabled entries sort to the front, so the entry after an enabled one is also
            ' enabled, and its offset is a valid lower edge.
            If (srt_YOffsets(i) <> -1) Then
                ' With Height 400 and no border, offset 25 gives a top of 100, and the next offset
                ' 50 gives 200, so the band is 100 high. The last band stops at the inner bottom:
                ' offset 75 gives 300 to 400.
                sectionTopY = CInt((srt_YOffsets(i) * (Height - BorderSize * 2) / 100.0R))
                If (Not i = 3) Then
                    nextTitleY = CInt((srt_YOffsets(i + 1) * (Height - BorderSize * 2) / 100.0R))
                Else
                    nextTitleY = Height - BorderSize * 2
                End If
                sectionHeight = nextTitleY - sectionTopY
            End If

            'create our p section style for this title
            Scss.AppendLine(String.Format("div#{0}{1}_outer", srt_TitleNames(i), WebsiteUtil.WebSafeName(Name)))
            Scss.AppendLine("{")
            Scss.AppendLine(" padding: 0px;")
            If (sectionTopY <> -1) Then
                Scss.AppendLine(String.Format(" top: {0}px;", cc.ConvertHeight(sectionTopY)))
                Scss.AppendLine(String.Format(" left: {0}px;", 0))
                Scss.AppendLine(String.Format(" width: {0}px;", txtWidth))
                Scss.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(sectionHeight)))
            Else
                'turn off this div section
                Scss.AppendLine(String.Format(" top: 0px;"))
                Scss.AppendLine(String.Format(" left: 0px;"))
                Scss.AppendLine(String.Format(" width: 0px;"))
                Scss.AppendLine(String.Format(" height: 0px;"))
            End If
            Scss.AppendLine(String.Format(" position: absolute;"))
            ' The outer div is displayed as a table and the inner paragraph as a table cell, so
            ' vertical-align can place the text within its band.
            Scss.AppendLine(String.Format(" display: table;"))
            Scss.AppendLine("}")
            Scss.AppendLine()

            Scss.AppendLine(String.Format("p#{0}{1}", srt_TitleNames(i), (WebsiteUtil.WebSafeName(Name))))
            Scss.AppendLine()
            Scss.AppendLine("{")
            Scss.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(TextPadding)))
            Scss.AppendLine(" display: table-cell;")

            Scss.AppendLine(String.Format(" text-align: {0};", LayoutTextProperties.HorizontalAlignmentToString(txtProps.AlignHoriz)))
            Scss.AppendLine(String.Format(" vertical-align: {0};", LayoutTextProperties.VerticalAlignmentToString(txtProps.AlignVert)))
            Scss.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(txtProps.FontFamily)))
            ' Font size is scaled with the height conversion, so text scales with the vertical
            ' resolution.
            Scss.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(txtProps.FontSize)))
            Scss.AppendLine(String.Format(" font-weight: {0};", txtProps.FontWeight))
            Scss.AppendLine(String.Format(" font-style: {0};", txtProps.FontStyle))

            Scss.AppendLine("}")
            Scss.AppendLine()
        Next

        Return Scss.ToString

    End Function
    ''' <summary>
    ''' The embedded template's placeholders are filled with fixed labels for the enabled sections
    ''' and with empty text for the disabled ones. Only the main title can take user text.
    ''' </summary>
    Private Function GeneratedHTML(cc As CoordConvert, outputFilePrefix As String) As String
        Dim html As String = ""
        Dim zoneName As String = WebsiteUtil.WebSafeName(Name)
        Dim zW As Integer = cc.ConvertWidth(Width)
        Dim zH As Integer = cc.ConvertHeight(Height)
        Dim zT As Integer = cc.ConvertY(TopY)
        Dim zL As Integer = cc.ConvertX(LeftX)

        Dim filename As String = "rss_ticker2_html.txt"
        Dim sErr As String = ""
        html = EmbeddedResource.GetFile(filename, sErr)

        ' String.Replace substitutes every occurrence, so the template may use the zone name in
        ' many ids.
        html = html.Replace("$WPC_NAME$", zoneName)
        If (Me.MainTitleEnable = True) Then
            'check to see if a user-defined title has been given
            If (Me.UserDefinedMainTitle.Length <> 0) Then
                'use the user-defined title
                html = html.Replace("$TEXT_MAIN$", Me.UserDefinedMainTitle)
            Else
                'use the default title
                html = html.Replace("$TEXT_MAIN$", "Main Title")
            End If
        Else
            html = html.Replace("$TEXT_MAIN$", "")
        End If

        If (ItemTitleEnable = True) Then
            html = html.Replace("$TEXT_ITEM$", "Item Title")
        Else
            html = html.Replace("$TEXT_ITEM$", "")
        End If

        If Me.DescriptionEnable = True Then
            html = html.Replace("$TEXT_DESCRIPTION$", "Description")
        Else
            html = html.Replace("$TEXT_DESCRIPTION$", "")
        End If

        If (Me.PubDateEnable = True) Then
            html = html.Replace("$TEXT_PUBDATE$", "Pub Date")
        Else
            html = html.Replace("$TEXT_PUBDATE$", "")
        End If

        Return html
    End Function


    ''' <summary>
    ''' At most one feed file is returned: the zone's generated .xml, the bundled demo feed, or a
    ''' copy of a local feed file.
    ''' </summary>
    Private Function GetOtherAdditionalFiles(cc As CoordConvert, outputFilePrefix As String) As List(Of WebFile)
        Dim wfList As New List(Of WebFile)
        Dim wf As WebFile
        Dim outName As String = ""

        'writing out RSS feed file, and the feed requires the feed file to be out local in the outputFilePrefix
        If RssFeedFile.Length = 0 Then
            'create a dummy feed file
            outName = outputFilePrefix & WebsiteUtil.WebSafeName(Name) + ".xml"
            'only create the file if there is data
            If (RSSData.Length <> 0) Then
                ' This name must match the URL that GetJSComponents builds when RssFeedFile is
                ' empty, which is the prefix plus the zone name plus .xml.
                wf = WebFile.CreateStringDataWebFile(outName, Me.RSSData)
                wfList.Add(wf)
            End If
        ElseIf RssFeedFile.StartsWith("http") Then
            'its on a remote server, don't copy it here
            'BUT if its from our internaldemo site
            If (IsDemoURL() = True) Then
                ' The demo feed is taken from embedded resources and written under the same name
                ' that GetJSComponents uses for the demo URL.
                Dim fileName As String = "topNews.xml"
                Dim sErr As String = ""
                Dim wpcPackage As String = EmbeddedResource.GetFile(fileName, sErr)
                outName = outputFilePrefix & "topNews.xml"
                wf = WebFile.CreateStringDataWebFile(outName, wpcPackage)
                wfList.Add(wf)
            End If

        ElseIf (RssFeedFile.Length <> 0) Then
            outName = outputFilePrefix + System.IO.Path.GetFileName(RssFeedFile)
            wf = WebFile.CreateWebFile(RssFeedFile, outName)
            wfList.Add(wf)
        End If
        Return wfList
    End Function

    ''' <summary>
    ''' The components are a request chain, a one-shot timer that calls getFeed_ plus the zone name
    ''' one second after load, shared state variables, and the feed script.
    ''' </summary>
    Private Function GetJSComponents(outputFilePrefix As String) As List(Of JSComponent)
        Dim listComp As New List(Of JSComponent)

        Dim zoneName As String = WebsiteUtil.WebSafeName(Name)

        'get the XMLRequestChain created first
        Dim xmlRC As New JSCXMLRequestChain
        listComp.Add(xmlRC)

        Dim tc As New JSCTimer
        tc.HandlerName = "getFeed_" & zoneName
        tc.TimerMS = 1000
        tc.OneTime = True
        listComp.Add(tc)

        'Shared variable componet
        Dim jscv As New JSCSharedVars
        ' Every shared variable carries the zone name, so several feed zones on one page keep
        ' separate state.
        jscv.AddVar(("currentItem_" & zoneName), "0")
        jscv.AddVar(("pgCount_" & zoneName), "0")
        jscv.AddVar(("pgStart_" & zoneName), "0")
        jscv.AddVar(("resp_valid_" & zoneName), "false")
        jscv.AddVar(("feedCounter_" & zoneName), "0")
        jscv.AddVar(("root_" & zoneName), "null")
        jscv.AddVar(("channels_" & zoneName), "null")
        jscv.AddVar(("items_" & zoneName), "null")
        jscv.AddVar(zoneName & "_Minute", "true")
        jscv.AddVar(zoneName & "_first_call", "true")

        ' The flags are emitted as JavaScript boolean literals, true or false, matching each
        ' section's enable setting.
        If MainTitleEnable = True Then
            jscv.AddVar(("bMainTitle_" & zoneName), "true")
        Else
            jscv.AddVar(("bMainTitle_" & zoneName), "false")
        End If
        If ItemTitleEnable = True Then
            jscv.AddVar(("bItemTitle_" & zoneName), "true")
        Else
            jscv.AddVar(("bItemTitle_" & zoneName), "false")
        End If
        If DescriptionEnable = True Then
            jscv.AddVar(("bDescription_" & zoneName), "true")
        Else
            jscv.AddVar(("bDescription_" & zoneName), "false")
        End If
        If PubDateEnable = True Then
            jscv.AddVar(("bPubDate_" & zoneName), "true")
        Else
            jscv.AddVar(("bPubDate_" & zoneName), "false")
        End If
        listComp.Add(jscv)

        Dim jscf As New JSCFunctions

        'first add our script that loads our html into the Layout div
        Dim fLoaderFile As String = "rss_ticker2_js.txt"
        Dim sErr As String = ""
        Dim sBF As String = EmbeddedResource.GetFile(fLoaderFile, sErr)
        Dim url As String = Me.RssFeedFile
        ' The feed URL is resolved by the same rules as GetOtherAdditionalFiles, so the script
        ' requests exactly the file that was written out.
        If Me.RssFeedFile.StartsWith("http") Then
            'do nothing to the feed
            'unless its our information
            If (IsDemoURL() = True) Then
                url = outputFilePrefix & "topNews.xml"
            End If
        Else
            If url.Length = 0 Then
                url = outputFilePrefix + zoneName + ".xml"
            Else
                url = outputFilePrefix + System.IO.Path.GetFileName(url)
            End If
        End If

        sBF = sBF.Replace("$WPC_NAME$", zoneName)
        sBF = sBF.Replace("$RSS_URL$", url)
        ' The integer 3 is converted to its string form when passed to Replace.
        sBF = sBF.Replace("$FEED_RETRIES$", 3)

        'hard coded because we have a tie between the timer_ms value and the feed
        'this will establish a relationship between how long the request will take and 
        'when it should be ready to make another request
        Dim SHORT_RESET As Integer = 5
        ' FEED_RESET counts timer ticks between feed reloads. With 60 minutes and a TimerMS of
        ' 20500, 3600 / 20.5 = 175.6, and assigning this to an Integer rounds it to 176. A TimerMS
        ' of 0 gives an infinite result that cannot convert to Integer.
        Dim FEED_RESET As Integer = 60 * Me.FeedUpdateMinutes
        FEED_RESET = FEED_RESET / (Me.TimerMS / 1000.0R)

        sBF = sBF.Replace("$SHORT_RESET$", SHORT_RESET)
        sBF = sBF.Replace("$FEED_RESET$", FEED_RESET)
        sBF = sBF.Replace("$MAXCHARS$", MaxCharacters.ToString)
        sBF = sBF.Replace("$UPDATE_MS$", Me.TimerMS)

        jscf.AppendCode(sBF)
        listComp.Add(jscf)

        Return listComp

    End Function
    ''' <summary>
    ''' The comparison ignores case but needs the whole string to match, so a trailing slash or a
    ''' path makes it a normal remote URL.
    ''' </summary>
    Private Function IsDemoURL() As Boolean
        If (String.Compare(Me.RssFeedFile, "http://internaldemo", True) = 0) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The background image is resized to the zone size minus the border on both sides. For
    ''' example, a width of 300 with BorderSize 5 gives 290, so the image fits inside the border-box
    ''' div.
    ''' </summary>
    Private Function GetAdditionalFileList(cc As CoordConvert, outputFilePrefix As String) As List(Of WebFile)
        Dim wflist As New List(Of WebFile)


        Dim imageH As Integer
        Dim imageW As Integer
        Dim pad As New LayoutPadding(Me.BorderSize)
        If Me.BackgroundImage.FileName.Length <> 0 Then

            If (pad.All <> 0) Then
                imageH = cc.ConvertHeight(Me.Height - (pad.Top + pad.Bottom))
                imageW = cc.ConvertWidth(Me.Width - (pad.Left + pad.Right))
            Else
                imageH = cc.ConvertHeight(Me.Height)
                imageW = cc.ConvertWidth(Me.Width)
            End If
            Dim outName As String = outputFilePrefix + System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            Dim w As WebFile = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, outName, imageH, imageW, Me.BackgroundImageOptions.ResizingOption)
            wflist.Add(w)

        End If

        Return wflist
    End Function
    ''' <summary>
    ''' The only reference reported is the background image, under the name "BackgroundImage", which
    ''' SetExternalRef recognises again.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim eList As New List(Of ExternalFileRef)
        If (Me.BackgroundImage.FileName.Length <> 0) Then
            Dim r As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            eList.Add(r)
        End If
        Return eList
    End Function

    ''' <summary>
    ''' A reference with any other name is ignored, so the name must match the one GetExternalRefs
    ''' uses.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As LayoutLib.ExternalFileRef) Implements LayoutLib.IExternalReferences.SetExternalRef
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    ''' <summary>
    ''' After the base class moves and resizes the zone, paddings, border widths, radii and font
    ''' sizes are rescaled. The Y offsets are left alone because they are percentages of the height.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As LayoutLib.CoordConvert)
        MyBase.AdjustCoordinates(cc)

        Me.TextPadding = Me.TextPadding.ConvertCoordinates(cc)
        Me.BackgroundImagePadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)

        Me.BorderRadius = cc.ConvertMaintainRatio(Me.BorderRadius)
        Me.BorderSize = cc.ConvertMaintainRatio(Me.BorderSize)
        Me.BorderRadiusTopLeft = cc.ConvertMaintainRatio(Me.BorderRadiusTopLeft)
        Me.BorderRadiusTopRight = cc.ConvertMaintainRatio(Me.BorderRadiusTopRight)
        Me.BorderRadiusBottomLeft = cc.ConvertMaintainRatio(Me.BorderRadiusBottomLeft)
        Me.BorderRadiusBottomRight = cc.ConvertMaintainRatio(Me.BorderRadiusBottomRight)

        Me.MainTitleTextProperties = Me.MainTitleTextProperties.ConvertCoordinates(cc)
        Me.ItemTitleTextProperties = Me.ItemTitleTextProperties.ConvertCoordinates(cc)
        Me.PubDateTextProperties = Me.PubDateTextProperties.ConvertCoordinates(cc)
        Me.DescriptionTextProperties = Me.DescriptionTextProperties.ConvertCoordinates(cc)

    End Sub
    ''' <summary>
    ''' A preview gets markup and styles but no script components. The resized background image is
    ''' listed before any feed file.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As LayoutLib.WebsiteCreator.WebSiteTypes, _
                                            ByVal boptsMask As Integer, _
                                            ByVal cc As LayoutLib.CoordConvert, _
                                            ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As LayoutLib.WebsiteComponents _
                                            Implements LayoutLib.IWebsiteCreator.CreateWebsiteComponents
        Dim comp As New WebsiteComponents

        comp.htmlText = GeneratedHTML(cc, outputFilePrefix)
        comp.styles = GeneratedStyles(cc, outputFilePrefix, websiteType)
        If (websiteType <> WebsiteCreator.WebsiteTypes.WEBSITE_HTML_PREVIEW) Then
            comp.JSComponents = GetJSComponents(outputFilePrefix)
        End If

        comp.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        'add in any additional non-standard files
        comp.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))


        Return comp
    End Function

End Class
