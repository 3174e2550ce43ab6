' Turns a website zone into the pieces of a generated page. CreateWebsiteComponents calls
' GeneratedHTML for iframe markup filled from an embedded template, GeneratedStyles for CSS rules
' on the zone's div and its iframe, GetJSComponents for optional reload scripts, and
' GetAdditionalFileList for a resized copy of the background image. Every size passes through the
' given CoordConvert. The background image output name is built the same way, prefix plus bare
' file name, in both the CSS and the file list, so the style points at the file that gets written.
' GetExternalRefs and SetExternalRef expose that image path under the name BackgroundImage so it
' can be read and rewritten from outside.
Imports System.Text
Imports LayoutLib.WebsiteUtil

Public Class LZWebsite
    Inherits LayoutLib.LayoutZone
    Implements LayoutLib.IExternalReferences, IWebsiteCreator

    Public WebsiteAddress As String = ""

    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions

    Public Padding As New LayoutPadding(0)
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    Public BorderColor As New LayoutColor(System.Drawing.Color.Black)

    Public GradientFirstColor As New LayoutColor(System.Drawing.Color.Black)
    Public GradientLastColor As New LayoutColor(System.Drawing.Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False

    Public EnableAutoUpdate As Boolean = False
    Public AutoUpdateMinutes As Integer = 60

    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0

    ''' <summary>
    ''' When False, GeneratedHTML adds scrolling='no' to the iframe options; when True only
    ''' frameborder='0' is written.
    ''' </summary>
    Public ScrollingAllowed As Boolean = False 'if false, we need to block scrolling! 
    ''' <summary>
    ''' Builds two CSS rules: one for div#&lt;safe name&gt; with background, colours, size, border,
    ''' corner radii and opacity, and one for the iframe inside it with the same converted size plus
    ''' the zone padding. The websiteType, boptsMask and EditMode arguments are not read here.
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim s As New StringBuilder("")

        s.AppendLine()
        s.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        s.AppendLine("{")

        ' Only one background is used, in this order: an image file wins, then a gradient if
        ' enabled, else the base class colour.
        If BackgroundImage.FileName.Length <> 0 Then

            ' GetAdditionalFileList gives the resized file this same name, so the CSS url matches
            ' the written image.
            Dim bgfn As String = outputFilePrefix & IO.Path.GetFileName(BackgroundImage.FileName)
            s.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(bgfn, MyBase.BackgroundColor, New LayoutPadding(0), BackgroundImageOptions))
        ElseIf GradientEnable Then

            Dim lg As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor, GradientLastColor.ToSystemColor, _
                                                                    GradientMode)

            s.Append(MakeCSSBackgroundStyle(lg))

        Else
            s.Append(MakeCSSBackgroundStyle(MyBase.BackgroundColor))
        End If

        s.AppendLine(" padding: 0px;") 'for now we are setting this to zero 

        s.AppendLine(String.Format(" color: {0};", MyBase.ForegroundColor.ToHTMLHex))

        s.AppendLine(String.Format(" position: relative;"))

        s.AppendLine(String.Format(" display: table;"))

        s.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(MyBase.Width)))
        s.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(MyBase.Height)))

        ' A zero BorderSize emits no border rules at all.
        If BorderSize <> 0 Then

            s.Append(MakeCSSBorderBoxSizing())
            Dim lp As New LayoutPadding(BorderSize)
            Dim clp As LayoutPadding = cc.ConvertPadding(lp)


            ' When the converted padding's All is -1, each side is written with its own width; any
            ' other value becomes one shorthand border width.
            Dim x As Integer = clp.All
            If x = -1 Then
                s.AppendLine(String.Format(" border-left: {0}px solid {1};", clp.Left, BorderColor.ToHTMLHex))
                s.AppendLine(String.Format(" border-right: {0}px solid {1};", clp.Right, BorderColor.ToHTMLHex))
                s.AppendLine(String.Format(" border-top: {0}px solid {1};", clp.Top, BorderColor.ToHTMLHex))
                s.AppendLine(String.Format(" border-bottom: {0}px solid {1};", clp.Bottom, BorderColor.ToHTMLHex))
            Else
                s.AppendLine(String.Format(" border: {0}px solid {1};", x, BorderColor.ToHTMLHex))
            End If

        End If

        ' Per-corner radii replace the single BorderRadius entirely, and all radii are scaled with
        ' ConvertX, the horizontal conversion.
        If EnablePerCornerBorderRadius Then
            s.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(BorderRadiusTopLeft)))
            s.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(BorderRadiusTopRight)))
            s.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(BorderRadiusBottomLeft)))
            s.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(BorderRadiusBottomRight)))

        Else
            If BorderRadius <> 0 Then
                s.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
            End If

        End If

        ' Fully opaque zones get no opacity rule. InvariantCulture keeps the decimal point, so
        ' 0.75 is written as opacity: 0.75; even on a comma-decimal system.
        If Opacity < 1.0 Then
            s.AppendLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
        End If

        s.AppendLine("}")
        s.AppendLine()

        s.AppendLine(String.Format("div#{0} iframe", WebsiteUtil.WebSafeName(Name)))
        s.AppendLine()
        s.AppendLine("{")

        s.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(MyBase.Width)))
        s.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(MyBase.Height)))
        ' Zone Padding is applied to the iframe, not the div, whose own padding is fixed at zero
        ' above.
        s.Append(MakeCSSPaddingStyle(cc.ConvertPadding(Padding)))

        s.AppendLine(String.Format(" display: table-cell;"))

        s.AppendLine("}")
        s.AppendLine()

        Return s.ToString
    End Function
    ''' <summary>
    ''' Fills the embedded website_zone_html.txt template by plain string replacement of its $...$
    ''' placeholders. msg1 receives the loader's message but is not checked.
    ''' </summary>
    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim rc As String = ""
        Dim rfnstr = "website_zone_html.txt"
        Dim msg1 As String = ""

        Dim idstr As String
        rc = EmbeddedResource.GetFile(rfnstr, msg1)

        rc = rc.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(MyBase.Name))
        rc = rc.Replace("$SOURCE$", WebsiteAddress)
        If ScrollingAllowed Then
            rc = rc.Replace("$IFRAME_OPTONS$", "frameborder='0'")
        Else
            rc = rc.Replace("$IFRAME_OPTONS$", "frameborder='0' scrolling='no'")
        End If

        ' Position comes from the base class TopY and LeftX converted to pixels, so a converted
        ' value of 120 becomes 120px.
        rc = rc.Replace("$TOPY$", String.Format("{0}px", cc.ConvertY(MyBase.TopY)))
        rc = rc.Replace("$LEFTX$", String.Format("{0}px", cc.ConvertX(MyBase.LeftX)))
        idstr = ""
        ' The class attribute ends with a space; with no ZoneSetClass the placeholder is replaced
        ' by an empty string.
        If Me.ZoneSetClass <> String.Empty Then
            idstr = String.Format("class='{0}' ", Me.ZoneSetClass)
        End If
        rc = rc.Replace("$ZONESETCLASS$", idstr)

        Return rc
    End Function

    ''' <summary>
    ''' Returns at most one file: the background image resized to the zone's converted size less the
    ''' border on opposite sides. The list is empty when there is no image.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim rc As New List(Of WebFile)
        Dim cbrd As New LayoutPadding(BorderSize)
        Dim ht, wid As Integer
        Dim wf As WebFile

        If BackgroundImage.FileName.Length <> 0 Then

            ' Border widths are subtracted before conversion. For example, with top and bottom of
            ' 5 each and Height 200, ConvertHeight receives 190.
            If cbrd.All <> 0 Then
                ht = cc.ConvertHeight(Height - (cbrd.Top + cbrd.Bottom))
                wid = cc.ConvertWidth(Width - (cbrd.Left + cbrd.Right))
            Else
                ht = cc.ConvertHeight(Height)
                wid = cc.ConvertWidth(Width)
            End If
            Dim bgfn As String = outputFilePrefix & IO.Path.GetFileName(BackgroundImage.FileName)
            ' Arguments go height before width, matching CreateResizableImageWebFile's parameter
            ' order.
            wf = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, bgfn, ht, wid, BackgroundImageOptions.ResizingOption)
            rc.Add(wf)
        End If

        Return rc
    End Function




    ''' <summary>
    ''' Reports the background image path under the name BackgroundImage, or an empty list when none
    ''' is set.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim rc As New List(Of ExternalFileRef)
        If BackgroundImage.FileName.Length <> 0 Then
            Dim efr = New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)

            rc.Add(efr)
        End If

        Return rc
    End Function

    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' Only the BackgroundImage name is handled and any other reference name is ignored, so
        ' this and GetExternalRefs must keep using the same name.
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If
    End Sub


    ''' <summary>
    ''' Rescales the base geometry, then padding, border width and every radius with
    ''' ratio-preserving conversion. Values are overwritten in place, so calling it twice applies
    ''' the conversion twice. Colours, opacity and AutoUpdateMinutes are left as they are.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        Padding = Padding.ConvertCoordinates(cc)
        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)
        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)

    End Sub


    'generate the web site components for this zone
    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        ' The four parts are built independently from the zone's current fields. None of the four
        ' helpers assigns a field of the zone, so their order does not matter.
        Dim wc As New WebsiteComponents
        wc.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wc.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wc.JSComponents = GetJSComponents(websiteType)
        wc.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Return wc
    End Function

    ''' <summary>
    ''' Produces nothing unless auto update is on and AutoUpdateMinutes is positive. Otherwise it
    ''' produces three parts: shared variables, functions from the embedded ticker template, and an
    ''' init call.
    ''' </summary>
    Private Function GetJSComponents(websiteType As WebsiteCreator.WebSiteTypes) As List(Of JSComponent)
        Dim updateTime As String
        Dim zoneName As String = WebsiteUtil.WebSafeName(MyBase.Name)
        Dim rc As New List(Of JSComponent)


        If EnableAutoUpdate = False Then Return rc

        If AutoUpdateMinutes <= 0 Then Return rc

        Dim jsc As New JSCSharedVars
        ' Variable names are prefixed with the safe zone name, so several website zones on one
        ' page keep separate counters. For a safe name news and 30 minutes this yields
        ' news_minute_ticker = 0 and news_update_minutes = 30.
        jsc.AddVar(String.Format("{0}_minute_ticker", zoneName), "0")

        updateTime = AutoUpdateMinutes.ToString

        jsc.AddVar(String.Format("{0}_update_minutes", zoneName), updateTime)

        rc.Add(jsc)

        ''--load the java code from a file

        Dim fn As String = "website_ticker_js.txt"
        Dim jsf As New JSCFunctions
        Dim filestr As String
        Dim errmsg As String = ""
        filestr = EmbeddedResource.GetFile(fn, errmsg)

        ' $WPC_NAME$ is filled with the same zoneName used for the variables and the init call, so
        ' all script names share one prefix.
        filestr = filestr.Replace("$WPC_NAME$", zoneName)
        jsf.AppendCode(filestr)
        rc.Add(jsf)

        Dim jci As New JSCInitCode
        Dim codestr As String = ""

        ' Startup calls <zone>_reloadIframe once, followed by a CRLF.
        codestr = String.Format(" {0}_reloadIframe();{1}", zoneName, vbCrLf)

        jci.SetCode(codestr)
        rc.Add(jci)

        Return rc
    End Function
End Class
