' Renders a layout zone as one absolutely positioned div that shows an RSS feed, with optional
' text zones for the feed's main title, item title, description and date, plus any further child
' zones. CreateWebsiteComponents drives the output: it takes the outer div's CSS from
' GeneratedStyles, the feed script from GetJSComponents and the resized background image from
' GetAdditionalFileList. It then asks every child zone, sorted by DisplayIndex, for its own
' components and merges them inside the div. GetExternalRefs and SetExternalRef work as a pair: a
' child's file reference leaves with an "rz_" or "lz_" prefix plus the child's index, and
' SetExternalRef strips that prefix to hand the reference back to the same child.
' AdjustCoordinates rescales border widths and radii along with the base coordinates.
Imports System.Drawing
Imports System.IO
Imports System.Text

Public Class LZCustomRss
  Inherits LayoutZone
  Implements IExternalReferences
  Implements IWebsiteCreator

  ''' <summary>
  ''' An empty FileName means no image; GeneratedStyles, GetAdditionalFileList and GetExternalRefs
  ''' each test FileName.Length to decide whether an image exists.
  ''' </summary>
  Public BackgroundImage As LayoutImage = New LayoutImage

  Public BackgroundImageOptions As LayoutImageOptions = New LayoutImageOptions

  Public BorderRadius As Integer = 0
  ''' <summary>
  ''' Written to CSS only when below 1, so the default of 1 emits no opacity rule.
  ''' </summary>
  Public Opacity As Double = 1
  Public BorderSize As Integer = 0
  Public BorderColor As LayoutColor = New LayoutColor(Color.Black)

  'Text Opacity
  Public TextOpacity As Double = 1

  Public IgnoreTextOpacity As Boolean = True

  'Linear Gradient
  Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
  Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
  Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
  ''' <summary>
  ''' Read only when there is no background image, so an image always wins over the gradient.
  ''' </summary>
  Public GradientEnable As Boolean = False

  'Per corner radius
  Public EnablePerCornerBorderRadius As Boolean = False
  ''' <summary>
  ''' These four radii are used only when EnablePerCornerBorderRadius is set; otherwise the single
  ''' BorderRadius applies, and only when it is nonzero.
  ''' </summary>
  Public BorderRadiusTopLeft As Integer = 0
  Public BorderRadiusTopRight As Integer = 0
  Public BorderRadiusBottomLeft As Integer = 0
  Public BorderRadiusBottomRight As Integer = 0

  Public CustomStyles As String = ""

  Public ScrollAreaWidth As Integer = 0
  Public ScrollAreaHeight As Integer = 0
  ''' <summary>
  ''' Chooses between overflow hidden and overflow auto for the outer div.
  ''' </summary>
  Public OverFlowHidden As Boolean = False

  ' Background Tile Options
  Public BackgroundTileMode As Boolean = False
  Public BackgroundTileScale As Boolean = False
  Public BackgroundTileSize As LayoutArea = New LayoutArea(0, 0, 100, 100)

  ''' <summary>
  ''' Turned into a reload count in GetJSComponents, with a floor of 60 seconds.
  ''' </summary>
  Public RSSUpdateMinutes As Integer = 60
  Public RSSURL As String = ""
  Public MaxCharacters As Integer = 200
  ''' <summary>
  ''' Converted to milliseconds with a floor of 4 seconds before it reaches the script.
  ''' </summary>
  Public ItemRotateSeconds As Integer = 20
  Public ShowAsHtml As Boolean = False


  ' RSS zones
  Public LayoutZoneMainTitle As LZText = Nothing
  ''' <summary>
  ''' Each of these zones may be Nothing. Their order in the arrays built below fixes the "rz_"
  ''' index: main title 0, item title 1, description 2, pub date 3. GetExternalRefs and
  ''' SetExternalRef must keep the same order.
  ''' </summary>
  Public LayoutZoneItemTitle As LZText = Nothing
  Public LayoutZoneItemDescription As LZText = Nothing
  Public LayoutZonePubDate As LZText = Nothing


  'other layout zones in this layoutzone
  Public LayoutZones As List(Of LayoutZone) = New List(Of LayoutZone)


  ''' <summary>
  ''' Builds the single CSS rule for the outer div. The background is taken from the image if there
  ''' is one, else from the gradient if enabled, else from the plain color. Position, size, border
  ''' widths and radii all pass through cc, so layout units become output pixels.
  ''' </summary>
  Private Function GeneratedStyles(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As String
    Dim sbStyle As New System.Text.StringBuilder("")

    sbStyle.AppendLine()
    ' Either way the style targets the plain id, the one the outer div in
    ' CreateWebsiteComponents has.
    If (IgnoreTextOpacity = False) Then
      sbStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Name)}")
    Else
      sbStyle.AppendLine($"div#{WebsiteUtil.WebSafeName(Name)}")
    End If

    sbStyle.AppendLine("{")

    ' The CSS url is outputFilePrefix plus the bare file name, the same name GetAdditionalFileList
    ' gives the resized copy, so the style points at the file that gets written.
    If (Me.BackgroundImage.FileName.Length <> 0) Then
      'imagename

      Dim cssImageFile As String = outputFilePrefix & Path.GetFileName(Me.BackgroundImage.FileName)
      Dim bg As String = WebsiteUtil.MakeCSSBackgroundWithImageStyle(cssImageFile,
                                                                       BackgroundColor,
                                                                       New LayoutPadding(0),
                                                                       Me.BackgroundImageOptions)
      sbStyle.Append(bg)
    Else
      If (Me.GradientEnable = True) Then
        Dim gradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor(),
                                                           Me.GradientLastColor.ToSystemColor(),
                                                           Me.GradientMode)
        sbStyle.Append(WebsiteUtil.MakeCSSBackgroundStyle(gradient))
      Else
        sbStyle.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
      End If
    End If

    sbStyle.AppendLine($" padding: 0px;")
    sbStyle.AppendLine($" color: {ForegroundColor.ToHTMLHex};")
    sbStyle.AppendLine($" top: {cc.ConvertY(TopY)}px;")
    sbStyle.AppendLine($" left: {cc.ConvertX(LeftX)}px;")
    sbStyle.AppendLine($" position: absolute;")
    If (OverFlowHidden) Then
      sbStyle.AppendLine($" overflow: hidden;")
    Else
      sbStyle.AppendLine($" overflow: auto;")
    End If

    sbStyle.AppendLine($" width: {cc.ConvertWidth(Width)}px;")
    sbStyle.AppendLine($" height: {cc.ConvertHeight(Height)}px;")
    If (BorderSize <> 0) Then
      ' border-box keeps the border inside the converted width and height, so adding a border does
      ' not grow the zone on the page.
      sbStyle.AppendLine($" box-sizing: border-box;")
      Dim la As New LayoutPadding(BorderSize)

      'Handling for padding with individual borders
      Dim ma As LayoutPadding
      ma = cc.ConvertPadding(la)
      ' An All of -1 is handled as differing side widths and written as four per-side rules; any
      ' other value becomes one shorthand border.
      Select Case ma.All
        Case -1
          sbStyle.AppendLine($" border-left: {ma.Left}px solid {BorderColor.ToHTMLHex};")
          sbStyle.AppendLine($" border-right: {ma.Right}px solid {BorderColor.ToHTMLHex};")
          sbStyle.AppendLine($" border-top: {ma.Top}px solid {BorderColor.ToHTMLHex};")
          sbStyle.AppendLine($" border-bottom: {ma.Bottom}px solid {BorderColor.ToHTMLHex};")
        Case Else
          sbStyle.AppendLine($" border: {ma.All}px solid {BorderColor.ToHTMLHex};")
      End Select

    End If

    If (EnablePerCornerBorderRadius = True) Then
      ' Every corner radius is scaled with ConvertX, the horizontal conversion, whichever corner
      ' it belongs to.
      sbStyle.AppendLine($" border-top-left-radius: {cc.ConvertX(BorderRadiusTopLeft)}px;")
      sbStyle.AppendLine($" border-top-right-radius: {cc.ConvertX(BorderRadiusTopRight)}px;")
      sbStyle.AppendLine($" border-bottom-left-radius: {cc.ConvertX(BorderRadiusBottomLeft)}px;")
      sbStyle.AppendLine($" border-bottom-right-radius: {cc.ConvertX(BorderRadiusBottomRight)}px;")
    Else
      If (BorderRadius <> 0) Then
        sbStyle.AppendLine($" border-radius: {cc.ConvertX(BorderRadius)}px;")
      End If
    End If

    If (Me.Opacity < 1) Then
      ' Invariant culture keeps a dot as the decimal separator, e.g. 0.5 rather than "0,5", which
      ' CSS would reject.
      sbStyle.AppendLine($" opacity: {Opacity.ToString(Globalization.CultureInfo.InvariantCulture)};")
    End If

    sbStyle.AppendLine("}")
    sbStyle.AppendLine()

    Return sbStyle.ToString
  End Function

  ''' <summary>
  ''' Returns three script parts. The first is a shared variable named after the zone and set to
  ''' null. The second is document-ready code that builds the feed object and calls load_rss. The
  ''' third is the embedded custom_rss_js.txt script with its placeholders filled in. The
  ''' constructor name in the ready code uses the same safe name that replaces $WPC_NAME$.
  ''' </summary>
  Private Function GetJSComponents(cc As CoordConvert, outputFilePrefix As String) As List(Of JSComponent)
    Dim components As List(Of JSComponent) = New List(Of JSComponent)
    Dim safeName As String = WebsiteUtil.WebSafeName(Me.Name)
    Dim docReadyCode As StringBuilder = New StringBuilder
    Dim sharedVars As JSCSharedVars = New JSCSharedVars
    sharedVars.AddVar(safeName & "_myRss", "null")
    components.Add(sharedVars)
    Dim docReady As JSCJQueryDocReadyCode = New JSCJQueryDocReadyCode
    docReadyCode.AppendLine(String.Format("{0}_myRss = new {0}_rss();", safeName))
    docReadyCode.AppendLine($"{safeName}_myRss.load_rss();")
    docReady.SetCode(docReadyCode.ToString)
    components.Add(docReady)
    Dim functions As JSCFunctions = New JSCFunctions
    Dim script As String = ""
    Dim resourceName As String = "custom_rss_js.txt"
    script = EmbeddedResource.GetFile(resourceName, "")
    script = script.Replace("$WPC_NAME$", safeName)

    ' Each row holds a selector kind, a zone and a placeholder. The description zone appears
    ' twice: as a text target ("#p" plus its name) and as a plain element ("#" plus its name) for
    ' HTML output.
    Dim zoneMap(,) As Object = {{"txt", Me.LayoutZoneMainTitle, "$ID_MAIN_TITLE$"},
      {"txt", Me.LayoutZoneItemTitle, "$ID_ITEM_TITLE$"},
      {"txt", Me.LayoutZonePubDate, "$ID_PUB_DATE$"},
      {"txt", Me.LayoutZoneItemDescription, "$ID_DESCRIPTION$"},
      {"normal", Me.LayoutZoneItemDescription, "$ID_DESCRIPTION_HTML$"}
    }
    For i As Integer = 0 To zoneMap.GetUpperBound(0)
      Dim lz As LayoutZone = DirectCast(zoneMap(i, 1), LayoutZone)

      ' A missing zone blanks its placeholder, so the script gets an empty selector instead of a
      ' literal token.
      If (IsNothing(lz) = True) Then
        script = script.Replace(zoneMap(i, 2), "")
        Continue For
      End If
      Dim selector As String = ""
      If (zoneMap(i, 0) = "txt") Then
        selector = $"#p{WebsiteUtil.WebSafeName(lz.Name)}"

      Else
        selector = $"#{WebsiteUtil.WebSafeName(lz.Name)}"
      End If
      script = script.Replace(zoneMap(i, 2), selector)
    Next

    script = script.Replace("$MAX_CHARS$", MaxCharacters)
    script = script.Replace("$RSS_URL$", RSSURL)

    ' Example: 20 seconds gives 20000 ms, while 3 seconds gives 3000 ms, which is raised to 4000.
    Dim updateMS As Integer = ItemRotateSeconds * 1000
    If (updateMS < 4000) Then updateMS = 4000

    Dim reloadMS As Integer = RSSUpdateMinutes * 60 * 1000
    If (reloadMS < 60000) Then reloadMS = 60000 ' minimum of 60 seconds

    ' Dividing with / gives a Double that is rounded when stored as Integer. With the defaults,
    ' 3600000 / 20000 = 180 rotations between reloads; the error count is five minutes' worth,
    ' 300000 / 20000 = 15.
    Dim reloadCount As Integer = reloadMS / updateMS
    Dim reloadCountError As Integer = 300000 / updateMS

    script = script.Replace("$UPDATE_MS$", updateMS.ToString)
    script = script.Replace("$RELOAD_COUNT$", reloadCount.ToString)
    script = script.Replace("$RELOAD_ERROR_COUNT$", reloadCountError.ToString)

    ' IIf picks the literal "true" or "false" text that is put into the script.
    script = script.Replace("$AS_HTML$", IIf((ShowAsHtml = False), "false", "true"))

    functions.AppendCode(script)
    components.Add(functions)
    Return components
  End Function

  ''' <summary>
  ''' Yields at most one file: the background image, scaled to the zone's inner pixel size.
  ''' </summary>
  Private Function GetAdditionalFileList(websiteType As WebsiteCreator.WebSiteTypes,
                                         boptsMask As Integer,
                                         cc As CoordConvert,
                                         outputFilePrefix As String,
                                         EditMode As Boolean) As List(Of WebFile)

    Dim lpad As New LayoutPadding(Me.BorderSize)

    Dim wfl As New List(Of WebFile)
    If (Me.BackgroundImage.FileName.Length <> 0) Then
      Dim il As Integer
      Dim iw As Integer
      'we must resize the image if there is a border around the zone
      If (lpad.All <> 0) Then
        ' The image is sized to exclude the border. For example, a Height of 200 with 5 on top and
        ' 5 on bottom becomes 190 before conversion.
        il = cc.ConvertHeight(Me.Height - (lpad.Top + lpad.Bottom))
        iw = cc.ConvertWidth(Me.Width - (lpad.Left + lpad.Right))
      Else
        il = cc.ConvertHeight(Me.Height)
        iw = cc.ConvertWidth(Me.Width)
      End If
      Dim cssImageFile As String = outputFilePrefix & Path.GetFileName(Me.BackgroundImage.FileName)
      Dim wf As WebFile = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName,
                                                              cssImageFile,
                                                              il,
                                                              iw,
                                                              BackgroundImageOptions.ResizingOption)
      wfl.Add(wf)
    End If

    Return wfl
  End Function

  Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
    Dim externalRefList As New List(Of ExternalFileRef)

    If (Me.BackgroundImage.FileName.Length <> 0) Then
      Dim efr As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
      externalRefList.Add(efr)
    End If

    Dim lzlist As LayoutZone() = {LayoutZoneMainTitle, LayoutZoneItemTitle, LayoutZoneItemDescription, LayoutZonePubDate}

    ' zi is increased before the Nothing check, so the index matches the array position even when
    ' earlier zones are missing, which SetExternalRef depends on.
    Dim zi As Integer = -1
    For Each lz In lzlist
      zi += 1
      If (IsNothing(lz)) Then Continue For
      If (TypeOf lz Is IExternalReferences) Then
        Dim elzlist As List(Of ExternalFileRef) = CType(lz, IExternalReferences).GetExternalRefs()
        If (elzlist.Count <> 0) Then
          ' first rename files so that rz_ names can be processed on the other end
          For Each rrfl As ExternalFileRef In elzlist
            ' For example, a background image on the description zone leaves as
            ' "rz_2_BackgroundImage".
            rrfl.Name = String.Format("rz_{0}_{1}", zi, rrfl.Name)
          Next
          externalRefList.AddRange(elzlist)
        End If

      End If
    Next

    ' Indexes here count positions in LayoutZones, a separate numbering from the "rz_" feed zones.
    zi = -1
    For Each lz In LayoutZones
      zi += 1
      If (TypeOf lz Is IExternalReferences) Then
        Dim ilzlist As List(Of ExternalFileRef) = CType(lz, IExternalReferences).GetExternalRefs()
        If (ilzlist.Count <> 0) Then
          ' first rename files so that lz_ names can be processed on the other end
          For Each rrfl As ExternalFileRef In ilzlist
            rrfl.Name = String.Format("lz_{0}_{1}", zi, rrfl.Name)
          Next
          externalRefList.AddRange(ilzlist)
        End If

      End If
    Next

    Return externalRefList
  End Function

  Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
    ' Only the exact name "BackgroundImage" refers to this zone's own image; prefixed names are
    ' passed to children below.
    If efr.Name = "BackgroundImage" Then
      Me.BackgroundImage.FileName = efr.FileName
    End If

    Dim tlzlist As LayoutZone() = {LayoutZoneMainTitle, LayoutZoneItemTitle, LayoutZoneItemDescription, LayoutZonePubDate}

    ' rss zones support is here
    If efr.Name.StartsWith("rz") Then
      ' The name must split into exactly three parts. A child name that itself contains an
      ' underscore gives more parts, and that reference is not routed.
      Dim efrlst As String() = Split(efr.Name, "_")
      If (efrlst.Length = 3) Then
        Dim zi As Integer = -1
        Integer.TryParse(efrlst(1), zi)
        ' The index must be below the array length; the array order matches GetExternalRefs, so
        ' index 2 reaches the description zone again.
        If (zi <> -1 AndAlso zi < tlzlist.Length) Then
          Dim tlz As IExternalReferences = DirectCast(tlzlist(zi), IExternalReferences)
          efr.Name = efrlst(2)
          tlz.SetExternalRef(efr)
        End If

      End If

    ElseIf efr.Name.StartsWith("lz") Then
      Dim rrefs() As String = Split(efr.Name, "_")
      If (rrefs.Length = 3) Then
        Dim zi As Integer = -1
        Integer.TryParse(rrefs(1), zi)
        ' Same routing for general child zones, checked against the current LayoutZones count.
        If (zi <> -1 AndAlso zi < LayoutZones.Count) Then
          Dim lrz As IExternalReferences = DirectCast(LayoutZones(zi), IExternalReferences)
          efr.Name = rrefs(2)
          lrz.SetExternalRef(efr)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Collects this zone's styles, script and files, then wraps every child zone's HTML in the outer
  ''' div and appends each child's styles, scripts and files to the same result.
  ''' </summary>
  Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes,
                                        boptsMask As Integer,
                                        cc As CoordConvert,
                                        outputFilePrefix As String,
                                        EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

    Dim wc As New WebsiteComponents
    wc.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
    wc.JSComponents = GetJSComponents(cc, outputFilePrefix)
    wc.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

    Dim sb As New StringBuilder


    Dim divID As String = WebsiteUtil.WebSafeName(Me.Name)
    Dim setClass As String = ""
    ' When a set class is given, the outer div also carries it as a class attribute.
    If (Me.ZoneSetClass <> String.Empty) Then
      setClass = $"class='{Me.ZoneSetClass}' "
    End If

    ' Style the outer (bottom) layer to determine the window showing
    sb.AppendLine($"    <div {setClass}id=""{divID}"">")

    ' Non-Nothing feed zones come first, then LayoutZones, and the whole list is sorted by
    ' DisplayIndex.
    Dim lzlist As LayoutZone() = {LayoutZoneMainTitle, LayoutZoneItemTitle, LayoutZoneItemDescription, LayoutZonePubDate}
    Dim telz As New List(Of LayoutZone)
    For Each tlz In lzlist
      If (IsNothing(tlz)) Then Continue For
      telz.Add(tlz)
    Next
    telz.AddRange(Me.LayoutZones)
    Dim telza As LayoutZone() = telz.ToArray
    ' LINQ ordering is stable, so zones with equal DisplayIndex keep list order: feed zones before
    ' the other children.
    Dim lzs = From item In telza Order By item.DisplayIndex

    For Each z In lzs
      ' Children get outputFilePrefix extended with "_" and this div's id, so their file names
      ' differ from this zone's. Each child must implement IWebsiteCreator for the cast to
      ' succeed.
      Dim lzwc As WebsiteComponents = DirectCast(z, IWebsiteCreator).CreateWebsiteComponents(websiteType, boptsMask, cc, $"{outputFilePrefix}_{divID}", EditMode)
      sb.Append(lzwc.htmlText)
      wc.styles += lzwc.styles
      wc.JSComponents.AddRange(lzwc.JSComponents)
      wc.AdditionalFiles.AddRange(lzwc.AdditionalFiles)
    Next


    ' close the outer (bottom) layer
    sb.AppendLine("    </div>")

    wc.htmlText = sb.ToString
    Return wc
  End Function

  ''' <summary>
  ''' After the base conversion, border width and all radii are scaled with ConvertMaintainRatio, so
  ''' they keep their proportion to the zone instead of following one axis.
  ''' </summary>
  Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
    MyBase.AdjustCoordinates(cc)

    Me.BorderRadius = cc.ConvertMaintainRatio(Me.BorderRadius)
    Me.BorderSize = cc.ConvertMaintainRatio(Me.BorderSize)
    BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
    BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
    BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
    BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)
  End Sub

End Class
