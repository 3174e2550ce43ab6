' Turns a decorative layout zone into web output: a CSS rule for one absolutely positioned div
' whose background is an image, a two-colour gradient or a flat colour, in that order of
' precedence, with optional border, corner rounding and opacity. CreateWebsiteComponents collects
' three results from the current field values: markup from an embedded panel template, the CSS
' rule keyed on the web-safe zone name, and the image files to publish. The same CoordConvert and
' output prefix go to all three, so positions, sizes and image URLs agree. AdjustCoordinates
' rescales the border and radius fields in place, and the external-reference methods expose both
' image paths under fixed keys.
Imports System.Drawing

Public Class LZDecorativeText
  Inherits LayoutZone
  Implements IExternalReferences
  Implements IWebsiteCreator

  ''' <summary>
  ''' When its FileName is non-empty this image becomes the CSS background, and the gradient and
  ''' colour settings are not emitted.
  ''' </summary>
  Public ImageFile As LayoutImage = New LayoutImage()
  Public ImageOptions As LayoutImageOptions = New LayoutImageOptions()
  Public ImagePadding As LayoutPadding = New LayoutPadding(0)

  Public BackgroundImage As LayoutImage = New LayoutImage()
  ''' <summary>
  ''' Read only by GetAdditionalFileList, and only while UseHTMLResizing is off; then the image file
  ''' is resized to fit the box instead of being copied.
  ''' </summary>
  Public ResizeToFit As Boolean = True
  Public MaintainAspectRatio As Boolean = True
  Public BorderRadius As Integer = 0
  Public Opacity As Double = 1.0
  Public BorderSize As Integer = 0
  Public BorderColor As LayoutColor = New LayoutColor(Color.Black)

  Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
  Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
  Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
  Public GradientEnable As Boolean = False

  ''' <summary>
  ''' When True the four per-corner fields replace BorderRadius in the CSS, and they are written
  ''' even if all are zero.
  ''' </summary>
  Public EnablePerCornerBorderRadius As Boolean = False
  Public BorderRadiusTopLeft As Integer = 0
  Public BorderRadiusTopRight As Integer = 0
  Public BorderRadiusBottomLeft As Integer = 0
  Public BorderRadiusBottomRight As Integer = 0

  ''' <summary>
  ''' When True the image is copied unchanged and the browser scales it through background-size; the
  ''' aspect-ratio modes then need HTMLSourceImageWidth and HTMLSourceImageHeight set to the source
  ''' pixel size.
  ''' </summary>
  Public UseHTMLResizing As Boolean = False
  Public HTMLSourceImageWidth As Integer = 0
  Public HTMLSourceImageHeight As Integer = 0


  Private Function GeneratedStyles(cc As CoordConvert, outputFilePrefix As String, wsType As WebsiteCreator.WebSiteTypes) As String
    Dim sb As New System.Text.StringBuilder("")

    ' Uniform padding from BorderSize, used to shrink the image target by the border on each side.
    Dim nBp As New LayoutPadding(BorderSize)

    sb.AppendLine()
    sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
    sb.AppendLine("{")
    If ImageFile.FileName.Length <> 0 Then
      Dim fname As String = outputFilePrefix & System.IO.Path.GetFileName(ImageFile.FileName)
      Dim bgstring As String = WebsiteUtil.MakeCSSBackgroundWithImageStyle(fname, BackgroundColor, New LayoutPadding(0), ImageOptions)
      sb.Append(bgstring)
      ' The target is the content box, e.g. Width 200 and BorderSize 5 give nw =
      ' ConvertWidth(190).
      If UseHTMLResizing AndAlso ImageOptions.ResizingOption <> ResizingOptions.NoResize Then
        Dim nw As Integer = cc.ConvertWidth(Width - (nBp.Left + nBp.Right))
        Dim nh As Integer = cc.ConvertHeight(Height - (nBp.Top + nBp.Bottom))
        Dim newSize As New LayoutSize(nw, nh)
        ' The aspect-ratio modes recompute the size from the source dimensions, with True passed
        ' for the crop variant; any other option keeps the stretched nw by nh size.
        Select Case ImageOptions.ResizingOption
          Case ResizingOptions.MaintainRatio
            newSize = ImageScaler.ComputeMaintainAspectRatioSize(HTMLSourceImageWidth, HTMLSourceImageHeight, nw, nh, False)
          Case ResizingOptions.MaintainRatioCrop
            newSize = ImageScaler.ComputeMaintainAspectRatioSize(HTMLSourceImageWidth, HTMLSourceImageHeight, nw, nh, True)
          Case Else

        End Select
        sb.AppendLine(String.Format(" background-size: {0}px {1}px;", newSize.Width, newSize.Height))

      End If
    Else
      If GradientEnable Then
        Dim grad As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor, GradientLastColor.ToSystemColor, GradientMode)
        sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(grad))
      Else
        sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
      End If
    End If
    sb.AppendLine(" padding: 0px;")
    sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
    sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
    sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
    sb.AppendLine(" position: absolute;")
    sb.AppendLine(" display: block;")
    sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
    sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
    ' Border-box sizing keeps the border inside the converted width and height, so a border does
    ' not enlarge the zone.
    If BorderSize <> 0 Then
      sb.AppendLine(String.Format(" box-sizing: border-box;"))
      sb.AppendLine(String.Format(" -moz-box-sizing: border-box;"))
      sb.AppendLine(String.Format(" -webkit-box-sizing: border-box;"))

      Dim nBSize As New LayoutPadding(BorderSize)
      Dim nBorder As LayoutPadding = cc.ConvertPadding(nBSize)
      ' When the converted padding reports All as -1, each side is written with its own width;
      ' otherwise one border shorthand uses the common value.
      Dim n As Integer = nBorder.All
      If n = -1 Then
        sb.AppendLine(String.Format(" border-left: {0}px solid {1};", nBorder.Left, BorderColor.ToHTMLHex))
        sb.AppendLine(String.Format(" border-right: {0}px solid {1};", nBorder.Right, BorderColor.ToHTMLHex))
        sb.AppendLine(String.Format(" border-top: {0}px solid {1};", nBorder.Top, BorderColor.ToHTMLHex))
        sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", nBorder.Bottom, BorderColor.ToHTMLHex))
      Else
        sb.AppendLine(String.Format(" border: {0}px solid {1};", n, BorderColor.ToHTMLHex))
      End If
    End If
    If EnablePerCornerBorderRadius Then
      sb.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(BorderRadiusTopLeft)))
      sb.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(BorderRadiusTopRight)))
      sb.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(BorderRadiusBottomLeft)))
      sb.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(BorderRadiusBottomRight)))
    Else
      If BorderRadius <> 0 Then
        sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
      End If
    End If
    ' Emitted only below 1, and formatted with the invariant culture so 0.5 is written with a dot
    ' under any locale.
    If Opacity < 1 Then
      sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
    End If
    sb.AppendLine("}")
    sb.AppendLine()

    Return sb.ToString
  End Function


  ''' <summary>
  ''' $WPC_NAME$ gets the same web-safe name the CSS selector uses, and $ZONESETCLASS$ becomes a
  ''' class attribute with a trailing space, or nothing when ZoneSetClass is empty. There is no
  ''' declared return type, so the caller converts the result with CStr.
  ''' </summary>
  Private Function GeneratedHTML(cc As CoordConvert, outputFilePrefix As String)
    Dim templateF As String = "panel_html.txt"
    Dim ret As String = ""
    ret = EmbeddedResource.GetFile(templateF, ret)
    ret = ret.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))

    Dim zclass As String = ""
    If ZoneSetClass <> String.Empty Then
      zclass = String.Format("class='{0}' ", ZoneSetClass)
    End If
    ret = ret.Replace("$ZONESETCLASS$", zclass)

    Return ret
  End Function

  ''' <summary>
  ''' With ResizeToFit on and HTML resizing off, the image is resized to the content box, e.g.
  ''' Height 100 and BorderSize 4 give ConvertHeight(92); the factory takes height before width.
  ''' Otherwise it is copied as-is, and the CSS does any scaling. BackgroundImage is always copied
  ''' unchanged. Output names are the prefix plus the file name without its directory.
  ''' </summary>
  Private Function GetAdditionalFileList(cc As CoordConvert, outputFilePrefix As String) As List(Of WebFile)
    Dim additionalFiles As New List(Of WebFile)
    Dim nHeight As Integer
    Dim nWidth As Integer
    Dim nBp As New LayoutPadding(BorderSize)
    If Me.ImageFile.FileName.Length <> 0 Then
      If ResizeToFit AndAlso UseHTMLResizing = False Then
        If nBp.All <> 0 Then
          nHeight = cc.ConvertHeight(Height - (nBp.Top + nBp.Bottom))
          nWidth = cc.ConvertWidth(Width - (nBp.Left + nBp.Right))

        Else
          nHeight = cc.ConvertHeight(Height)
          nWidth = cc.ConvertWidth(Width)
        End If
        Dim fname As String = outputFilePrefix & System.IO.Path.GetFileName(ImageFile.FileName)
        Dim BgWebFile As WebFile = WebFile.CreateResizableImageWebFile(ImageFile.FileName, fname, nHeight, nWidth, ImageOptions.ResizingOption)
        additionalFiles.Add(BgWebFile)
      Else
        Dim ifname As String = outputFilePrefix & System.IO.Path.GetFileName(ImageFile.FileName)
        Dim wf As WebFile = WebFile.CreateWebFile(ImageFile.FileName, ifname)
        additionalFiles.Add(wf)
      End If
    End If
    If BackgroundImage.FileName.Length <> 0 Then
      Dim fname As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
      Dim BgWebFile As WebFile = WebFile.CreateWebFile(BackgroundImage.FileName, fname)
      additionalFiles.Add(BgWebFile)
    End If
    Return additionalFiles
  End Function


  ''' <summary>
  ''' The key strings here are the ones SetExternalRef matches, and empty paths are left out.
  ''' </summary>
  Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
    Dim retval As New List(Of ExternalFileRef)
    If ImageFile.FileName.Length <> 0 Then
      Dim r As New ExternalFileRef("ImageFile", ImageFile.FileName)
      retval.Add(r)
    End If
    If BackgroundImage.FileName.Length <> 0 Then
      Dim rb As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
      retval.Add(rb)
    End If
    Return retval
  End Function

  ''' <summary>
  ''' A reference with any other name changes nothing.
  ''' </summary>
  Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
    If efr.Name = "ImageFile" Then
      ImageFile.FileName = efr.FileName
    ElseIf efr.Name = "BackgroundImage" Then
      BackgroundImage.FileName = efr.FileName
    End If

  End Sub

  Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
    Dim htmlText As String = CStr(GeneratedHTML(cc, outputFilePrefix))
    Dim styles As String = GeneratedStyles(cc, outputFilePrefix, websiteType)
    Dim jscript As New List(Of JSComponent)
    Dim addfiles As List(Of WebFile) = GetAdditionalFileList(cc, outputFilePrefix)
    Dim ret As New WebsiteComponents With {
      .htmlText = htmlText,
      .styles = styles,
      .JSComponents = jscript,
      .AdditionalFiles = addfiles
        }
    Return ret
  End Function

  ''' <summary>
  ''' The base class converts the shared zone geometry first; the border width and every radius are
  ''' then scaled with ConvertMaintainRatio, while the image options and the HTML source size stay
  ''' as they are.
  ''' </summary>
  Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
    MyBase.AdjustCoordinates(cc)
    BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
    BorderSize = cc.ConvertMaintainRatio(BorderSize)
    BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
    BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
    BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
    BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)

  End Sub

End Class
