Imports System.Text
Imports System.Drawing

''' <summary>
''' Renders a clock zone with its own box style, the optional time, date and day-of-week text zones,
''' any extra zones, and the script that fills the text zones. Any of the three text zones may be
''' Nothing.
''' </summary>
Public Class LZCustomClock
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(System.Drawing.Color.Black)
    Public TextOpacity As Double = 1.0
    Public IgnoreTextOpacity As Boolean = True
    Public GradientFirstColor As LayoutColor = New LayoutColor(System.Drawing.Color.Black)
    Public GradientLastColor As LayoutColor = New LayoutColor(System.Drawing.Color.White)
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
    Public OverFlowHidden As Boolean = True
    Public BackgroundTileMode As Boolean = False
    Public BackgroundTileScale As Boolean = False
    Public BackgroundTileSize As LayoutArea = New LayoutArea(0, 0, 100, 100)


    '
    ' Text Formatting Parameters
    '

    Public TimeFormatString As String = "h:mm TT"
    Public DateFormatString As String = "MMMM d, yyyy"
    Public DayOfWeekFormatString As String = "wwww"


    '
    ' Layout Zones
    '

    ' these layout zones are static and fixed
    Public LayoutZoneTime As LZText = Nothing
    Public LayoutZoneDate As LZText = Nothing
    Public LayoutZoneDayOfWeek As LZText = Nothing

    ' these layout zones are dynamic and potentially allow for things like advertisements to be inserted 
    ' into the clock.
    Public LayoutZones As New List(Of LayoutZone)

    '
    ' get style format based on its coordinate and such
    '
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String

        Dim sb As New StringBuilder("")

        sb.AppendLine()

        If IgnoreTextOpacity = False Then
            sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name))) ' same id as the clock div emitted in CreateWebsiteComponents
        Else
            sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        End If

        sb.AppendLine("{")

        ' use background color or background image?
        If (BackgroundImage.FileName.Length <> 0) Then
            Dim FileName As String
            ' Must build the same name as GetAdditionalFileList, so the style points at the file
            ' that is actually written.
            FileName = outputFilePrefix & IO.Path.GetFileName(BackgroundImage.FileName) ' changes made to image path will have effect here
            sb.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(FileName, BackgroundColor, New LayoutPadding(0), BackgroundImageOptions))
        Else
            ' use gradient or solid color background
            If GradientEnable Then
                Dim lg As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor, GradientLastColor.ToSystemColor, GradientMode)
                sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(lg))
            Else
                sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
            End If
        End If

        sb.AppendLine(" padding: 0px;")

        ' set text color
        sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))

        ' apply transformation to scale and compensate for image not quite 4:3 and 16:9 aspect ratios
        sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))


        ' area is generally to be positioned on the screen
        sb.AppendLine(" position: absolute;")

        ' specify scroll or overflow hidden depending on the setting
        If OverFlowHidden Then
            sb.AppendLine(" overflow: hidden;")
        Else
            sb.AppendLine(" overflow: auto;")
        End If


        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))

        ' A BorderSize of 0 emits neither a border nor box-sizing.
        If BorderSize <> 0 Then

            ' Always specify border-box for WPC and web sizes so that the size is the same whether 
            ' the border is 0 or >0
            sb.AppendLine(String.Format(" box-sizing: border-box;"))

            Dim bp As New LayoutPadding(BorderSize)
            Dim cvt_bp = cc.ConvertPadding(bp)

            Dim uniformBorder As Integer = cvt_bp.All

            ' A -1 from All is taken to mean the converted sides differ, so each side is written
            ' separately. Otherwise one shorthand border is enough.
            If uniformBorder = -1 Then
                sb.AppendLine(String.Format(" border-left: {0}px solid {1};", cvt_bp.Left, BorderColor.ToHTMLHex))
                sb.AppendLine(String.Format(" border-right: {0}px solid {1};", cvt_bp.Right, BorderColor.ToHTMLHex))
                sb.AppendLine(String.Format(" border-top: {0}px solid {1};", cvt_bp.Top, BorderColor.ToHTMLHex))
                sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", cvt_bp.Bottom, BorderColor.ToHTMLHex))
            Else
                sb.AppendLine(String.Format(" border: {0}px solid {1};", uniformBorder, BorderColor.ToHTMLHex))
            End If
        End If

        If EnablePerCornerBorderRadius Then
            ' All radii are scaled with ConvertX, the vertical ones included.
            sb.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(BorderRadiusTopLeft)))
            sb.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(BorderRadiusTopRight)))
            sb.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(BorderRadiusBottomLeft)))
            sb.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(BorderRadiusBottomRight)))
        Else
            If BorderRadius <> 0 Then
                sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
            End If
        End If

        ' Opacity 1 is the default and emits nothing.
        If Opacity < 1 Then
            sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
        End If
        sb.AppendLine("}")


        sb.AppendLine()

        Return sb.ToString
    End Function

    Private Function GetJSComponents(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of JSComponent)
        Dim JSComponents = New List(Of JSComponent)

        Dim Name_WS = WebsiteUtil.WebSafeName(Name)
        Dim sb = New StringBuilder

        ' create a JQuery component so that JQuery will automatically get included into the 
        ' site or page that uses this component
        Dim jsc_jquery As JSCJQuery = New JSCJQuery()
        JSComponents.Add(jsc_jquery)

        ' create a time date syncing object (singleton)
        Dim jsc_timesync = New JSCDateTimeSync

        ' create a unique functionname for this clock instance
        jsc_timesync.FunctionName = "_clock_" & Name_WS
        JSComponents.Add(jsc_timesync)


        ' create Functions object so we can add javascript to the page.
        Dim jsc_functions = New JSCFunctions

        Dim customclock_JS = ""
        Dim sCCResName = "custom_clock_js.txt"
        customclock_JS = EmbeddedResource.GetFile(sCCResName, "")

        ' The embedded template uses $WPC_NAME$ for the clock name and $INSERT_CODE$ for the
        ' per-zone update lines. A zone left as Nothing adds no line, and with none set the
        ' placeholder becomes empty.
        customclock_JS = customclock_JS.Replace("$WPC_NAME$", Name_WS)

        Dim dateTime_JS = ""
        ' "{{" and "}}" are escaped braces for String.Format. The length check skips the update
        ' when the page has no element whose id is "p" plus the zone's web-safe name.
        Dim templateText As String = " if ( $('#p{0}').length ) {{ $('#p{0}').html({1});}}" & vbCrLf
        Dim replacementText As String

        ' text zone = time
        If Not IsNothing(LayoutZoneTime) Then
            replacementText = String.Format(templateText, WebsiteUtil.WebSafeName(LayoutZoneTime.Name), ConvertDateTimeFormatToJS(TimeFormatString))
            dateTime_JS = dateTime_JS & replacementText
        End If

        ' text zone = date
        If Not IsNothing(LayoutZoneDate) Then
            replacementText = String.Format(templateText, WebsiteUtil.WebSafeName(LayoutZoneDate.Name), ConvertDateTimeFormatToJS(DateFormatString))
            dateTime_JS = dateTime_JS & replacementText
        End If

        ' text zone = day of the week
        If Not IsNothing(LayoutZoneDayOfWeek) Then
            replacementText = String.Format(templateText, WebsiteUtil.WebSafeName(LayoutZoneDayOfWeek.Name), ConvertDateTimeFormatToJS(DayOfWeekFormatString))
            dateTime_JS = dateTime_JS & replacementText
        End If

        customclock_JS = customclock_JS.Replace("$INSERT_CODE$", dateTime_JS)


        ' fill the functions object with code.  Any thing that has this script (JQuery automatically is included).
        ' by simply having this code on the page, the jquery code to support it will automatically get added to the page
        ' using our WPC component section.
        jsc_functions.AppendCode(customclock_JS)
        JSComponents.Add(jsc_functions)

        Return JSComponents
    End Function

    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim padding As New LayoutPadding(BorderSize)

        Dim additionalFiles As New List(Of WebFile)

        ' add background file if there is one
        If Not (BackgroundImage.FileName.Length = 0) Then
            Dim paddedHeight As Integer
            Dim paddedWidth As Integer

            ' The image is sized to the inside of the border. Example: Height 100 with BorderSize
            ' 5 gives ConvertHeight(90).
            If padding.All <> 0 Then
                paddedHeight = cc.ConvertHeight(Height - (padding.Top + padding.Bottom))
                paddedWidth = cc.ConvertWidth(Width - (padding.Left + padding.Right))
            Else
                paddedHeight = cc.ConvertHeight(Height)
                paddedWidth = cc.ConvertWidth(Width)
            End If

            Dim FileName As String
            Dim wf As WebFile

            ' Same name as the CSS background in GeneratedStyles; change both together.
            FileName = outputFilePrefix & IO.Path.GetFileName(BackgroundImage.FileName) ' changes made to image path will have effect here
            ' Height is passed before width.
            wf = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, FileName, paddedHeight, paddedWidth, BackgroundImageOptions.ResizingOption)
            additionalFiles.Add(wf)
        End If

        Return additionalFiles
    End Function

    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements LayoutLib.IExternalReferences.GetExternalRefs
        Dim rlist As New List(Of ExternalFileRef)

        If Not (BackgroundImage.FileName.Length = 0) Then
            Dim er = New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            rlist.Add(er)
        End If


        '
        ' for each zone, get the external references it may have.
        ' Prepend the index of the layout zone so we can associate the ref 
        ' with its owner later
        '
        Dim i As Integer

        ' The index counts slots of this fixed array, including Nothing slots. Time is always 0,
        ' date 1 and day of week 2, even when an earlier slot is empty. SetExternalRef builds the
        ' same array in the same order, so both must change together.
        Dim zones = {LayoutZoneTime, LayoutZoneDate, LayoutZoneDayOfWeek}
        i = -1
        For Each z In zones
            i = i + 1
            If Not IsNothing(z) Then
                If TypeOf (z) Is IExternalReferences Then
                    Dim elist = DirectCast(z, IExternalReferences).GetExternalRefs
                    If (elist.Count <> 0) Then
                        For Each er In elist
                            ' A ref named "Image" on the date zone becomes "cz_1_Image".
                            ' SetExternalRef splits this back on "_".
                            er.Name = String.Format("{0}_{1}_{2}", "cz", i, er.Name)
                        Next
                        rlist.AddRange(elist)
                    End If
                End If
            End If
        Next


        '
        ' for each zone, get the external references it may have.
        ' Prepend the index of the layout zone so we can associate the ref 
        ' with its owner later
        '
        i = -1
        ' Indexes follow the current order of LayoutZones, so the list must not be reordered or
        ' changed between reading refs and setting them back.
        For Each z In LayoutZones
            i = i + 1
            If TypeOf (z) Is IExternalReferences Then
                Dim elist = DirectCast(z, IExternalReferences).GetExternalRefs
                If (elist.Count <> 0) Then
                    For Each er In elist
                        er.Name = String.Format("{0}_{1}_{2}", "lz", i, er.Name)
                    Next
                    rlist.AddRange(elist)
                End If
            End If
        Next

        Return rlist
    End Function

    Public Sub SetExternalRef(efr As ExternalFileRef) Implements LayoutLib.IExternalReferences.SetExternalRef
        ' "BackgroundImage" is this clock's own image. Child refs always carry a "cz_" or "lz_"
        ' prefix, so a child ref with the same name cannot collide with it.
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        Else

            Dim zones = {LayoutZoneTime, LayoutZoneDate, LayoutZoneDayOfWeek}

            If efr.Name.StartsWith("cz") Then
                Dim nameParts() As String
                nameParts = Split(efr.Name, "_")

                ' Only names that split into exactly three parts are routed. An inner ref whose
                ' own name contains "_" is ignored here.
                If nameParts.Length = 3 Then

                    Dim index As Integer = -1
                    Int32.TryParse(nameParts(1), index)

                    If index <> -1 Then
                        If index < zones.Length Then
                            ' Expects the slot to hold a zone that implements IExternalReferences,
                            ' as it did when GetExternalRefs produced this name.
                            Dim x = DirectCast(zones(index), IExternalReferences)
                            ' Drop the prefix so the child sees the name it reported.
                            efr.Name = nameParts(2)
                            x.SetExternalRef(efr)
                        End If
                    End If
                End If

            ElseIf efr.Name.StartsWith("lz") Then
                Dim nameParts() As String
                nameParts = Split(efr.Name, "_")

                If nameParts.Length = 3 Then

                    Dim index As Integer = -1
                    Int32.TryParse(nameParts(1), index)

                    If index <> -1 Then
                        If index < LayoutZones.Count Then
                            Dim x = DirectCast(LayoutZones(index), IExternalReferences)
                            efr.Name = nameParts(2)
                            x.SetExternalRef(efr)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim WebComponents As New WebsiteComponents

        ' create style 
        WebComponents.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

        ' create component id to represent a custom js file.
        WebComponents.JSComponents = GetJSComponents(cc, outputFilePrefix)

        ' create the additional files
        WebComponents.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

        '
        ' Create the HTML
        '
        Dim sb As New StringBuilder

        Dim Name_WS = WebsiteUtil.WebSafeName(Name)

        Dim classInclude As String = ""
        If ZoneSetClass <> String.Empty Then
            ' The trailing space keeps the class attribute apart from the id that follows.
            classInclude = String.Format("class='{0}' ", ZoneSetClass)
        End If

        sb.AppendLine(String.Format("    <div {0}id=""{1}"">", classInclude, Name_WS))

        ' gather the time, date and day of week text zones into one array that we can display
        ' in a common loop with our array of "other layout zones"
        Dim allLayoutzones = {LayoutZoneTime, LayoutZoneDate, LayoutZoneDayOfWeek}

        ' from the above array, pull out all non-nothing entries and create a new list
        Dim trimmed_AllLayoutZones As New List(Of LayoutZone)
        For Each item In allLayoutzones
            If Not IsNothing(item) Then
                trimmed_AllLayoutZones.Add(item)
            End If
        Next

        ' add to the new list all the other layout zones
        trimmed_AllLayoutZones.AddRange(LayoutZones)

        ' convert to array (which has the text zones, then the other zones)
        Dim zoneDisplayOrder() As LayoutZone = trimmed_AllLayoutZones.ToArray

        ' now sort according to the zones displayorder property
        Dim sortedDisplayZones = From item In zoneDisplayOrder Order By item.DisplayIndex

        ' now that all the items are in order, loop through them.  The layout zone is responsible for outputting
        ' the actual HTML for itself.
        For Each lz As IWebsiteCreator In sortedDisplayZones
            Dim wc As WebsiteComponents

            ' Child zones get the clock name added to the prefix, which keeps their output files
            ' apart from this clock's files.
            wc = lz.CreateWebsiteComponents(websiteType, boptsMask, cc, String.Format("{0}_{1}", outputFilePrefix, Name_WS), EditMode)

            sb.Append(wc.htmlText)

            ' Child styles are appended after this clock's own rule.
            WebComponents.styles &= wc.styles
            WebComponents.JSComponents.AddRange(wc.JSComponents)
            WebComponents.AdditionalFiles.AddRange(wc.AdditionalFiles)
        Next

        sb.AppendLine("    </div>") ' end clock div

        WebComponents.htmlText = sb.ToString

        Return WebComponents
    End Function


    ''' <summary>
    ''' Turns a user pattern into a JavaScript expression over the td object. Longer tokens are
    ''' swapped for numbered markers before shorter ones (MMMM before MMM, MM, M; hh before h), so
    ''' "MM" is never read as two "M" tokens. The markers contain no letters, so later token passes
    ''' cannot touch them. Example: "MMMM d, yyyy" becomes _cs_lmonths[td.month] +' '+ td.day +', '+
    ''' td.year
    ''' </summary>
    Private Function ConvertDateTimeFormatToJS(ByVal formatStr As String) As String
        formatStr = formatStr.Replace("MMMM", "$1$") ' full month name
        formatStr = formatStr.Replace("MMM", "$2$") ' short month name
        formatStr = formatStr.Replace("MM", "$3$") ' month number 2 digits
        formatStr = formatStr.Replace("M", "$4$") ' month number 1 or 2 digits

        formatStr = formatStr.Replace("dd", "$5$") ' day number 2 digits
        formatStr = formatStr.Replace("d", "$6$") ' day number 1 or 2 digits
        formatStr = formatStr.Replace("yyyy", "$7$") ' year full

        formatStr = formatStr.Replace("HH", "$8$") ' 24 hour 2 digits
        formatStr = formatStr.Replace("H", "$9$") ' 24 hour 1 or 2 digits
        formatStr = formatStr.Replace("hh", "$10$") ' 12 hour 2 digits
        formatStr = formatStr.Replace("h", "$11$") ' 12 hour 1 or 2 digits
        formatStr = formatStr.Replace("mm", "$12$") ' minutes 2 digits
        formatStr = formatStr.Replace("m", "$13$") ' minutes 1 or 2 digits
        formatStr = formatStr.Replace("tt", "$14$") ' "am" or "pm" 
        formatStr = formatStr.Replace("TT", "$15$") ' "AM" or "PM" 

        formatStr = formatStr.Replace("wwww", "$16$") ' long day name
        formatStr = formatStr.Replace("www", "$17$") ' day name
        formatStr = formatStr.Replace("ww", "$18$") ' short day name

        formatStr = formatStr.Replace("WWWW", "$19$") ' long day name upper case
        formatStr = formatStr.Replace("WWW", "$20$") ' day name upper case
        formatStr = formatStr.Replace("WW", "$21$") ' short day name upper case


        ' now put it together with string javascript version
        formatStr = formatStr.Replace("$1$", "'+ _cs_lmonths[td.month] +'")
        formatStr = formatStr.Replace("$2$", "'+ _cs_months[td.month] +'")
        formatStr = formatStr.Replace("$3$", "'+ ((td.month<10)?'0'+td.month:td.month) +'")
        formatStr = formatStr.Replace("$4$", "'+ td.month +'")

        formatStr = formatStr.Replace("$5$", "'+ ((td.day<10)?'0'+td.day:td.day) +'")
        formatStr = formatStr.Replace("$6$", "'+ td.day +'")
        formatStr = formatStr.Replace("$7$", "'+ td.year +'")

        formatStr = formatStr.Replace("$8$", "'+ ((td.hours<10)?'0'+td.hours:td.hours) +'")
        formatStr = formatStr.Replace("$9$", "'+ td.hours +'")
        formatStr = formatStr.Replace("$10$", "'+ ((td.hours12<10)?'0'+td.hours12:td.hours12) +'")
        formatStr = formatStr.Replace("$11$", "'+ td.hours12 +'")
        formatStr = formatStr.Replace("$12$", "'+ ((td.mins<10)?'0'+td.mins:td.mins) +'")
        formatStr = formatStr.Replace("$13$", "'+ td.mins +'")
        formatStr = formatStr.Replace("$14$", "'+ ((td.hours<12)?'am':'pm') +'")
        formatStr = formatStr.Replace("$15$", "'+ ((td.hours<12)?'AM':'PM') +'")

        formatStr = formatStr.Replace("$16$", "'+ _cs_ldays[td.weekday] +'")
        formatStr = formatStr.Replace("$17$", "'+ _cs_days[td.weekday] +'")
        formatStr = formatStr.Replace("$18$", "'+ _cs_sdays[td.weekday] +'")

        formatStr = formatStr.Replace("$19$", "'+ _cs_ldays[td.weekday].toUpperCase() +'")
        formatStr = formatStr.Replace("$20$", "'+ _cs_days[td.weekday].toUpperCase() +'")
        formatStr = formatStr.Replace("$21$", "'+ _cs_sdays[td.weekday].toUpperCase() +'")

        ' Two adjacent tokens leave an empty string literal between them, and this joins them with
        ' a single "+". Example: "HHmm" gives hours +''+ minutes, which becomes hours + minutes.
        formatStr = formatStr.Replace("+''+", "+")
        ' Each token was wrapped as "'+ expr +'". A pattern that starts or ends with a token
        ' leaves a dangling quote and plus, and stripping it lets the result go straight into
        ' .html(...). Leading or trailing literal text is closed with a quote instead.
        If formatStr.StartsWith("'+ ") Then
            formatStr = formatStr.Remove(0, 3)
        Else
            formatStr = "'" & formatStr
        End If
        If formatStr.EndsWith(" +'") Then
            formatStr = formatStr.Remove(formatStr.Length - 3, 3)
        Else
            formatStr = formatStr & "'"
        End If

        Return formatStr
    End Function


    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        ' Border width and radii go through ConvertMaintainRatio, while position and size are
        ' converted by the base call.
        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)

        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)

    End Sub

End Class
