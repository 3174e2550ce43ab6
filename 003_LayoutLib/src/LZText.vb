' Converts a text zone into the pieces of a generated web page: an HTML fragment from an embedded
' template, a CSS block, optional dynamic-data script and a resized background image file.
' CreateWebsiteComponents is the entry point and calls the private generators with the same
' coordinate converter, so sizes in the markup, styles and image agree. IgnoreTextOpacity picks
' both the template and the CSS selectors, so the two must stay in step. Dynamic-data bindings
' live in DynamicDataProperties, and the script generator reads them at build time.
Imports System.Drawing
Imports System.Text

''' <summary>
''' A layout zone holding styled text, which also reports its background image as an external file
''' and accepts dynamic-data bindings.
''' </summary>
Public Class LZText
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator
    Implements IDynamicData

    ''' <summary>
    ''' Raw text; GeneratedHTML makes it HTML-safe before putting it in the template.
    ''' </summary>
    Public Text As String = ""
    Public TextPadding As LayoutPadding = New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As LayoutTextProperties = New LayoutTextProperties()
    ''' <summary>
    ''' A non-empty FileName takes precedence over both the gradient and the plain background
    ''' colour.
    ''' </summary>
    Public BackgroundImage As LayoutImage = New LayoutImage()
    Public BackgroundImageOptions As LayoutImageOptions = New LayoutImageOptions()
    Public BackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(Color.Black)
    Public TextOpacity As Double = 1
    ''' <summary>
    ''' When False, the zone renders as two stacked divs, an outer one with id Name plus "1" and an
    ''' inner one with id Name, so that TextOpacity can differ from the box Opacity.
    ''' </summary>
    Public IgnoreTextOpacity As Boolean = True
    Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False
    ''' <summary>
    ''' When True the four per-corner radii are used and BorderRadius is ignored.
    ''' </summary>
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0
    ''' <summary>
    ''' Appended verbatim inside the paragraph rule, so it must already be valid CSS declarations.
    ''' </summary>
    Public CustomStyles As String = ""
    ''' <summary>
    ''' Also writes the font declarations onto the outer div, not only onto the paragraph.
    ''' </summary>
    Public IncludeFontStylesInDiv As Boolean = False

    'Start Dynamic Data Items
    Public DynamicDataProperties As New List(Of DynamicDataProperty)
    'End Dynamic Data Items

