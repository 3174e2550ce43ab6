' Draws a zone as a CSS shape using two nested divs. The outer div, styled as div#<name>, carries
' position, background, border and opacity. The inner div, styled as div#s<name>, uses its size
' and borders to draw a rectangle, circle or triangle in ForegroundColor. The HTML comes from the
' embedded template shape_html.txt. DynamicDataProperties holds bindings, limited to the names
' listed by GetSupportedDynamicDataProperties. GetDynamicDataJSComponent turns the enabled
' bindings into jQuery calls that recolour the inner div from a data object.
' CreateWebsiteComponents gathers the HTML, both style rules, the optional script and the resized
' background image.
Imports System.Drawing
Imports System.IO
Imports System.Text

Public Class LZShape
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator
    Implements IDynamicData

    Public BackgroundImage As LayoutImage = New LayoutImage()
    Public BackgroundImageOptions As LayoutImageOptions = New LayoutImageOptions()
    Public BackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(Color.Black)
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

    ''' <summary>
    ''' Shape kinds understood by GeneratedStyles; ShapeType is compared against these members.
    ''' </summary>
    Public Enum ShapeTypes
        CIRCLE
        TRIANGLE
        RECTANGLE
    End Enum

    ''' <summary>
    ''' Stored as an Integer. A value that matches no ShapeTypes member hits no Case in
    ''' GeneratedStyles, so the inner div gets no size or colour.
    ''' </summary>
    Public ShapeType As Integer = ShapeTypes.CIRCLE
    ''' <summary>
    ''' Only 0, 90, 180 and 270 have an effect, and only for triangles. Any other value produces
    ''' neither triangle borders nor dynamic colour script.
    ''' </summary>
    Public RotationDegrees As Integer = 0
    ''' <summary>
    ''' Bindings from data names to shape properties. AddDynamicDataProperty keeps at most one entry
    ''' per property name.
    ''' </summary>
    Public DynamicDataProperties As List(Of DynamicDataProperty) = New List(Of DynamicDataProperty)

#Region "Form Generation"

    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim sb As New StringBuilder("")
        sb.AppendLine()
        sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        sb.AppendLine("{")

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
        ' Unlike the scroll viewer's relative div, this div is absolutely positioned at the
        ' converted top and left.
        sb.AppendLine(" position: absolute;")
        sb.AppendLine(" display: block;")
        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))

        If BorderSize <> 0 Then
            ' The border width is converted as padding. An All value of -1 from the converted
            ' padding leads to four per-side declarations; otherwise one shorthand is written.
            sb.Append(WebsiteUtil.MakeCSSBorderBoxSizing())
            ' convert border size from global ratio (same as banner height) to zone ratio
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

        If EnablePerCornerBorderRadius Then
            sb.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(BorderRadiusTopLeft)))
            sb.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(BorderRadiusTopRight)))
            sb.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(BorderRadiusBottomLeft)))
            sb.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(BorderRadiusBottomRight)))
        ElseIf BorderRadius <> 0 Then
            sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
        End If

        If Opacity < 1.0 Then
            sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
        End If

        sb.AppendLine("}")
        sb.AppendLine()

        ' now add shape styles
        sb.AppendLine(String.Format("div#s{0}", WebsiteUtil.WebSafeName(Name)))
        sb.AppendLine("{")

        ' The inner div stays fully opaque, since CSS opacity multiplies down the tree and the
        ' outer div already applies it. Example: 0.5 on the outer div shows the shape at 0.5.
        If Opacity < 1.0 Then
            sb.AppendLine(" opacity: 1;")
        End If

        sb.AppendLine(" padding:0;")
        sb.AppendLine(" margin:0;")

        ' The inner shape is shrunk by the unconverted BorderSize on both sides before scaling.
        ' For example, Width 100 with BorderSize 5 passes 90 to ConvertWidth.
        Dim shapeWidth As Integer = cc.ConvertWidth(Width - (BorderSize * 2))
        Dim shapeHeight As Integer = cc.ConvertHeight(Height - (BorderSize * 2))

        Select Case ShapeType
            Case ShapeTypes.RECTANGLE
                sb.AppendLine(String.Format(" width:{0}px;", shapeWidth))
                sb.AppendLine(String.Format(" height:{0}px;", shapeHeight))
                sb.AppendLine(String.Format(" background:{0};", ForegroundColor.ToHTMLHex()))
            Case ShapeTypes.CIRCLE
                sb.AppendLine(String.Format(" width:{0}px;", shapeWidth))
                sb.AppendLine(String.Format(" height:{0}px;", shapeHeight))
                sb.AppendLine(String.Format(" background:{0};", ForegroundColor.ToHTMLHex()))

                ' A square box gets a radius of half its width, so 80 gives 40px. The division is
                ' floating-point, so 81 gives 40.5, written with a decimal point. A non-square box
                ' uses 50% and becomes an ellipse.
                If shapeWidth = shapeHeight Then
                    sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " border-radius: {0}px;", shapeWidth / 2))
                Else
                    sb.AppendLine(String.Format(" border-radius: 50%;"))
                End If
            ' A triangle is a zero-size box whose single coloured border is flanked by two
            ' transparent borders of half the other dimension. The coloured border's side sets the
            ' direction: bottom points up at 0, left points right at 90, top points down at 180
            ' and right points left at 270. For example, at 0 a 60 by 40 shape gets 30px
            ' transparent left and right borders and a 40px coloured bottom border.
            Case ShapeTypes.TRIANGLE
                sb.AppendLine(" width:0;")
                sb.AppendLine(" height:0;")
                sb.AppendLine(" background:transparent;")

                If RotationDegrees = 0 Then

                    sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " border-left: {0}px solid transparent;", shapeWidth / 2))
                    sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " border-right: {0}px solid transparent;", shapeWidth / 2))
                    sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", shapeHeight, ForegroundColor.ToHTMLHex()))

                ElseIf RotationDegrees = 90 Then

                    sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " border-top: {0}px solid transparent;", shapeHeight / 2))
                    sb.AppendLine(String.Format(" border-left: {0}px solid {1};", shapeWidth, ForegroundColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " border-bottom: {0}px solid transparent;", shapeHeight / 2))

                ElseIf RotationDegrees = 180 Then

                    sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " border-left: {0}px solid transparent;", shapeWidth / 2))
                    sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " border-right: {0}px solid transparent;", shapeWidth / 2))
                    sb.AppendLine(String.Format(" border-top: {0}px solid {1};", shapeHeight, ForegroundColor.ToHTMLHex()))

                ElseIf RotationDegrees = 270 Then

                    sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " border-top: {0}px solid transparent;", shapeHeight / 2))
                    sb.AppendLine(String.Format(" border-right: {0}px solid {1};", shapeWidth, ForegroundColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " border-bottom: {0}px solid transparent;", shapeHeight / 2))

                End If
        End Select

        sb.AppendLine("}")
        sb.AppendLine()

        Return sb.ToString()

    End Function


    ''' <summary>
    ''' Loads the shape_html.txt template and fills in the zone name and optional class attribute.
    ''' </summary>
    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim filename As String = "shape_html.txt"
        Dim tempText As String = ""
        Dim outputhtml = EmbeddedResource.GetFile(filename, tempText)
        outputhtml = outputhtml.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))

        Dim zoneclass As String = ""
        ' The class attribute text ends with a space. When ZoneSetClass is empty, the placeholder
        ' is replaced with nothing and no attribute appears.
        If ZoneSetClass <> String.Empty Then
            zoneclass = String.Format("class='{0}' ", ZoneSetClass)
        End If

        outputhtml = outputhtml.Replace("$ZONESETCLASS$", zoneclass)
        Return outputhtml
    End Function

    ''' <summary>
    ''' Returns nothing when no background image is set; otherwise one resizable image sized to the
    ''' area inside the border. With 5 on each side and Height 100, ConvertHeight receives 90. The
    ''' output name must match the URL in GeneratedStyles.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim bpad As LayoutPadding = New LayoutPadding(BorderSize)
        Dim userFilesToImport As List(Of WebFile) = New List(Of WebFile)
        If BackgroundImage.FileName.Length <> 0 Then
            Dim bgheight As Integer
            Dim bgwidth As Integer
            If bpad.All <> 0 Then
                bgheight = cc.ConvertHeight(Height - (bpad.Top + bpad.Bottom))
                bgwidth = cc.ConvertWidth(Width - (bpad.Left + bpad.Right))
            Else
                bgheight = cc.ConvertHeight(Height)
                bgwidth = cc.ConvertWidth(Width)
            End If

            Dim bgname As String = outputFilePrefix & Path.GetFileName(BackgroundImage.FileName)
            Dim bgoutput As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, bgname, bgheight, bgwidth, BackgroundImageOptions.ResizingOption)
            userFilesToImport.Add(bgoutput)
        End If
        Return userFilesToImport
    End Function

