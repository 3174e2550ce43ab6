Imports System.Drawing
Imports System.Text

Public Class LZImageNew
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    ' This class is used to replace the older LZImage.  All of the new functionality for image scaling, processing, etc. 
    ' is contained in this class.  All of the old characteristics from LZImage are still contained in this class 
    ' (for forward compatibility).
    '
    ' There is one new piece of functionality added and that is per corner border radius.  Instead of a single border radius, 
    ' the four corners can be adjusted individually.  EnablePerCornerBorderRadius can be used to enable or disable per corner
    ' border radius.   If EnablePerCornerBorderRadius is enabled, BorderRadiusTopLeft, BorderRadiusTopRight, 
    ' BorderRadiusBottomLeft, BorderRadiusBottomRight are used instead of BorderRadius for settings.

    ' Foreground image components.
    Public ForegroundImage As New LayoutImage
    Public ForegroundImageOptions As New LayoutImageOptions

    ' Background image components.
    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions

    ' Deprecated: Background image - maintained for backwards compatibility with the older plozone format.  Superceded by BackgroundImageOptions..
    Public ResizeToFit As Boolean = True
    ' Deprecated: Aspect ratio - maintained for backwards compatibility with the older plozone format, superceded by the BackGroundImageOptions.
    Public MaintainAspectRatio As Boolean = True

    ' Deprecated: Background Border Radius - Use "BorderRadius" Instead
    Public BorderRadius As Integer = 0

    ' Opacity.
    Public Opacity As Double = 1

    ' Border.
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(Color.Black)

    ' Gradient.
    Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False

    ' Improved Border Radius.
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0

    ' Use HTML Resizing.
    Public UseHTMLResizing As Boolean = False
    Public HTMLSourceImageWidth As Integer = 0
    Public HTMLSourceImageHeight As Integer = 0

    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal wsType As WebsiteCreator.WebSiteTypes) As String
        Dim html As New StringBuilder("")
        ' BorderSize applies equally to all four sides.
        Dim bp As New LayoutPadding(BorderSize)

        html.AppendLine()
        html.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        html.AppendLine("{")

        ' Write out the background image style - if there is a background image.
        If BackgroundImage.FileName.Length > 0 Then
            ' Only the file name is kept, not its folder, so two images with the same name in
            ' different folders map to the same output name. This name must match the destination
            ' name that GetAdditionalFileList gives the copied file.
            Dim destFileName As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)

            ' Write out the CSS background with image style - the background color with image above.
            html.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(destFileName, BackgroundColor, New LayoutPadding(0), BackgroundImageOptions))

            ' Override the sizes.
            If UseHTMLResizing AndAlso BackgroundImageOptions.ResizingOption <> ResizingOptions.NoResize Then
                ' The border is subtracted from both sides in layout units before conversion. For
                ' example, Width 200 with BorderSize 5 converts 190.
                Dim availWidth As Integer = cc.ConvertWidth(Width - (bp.Left + bp.Right))
                Dim availHeight As Integer = cc.ConvertHeight(Height - (bp.Top + bp.Bottom))
                Dim computedSize As LayoutSize = New LayoutSize(availWidth, availHeight)
                Select Case BackgroundImageOptions.ResizingOption
                    Case ResizingOptions.MaintainRatio
                        computedSize = ImageScaler.ComputeMaintainAspectRatioSize(BackgroundImage.FileName, availWidth, availHeight, False)
                    Case ResizingOptions.MaintainRatioCrop
                        computedSize = ImageScaler.ComputeMaintainAspectRatioSize(BackgroundImage.FileName, availWidth, availHeight, True)
                End Select

                ' This is appended after the background style, so it takes precedence over any
                ' earlier background-size. For options other than the two ratio modes, the size
                ' stays at the full available area and the image stretches.
                html.AppendLine(String.Format(" background-size: {0}px {1}px;", computedSize.Width, computedSize.Height))
            End If

        Else

            ' See if a gradient is required for the color...
            If GradientEnable Then

                ' A gradient is only used when there is no background image, because the image
                ' branch takes precedence.
                Dim g As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor, GradientLastColor.ToSystemColor, GradientMode)

                ' Write out the CSS background style, this may be a gradient or simple field.
                html.Append(WebsiteUtil.MakeCSSBackgroundStyle(g))

            Else

                ' Write out the CSS background style, this may be a gradient or simple field.
                html.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))

            End If

        End If

        ' Make sure the text is not padded within the block.
        html.AppendLine(" padding: 0px;")

        ' Write out the text color.
        html.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex))

        ' Write out the location.
        html.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        html.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        html.AppendLine(" position: absolute;")
        html.AppendLine(" display: block;")

        ' Write out the dimentions.
        html.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        html.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))

        ' The box-sizing and border properties are only written when BorderSize is nonzero.
        If BorderSize <> 0 Then

            ' These styles will force content inside the container to be offset by the border using the box model.  Use this method rather than
            ' just inflating the div because it will cause the content inside to be inset properly.
            html.AppendLine(String.Format(" box-sizing: border-box;"))
            html.AppendLine(String.Format(" -moz-box-sizing: border-box;"))
            html.AppendLine(String.Format(" -webkit-box-sizing: border-box;"))

            ' Write out the border.
            Dim BorderSizeLayout As LayoutPadding = New LayoutPadding(BorderSize)

            Dim ConvertedBorderSizeLayout As LayoutPadding = cc.ConvertPadding(BorderSizeLayout)

            ' Write out the border.
            Select Case ConvertedBorderSizeLayout.All
                ' A value of -1 for All is written as four separate sides. Any other value is
                ' written as a single border shorthand.
                Case -1
                    html.AppendLine(String.Format(" border-left: {0}px solid {1};", ConvertedBorderSizeLayout.Left, BorderColor.ToHTMLHex))
                    html.AppendLine(String.Format(" border-right: {0}px solid {1};", ConvertedBorderSizeLayout.Right, BorderColor.ToHTMLHex))
                    html.AppendLine(String.Format(" border-top: {0}px solid {1};", ConvertedBorderSizeLayout.Top, BorderColor.ToHTMLHex))
                    html.AppendLine(String.Format(" border-bottom: {0}px solid {1};", ConvertedBorderSizeLayout.Bottom, BorderColor.ToHTMLHex))
                Case Else
                    html.AppendLine(String.Format(" border: {0}px solid {1};", ConvertedBorderSizeLayout.All, BorderColor.ToHTMLHex))
            End Select

        End If

        If EnablePerCornerBorderRadius Then

            ' Output the per corner border radius settings.
            html.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(BorderRadiusTopLeft)))
            html.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(BorderRadiusTopRight)))
            html.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(BorderRadiusBottomLeft)))
            html.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(BorderRadiusBottomRight)))

        Else

            ' Write out the border radius.
            If BorderRadius <> 0 Then
                html.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
            End If

        End If

        ' Write out the Opacity.
        If Opacity < 1 Then
            html.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
        End If

        html.AppendLine("}")
        html.AppendLine()
        Return html.ToString
    End Function

    ''' <summary>
    ''' This has no As clause, so it returns Object and the caller converts the result with CStr.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String)
        Dim htmlFileRes As String = "imagenew_html.txt"

        ' The template holds the $WPC_NAME$, $ZONESETCLASS$ and $INNER_IMAGE$ placeholders.
        ' Replace leaves any placeholder it doesn't find unchanged.
        Dim html As String = EmbeddedResource.GetFile(htmlFileRes, "")

        ' Set the name of the image.
        html = html.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))

        ' Replace the folder (class) name.
        Dim zsCls As String = ""
        If ZoneSetClass <> String.Empty Then
            ' The trailing space separates the class attribute from whatever follows it in the
            ' template. With no zone set class, nothing is inserted.
            zsCls = String.Format("class='{0}' ", ZoneSetClass)
        End If
        html = html.Replace("$ZONESETCLASS$", zsCls)

        Dim bp As LayoutPadding = New LayoutPadding(BorderSize)

        ' Create the inner image.
        If ForegroundImage.FileName.Length > 0 Then

            ' The image file name must consider that HTML required local images to be in the same
            ' directory as the HTML code.
            '
            ' Generates a height, width and image resource for the img tag.  The file must be somewhere in the CSS search path
            ' or the same place as the HTML file.

            Dim imgText As New StringBuilder("<img ")
            ' The "i" prefix keeps the img id different from the div id that the stylesheet
            ' targets.
            imgText.Append(String.Format("id=""i{0}"" ", WebsiteUtil.WebSafeName(Name)))

            ' The src attribute and the WebFile destination built in GetAdditionalFileList use
            ' this same prefix-plus-file-name rule.
            Dim destFileName As String = outputFilePrefix & System.IO.Path.GetFileName(ForegroundImage.FileName)

            Dim marginX As Integer = 0
            Dim marginY As Integer = 0

            ' Allocate in this block if ResizingOption is not set to none.
            If ForegroundImageOptions.ResizingOption <> ResizingOptions.NoResize Then

                ' Get the size available in the image.
                Dim availWidth As Integer = cc.ConvertWidth(Width - (bp.Left + bp.Right))
                Dim availHeight As Integer = cc.ConvertHeight(Height - (bp.Top + bp.Bottom))
                Dim computedSize As LayoutSize = New LayoutSize(availWidth, availHeight)

                Select Case ForegroundImageOptions.ResizingOption

                    Case ResizingOptions.NoResize

                        ' When no resizing option is specified, use the HTML setting to scale the image to the available space.
                        imgText.Append(String.Format(" width=""{0}"" height=""{1}""", availWidth, availHeight))

                    Case ResizingOptions.MaintainRatio
                        computedSize = ImageScaler.ComputeMaintainAspectRatioSize(ForegroundImage.FileName, availWidth, availHeight, False)
                        imgText.Append(String.Format(" width=""{0}"" height=""{1}""", computedSize.Width, computedSize.Height))
                        ' Make sure the image is centered if it does not fill the zoneset.
                        marginX = (availWidth - computedSize.Width) / 2
                        marginY = (availHeight - computedSize.Height) / 2
                        imgText.Append(String.Format(" style='margin-left:{0}px; margin-top:{1}px;'", marginX, marginY))

                    Case ResizingOptions.MaintainRatioCrop
                        computedSize = ImageScaler.ComputeMaintainAspectRatioSize(ForegroundImage.FileName, availWidth, availHeight, True)
                        imgText.Append(String.Format(" width=""{0}"" height=""{1}""", computedSize.Width, computedSize.Height))
                        ' Make sure the image is centered if it does not fill the zoneset.
                        marginX = (availWidth - computedSize.Width) / 2
                        marginY = (availHeight - computedSize.Height) / 2
                        imgText.Append(String.Format(" style='margin-left:{0}px; margin-top:{1}px;'", marginX, marginY))

                    Case Else

                        ' Other resizing options use the HTML setting to scale the image to the available space.
                        imgText.Append(String.Format(" width=""{0}"" height=""{1}""", availWidth, availHeight))

                End Select

            End If


            imgText.Append(String.Format("src=""{0}"" />", outputFilePrefix & System.IO.Path.GetFileName(ForegroundImage.FileName)))

            html = html.Replace("$INNER_IMAGE$", imgText.ToString)

            ' If there is no foreground image, then use a non-breaking space.
        Else

            ' A non-breaking space keeps the div from being empty when there is no foreground
            ' image.
            html = html.Replace("$INNER_IMAGE$", "&nbsp;")

        End If

        Return html

    End Function

    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        Dim fileList As New List(Of WebFile)

        ' Get various padding informaiton.
        Dim bp As LayoutPadding = New LayoutPadding(BorderSize)

        ' Background image - this is keyed to the CSS background style.
        ' to background location.
        If BackgroundImage.FileName.Length > 0 Then
            ' Whether a resized copy is made depends on the deprecated ResizeToFit flag, not on
            ' BackgroundImageOptions. With UseHTMLResizing on, the original is copied and the
            ' browser scales it through background-size.
            If ResizeToFit AndAlso Not UseHTMLResizing Then

                ' ResizeToFit Case

                ' If there is a border, adjust the size for content to take the border values into account.
                Dim availableScaleHeight As Integer
                Dim availableScaleWidth As Integer
                ' With a zero border both branches give the same sizes. The resizable file is
                ' created with height before width.
                If bp.All <> 0 Then
                    availableScaleHeight = cc.ConvertHeight(Height - (bp.Top + bp.Bottom))
                    availableScaleWidth = cc.ConvertWidth(Width - (bp.Left + bp.Right))
                Else
                    availableScaleHeight = cc.ConvertHeight(Height)
                    availableScaleWidth = cc.ConvertWidth(Width)
                End If

                ' Create the output file suffix to the WebFile directives. 
                Dim backImgFileName As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)

                ' Create the resizable image web file item.
                Dim bwf As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, backImgFileName, availableScaleHeight, availableScaleWidth, BackgroundImageOptions.ResizingOption)

                ' Add it to the file list.
                fileList.Add(bwf)

            Else
                ' Non-ResizeToFit Case

                ' Create the output file suffix to the WebFile directives. 
                Dim backImgFileName As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)

                ' Create the WebFile item.
                Dim bwf As WebFile = WebFile.CreateWebFile(BackgroundImage.FileName, backImgFileName)

                ' Add it to the file list.
                fileList.Add(bwf)
            End If
        End If

        ' Create the foreground image additional file entry if there is a foreground image.
        If ForegroundImage.FileName.Length > 0 Then
            ' Create the output file suffix to the WebFile directives. 
            Dim destFileName As String = outputFilePrefix & System.IO.Path.GetFileName(ForegroundImage.FileName)

            ' Create the WebFile item.
            Dim fif As WebFile = WebFile.CreateWebFile(ForegroundImage.FileName, destFileName)

            ' Add it to the file list.
            fileList.Add(fif)
        End If

        Return fileList

    End Function


    ''' <summary>
    ''' The names "BackgroundImage" and "ForegroundImage" must match the strings tested in
    ''' SetExternalRef, or loading won't restore the paths. Empty file names are left out.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim lst As New List(Of ExternalFileRef)

        ' Only add external references for files that actually exist.

        If BackgroundImage.FileName.Length > 0 Then

            Dim efrb As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            lst.Add(efrb)

        End If

        If ForegroundImage.FileName.Length > 0 Then

            Dim efrf As New ExternalFileRef("ForegroundImage", ForegroundImage.FileName)
            lst.Add(efrf)

        End If

        Return lst

    End Function

    ''' <summary>
    ''' A reference with any other name is ignored.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef

        ' Handle the deserialization case.

        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If

        If efr.Name = "ForegroundImage" Then
            ForegroundImage.FileName = efr.FileName
        End If

    End Sub

    ''' <summary>
    ''' The HTML, styles and file list are all built from the same outputFilePrefix, which keeps the
    ''' referenced and copied file names in step.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

        ' Create the components required to create a website.
        Dim wsc As WebsiteComponents = New WebsiteComponents()

        wsc.htmlText = CStr(GeneratedHTML(cc, outputFilePrefix))
        wsc.styles = GeneratedStyles(cc, outputFilePrefix, websiteType)

        ' Return an empty list of javascript components - since this control does not need javascript to handle it.
        wsc.JSComponents = New List(Of JSComponent)

        wsc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wsc
    End Function

    ''' <summary>
    ''' The fields are rewritten in place, so each call scales them again. Opacity and gradient
    ''' settings are not touched.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)

        ' Adjust all of the base zone components.
        MyBase.AdjustCoordinates(cc)

        ' Adjust all of the components in this zone.

        ' These represent fractional values that should be left unchanged.
        Me.BorderRadius = cc.ConvertMaintainRatio(Me.BorderRadius)

        ' These represent fractional values that should be left unchanged.
        Me.BorderSize = cc.ConvertMaintainRatio(Me.BorderSize)

        ' These represent fractional values that should be left unchanged.
        Me.BorderRadiusTopLeft = cc.ConvertMaintainRatio(Me.BorderRadiusTopLeft)
        Me.BorderRadiusTopRight = cc.ConvertMaintainRatio(Me.BorderRadiusTopRight)
        Me.BorderRadiusBottomLeft = cc.ConvertMaintainRatio(Me.BorderRadiusBottomLeft)
        Me.BorderRadiusBottomRight = cc.ConvertMaintainRatio(Me.BorderRadiusBottomRight)

    End Sub

End Class
