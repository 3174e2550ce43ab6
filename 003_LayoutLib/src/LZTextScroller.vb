' Generates the web output for a text zone that scrolls horizontally: HTML from an embedded
' template, CSS, JavaScript components and any resized background image. CreateWebsiteComponents
' is the entry point, and it calls the four private builders in turn. Every generated identifier
' starts with WebsiteUtil.WebSafeName(Name), so the template placeholder $WPC_NAME$, the CSS
' selectors and the shared script variables line up only while they use that same prefix.
' UseRSSFeedAsTextSource picks one of two embedded script resources and their start calls.
' AdjustCoordinates rescales the stored sizes in place and is separate from the conversions done
' during generation.
Imports System.IO
Imports System.Drawing
Imports System.Text

''' <summary>
''' Implements IExternalReferences so the single background image file can be listed and relinked by
''' the name "BackgroundImage".
''' </summary>
Public Class LZTextScroller
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    ' Note: Many attributes in the base layout zone apply such as background color, background image
    ' Attributes for TICKER Common
    Public Text As String = ""
    ''' <summary>
    ''' Converted through cc before use: Left becomes the chopper div's left offset, and Right is
    ''' subtracted from both the chopper width and the script's right scroll edge.
    ''' </summary>
    Public TextPadding As LayoutPadding = New LayoutPadding(0, 0, 0, 0) ' This is Top, bottom, Left, Right defined in layout Pixels
    Public TextProperties As LayoutTextProperties = New LayoutTextProperties()
    ''' <summary>
    ''' An empty FileName means no image. A non-empty one takes precedence over the gradient and the
    ''' plain background color in the CSS, and causes a resized copy to be added to the output
    ''' files.
    ''' </summary>
    Public BackgroundImage As LayoutImage = New LayoutImage()
    Public BackgroundImageOptions As LayoutImageOptions = New LayoutImageOptions()
    Public BackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
    ''' <summary>
    ''' In layout units and converted with cc.ConvertX when written. It is ignored when
    ''' EnablePerCornerBorderRadius is True, and zero emits no rule.
    ''' </summary>
    Public BorderRadius As Integer = 0
    ''' <summary>
    ''' Only values below 1.0 emit an opacity rule.
    ''' </summary>
    Public Opacity As Double = 1.0
    ''' <summary>
    ''' Zero emits no border and no box-sizing rule. Any other value also shrinks the chopper, the
    ''' span holder and the resized background image.
    ''' </summary>
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientFirstColor As New LayoutColor(Color.Black)
    Public GradientLastColor As New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    ''' <summary>
    ''' Consulted only when BackgroundImage has no file name.
    ''' </summary>
    Public GradientEnable As Boolean = False
    ' Attributes Unique to TickerScroll
    Public ReverseScroll As Boolean = False
    ''' <summary>
    ''' Pixels moved on each script timer tick. With the defaults of 2 and 30 ms the text moves
    ''' about 2 * (1000 / 30) ≈ 67 pixels per second.
    ''' </summary>
    Public MovementIncrement As Integer = 2
    Public ScrollUpdateMS As Integer = 30
    ''' <summary>
    ''' Selects the feed script resource, extra shared variables and the minute-ticker start call
    ''' instead of the static scroller.
    ''' </summary>
    Public UseRSSFeedAsTextSource As Boolean = False
    ''' <summary>
    ''' Does not always end up as the fetched address: see the mapping in GetJSComponents.
    ''' </summary>
    Public RSSFeedURL As String = ""
    ''' <summary>
    ''' Substituted as-is for $UPDATE_MINUTES$ in the feed script.
    ''' </summary>
    Public UpdateRSSFeedMinutes As Integer = 60
    Public UserDefinedMainTitle As String = ""
    Public RSSFeedData As String = ""
    ''' <summary>
    ''' When True, all four corner radii are emitted, even zeros, and BorderRadius is ignored.
    ''' </summary>
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0


    ''' <summary>
    ''' Returns the components in a fixed order: common shared variables first. In static mode, the
    ''' scroller functions and an init call follow. In feed mode, a request chain, feed shared
    ''' variables, the feed functions and an init call follow.
    ''' </summary>
    Private Function GetJSComponents(cc As CoordConvert, outputFilePrefix As String) As List(Of JSComponent)
        Dim componentList As New List(Of JSComponent)

        Dim safeName As String = WebsiteUtil.WebSafeName(Name)
        ' These variable names carry the safe-name prefix, so scrollers with different names keep
        ' separate script state on one page.
        Dim scrollerObjectName As String = safeName + "_oScroll"

        Dim wpcScrollerRightName = safeName + "_RightStart"
        Dim intervalIDName As String = safeName + "_intIntervalId"
        Dim blnRunningName As String = safeName + "_blnRunning"
        Dim intTimeIncrementName As String = safeName + "_intTimeIncrement"

        Dim jscSharedVars As New JSCSharedVars

        ' The second argument is the JavaScript initial value as source text, so "null", "0", "-1"
        ' and "false" become literals, not strings.
        jscSharedVars.AddVar(scrollerObjectName, "null")
        jscSharedVars.AddVar(wpcScrollerRightName, "0")
        jscSharedVars.AddVar(intervalIDName, "-1")
        jscSharedVars.AddVar(blnRunningName, "false")
        ' MovementIncrement 2 yields "2" when reversed and "-2" otherwise.
        If ReverseScroll = True Then
            jscSharedVars.AddVar(String.Format("{0}_intMoveIncrement", safeName), String.Format("{0}", MovementIncrement))
        Else
            jscSharedVars.AddVar(String.Format("{0}_intMoveIncrement", safeName), String.Format("-{0}", MovementIncrement))
        End If
        jscSharedVars.AddVar(intTimeIncrementName, ScrollUpdateMS.ToString()) ' This is a javascript timer setting in milliseconds.

        componentList.Add(jscSharedVars)
        If UseRSSFeedAsTextSource = False Then
            Dim jsCalcFuncs As New JSCFunctions

            Dim resourceName As String = "text_scroller_js.txt"
            Dim resourceID As String = ""
            Dim javascriptText As String = EmbeddedResource.GetFile(resourceName, resourceID)
            javascriptText = javascriptText.Replace("$WPC_NAME$", safeName)
            Dim cValue As LayoutPadding = cc.ConvertPadding(TextPadding)
            ' Right edge of the scroll area in output pixels: converted width plus converted left
            ' minus converted right padding. For example, 400 + 100 - 10 gives 490. The integer
            ' result is converted to a string by Replace.
            javascriptText = javascriptText.Replace("$SCROLL_AREA_RIGHT$", cc.ConvertWidth(Width) + cc.ConvertWidth(LeftX) - cValue.Right)

            jsCalcFuncs.AppendCode(javascriptText)

            componentList.Add(jsCalcFuncs)

            Dim jsInitCode As New JSCInitCode()

            Dim jsCode As String = ""

            ' The init call must match the function name that the template defines once $WPC_NAME$
            ' is replaced.
            jsCode = String.Format("{0}_initScroll();{1}", safeName, vbCrLf)

            jsInitCode.SetCode(jsCode)
            componentList.Add(jsInitCode)
        Else
            ' Added before the feed shared variables and functions so it comes first in the
            ' component list.
            Dim jsXMLRequestChain As New JSCXMLRequestChain

            ' Construct the XML Request Object needed for this web component.
            componentList.Add(jsXMLRequestChain)

            Dim jscSharedVarsForRSS As New JSCSharedVars
            jscSharedVarsForRSS.AddVar("currentItem_" + safeName, "0")
            jscSharedVarsForRSS.AddVar("resp_valid_" + safeName, "false")
            jscSharedVarsForRSS.AddVar("feedCounter_" + safeName, "0")
            jscSharedVarsForRSS.AddVar("root_" + safeName, "null")
            jscSharedVarsForRSS.AddVar("channels_" + safeName, "null")
            jscSharedVarsForRSS.AddVar("items_" + safeName, "null")
            ' Each feed variable follows the same naming scheme with the safe name as a prefix or
            ' suffix. All flags start as true and all counters start at 0.
            jscSharedVarsForRSS.AddVar(safeName + "_Minute", "true") ' used to let it know if test time caused by minute tick
            jscSharedVarsForRSS.AddVar(safeName + "_first_call", "true")
            jscSharedVarsForRSS.AddVar("bMainTitle_" + safeName, "true")
            jscSharedVarsForRSS.AddVar("bItemTitle_" + safeName, "true")
            jscSharedVarsForRSS.AddVar("bDescription_" + safeName, "true")
            jscSharedVarsForRSS.AddVar("bPubDate_" + safeName, "true")
            ' The VB literal """""" is two quote characters, so the script variable starts as an
            ' empty JavaScript string.
            jscSharedVarsForRSS.AddVar(String.Format("{0}_MainTitleStr", safeName), """""") ' Provides a place to store the toptitle portion of the feed
            componentList.Add(jscSharedVarsForRSS)

            Dim jsCalcFuncs As New JSCFunctions

            Dim resourceName = "text_scroller_with_RSS_js.txt"
            Dim resourceID = ""

            Dim javascriptText As String = EmbeddedResource.GetFile(resourceName, resourceID)
            javascriptText = javascriptText.Replace("$WPC_NAME$", safeName)
            Dim cValue As LayoutPadding = cc.ConvertPadding(TextPadding)
            javascriptText = javascriptText.Replace("$SCROLL_AREA_RIGHT$", cc.ConvertWidth(Width) + cc.ConvertWidth(LeftX) - cValue.Right)


            Dim outputFileName = RSSFeedURL
            If RSSFeedURL.StartsWith("http") Then
                If IsDemoURL() = True Then
                    outputFileName = outputFilePrefix + "topNews.xml"
                End If
            Else
                If outputFileName.Length = 0 Then
                    outputFileName = outputFilePrefix + safeName + ".xml" ' In this case, they want us to look up the data.
                Else
                    outputFileName = outputFilePrefix + IO.Path.GetFileName(outputFileName)
                End If
            End If

            javascriptText = javascriptText.Replace("$RSS_URL$", outputFileName)
            javascriptText = javascriptText.Replace("$UPDATE_MINUTES$", UpdateRSSFeedMinutes)

            jsCalcFuncs.AppendCode(javascriptText)

            componentList.Add(jsCalcFuncs)

            Dim jsInitCode As New JSCInitCode()

            Dim jsCode As String = ""

            ' Feed mode starts from the minute ticker rather than from _initScroll.
            jsCode = String.Format("{0}_minute_ticker();{1}", safeName, vbCrLf)

            jsInitCode.SetCode(jsCode)
            componentList.Add(jsInitCode)
        End If

        Return componentList

    End Function

    ''' <summary>
    ''' Builds four CSS rules: the outer zone div, a clipping "chopper" div inset by the text
    ''' padding, a span holder div, and its paragraph. Sizes are in output pixels, and the rule
    ''' selectors use the same safe name as the HTML template.
    ''' </summary>
    Private Function GeneratedStyles(cc As CoordConvert, outputFilePrefix As String) As String

        Dim chopperPadding = cc.ConvertPadding(TextPadding)
        Dim leftPadding As Integer = chopperPadding.Left
        Dim rightPadding As Integer = chopperPadding.Right
        ' A uniform padding built from BorderSize, so the border width can go through the same
        ' ConvertPadding as the text padding.
        Dim borderPadding As New LayoutPadding(BorderSize)
        Dim cPadding = cc.ConvertPadding(borderPadding)

        Dim tmpBuilder As New StringBuilder("")
        tmpBuilder.AppendLine()
        tmpBuilder.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        tmpBuilder.AppendLine("{")
        ' Background precedence: an image file, then a gradient, then the plain background color.
        ' The image name here must match the file that GetAdditionalFileList writes.
        If BackgroundImage.FileName.Length <> 0 Then
            Dim outputImageFileName = outputFilePrefix + IO.Path.GetFileName(BackgroundImage.FileName)
            tmpBuilder.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(outputImageFileName, BackgroundColor, New LayoutPadding(0), BackgroundImageOptions))
        Else
            If GradientEnable Then
                Dim gradient As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor, GradientLastColor.ToSystemColor, GradientMode)
                tmpBuilder.Append(WebsiteUtil.MakeCSSBackgroundStyle(gradient))
            Else
                tmpBuilder.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
            End If
        End If
        tmpBuilder.AppendLine(" padding: 0px;")
        tmpBuilder.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
        tmpBuilder.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        tmpBuilder.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        tmpBuilder.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        tmpBuilder.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        tmpBuilder.AppendLine(" position: absolute;")
        ' Table display on the outer div and the inner divs, together with display: table-cell on
        ' the paragraph, is what lets vertical-align take effect.
        tmpBuilder.AppendLine(" display: table;")
        tmpBuilder.AppendLine(" overflow: hidden;")
        If BorderSize <> 0 Then
            tmpBuilder.AppendLine(String.Format(" box-sizing: border-box;")) ' We need this so we set the total div siz rather than inner div size.
            Dim bp = cPadding.All
            ' An All value of -1 is handled by writing each side's width separately. Otherwise one
            ' shorthand border uses that value.
            If bp = -1 Then
                tmpBuilder.AppendLine(String.Format(" border-left: {0}px solid {1};", cPadding.Left, BorderColor.ToHTMLHex()))
                tmpBuilder.AppendLine(String.Format(" border-right: {0}px solid {1};", cPadding.Right, BorderColor.ToHTMLHex()))
                tmpBuilder.AppendLine(String.Format(" border-top: {0}px solid {1};", cPadding.Top, BorderColor.ToHTMLHex()))
                tmpBuilder.AppendLine(String.Format(" border-bottom: {0}px solid {1};", cPadding.Bottom, BorderColor.ToHTMLHex()))
            Else
                tmpBuilder.AppendLine(String.Format(" border: {0}px solid {1};", bp, BorderColor.ToHTMLHex()))
            End If
        End If
        If EnablePerCornerBorderRadius = True Then
            ' Corner radii are scaled with the horizontal conversion only.
            tmpBuilder.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(BorderRadiusTopLeft)))
            tmpBuilder.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(BorderRadiusTopRight)))
            tmpBuilder.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(BorderRadiusBottomLeft)))
            tmpBuilder.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(BorderRadiusBottomRight)))
        Else
            If BorderRadius <> 0 Then
                tmpBuilder.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
            End If
        End If
        If Opacity < 1.0 Then
            ' InvariantCulture keeps the decimal point, so 0.5 is written as "0.5" and not "0,5"
            ' under cultures that use a comma.
            tmpBuilder.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
        End If
        tmpBuilder.AppendLine("}")
        tmpBuilder.AppendLine()

        ' Now add in chopper div
        tmpBuilder.AppendLine(String.Format("div#{0}_chopper", WebsiteUtil.WebSafeName(Name)))
        tmpBuilder.AppendLine("{")
        tmpBuilder.AppendLine(" padding: 0px;")
        ' For example, width 400 with padding 10/10 and border 2/2 gives 400 - 24 = 376.
        tmpBuilder.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width) - (leftPadding + rightPadding + cPadding.Left + cPadding.Right)))
        tmpBuilder.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        tmpBuilder.AppendLine(String.Format(" left: {0}px;", leftPadding))
        tmpBuilder.AppendLine(" position: absolute;")
        tmpBuilder.AppendLine(" display: table;")
        tmpBuilder.AppendLine(" overflow: hidden;")
        tmpBuilder.AppendLine("}")
        tmpBuilder.AppendLine()

        ' Now add in the span holder
        tmpBuilder.AppendLine(String.Format("div#{0}_spanHolder", WebsiteUtil.WebSafeName(Name)))
        tmpBuilder.AppendLine("{")
        tmpBuilder.AppendLine(" padding: 0px;")
        ' Height minus top/bottom text padding and border. For example, 60 - (5 + 5 + 2 + 2) = 46.
        tmpBuilder.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height) - (chopperPadding.Top + chopperPadding.Bottom + cPadding.Top + cPadding.Bottom)))
        tmpBuilder.AppendLine(" position: absolute;")
        tmpBuilder.AppendLine(" display: table;")
        tmpBuilder.AppendLine(" overflow: hidden;")
        tmpBuilder.AppendLine("}")
        tmpBuilder.AppendLine()

        ' Now add in Paragraph tag
        tmpBuilder.AppendLine(String.Format("div#{0}_spanHolder p", WebsiteUtil.WebSafeName(Name)))
        tmpBuilder.AppendLine("{")
        tmpBuilder.AppendLine(" padding: 0px;")
        tmpBuilder.AppendLine(" display: table-cell;")
        ' Horizontal alignment is always left, whatever TextProperties holds.
        tmpBuilder.AppendLine(String.Format(" text-align: {0};", "left"))
        ' The enum member name is written verbatim, so its names must be valid CSS vertical-align
        ' keywords.
        tmpBuilder.AppendLine(String.Format(" vertical-align: {0};", TextProperties.AlignVert.ToString))
        tmpBuilder.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(TextProperties.FontFamily)))
        ' Font size is scaled with the vertical conversion.
        tmpBuilder.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(TextProperties.FontSize)))
        tmpBuilder.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
        tmpBuilder.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))
        ' Keeps the text on a single line so it moves as one strip inside the clipped chopper.
        tmpBuilder.AppendLine(" white-space: nowrap;")

        tmpBuilder.AppendLine("}")
        tmpBuilder.AppendLine()

        Return tmpBuilder.ToString
    End Function

    ''' <summary>
    ''' Fills the embedded HTML template. $WPC_NAME$ becomes the safe name, and $TEXT$ becomes Text
    ''' after ToolBox.MakeHTMLSafeText.
    ''' </summary>
    Private Function GeneratedHTML(cc As CoordConvert, outputFilePrefix As String) As String
        Dim htmlText As String = ""

        Dim chopperPadding = cc.ConvertPadding(TextPadding)
        Dim leftPadding As Integer = chopperPadding.Left
        Dim rightPadding As Integer = chopperPadding.Right

        Dim resourceName As String = "text_scroller_html.txt"
        Dim resourceID As String = ""
        htmlText = EmbeddedResource.GetFile(resourceName, resourceID)
        htmlText = htmlText.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
        htmlText = htmlText.Replace("$TEXT$", ToolBox.MakeHTMLSafeText(Text))
        Return htmlText

    End Function

    ''' <summary>
    ''' Returns at most one file: the background image, resized to the zone minus the border. The
    ''' border is subtracted in layout units before conversion, so Height 100 with BorderSize 3
    ''' becomes ConvertHeight(94).
    ''' </summary>
    Private Function GetAdditionalFileList(cc As CoordConvert, outputFilePrefix As String) As List(Of WebFile)
        Dim borderPadding As New LayoutPadding(BorderSize)

        Dim fileList As New List(Of WebFile)
        If BackgroundImage.FileName.Length <> 0 Then
            Dim imageHeight As Integer
            Dim imageWidth As Integer
            If borderPadding.All <> 0 Then
                imageHeight = cc.ConvertHeight(Height - (borderPadding.Top + borderPadding.Bottom))
                imageWidth = cc.ConvertWidth(Width - (borderPadding.Left + borderPadding.Right))
            Else
                imageHeight = cc.ConvertHeight(Height)
                imageWidth = cc.ConvertWidth(Width)
            End If
            ' Same prefix-plus-file-name rule as the CSS background, so the stylesheet points at
            ' this output file.
            Dim outFile = outputFilePrefix + IO.Path.GetFileName(BackgroundImage.FileName)
            Dim webFile As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, outFile, imageHeight, imageWidth, BackgroundImageOptions.ResizingOption)
            fileList.Add(webFile)
        End If

        Return fileList
    End Function

    ''' <summary>
    ''' Returns an empty list when there is no background image, and otherwise one entry named
    ''' "BackgroundImage".
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim theList As New List(Of ExternalFileRef)
        If BackgroundImage.FileName.Length <> 0 Then
            Dim refListItem As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            theList.Add(refListItem)
        End If
        Return theList
    End Function

    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' Any other reference name is ignored. The name must match the one produced by
        ' GetExternalRefs.
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wc As New WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = GeneratedStyles(cc, outputFilePrefix)
        ' Preview output gets no script components, so the text is shown static.
        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            wc.JSComponents = GetJSComponents(cc, outputFilePrefix)
        End If
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function

    Private Function IsDemoURL() As Boolean
        ' Case-insensitive match against the whole demo address. Anything longer or shorter does
        ' not match.
        If String.Compare(RSSFeedURL, "http://internaldemo", True) = 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The base class converts first, then the text padding and text properties. Border size and
    ''' radii go through ConvertMaintainRatio, so they are not stretched by a single axis.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        TextPadding = TextPadding.ConvertCoordinates(cc)
        TextProperties = TextProperties.ConvertCoordinates(cc)

        ' we just average the ratio to keep the shape of a corner radius.
        Me.BorderRadius = cc.ConvertMaintainRatio(Me.BorderRadius)
        Me.BorderSize = cc.ConvertMaintainRatio(Me.BorderSize)

        Me.BorderRadiusTopLeft = cc.ConvertMaintainRatio(Me.BorderRadiusTopLeft)
        Me.BorderRadiusTopRight = cc.ConvertMaintainRatio(Me.BorderRadiusTopRight)
        Me.BorderRadiusBottomLeft = cc.ConvertMaintainRatio(Me.BorderRadiusBottomLeft)
        Me.BorderRadiusBottomRight = cc.ConvertMaintainRatio(Me.BorderRadiusBottomRight)
    End Sub

End Class
