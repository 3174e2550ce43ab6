' Turns a layout zone into a fixed-size, scrollable HTML div that holds other zones.
' CreateWebsiteComponents asks GeneratedStyles for this div's CSS and GetAdditionalFileList for
' the resized background image. It then walks LayoutZones in order, places each child's HTML
' inside the div and appends the child's styles, script components and files to its own. Children
' get a file prefix that extends this zone's prefix with its web-safe name, so their output files
' carry a different prefix from the parent's. AdjustCoordinates rescales padding, text settings
' and border sizes on top of the base class's geometry.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.IO

Public Class LZScrollViewer
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    Public Text As String = ""
    Public TextPadding As LayoutPadding = New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As LayoutTextProperties = New LayoutTextProperties

    Public BackgroundImage As LayoutImage = New LayoutImage()
    Public BackgroundImageOptions As LayoutImageOptions = New LayoutImageOptions()
    Public BackgroundImagePadding As LayoutPadding = New LayoutPadding(0)

    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0

    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(System.Drawing.Color.Black)

    Public TextOpacity As Double = 1.0
    Public IgnoreTextOpacity As Boolean = True

    Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False

    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0

    Public CustomStyles As String = ""

    ' specific properties for scroll area
    Public ScrollAreaWidth As Integer = 0
    Public ScrollAreaHeight As Integer = 0
    Public BackgroundTileMode As Boolean = False
    Public BackgroundTileScale As Boolean = False
    Public BackgroundTileSize As LayoutArea = New LayoutArea(0, 0, 100, 100)
    ''' <summary>
    ''' Child zones rendered inside the scroll div, in list order. Every entry must implement
    ''' IWebsiteCreator, because CreateWebsiteComponents casts each one with CType, and a zone that
    ''' doesn't throws InvalidCastException.
    ''' </summary>
    Public LayoutZones As List(Of LayoutZone) = New List(Of LayoutZone)

    ''' <summary>
    ''' Builds one CSS rule for div#&lt;web-safe name&gt; covering background, colour, position,
    ''' size, border, corner radii and opacity. Every length goes through cc, so the values are in
    ''' output pixels.
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim sb As New System.Text.StringBuilder("")
        sb.AppendLine()

        If IgnoreTextOpacity = False Then
            sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        Else
            sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        End If
        sb.AppendLine("{")

        ' A background image takes precedence over a gradient, and a gradient over the flat
        ' BackgroundColor. An empty FileName means there is no image. The URL is the output prefix
        ' plus the bare file name, which must match the name GetAdditionalFileList gives the
        ' resized copy.
        If BackgroundImage.FileName.Length <> 0 Then
            Dim backgroundimport As String
            backgroundimport = outputFilePrefix & Path.GetFileName(BackgroundImage.FileName)
            sb.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(backgroundimport, BackgroundColor, New LayoutPadding(0), BackgroundImageOptions))
        ElseIf GradientEnable = True Then
            Dim tempGradient As LayoutGradient
            tempGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), _
                                                               GradientLastColor.ToSystemColor(), _
                                                               GradientMode)
            sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(tempGradient))
        Else
            sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
        End If

        sb.AppendLine(" padding: 0px;")
        sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))

        sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        ' Relative positioning keeps the div in normal flow, offset by top and left. It also makes
        ' the div the containing block for absolutely positioned children. With a fixed width and
        ' height, overflow: auto adds scrollbars only when the children extend past the box.
        sb.AppendLine(" position: relative;")
        sb.AppendLine(" overflow: auto;")
        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))

        ' Border-box sizing keeps the border inside the converted width and height. The border
        ' width is converted like padding. When the converted padding reports All as -1, each side
        ' is written with its own width; otherwise one shorthand border uses the common value.
        If BorderSize <> 0 Then
            sb.AppendLine(String.Format(" box-sizing: border-box;"))
            Dim bpad As LayoutPadding = New LayoutPadding(BorderSize)
            Dim convbpad As LayoutPadding = cc.ConvertPadding(bpad)
            Dim all As Integer = convbpad.All
            If all = -1 Then
                sb.AppendLine(String.Format(" border-left: {0}px solid {1};", convbpad.Left, BorderColor.ToHTMLHex()))
                sb.AppendLine(String.Format(" border-right: {0}px solid {1};", convbpad.Right, BorderColor.ToHTMLHex()))
                sb.AppendLine(String.Format(" border-top: {0}px solid {1};", convbpad.Top, BorderColor.ToHTMLHex()))
                sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", convbpad.Bottom, BorderColor.ToHTMLHex()))
            Else
                sb.AppendLine(String.Format(" border: {0}px solid {1};", all, BorderColor.ToHTMLHex()))
            End If
        End If

        ' Per-corner radii replace the single BorderRadius when enabled, and every radius is
        ' scaled with ConvertX whichever corner it belongs to.
        If EnablePerCornerBorderRadius Then
            sb.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(BorderRadiusTopLeft)))
            sb.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(BorderRadiusTopRight)))
            sb.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(BorderRadiusBottomLeft)))
            sb.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(BorderRadiusBottomRight)))
        ElseIf BorderRadius <> 0 Then
            sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
        End If

        ' Opacity is written only below 1.0. The invariant culture keeps a decimal point, so 0.5
        ' becomes "opacity: 0.5;" even under a locale that uses a comma.
        If Opacity < 1.0 Then
            sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
        End If

        sb.AppendLine("}")
        sb.AppendLine()
        Return sb.ToString()

    End Function

    ''' <summary>
    ''' Returns an empty list when there is no background image, or one resizable image entry sized
    ''' to the zone's inner area.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim bpad As LayoutPadding = New LayoutPadding(BorderSize)
        Dim userFilesToImport As List(Of WebFile) = New List(Of WebFile)
        If BackgroundImage.FileName.Length <> 0 Then
            Dim bgheight As Integer
            Dim bgwidth As Integer
            ' When the border padding is non-zero, the image is sized to the area inside the
            ' border. For example, with 5 on each side and Height 100, ConvertHeight receives 90.
            If bpad.All <> 0 Then
                bgheight = cc.ConvertHeight(Height - (bpad.Top + bpad.Bottom))
                bgwidth = cc.ConvertWidth(Width - (bpad.Left + bpad.Right))
            Else
                bgheight = cc.ConvertHeight(Height)
                bgwidth = cc.ConvertWidth(Width)
            End If

            Dim bgname As String = outputFilePrefix & Path.GetFileName(BackgroundImage.FileName)
            ' The arguments are passed as height then width. The output name must stay identical
            ' to the URL built in GeneratedStyles.
            Dim bgoutput As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, bgname, bgheight, bgwidth, BackgroundImageOptions.ResizingOption)
            userFilesToImport.Add(bgoutput)
        End If
        Return userFilesToImport
    End Function

    ''' <summary>
    ''' Reports the background image path under the key "BackgroundImage", giving zero or one entry.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim efr As ExternalFileRef
        Dim retList As New List(Of ExternalFileRef)

        If BackgroundImage.FileName.Length <> 0 Then
            efr = New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            retList.Add(efr)
        End If

        Return retList
    End Function

    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' Only the "BackgroundImage" key is recognised; any other name leaves the zone unchanged.
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If
    End Sub
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim returnVal As WebsiteComponents = New WebsiteComponents

        ' This div's own rule comes first in the style text, and the children's rules are appended
        ' after it in child order.
        returnVal.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        returnVal.JSComponents = New List(Of JSComponent)
        returnVal.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

        Dim fullHtml As System.Text.StringBuilder = New System.Text.StringBuilder()
        Dim webName As String = WebsiteUtil.WebSafeName(Name)
        fullHtml.AppendLine(String.Format("    <div id=""{0}"">", webName))

        For Each item In LayoutZones
            ' Each child gets "<prefix>_<web-safe name>" as its output prefix, which separates its
            ' generated file names from the parent's.
            Dim lzComponent As WebsiteComponents = CType(item, IWebsiteCreator).CreateWebsiteComponents(websiteType, boptsMask, cc, String.Format("{0}_{1}", outputFilePrefix, webName), EditMode)
            fullHtml.Append(lzComponent.htmlText)
            returnVal.styles &= lzComponent.styles
            returnVal.JSComponents.AddRange(lzComponent.JSComponents)
            returnVal.AdditionalFiles.AddRange(lzComponent.AdditionalFiles)
        Next

        fullHtml.AppendLine("    </div>")
        returnVal.htmlText = fullHtml.ToString()

        Return returnVal
    End Function

    ''' <summary>
    ''' Builds an id from "i" plus the web-safe zone name; for a web-safe name abc the result is
    ''' iabc.
    ''' </summary>
    Public Shared Function GetInputTagName(ByVal NameOfZone As String) As String
        Dim webSafeName As String = WebsiteUtil.WebSafeName(NameOfZone)
        Return String.Format("i{0}", webSafeName)
    End Function

    ''' <summary>
    ''' The base call runs first so the inherited position and size are converted before this zone's
    ''' own spacing values. Border sizes and radii use ConvertMaintainRatio so they scale without
    ''' distortion.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As LayoutLib.CoordConvert)
        MyBase.AdjustCoordinates(cc)

        TextPadding = TextPadding.ConvertCoordinates(cc)
        TextProperties = TextProperties.ConvertCoordinates(cc)

        ' convert spacing
        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)

        BorderSize = cc.ConvertMaintainRatio(BorderSize)
        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)
    End Sub
End Class