#Region "Private Methods"
    ''' <summary>
    ''' Builds the CSS text: one rule for the outer box, an optional inner rule when text opacity is
    ''' separate, one for the paragraph and, in edit mode, one for the textarea. Every size is
    ''' passed through cc so it matches the pixel coordinates written into the HTML.
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer,
                                     ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim sb As New StringBuilder("")

        sb.AppendLine()
        ' The box rule targets the outer div, whose id is Name alone or Name plus "1", matching
        ' the template GeneratedHTML picks under the same flag.
        If Me.IgnoreTextOpacity Then
            sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        Else
            sb.AppendLine(String.Format("div#{0}1", WebsiteUtil.WebSafeName(Name)))
        End If
        sb.AppendLine("{")
        ' Background precedence is image first, then gradient, then solid colour.
        If BackgroundImage.FileName.Length <> 0 Then
            ' The image URL uses only the file name after the prefix, the same output name
            ' GetAdditionalFileList gives the resized copy.
            Dim backgroundImagePath = outputFilePrefix & System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            sb.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(backgroundImagePath, Me.BackgroundColor, New LayoutPadding(0), Me.BackgroundImageOptions))
        Else
            If Me.GradientEnable Then
                Dim gradient As LayoutGradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor(),
                                                                                     Me.GradientLastColor.ToSystemColor(), Me.GradientMode)
                sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(gradient))
            Else
                sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
            End If
        End If
        sb.AppendLine(" padding: 0px;")
        sb.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex()))
        sb.AppendLine(" position: relative;")
        sb.AppendLine(" display: table;")
        ' Width and height include the border because border-box sizing is added whenever a border
        ' is drawn.
        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height)))
        If BorderSize <> 0 Then
            sb.Append(WebsiteUtil.MakeCSSBorderBoxSizing)
            Dim padding As LayoutPadding
            padding = cc.ConvertPadding(New LayoutPadding(BorderSize))
            ' A converted padding whose All is -1 gets one border declaration per side; otherwise
            ' a single shorthand uses the common value.
            Select Case padding.All
                Case -1
                    sb.AppendLine(String.Format(" border-left: {0}px solid {1};", padding.Left, Me.BorderColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(" border-right: {0}px solid {1};", padding.Right, Me.BorderColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(" border-top: {0}px solid {1};", padding.Top, Me.BorderColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", padding.Bottom, Me.BorderColor.ToHTMLHex()))
                Case Else
                    sb.AppendLine(String.Format(" border: {0}px solid {1};", padding.All, Me.BorderColor.ToHTMLHex()))
            End Select
        End If
        If Me.EnablePerCornerBorderRadius Then
            ' All four corner radii are scaled with ConvertX, so they follow horizontal scaling
            ' only.
            sb.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopLeft)))
            sb.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopRight)))
            sb.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomLeft)))
            sb.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomRight)))
        Else
            If Me.BorderRadius <> 0 Then
                sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(Me.BorderRadius)))
            End If
        End If
        If Me.Opacity < 1 Then
            ' The invariant culture keeps the decimal point as "." (0.5, not 0,5) whatever the
            ' machine locale; a value of 1 or more writes no opacity at all.
            sb.AppendLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.Opacity))
        End If
        If Me.IncludeFontStylesInDiv Then
            sb.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(Me.TextProperties.FontFamily)))
            sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(Me.TextProperties.FontSize)))
            sb.AppendLine(String.Format(" font-weight: {0};", Me.TextProperties.FontWeight))
            sb.AppendLine(String.Format(" font-style: {0};", Me.TextProperties.FontStyle))
        End If
        sb.AppendLine("}")
        sb.AppendLine()
        ' The inner div is absolutely placed inside the border: with TopY 10, Height 50 and
        ' BorderSize 2, top is converted from 12 and height from 46.
        If Me.IgnoreTextOpacity = False Then
            'Deal with opacity in a difference way with text.
            sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
            sb.AppendLine("{")
            sb.AppendLine(" padding: 0px;")
            sb.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex()))
            sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width - 2 * Me.BorderSize)))
            sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height - 2 * Me.BorderSize)))
            sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(Me.TopY + Me.BorderSize)))
            sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(Me.LeftX + Me.BorderSize)))
            sb.AppendLine(String.Format(" position: absolute;"))
            sb.AppendLine(String.Format(" display: table;"))
            If Me.TextOpacity < 1 Then
                sb.AppendLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.TextOpacity))
            End If
            sb.AppendLine("}")
            sb.AppendLine()
        End If
        ' The paragraph is a table cell inside the display:table div, which lets it be aligned
        ' vertically.
        sb.AppendLine(String.Format("div#{0} p", WebsiteUtil.WebSafeName(Name)))
        sb.AppendLine()
        sb.AppendLine("{")
        ' Text padding is converted separately from the border, so the two add up inside the box.
        sb.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(Me.TextPadding)))
        sb.AppendLine(" display: table-cell;")
        sb.AppendLine(String.Format(" text-align: {0};", Me.TextProperties.AlignHoriz.ToString()))
        ' With the UseDisplayTable bit set, vertical alignment is faked: middle sets line-height
        ' to the inner height, and bottom pushes the text down with a top margin. With identity
        ' conversion, Height 60, BorderSize 5 and FontSize 20 give margin-top 50 - 20 = 30px. A
        ' top alignment writes nothing.
        If (boptsMask And BigOptions.UseDisplayTable) <> 0 Then
            If Me.TextProperties.AlignVert <> LayoutTextProperties.VerticalAlignments.top Then
                If Me.TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.middle Then
                    sb.AppendLine(String.Format(" line-height: {0}px;", cc.ConvertHeight(Me.Height - 2 * BorderSize)))
                ElseIf Me.TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.bottom Then
                    sb.AppendLine(String.Format(" margin-top: {0}px;", cc.ConvertHeight(Me.Height - 2 * BorderSize) -
                                                                       cc.ConvertHeight(Me.TextProperties.FontSize)))
                End If
            End If
        Else
            ' Without the bit, the enum name is written directly as the CSS value.
            sb.AppendLine(String.Format(" vertical-align: {0};", Me.TextProperties.AlignVert.ToString()))
        End If
        sb.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(Me.TextProperties.FontFamily)))
        sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(Me.TextProperties.FontSize)))
        sb.AppendLine(String.Format(" font-weight: {0};", Me.TextProperties.FontWeight))
        sb.AppendLine(String.Format(" font-style: {0};", Me.TextProperties.FontStyle))
        ' pre-wrap keeps the line breaks and runs of spaces typed into Text.
        sb.AppendLine(String.Format(" white-space: pre-wrap;"))
        If Me.CustomStyles <> String.Empty Then
            sb.Append(Me.CustomStyles)
        End If
        sb.AppendLine("}")


        sb.AppendLine()
        ' The textarea rule copies the paragraph's font and alignment so editing looks like the
        ' final text, but uses the full zone width and a thin border in the text colour.
        If EditMode Then
            sb.AppendLine(String.Format("div#{0} textarea", WebsiteUtil.WebSafeName(Name)))
            sb.AppendLine()
            sb.AppendLine("{")
            sb.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(Me.TextPadding)))
            sb.AppendLine(" display: table-cell;")
            sb.AppendLine(String.Format(" text-align: {0};", Me.TextProperties.AlignHoriz.ToString()))
            sb.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(Me.TextProperties.FontFamily)))
            sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(Me.TextProperties.FontSize)))
            sb.AppendLine(String.Format(" font-weight: {0};", Me.TextProperties.FontWeight))
            sb.AppendLine(String.Format(" font-style: {0};", Me.TextProperties.FontStyle))
            sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
            sb.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex()))
            sb.AppendLine(String.Format(" background: {0};", "transparent"))
            sb.AppendLine(String.Format(" border-style: {0};", "none"))
            sb.AppendLine(String.Format(" border: 1px solid {0};", Me.ForegroundColor.ToHTMLHex()))
            sb.AppendLine("}")
            sb.AppendLine()
        End If
        Return (sb.ToString())
    End Function

    ''' <summary>
    ''' Loads the embedded HTML template and fills in its placeholders. The edit and view branches
    ''' differ only in the template file name, and the opacity variant is chosen when
    ''' IgnoreTextOpacity is False.
    ''' </summary>
    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer,
                                   ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim fileName As String = ""
        Dim html As String = ""
        Dim resourceMessage As String
        If EditMode Then
            fileName = "text_block_editable_html.txt"
            If Me.IgnoreTextOpacity = False Then
                fileName = "text_block_with_opacity_editable_html.txt"
            End If
            resourceMessage = ""
            ' resourceMessage receives any message from GetFile but is not read afterwards.
            html = LayoutLib.EmbeddedResource.GetFile(fileName, resourceMessage)
            html = html.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Me.Name))
            html = html.Replace("$TEXT$", ToolBox.MakeHTMLSafeText(Me.Text))
        Else
            fileName = "text_block_html.txt"
            If Me.IgnoreTextOpacity = False Then
                fileName = "text_block_with_opacity_html.txt"
            End If
            resourceMessage = ""
            html = LayoutLib.EmbeddedResource.GetFile(fileName, resourceMessage)
            html = html.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Me.Name))
            html = html.Replace("$TEXT$", ToolBox.MakeHTMLSafeText(Me.Text))
        End If
        ' Position is applied after the branch so both template kinds share it; the values go
        ' through ConvertY and ConvertX like the CSS sizes.
        html = html.Replace("$TOPY$", String.Format("{0}px", cc.ConvertY(Me.TopY)))
        html = html.Replace("$LEFTX$", String.Format("{0}px", cc.ConvertX(Me.LeftX)))
        Dim zonesetclass = ""
        ' An empty ZoneSetClass removes the placeholder entirely, so the tag carries no class
        ' attribute.
        If Me.ZoneSetClass <> String.Empty Then
            zonesetclass = String.Format("class='{0}' ", Me.ZoneSetClass)
        End If
        html = html.Replace("$ZONESETCLASS$", zonesetclass)
        Return (html)
    End Function


    ''' <summary>
    ''' Returns the background image as a resizable web file, or an empty list when there is none.
    ''' When a border exists, the target size is the inner area. Height 100 with BorderSize 5
    ''' converts 100 - 10 = 90. Note that height is passed before width.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim padding As LayoutPadding
        padding = New LayoutPadding(BorderSize)
        Dim webfilelist As List(Of WebFile) = New List(Of WebFile)
        If BackgroundImage.FileName.Length <> 0 Then
            'Add in background image as web file.
            Dim targetheight As Integer, targetwidth As Integer
            If padding.All <> 0 Then
                targetheight = cc.ConvertHeight(Me.Height - (padding.Top + padding.Bottom))
                targetwidth = cc.ConvertWidth(Width - (padding.Left + padding.Right))
            Else
                targetheight = cc.ConvertHeight(Me.Height)
                targetwidth = cc.ConvertWidth(Width)
            End If
            ' This output name must match the path written into the CSS background by
            ' GeneratedStyles.
            Dim outputfilename = outputFilePrefix & System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            Dim webfile As WebFile = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, outputfilename,
                                                                         targetheight, targetwidth, Me.BackgroundImageOptions.ResizingOption)
            webfilelist.Add(webfile)
        End If
        Return (webfilelist)
    End Function
#End Region

#Region "IExternalReferences Interface Implementation"
    ''' <summary>
    ''' Reports the background image under the key "BackgroundImage" so callers can collect or
    ''' relocate the file; with no image the list is empty.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim refs As New List(Of ExternalFileRef)
        If BackgroundImage.FileName.Length <> 0 Then
            Dim efr As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            refs.Add(efr)
        End If
        Return (refs)
    End Function

    ''' <summary>
    ''' Reverse of GetExternalRefs: only the "BackgroundImage" key is recognised, and any other name
    ''' is ignored.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If
    End Sub
#End Region

#Region "Subs"
    ''' <summary>
    ''' Rescales the zone in place. The base class handles position and size first, then padding,
    ''' font metrics, border width and every radius are scaled. ConvertMaintainRatio is applied to
    ''' the radii and the border so they keep one proportion.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        Me.TextPadding = TextPadding.ConvertCoordinates(cc)
        Me.TextProperties = TextProperties.ConvertCoordinates(cc)
        Me.BorderRadius = cc.ConvertMaintainRatio(Me.BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(Me.BorderSize)
        BorderRadiusTopLeft = cc.ConvertMaintainRatio(Me.BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(Me.BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(Me.BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(Me.BorderRadiusBottomRight)
    End Sub

    ''' <summary>
    ''' Entry point for page generation. HTML, styles and extra files all receive the same
    ''' arguments, and the script component is added only when some binding produced code.
    ''' </summary>
    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wsc As New WebsiteComponents
        wsc.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wsc.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wsc.JSComponents = New List(Of JSComponent)
        Dim t As JSCDynamicData = GetDynamicDataJSComponent()
        If Not IsNothing(t) Then wsc.JSComponents.Add(t)
        wsc.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Return (wsc)
    End Function

    ''' <summary>
    ''' Builds the id of the zone's input element by prefixing "i" to the web-safe zone name.
    ''' </summary>
    Public Shared Function GetInputTagName(ByVal NameOfZone As String) As String
        Dim wsname = WebsiteUtil.WebSafeName(NameOfZone)
        Return (String.Format("i{0}", wsname))
    End Function
