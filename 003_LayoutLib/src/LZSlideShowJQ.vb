' Turns a list of images into a jQuery Cycle slideshow zone on a generated website.
' CreateWebsiteComponents is the entry point. It gathers the HTML (an outer div with one child div
' per image), the CSS (the zone's position plus each slide's background image, border, corner
' radius and opacity), the JavaScript components, and the image files to copy or resize. Child
' ids, CSS selectors and output file names all come from the web-safe zone name, the image's list
' position and outputFilePrefix, so these must stay in step. Images are exposed as "Image N"
' external references for relinking, and an enabled dynamic data property picks the shown slide
' instead of the timer.
Imports System.IO
Imports System.Drawing
Public Class LZSlideShowJQ
    Inherits LayoutZone
    Implements IExternalReferences, IWebsiteCreator, IDynamicData

    ''' <summary>
    ''' Slides in display order; a slide's position here is its child div suffix, its CSS selector
    ''' suffix and its "Image N" reference index.
    ''' </summary>
    Public ImageList As List(Of LayoutImage)
    Public ImageOptions As LayoutImageOptions
    Public ImagePadding As LayoutPadding
    ''' <summary>
    ''' Milliseconds each slide stays up, passed to Cycle as timeout unless dynamic data drives the
    ''' slides.
    ''' </summary>
    Public TimerMS As Integer
    Public ResizeToFit As Boolean
    Public MaintainAspectRatio As Boolean

    'geometry helpers
    Public BorderRadius As Integer
    Public Opacity As Double

    Public BorderSize As Integer
    Public BorderColor As LayoutColor

    'Additional corner rounding
    Public EnablePerCornerBorderRadius As Boolean
    Public BorderRadiusTopLeft As Integer
    Public BorderRadiusTopRight As Integer
    Public BorderRadiusBottomLeft As Integer
    Public BorderRadiusBottomRight As Integer

    ' specific properties here
    Public SlideEffect As SlideEffectTypes

    ''' <summary>
    ''' Member names are written verbatim as the Cycle fx option, so renaming a member changes the
    ''' effect name sent to the plugin.
    ''' </summary>
    Enum SlideEffectTypes
        blindX
        blindY
        blindZ
        cover
        curtainX
        curtainY
        fade
        fadeZoom
        growX
        growY
        scrollUp
        scrollDown
        scrollLeft
        scrollRight
        scrollHorz
        scrollVert
        shuffle
        slideX
        slideY
        toss
        turnUp
        turnDown
        turnLeft
        turnRight
        uncover
        wipe
        zoom
    End Enum

