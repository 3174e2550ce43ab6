' Exports a link zone as an absolutely positioned div holding an anchor. GeneratedHTML fills an
' embedded template with the name, the escaped text and Href, and GeneratedStyles writes the CSS
' for the same names. GetAdditionalFileList publishes the background image under the remote path
' that the CSS references. When IgnoreTextOpacity is False, the styles describe two boxes. The
' background box gets a selector ending in "1", and an inset box under the plain name carries
' TextOpacity. This matters because CSS opacity on one element also fades everything inside it.
' AdjustCoordinates rescales the border, radii, padding and text properties that the CSS later
' converts again.
Imports System.Drawing
Imports System.Text

''' <summary>
''' This Layout Zone supports an HTML/CSS Exporter
''' </summary>
Public Class LZLink : Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator


    ''' <summary>
    ''' Empty text is exported as a non-breaking space. Any other text is passed through
    ''' ToolBox.MakeHTMLSafeText before insertion.
    ''' </summary>
    Public Text As String = ""
    ''' <summary>
    ''' Converted and written as the padding of the anchor and of the edit-mode textarea, not of the
    ''' outer box.
    ''' </summary>
    Public TextPadding As LayoutPadding = New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As LayoutTextProperties = New LayoutTextProperties

    Public BackgroundImage As LayoutImage = New LayoutImage()
    Public BackgroundImageOptions As LayoutImageOptions = New LayoutImageOptions
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(Color.Black)
    Public TextOpacity As Double = 1.0


    ''' <summary>
    ''' False splits the zone into two styled boxes so that Opacity and TextOpacity are applied
    ''' separately. True writes a single box, and TextOpacity is then not emitted.
    ''' </summary>
    Public IgnoreTextOpacity As Boolean = True

    Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False

    ''' <summary>
    ''' Appended verbatim inside the anchor rule after the generated declarations, so its settings
    ''' come later in that rule.
    ''' </summary>
    Public CustomStyles As String = ""
    ''' <summary>
    ''' Inserted into the template as given, with no escaping.
    ''' </summary>
    Public Href As String = "#"

    ''' <summary>
    ''' The hover color rule is written only when this is True and HoverColor differs from
    ''' ForegroundColor.
    ''' </summary>
    Public EnableHoverColor As Boolean = False
    Public HoverColor As LayoutColor = New LayoutColor(Color.Black)
    Public HoverBackgroundColor As LayoutColor = New LayoutColor(Color.Black)

    ''' <summary>
    ''' When True, the four corner radii are written and BorderRadius is ignored.
    ''' </summary>
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0

#Region "HTML/CSS Export"

    ''' <summary>
    ''' generates html text for website
    ''' </summary>
    Private Function GeneratedHTML(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As String
        Dim fullText As String = ""
        Dim err = ""
        Dim content As String
        Dim fileName As String

        ' Substitutes $WPC_NAME$, $TEXT$ and $HREF$ in the embedded template. The WebSafeName of
        ' Name must match the selectors that GeneratedStyles writes.
        fileName = "link_simple_html.txt"
        content = EmbeddedResource.GetFile(fileName, err)

        fullText = content.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Me.Name))

        If Text = String.Empty Then
            fullText = fullText.Replace("$TEXT$", "&nbsp;")
        Else
            fullText = fullText.Replace("$TEXT$", ToolBox.MakeHTMLSafeText(Me.Text))
        End If
        fullText = fullText.Replace("$HREF$", Me.Href)

        Return fullText
    End Function

    ''' <summary>
    ''' generates CSS for website
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As String
        ' Writes up to six rules in order: outer box, optional inset text box, anchor, anchor
        ' hover/focus/active, optional hover color, and optional edit-mode textarea.
        Dim remotePath As String
        Dim bStyle As New StringBuilder("")

        bStyle.AppendLine()   ' to drop the first line for now
        ' With IgnoreTextOpacity False, the background box takes the name plus "1". That leaves
        ' the plain name free for the inset box written further down.
        If Not Me.IgnoreTextOpacity Then
            'add "1" to name for second object
            ' this is 2nd object for the HREF
            bStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Me.Name)}1")
        Else
            bStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Me.Name)}")
        End If
        bStyle.AppendLine("{")


        ' The background choice is ordered image, gradient, plain color, so a set image hides an
        ' enabled gradient.
        If BackgroundImage.FileName.Length Then
            'when background image is defined, the gradient is ignored by design decision
            remotePath = outputFilePrefix & System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            Dim pad As New LayoutPadding(0)
            bStyle.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(remotePath, Me.BackgroundColor, pad, BackgroundImageOptions))

        ElseIf Me.GradientEnable Then
            'there is a gradient defined for background
            Dim grad As LayoutGradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor(), Me.GradientLastColor.ToSystemColor(), Me.GradientMode)
            ' the BackgroundColor is already the gradient base color
            bStyle.Append(WebsiteUtil.MakeCSSBackgroundStyle(grad))

        Else
            'regular backgroundcolor
            bStyle.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))

        End If

        'make padding 0 per requirement and use ignore-border-size
        bStyle.AppendLine($" padding: 0px;")   'this is the outer div border and the text is the inner div
        bStyle.AppendLine($" color: {ForegroundColor.ToHTMLHex()};")
        bStyle.AppendLine($" top: {cc.ConvertY(Me.TopY)}px;")
        bStyle.AppendLine($" left: {cc.ConvertX(Me.LeftX)}px;")
        bStyle.AppendLine(" position: absolute;")
        ' display: table on the box lets the anchor, styled as a table-cell, use vertical-align in
        ' the conventional branch.
        bStyle.AppendLine(" display: table;")
        bStyle.AppendLine($" width: {cc.ConvertWidth(Me.Width)}px;")
        bStyle.AppendLine($" height: {cc.ConvertHeight(Me.Height)}px;")

        ' border-box keeps the border within the converted width and height.
        If Me.BorderSize Then

            bStyle.AppendLine($" box-sizing: border-box;")
            bStyle.AppendLine($" -moz-box-sizing: border-box;")

            Dim bdPadding As New LayoutPadding(BorderSize)
            Dim bdPrintPad As LayoutPadding = cc.ConvertPadding(bdPadding)
            'special logic to handle case of all four pads the same dimension.
            Dim pallpad As Integer = bdPrintPad.All

            ' A -1 from All is handled as unequal edges, and each side is written separately. Any
            ' other value is the shared width used in the shorthand.
            If pallpad = -1 Then
                ' we have to write out each edge individually
                bStyle.AppendLine($" border-left: {bdPrintPad.Left}px solid {BorderColor.ToHTMLHex()};")
                bStyle.AppendLine($" border-right: {bdPrintPad.Right}px solid {BorderColor.ToHTMLHex()};")
                bStyle.AppendLine($" border-top: {bdPrintPad.Top}px solid {BorderColor.ToHTMLHex()};")
                bStyle.AppendLine($" border-bottom: {bdPrintPad.Bottom}px solid {BorderColor.ToHTMLHex()};")
            Else
                ' we can use the shorthand 
                bStyle.AppendLine($" border: {pallpad}px solid {BorderColor.ToHTMLHex()};")
            End If
        End If
        ' Every corner radius is scaled with ConvertX, so radii follow the horizontal scale only.
        If EnablePerCornerBorderRadius Then
            bStyle.AppendLine($" border-top-left-radius: {cc.ConvertX(BorderRadiusTopLeft)}px;")
            bStyle.AppendLine($" border-top-right-radius: {cc.ConvertX(BorderRadiusTopRight)}px;")
            bStyle.AppendLine($" border-bottom-left-radius: {cc.ConvertX(BorderRadiusBottomLeft)}px;")
            bStyle.AppendLine($" border-bottom-right-radius: {cc.ConvertX(BorderRadiusBottomRight)}px;")

        ElseIf BorderRadius Then
            ' write uniform border radius only if we are not writing custom
            bStyle.AppendLine($" border-radius: {cc.ConvertX(Me.BorderRadius)}px;")
        End If
        ' Opacity is written only below 1.0, with invariant formatting, so 0.75 never appears as
        ' 0,75.
        If Opacity < 1.0 Then
            bStyle.AppendLine($" opacity: {Opacity.ToString(Globalization.CultureInfo.InvariantCulture)};")
        End If
        bStyle.AppendLine("}")  'end bgnd style
        bStyle.AppendLine()

        If Not Me.IgnoreTextOpacity Then

            'create composite text opacity
            bStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Me.Name)}")
            bStyle.AppendLine("{")

            bStyle.AppendLine($" padding: 0px;")
            bStyle.AppendLine($" color: {Me.ForegroundColor.ToHTMLHex()};")

            ' The inset box sits inside the border on every side. Its layout width and height
            ' shrink by two borders, and its origin moves by one. Example: LeftX 10, Width 200 and
            ' BorderSize 4 give left ConvertX(14) and width ConvertWidth(192).
            bStyle.AppendLine($" width: {cc.ConvertWidth(Me.Width - 2 * Me.BorderSize)}px;")
            bStyle.AppendLine($" height: {cc.ConvertHeight(Me.Height - 2 * Me.BorderSize)}px;")

            bStyle.AppendLine($" top: {cc.ConvertY(Me.TopY + Me.BorderSize)}px;")
            bStyle.AppendLine($" left: {cc.ConvertX(Me.LeftX + Me.BorderSize)}px;")
            bStyle.AppendLine($" position: absolute;")
            bStyle.AppendLine($" display: table;")
            If Me.TextOpacity < 1.0 Then
                bStyle.AppendLine($" opacity: {Me.TextOpacity.ToString(Globalization.CultureInfo.InvariantCulture)};")
            End If
            bStyle.AppendLine("}")
            bStyle.AppendLine()
        End If


        ' The anchor is a table-cell inside the display: table box, so it fills the zone and can
        ' be aligned vertically.
        bStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Me.Name)} a")
        bStyle.AppendLine()
        bStyle.AppendLine("{")

        bStyle.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(Me.TextPadding)))
        bStyle.AppendLine($" display: table-cell;")
        ' Enum member names are emitted directly as CSS keywords, so the AlignHoriz and AlignVert
        ' member names must stay valid CSS values.
        bStyle.AppendLine($" text-align: {Me.TextProperties.AlignHoriz.ToString()};")

        ' we check to see if options mask for vertical align is set
        If (boptsMask And BigOptions.UseDisplayTable) Then
            ' use this hack for Vertical Alignment when options button has set flag
            ' default middle alignment
            If Me.TextProperties.AlignVert <> LayoutTextProperties.VerticalAlignments.top Then
                ' This is reached only when the UseDisplayTable bit is set in boptsMask and
                ' AlignVert is not top; top itself writes nothing. Middle sets line-height to the
                ' inner height. Bottom pushes the text down with a margin.
                If Me.TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.middle Then
                    ' use line height = outer div height
                    bStyle.AppendLine($" line-height: {cc.ConvertHeight(Me.Height - 2 * Me.BorderSize)}px;")
                ElseIf Me.TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.bottom Then
                    ' Example with a conversion that keeps values unchanged: Height 60, BorderSize
                    ' 5 and FontSize 14 give margin-top 50 - 14 = 36px.
                    bStyle.AppendLine($" margin-top: {cc.ConvertHeight(Me.Height - 2 * Me.BorderSize) - cc.ConvertHeight(Me.TextProperties.FontSize)}px;")
                End If
            End If
        Else
            ' conventional setting for VERTICAL ALIGN
            bStyle.AppendLine($" vertical-align: {Me.TextProperties.AlignVert.ToString()};")
        End If

        ' The font size is converted with ConvertHeight, the same scale used for vertical sizes.
        bStyle.AppendLine($" font-family: {LayoutTextProperties.htmlSafeFontFamily(Me.TextProperties.FontFamily)};")
        bStyle.AppendLine($" font-size: {cc.ConvertHeight(Me.TextProperties.FontSize)}px;")
        bStyle.AppendLine($" font-weight: {Me.TextProperties.FontWeight};")
        bStyle.AppendLine($" font-style: {Me.TextProperties.FontStyle};")

        bStyle.AppendLine($" color: {Me.ForegroundColor.ToHTMLHex()};")
        bStyle.AppendLine($" text-decoration: none;")

        ' Uses Append rather than AppendLine, so the closing brace follows the custom text
        ' directly.
        If Me.CustomStyles <> String.Empty Then
            'The lines of text should each end with a semicolon for proper CSS syntax
            bStyle.Append(Me.CustomStyles)
        End If

        bStyle.AppendLine("}")       ' This CSS element is for the text
        bStyle.AppendLine()        ' terminate

        ' Resets text-decoration in all three interactive states, so the underline stays off on
        ' hover, focus and active as well.
        bStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Me.Name)} a:hover,")
        bStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Me.Name)} a:focus,")
        bStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Me.Name)} a:active")

        bStyle.AppendLine()
        bStyle.AppendLine("{")
        bStyle.AppendLine($" text-decoration: none;")
        bStyle.AppendLine("}")

        ' we can have a different text color on hover than non-hover state
        If EnableHoverColor AndAlso Not (HoverColor.LColor = Me.ForegroundColor.LColor) Then
            ' The LColor values are compared, so a hover color equal to the foreground color
            ' writes no extra rule.
            bStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Me.Name)} a:hover")
            bStyle.AppendLine()
            bStyle.AppendLine("{")
            bStyle.AppendLine($" color: {HoverColor.ToHTMLHex()};")
            bStyle.AppendLine("}")
        End If

        bStyle.AppendLine()

        'Add Style for Text Area in Edit Mode
        If EditMode Then
            ' In edit mode, a textarea inside the zone reuses the anchor's padding, alignment and
            ' font settings. The later border shorthand overrides the border-style: none written
            ' just before it.
            bStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Me.Name)} textarea")
            bStyle.AppendLine()
            bStyle.AppendLine("{")
            bStyle.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(Me.TextPadding)))
            bStyle.AppendLine($" display: table-cell;")
            bStyle.AppendLine($" text-align: {Me.TextProperties.AlignHoriz.ToString()};")
            bStyle.AppendLine($" font-family: {LayoutTextProperties.htmlSafeFontFamily(Me.TextProperties.FontFamily)};")
            bStyle.AppendLine($" font-size: {cc.ConvertHeight(Me.TextProperties.FontSize)}px;")
            bStyle.AppendLine($" font-weight: {Me.TextProperties.FontWeight};")
            bStyle.AppendLine($" font-style: {Me.TextProperties.FontStyle};")
            bStyle.AppendLine($" width: {cc.ConvertWidth(Width)}px;")
            bStyle.AppendLine($" color: {Me.ForegroundColor.ToHTMLHex()};")
            bStyle.AppendLine($" background: {"transparent"};")
            bStyle.AppendLine($" border-style: {"none"};")

            bStyle.AppendLine($" border: 1px solid {Me.ForegroundColor.ToHTMLHex()};")

            bStyle.AppendLine("}")
            bStyle.AppendLine()
        End If

        Return bStyle.ToString
    End Function

    ''' <summary>
    ''' Reports BackgroundImage under the key "BackgroundImage" when a name is set, otherwise an
    ''' empty list. SetExternalRef matches the same literal.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim efrs As New List(Of ExternalFileRef)

        If Me.BackgroundImage.FileName.Length Then
            Dim efr As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            efrs.Add(efr)
        End If
        Return efrs
    End Function

    ''' <summary>
    ''' A ref with any other name leaves BackgroundImage unchanged.
    ''' </summary>
    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    ''' <summary>
    ''' No script is required, so an empty component list is returned. The other three parts come
    ''' from the shared fields and the WebSafeName of Name.
    ''' </summary>
    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim returnValue As New WebsiteComponents

        returnValue.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        returnValue.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        returnValue.JSComponents = New List(Of JSComponent)  ' No Javascript needed
        returnValue.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

        Return returnValue
    End Function

    ''' <summary>
    ''' Returns one resized background file when a background image name is set, otherwise an empty
    ''' list.
    ''' </summary>
    Private Function GetAdditionalFileList(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As List(Of WebFile)

        Dim paddingBorderCalc As New LayoutPadding(BorderSize)
        Dim returnValue = New List(Of WebFile)
        ' Link needs to add additional files if a background image is present, otherwise return an empty list

        If BackgroundImage.FileName.Length Then
            Dim newheight As Integer
            Dim newlength As Integer

            ' All is tested as a Boolean. On the border branch the image shrinks by the border on
            ' both sides, so Width 200 with BorderSize 4 gives newlength = ConvertWidth(192).
            If paddingBorderCalc.All Then
                'this means there is a border, and we must compute the image dimensions so it fits within the border

                newheight = cc.ConvertHeight(Height - (paddingBorderCalc.Top + paddingBorderCalc.Bottom))
                newlength = cc.ConvertWidth(Width - (paddingBorderCalc.Left + paddingBorderCalc.Right))
            Else
                'there is no border so image fills the entire zone
                newheight = cc.ConvertHeight(Me.Height)
                newlength = cc.ConvertWidth(Me.Width)

            End If
            ' This path must match the remote path that GeneratedStyles uses for the background,
            ' or the CSS will reference a missing file.
            Dim remotePath = outputFilePrefix & System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            Dim imgWebFile As WebFile = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, remotePath, newheight, newlength, BackgroundImageOptions.ResizingOption)
            returnValue.Add(imgWebFile)
        End If

        Return returnValue
    End Function
#End Region


    ''' <summary>
    ''' adjust coordinates and sizes for this specific object.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        ' TextPadding and TextProperties are replaced by what their ConvertCoordinates returns.
        ' Border size and corner radii are scaled with ConvertMaintainRatio after the base class
        ' adjusts position and size.
        MyBase.AdjustCoordinates(cc)
        Me.TextPadding = Me.TextPadding.ConvertCoordinates(cc)
        Me.TextProperties = Me.TextProperties.ConvertCoordinates(cc)
        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)
        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)
    End Sub

End Class