#End Region

#Region "IDynamicData Interface Implementation"
    ''' <summary>
    ''' The properties this zone can bind, each paired with its data type; AddDynamicDataProperty
    ''' takes the type from this list.
    ''' </summary>
    Public Shared Function GetSupportedDynamicDataProperties()
        Return (New List(Of DynamicDataProperty) From {
                    New DynamicDataProperty("text", "text"), New DynamicDataProperty("foreground", "color"), New DynamicDataProperty("background", "color")})
    End Function

    ''' <summary>
    ''' If a binding for the property already exists, its data name and enabled flag are updated in
    ''' place, so each property is held at most once. Otherwise a new binding is added only when the
    ''' property is supported, and any other name is silently ignored.
    ''' </summary>
    Public Sub AddDynamicDataProperty(PropertyName As String, DataName As String, Enabled As Boolean) Implements IDynamicData.AddDynamicDataProperty
        For Each p As DynamicDataProperty In DynamicDataProperties
            If p.PropertyName = PropertyName Then
                p.DataName = DataName
                p.Enabled = Enabled
                Return
            End If
        Next
        Dim allp As List(Of DynamicDataProperty) = GetSupportedDynamicDataProperties()
        For Each p As DynamicDataProperty In allp
            If p.PropertyName = PropertyName Then
                DynamicDataProperties.Add(New DynamicDataProperty(PropertyName, p.Type, DataName, Enabled))
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the zone's own list, so changes made by the caller affect the zone.
    ''' </summary>
    Public Function GetDynamicDataProperties() As List(Of DynamicDataProperty) Implements IDynamicData.GetDynamicDataProperties
        Return (DynamicDataProperties)
    End Function

    Public Sub RemoveAllDynamicDataProperties() Implements IDynamicData.RemoveAllDynamicDataProperties
        DynamicDataProperties.Clear()
    End Sub

    ''' <summary>
    ''' Removes the first binding with that name; the loop exits as soon as it removes it, before
    ''' enumeration continues.
    ''' </summary>
    Public Sub RemoveDynamicDataProperty(PropertyName As String) Implements IDynamicData.RemoveDynamicDataProperty
        For Each p As DynamicDataProperty In DynamicDataProperties
            If p.PropertyName = PropertyName Then
                DynamicDataProperties.Remove(p)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds jQuery statements that copy values from a data object into the zone. Only enabled
    ''' "text" bindings produce code: each sets the text of the element with id "p" plus the
    ''' web-safe name from data[DataName]. With no code produced, Nothing is returned, and
    ''' CreateWebsiteComponents then adds no script.
    ''' </summary>
    Private Function GetDynamicDataJSComponent() As JSCDynamicData
        Dim sb As New StringBuilder
        For Each p As DynamicDataProperty In DynamicDataProperties
            If p.Enabled Then
                Select Case p.PropertyName
                    Case "text"
                        sb.AppendLine(String.Format("$('#p{0}').text(data['{1}']);", WebsiteUtil.WebSafeName(Name), p.DataName))
                End Select
            End If
        Next
        If sb.Length > 0 Then
            Dim JSC As New JSCDynamicData
            JSC.SetCode(sb.ToString())
            Return (JSC)
        Else
            Return (Nothing)
        End If
    End Function
#End Region

End Class
