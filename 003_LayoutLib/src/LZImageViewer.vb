' Turns an image zone into web output: an absolutely positioned div whose CSS background is the
' zone's picture (or a gradient or plain color), plus a lightbox link that opens a second copy of
' the same picture. CreateWebsiteComponents calls GeneratedHTML, GeneratedStyles, GetJSComponents
' and GetAdditionalFileList and bundles their results. The file names must agree across these
' methods. The background uses outputFilePrefix plus the source file name, and the lightbox copy
' inserts "iv" before that name. GetAdditionalFileList must publish both files under exactly those
' names. GetExternalRefs and SetExternalRef expose ImageFile under the key "ImageFile" so callers
' can repoint the source file.
Imports System.Drawing
Imports System.Text

''' <summary>
''' This Layout Zone  has an HTML/CSS Exporter
''' </summary>
Public Class LZImageViewer : Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    ''' <summary>
    ''' Source picture for both the zone background and the lightbox copy. An empty FileName makes
    ''' the background fall back to the gradient or the plain color.
    ''' </summary>
    Public ImageFile As LayoutImage = New LayoutImage()
    Public ImageOptions As LayoutImageOptions = New LayoutImageOptions
    Public ImagePadding As LayoutPadding = New LayoutPadding(0)
    ''' <summary>
    ''' Affects only the exported background file. When True, the image is resized to the zone's
    ''' converted size, shrunk by the border.
    ''' </summary>
    Public ResizeToFit As Boolean = True
    Public MaintainAspectRatio As Boolean = True
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    ''' <summary>
    ''' A nonzero value turns on the CSS border. It also makes the resized background image smaller
    ''' so it fits inside that border.
    ''' </summary>
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False
    ''' <summary>
    ''' When True, the four corner radii are written and BorderRadius is ignored, even if it is
    ''' nonzero.
    ''' </summary>
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0

    Public Enum ViewerImageSizeOptions
        original_size = 0
        match_zone_size = 1
        custom_size = 2
    End Enum
    Public Caption As String = ""
    ''' <summary>
    ''' Empty means the WebSafeName of Name is used as the lightbox group instead.
    ''' </summary>
    Public GroupName As String = ""
    ''' <summary>
    ''' These two sizes are read only when ViewerImageOptions asks for resizing. With NoResize the
    ''' lightbox copy keeps the source dimensions.
    ''' </summary>
    Public ViewerImageHeight As Integer = 0
    Public ViewerImageWidth As Integer = 0
    Public ViewerImageOptions As LayoutImageOptions = New LayoutImageOptions()