#Region "Optional website creator interface"

    Public Sub New()
        ImageList = New List(Of LayoutImage)
        ImageOptions = New LayoutImageOptions
        ImagePadding = New LayoutPadding(0)

        ' Default of 20500 ms, roughly twenty seconds per slide.
        TimerMS = 20500
        ResizeToFit = True
        MaintainAspectRatio = True


        ' these should be set in the zoneData file
        BorderRadius = 0 'defaults
        Opacity = 1.0 'defaults

        BorderSize = 0 'defaults
        BorderColor = New LayoutColor(Color.Black)

        'Additional corner rounding
        EnablePerCornerBorderRadius = False
        BorderRadiusTopLeft = 0
        BorderRadiusTopRight = 0
        BorderRadiusBottomLeft = 0
        BorderRadiusBottomRight = 0

        SlideEffect = SlideEffectTypes.fade

        ' Must be created here because every dynamic data method and GetJSComponents enumerate it
        ' without a null check.
        DynamicDataProperties = New List(Of DynamicDataProperty)

    End Sub

    ''' <summary>
    ''' Builds one rule for the outer zone div and one rule per image for its child div; pixel
    ''' values pass through cc so they match the converted layout.
    ''' </summary>
    Private Function GeneratedStyles(cc As CoordConvert, ByVal outputFilePrefix As String, ByVal wsType As WebsiteCreator.WebSiteTypes) As String
        Dim ss As New System.Text.StringBuilder("")
        Dim outerPad As New LayoutPadding(Me.BorderSize)

        ss.AppendLine()
        ' The selector must match the id written by GeneratedHTML, both built from
        ' WebSafeName(Me.Name).
        ss.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Me.Name)))
        ss.AppendLine("{")

        ss.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))

        ss.AppendLine(" padding: 0px;")
        ss.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex))

        ss.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(Me.LeftX)))
        ss.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(Me.TopY)))
        ss.AppendLine(String.Format(" position: absolute;"))

        ' Positions the zone absolutely at its converted left and top and sizes it to the
        ' converted zone width and height.
        ss.AppendLine(String.Format(" display: table;"))
        ss.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
        ss.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height)))

        ss.AppendLine("}")

        ss.AppendLine()

        If Me.ImageList.Count > 0 Then
            Dim count As Integer = 0

            For Each limg As LayoutImage In Me.ImageList

                ss.AppendLine()
                ' The suffix counts from 0 in list order, matching the loop index in
                ' GeneratedHTML, so a slide's CSS attaches to its own div.
                ss.AppendLine(String.Format("div#{0}_{1}", WebsiteUtil.WebSafeName(Me.Name), count))
                ss.AppendLine("{")
                ss.AppendLine(" padding: 0px;")

                ' An image with an empty file name gets only the background colour and no image
                ' reference.
                If (limg.FileName.Length >= 1) Then
                    ' Same prefix-plus-file-name rule as GetAdditionalFileList, so the CSS points
                    ' at the file that is written out; two images with the same file name in
                    ' different folders map to one output name.
                    Dim boFileName As String = outputFilePrefix & Path.GetFileName(limg.FileName)
                    ss.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(boFileName, Me.BackgroundColor, New LayoutPadding(0), ImageOptions))
                Else
                    ss.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
                End If

                ss.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex))

                ss.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
                ss.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height)))
                ss.AppendLine(String.Format(" min-width: {0}px;", cc.ConvertWidth(Me.Width)))
                ss.AppendLine(String.Format(" min-height: {0}px;", cc.ConvertHeight(Me.Height)))

                ' border-box keeps the border inside the width and height, so a bordered slide
                ' stays the size of the zone.
                If (Me.BorderSize <> 0) Then
                    ss.AppendLine(String.Format(" -webkit-box-sizing: border-box;"))
                    ss.AppendLine(String.Format(" -moz-box-sizing: border-box;"))
                    ss.AppendLine(String.Format(" box-sizing: border-box;"))
                    Dim origPad As LayoutPadding = New LayoutPadding(Me.BorderSize)
                    Dim boPad As LayoutPadding = cc.ConvertPadding(origPad)
                    Dim all = (boPad.All)
                    ' A converted padding whose sides differ needs one border rule per side;
                    ' otherwise the shorthand uses the shared width.
                    If (all = -1) Then
                        'Not all are the same, print each one
                        ss.AppendLine(String.Format(" border-left: {0}px solid {1};", boPad.Left, Me.BorderColor.ToHTMLHex))
                        ss.AppendLine(String.Format(" border-right: {0}px solid {1};", boPad.Right, Me.BorderColor.ToHTMLHex))
                        ss.AppendLine(String.Format(" border-top: {0}px solid {1};", boPad.Top, Me.BorderColor.ToHTMLHex))
                        ss.AppendLine(String.Format(" border-bottom: {0}px solid {1};", boPad.Bottom, Me.BorderColor.ToHTMLHex))

                    Else
                        'All are the same, can use "border" style
                        ss.AppendLine(String.Format(" border: {0}px solid {1};", all, Me.BorderColor.ToHTMLHex))
                    End If

                End If

                ' Per-corner radii replace the single radius; all corners scale with ConvertX, the
                ' horizontal conversion.
                If (Me.EnablePerCornerBorderRadius = True) Then
                    ss.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopLeft)))
                    ss.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopRight)))
                    ss.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomLeft)))
                    ss.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomRight)))
                Else
                    If (Me.BorderRadius <> 0) Then
                        ss.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(Me.BorderRadius)))
                    End If
                End If

                ' Opacity is emitted only when below 1. The invariant culture keeps the decimal
                ' point, so 0.5 prints as "0.5" and not "0,5".
                If (Me.Opacity < 1) Then
                    ss.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.Opacity))
                End If

                ss.AppendLine("}")
                ss.AppendLine()


                'increment our image count
                count = count + 1
            Next


        End If

        Return ss.ToString
    End Function

    ''' <summary>
    ''' Each child div holds a non-breaking space so it has content; the outer div is what Cycle is
    ''' attached to.
    ''' </summary>
    Private Function GeneratedHTML(cc As CoordConvert, ByVal outputFilePrefix As String)
        Dim ss As New System.Text.StringBuilder("")

        Dim safeName As String = WebsiteUtil.WebSafeName(Me.Name)
        ss.AppendLine(String.Format("    <div id=""{0}"">", safeName))

        For i As Integer = 0 To Me.ImageList.Count - 1
            ss.AppendLine(String.Format("      <div id=""{0}_{1}"">&nbsp;</div>", WebsiteUtil.WebSafeName(Me.Name), i))

        Next
        ss.AppendLine("    </div>")

        Return ss.ToString
    End Function


    ''' <summary>
    ''' Produces the components in order: the optional dynamic data code, the Cycle plugin script,
    ''' then the document-ready call that starts the slideshow.
    ''' </summary>
    Private Function GetJSComponents(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of JSComponent)

        Dim result As New List(Of JSComponent)
        Dim safeName As String = WebsiteUtil.WebSafeName(Me.Name)

        Dim JQueryParams As New System.Text.StringBuilder()


        ' Built first, because whether it exists decides the timeout below.
        Dim dynDataComponent = GetDynamicDataJSComponent()
        If Not IsNothing(dynDataComponent) Then
            result.Add(dynDataComponent)
        End If

        Dim jsComp = New JSCJQueryPlugin
        jsComp.ExternalScript = "jquery.cycle.all.js"

        result.Add(jsComp)

        'Create Document ready JS code block
        Dim jsCode = New JSCJQueryDocReadyCode

        ' Doubled braces are String.Format escapes that emit a literal "{". The output reads like
        ' " $('#zone').cycle({ fx:'fade', timeout:20500 });".
        JQueryParams.AppendLine(String.Format(" $('#{0}').cycle({{", safeName))
        JQueryParams.AppendLine(String.Format("  fx:'{0}',", SlideEffect.ToString))
        If IsNothing(dynDataComponent) Then
            JQueryParams.AppendLine(String.Format("  timeout:{0}", TimerMS))
        Else
            ' A timeout of 0 stops Cycle from advancing on its own, leaving slide changes to the
            ' dynamic data code.
            JQueryParams.AppendLine(String.Format("  timeout:{0}", 0))
        End If
        JQueryParams.AppendLine(" });")

        jsCode.SetCode(JQueryParams.ToString)
        result.Add(jsCode)

        Return result
    End Function

    ''' <summary>
    ''' Lists one output file per image, named outputFilePrefix plus the source file name, resized
    ''' to the slide area when ResizeToFit is set.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        Dim result As List(Of WebFile) = New List(Of WebFile)
        Dim boPad As New LayoutPadding(Me.BorderSize)

        Dim boFileName As String = ""
        Dim webFileRef As WebFile
        Dim height As Integer = 0
        Dim width As Integer = 0

        For Each lImg In Me.ImageList
            'Adjust for borderSize
            If boPad.All Then
                height = cc.ConvertHeight(Me.Height - (boPad.Top + boPad.Bottom))
                width = cc.ConvertWidth(Me.Width - (boPad.Left + boPad.Right))
            Else
                height = cc.ConvertHeight(Me.Height)
                width = cc.ConvertWidth(Me.Width)
            End If

            boFileName = outputFilePrefix & Path.GetFileName(lImg.FileName)

            If (Me.ResizeToFit = True) Then
                ' Resizes to the converted slide height and width using the shared ImageOptions
                ' resizing option.
                webFileRef = WebFile.CreateResizableImageWebFile(lImg.FileName, boFileName, height, width, Me.ImageOptions.ResizingOption)
                result.Add(webFileRef)
            Else
                webFileRef = WebFile.CreateWebFile(lImg.FileName, boFileName)
                result.Add(webFileRef)
            End If

        Next

        Return result
    End Function

#End Region


#Region "External File Ref Support"
    ''' <summary>
    ''' Names are "Image 0", "Image 1" and so on in list order; SetExternalRef relies on that suffix
    ''' to find the image again. An empty list gives an empty result.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of LayoutLib.ExternalFileRef) Implements LayoutLib.IExternalReferences.GetExternalRefs
        Dim fileRefs As New List(Of ExternalFileRef)

        If ImageList.Count >= 1 Then
            'output stuff to write out the images in the slides
            Dim i As Integer = 0
            For Each limg As LayoutImage In Me.ImageList
                'create and add an external file ref
                Dim eir As New ExternalFileRef("Image " & i, limg.FileName)
                i = i + 1
                fileRefs.Add(eir)
            Next
        End If

        Return fileRefs
    End Function


    ''' <summary>
    ''' Parses the index after the last space in the name and replaces that image's file name. Names
    ''' without a space, a number, or an index in range are ignored.
    ''' </summary>
    Public Sub SetExternalRef(efr As LayoutLib.ExternalFileRef) Implements LayoutLib.IExternalReferences.SetExternalRef

        If (efr.Name.Contains("Image")) Then
            Dim iPos As Integer = efr.Name.LastIndexOf(" "c)
            If (iPos <> -1) Then
                ' The substring keeps the leading space, which Integer.TryParse accepts by
                ' default, so " 3" parses as 3.
                Dim iStr As String = efr.Name.Substring(iPos)
                Dim id As Integer = -1
                If (Integer.TryParse(iStr, id)) Then
                    'we have an Id.  use it to set the proper Image
                    If (id >= 0) AndAlso id < ImageList.Count Then
                        ImageList(id).FileName = efr.FileName
                    End If

                End If
            End If

        End If
    End Sub
