' Renders a clickable layout zone as a website fragment. CreateWebsiteComponents collects four
' things from private generators: HTML from an embedded template, CSS rules, jQuery event code and
' resized image files. All four read the same public fields through the same CoordConvert.
' ButtonOperation chooses which events are bound and whether the DownState styling is switched on
' at press and off at release. ActionList supplies the code run on a click, and EOFActionList or a
' ClearEOFHandler action decides what the page-wide EOF handler variable is set to before those
' actions. AdjustCoordinates rescales the stored sizes in place, separately from the per-call
' conversions done while generating.
Imports System.IO
Imports System.Text
Public Class LZButton
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator
    Implements IInteractive

    Public Text As String = ""
    ''' <summary>
    ''' Inner spacing of the text paragraph. AdjustCoordinates reassigns it, and the p rule and the
    ''' edit-mode textarea rule convert it again through the CoordConvert.
    ''' </summary>
    Public TextPadding As New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As New LayoutTextProperties()
    Public BackgroundImage As New LayoutImage()
    Public BackgroundImageOptions As New LayoutImageOptions()

    ''' <summary>
    ''' Single radius for all corners. It is written only when non-zero and only while
    ''' EnablePerCornerBorderRadius is off, because the four per-corner fields take precedence.
    ''' </summary>
    Public BorderRadius As Integer = 0
    ''' <summary>
    ''' Opacity is written to CSS only when below 1.0, so the default adds no rule.
    ''' </summary>
    Public Opacity As Double = 1.0
    ''' <summary>
    ''' Border width in layout units. Zero writes no border rule. A non-zero value also shrinks the
    ''' inner text div and the resized background images by twice this width.
    ''' </summary>
    Public BorderSize As Integer = 0
    Public BorderColor As New LayoutColor(Drawing.Color.Black)

    'Settings for text
    Public TextOpacity As Double = 1.0
    ''' <summary>
    ''' When False, the background rule targets the id with a '1' suffix and a second rule for the
    ''' plain id carries TextOpacity, so text and background can fade separately.
    ''' </summary>
    Public IgnoreTextOpacity As Boolean = True

    ' Settings for gradient
    Public GradientFirstColor As New LayoutColor(Drawing.Color.Black)
    Public GradientLastColor As New LayoutColor(Drawing.Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    ''' <summary>
    ''' A gradient is used only when no background image file is set, because the image branch is
    ''' checked first.
    ''' </summary>
    Public GradientEnable As Boolean = False

    'Settings for per corner border radius
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0

    ''' <summary>
    ''' Actions whose code runs on each click, in list order. If any of them has ClearEOFHandler set
    ''' and EOFActionList is empty, the EOF handler is reset to the global default.
    ''' </summary>
    Public ActionList As New List(Of LayoutClickAction)
    ''' <summary>
    ''' When non-empty, these actions are wrapped in a function that each click assigns to the
    ''' page-wide EOF handler. This takes precedence over any ClearEOFHandler action.
    ''' </summary>
    Public EOFActionList As New List(Of LayoutClickAction)
    Public CustomStyles As String = ""

    ''' <summary>
    ''' ButtonOperation is meant to hold one of these values. GetJSComponents tests only for
    ''' ACTION_ON_DOWN and ACTION_ON_UP_WITH_DOWNSTATE, so any other string behaves like
    ''' ACTION_ON_UP.
    ''' </summary>
    Public Const ACTION_ON_UP As String = "simple_click"
    Public Const ACTION_ON_UP_WITH_DOWNSTATE As String = "downstate_click"
    Public Const ACTION_ON_DOWN As String = "simple_down"
    Public ButtonOperation As String = ACTION_ON_UP

    ''' <summary>
    ''' Style overrides applied while the button is held down. They reach the script only with
    ''' ACTION_ON_UP_WITH_DOWNSTATE, while GetAdditionalFileList exports the DownState image
    ''' whenever ApplyBackgroundImage is set.
    ''' </summary>
    Public DownState As New LayoutButtonState()
    Public EnableHover As Boolean = False
    Public HoverState As New LayoutButtonState()

    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim outputHTML As String = ""

        Dim filename As String = "button_html.txt"
        Dim errMsg As String = ""
        ' Loads the button_html.txt template from the embedded resources and fills its
        ' placeholders. Each Replace swaps every occurrence. The web-safe name becomes the element
        ' id, which GeneratedStyles and GetJSComponents compute the same way, so their div#name
        ' and $('#name') selectors match this element.
        outputHTML = EmbeddedResource.GetFile(filename, errMsg)

        ' Replace missing values with final values
        outputHTML = outputHTML.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Me.Name))

        If Me.Text = String.Empty Then
            ' Empty text becomes a non-breaking space so the text element still has content. Any
            ' other text is escaped by ToolBox.MakeHTMLSafeText.
            outputHTML = outputHTML.Replace("$TEXT$", "&nbsp;")
        Else
            outputHTML = outputHTML.Replace("$TEXT$", ToolBox.MakeHTMLSafeText(Me.Text))
        End If

        ' Position goes through the CoordConvert and gets a px suffix, so a ConvertY result of 120
        ' becomes '120px'.
        outputHTML = outputHTML.Replace("$TOPY$", String.Format("{0}px", cc.ConvertY(Me.TopY)))
        outputHTML = outputHTML.Replace("$LEFTX$", String.Format("{0}px", cc.ConvertX(Me.LeftX)))
        Dim zoneSetClassText As String = ""
        ' The class attribute, with a trailing space, is written only for a non-empty
        ' ZoneSetClass. Otherwise the placeholder is removed.
        If Me.ZoneSetClass <> String.Empty Then
            zoneSetClassText = String.Format("class='{0}' ", Me.ZoneSetClass)
        End If
        outputHTML = outputHTML.Replace("$ZONESETCLASS$", zoneSetClassText)


        Return outputHTML
    End Function

    ''' <summary>
    ''' Builds one jQuery document-ready snippet that binds the button's events, plus the JS
    ''' components its actions need. The handler body is first built with $EOFHANDLER$ and $ACTIONS$
    ''' placeholders, which are filled after the action lists are walked. The EOF assignment
    ''' therefore always comes before the actions in the generated code.
    ''' </summary>
    Private Function GetJSComponents(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of JSComponent)
        Dim components As New List(Of JSComponent)
        Dim zoneSetName As String = WebsiteUtil.WebSafeName(Me.Name)

        Dim jscCLickFunctionCode As New StringBuilder()

        Dim cd As New JSCJQueryDocReadyCode()
        ' ACTION_ON_DOWN fires on press only. Every other value binds press, release and mouseout,
        ' and runs the actions only on release.
        Select Case ButtonOperation
            Case ACTION_ON_DOWN
                jscCLickFunctionCode.AppendLine(String.Format(" $('#{0}').on('touchstart mousedown', function(e){{", zoneSetName))
                ' preventDefault keeps the browser from following a touch with emulated mouse
                ' events that would trigger the same handler again.
                jscCLickFunctionCode.AppendLine("    e.preventDefault();")
                jscCLickFunctionCode.AppendLine("$EOFHANDLER$")
                jscCLickFunctionCode.AppendLine("$ACTIONS$")
            Case Else
                jscCLickFunctionCode.AppendLine(String.Format(" $('#{0}').on('touchstart touchend mousedown mouseup mouseout', function(e){{", zoneSetName))
                jscCLickFunctionCode.AppendLine("    e.preventDefault();")
                If ButtonOperation = ACTION_ON_UP_WITH_DOWNSTATE Then
                    ' Both style objects come back as empty strings when DownState applies
                    ' nothing, and then no state-switching code is emitted.
                    Dim changeDivStateJSObect As String = GenerateDIVStateCssJSObject(Me.DownState, cc, outputFilePrefix)
                    Dim changePStateJSObject As String = GeneratePStateCssJSObject(Me.DownState, cc, outputFilePrefix)
                    If changeDivStateJSObect.Length > 0 OrElse changePStateJSObject.Length > 0 Then
                        ' On press, the DownState CSS is set inline on the div and on the element
                        ' whose id is 'p' plus the name. On release or mouseout, the whole inline
                        ' style attribute is removed, so both elements fall back to their
                        ' stylesheet rules.
                        jscCLickFunctionCode.AppendLine(" if(e.type == 'touchstart' || e.type == 'mousedown') {")
                        If changeDivStateJSObect.Length > 0 Then
                            jscCLickFunctionCode.AppendLine(String.Format(" $('#{0}').css({1});", zoneSetName, changeDivStateJSObect))
                        End If
                        If changePStateJSObject.Length > 0 Then
                            jscCLickFunctionCode.AppendLine(String.Format(" $('#p{0}').css({1});", zoneSetName, changePStateJSObject))
                        End If
                        jscCLickFunctionCode.AppendLine(" }")
                        jscCLickFunctionCode.AppendLine(" else {")
                        If changeDivStateJSObect.Length > 0 Then
                            jscCLickFunctionCode.AppendLine(String.Format(" $('#{0}').removeAttr('style');", zoneSetName))
                        End If
                        If changePStateJSObject.Length > 0 Then
                            jscCLickFunctionCode.AppendLine(String.Format(" $('#p{0}').removeAttr('style');", zoneSetName))
                        End If
                        jscCLickFunctionCode.AppendLine(" }")
                    End If
                End If
                ' Actions run only on touchend or mouseup, so moving the mouse out after pressing
                ' restores the look without triggering them.
                jscCLickFunctionCode.AppendLine(" if(e.type == 'touchend' || e.type == 'mouseup') {")
                jscCLickFunctionCode.AppendLine("$EOFHANDLER$")
                jscCLickFunctionCode.AppendLine("$ACTIONS$")
                jscCLickFunctionCode.AppendLine(" }")
        End Select
        jscCLickFunctionCode.AppendLine(" });")

        '=========================================================================
        ' Collect the click code of every action in the action list
        '=========================================================================
        Dim sbHandlers As New StringBuilder

        ' See if we find a clear EOF handler in our click action list
        Dim hasClearEOF As Boolean = False

        ' Each action adds its click code on its own indented line, in list order, and adds the JS
        ' components it needs.
        For Each ca As LayoutClickAction In Me.ActionList
            sbHandlers.AppendLine("    " & ca.CreateOnClickCode())

            ' Add the required javascript action to the component list
            components.AddRange(ca.GetJSComponents())

            If ca.ClearEOFHandler Then
                hasClearEOF = True
            End If
        Next

        ' Actions are substituted first. The EOF code built below then fills $EOFHANDLER$.
        Dim returnJS As String = jscCLickFunctionCode.ToString().Replace("$ACTIONS$", sbHandlers.ToString())

        '=========================================================================
        ' At the end of every onlicks, set a default EOF hanlder
        ' This is either:
        '    1.  A generator of custom code to be inserted
        '    2.  The global default handler when an action clears it
        '=========================================================================
        Dim sbEOF As New StringBuilder()
        ' Three outcomes: a non-empty EOFActionList installs a new handler function built from
        ' those actions; otherwise a ClearEOFHandler action restores the global default handler;
        ' otherwise nothing is emitted and the placeholder leaves an empty line.
        If Me.EOFActionList.Count <> 0 Then
            ' dorsatiaEOFHandler is a page-wide variable, so every click of this button overwrites
            ' whatever another zone assigned to it.
            sbEOF.AppendLine("    dorsatiaEOFHandler = function() {")
            ' The components of the EOF actions are collected as well as those of the click
            ' actions.
            For Each ca As LayoutClickAction In Me.EOFActionList
                sbEOF.AppendLine("    " & ca.CreateOnClickCode())
                ' Add the required javascript action to the component list
                components.AddRange(ca.GetJSComponents())
            Next
            sbEOF.AppendLine("    };")
        ElseIf hasClearEOF Then
            sbEOF.AppendLine("    dorsatiaEOFHandler = gDorsatiaEOFHandler;")
        End If

        ' Insert the EOF handler code into the function template
        returnJS = returnJS.Replace("$EOFHANDLER$", sbEOF.ToString())

        ' set the generated js for the js component
        cd.SetCode(returnJS)
        ' The document-ready code is added after all action components. An EOF handler component
        ' follows it on every call.
        components.Add(cd)

        ' Add the EOF handler component
        components.Add(New JSCEofHandler())

        Return components
    End Function

    ''' <summary>
    ''' Writes these CSS blocks: the button div, an optional inner text div, the text paragraph, its
    ''' focus and active state, and in EditMode a textarea rule. Sizes are converted through the
    ''' CoordConvert as they are written.
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim outputCode As New StringBuilder("")

        outputCode.AppendLine()
        ' With separate text opacity, the background rule moves to the id with the '1' suffix. The
        ' plain id is left for the inner text layer written further down.
        If Not Me.IgnoreTextOpacity Then
            outputCode.AppendLine(String.Format("div#{0}1", WebsiteUtil.WebSafeName(Me.Name)))
        Else
            outputCode.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Me.Name)))
        End If
        outputCode.AppendLine("{")

        ' Setting the background info
        If Me.BackgroundImage.FileName.Length <> 0 Then
            ' The link is outputFilePrefix plus the bare file name, the same name
            ' GetAdditionalFileList gives the resized copy, so the CSS points at the exported
            ' file.
            Dim imageLink As String = outputFilePrefix & Path.GetFileName(Me.BackgroundImage.FileName)
            outputCode.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(imageLink, Me.BackgroundColor, New LayoutPadding(0), Me.BackgroundImageOptions))
        ElseIf Me.GradientEnable Then
            ' With neither an image nor a gradient, the plain BackgroundColor is written.
            Dim theGradient As LayoutGradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor(), Me.GradientLastColor.ToSystemColor(), Me.GradientMode)
            outputCode.Append(WebsiteUtil.MakeCSSBackgroundStyle(theGradient))
        Else
            outputCode.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
        End If
        outputCode.AppendLine(" padding: 0px;")
        outputCode.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex()))
        outputCode.AppendLine(String.Format(" position: relative;"))
        ' display: table on the div pairs with display: table-cell on the paragraph, so
        ' vertical-align can place the text inside the button.
        outputCode.AppendLine(" display: table;")
        outputCode.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        outputCode.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        If Me.BorderSize <> 0 Then
            ' Border-box sizing keeps the border inside the stated width and height instead of
            ' adding to them.
            outputCode.Append(WebsiteUtil.MakeCSSBorderBoxSizing)
            Dim padding As LayoutPadding = cc.ConvertPadding(New LayoutPadding(BorderSize))
            ' An All of -1 is handled as sides that differ after conversion, so each side gets its
            ' own width. Otherwise one shorthand rule is written: a BorderSize of 3 whose
            ' converted sides stay equal yields a single 'border: 3px solid' rule.
            Dim temp As Integer = padding.All
            If temp = -1 Then
                outputCode.AppendLine(String.Format(" border-left: {0}px solid {1};", padding.Left, BorderColor.ToHTMLHex()))
                outputCode.AppendLine(String.Format(" border-right: {0}px solid {1};", padding.Right, BorderColor.ToHTMLHex()))
                outputCode.AppendLine(String.Format(" border-top: {0}px solid {1};", padding.Top, BorderColor.ToHTMLHex()))
                outputCode.AppendLine(String.Format(" border-bottom: {0}px solid {1};", padding.Bottom, BorderColor.ToHTMLHex()))
            Else
                outputCode.AppendLine(String.Format(" border: {0}px solid {1};", temp, BorderColor.ToHTMLHex()))
            End If
        End If
        ' When enabled, the per-corner radii replace the single radius entirely. Every radius is
        ' converted through ConvertX.
        If Me.EnablePerCornerBorderRadius Then
            outputCode.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopLeft)))
            outputCode.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopRight)))
            outputCode.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomLeft)))
            outputCode.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomRight)))
        ElseIf Me.BorderRadius <> 0 Then
            outputCode.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(Me.BorderRadius)))
        End If
        If Me.Opacity < 1.0 Then
            ' InvariantCulture forces a dot as decimal separator, so 0.5 is written as 0.5 and not
            ' 0,5 under cultures that use a comma.
            outputCode.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.Opacity))
        End If

        outputCode.AppendLine("}")
        outputCode.AppendLine()

        ' If enabled add styling to control text opacity
        If Not Me.IgnoreTextOpacity Then
            ' The inner text layer is absolutely positioned and inset by the border on every side.
            ' With Width 200, Height 60, TopY 10, LeftX 20 and BorderSize 4, width, height, top
            ' and left are converted from 192, 52, 14 and 24.
            outputCode.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Me.Name)))
            outputCode.AppendLine("{")
            outputCode.AppendLine(" padding: 0px;")
            outputCode.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex()))
            outputCode.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width - (2 * BorderSize))))
            outputCode.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height - (2 * BorderSize))))
            outputCode.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY + BorderSize)))
            outputCode.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX + BorderSize)))
            outputCode.AppendLine(String.Format(" position: absolute;"))
            outputCode.AppendLine(String.Format(" display: table;"))
            If Me.TextOpacity < 1.0 Then
                outputCode.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.TextOpacity))
            End If
            outputCode.AppendLine("}")
            outputCode.AppendLine()
        End If

        outputCode.AppendLine(String.Format("div#{0} p", WebsiteUtil.WebSafeName(Me.Name)))
        outputCode.AppendLine()
        outputCode.AppendLine("{")
        outputCode.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(Me.TextPadding)))
        outputCode.AppendLine(" display: table-cell;")
        ' The enum member names are written directly as the CSS text-align and vertical-align
        ' values.
        outputCode.AppendLine(String.Format(" text-align: {0};", Me.TextProperties.AlignHoriz.ToString()))

        ' With the UseDisplayTable option bit set, vertical placement uses line-height or
        ' margin-top instead of vertical-align. Top alignment needs neither.
        If ((boptsMask And BigOptions.UseDisplayTable) <> 0) Then
            If Me.TextProperties.AlignVert <> LayoutTextProperties.VerticalAlignments.top Then
                If Me.TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.middle Then
                    ' Middle alignment sets line-height to the inner height, which centres a
                    ' single line of text.
                    outputCode.AppendLine(String.Format(" line-height: {0}px;", cc.ConvertHeight(Me.Height - (2 * BorderSize))))
                ElseIf Me.TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.bottom Then
                    ' Bottom alignment pushes the text down by the inner height minus the font
                    ' size, each converted separately. With an identity conversion, Height 60,
                    ' BorderSize 5 and FontSize 20 give margin-top 50 - 20 = 30px.
                    outputCode.AppendLine(String.Format(" margin-top: {0}px;", cc.ConvertHeight(Me.Height - (2 * BorderSize)) - cc.ConvertHeight(Me.TextProperties.FontSize)))
                End If
            End If
        Else
            outputCode.AppendLine(String.Format(" vertical-align: {0};", Me.TextProperties.AlignVert.ToString()))
        End If

        outputCode.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(Me.TextProperties.FontFamily)))
        outputCode.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(Me.TextProperties.FontSize)))
        outputCode.AppendLine(String.Format(" font-weight: {0};", Me.TextProperties.FontWeight))
        outputCode.AppendLine(String.Format(" font-style: {0};", Me.TextProperties.FontStyle))
        outputCode.AppendLine(String.Format(" white-space: pre-wrap;"))
        outputCode.AppendLine(String.Format(" text-decoration: none;"))
        outputCode.AppendLine(String.Format(" cursor:default;"))

        'Adding Custom Styles
        If Me.CustomStyles <> String.Empty Then
            ' Custom styles are appended unchanged inside the paragraph rule, after the generated
            ' declarations, so they share that block.
            outputCode.Append(Me.CustomStyles)
        End If

        outputCode.AppendLine("}")
        outputCode.AppendLine()

        ' Focus and active states of the paragraph also get no text decoration.
        outputCode.AppendLine(String.Format("div#{0} p:focus", WebsiteUtil.WebSafeName(Me.Name)))
        outputCode.AppendLine(String.Format("div#{0} p:active", WebsiteUtil.WebSafeName(Me.Name)))
        outputCode.AppendLine()
        outputCode.AppendLine("{")
        outputCode.AppendLine(String.Format(" text-decoration: none;"))
        outputCode.AppendLine("}")
        outputCode.AppendLine()

        If EditMode Then
            ' In EditMode, a textarea rule copies the paragraph's padding, alignment and font,
            ' with a transparent background and a 1px border in the foreground colour.
            outputCode.AppendLine(String.Format("div#{0} textarea", WebsiteUtil.WebSafeName(Me.Name)))
            outputCode.AppendLine()
            outputCode.AppendLine("{")
            outputCode.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(Me.TextPadding)))
            outputCode.AppendLine(" display: table-cell;")
            outputCode.AppendLine(String.Format(" text-align: {0};", Me.TextProperties.AlignHoriz.ToString()))
            outputCode.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(Me.TextProperties.FontFamily)))
            outputCode.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(Me.TextProperties.FontSize)))
            outputCode.AppendLine(String.Format(" font-weight: {0};", Me.TextProperties.FontWeight))
            outputCode.AppendLine(String.Format(" font-style: {0};", Me.TextProperties.FontStyle))
            outputCode.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
            outputCode.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex()))
            outputCode.AppendLine(String.Format(" background: {0};", "transparent"))
            outputCode.AppendLine(String.Format(" border-style: {0};", "none"))
            outputCode.AppendLine(String.Format(" border: 1px solid {0};", Me.ForegroundColor.ToHTMLHex()))

            outputCode.AppendLine("}")
            outputCode.AppendLine()
        End If

        Return outputCode.ToString()
    End Function

    ''' <summary>
    ''' Reports the background image file under the key 'BackgroundImage', which SetExternalRef
    ''' matches when it writes a path back. An empty file name reports nothing.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim refs As New List(Of ExternalFileRef)

        If Me.BackgroundImage.FileName.Length <> 0 Then
            Dim efr As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            refs.Add(efr)
        End If

        Return refs
    End Function

    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' Refs with any other name are ignored.
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If

    End Sub

    ''' <summary>
    ''' All generators receive the same CoordConvert, so HTML positions, CSS sizes and resized image
    ''' dimensions are converted alike.
    ''' </summary>
    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wsc As New WebsiteComponents()
        wsc.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wsc.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wsc.JSComponents = GetJSComponents(cc, outputFilePrefix)
        wsc.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Return wsc
    End Function

    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        ' Lists the images to export, each resized to the zone's inner size in converted pixels. A
        ' non-zero border is subtracted on both sides, so Height 100 with BorderSize 5 is
        ' converted from 90.
        Dim borderPadding As New LayoutPadding(Me.BorderSize)
        Dim afList As New List(Of WebFile)
        If Me.BackgroundImage.FileName.Length <> 0 Then
            Dim zoneHeight As Integer = 0
            Dim zoneWidth As Integer = 0
            If borderPadding.All <> 0 Then
                zoneHeight = cc.ConvertHeight(Me.Height - (borderPadding.Top + borderPadding.Bottom))
                zoneWidth = cc.ConvertWidth(Me.Width - (borderPadding.Left + borderPadding.Right))
            Else
                zoneHeight = cc.ConvertHeight(Me.Height)
                zoneWidth = cc.ConvertWidth(Me.Width)
            End If
            Dim outputFileName As String = outputFilePrefix & Path.GetFileName(Me.BackgroundImage.FileName)

            ' The output name matches the imageLink built in GeneratedStyles, so the stylesheet
            ' refers to this resized file.
            Dim webItem As WebFile = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, outputFileName, zoneHeight, zoneWidth, Me.BackgroundImageOptions.ResizingOption)
            afList.Add(webItem)
        End If

        If Me.DownState.ApplyBackgroundImage Then
            Dim zoneHeight As Integer = 0
            Dim zoneWidth As Integer = 0
            If borderPadding.All <> 0 Then
                zoneHeight = cc.ConvertHeight(Me.Height - (borderPadding.Top + borderPadding.Bottom))
                zoneWidth = cc.ConvertWidth(Me.Width - (borderPadding.Left + borderPadding.Right))
            Else
                zoneHeight = cc.ConvertHeight(Me.Height)
                zoneWidth = cc.ConvertWidth(Me.Width)
            End If
            ' The DownState image gets the same inner size and its own resizing option. Its link
            ' in the down-state CSS is built the same way in GenerateDIVStateCssJSObject.
            Dim outputFileName As String = outputFilePrefix & Path.GetFileName(Me.DownState.BackgroundImage.FileName)
            Dim webItem As WebFile = WebFile.CreateResizableImageWebFile(Me.DownState.BackgroundImage.FileName, outputFileName, zoneHeight, zoneWidth, Me.DownState.BackgroundImageOptions.ResizingOption)
            afList.Add(webItem)
        End If

        Return afList
    End Function

    ''' <summary>
    ''' After the base class adjusts the zone, the padding and text properties are reassigned from
    ''' their ConvertCoordinates results. Border width and radii are scaled with
    ''' ConvertMaintainRatio.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        Me.TextPadding = Me.TextPadding.ConvertCoordinates(cc)
        Me.TextProperties = Me.TextProperties.ConvertCoordinates(cc)
        Me.BorderRadius = cc.ConvertMaintainRatio(Me.BorderRadius)
        Me.BorderSize = cc.ConvertMaintainRatio(Me.BorderSize)
        Me.BorderRadiusTopLeft = cc.ConvertMaintainRatio(Me.BorderRadiusTopLeft)
        Me.BorderRadiusTopRight = cc.ConvertMaintainRatio(Me.BorderRadiusTopRight)
        Me.BorderRadiusBottomLeft = cc.ConvertMaintainRatio(Me.BorderRadiusBottomLeft)
        Me.BorderRadiusBottomRight = cc.ConvertMaintainRatio(Me.BorderRadiusBottomRight)
    End Sub

    ''' <summary>
    ''' Collects the pressed-state CSS for the button div as key/value pairs and turns them into a
    ''' JavaScript object literal for jQuery .css(). An empty string means there is nothing to
    ''' apply.
    ''' </summary>
    Private Function GenerateDIVStateCssJSObject(ByVal state As LayoutButtonState, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim returnJSObj As String

        ' Create a key value pair list of all the values to convert to a javascript object notation
        Dim divStateVals As New List(Of KeyValuePair(Of String, String))

        ' Handle all background options
        If state.ApplyBackgroundImage AndAlso state.BackgroundImage.FileName.Length <> 0 Then
            ' The order follows the normal state: image, then gradient, then plain colour. With an
            ' image, the state's colour is used only if ApplyBackgroundColor is set; otherwise the
            ' button's own colour is used.
            Dim imageLink As String = outputFilePrefix & Path.GetFileName(state.BackgroundImage.FileName)
            divStateVals.AddRange(WebsiteUtil.MakeCSSBackgroundWithImageStyleKVPList(imageLink, If(state.ApplyBackgroundColor, state.BackgroundColor, Me.BackgroundColor), New LayoutPadding(0), state.BackgroundImageOptions))
        ElseIf state.ApplyGradient Then
            Dim theGradient As LayoutGradient = LayoutGradient.CreateLayoutGradient(state.GradientFirstColor.ToSystemColor(), state.GradientLastColor.ToSystemColor(), state.GradientMode)
            divStateVals.AddRange(WebsiteUtil.MakeCSSBackgroundStyleKVPList(theGradient))
        ElseIf state.ApplyBackgroundColor Then
            divStateVals.AddRange(WebsiteUtil.MakeCSSBackgroundStyleKVPList(state.BackgroundColor))
        End If

        ' Handle forground color if needed
        If state.ApplyForegroundColor Then
            divStateVals.Add(New KeyValuePair(Of String, String)("color", state.ForegroundColor.ToHTMLHex()))
        End If

        ' A border colour change applies only when the button has a border. It keeps the button's
        ' width and uses the state's colour.
        If state.ApplyBorderColor AndAlso Me.BorderSize <> 0 Then
            Dim padding As LayoutPadding = cc.ConvertPadding(New LayoutPadding(BorderSize))
            Dim temp As Integer = padding.All
            If temp = -1 Then
                divStateVals.Add(New KeyValuePair(Of String, String)("border-left", String.Format("{0}px solid {1}", padding.Left, state.BorderColor.ToHTMLHex())))
                divStateVals.Add(New KeyValuePair(Of String, String)("border-right", String.Format("{0}px solid {1}", padding.Right, state.BorderColor.ToHTMLHex())))
                divStateVals.Add(New KeyValuePair(Of String, String)("border-top", String.Format("{0}px solid {1}", padding.Top, state.BorderColor.ToHTMLHex())))
                divStateVals.Add(New KeyValuePair(Of String, String)("border-bottom", String.Format("{0}px solid {1}", padding.Bottom, state.BorderColor.ToHTMLHex())))
            Else
                divStateVals.Add(New KeyValuePair(Of String, String)("border", String.Format("{0}px solid {1}", temp, state.BorderColor.ToHTMLHex())))
            End If
        End If

        If state.ApplyOpacity Then
            divStateVals.Add(New KeyValuePair(Of String, String)("opacity", String.Format(Globalization.CultureInfo.InvariantCulture, "{0}", state.Opacity)))
        End If

        If state.ApplyShift Then
            ' The shift is written as left and top offsets. Because the div is position: relative,
            ' these move it from its normal place, and removing the inline style moves it back.
            divStateVals.Add(New KeyValuePair(Of String, String)("left", String.Format("{0}px", state.RightShift)))
            divStateVals.Add(New KeyValuePair(Of String, String)("top", String.Format("{0}px", state.DownShift)))
        End If

        ' Create the JS object
        If divStateVals.Count = 0 Then
            returnJSObj = String.Empty
        Else
            returnJSObj = WebsiteUtil.KVPListToJavascriptObject(divStateVals)
        End If

        Return returnJSObj
    End Function

    ''' <summary>
    ''' Builds the pressed-state overlay for the text paragraph: the overlay colour as background,
    ''' with OverlayOpacity fading the whole paragraph including its text. Returns an empty string
    ''' when no overlay is applied.
    ''' </summary>
    Private Function GeneratePStateCssJSObject(ByVal state As LayoutButtonState, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim returnJSObj As String

        ' Create a key value pair list of all the values to convert to a javascript object notation
        Dim pStateVals As New List(Of KeyValuePair(Of String, String))

        If state.ApplyBackgroundOverlay Then
            pStateVals.Add(New KeyValuePair(Of String, String)("opacity", String.Format(Globalization.CultureInfo.InvariantCulture, "{0}", state.OverlayOpacity)))
            pStateVals.Add(New KeyValuePair(Of String, String)("background", String.Format("{0}", state.OverlayColor.ToHTMLHex())))
        End If

        ' Create the JS object
        If pStateVals.Count = 0 Then
            returnJSObj = String.Empty
        Else
            returnJSObj = WebsiteUtil.KVPListToJavascriptObject(pStateVals)
        End If

        Return returnJSObj
    End Function

    Public Function GetActionList() As List(Of LayoutClickAction) Implements IInteractive.GetActionList
        ' Returns the field's list itself, so changes made by the caller affect this button.
        Return Me.ActionList
    End Function

    Public Function GetEOFActionList() As List(Of LayoutClickAction) Implements IInteractive.GetEOFActionList
        Return Me.EOFActionList
    End Function
End Class