#Region "HTML/CSS Export"


    ''' <summary>
    ''' Builds one CSS rule for div#WebSafeName(Name). The background choice is ordered: image file
    ''' first, then gradient, then plain color, so a set image hides an enabled gradient. Position
    ''' and size pass through cc to become absolute pixels.
    ''' </summary>
    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal wsType As WebsiteCreator.WebSiteTypes) As String
        ' HTML and CSS only!

        Dim remotePath As String
        Dim bStyle As New StringBuilder("")
        Dim paddingBorderCalc As New LayoutPadding(BorderSize)


        bStyle.AppendLine()
        bStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Name)}")
        bStyle.AppendLine("{")


        ' Length is used as a Boolean, so any nonzero length counts as True.
        If ImageFile.FileName.Length Then
            'using image file instead of gradient
            remotePath = outputFilePrefix & System.IO.Path.GetFileName(Me.ImageFile.FileName)
            ' This path must equal the remote path GetAdditionalFileList gives the zone image, or
            ' the background will point at a file that was not published.
            bStyle.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(remotePath, BackgroundColor, New LayoutPadding(0), ImageOptions))

        ElseIf GradientEnable Then
            'there is a gradient defined for background
            Dim grad As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), GradientLastColor.ToSystemColor(), GradientMode)
            ' the BackgroundColor is already the gradient base color
            bStyle.Append(WebsiteUtil.MakeCSSBackgroundStyle(grad))

        Else
            'regular backgroundcolor
            bStyle.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
        End If

        'make padding 0 per requirement and use ignore-border-size
        bStyle.AppendLine($" padding: 0px;")

        bStyle.AppendLine($" color: {ForegroundColor.ToHTMLHex()};")
        bStyle.AppendLine($" top: {cc.ConvertY(TopY)}px;")
        bStyle.AppendLine($" left: {cc.ConvertX(LeftX)}px;")
        bStyle.AppendLine(" position: absolute;")
        bStyle.AppendLine(" display: block;")
        bStyle.AppendLine($" width: {cc.ConvertWidth(Width)}px;")
        bStyle.AppendLine($" height: {cc.ConvertHeight(Height)}px;")

        ' border-box keeps the border inside the converted width and height, so adding a border
        ' does not enlarge the zone on the page.
        If BorderSize Then

            bStyle.AppendLine($" box-sizing: border-box;")
            bStyle.AppendLine($" -moz-box-sizing: border-box;")
            bStyle.AppendLine($" -webkit-box-sizing: border-box;")

            Dim bdPadding As New LayoutPadding(BorderSize)
            Dim bdPrintPad As LayoutPadding = cc.ConvertPadding(bdPadding)
            'special logic to handle case of all four pads the same dimension.
            Dim pallpad As Integer = bdPrintPad.All

            ' A -1 from All is handled as converted edges that differ, so each side is written on
            ' its own. Any other value is the shared width, and the single border shorthand is
            ' enough.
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
        If EnablePerCornerBorderRadius Then
            ' Every corner radius, vertical parts included, is scaled with ConvertX, so radii
            ' follow the horizontal scale only.
            bStyle.AppendLine($" border-top-left-radius: {cc.ConvertX(BorderRadiusTopLeft)}px;")
            bStyle.AppendLine($" border-top-right-radius: {cc.ConvertX(BorderRadiusTopRight)}px;")
            bStyle.AppendLine($" border-bottom-left-radius: {cc.ConvertX(BorderRadiusBottomLeft)}px;")
            bStyle.AppendLine($" border-bottom-right-radius: {cc.ConvertX(BorderRadiusBottomRight)}px;")

        ElseIf BorderRadius Then
            ' write uniform border radius only if we are not writing custom
            bStyle.AppendLine($" border-radius: {cc.ConvertX(BorderRadius)}px;")
        End If

        ' An Opacity of 1.0 or more writes nothing. The invariant culture keeps a dot separator,
        ' so 0.5 is written as 0.5, never 0,5, on a comma-decimal locale.
        If Opacity < 1.0 Then
            bStyle.AppendLine($" opacity: {Opacity.ToString(System.Globalization.CultureInfo.InvariantCulture)};")
        End If

        bStyle.AppendLine("}")  'end bgnd style
        bStyle.AppendLine()

        Return bStyle.ToString

    End Function

    ''' <summary>
    ''' Declares the lightbox jQuery plugin with its script, stylesheet and the four images it
    ''' loads. The returned list always holds this single component.
    ''' </summary>
    Private Function GetJSComponents(outputFilePrefix As String) As List(Of JSComponent)
        Dim webSafeEL As String = WebsiteUtil.WebSafeName(Me.Name)
        Dim JSList As New List(Of JSComponent)
        Dim script As New StringBuilder

        Dim lightboxJS As New JSCJQueryPlugin
        lightboxJS.ExternalScript = "lightbox-2.6.min.js"
        lightboxJS.ExternalCSS = "lightbox.css"
        lightboxJS.ExternalImages.Add("loading.gif")
        lightboxJS.ExternalImages.Add("next.png")
        lightboxJS.ExternalImages.Add("prev.png")
        lightboxJS.ExternalImages.Add("close.png")

        JSList.Add(lightboxJS)
        Return JSList

    End Function

    ''' <summary>
    ''' generates html text for website
    ''' </summary>
    Private Function GeneratedHTML(cc As CoordConvert, outputFilePrefix As String)
        ' Fills the embedded template by plain string replacement, so every occurrence of a
        ' placeholder gets the same value.
        Dim fileName As String = "image_viewer_html.txt"
        Dim fullText As String
        Dim err = ""
        Dim content As String
        Dim remotePath As String
        content = EmbeddedResource.GetFile(fileName, err)

        fullText = content.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Me.Name))
        'Update Lightbox Gallery variables in HTML
        If Me.GroupName.Count Then
            ' Count on a String counts its characters, so any non-empty GroupName is inserted as
            ' given, without WebSafeName.
            fullText = fullText.Replace("$LIGHTBOX_GROUP$", Me.GroupName)
        Else
            fullText = fullText.Replace("$LIGHTBOX_GROUP$", WebsiteUtil.WebSafeName(Me.Name))
        End If

        ' The "iv" prefix keeps the lightbox copy apart from the background copy of the same
        ' source file. GetAdditionalFileList builds the identical name.
        remotePath = outputFilePrefix & "iv" & System.IO.Path.GetFileName(Me.ImageFile.FileName)
        fullText = fullText.Replace("$LIGHTBOX_IMAGE$", remotePath)
        fullText = fullText.Replace("$CAPTION$", Me.Caption)
        Return fullText
    End Function

    ''' <summary>
    ''' Returns list of additional files needed for this object's HTML presentation on a website
    ''' </summary>
    Private Function GetAdditionalFileList(cc As CoordConvert, outputFilePrefix As String) As List(Of WebFile)
        ' Returns up to two files made from one source. The zone background is added only when a
        ' file name is set. The lightbox copy is added every time.
        Dim addlist As New List(Of WebFile)
        Dim r, c As Integer   'resulting resized image dimensions
        Dim remotePath As String
        Dim paddingBorderCalc As New LayoutPadding(BorderSize)
        Dim webfl As WebFile

        'image file required
        If Me.ImageFile.FileName.Length Then
            'not using gradient, adding image
            remotePath = outputFilePrefix & System.IO.Path.GetFileName(Me.ImageFile.FileName)

            ' paddingBorderCalc.All is tested as a Boolean, and a nonzero result takes the border
            ' branch. Example: Height 100 with BorderSize 5 gives r = ConvertHeight(100 - 10) =
            ' ConvertHeight(90). r is passed as the height and c as the width.
            If Me.ResizeToFit Then
                ' compute resized image dimensions based on zone size and options
                If paddingBorderCalc.All Then
                    'this means there is a border, and we must compute the image dimensions so it fits within the border

                    r = cc.ConvertHeight(Me.Height - (paddingBorderCalc.Top + paddingBorderCalc.Bottom))
                    c = cc.ConvertWidth(Me.Width - (paddingBorderCalc.Left + paddingBorderCalc.Right))
                Else
                    'there is no border so image fills the entire zone
                    r = cc.ConvertHeight(Me.Height)
                    c = cc.ConvertWidth(Me.Width)
                End If
                ' The resizing method comes from ImageOptions, the same options object that
                ' GeneratedStyles hands to the background CSS.
                webfl = WebFile.CreateResizableImageWebFile(Me.ImageFile.FileName, remotePath, r, c, Me.ImageOptions.ResizingOption)
                addlist.Add(webfl)
            Else
                'NoResize Option
                webfl = WebFile.CreateWebFile(Me.ImageFile.FileName, remotePath)
                addlist.Add(webfl)
            End If
        End If

        '  ADD VIEWER IMAGE
        Dim viewerRemPath = outputFilePrefix & "iv" & System.IO.Path.GetFileName(Me.ImageFile.FileName)
        ' The lightbox copy ignores ResizeToFit. With NoResize the source file is published
        ' unchanged under the "iv" name.
        If Me.ViewerImageOptions.ResizingOption = ResizingOptions.NoResize Then
            'NoResize Option
            Dim vFile As WebFile = WebFile.CreateWebFile(Me.ImageFile.FileName, viewerRemPath)
            addlist.Add(vFile)
        Else
            ' ViewerImageHeight and ViewerImageWidth are layout units converted like the zone
            ' size, then passed height first.
            r = cc.ConvertHeight(Me.ViewerImageHeight)
            c = cc.ConvertWidth(Me.ViewerImageWidth)
            ' use new width and height
            webfl = WebFile.CreateResizableImageWebFile(Me.ImageFile.FileName, viewerRemPath, r, c, Me.ViewerImageOptions.ResizingOption)
            addlist.Add(webfl)
        End If
        Return addlist
    End Function
#End Region


    ''' <summary>
    ''' Reports ImageFile under the key "ImageFile" when a name is set, otherwise an empty list.
    ''' SetExternalRef matches the same literal, so renaming one requires renaming the other.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim efrs As New List(Of ExternalFileRef)

        If Me.ImageFile.FileName.Length Then
            Dim efr As New ExternalFileRef("ImageFile", Me.ImageFile.FileName)
            efrs.Add(efr)
        End If
        Return efrs
    End Function

    ''' <summary>
    ''' A ref with any other name leaves ImageFile unchanged.
    ''' </summary>
    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "ImageFile" Then
            Me.ImageFile.FileName = efr.FileName
        End If
    End Sub

    ''' <summary>
    ''' The four parts read only shared fields and the naming scheme, not each other's output.
    ''' </summary>
    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim returnValue As New WebsiteComponents

        returnValue.htmlText = GeneratedHTML(cc, outputFilePrefix)
        returnValue.styles = GeneratedStyles(cc, outputFilePrefix, websiteType)
        returnValue.JSComponents = GetJSComponents(outputFilePrefix)
        returnValue.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return returnValue
    End Function

    ''' <summary>
    ''' adjust coordinates and sizes for this specific object.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        ' The base class adjusts the shared geometry first. Border size and corner radii are then
        ' scaled with ConvertMaintainRatio so they keep their proportion.
        MyBase.AdjustCoordinates(cc)
        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)
        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)
    End Sub
End Class