#End Region

#Region "IWebsiteCreator Implementation"


    ''' <summary>
    ''' In HTML preview no JS components are set, so the slideshow script isn't emitted there; HTML,
    ''' styles and additional files are produced for every type.
    ''' </summary>
    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As LayoutLib.CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements LayoutLib.IWebsiteCreator.CreateWebsiteComponents
        Dim result As New WebsiteComponents
        result.htmlText = GeneratedHTML(cc, outputFilePrefix)
        result.styles = Me.GeneratedStyles(cc, outputFilePrefix, websiteType)
        If (websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW) Then
            result.JSComponents = GetJSComponents(cc, outputFilePrefix)
        End If
        result.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return result
    End Function

#End Region

    ''' <summary>
    ''' After the base class adjusts position and size, border widths and radii are rescaled the
    ''' same way; each call applies the conversion again to the current values.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As LayoutLib.CoordConvert)
        MyBase.AdjustCoordinates(cc)

        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)
        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)

    End Sub

#Region "Dynamic Data Support"

    ''' <summary>
    ''' The only supported property is "image_index", typed "index". AddDynamicDataProperty copies
    ''' the type from this list.
    ''' </summary>
    Public Shared Function GetSupportedDynamicDataProperties()
        Dim dynDataProps As New List(Of DynamicDataProperty)

        dynDataProps.Add(New DynamicDataProperty("image_index", "index"))

        Return dynDataProps

    End Function

    Public DynamicDataProperties As List(Of DynamicDataProperty)

    ''' <summary>
    ''' Updates the data name and enabled flag of an existing property with this name. Otherwise it
    ''' adds the property only if it is supported, and unknown names are dropped without error.
    ''' </summary>
    Public Sub AddDynamicDataProperty(PropertyName As String, DataName As String, Enabled As Boolean) Implements LayoutLib.IDynamicData.AddDynamicDataProperty

        Dim propList() As String = {"image_index"}


        'Look for existing property
        For Each prop In DynamicDataProperties

            If (prop.PropertyName = PropertyName) Then
                'found it
                prop.DataName = DataName
                prop.Enabled = Enabled
                Exit Sub
            End If
        Next

        'Add it if not existing
        Dim supportedProperties As List(Of DynamicDataProperty) = GetSupportedDynamicDataProperties()

        For Each suppProp In supportedProperties
            If (suppProp.PropertyName = PropertyName) Then
                ' The type comes from the supported entry, not from the caller.
                DynamicDataProperties.Add(New DynamicDataProperty(PropertyName, suppProp.Type, DataName, Enabled))
                Exit Sub
            End If
        Next

    End Sub

    Public Function GetDynamicDataProperties() As System.Collections.Generic.List(Of LayoutLib.DynamicDataProperty) Implements LayoutLib.IDynamicData.GetDynamicDataProperties
        Return DynamicDataProperties

    End Function

    Public Sub RemoveAllDynamicDataProperties() Implements LayoutLib.IDynamicData.RemoveAllDynamicDataProperties
        DynamicDataProperties.Clear()

    End Sub

    ''' <summary>
    ''' Removes only the first property with a matching name.
    ''' </summary>
    Public Sub RemoveDynamicDataProperty(PropertyName As String) Implements LayoutLib.IDynamicData.RemoveDynamicDataProperty

        For Each dataProp In DynamicDataProperties

            If (dataProp.PropertyName = PropertyName) Then
                'found it
                DynamicDataProperties.Remove(dataProp)
                ' Leaving right after Remove keeps the For Each from advancing over a list it has
                ' just modified, which would throw.
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing unless some enabled, supported property produced code, so disabled entries
    ''' leave the timer running.
    ''' </summary>
    Private Function GetDynamicDataJSComponent() As JSCDynamicData

        Dim jsParams As New System.Text.StringBuilder

        For Each prop In DynamicDataProperties
            If (prop.Enabled) Then
                'Handle the valid ones

                Select Case prop.PropertyName
                    Case "image_index"
                        ' For DataName "idx" this emits "$('#zone').cycle(Number(data['idx']));",
                        ' which jumps Cycle to the slide at that numeric index.
                        jsParams.AppendLine(String.Format("$('#{0}').cycle(Number(data['{1}']));", WebsiteUtil.WebSafeName(Name), prop.DataName))
                End Select
            End If
        Next

        If jsParams.Length > 0 Then
            Dim result As New JSCDynamicData
            result.SetCode(jsParams.ToString)
            Return result
        End If

        Return Nothing

    End Function

#End Region

End Class
