' Defines two layout zones that turn their settings into web output: a streaming zone and a
' container zone that holds child zones. The streaming zone copies its geometry and styling into
' an LZVideoMP700 zone, lets that zone build the components, and then adds a generated playlist
' text file whose name both sides derive from the same output prefix. The container zone writes
' its own CSS rule and resized background image, then wraps each child's HTML in its div and
' merges the children's styles, scripts and files into one result. Both zones list background
' images as named external file references so they can be swapped. The container wraps child
' reference names with the child's list position so that SetExternalRef can route a reference back
' to the right child.
Imports System.Text
Imports System.Drawing

''' <summary>
''' class for streaming zone
''' </summary>
''' <remarks></remarks>
Public Class LZMP7XXStream
    Inherits LayoutZone
    Implements IExternalReferences, IWebsiteCreator
    ''' <summary>
    ''' Background image non null if there is a background image to present
    ''' </summary>
    ''' <remarks></remarks>
    Public BackgroundImage As New LayoutImage
    Public BorderSize As Integer = 0
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public VideoMode As Integer = 0
    Public StreamAddress As String = ""

    ''' <summary>
    ''' Returns at most one reference, named "BackgroundImage", and only when a background file name
    ''' is set; an empty name yields an empty list rather than Nothing.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim result As New List(Of ExternalFileRef)
        If BackgroundImage.FileName.Length <> 0 Then
            Dim s As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            result.Add(s)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Accepts only the name produced by GetExternalRefs; any other name is silently ignored.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        Select Case efr.Name
            Case "BackgroundImage"
                BackgroundImage.FileName = efr.FileName
        End Select
    End Sub

    ''' <summary>
    ''' utility function return list of additional files
    ''' </summary>
    ''' <param name="websiteType">WebSiteTypes of output file(s)</param>
    ''' <param name="boptsMask">integer cast of BuildOptionSelectionMask</param>
    ''' <param name="cc">coordinate conversion object</param>
    ''' <param name="outputFilePrefix">prefix for reation of web file name</param>
    ''' <param name="EditMode">true for edit mode</param>
    ''' <returns>list of webfiles</returns>
    ''' <remarks>resultant list is to be placed appended to the WebsiteComponent</remarks>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        ' The name must match PlaylistName set in CreateWebsiteComponents, so a prefix "p1_" gives
        ' "p1_streamPL.txt" on both sides; changing one format string without the other breaks the
        ' link between player and playlist.
        Dim playlistName = String.Format("{0}streamPL.txt", outputFilePrefix)
        Dim playlist As String = GeneratePlaylist()
        Dim result As New List(Of WebFile)
        ' The playlist is shipped as in-memory text; no file is read from disk.
        Dim wfs As WebFile = WebFile.CreateStringDataWebFile(playlistName, playlist)
        result.Add(wfs)
        Return result
    End Function

    ''' <summary>
    ''' Function to create website components for this zone
    ''' </summary>
    ''' <param name="websiteType">WebSiteTypes of output file(s)</param>
    ''' <param name="boptsMask">integer cast of BuildOptionSelectionMask</param>
    ''' <param name="cc">coordinate conversion object</param>
    ''' <param name="outputFilePrefix">prefix for reation of web file name</param>
    ''' <param name="EditMode">true for edit mode</param>
    ''' <returns>list of Website components</returns>
    ''' <remarks>Note additionalFiles if any is WebsiteComponent</remarks>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        ' Copies this zone's position, size, colours, border and video settings onto a video zone
        ' so that it emits the HTML, CSS and scripts, while this class supplies only the stream
        ' playlist.
        Dim vmp700 As New LZVideoMP700() With {.BackgroundColor = Me.BackgroundColor,
                                .BackgroundImage = Me.BackgroundImage,
                                .ForegroundColor = Me.ForegroundColor,
                                .Height = Me.Height,
                                .LeftX = Me.LeftX,
                                .Name = Me.Name,
                                .TopY = Me.TopY,
                                .Width = Me.Width,
                                .Opacity = Me.Opacity,
                                .BorderRadius = Me.BorderRadius,
                                .BorderSize = Me.BorderSize,
                                .VideoMode = Me.VideoMode,
                                .PlaylistFolder = "Html",
                                .PlaylistName = String.Format("{0}streamPL.txt", outputFilePrefix)}
        ' The cast calls the video zone's IWebsiteCreator implementation, and its result becomes
        ' this zone's result.
        Dim result As WebsiteComponents = CType(vmp700, LayoutLib.IWebsiteCreator).CreateWebsiteComponents(websiteType, boptsMask, cc, outputFilePrefix, False)
        ' AddRange needs the returned AdditionalFiles to be a list rather than Nothing; the
        ' playlist is appended after any files the video zone produced.
        result.AdditionalFiles.AddRange(GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, False))
        Return result
    End Function

    ''' <summary>
    ''' Utility function to generate playlist for streaming zones
    ''' </summary>
    ''' <returns>text of playlist</returns>
    ''' <remarks></remarks>
    Private Function GeneratePlaylist() As String
        ' Builds a two-entry playlist: one stream entry covering 0 to 100 on both axes with a very
        ' long duration, followed by a LOOP entry.
        Dim sb As New StringBuilder
        sb.AppendLine("[Control]")
        sb.AppendLine("PlaylistVersion = 2.0")
        sb.AppendLine("[List]")
        ' StreamAddress is inserted verbatim with no escaping; an empty address leaves an empty
        ' field between the commas.
        sb.AppendLine(String.Format("ENTRY1 = STREAM, {0}, xleft=0, yupper=0, xsize=100, ysize=100, duration=999999999", StreamAddress))
        sb.AppendLine("ENTRY2 = LOOP")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' The base class adjusts the common geometry first, and then the border values are scaled with
    ''' ConvertMaintainRatio; Opacity and VideoMode are ratios or modes and stay unscaled.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        Me.BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        Me.BorderSize = cc.ConvertMaintainRatio(BorderSize)
    End Sub

End Class

''' <summary>
''' Multi-Zone class
''' </summary>
Public Class LZMultiZone
    Inherits LayoutZone
    Implements IExternalReferences, IWebsiteCreator

    ''' <summary>
    ''' Background image non null if there is a background image to present
    ''' </summary>
    ''' <remarks></remarks>
    Public BackgroundImage As New LayoutImage
    ''' <summary>
    ''' Supplies the CSS background options and also the resizing option used when the background
    ''' image file is generated.
    ''' </summary>
    Public BackgroundImageOptions As New LayoutImageOptions
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(Color.Black)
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
    Public ScrollAreaWidth As Integer = 0
    Public ScrollAreaHeight As Integer = 0
    Public OverFlowHidden As Boolean = False
    Public BackgroundTileMode As Boolean = False
    Public BackgroundTileScale As Boolean = False
    ''' <summary>
    ''' Child zones in display order; each must implement IWebsiteCreator, or the CType cast in
    ''' CreateWebsiteComponents throws an InvalidCastException.
    ''' </summary>
    Public BackgroundTileSize As New LayoutArea(0, 0, 100, 100)

    Public LayoutZones As New List(Of LayoutZone)

    ''' <summary>
    ''' Utility function to generate website CSS styles for this zone
    ''' </summary>
    ''' <param name="websiteType">WebSiteTypes of output file(s)</param>
    ''' <param name="boptsMask">integer cast of BuildOptionSelectionMask</param>
    ''' <param name="cc">coordinate conversion object</param>
    ''' <param name="outputFilePrefix">prefix for reation of web file name</param>
    ''' <param name="EditMode">true for edit mode</param>
    ''' <returns>string containing styles fragment</returns>
    ''' <remarks></remarks>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, outputFilePrefix As String, ByVal EditMode As Boolean) As String
        ' Emits one CSS rule for this zone's div; its selector matches the id written by
        ' CreateWebsiteComponents.
        Dim result As New StringBuilder("")
        result.AppendLine()
        ' Whether or not text opacity is ignored, the selector for safe name X is div#X, the
        ' id written in the HTML.
        If Me.IgnoreTextOpacity Then
            result.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        Else
            result.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        End If
        result.AppendLine("{")
        ' The background has a fixed precedence: an image wins over a gradient, and a gradient
        ' wins over a plain colour, so GradientEnable has no effect while a background file is
        ' set.
        If Me.BackgroundImage.FileName.Length <> 0 Then
            ' Only the file name part is kept and the prefix is added, so "out_" with
            ' "C:\img\bg.png" gives "out_bg.png", which is the same name GetAdditionalFileList
            ' gives the resized copy.
            Dim backImageFileName As String = outputFilePrefix & System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            result.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(backImageFileName, Me.BackgroundColor, New LayoutPadding(0), Me.BackgroundImageOptions))
        ElseIf Me.GradientEnable = True Then
            Dim grad As LayoutGradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor(), Me.GradientLastColor.ToSystemColor(), Me.GradientMode)
            result.Append(WebsiteUtil.MakeCSSBackgroundStyle(grad))
        Else
            result.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
        End If
        result.AppendLine(" padding: 0px;")
        result.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex()))
        ' Coordinates go through cc, so the CSS holds converted pixels rather than layout units.
        result.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(Me.TopY)))
        result.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(Me.LeftX)))
        result.AppendLine(" position: absolute;")
        If Me.OverFlowHidden = True Then
            result.AppendLine(" overflow: hidden;")
        Else
            result.AppendLine(" overflow: auto;")
        End If
        result.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
        result.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height)))

        If Me.BorderSize <> 0 Then
            ' border-box keeps the border inside the converted width and height, so a border does
            ' not enlarge the zone.
            result.AppendLine(String.Format(" box-sizing: border-box;"))
            Dim lzPadding As New LayoutPadding(Me.BorderSize)
            Dim cPadding As LayoutPadding = cc.ConvertPadding(lzPadding)
            Dim combinedSize As Integer = cPadding.All
            ' A value of -1 from All is handled as unequal sides, and each side is then written
            ' separately; otherwise one shorthand border rule is used.
            If combinedSize = -1 Then
                result.AppendLine(String.Format(" border-left: {0}px solid {1};", cPadding.Left, Me.BorderColor.ToHTMLHex()))
                result.AppendLine(String.Format(" border-right: {0}px solid {1};", cPadding.Right, Me.BorderColor.ToHTMLHex()))
                result.AppendLine(String.Format(" border-top: {0}px solid {1};", cPadding.Top, Me.BorderColor.ToHTMLHex()))
                result.AppendLine(String.Format(" border-bottom: {0}px solid {1};", cPadding.Bottom, Me.BorderColor.ToHTMLHex()))
            Else
                result.AppendLine(String.Format(" border: {0}px solid {1};", combinedSize, Me.BorderColor.ToHTMLHex()))
            End If
        End If

        ' Per-corner radii take precedence over BorderRadius when enabled; every radius is
        ' converted with ConvertX, that is, the horizontal scale.
        If Me.EnablePerCornerBorderRadius Then
            result.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopLeft)))
            result.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopRight)))
            result.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomLeft)))
            result.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomRight)))
        ElseIf Me.BorderRadius <> 0 Then
            result.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(Me.BorderRadius)))
        End If

        ' Full opacity writes no rule; InvariantCulture keeps a decimal point, so 0.5 is written
        ' as "0.5" even under cultures that use a comma.
        If Me.Opacity < 1.0 Then
            result.AppendLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.Opacity))
        End If

        result.AppendLine("}")
        result.AppendLine()
        Return result.ToString()
    End Function

    ''' <summary>
    ''' utility function return list of additional files
    ''' </summary>
    ''' <param name="websiteType">WebSiteTypes of output file(s)</param>
    ''' <param name="boptsMask">integer cast of BuildOptionSelectionMask</param>
    ''' <param name="cc">coordinate conversion object</param>
    ''' <param name="outputFilePrefix">prefix for reation of web file name</param>
    ''' <param name="EditMode">true for edit mode</param>
    ''' <returns>list of webfiles</returns>
    ''' <remarks>resultant list is to be placed appended to the WebsiteComponent</remarks>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        ' The border is taken off both sides before the image is resized, because with border-box
        ' the background sits inside it.
        Dim borderPad As New LayoutPadding(Me.BorderSize)
        Dim result As New List(Of WebFile)
        If Me.BackgroundImage.FileName.Length <> 0 Then
            Dim convHeight As Integer
            Dim convWidth As Integer
            If borderPad.All <> 0 Then
                ' The subtraction happens in layout units before conversion; for example, Height
                ' 200 with BorderSize 5 converts 190.
                convHeight = cc.ConvertHeight(Me.Height - (borderPad.Top + borderPad.Bottom))
                convWidth = cc.ConvertWidth(Me.Width - (borderPad.Left + borderPad.Right))
            Else
                convHeight = cc.ConvertHeight(Me.Height)
                convWidth = cc.ConvertWidth(Me.Width)
            End If
            Dim backImageFileName As String = outputFilePrefix & System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            ' The source path is the full original file name and the target is the prefixed name
            ' used in the CSS; note that height is passed before width.
            Dim image As WebFile = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, backImageFileName, convHeight, convWidth, Me.BackgroundImageOptions.ResizingOption)
            result.Add(image)
        End If
        Return result
    End Function

    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim result As New List(Of ExternalFileRef)
        If BackgroundImage.FileName.Length <> 0 Then
            Dim s As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            result.Add(s)
        End If
        ' The index advances for every child, including children without references, so it always
        ' equals the child's position in LayoutZones.
        Dim index As Integer = -1
        For Each lz As LayoutZone In Me.LayoutZones
            index += 1
            If TypeOf lz Is IExternalReferences Then
                Dim exrlf As IExternalReferences = CType(lz, IExternalReferences)
                Dim l As List(Of ExternalFileRef) = exrlf.GetExternalRefs()
                ' adjust name as wrapper
                If l.Count <> 0 Then
                    For Each efr In l
                        ' Wraps the child's names, so child 2's background becomes
                        ' "lz_2_BackgroundImage"; this changes the Name on the objects the child
                        ' returned.
                        efr.Name = String.Format("lz_{0}_{1}", index, efr.Name)
                    Next
                    result.AddRange(l)
                End If
            End If
        Next
        Return result
    End Function

    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        Select Case efr.Name
            Case "BackgroundImage"
                BackgroundImage.FileName = efr.FileName
        End Select
        ' Routes wrapped names back to a child by splitting on "_"; only names with exactly three
        ' parts are routed, so a doubly wrapped name such as "lz_1_lz_0_BackgroundImage" splits
        ' into five parts and is ignored here.
        If efr.Name.StartsWith("lz") Then
            Dim parts() As String = Split(efr.Name, "_")
            If parts.Length = 3 Then
                Dim zoneIndex As Integer = -1
                Integer.TryParse(parts(1), zoneIndex)
                If zoneIndex <> -1 AndAlso zoneIndex < LayoutZones.Count Then
                    ' The target child must implement IExternalReferences, or this cast throws.
                    Dim lz As IExternalReferences = CType(LayoutZones(zoneIndex), IExternalReferences)
                    ' The wrapper is removed from the passed object before it is forwarded, so the
                    ' caller's ExternalFileRef keeps the child's plain name afterwards.
                    efr.Name = parts(2)
                    lz.SetExternalRef(efr)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Function to create website components for this zone
    ''' </summary>
    ''' <param name="websiteType">WebSiteTypes of output file(s)</param>
    ''' <param name="boptsMask">integer cast of BuildOptionSelectionMask</param>
    ''' <param name="cc">coordinate conversion object</param>
    ''' <param name="outputFilePrefix">prefix for reation of web file name</param>
    ''' <param name="EditMode">true for edit mode</param>
    ''' <returns>list of Website components</returns>
    ''' <remarks>Note additionalFiles if any is WebsiteComponent</remarks>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        ' Starts from this zone's own CSS and files, and then appends each child's output in list
        ' order.
        Dim result As New WebsiteComponents
        result.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        result.JSComponents = New List(Of JSComponent)
        result.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Dim htmlZone As New System.Text.StringBuilder()
        Dim zoneId As String = WebsiteUtil.WebSafeName(Me.Name)
        Dim zoneClass As String = ""
        ' An empty ZoneSetClass leaves out the class attribute entirely; otherwise the attribute
        ' ends in a space so it sits cleanly before the id.
        If Me.ZoneSetClass <> String.Empty Then
            zoneClass = String.Format("class='{0}' ", Me.ZoneSetClass)
        End If
        ' The id is the same web-safe name used in the CSS selector from GeneratedStyles.
        htmlZone.AppendLine(String.Format("    <div {0}id=""{1}"">", zoneClass, zoneId))
        For Each layoutZone As LayoutZone In LayoutZones
            Dim creator As IWebsiteCreator = CType(layoutZone, IWebsiteCreator)
            ' Each child gets this zone's id appended to the prefix, such as "p_Main" for prefix
            ' "p" and zone id "Main", so file names from different containers do not collide.
            Dim internalResult As WebsiteComponents = creator.CreateWebsiteComponents(websiteType, boptsMask, cc, String.Format("{0}_{1}", outputFilePrefix, zoneId), EditMode)

            ' Child HTML is nested inside this div in list order; the child's JSComponents and
            ' AdditionalFiles must be lists, not Nothing, for AddRange to work.
            htmlZone.Append(internalResult.htmlText)
            result.styles &= internalResult.styles
            result.JSComponents.AddRange(internalResult.JSComponents)
            result.AdditionalFiles.AddRange(internalResult.AdditionalFiles)
        Next
        htmlZone.AppendLine("    </div>")
        result.htmlText = htmlZone.ToString()
        Return result
    End Function

    ''' <summary>
    ''' After the base adjustment, both the single radius and the four per-corner radii are scaled,
    ''' so switching EnablePerCornerBorderRadius later still uses adjusted values.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        Me.BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        Me.BorderSize = cc.ConvertMaintainRatio(BorderSize)

        Me.BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        Me.BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        Me.BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        Me.BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)

    End Sub
End Class
