' Renders a layout zone as an absolutely positioned HTML div whose background is an image, a
' gradient or a plain colour, with optional border, corner radii and opacity.
' CreateWebsiteComponents is the entry point: it fills markup from an embedded template, builds
' the CSS rule, and lists the image file to publish. The output prefix is joined to the image's
' bare file name in both the CSS and the file list, so the stylesheet refers to the same name that
' is written. The external-reference pair exposes the image path so a caller can relocate it, and
' AdjustCoordinates rescales the stored geometry.
Imports System.Drawing
Imports System.Text

Public Class LZImage
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    Public ImageFile As New LayoutImage
    Public ImageOptions As New LayoutImageOptions

    Public ImagePadding As New LayoutPadding(0)

    Public ResizeToFit As Boolean = True
    Public MaintainAspectRatio As Boolean = True

    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0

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

    Public UseHTMLResizing As Boolean = False

    Public UseCustomPositioning As Boolean = False
    Public CustomLeftX As Integer = 0
    Public CustomTopY As Integer = 0
    Public CustomWidth As Integer = 0
    Public CustomHeight As Integer = 0

    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal wsType As WebsiteCreator.WebSiteTypes) As String
        Dim style As New StringBuilder("")
        ' Border thickness per side, subtracted from the zone so the image fits inside the border.
        ' For example, with 5 on the left and right, a Width of 200 becomes 190 before
        ' ConvertWidth.
        Dim pd As New LayoutPadding(BorderSize)

        style.AppendLine()
        style.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        style.AppendLine("{")
        ' Background precedence: an image wins, then a gradient, then the plain background colour.
        ' An empty file name means no image.
        If ImageFile.FileName.Length <> 0 Then
            ' The directory is dropped, and the name must match the one GetAdditionalFileList
            ' gives the emitted file.
            Dim prefFileName As String = outputFilePrefix & IO.Path.GetFileName(ImageFile.FileName)
            style.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(prefFileName, BackgroundColor, New LayoutPadding(0), ImageOptions))

            ' With HTML resizing the browser scales the image through background-size. Custom
            ' positioning is only considered when HTML resizing is off.
            If UseHTMLResizing Then
                If ImageOptions.ResizingOption <> ResizingOptions.NoResize Then
                    ' The area available to the image is the zone minus the border on each side,
                    ' converted to output pixels.
                    Dim adjWidth As Integer = cc.ConvertWidth(Width - (pd.Left + pd.Right))
                    Dim adjHeight As Integer = cc.ConvertHeight(Height - (pd.Top + pd.Bottom))
                    Dim newSz As New LayoutSize(adjWidth, adjHeight)
                    If ImageOptions.ResizingOption = ResizingOptions.NoResize Then

                    ElseIf ImageOptions.ResizingOption = ResizingOptions.MaintainRatio Then
                        ' The final argument is False here and True for the crop option. Both size
                        ' the image from the file against the adjusted area.
                        newSz = ImageScaler.ComputeMaintainAspectRatioSize(ImageFile.FileName, adjWidth, adjHeight, False)
                    ElseIf ImageOptions.ResizingOption = ResizingOptions.MaintainRatioCrop Then
                        newSz = ImageScaler.ComputeMaintainAspectRatioSize(ImageFile.FileName, adjWidth, adjHeight, True)
                    End If

                    ' For any option other than the two ratio options, newSz keeps the full
                    ' adjusted area, so the image is stretched to fill it.
                    style.AppendLine(String.Format(" background-size: {0}px {1}px;", newSz.Width, newSz.Height))
                End If
            ElseIf UseCustomPositioning Then
                ' Custom offset and size are converted with the same per-axis conversions as the
                ' zone itself.
                style.AppendLine(String.Format(" background-position: {0}px {1}px;", cc.ConvertX(CustomLeftX), cc.ConvertY(CustomTopY)))
                style.AppendLine(String.Format(" background-size: {0}px {1}px;", cc.ConvertWidth(CustomWidth), cc.ConvertHeight(CustomHeight)))
            End If
        ElseIf GradientEnable Then
            Dim gradBack As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), GradientLastColor.ToSystemColor(), GradientMode)
            style.Append(WebsiteUtil.MakeCSSBackgroundStyle(gradBack))
        Else
            style.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
        End If
        ' Padding is zero, so the image area is governed only by width, height and border.
        style.AppendLine(" padding: 0px;")
        style.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))

        style.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        style.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        style.AppendLine(" position: absolute;")
        style.AppendLine(" display: block;")
        style.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        style.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        ' Border-box sizing draws the border inside the converted width and height, so the outer
        ' size of the zone stays the same whatever the border thickness.
        If BorderSize <> 0 Then
            style.AppendLine(String.Format(" box-sizing: border-box;"))
            style.AppendLine(String.Format(" -moz-box-sizing: border-box;"))
            style.AppendLine(String.Format(" -webkit-box-sizing: border-box;"))

            Dim bswPad As New LayoutPadding(BorderSize)
            Dim bswAdjPad As LayoutPadding = cc.ConvertPadding(bswPad)
            ' An All value of -1 is handled as sides that differ, giving one rule per side. Any
            ' other value is written as a single shorthand border.
            Select Case bswAdjPad.All
                Case -1
                    style.AppendLine(String.Format(" border-left: {0}px solid {1};", bswAdjPad.Left, BorderColor.ToHTMLHex))
                    style.AppendLine(String.Format(" border-right: {0}px solid {1};", bswAdjPad.Right, BorderColor.ToHTMLHex))
                    style.AppendLine(String.Format(" border-top: {0}px solid {1};", bswAdjPad.Top, BorderColor.ToHTMLHex))
                    style.AppendLine(String.Format(" border-bottom: {0}px solid {1};", bswAdjPad.Bottom, BorderColor.ToHTMLHex))
                Case Else
                    style.AppendLine(String.Format(" border: {0}px solid {1};", bswAdjPad.All, BorderColor.ToHTMLHex))
            End Select
        End If

        If EnablePerCornerBorderRadius Then
            ' All four corner radii are scaled with the horizontal conversion, even though radii
            ' also span the vertical axis.
            style.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(BorderRadiusTopLeft)))
            style.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(BorderRadiusTopRight)))
            style.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(BorderRadiusBottomLeft)))
            style.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(BorderRadiusBottomRight)))
        Else
            ' A radius of zero writes nothing, leaving square corners.
            If BorderRadius <> 0 Then
                style.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
            End If
        End If

        ' Full opacity and anything above it are omitted. The invariant culture keeps the decimal
        ' point, so 0.5 is written as 0.5 and not 0,5.
        If Opacity < 1.0 Then
            style.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
        End If
        style.AppendLine("}")
        style.AppendLine()
        Return style.ToString
    End Function

    ''' <summary>
    ''' Loads the panel template and substitutes the web-safe zone name and an optional class
    ''' attribute.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String)
        Dim fileName As String = "panel_html.txt"
        Dim src As String = EmbeddedResource.GetFile(fileName, "")
        Dim result As String = src.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))

        Dim setstr As String = ""
        If ZoneSetClass <> String.Empty Then
            ' The trailing space keeps the attribute apart from whatever follows the placeholder
            ' in the template. With no set class the placeholder becomes empty.
            setstr = String.Format("class='{0}' ", ZoneSetClass)
        End If
        Return result.Replace("$ZONESETCLASS$", setstr)
    End Function

    ''' <summary>
    ''' Returns an empty list when there is no image, otherwise exactly one entry.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        Dim wfList As New List(Of WebFile)
        Dim adjHeight As Integer
        Dim adjWidth As Integer
        Dim pd As New LayoutPadding(BorderSize)

        If ImageFile.FileName.Length <> 0 Then
            ' The image file is resized only when fitting is wanted and the browser is not doing
            ' the scaling. Otherwise the original is copied unchanged under the prefixed name.
            If ResizeToFit AndAlso UseHTMLResizing = False Then
                ' With no border the whole zone is the target size; otherwise the border is
                ' subtracted first, as in GeneratedStyles.
                If pd.All <> 0 Then
                    adjHeight = cc.ConvertHeight(Height - (pd.Top + pd.Bottom))
                    adjWidth = cc.ConvertWidth(Width - (pd.Left + pd.Right))
                Else
                    adjHeight = cc.ConvertHeight(Height)
                    adjWidth = cc.ConvertWidth(Width)
                End If
                Dim prefFileName As String = outputFilePrefix & IO.Path.GetFileName(ImageFile.FileName)

                ' Height is passed before width. The resizing option chooses how the image fits
                ' the target.
                Dim wf As WebFile = WebFile.CreateResizableImageWebFile(ImageFile.FileName, prefFileName, adjHeight, adjWidth, ImageOptions.ResizingOption)
                wfList.Add(wf)
            Else
                Dim prefFileName As String = outputFilePrefix & IO.Path.GetFileName(ImageFile.FileName)
                Dim wf As WebFile = WebFile.CreateWebFile(ImageFile.FileName, prefFileName)
                wfList.Add(wf)
            End If
        End If

        Return wfList
    End Function


    ''' <summary>
    ''' Reports at most one reference, named "ImageFile", and only when a file is set.
    ''' SetExternalRef uses that same name to write a changed path back.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of LayoutLib.ExternalFileRef) Implements LayoutLib.IExternalReferences.GetExternalRefs
        Dim efrefList As New List(Of ExternalFileRef)
        If ImageFile.FileName.Length <> 0 Then
            Dim efr As New ExternalFileRef("ImageFile", ImageFile.FileName)
            efrefList.Add(efr)
        End If
        Return efrefList
    End Function

    Public Sub SetExternalRef(ByVal efr As LayoutLib.ExternalFileRef) Implements LayoutLib.IExternalReferences.SetExternalRef
        ' References with any other name are ignored.
        If efr.Name = "ImageFile" Then
            ImageFile.FileName = efr.FileName
        End If
    End Sub

    Public Overloads Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

        ' Each part is built independently from the current field values. No script components are
        ' produced, so the list is empty.
        Dim wc As New WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = GeneratedStyles(cc, outputFilePrefix, websiteType)
        wc.JSComponents = New List(Of JSComponent)
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function

    ''' <summary>
    ''' Border size and radii are scaled with the ratio-preserving conversion; the area's position and
    ''' size are left to the base class, and the custom background position and size are scaled here.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        ' The base class is called first, so the zone's own position and size are converted before
        ' the fields that belong to this class.
        MyBase.AdjustCoordinates(cc)

        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)

        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)

        ' The custom background geometry is stored in place, converted per axis like the zone
        ' position, so later output starts from the converted values.
        CustomLeftX = cc.ConvertX(CustomLeftX)
        CustomTopY = cc.ConvertY(CustomTopY)
        CustomWidth = cc.ConvertWidth(CustomWidth)
        CustomHeight = cc.ConvertHeight(CustomHeight)
    End Sub

End Class
