' Renders a formatted text zone as HTML and CSS. GeneratedHTML picks one of four embedded
' templates by EditMode and IgnoreTextOpacity and fills in the text, position and class.
' GeneratedStyles writes matching rules for the box, the paragraph and, in edit mode, the
' textarea, and GetAdditionalFileList resizes the background image to the box. The HTML and CSS
' builders both read IgnoreTextOpacity, which switches between a single div and an outer div whose
' id ends in "1" around the text div. AdjustCoordinates rescales padding, text properties,
' borders, radii and the inline font sizes inside the stored HTML.
Imports System.Drawing
Imports System.Text.RegularExpressions

Public Class LZFormattedText
  Inherits LayoutZone
  Implements IExternalReferences
  Implements IWebsiteCreator

  ''' <summary>
  ''' Markup inserted verbatim at the templates' $TEXT$ placeholder; AdjustCoordinates also rewrites
  ''' the number after each "font-size:" in it.
  ''' </summary>
  Public HtmlText As String = ""
  ''' <summary>
  ''' Top and bottom become padding on the box div, left and right become margins on the paragraph.
  ''' </summary>
  Public TextPadding As LayoutPadding = New LayoutPadding(0, 20, 0, 20)
  Public TextProperties As LayoutTextProperties = New LayoutTextProperties
  Public BackgroundImage As LayoutImage = New LayoutImage()
  Public BackgroundImageOptions As LayoutImageOptions = New LayoutImageOptions()
  Public BackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
  Public BorderRadius As Integer = 0
  Public Opacity As Double = 1.0
  Public BorderSize As Integer = 0
  Public BorderColor As LayoutColor = New LayoutColor(Color.Black)
  Public TextOpacity As Double = 1.0

  ''' <summary>
  ''' True gives one div for both background and text; False splits it into an outer div for
  ''' background, border and Opacity and an inner div that gets TextOpacity.
  ''' </summary>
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
  ''' <summary>
  ''' Raw CSS appended inside the paragraph rule as given; nothing is checked or terminated.
  ''' </summary>
  Public CustomStyles As String = ""

  ''' <summary>
  ''' Repeats the font declarations on the box div as well as on the paragraph.
  ''' </summary>
  Public IncludeFontStylesInDiv As Boolean = False

  ''' <summary>
  ''' With IgnoreTextOpacity False the first rule targets div#&lt;name&gt;1, the outer box, and a
  ''' later rule targets div#&lt;name&gt;, the inner text area; with it True only div#&lt;name&gt;
  ''' gets the box rule.
  ''' </summary>
  Private Function GeneratedStyles(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As String
    Dim sb As New System.Text.StringBuilder("")

    sb.AppendLine()
    If IgnoreTextOpacity = False Then
      sb.AppendLine(String.Format("div#{0}1", WebsiteUtil.WebSafeName(Name)))
    Else
      sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
    End If

    sb.AppendLine("{")
    If Me.BackgroundImage.FileName.Length <> 0 Then
      Dim fname As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
      Dim bgstring As String = WebsiteUtil.MakeCSSBackgroundWithImageStyle(fname, BackgroundColor, New LayoutPadding(0), BackgroundImageOptions)
      sb.Append(bgstring)
    Else
      If GradientEnable Then
        Dim grad As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor, GradientLastColor.ToSystemColor, GradientMode)
        sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(grad))
      Else
        sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
      End If
    End If
    ' Only vertical padding is set here; the horizontal inset is applied as paragraph margins
    ' further down.
    sb.AppendLine(String.Format(" padding-top: {0}px;", cc.ConvertHeight(TextPadding.Top)))
    sb.AppendLine(String.Format(" padding-left: 0px;"))
    sb.AppendLine(String.Format(" padding-bottom: {0}px;", cc.ConvertHeight(TextPadding.Bottom)))
    sb.AppendLine(String.Format(" padding-right: 0px;"))
    sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
    ' No top or left is written in this rule; GeneratedHTML supplies the converted TopY and LeftX
    ' through template placeholders.
    sb.AppendLine(String.Format(" position: relative;"))
    sb.AppendLine(String.Format(" display: table;"))
    sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
    sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
    ' Border-box sizing keeps the border inside the converted size; when the converted padding's
    ' All is -1 each side gets its own width, otherwise one shorthand is used.
    If BorderSize <> 0 Then
      sb.Append(WebsiteUtil.MakeCSSBorderBoxSizing())
      Dim nBSize As New LayoutPadding(BorderSize)
      Dim nBorder As LayoutPadding = cc.ConvertPadding(nBSize)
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
    If Opacity < 1.0 Then
      sb.AppendLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
    End If
    If IncludeFontStylesInDiv Then
      sb.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(TextProperties.FontFamily)))
      sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(TextProperties.FontSize)))
      sb.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
      sb.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))
    End If

    sb.AppendLine("}")
    sb.AppendLine()

    ' The inner div is inset by the border on every side, e.g. Width 300 and BorderSize 4 give
    ' ConvertWidth(292), and LeftX + 4 before conversion, so it fills the outer box inside its
    ' border. TextOpacity is written only below 1.
    If IgnoreTextOpacity = False Then
      sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))

      sb.AppendLine("{")
      sb.AppendLine(String.Format(" padding: 0px;"))
      sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
      sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width - 2 * BorderSize)))
      sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height - 2 * BorderSize)))
      sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY((TopY + BorderSize))))
      sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX + BorderSize)))
      sb.AppendLine(String.Format(" position: absolute;"))
      sb.AppendLine(String.Format(" display: table;"))
      If Me.TextOpacity < 1.0 Then
        sb.AppendLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, " opacity: {0};", TextOpacity))
      End If

      sb.AppendLine("}")
      sb.AppendLine()
    End If

    ' The paragraph carries font, alignment and horizontal inset. AlignHoriz is written through
    ' its enum ToString, so its member names are what the CSS receives, and pre-wrap keeps the
    ' text's spaces and line breaks.
    sb.AppendLine(String.Format("div#{0} p", WebsiteUtil.WebSafeName(Name)))
    sb.AppendLine()
    sb.AppendLine("{")
    sb.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString))
    sb.AppendLine(String.Format(" padding-bottom:0px;"))
    sb.AppendLine(String.Format(" padding-left:0px;"))
    sb.AppendLine(String.Format(" padding-right:0px;"))
    sb.AppendLine(String.Format(" padding-top:0px;"))
    sb.AppendLine(String.Format(" margin-top: 0px;"))
    sb.AppendLine(String.Format(" margin-left: {0}px;", cc.ConvertWidth(TextPadding.Left)))
    sb.AppendLine(String.Format(" margin-bottom: 0px;"))
    sb.AppendLine(String.Format(" margin-right: {0}px;", cc.ConvertWidth(TextPadding.Right)))
    sb.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(TextProperties.FontFamily)))
    sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(TextProperties.FontSize)))
    sb.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
    sb.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))
    sb.AppendLine(String.Format(" white-space: pre-wrap;"))
    If CustomStyles <> String.Empty Then
      sb.Append(CustomStyles)
    End If

    sb.AppendLine("}")
    sb.AppendLine()

    ' Styles the textarea of the editable templates with the same font, the full converted padding
    ' and width, and a transparent background. The border shorthand comes after border-style none
    ' and so overrides it, giving a 1px border in the foreground colour.
    If EditMode Then
      sb.AppendLine(String.Format("div#{0} textarea", WebsiteUtil.WebSafeName(Name)))
      sb.AppendLine()
      sb.AppendLine("{")
      sb.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(TextPadding)))
      sb.AppendLine(" display: table-cell;")
      sb.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString))
      sb.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(TextProperties.FontFamily)))
      sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(TextProperties.FontSize)))
      sb.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
      sb.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))
      sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
      sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))

      sb.AppendLine(String.Format(" background: {0};", "transparent"))
      sb.AppendLine(String.Format(" border-style: {0};", "none"))
      sb.AppendLine(String.Format(" border: 1px solid {0};", ForegroundColor.ToHTMLHex))

      sb.AppendLine("}")
      sb.AppendLine()
    End If
    Return sb.ToString
  End Function

  ''' <summary>
  ''' Both branches fill $WPC_NAME$ and $TEXT$ and differ only in template file name. The position
  ''' placeholders use ConvertY and ConvertX, and $ZONESETCLASS$ becomes a class attribute with a
  ''' trailing space, or nothing.
  ''' </summary>
  Private Function GeneratedHTML(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As String
    Dim templateFilename As String = ""
    Dim ret As String = ""
    If EditMode Then
      templateFilename = "text_block_editable_html.txt"
      If IgnoreTextOpacity = False Then
        templateFilename = "text_block_with_opacity_editable_html.txt"
      End If
      ret = EmbeddedResource.GetFile(templateFilename, ret)
      ret = ret.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
      ret = ret.Replace("$TEXT$", Me.HtmlText)
    Else
      templateFilename = "formatted_text_html.txt"
      If IgnoreTextOpacity = False Then
        templateFilename = "formatted_text_with_opacity_html.txt"
      End If
      ret = EmbeddedResource.GetFile(templateFilename, ret)
      ret = ret.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
      ret = ret.Replace("$TEXT$", Me.HtmlText)
    End If
    ret = ret.Replace("$TOPY$", String.Format("{0}px", cc.ConvertY(TopY)))
    ret = ret.Replace("$LEFTX$", String.Format("{0}px", cc.ConvertX(LeftX)))
    Dim zclass As String = ""
    If ZoneSetClass <> String.Empty Then
      zclass = String.Format("class='{0}' ", ZoneSetClass)
    End If
    ret = ret.Replace("$ZONESETCLASS$", zclass)
    Return ret
  End Function

  ''' <summary>
  ''' The background image is always resized, never copied as-is, to the box minus the border on
  ''' each side, e.g. Height 120 and BorderSize 2 give ConvertHeight(116); the factory takes height
  ''' before width.
  ''' </summary>
  Private Function GetAdditionalFileList(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As List(Of WebFile)
    Dim nBp As New LayoutPadding(BorderSize)
    Dim AdditionalFiles As New List(Of WebFile)
    If BackgroundImage.FileName.Length <> 0 Then
      Dim nHeight As Integer
      Dim nWidth As Integer

      If nBp.All <> 0 Then
        nHeight = cc.ConvertHeight(Height - (nBp.Top + nBp.Bottom))
        nWidth = cc.ConvertWidth(Width - (nBp.Left + nBp.Right))

      Else
        nHeight = cc.ConvertHeight(Height)
        nWidth = cc.ConvertWidth(Width)
      End If
      Dim fname As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
      Dim BgWebFile As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, fname, nHeight, nWidth, BackgroundImageOptions.ResizingOption)
      AdditionalFiles.Add(BgWebFile)
    End If
    Return AdditionalFiles
  End Function

  ''' <summary>
  ''' Only the background image counts as an external file here, under the same key SetExternalRef
  ''' matches.
  ''' </summary>
  Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
    Dim retval As New List(Of ExternalFileRef)
    If BackgroundImage.FileName.Length <> 0 Then
      Dim r As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
      retval.Add(r)
    End If
    Return retval
  End Function

  Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
    If efr.Name = "BackgroundImage" Then
      BackgroundImage.FileName = efr.FileName
    End If
  End Sub

  ''' <summary>
  ''' The base geometry is converted first, then the padding and text properties through their own
  ''' converters, then the border and radii with ConvertMaintainRatio.
  ''' </summary>
  Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
    MyBase.AdjustCoordinates(cc)
    TextPadding = TextPadding.ConvertCoordinates(cc)
    TextProperties = TextProperties.ConvertCoordinates(cc)
    BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
    BorderSize = cc.ConvertMaintainRatio(BorderSize)

    BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
    BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
    BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
    BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)
    ' Find font sizes in the html text and convert
    Dim nFind As Integer = 0
    ' Matches a run of ASCII digits; it both finds and replaces the number after each font-size
    ' key.
    Dim nRe As New Regex("[0-9]+")
    Do
      ' The search resumes from nFind, so each pass finds the next key at or after the previous
      ' one, and ends when IndexOf returns -1.
      nFind = HtmlText.IndexOf("font-size:", nFind)
      If nFind >= 0 Then
        ' Matching from a start index returns the first digit run at or after the key. In
        ' "font-size: 12px" it is "12", and if ConvertHeight(12) returns 18 the text becomes
        ' "font-size: 18px". Units are not inspected.
        Dim mat As Match = nRe.Match(HtmlText, nFind)
        If mat.Success Then
          Dim n As Integer = -1
          Integer.TryParse(mat.Value, n)
          If n <> -1 Then
            Dim ct As Integer = cc.ConvertHeight(n)
            ' A count of 1 with the same start position rewrites exactly the digits that were just
            ' matched.
            HtmlText = nRe.Replace(HtmlText, ct.ToString, 1, nFind)
          End If

        End If
        ' Skips the ten characters of "font-size:" so the same key is not found again. The
        ' replaced digits lie after the key, so their change in length does not shift this
        ' position.
        nFind = nFind + 10
      End If
    Loop While nFind >= 0
  End Sub

  ''' <summary>
  ''' The HTML and CSS are built from the same EditMode and field values, so the template ids and
  ''' CSS selectors match; no script components are produced.
  ''' </summary>
  Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

    Dim htmlText As String = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
    Dim styles As String = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
    Dim jscript As New List(Of JSComponent)
    Dim addfiles As List(Of WebFile) = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
    Dim ret As New WebsiteComponents With {
      .htmlText = htmlText,
      .styles = styles,
      .JSComponents = jscript,
      .AdditionalFiles = addfiles
        }
    Return ret
  End Function


  Public Shared Function GetInputTagName(NameOfZone As String) As String
    ' Given a name of a zone, give back the input tag name used as the
    ' input tag to be wrapped by the ui-wrapper
    Dim safe As String = WebsiteUtil.WebSafeName(NameOfZone)
    Return String.Format("i{0}", safe)
  End Function

End Class
