' Composes a fixed-size canvas out of rectangular sub-panels and renders it to a GDI+ bitmap. Each
' Add method builds one SubPanel record and appends it to a shared list. A record holds the panel
' type, position, size, colors, optional image, text settings, border, opacity and gradient. Image
' files named by a LayoutImage are loaded when the panel is added, and layout-style font names and
' alignments are mapped to the local enums at the same time. GenerateBitmapImage later walks the
' list in the order the panels were added, painting each one over the background fill and over
' earlier panels, then scales the finished canvas to the requested output size. Helpers for
' rounded corners, opacity, gradients and font mapping serve that renderer.
Option Explicit On
Option Infer Off
Imports System.Drawing.Drawing2D

Public Class LayoutGraphicsPanel

    ''' <summary>
    ''' These are only starting values; the constructor replaces both with its arguments. They fix
    ''' the size of the internal canvas that GenerateBitmapImage draws on before any output scaling.
    ''' </summary>
    Private mHeight As Integer = 762
    Private mWidth As Integer = 1018
    Public ReadOnly Property Width() As Integer
        Get
            Return mWidth
        End Get
    End Property
    Public ReadOnly Property Height() As Integer
        Get
            Return mHeight
        End Get
    End Property
    ''' <summary>
    ''' Color that fills the whole canvas before any panel is drawn. The three-argument
    ''' GenerateBitmapImage overwrites it, so a color passed there also applies to every later
    ''' render.
    ''' </summary>
    Private mBackgroundColor As Color = Color.Black
    Public Property BackgroundColor() As Color
        Get
            Return mBackgroundColor
        End Get
        Set(ByVal value As Color)
            mBackgroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' Panels are kept in draw order. GenerateBitmapImage paints them in the order they were added,
    ''' so a panel added later covers earlier ones wherever they overlap.
    ''' </summary>
    Private mSubPanels As List(Of SubPanel)

    ''' <summary>
    ''' Sets the logical canvas size that all panel coordinates are measured in. The list must be
    ''' created here because every Add method appends to it.
    ''' </summary>
    Public Sub New(ByVal width As Integer, ByVal height As Integer)
        MyBase.New()
        mWidth = width
        mHeight = height
        mSubPanels = New List(Of SubPanel)
    End Sub

    ''' <summary>
    ''' Stores the caller's SubPanel object itself, without validation, so later changes to that
    ''' object show up in the next render. Panels with zero or negative width or height are kept but
    ''' skipped when drawing.
    ''' </summary>
    Public Sub AddSubPanel(ByVal sp As SubPanel)
        mSubPanels.Add(sp)
    End Sub

    ''' <summary>
    ''' Convenience overload: it replaces the stored background color permanently, then renders
    ''' through the two-argument overload.
    ''' </summary>
    Public Function GenerateBitmapImage(ByVal outputWidth As Integer, ByVal outputHeight As Integer, ByVal bgcolor As Color) As Bitmap
        mBackgroundColor = bgcolor
        Return GenerateBitmapImage(outputWidth, outputHeight)
    End Function

    ''' <summary>
    ''' A Nothing image makes a blank panel, which the renderer fills with bgcolor only. Any other
    ''' image makes an image panel, drawn according to resizeMode and imgAlign.
    ''' </summary>
    Public Sub AddImagePanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal img As Image, ByVal resizeMode As imageResizeMode, ByVal imgAlign As imageAlign, ByVal bgcolor As Color)
        Dim sp As New SubPanel
        If IsNothing(img) Then
            sp.spType = subPanelType.blank
        Else
            sp.spType = subPanelType.image
        End If
        sp.align = imgAlign
        sp.resize = resizeMode
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = img
        sp.bgcolor = bgcolor
        AddSubPanel(sp)
    End Sub

    ''' <summary>
    ''' Solid rectangle of bgcolor. Alignment, resize mode and text are left unset because the blank
    ''' case in the renderer reads none of them.
    ''' </summary>
    Public Sub AddBlankPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgcolor As Color)
        Dim sp As New SubPanel
        sp.spType = subPanelType.blank
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = Nothing
        sp.bgcolor = bgcolor
        AddSubPanel(sp)
    End Sub

    ''' <summary>
    ''' Text over an optional background Image. The renderer draws that image only when resizeMode
    ''' is width_and_height, stretching it to the panel. With no image, the panel is filled with
    ''' bgcolor before the text is drawn.
    ''' </summary>
    Public Sub AddTextPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgImage As Image, ByVal resizeMode As imageResizeMode, ByVal imgAlign As imageAlign, ByVal fgcolor As Color, ByVal bgcolor As Color, ByVal textP As TextProperties)
        Dim sp As New SubPanel
        sp.spType = subPanelType.text
        sp.align = imgAlign
        sp.resize = resizeMode
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = bgImage
        sp.textP = textP
        sp.bgcolor = bgcolor
        sp.fgcolor = fgcolor
        AddSubPanel(sp)
    End Sub

    ''' <summary>
    ''' Centered, bold, sans-serif label showing num. For example, num 7 with textHeight 24 draws
    ''' "7" 24 pixels tall in the middle of the panel. No image is set, so the text renderer fills
    ''' the panel with bgcolor first.
    ''' </summary>
    Public Sub AddNumberedBlankPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal textHeight As Integer, ByVal bgcolor As Color, ByVal fgcolor As Color, ByVal num As Integer)
        Dim textProp As New TextProperties
        ' The Integer is converted implicitly to its decimal text.
        textProp.text = num
        textProp.fontFamily = FontFamilies.SansSerif
        textProp.fontStyle = FontStyles.Bold
        textProp.pixelHeight = textHeight
        textProp.textHAlign = textHorizontalAlign.center
        textProp.textVAlign = textVerticalAlign.middle
        Dim sp As New SubPanel
        sp.spType = subPanelType.text
        sp.align = imageAlign.center
        sp.resize = imageResizeMode.none
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = Nothing
        sp.textP = textProp
        sp.bgcolor = bgcolor
        sp.fgcolor = fgcolor
        AddSubPanel(sp)
    End Sub


    ''' <summary>
    ''' Overload taking layout-level types. It maps the font name and the style/weight strings
    ''' through the BestGuess helpers, converts the alignment enums, and loads the background image
    ''' from its file name. Any horizontal alignment other than left or right falls back to center,
    ''' and any vertical one other than top or bottom falls back to middle.
    ''' </summary>
    Public Sub AddTextPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgImage As LayoutImage, ByVal resizeMode As imageResizeMode, ByVal imgAlign As imageAlign, ByVal fgcolor As LayoutColor, ByVal bgcolor As LayoutColor, ByVal Text As String, ByVal textOpt As LayoutTextProperties, ByVal textPadding As LayoutPadding)
        Dim bImage As System.Drawing.Bitmap = Nothing
        Dim sp As New SubPanel
        Dim textP As New TextProperties

        Dim ff As FontFamilies = BestGuessFontFamily(textOpt.FontFamily)
        Dim fs As FontStyles = BestGuessFontStyle(textOpt.FontStyle, textOpt.FontWeight)

        textP.text = Text
        textP.fontFamily = ff
        textP.fontStyle = fs
        ' FontSize is used directly as the font's pixel height. A value of zero or less makes the
        ' renderer skip drawing this panel.
        textP.pixelHeight = textOpt.FontSize
        textP.textHAlign = textHorizontalAlign.center
        Select Case textOpt.AlignHoriz
            Case LayoutTextProperties.HorizontalAlignments.left
                textP.textHAlign = textHorizontalAlign.left
            Case LayoutTextProperties.HorizontalAlignments.right
                textP.textHAlign = textHorizontalAlign.right
        End Select
        textP.textVAlign = textVerticalAlign.middle
        Select Case textOpt.AlignVert
            Case LayoutTextProperties.VerticalAlignments.top
                textP.textVAlign = textVerticalAlign.top
            Case LayoutTextProperties.VerticalAlignments.bottom
                textP.textVAlign = textVerticalAlign.bottom
        End Select
        textP.textPadding = textPadding

        ' A missing LayoutImage, an empty file name or a file that fails to load all leave bImage
        ' as Nothing. The panel then still renders as text on a bgcolor fill, because load errors
        ' are swallowed rather than stopping the layout.
        If Not IsNothing(bgImage) Then
            If (bgImage.FileName.Length <> 0) Then
                Try
                    bImage = New System.Drawing.Bitmap(bgImage.FileName)
                Catch ex As Exception
                    'continue.
                End Try
            End If
        End If

        sp.spType = subPanelType.text
        sp.align = imgAlign
        sp.resize = resizeMode
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = bImage
        sp.textP = textP
        ' LColor supplies the GDI+ Color carried by each LayoutColor.
        sp.bgcolor = bgcolor.LColor
        sp.fgcolor = fgcolor.LColor
        AddSubPanel(sp)
    End Sub


    ''' <summary>
    ''' Loads the image from bgImage's file when the panel is added. AndAlso keeps FileName from
    ''' being read when bgImage is Nothing. If loading fails, the panel becomes blank and shows only
    ''' bgcolor, so a bad path degrades to a colored box instead of an exception.
    ''' </summary>
    Public Sub AddImagePanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgImage As LayoutImage, ByVal resizeMode As imageResizeMode, ByVal imgAlign As imageAlign, ByVal bgcolor As Color)
        Dim sp As New SubPanel
        Dim bImage As System.Drawing.Bitmap = Nothing
        If Not IsNothing(bgImage) AndAlso (bgImage.FileName.Length <> 0) Then
            Try
                bImage = New System.Drawing.Bitmap(bgImage.FileName)
            Catch ex As Exception
                'continue.
            End Try
        End If

        If IsNothing(bImage) Then
            sp.spType = subPanelType.blank
        Else
            sp.spType = subPanelType.image
        End If
        sp.align = imgAlign
        sp.resize = resizeMode
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = bImage
        sp.bgcolor = bgcolor
        AddSubPanel(sp)
    End Sub

    ''' <summary>
    ''' Text-only panel with no background image. Alignment and resize are fixed to center and none
    ''' because the text renderer consults them only together with an image. With wrap False, the
    ''' text is drawn with NoWrap, so a long line stays on one line and is cut off at the padded
    ''' rectangle.
    ''' </summary>
    Public Sub AddTextBlock(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal fgcolor As LayoutColor, ByVal bgcolor As LayoutColor, ByVal Text As String, ByVal textOpt As LayoutTextProperties, ByVal textPadding As LayoutPadding, Optional ByVal wrap As Boolean = True)
        Dim sp As New SubPanel
        Dim textP As New TextProperties

        Dim ff As FontFamilies = BestGuessFontFamily(textOpt.FontFamily)
        Dim fs As FontStyles = BestGuessFontStyle(textOpt.FontStyle, textOpt.FontWeight)

        textP.text = Text
        textP.fontFamily = ff
        textP.fontStyle = fs
        textP.pixelHeight = textOpt.FontSize
        textP.textHAlign = textHorizontalAlign.center
        Select Case textOpt.AlignHoriz
            Case LayoutTextProperties.HorizontalAlignments.left
                textP.textHAlign = textHorizontalAlign.left
            Case LayoutTextProperties.HorizontalAlignments.right
                textP.textHAlign = textHorizontalAlign.right
        End Select
        textP.textVAlign = textVerticalAlign.middle
        Select Case textOpt.AlignVert
            Case LayoutTextProperties.VerticalAlignments.top
                textP.textVAlign = textVerticalAlign.top
            Case LayoutTextProperties.VerticalAlignments.bottom
                textP.textVAlign = textVerticalAlign.bottom
        End Select
        textP.textPadding = textPadding

        sp.spType = subPanelType.text
        sp.align = imageAlign.center
        sp.resize = imageResizeMode.none
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = Nothing
        sp.textP = textP
        sp.bgcolor = bgcolor.LColor
        sp.fgcolor = fgcolor.LColor
        sp.textP.AutoWrap = wrap
        AddSubPanel(sp)
    End Sub

    ''' <summary>
    ''' Renders onto a canvas of the logical mWidth x mHeight and scales to outputWidth x
    ''' outputHeight only at the end, so panel coordinates never depend on the output size. The
    ''' super_panel, super_text and text types are each drawn on a panel-sized scratch bitmap, which
    ''' keeps rounding, fading and clipping inside the panel. The image and blank types draw
    ''' straight onto the canvas. The caller owns the returned bitmap.
    ''' </summary>
    Public Function GenerateBitmapImage(ByVal outputWidth As Integer, ByVal outputHeight As Integer) As Bitmap
        Dim startBMap As New Bitmap(mWidth, mHeight)
        Dim gr As Graphics = Graphics.FromImage(startBMap)
        Dim bgCorloredBrush As New SolidBrush(mBackgroundColor)
        ' Governs how images are resampled when drawn onto this canvas.
        gr.InterpolationMode = InterpolationMode.HighQualityBicubic
        gr.FillRectangle(bgCorloredBrush, 0, 0, mWidth, mHeight)
        bgCorloredBrush.Dispose()


        For Each spanel As LayoutGraphicsPanel.SubPanel In mSubPanels
            ' Zero or negative sizes are rejected before any Bitmap is created, since the Bitmap
            ' constructor throws for a zero dimension.
            If spanel.Width <= 0 OrElse spanel.Height <= 0 Then
                'even if it is a super box, dont draw it if its width or heights are <= 0
            Else
                Select Case spanel.spType
                    Case subPanelType.super_panel
                        ' Computes the inner content area: the panel shrunk by borderSize on every
                        ' side, with the corner radius reduced by the same amount so the inner
                        ' curve follows the outer one. Example: a 200x100 panel with borderSize 5
                        ' and borderRadius 20 gives a 190x90 inner area with radius 15. With
                        ' borderRadius 4 the inner radius would be -1, which is clamped to 0, so
                        ' the inner content keeps square corners.
                        Dim pHeight As Integer = spanel.Height
                        Dim pWidth As Integer = spanel.Width
                        Dim pxloc As Integer = spanel.XLoc
                        Dim pyloc As Integer = spanel.YLoc
                        Dim pbrsize As Integer = spanel.borderRadius
                        ' A nonzero Integer converts to True here, so any border size other than
                        ' zero enters this block.
                        If spanel.borderSize Then
                            pHeight = pHeight - (spanel.borderSize * 2)
                            pWidth = pWidth - (spanel.borderSize * 2)
                            pxloc = pxloc + spanel.borderSize
                            pyloc = pyloc + spanel.borderSize
                            pbrsize = If((spanel.borderRadius - spanel.borderSize) <= 0, 0, spanel.borderRadius - spanel.borderSize)
                        End If
                        ' The scratch bitmap has the full panel size and is cleared to bgcolor.
                        ' The image or gradient is drawn inset by borderSize, so the bgcolor left
                        ' around it forms the visible border.
                        Dim baseBmap As New Bitmap(spanel.Width, spanel.Height)
                        Dim phGr As Graphics = Graphics.FromImage(baseBmap)
                        phGr.Clear(spanel.bgcolor)
                        If Not IsNothing(spanel.spImage) Then
                            ' A stretched image fills the inner area exactly and is drawn at
                            ' (borderSize, borderSize). With no border, borderSize is 0 and the
                            ' image lands at the origin.
                            If spanel.resize = imageResizeMode.width_and_height Then
                                Dim newImage As Bitmap = ImageScaler.ResizeImage(pWidth, pHeight, spanel.spImage)
                                If pbrsize Then
                                    newImage = RoundCorners(newImage, pbrsize, Color.Transparent)
                                End If
                                phGr.DrawImage(newImage, spanel.borderSize, spanel.borderSize)
                            ElseIf spanel.resize = imageResizeMode.none AndAlso spanel.align = imageAlign.center Then
                                ' The unscaled image is centered on the full panel, not the inner
                                ' area. The / operator yields a Double, which is rounded to
                                ' Integer on assignment with halves going to the even neighbor.
                                ' For example, 101-50 = 51 gives 25.5, rounded to 26, and 103-50 =
                                ' 53 gives 26.5, also rounded to 26. A larger image gets a
                                ' negative offset and is cropped by the scratch bitmap on both
                                ' sides.
                                Dim xlac As Integer = (spanel.Width - spanel.spImage.Width) / 2
                                Dim ylac As Integer = (spanel.Height - spanel.spImage.Height) / 2
                                phGr.DrawImage(spanel.spImage, xlac, ylac, spanel.spImage.Width, spanel.spImage.Height)
                            End If
                        ElseIf Not IsNothing(spanel.spLinearGradient) Then
                            Dim grbmap As Bitmap = CreateGradientImage(pWidth, pHeight, spanel.spLinearGradient)
                            If pbrsize Then
                                grbmap = RoundCorners(grbmap, pbrsize, Color.Transparent)
                            End If
                            phGr.DrawImage(grbmap, spanel.borderSize, spanel.borderSize)
                        End If
                        phGr.Dispose()
                        ' Rounds the whole panel, border included, with the outer radius. Pixels
                        ' outside the arcs become transparent, so the canvas shows through at the
                        ' corners.
                        If spanel.borderRadius <> 0 Then
                            Dim roundedBmap As Bitmap = RoundCorners(baseBmap, spanel.borderRadius, Color.Transparent)
                            baseBmap.Dispose()
                            baseBmap = roundedBmap
                        End If
                        ' Opacity 1 is the default and skips the extra copy. Any other value fades
                        ' the finished panel as one piece, border and content together.
                        If spanel.opacity <> 1 Then
                            Dim myImage As Bitmap = ChangeOpacity(baseBmap, spanel.opacity)
                            gr.DrawImage(myImage, spanel.XLoc, spanel.YLoc)
                            myImage.Dispose()
                        Else
                            gr.DrawImage(baseBmap, spanel.XLoc, spanel.YLoc)
                        End If
                        baseBmap.Dispose()
                    Case subPanelType.super_text
                        ' Creating a Font with a size of zero or less throws, so such panels draw
                        ' nothing.
                        If spanel.Width = 0 OrElse spanel.Height = 0 OrElse spanel.textP.pixelHeight <= 0 Then
                            'skip
                        Else
                            Dim baseBmap As New Bitmap(spanel.Width, spanel.Height)
                            Dim phGr As Graphics = Graphics.FromImage(baseBmap)
                            ' The scratch starts transparent and is refilled only when bgcolor
                            ' differs from Color.Transparent. A transparent background therefore
                            ' lets the canvas show through behind the text.
                            phGr.Clear(Color.Transparent)
                            phGr.SmoothingMode = SmoothingMode.AntiAlias
                            phGr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                            ' Maps the local style enum to GDI+ style flags; Normal and any
                            ' unmatched value stay Regular.
                            Dim fs As FontStyle = FontStyle.Regular
                            Select Case spanel.textP.fontStyle
                                Case FontStyles.Bold
                                    fs = FontStyle.Bold
                                Case FontStyles.Italic
                                    fs = FontStyle.Italic
                                Case FontStyles.Italic_And_Bold
                                    fs = FontStyle.Italic Or FontStyle.Bold
                            End Select
                            Dim ff As FontFamily = ConvertToSystemFontFamily(spanel.textP.fontFamily)
                            ' GraphicsUnit.Pixel makes pixelHeight the em size in canvas pixels,
                            ' so text size does not depend on screen DPI.
                            Dim theFont As New Font(ff, CSng(spanel.textP.pixelHeight), fs, GraphicsUnit.Pixel)
                            If spanel.bgcolor <> Color.Transparent Then
                                phGr.Clear(spanel.bgcolor)
                            End If
                            Dim sFormat As New StringFormat
                            Select Case spanel.textP.textHAlign
                                Case textHorizontalAlign.center
                                    sFormat.Alignment = StringAlignment.Center
                                Case textHorizontalAlign.left
                                    sFormat.Alignment = StringAlignment.Near
                                Case textHorizontalAlign.right
                                    sFormat.Alignment = StringAlignment.Far
                            End Select
                            Select Case spanel.textP.textVAlign
                                Case textVerticalAlign.top
                                    sFormat.LineAlignment = StringAlignment.Near
                                Case textVerticalAlign.middle
                                    sFormat.LineAlignment = StringAlignment.Center
                                Case textVerticalAlign.bottom
                                    sFormat.LineAlignment = StringAlignment.Far
                            End Select
                            Dim tpad As LayoutPadding = spanel.textP.textPadding
                            ' Padding shrinks the layout box. Example: a 200x50 panel with padding
                            ' left 10, right 10, top 5 and bottom 5 lays text out in the rectangle
                            ' (10, 5, 180, 40), and the two alignments then place the text inside
                            ' that box.
                            Dim strRect As New RectangleF(0 + tpad.Left, 0 + tpad.Top, spanel.Width - (tpad.Right + tpad.Left), spanel.Height - (tpad.Top + tpad.Bottom))
                            Dim fgBrush As New SolidBrush(spanel.fgcolor)
                            If spanel.textP.AutoWrap Then
                                phGr.DrawString(spanel.textP.text, theFont, fgBrush, strRect, sFormat)
                            Else
                                ' NoWrap keeps the text on one line; the layout rectangle still
                                ' cuts it off at the padded edges.
                                sFormat.FormatFlags = StringFormatFlags.NoWrap
                                phGr.DrawString(spanel.textP.text, theFont, fgBrush, strRect, sFormat)
                            End If
                            fgBrush.Dispose()
                            sFormat.Dispose()
                            theFont.Dispose()
                            phGr.Dispose()
                            ' The faded copy replaces baseBmap, so the single Dispose below frees
                            ' whichever bitmap is current.
                            If spanel.opacity <> 1 Then
                                Dim fadedBmap As Bitmap = ChangeOpacity(baseBmap, spanel.opacity)
                                baseBmap.Dispose()
                                baseBmap = fadedBmap
                            End If
                            gr.DrawImage(baseBmap, spanel.XLoc, spanel.YLoc)
                            baseBmap.Dispose()
                        End If
                    Case subPanelType.image
                        ' With width_and_height, ImageScaler scales the image to exactly the
                        ' panel's width and height. A nonzero borderRadius then rounds it, and the
                        ' cut-away corners are filled with bgcolor rather than left transparent.
                        If spanel.resize = imageResizeMode.width_and_height Then
                            Dim newImage As Bitmap = ImageScaler.ResizeImage(spanel.Width, spanel.Height, spanel.spImage)
                            If spanel.borderRadius Then
                                Dim newImage2 As Bitmap = RoundCorners(newImage, spanel.borderRadius, spanel.bgcolor)
                                If spanel.opacity <> 1 Then
                                    Dim myImage As Bitmap = ChangeOpacity(newImage2, spanel.opacity)
                                    gr.DrawImage(myImage, spanel.XLoc, spanel.YLoc)
                                Else
                                    gr.DrawImage(newImage2, spanel.XLoc, spanel.YLoc)
                                End If
                            Else
                                gr.DrawImage(newImage, spanel.XLoc, spanel.YLoc)
                            End If
                        ElseIf spanel.resize = imageResizeMode.none AndAlso spanel.align = imageAlign.center Then
                            Dim bgca As New SolidBrush(spanel.bgcolor)
                            gr.FillRectangle(bgca, spanel.XLoc, spanel.YLoc, spanel.Width, spanel.Height)
                            bgca.Dispose()
                            Dim xlac As Integer = (spanel.Width - spanel.spImage.Width) / 2
                            Dim ylac As Integer = (spanel.Height - spanel.spImage.Height) / 2
                            gr.DrawImage(spanel.spImage, spanel.XLoc + xlac, spanel.YLoc + ylac, spanel.spImage.Width, spanel.spImage.Height)
                        End If
                    Case subPanelType.blank
                        Dim bgca As New SolidBrush(spanel.bgcolor)
                        gr.FillRectangle(bgca, spanel.XLoc, spanel.YLoc, spanel.Width, spanel.Height)
                        bgca.Dispose()
                    ' Drawn on a scratch bitmap so the text and background image are clipped to
                    ' the panel. This type applies no border, rounding or opacity.
                    Case subPanelType.text
                        If spanel.Width = 0 OrElse spanel.Height = 0 Then
                            'skip
                        Else
                            Dim baseBmap As New Bitmap(spanel.Width, spanel.Height)
                            Dim phGr As Graphics = Graphics.FromImage(baseBmap)
                            phGr.Clear(Color.Transparent)
                            phGr.SmoothingMode = SmoothingMode.AntiAlias
                            phGr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                            Dim fs As FontStyle = FontStyle.Regular
                            Select Case spanel.textP.fontStyle
                                Case FontStyles.Bold
                                    fs = FontStyle.Bold
                                Case FontStyles.Italic
                                    fs = FontStyle.Italic
                                Case FontStyles.Italic_And_Bold
                                    fs = FontStyle.Italic Or FontStyle.Bold
                            End Select
                            Dim ff As FontFamily = ConvertToSystemFontFamily(spanel.textP.fontFamily)
                            ' Font creation fails for sizes of zero or less, so nothing is drawn
                            ' in that case. The scratch bitmap is still disposed below, because
                            ' its disposal sits outside this test.
                            If spanel.textP.pixelHeight <= 0 Then
                                'skip
                            Else

                                Dim theFont As New Font(ff, CSng(spanel.textP.pixelHeight), fs, GraphicsUnit.Pixel)
                                ' With an image present, only width_and_height mode draws it,
                                ' stretched to the panel. With no image, the scratch bitmap is
                                ' filled with bgcolor.
                                If Not IsNothing(spanel.spImage) Then
                                    If spanel.resize = imageResizeMode.width_and_height Then
                                        Dim newImage As Bitmap = ImageScaler.ResizeImage(spanel.Width, spanel.Height, spanel.spImage)
                                        phGr.DrawImage(newImage, 0, 0)
                                    End If
                                Else
                                    phGr.Clear(spanel.bgcolor)
                                End If
                                Dim sFormat As New StringFormat
                                Select Case spanel.textP.textHAlign
                                    Case textHorizontalAlign.center
                                        sFormat.Alignment = StringAlignment.Center
                                    Case textHorizontalAlign.left
                                        sFormat.Alignment = StringAlignment.Near
                                    Case textHorizontalAlign.right
                                        sFormat.Alignment = StringAlignment.Far
                                End Select
                                Select Case spanel.textP.textVAlign
                                    Case textVerticalAlign.top
                                        sFormat.LineAlignment = StringAlignment.Near
                                    Case textVerticalAlign.middle
                                        sFormat.LineAlignment = StringAlignment.Center
                                    Case textVerticalAlign.bottom
                                        sFormat.LineAlignment = StringAlignment.Far
                                End Select
                                Dim rcTextPadding As LayoutPadding = spanel.textP.textPadding
                                Dim strRect As New RectangleF(0 + rcTextPadding.Left, 0 + rcTextPadding.Top, spanel.Width - (rcTextPadding.Right + rcTextPadding.Left), spanel.Height - (rcTextPadding.Top + rcTextPadding.Bottom))
                                Dim fgBrush As New SolidBrush(spanel.fgcolor)
                                If spanel.textP.AutoWrap Then
                                    phGr.DrawString(spanel.textP.text, theFont, fgBrush, strRect, sFormat)
                                Else
                                    'allows one long line to fit in, and doesnt wrap.
                                    sFormat.FormatFlags = StringFormatFlags.NoWrap
                                    phGr.DrawString(spanel.textP.text, theFont, fgBrush, strRect, sFormat)
                                End If
                                fgBrush.Dispose()
                                sFormat.Dispose()
                                theFont.Dispose()

                                ' The scratch bitmap is copied onto the canvas at the panel's
                                ' position only when text was drawn.
                                gr.DrawImage(baseBmap, spanel.XLoc, spanel.YLoc)
                            End If
                            phGr.Dispose()
                            baseBmap.Dispose()
                        End If
                End Select
            End If
        Next
        gr.Dispose()
        Dim retBmap As Bitmap
        ' When the sizes match, the canvas itself is returned. Otherwise it is scaled into a new
        ' bitmap and then disposed, so the caller never receives a disposed bitmap.
        If outputWidth = mWidth AndAlso outputHeight = mHeight Then
            retBmap = startBMap
        Else
            retBmap = ImageScaler.ResizeImage(outputWidth, outputHeight, startBMap)
            startBMap.Dispose()
        End If

        Return retBmap
    End Function

    ''' <summary>
    ''' Panel kinds the renderer switches on. super_panel adds border, rounding, opacity and
    ''' gradient support, and super_text adds whole-panel opacity to text.
    ''' </summary>
    Public Enum subPanelType
        image
        text
        blank
        numbered
        super_panel
        super_text
    End Enum
    ''' <summary>
    ''' Generic families; the renderer maps them to GDI+ generic families rather than to named
    ''' fonts.
    ''' </summary>
    Public Enum FontFamilies
        Serif
        SansSerif
        Monospace
    End Enum
    ''' <summary>
    ''' Italic is the first member, so it is the value 0 held by any FontStyles field that is never
    ''' assigned.
    ''' </summary>
    Public Enum FontStyles
        Italic
        Normal
        Bold
        Italic_And_Bold
    End Enum
    ''' <summary>
    ''' The renderer acts on this value only when it is center and the resize mode is none.
    ''' </summary>
    Public Enum imageAlign
        top_left
        top_right
        bottom_left
        bottom_right
        center
        middle_left
        middle_right
        middle_top
        middle_bottom
    End Enum
    ''' <summary>
    ''' The renderer branches on width_and_height (stretch to the panel size) and none.
    ''' </summary>
    Public Enum imageResizeMode
        width_and_height
        by_width_maintain_aspect_ratio
        by_height_maintain_aspect_ratio
        none
    End Enum

    Public Enum textHorizontalAlign
        left
        center
        right
    End Enum
    Public Enum textVerticalAlign
        top
        middle
        bottom
    End Enum
    ''' <summary>
    ''' Maps a family to a concrete font name; SansSerif and any unmatched value give the same name.
    ''' The function has no As clause, so it returns Object.
    ''' </summary>
    Private Function ConvertFontFamily(ByVal ff As FontFamilies)
        Dim tf As String = "Arial"
        Select Case ff
            Case FontFamilies.SansSerif
                tf = "Arial"
            Case FontFamilies.Serif
                tf = "Times New Roman"
            Case FontFamilies.Monospace
                tf = "Courier New"
        End Select
        Return tf
    End Function

    ''' <summary>
    ''' Builds a GDI+ FontFamily from the generic serif, sans-serif or monospace family, and uses
    ''' sans-serif when the value matches none of them.
    ''' </summary>
    Private Function ConvertToSystemFontFamily(ByVal ff As FontFamilies) As System.Drawing.FontFamily
        Dim tf As New System.Drawing.FontFamily(Drawing.Text.GenericFontFamilies.SansSerif)
        Select Case ff
            Case FontFamilies.SansSerif
                tf = New System.Drawing.FontFamily(Drawing.Text.GenericFontFamilies.SansSerif)
            Case FontFamilies.Serif
                tf = New System.Drawing.FontFamily(Drawing.Text.GenericFontFamilies.Serif)
            Case FontFamilies.Monospace
                tf = New System.Drawing.FontFamily(Drawing.Text.GenericFontFamilies.Monospace)
        End Select
        Return tf
    End Function

    ''' <summary>
    ''' Text settings for text and super_text panels. pixelHeight defaults to 0, which makes the
    ''' renderer skip the text. Both text renderers read textPadding to inset the layout box.
    ''' </summary>
    Public Class TextProperties
        Public text As String
        Public pixelHeight As Integer = 0
        Public fontFamily As FontFamilies
        Public fontStyle As FontStyles
        Public textHAlign As textHorizontalAlign = textHorizontalAlign.center
        Public textVAlign As textVerticalAlign = textVerticalAlign.middle
        Public AutoWrap As Boolean = True
        Public textPadding As LayoutPadding
    End Class
    ''' <summary>
    ''' One drawable rectangle in canvas coordinates, with (XLoc, YLoc) as its top-left corner.
    ''' Which fields matter depends on spType. borderRadius 0 and opacity 1 mean no rounding and no
    ''' fading.
    ''' </summary>
    Public Class SubPanel
        Public spType As subPanelType
        Public Height As Integer = 0
        Public Width As Integer = 0
        Public XLoc As Integer = 0
        Public YLoc As Integer = 0
        Public spImage As System.Drawing.Image
        ''' <summary>
        ''' Every Add method sets this to 0; the renderer orders panels by list position, not by
        ''' this value.
        ''' </summary>
        Public Level As Integer
        Public align As imageAlign
        Public resize As imageResizeMode
        Public bgcolor As Color
        Public fgcolor As Color
        Public textP As TextProperties
        Public number As Integer
        Public borderRadius As Integer = 0
        Public opacity As Double = 1
        Public borderSize As Integer = 0
        Public spLinearGradient As LayoutGradient = Nothing
    End Class

    ''' <summary>
    ''' Clips an image to a rounded rectangle. CornerRadius is doubled because AddArc takes the
    ''' arc's bounding box, whose side is the diameter: radius 10 gives a 20x20 box at each corner.
    ''' The four quarter arcs run clockwise from the top-left, and GraphicsPath joins them with
    ''' straight edges. The TextureBrush tiles the source from the origin, so each pixel inside the
    ''' path keeps its own coordinates, and everything outside stays BackgroundColor.
    ''' </summary>
    Public Function RoundCorners(ByVal StartImage As System.Drawing.Image, ByVal CornerRadius As Integer, ByVal BackgroundColor As Drawing.Color) As System.Drawing.Bitmap
        CornerRadius *= 2
        Dim RoundedImage As New System.Drawing.Bitmap(StartImage.Width, StartImage.Height)
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(RoundedImage)
        g.Clear(BackgroundColor)
        g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
        Dim Brush As New System.Drawing.TextureBrush(StartImage)
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        gp.AddArc(0, 0, CornerRadius, CornerRadius, 180, 90)
        gp.AddArc(0 + RoundedImage.Width - CornerRadius, 0, CornerRadius, CornerRadius, 270, 90)
        gp.AddArc(0 + RoundedImage.Width - CornerRadius, 0 + RoundedImage.Height - CornerRadius, CornerRadius, CornerRadius, 0, 90)
        gp.AddArc(0, 0 + RoundedImage.Height - CornerRadius, CornerRadius, CornerRadius, 90, 90)
        g.FillPath(Brush, gp)
        gp.Dispose()
        Brush.Dispose()
        g.Dispose()
        Return RoundedImage
    End Function


    ''' <summary>
    ''' Plain bordered panel. It delegates with no image, so the panel renders as a bgcolor fill
    ''' with rounding and opacity only.
    ''' </summary>
    Public Sub AddPanelWithBorder(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgcolor As Color, ByVal BorderRadius As Integer, ByVal BorderSize As Integer, ByVal Opacity As Double)
        AddImagePanelWithBorder(LeftX, TopY, Width, Height, Nothing, imageResizeMode.none, imageAlign.center, bgcolor, BorderRadius, BorderSize, Opacity)
    End Sub

    ''' <summary>
    ''' Bordered panel filled with a linear gradient inside the border. No image is set, so the
    ''' renderer takes the gradient branch. Passing Nothing for lg gives the same result as the
    ''' overload above.
    ''' </summary>
    Public Sub AddPanelWithBorder(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgcolor As Color, ByVal BorderRadius As Integer, ByVal BorderSize As Integer, ByVal Opacity As Double, ByVal lg As LayoutGradient)
        Dim sp As New SubPanel
        Dim bImage As System.Drawing.Bitmap = Nothing
        sp.spType = subPanelType.super_panel
        sp.align = imageAlign.center
        sp.resize = imageResizeMode.none
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = bImage
        sp.bgcolor = bgcolor
        sp.borderRadius = BorderRadius
        sp.borderSize = BorderSize
        sp.opacity = Opacity
        sp.spLinearGradient = lg
        AddSubPanel(sp)
    End Sub


    ''' <summary>
    ''' Loads the image the same way as the other LayoutImage overloads. A failed load still yields
    ''' a super_panel, drawn as bgcolor with its border, rounding and opacity.
    ''' </summary>
    Public Sub AddImagePanelWithBorder(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgImage As LayoutImage, ByVal resizeMode As imageResizeMode, ByVal imgAlign As imageAlign, ByVal bgcolor As Color, ByVal BorderRadius As Integer, ByVal BorderSize As Integer, ByVal Opacity As Double)
        Dim sp As New SubPanel
        Dim bImage As System.Drawing.Bitmap = Nothing
        If Not IsNothing(bgImage) Then
            If (bgImage.FileName.Length <> 0) Then
                Try
                    bImage = New System.Drawing.Bitmap(bgImage.FileName)
                Catch ex As Exception
                    'continue.
                End Try
            End If
        End If
        sp.spType = subPanelType.super_panel
        sp.align = imgAlign
        sp.resize = resizeMode
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = bImage
        sp.bgcolor = bgcolor
        sp.borderRadius = BorderRadius
        sp.borderSize = BorderSize
        sp.opacity = Opacity
        sp.spLinearGradient = Nothing
        AddSubPanel(sp)
    End Sub

    ''' <summary>
    ''' Fades an image by scaling its alpha channel. The ColorMatrix starts as the identity, so
    ''' setting only Matrix33 multiplies each pixel's alpha by opacityvalue and leaves the color
    ''' channels alone. For example, 0.5 turns alpha 255 into about 128. The result is a new bitmap;
    ''' the input is neither changed nor disposed.
    ''' </summary>
    Public Function ChangeOpacity(ByVal img As System.Drawing.Image, ByVal opacityvalue As Single) As Bitmap
        Dim tBmap As New Bitmap(img.Width, img.Height)
        Dim tGr As Graphics = Graphics.FromImage(tBmap)
        Dim colormatrix As New Imaging.ColorMatrix
        colormatrix.Matrix33 = opacityvalue
        Dim imgAttribute As New Imaging.ImageAttributes
        imgAttribute.SetColorMatrix(colormatrix, Imaging.ColorMatrixFlag.[Default], Imaging.ColorAdjustType.Bitmap)
        tGr.DrawImage(img, New Rectangle(0, 0, tBmap.Width, tBmap.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, imgAttribute)
        tGr.Dispose()
        Return tBmap
    End Function

    ''' <summary>
    ''' Works like AddTextBlock but creates a super_text panel, whose renderer adds whole-panel
    ''' opacity and ignores images. When bgcolor equals Color.Transparent, the background is left
    ''' see-through.
    ''' </summary>
    Public Sub AddTextBlockWithOpacity(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal fgcolor As LayoutColor, ByVal bgcolor As LayoutColor, ByVal Text As String, ByVal textOpt As LayoutTextProperties, ByVal textPadding As LayoutPadding, ByVal wrap As Boolean, ByVal Opacity As Double)
        Dim sp As New SubPanel
        Dim textP As New TextProperties

        Dim ff As FontFamilies = BestGuessFontFamily(textOpt.FontFamily)
        Dim fs As FontStyles = BestGuessFontStyle(textOpt.FontStyle, textOpt.FontWeight)

        textP.text = Text
        textP.fontFamily = ff
        textP.fontStyle = fs
        textP.pixelHeight = textOpt.FontSize
        textP.textHAlign = textHorizontalAlign.center
        Select Case textOpt.AlignHoriz
            Case LayoutTextProperties.HorizontalAlignments.left
                textP.textHAlign = textHorizontalAlign.left
            Case LayoutTextProperties.HorizontalAlignments.right
                textP.textHAlign = textHorizontalAlign.right
        End Select
        textP.textVAlign = textVerticalAlign.middle
        Select Case textOpt.AlignVert
            Case LayoutTextProperties.VerticalAlignments.top
                textP.textVAlign = textVerticalAlign.top
            Case LayoutTextProperties.VerticalAlignments.bottom
                textP.textVAlign = textVerticalAlign.bottom
        End Select
        textP.textPadding = textPadding

        sp.spType = subPanelType.super_text
        sp.align = imageAlign.center
        sp.resize = imageResizeMode.none
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = Nothing
        sp.textP = textP
        sp.bgcolor = bgcolor.LColor
        sp.fgcolor = fgcolor.LColor
        sp.textP.AutoWrap = wrap
        sp.opacity = Opacity
        AddSubPanel(sp)
    End Sub

    ''' <summary>
    ''' Runs case-insensitive substring tests in a fixed order. "Sans" is checked first, so "Sans
    ''' Mono" gives Monospace and "sans-serif" gives SansSerif even though it contains "Serif".
    ''' Next, "Serif" or "Times" gives Serif, and then "Courier" or "mono" gives Monospace. Anything
    ''' else gives SansSerif.
    ''' </summary>
    Private Function BestGuessFontFamily(ByVal fontName As String) As FontFamilies
        Dim fontf As FontFamilies
        Dim defaultF As FontFamilies = FontFamilies.SansSerif
        If (fontName.IndexOf("Sans", System.StringComparison.CurrentCultureIgnoreCase) <> -1) Then
            If (fontName.IndexOf("mono", System.StringComparison.CurrentCultureIgnoreCase) <> -1) Then
                fontf = FontFamilies.Monospace
            Else
                fontf = defaultF
            End If
        ElseIf (fontName.IndexOf("Serif", System.StringComparison.CurrentCultureIgnoreCase) <> -1 OrElse fontName.IndexOf("Times", System.StringComparison.CurrentCultureIgnoreCase) <> -1) Then
            fontf = FontFamilies.Serif
        ElseIf (fontName.IndexOf("Courier", System.StringComparison.CurrentCultureIgnoreCase) <> -1 OrElse fontName.IndexOf("mono", System.StringComparison.CurrentCultureIgnoreCase) <> -1) Then
            fontf = FontFamilies.Monospace
        Else
            fontf = defaultF
        End If
        Return fontf
    End Function

    ''' <summary>
    ''' Bold is recognized only in the weight string and italic only in the style string, each only
    ''' when spelled all-lowercase or capitalized. A numeric weight such as "700", or "BOLD", stays
    ''' Normal. Example: weight "bold" with style "italic" gives Italic_And_Bold.
    ''' </summary>
    Private Function BestGuessFontStyle(ByVal styleName As String, ByVal weight As String) As FontStyles
        Dim fontS As FontStyles = FontStyles.Normal
        If (weight.Contains("bold") OrElse weight.Contains("Bold")) Then
            If (styleName.Contains("italic") OrElse styleName.Contains("Italic")) Then
                fontS = FontStyles.Italic_And_Bold
            Else
                fontS = FontStyles.Bold
            End If
        ElseIf styleName.Contains("italic") OrElse styleName.Contains("Italic") Then
            fontS = FontStyles.Italic
        End If
        Return fontS
    End Function


    ''' <summary>
    ''' Fills a new Width x Height bitmap with the brush the LayoutGradient builds for that same
    ''' rectangle, so the gradient spans exactly the image. The caller owns the result.
    ''' </summary>
    Public Function CreateGradientImage(ByVal Width As Integer, ByVal Height As Integer, ByVal lg As LayoutGradient) As Bitmap
        Dim bmap As New Bitmap(Width, Height)
        Dim g As Graphics = Graphics.FromImage(bmap)
        Dim rc As New Rectangle(0, 0, Width, Height)
        Dim lgb As Drawing2D.LinearGradientBrush = lg.ToLinearGradientBrush(rc)
        g.FillRectangle(lgb, 0, 0, Width, Height)
        lgb.Dispose()
        g.Dispose()
        Return bmap
    End Function
End Class
