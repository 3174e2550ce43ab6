Option Explicit On
Option Strict On

Imports System
Imports System.Collections.Generic
Imports System.Xml
Imports System.Text
Imports System.Drawing
Imports System.IO


''' <summary>
''' A zone that cycles through the TextList entries with jQuery Cycle. Each entry becomes one slide:
''' a div wrapping a p. The effect and the interval are passed as plugin options.
''' </summary>
Public Class LZTextTickerJQ
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator


    ''' <summary>
    ''' Member names are written verbatim through ToString as the Cycle fx option, so each name must
    ''' match a plugin effect name exactly, case included. Renaming a member changes the emitted
    ''' effect.
    ''' </summary>
    Public Enum TextTickerEffectTypes
        blindX
        blindY
        blindZ
        fade
        scrollUp
        scrollDown
        scrollLeft
        scrollRight
        scrollHorz
        scrollVert
    End Enum


    Public TextList As New List(Of String)

    Public TextPadding As New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As New LayoutTextProperties

    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions
    Public BackgroundImagePadding As New LayoutPadding(0)

    ''' <summary>
    ''' Milliseconds each entry stays shown, passed as the Cycle timeout. The default of 20500 is
    ''' 20.5 seconds.
    ''' </summary>
    Public TimerMS As Integer = 20500

    ' Border Radius / Gradient Support
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public TextOpacity As Double = 1.0
    ''' <summary>
    ''' When True, a single rule styles div#{pfx}. When False, the background rule targets
    ''' div#{pfx}1, and a separate inner rule for div#{pfx} carries the text size, inset and
    ''' TextOpacity.
    ''' </summary>
    Public IgnoreTextOpacity As Boolean = True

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

    Public ImageOptions As New LayoutImageOptions

    Public TextTickerEffect As TextTickerEffectTypes = TextTickerEffectTypes.fade


    Private Function GetJSComponents(ByVal outputFilePrefix As String) As List(Of JSComponent)

        Dim rv As New List(Of JSComponent)

        Dim pfx As String = WebsiteUtil.WebSafeName(Name)
        Dim sb As New StringBuilder()
        Dim v As JSCJQueryDocReadyCode

        ' The ready code calls .cycle, which exists only once jquery.cycle.all.js is loaded, so
        ' the plugin component is returned alongside it.
        Dim jq As New JSCJQueryPlugin()


        jq.ExternalScript = "jquery.cycle.all.js"
        rv.Add(jq)

        v = New JSCJQueryDocReadyCode()

        ' Doubled braces produce literal braces. The output reads, for example,
        ' $('#Zone1').cycle({ fx:'fade', timeout:20500 });
        sb.AppendLine($" $('#{pfx}').cycle({{")
        sb.AppendLine($"  fx:'{TextTickerEffect.ToString}',")
        sb.AppendLine($"  timeout:{TimerMS}")
        sb.AppendLine(" });")

        v.SetCode(sb.ToString)
        rv.Add(v)

        Return rv
    End Function

    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        ' The following returns data in in this zone's custom coordinates (resolution-agnostic)
        Dim rv As New StringBuilder("")

        Dim pfx As String = WebsiteUtil.WebSafeName(Name)

        ' This id must match the selector in the cycle call and in the styles. Cycle treats each
        ' direct child div as one slide, and an empty TextList leaves the container with no
        ' slides.
        If Not IgnoreTextOpacity Then
            rv.AppendLine($"    <div id=""{pfx}1""></div>")
        End If
        rv.AppendLine($"    <div id=""{pfx}"">")

        For Each s As String In TextList
            ' Entries are inserted without encoding, so any markup in them is rendered as HTML.
            rv.AppendLine($"      <div class=""d{WebsiteUtil.WebSafeName(Name)}""><p class=""p{WebsiteUtil.WebSafeName(Name)}"">{s}</p></div>")
        Next

        rv.AppendLine("    </div>")

        Return rv.ToString

    End Function

    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        ' The following returns data in in this zone's custom coordinates (resolution-agnostic)
        Dim rv As New StringBuilder("")
        Dim pfx As String = WebsiteUtil.WebSafeName(Name)
        'Start generating the CSS -- convert everything from the custom coords (which may be any resolution) to the delivery coords (which
        ' should be no greater than 1920x1080).

        'For the background, we insert a differently named, outer div which contains the background element alone.

        rv.AppendLine()
        ' The selector choice must agree with the inner rule added further down when
        ' IgnoreTextOpacity is False.
        If Not IgnoreTextOpacity Then
            rv.AppendLine($"div#{pfx}1")
        Else
            rv.AppendLine($"div#{pfx}")
        End If

        rv.AppendLine("{")
        'Generate the background

        If BackgroundImage.FileName.Length <> 0 Then
            Dim s2 As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            rv.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(s2, BackgroundColor, New LayoutPadding(0), BackgroundImageOptions))
        ElseIf GradientEnable Then
            Dim bkgd As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor, GradientLastColor.ToSystemColor, GradientMode)
            rv.Append(WebsiteUtil.MakeCSSBackgroundStyle(bkgd))
        Else
            rv.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
        End If

        rv.AppendLine(" padding: 0px;")
        rv.AppendLine(" margin: 0px;")
        rv.AppendLine($" color: {ForegroundColor.ToHTMLHex}; ")
        rv.AppendLine($" top: {cc.ConvertY(TopY)}px; ")
        rv.AppendLine($" left: {cc.ConvertX(LeftX)}px; ")
        rv.AppendLine(" position: absolute;")
        rv.AppendLine(" display: block;")
        rv.AppendLine($" width: {cc.ConvertWidth(Width)}px; ")
        rv.AppendLine($" height: {cc.ConvertHeight(Height)}px; ")
        rv.AppendLine($" min-width: {cc.ConvertWidth(Width)}px; ")
        rv.AppendLine($" min-height: {cc.ConvertHeight(Height)}px; ")

        'border-box sizing is our friend. This allows us to not reduce the width of the div in cases where there is a border or padding since border/pading will no longer be additive
        'to the height/width values (instead included).

        If BorderSize <> 0 Then
            ' Here the three prefixed box-sizing lines are written out directly rather than
            ' through MakeCSSBorderBoxSizing.
            rv.AppendLine($" box-sizing: border-box;")
            rv.AppendLine($" -moz-box-sizing: border-box;")
            rv.AppendLine($" -webkit-box-sizing: border-box;")
            Dim brd As New LayoutPadding(BorderSize)
            Dim bz As LayoutPadding = cc.ConvertPadding(brd)
            Dim v = bz.All
            If v = -1 Then
                rv.AppendLine($" border-left: {bz.Left}px solid {BorderColor.ToHTMLHex}; ")
                rv.AppendLine($" border-right: {bz.Right}px solid {BorderColor.ToHTMLHex}; ")
                rv.AppendLine($" border-top: {bz.Top}px solid {BorderColor.ToHTMLHex}; ")
                rv.AppendLine($" border-bottom: {bz.Bottom}px solid {BorderColor.ToHTMLHex}; ")
            Else
                rv.AppendLine($" border: {v}px solid {BorderColor.ToHTMLHex}; ")
            End If
        End If

        'set border radius

        If EnablePerCornerBorderRadius Then
            rv.AppendLine($" border-top-left-radius: {cc.ConvertX(BorderRadiusTopLeft)}px; ")
            rv.AppendLine($" border-top-right-radius: {cc.ConvertX(BorderRadiusTopRight)}px; ")
            rv.AppendLine($" border-bottom-left-radius: {cc.ConvertX(BorderRadiusBottomLeft)}px; ")
            rv.AppendLine($" border-bottom-right-radius: {cc.ConvertX(BorderRadiusBottomRight)}px; ")
        Else
            If BorderRadius <> 0 Then
                rv.AppendLine($" border-radius: {cc.ConvertX(BorderRadius)}px; ")
            End If
        End If

        If Opacity < 1.0 Then
            'Note: opacity affects both the text and the background
            rv.AppendLine($" opacity: {Opacity.ToString(Globalization.CultureInfo.InvariantCulture)}; ")
        End If

        rv.AppendLine("}")
        rv.AppendLine()

        'Now start the div for the text element

        ' Note: our "zone-based" model is not very compatible with this technique of putting a div within a div
        'to simulate two "zones" (one for background and one for text).In particular, it is hard to communicate text padding AND the text align properties within the same zone.

        'The original layout sheet supports text padding, and the corresponding XML format includes this parameter (although I don't think it has a usage outside the VB layout sheet program.)

        'The zone comprises both text and a background. I think that a different technique would be to simply put a png text in the background.

        'by contrast the HTML ticker supports text padding.  (For example you could have a small area.. in the background you could put something like an eyebrow bar. and then place text within
        'the bar.  Will therefor need to reconcile.)

        ' sigh.  The ticker seems difficult.  It is probably easier not to read this thread but to write it from scratch.
        ' but there are a few basic rules.
        ' a) The ticker has its background.
        ' b) it then has a text-holder div.  I think it needs the UL, but we'll put it there ourselves as there are padding and alignment issues.
        ' c) it then has a text div.


        If Not IgnoreTextOpacity Then
            ' The inner div is inset by BorderSize on every side, in custom coordinates before
            ' conversion. For example, LeftX 100, Width 300 and BorderSize 4 give left
            ' ConvertX(104) and width ConvertWidth(292).
            rv.AppendLine($"div#{pfx}")
            rv.AppendLine("{")
            rv.AppendLine(" padding: 0px;")
            rv.AppendLine(" margin:0px;")
            rv.AppendLine($" color: {ForegroundColor.ToHTMLHex}; ")
            rv.AppendLine($" width: {cc.ConvertWidth(Width - (2 * BorderSize))}px; ")
            rv.AppendLine($" height: {cc.ConvertHeight(Height - (2 * BorderSize))}px; ")
            rv.AppendLine($" top: {cc.ConvertY(TopY + BorderSize)}px; ")
            rv.AppendLine($" left: {cc.ConvertX(LeftX + BorderSize)}px; ")
            rv.AppendLine($" position: absolute;")
            rv.AppendLine($" display: table;")

            ' TextOpacity is emitted only in this branch, so it has an effect only when
            ' IgnoreTextOpacity is False.
            If TextOpacity < 1.0 Then
                'Affects just the text opacity
                rv.AppendLine($" opacity: {TextOpacity.ToString(Globalization.CultureInfo.InvariantCulture)}; ")
            End If
            rv.AppendLine("}")
            rv.AppendLine()
        End If

        'this is the p< element.
        rv.AppendLine($"p.p{pfx}")
        rv.AppendLine()
        rv.AppendLine("{")
        'set margin to 0 and start with padding... (In future, we might want to consider ticker padding)
        rv.AppendLine(" margin: 0px;")
        rv.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(TextPadding)))
        ' The enum name is used as the CSS keyword, so the AlignHoriz names must stay valid
        ' text-align values.
        rv.AppendLine($" text-align: {TextProperties.AlignHoriz.ToString}; ")

        'Note: we eliminated borderSize since we don't reduce the height/width by the border (in the container div; the height/width includes the border).

        If (boptsMask And BigOptions.UseDisplayTable) <> 0 Then
            ' With UseDisplayTable set, middle alignment uses a line-height equal to the inner
            ' height, which centres a single line. Bottom alignment pushes the text down by the
            ' inner height minus the font size. For example, 100px and 20px give a margin-top of
            ' 80px. Top needs neither.
            If TextProperties.AlignVert <> LayoutTextProperties.VerticalAlignments.top Then
                If TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.middle Then
                    rv.AppendLine($" line-height: {cc.ConvertHeight(Height - (2 * BorderSize))}px;")
                ElseIf TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.bottom Then
                    ' Compute from bottom
                    rv.AppendLine($" margin-top: {cc.ConvertHeight(Height - (2 * BorderSize)) - cc.ConvertHeight(TextProperties.FontSize)}px;")
                End If
            End If
        Else
            ' Without the bit, the AlignVert enum name is emitted as is, so those names must
            ' remain valid vertical-align keywords.
            rv.AppendLine($" vertical-align: {TextProperties.AlignVert.ToString}; ")
        End If

        'text properties
        rv.AppendLine($" font-family: {TextProperties.htmlSafeFontFamily(TextProperties.FontFamily)};")
        rv.AppendLine($" font-size: {cc.ConvertHeight(TextProperties.FontSize)}px; ")
        rv.AppendLine($" font-weight: {TextProperties.FontWeight}; ")
        rv.AppendLine($" font-style: {TextProperties.FontStyle}; ")

        ' The p keeps content-box sizing, so its padding adds to this width. Border and text
        ' padding are subtracted here so the total fills the area inside the border. For example,
        ' Width 300, BorderSize 4 and padding 10+10 give ConvertWidth(272).
        rv.AppendLine($" width: {cc.ConvertWidth(Width - (BorderSize * 2) - (TextPadding.Left + TextPadding.Right))}px; ")
        rv.AppendLine($" height: {cc.ConvertHeight(Height - (BorderSize * 2) - (TextPadding.Top + TextPadding.Bottom))}px; ")

        'test for centering div in p 

        'note that margin owerwrites padding when centering.

        rv.AppendLine(" display:  -webkit-box;")
        rv.AppendLine(" display:  -moz-box;")
        rv.AppendLine(" display:  -ms-flexbox;")
        If TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.top Then
            rv.AppendLine(" -webkit-box-align: start;")
            rv.AppendLine(" -ms-flex-align: start;")
            rv.AppendLine(" -moz-box-align: start;")
        ElseIf TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.middle Then
            rv.AppendLine(" -webkit-box-align: center;")
            rv.AppendLine(" -ms-flex-align: center;")
            rv.AppendLine(" -moz-box-align: center;")
        ElseIf TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.bottom Then
            rv.AppendLine(" -webkit-box-align: end;")
            rv.AppendLine(" -ms-flex-align: end;")
            rv.AppendLine(" -moz-box-align: end;")
        End If

        rv.AppendLine(" -webkit-box-pack: center;")
        rv.AppendLine(" -ms-flex-pack: center;")
        rv.AppendLine(" -moz-box-pack: center;")


        rv.AppendLine("}")
        rv.AppendLine()

        'and we are also going to add  piece of HTML for each DIV.. so this is also a class
        'but we dont care over that much
        rv.AppendLine($"div.d{pfx}")
        rv.AppendLine("{")
        ' A transparent slide lets the zone background show through every entry during
        ' transitions.
        rv.AppendLine("background: transparent;")
        rv.AppendLine("margin:0px;")
        rv.AppendLine("padding: 0px;")
        rv.AppendLine("}")
        rv.AppendLine()

        Return rv.ToString

    End Function

    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim rv As New List(Of ExternalFileRef)

        If BackgroundImage.FileName.Length <> 0 Then
            Dim efr As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            rv.Add(efr)
        End If


        Return rv
    End Function

    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If

    End Sub

    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wc As New WebsiteComponents
        wc.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wc.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        ' Preview builds get no script components, so the entries appear as plain markup without
        ' the plugin running.
        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            wc.JSComponents = GetJSComponents(outputFilePrefix)
        End If

        wc.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Return wc
    End Function

    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)

        Dim bsz As New LayoutPadding(BorderSize)

        'assets: backgrounds for item window, text and background for zone
        Dim rv As New List(Of WebFile)

        If BackgroundImage.FileName.Length <> 0 Then
            Dim myH As Integer
            Dim myW As Integer
            If bsz.All <> 0 Then
                myH = cc.ConvertHeight(Height - (bsz.Top + bsz.Bottom))
                myW = cc.ConvertWidth(Width - (bsz.Left + bsz.Right))
            Else
                myH = cc.ConvertHeight(Height)
                myW = cc.ConvertWidth(Width)
            End If
            Dim s As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            Dim wf As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, s, myH, myW, BackgroundImageOptions.ResizingOption)
            rv.Add(wf)
        End If

        Return rv
    End Function

    ''' <summary>
    ''' Unlike the video zone, this zone also scales the text padding and text properties, so font
    ''' size and padding follow the new resolution together with the border and radii.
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