#End Region 'Form Generation

    ''' <summary>
    ''' Exposes the background image path under "BackgroundImage" as zero or one entry.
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
        ' Names other than "BackgroundImage" are ignored.
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    ''' <summary>
    ''' Converts the base geometry first, then scales border size and all radii with
    ''' ConvertMaintainRatio.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As LayoutLib.CoordConvert)
        MyBase.AdjustCoordinates(cc)
        ' convert spacing
        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)
        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)

    End Sub

    ''' <summary>
    ''' Generates the HTML, then the styles, then the dynamic-data script and the background file.
    ''' The script component is added only when at least one enabled binding produced code.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As LayoutLib.WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As LayoutLib.CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As LayoutLib.WebsiteComponents Implements LayoutLib.IWebsiteCreator.CreateWebsiteComponents
        Dim returnVal As WebsiteComponents = New WebsiteComponents
        returnVal.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        returnVal.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        returnVal.JSComponents = New List(Of JSComponent)

        Dim ddjsc As JSCDynamicData = GetDynamicDataJSComponent()
        If Not IsNothing(ddjsc) Then
            returnVal.JSComponents.Add(ddjsc)
        End If

        returnVal.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

        Return returnVal
    End Function

    ''' <summary>
    ''' Builds an id from "i" plus the web-safe zone name, so abc gives iabc.
    ''' </summary>
    Public Shared Function GetInputTagName(ByVal NameOfZone As String) As String
        Dim webSafeName As String = WebsiteUtil.WebSafeName(NameOfZone)
        Return String.Format("i{0}", webSafeName)
    End Function

#Region "Dynamic Data Property"

    ''' <summary>
    ''' Declared as Object but returns a List(Of DynamicDataProperty), so callers cast it back. The
    ''' list holds one supported property, "shape_color", of type "color".
    ''' </summary>
    Public Shared Function GetSupportedDynamicDataProperties() As Object
        Dim DDPList As New List(Of DynamicDataProperty)

        DDPList.Add(New DynamicDataProperty("shape_color", "color"))

        Return DDPList
    End Function


    ''' <summary>
    ''' Updates an existing binding for PropertyName in place, so no duplicates build up. Otherwise
    ''' a new binding is added only when the name is supported, taking its Type from the supported
    ''' list. An unsupported name is ignored without error.
    ''' </summary>
    Public Sub AddDynamicDataProperty(ByVal PropertyName As String, ByVal DataName As String, ByVal Enabled As Boolean) Implements IDynamicData.AddDynamicDataProperty

        For Each ddp As DynamicDataProperty In DynamicDataProperties
            If ddp.PropertyName = PropertyName Then
                ddp.DataName = DataName
                ddp.Enabled = Enabled
                Return
            End If
        Next

        Dim DDPList As List(Of DynamicDataProperty) = CType(GetSupportedDynamicDataProperties(), List(Of DynamicDataProperty))

        For Each ddp As DynamicDataProperty In DDPList
            If ddp.PropertyName = PropertyName Then
                DynamicDataProperties.Add(New DynamicDataProperty(PropertyName, ddp.Type, DataName, Enabled))
                Return
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the live list itself, so a caller's changes affect this zone.
    ''' </summary>
    Public Function GetDynamicDataProperties() As System.Collections.Generic.List(Of DynamicDataProperty) Implements IDynamicData.GetDynamicDataProperties
        Return DynamicDataProperties
    End Function

    Public Sub RemoveAllDynamicDataProperties() Implements IDynamicData.RemoveAllDynamicDataProperties
        DynamicDataProperties.Clear()
    End Sub

    ''' <summary>
    ''' Removes the first binding with the given name and returns at once. Continuing the For Each
    ''' after Remove would throw InvalidOperationException because the list has changed.
    ''' </summary>
    Public Sub RemoveDynamicDataProperty(ByVal PropertyName As String) Implements IDynamicData.RemoveDynamicDataProperty
        For Each ddp As DynamicDataProperty In DynamicDataProperties
            If ddp.PropertyName = PropertyName Then
                DynamicDataProperties.Remove(ddp)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Produces one script line per enabled "shape_color" binding. It returns Nothing when no line
    ''' was produced, so CreateWebsiteComponents can skip the component.
    ''' </summary>
    Private Function GetDynamicDataJSComponent() As JSCDynamicData
        Dim JSCode As New StringBuilder()
        For Each ddp As DynamicDataProperty In DynamicDataProperties
            If ddp.Enabled = True Then
                Select Case ddp.PropertyName
                    Case "shape_color"
                        ' A triangle's colour sits in one border rather than the background, so
                        ' the CSS property follows the same rotation mapping as GeneratedStyles.
                        If ShapeType = ShapeTypes.TRIANGLE Then
                            Dim cssproperty As String = ""
                            Select Case RotationDegrees
                                Case 0
                                    cssproperty = "border-bottom-color"
                                Case 90
                                    cssproperty = "border-left-color"
                                Case 180
                                    cssproperty = "border-top-color"
                                Case 270
                                    cssproperty = "border-right-color"
                            End Select

                            ' A rotation outside the four handled values leaves the property
                            ' empty, and that binding emits no line.
                            If cssproperty.Length <> 0 Then
                                ' For a web-safe name abc, DataName col and rotation 90, this
                                ' writes $('#sabc').css('border-left-color',data['col']);.
                                JSCode.AppendLine(String.Format("$('#s{0}').css('{2}',data['{1}']);", WebsiteUtil.WebSafeName(Name), ddp.DataName, cssproperty))
                            End If
                        Else
                            ' Rectangles, circles and any other ShapeType value take the colour
                            ' through the background property.
                            JSCode.AppendLine(String.Format("$('#s{0}').css('background',data['{1}']);", WebsiteUtil.WebSafeName(Name), ddp.DataName))
                        End If
                End Select
            End If
        Next

        If JSCode.Length > 0 Then
            Dim JSC As New JSCDynamicData
            JSC.SetCode(JSCode.ToString)
            Return JSC
        Else
            Return Nothing
        End If
    End Function

#End Region 'Dynamic Data Property

End Class
