' Builds a text-and-image overlay shown on top of video. The main page gets only a positioned
' container with a very high z-index. The overlay itself is a separate standalone HTML page with
' its own styles, text and background, written as an extra output file and loaded by script.
' CreateWebsiteComponents builds that page's file name once and passes it both to the script,
' which loads it, and to the file list, which writes it, so the two always agree. The background
' image is copied as-is or resized to the zone size minus the border, depending on ResizeToFit.
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Text


Public Class LZVideoOverlay
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator


    ''' <summary>
    ''' Inserted into the overlay page as-is, with no escaping.
    ''' </summary>
    Public Text As String = ""
    Public TextPadding As New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As New LayoutTextProperties
    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions
    Public BackgroundImagePadding As New LayoutPadding(0)
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    ''' <summary>
    ''' When true, the background image is resized to the border-reduced zone size; when false, it
    ''' is copied unchanged.
    ''' </summary>
    Public ResizeToFit As Boolean = True

    ''' <summary>
    ''' Styles the object element inside the zone's div, which hosts the overlay page on the main
    ''' page. The large z-index keeps it above the video.
    ''' </summary>
    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim sb As New StringBuilder("")
        sb.AppendLine()
        sb.AppendLine(String.Format("div#{0} object", WebsiteUtil.WebSafeName(Name)))
        sb.AppendLine("{")
        sb.AppendLine(" padding: 0px;")
        sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))
        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        sb.AppendLine(String.Format(" position: absolute;"))
        sb.AppendLine(String.Format(" z-index:9999;"))
        sb.AppendLine("}")
        Return sb.ToString
    End Function


    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim HTMLFileName As String = "mp700_overlay_html.txt"
        Dim ef As String = ""
        Dim outputString As String = EmbeddedResource.GetFile(HTMLFileName, ef)
        outputString = outputString.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))

        Return outputString
    End Function
    ''' <summary>
    ''' Returns the background image file, if one is set, followed by the generated overlay page.
    ''' The page is always included, even when there is no image.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal overlayFileName As String) As List(Of WebFile)
        Dim emptyPad As New LayoutPadding(BorderSize)
        Dim rv As New List(Of WebFile)
        If (BackgroundImage.FileName.Length <> 0) Then

            Dim iheight As Integer
            Dim iwidth As Integer
            ' The border is taken off the image size. For example, width 200 with BorderSize 5
            ' converts 190, so the image fits inside the border-colored edge.
            If (emptyPad.All <> 0) Then
                iheight = cc.ConvertHeight(Height - (emptyPad.Top + emptyPad.Bottom))
                iwidth = cc.ConvertWidth(Width - (emptyPad.Left + emptyPad.Right))
            Else
                iheight = cc.ConvertHeight(Height)
                iwidth = cc.ConvertWidth(Width)
            End If

            Dim outputFileName As String = outputFilePrefix & IO.Path.GetFileName(BackgroundImage.FileName)

            If (ResizeToFit) Then
                Dim wf = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, outputFileName, iheight, iwidth, BackgroundImageOptions.ResizingOption)
                rv.Add(wf)
            Else
                Dim wf = WebFile.CreateWebFile(BackgroundImage.FileName, outputFileName)
                rv.Add(wf)
            End If

        End If
        ' The overlay page is generated as string content, not copied from disk, and is saved
        ' under the file name the script will load.
        Dim ZoneHTML As String = GeneratedOverlayInternalHTML(cc, outputFilePrefix)
        Dim overlayWf = WebFile.CreateStringDataWebFile(overlayFileName, ZoneHTML)
        rv.Add(overlayWf)

        Return rv
    End Function


    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim rv As New List(Of ExternalFileRef)
        If (BackgroundImage.FileName.Length <> 0) Then
            Dim efr As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            rv.Add(efr)
        End If

        Return rv
    End Function

    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If (efr.Name = "BackgroundImage") Then
            BackgroundImage.FileName = efr.FileName
        End If

    End Sub

    ''' <summary>
    ''' Builds the styles used inside the overlay page: the container div with background, border,
    ''' radius and opacity, and the text paragraph inside it.
    ''' </summary>
    Private Function GeneratedOverlayInternalStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim sb As New StringBuilder("")
        Dim EmptyPad As New LayoutPadding(BorderSize)

        sb.AppendLine()
        sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        sb.AppendLine("{")


        If (BackgroundImage.FileName.Length <> 0) Then

            Dim outputFileName As String = outputFilePrefix & IO.Path.GetFileName(BackgroundImage.FileName)
            sb.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(outputFileName, Me.BackgroundColor, New LayoutPadding(0), BackgroundImageOptions))
        Else
            sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
        End If

        ' The border is drawn in the background color, so it looks like an inner margin rather
        ' than a visible frame.
        Dim EmptyPadC As LayoutPadding = cc.ConvertPadding(EmptyPad)
        sb.AppendLine(" padding: 0px;")
        sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))
        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        sb.AppendLine(String.Format(" display: table;"))

        ' An All value of 0 means no border, and -1 means the sides differ and each side is
        ' written separately; any other value is one uniform border width.
        Select Case EmptyPadC.All
            Case 0
            Case -1 'unique paddings

                sb.AppendLine(String.Format(" border-left: {0}px solid {1};", EmptyPadC.Left, Me.BackgroundColor.ToHTMLHex()))
                sb.AppendLine(String.Format(" border-right: {0}px solid {1};", EmptyPadC.Right, Me.BackgroundColor.ToHTMLHex()))
                sb.AppendLine(String.Format(" border-top: {0}px solid {1};", EmptyPadC.Top, Me.BackgroundColor.ToHTMLHex()))
                sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", EmptyPadC.Bottom, Me.BackgroundColor.ToHTMLHex()))

            Case Else
                sb.AppendLine(String.Format(" border: {0}px solid {1};", EmptyPadC.All, Me.BackgroundColor.ToHTMLHex()))
        End Select

        If (BorderRadius <> 0) Then
            ' The radius is scaled with the horizontal conversion.
            sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
        End If

        ' Opacity is written only when below 1. Invariant culture keeps 0.5 from becoming "0,5"
        ' under cultures that use a decimal comma.
        If (Opacity < 1.0) Then
            sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
        End If

        sb.AppendLine("}")
        sb.AppendLine()

        ' Making the paragraph a table cell inside the table-displayed div lets vertical-align
        ' center or bottom-align the text.
        sb.AppendLine(String.Format("div#{0} p", WebsiteUtil.WebSafeName(Name)))
        sb.AppendLine()
        sb.AppendLine("{")
        sb.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(TextPadding)))

        sb.AppendLine(" display: table-cell;")
        sb.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString()))
        sb.AppendLine(String.Format(" vertical-align: {0};", TextProperties.AlignVert.ToString()))
        sb.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(TextProperties.FontFamily)))
        sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight((TextProperties.FontSize))))
        sb.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
        sb.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))
        sb.AppendLine("}")
        sb.AppendLine()

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Assembles a complete page: the zone markup with its text, inserted into the base page
    ''' template together with the body reset and the zone styles.
    ''' </summary>
    Private Function GeneratedOverlayInternalHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String

        Dim HTMLFileName As String = "overlay_text_html.txt"
        Dim ef As String = ""
        Dim outputString As String = EmbeddedResource.GetFile(HTMLFileName, ef)
        outputString = outputString.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
        outputString = outputString.Replace("$TEXT$", Text)

        Dim sb As New StringBuilder
        ' Hides scrollbars and removes default margins so the page fills its frame exactly.
        sb.AppendLine("body")
        sb.AppendLine("{")
        sb.AppendLine(" overflow: hidden;")
        sb.AppendLine(" margin:0px;")
        sb.AppendLine(" padding:0px;")
        sb.AppendLine("}")


        sb.Append(GeneratedOverlayInternalStyles(cc, outputFilePrefix))
        Dim OverlayHTMLfile As String = "base_html.txt"
        ef = ""
        Dim overlayHTML As String = EmbeddedResource.GetFile(OverlayHTMLfile, ef)

        ' The "Overlay" suffix keeps the page's name placeholder distinct from the zone's own
        ' name.
        overlayHTML = overlayHTML.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name) & "Overlay")
        overlayHTML = overlayHTML.Replace("$MYTITLE$", "Video Overlay")
        overlayHTML = overlayHTML.Replace("$INSERTED_STYLES$", sb.ToString())
        overlayHTML = overlayHTML.Replace("$INSERTED_JAVASCRIPT$", "")
        overlayHTML = overlayHTML.Replace("$BODY_ATTRIBUTES$", "")
        overlayHTML = overlayHTML.Replace("$LEFTMARGIN$", 0)
        overlayHTML = overlayHTML.Replace("$TOPMARGIN$", 0)

        ' The zone markup is substituted last, so a placeholder-like sequence inside Text is not
        ' replaced by the earlier calls.
        overlayHTML = overlayHTML.Replace("$INSERTED_ZONES$", outputString)
        Return overlayHTML
    End Function

    ''' <summary>
    ''' Returns the overlay script, with the page file name and zone name filled in, followed by
    ''' init code that calls the function that template defines for this zone.
    ''' </summary>
    Private Function GetJSComponents(ByVal cc As CoordConvert, _
                                     ByVal overlayFileName As String) As List(Of JSComponent)

        Dim arr As New List(Of JSComponent)
        Dim safeName = WebsiteUtil.WebSafeName(Name)
        Dim jf As JSCFunctions = New JSCFunctions()
        Dim FileToLoad As String = "mp700_overlay_js.txt"
        Dim ef As String = ""
        Dim str = EmbeddedResource.GetFile(FileToLoad, ef)
        str = str.Replace("$OVERLAY_HTML_FILE$", overlayFileName)
        str = str.Replace("$WPC_NAME$", safeName)
        ' The plugin opacity placeholder is always filled with 0.
        str = str.Replace("$PLUGIN_OPACITY$", "0")
        jf.AppendCode(str)
        arr.Add(jf)

        Dim initz As New JSCInitCode
        Dim code1 As String = ""
        ' For example, a safe name "Overlay1" gives the init call playHtmlTag_Overlay1().
        code1 = String.Format("playHtmlTag_{0}();{1}", safeName, vbCrLf)
        initz.SetCode(code1)
        arr.Add(initz)

        Return arr
    End Function

    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, _
      ByVal boptsMask As Integer, ByVal cc As CoordConvert, _
      ByVal outputFilePrefix As String, _
      ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

        Dim wsComponents As New WebsiteComponents
        wsComponents.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wsComponents.styles = GeneratedStyles(cc, outputFilePrefix)

        ' For example, prefix "p1_" with safe name "Overlay1" gives "p1_olOverlay1.html".
        Dim OverlayFileName As String = outputFilePrefix & "ol" & WebsiteUtil.WebSafeName(Name) & ".html"
        ' Preview builds get no script, but the overlay page and image are still written through
        ' AdditionalFiles below.
        If (websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW) Then
            Dim components As List(Of JSComponent)
            components = GetJSComponents(cc, OverlayFileName)
            wsComponents.JSComponents = components
        End If

        wsComponents.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix, OverlayFileName)
        Return wsComponents
    End Function

    ''' <summary>
    ''' Also rescales the text padding and text properties, such as font size, along with the
    ''' ratio-preserving border values.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        TextPadding = TextPadding.ConvertCoordinates(cc)
        TextProperties = TextProperties.ConvertCoordinates(cc)
        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)
    End Sub
End Class
