' Renders a table zone as web output: an HTML grid of cells built from an embedded template, CSS
' rules for the zone, its table and its cells, and, when auto-loading is on, JavaScript that fills
' the cells from an XML source. CreateWebsiteComponents is the single entry point; it passes the
' same arguments to four private builders that only read the zone's fields. Element ids tie the
' parts together: the CSS selectors use the web-safe zone name, and the script targets span ids of
' the form {name}{row}_{col}, which GeneratedHTML writes. Row and column counts are held in two
' grid models at once and must be changed through the NumberOfRows and NumberOfCols properties.
' AdjustCoordinates rescales the stored measurements in place, and the background image is exposed
' as one named external reference.
#Region "imports"

Imports System.Xml.Serialization
Imports System.Xml
Imports System.Text
Imports System.IO
Imports System.Drawing

#End Region ' imports

''' <summary>
''' IExternalReferences lets outside code list and rewrite the background image path;
''' IWebsiteCreator supplies the method that produces the HTML, CSS, script and file bundle for this
''' zone.
''' </summary>
Public Class LZTable
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

#Region "Constants"
    ''' <summary>
    ''' Applied by the constructor through the properties, so both grid models start at 8 rows by 4
    ''' columns.
    ''' </summary>
    Private Const DEFAULT_NUM_ROWS = 8
    Private Const DEFAULT_NUM_COLS = 4

    ' Table will display empty data for this long until it loads
    ' the initial data. At 3 seconds, usually we haven't loaded
    Private Const INITIAL_LOAD_MS = 3000

#End Region ' Constants

#Region "Public Properties"

    ' number of rows and columns of data

    <XmlIgnore()>
    Public Property NumberOfRows() As Integer
        Get
            ' The getter reads only TableCellProperties, while the setter writes both models.
            ' Assigning a count to one model directly would leave TableText at the old size and
            ' the two grids out of step.
            Return TableCellProperties.NumOfRows
        End Get
        Set(ByVal Value As Integer)
            TableCellProperties.NumOfRows = Value
            TableText.NumOfRows = Value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps this out of the XML form, so the count is held only in the two models it
    ''' forwards to.
    ''' </summary>
    <XmlIgnore()>
    Public Property NumberOfCols As Integer
        Get
            Return TableCellProperties.NumOfCols
        End Get
        Set(ByVal Value As Integer)
            TableCellProperties.NumOfCols = Value
            TableText.NumOfCols = Value
        End Set
    End Property

    ''' <summary>
    ''' When AutoWidth is False, ColumnWidths is matched to columns by index. Entries past
    ''' NumberOfCols are ignored, and columns without an entry get no width style.
    ''' </summary>
    Public AutoWidth As Boolean = True ' automatically set column widths
    ''' <summary>
    ''' When True, GeneratedHTML sizes text from the row height (two thirds of Height /
    ''' NumberOfRows). When False, each cell uses its own or the default font size, converted to
    ''' output pixels.
    ''' </summary>
    Public AutoTextHeight As Boolean = True ' automatically set text sizes (and enable updates)
    Public ColumnWidths As New List(Of LayoutTableColumnWidth)

    ' when this is set (or legacy TextAreaColumn property), go get data from there

    Public AutoLoad As Boolean = False
    Public AutoLoadUpdateMinutes As Integer = 60 ' default once an hoir (zero means never?)
    ''' <summary>
    ''' Empty means GetAdditionalFileList writes TableText to {prefix}{name}.xml and the script
    ''' reads that file. A value starting with "http" is used unchanged. Any other value keeps only
    ''' its file name behind the prefix, so "data\menu.xml" with prefix "site_" becomes
    ''' "site_menu.xml".
    ''' </summary>
    Public AutoLoadURL As String = ""

    ' properties common to every zone 
    Public BackgroundImage As New LayoutImage
    Public BackgroundImageOptions As New LayoutImageOptions
    ''' <summary>
    ''' Only values below 1.0 emit an opacity rule, and that rule goes on the outer div.
    ''' </summary>
    Public Opacity As Double = 1.0

    ''' <summary>
    ''' Becomes a uniform LayoutPadding in GeneratedStyles that sets the outer border widths. It
    ''' also shifts the table origin in GeneratedHTML and insets the inner div when
    ''' IgnoreTextOpacity is False.
    ''' </summary>
    Public BorderSize As Integer = 0 ' size of border around table
    Public BorderColor As New LayoutColor(Color.Black) ' color of ...
    Public TextOpacity As Double = 1.0 ' opacity of foreground text
    ''' <summary>
    ''' When False, the outer div rule gets the selector suffix "1", and a second div#{name} rule
    ''' carrying TextOpacity is written.
    ''' </summary>
    Public IgnoreTextOpacity As Boolean = True ' default NO textarea so ignor
    ' properties common to every Table
    Public TableBorderSize As Integer = 0 ' size of border around table
    Public TableBorderColor As New LayoutColor(Color.Black) ' color of ...
    ''' <summary>
    ''' Substituted as 1 or 0 for $CELL_BORDERS$ in the HTML template.
    ''' </summary>
    Public EnableCellBorders As Boolean = False

    ''' <summary>
    ''' Left and Top, less BorderSize, become the table's offset inside the zone.
    ''' </summary>
    Public TablePadding As New LayoutPadding(0, 0, 0, 0)
    ''' <summary>
    ''' Padding for every td from the CSS. A cell whose UseDefaultTextPadding is False adds its own
    ''' inline padding, which takes precedence over the stylesheet.
    ''' </summary>
    Public TextPadding As New LayoutPadding(0, 0, 0, 0)

    ''' <summary>
    ''' Defaults a cell falls back to when its matching UseDefault flag is True. Alignment, family,
    ''' weight and style also go into the table and td rules.
    ''' </summary>
    Public TextProperties As New LayoutTextProperties
    Public TableText As New LayoutTableText
    Public TableCellProperties As New LayoutTableCellProperties

    ''' <summary>
    ''' Used only when EnablePerCornerBorderRadius is False and the value is non-zero.
    ''' </summary>
    Public BorderRadius As Integer = 0 ' radius of the border around every thing

    ''' <summary>
    ''' The gradient is used only when GradientEnable is True and no background image is set; an
    ''' image always takes precedence.
    ''' </summary>
    Public GradientFirstColor As New LayoutColor(Color.Black)
    Public GradientLastColor As New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0

#End Region ' Public Properties

    ''' <summary>
    ''' Goes through the properties so TableText and TableCellProperties receive the same default
    ''' size.
    ''' </summary>
    Public Sub New()
        NumberOfRows = DEFAULT_NUM_ROWS
        NumberOfCols = DEFAULT_NUM_COLS
    End Sub

#Region "Get File List"
    ''' <summary>
    ''' Returns zero, one or two files. The XML file name {prefix}{name}.xml must match the URL that
    ''' GetJSComponents builds for an empty AutoLoadURL. The image is written as prefix plus the
    ''' source file name, which is the same name GeneratedStyles puts into the CSS background.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim fileList As New List(Of WebFile)
        Dim wf As WebFile
        Dim convertHeight As Integer = 0 ' our zone height converted to pixels
        Dim convertWidth As Integer = 0 ' our zone width converted to pixels

        ' default file is table_js
        If AutoLoad AndAlso AutoLoadURL.Length = 0 Then
            Dim s As String

            s = TableText.Serialize()
            wf = WebFile.CreateStringDataWebFile(outputFilePrefix & WebsiteUtil.WebSafeName(Name) & ".xml", s)
            fileList.Add(wf)
        End If

        If BackgroundImage.FileName.Length <> 0 Then
            '
            ' need to add filename to our file list - if it exists
            ' 
            convertHeight = cc.ConvertHeight(Height)
            ' The image is resized to the zone's size in output pixels, so the CSS background and
            ' the file match the div.
            convertWidth = cc.ConvertWidth(Width)

            Dim outFile As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            wf = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, outFile, convertHeight, convertWidth, BackgroundImageOptions.ResizingOption)

            fileList.Add(wf)
        End If
        Return fileList
    End Function

    ''' <summary>
    ''' Returns an empty list when AutoLoad is False. Otherwise it adds a request chain, a one-shot
    ''' timer, the per-table shared variables and the function code, in that order.
    ''' </summary>
    Private Function GetJSComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of JSComponent)
        Dim components As New List(Of JSComponent)
        Dim jsc As JSComponent

        If AutoLoad Then
            Dim [NameOf] = WebsiteUtil.WebSafeName(Name)
            Dim js As String
            Dim urlname As String
            '
            ' add various Javascript components we need to make this
            ' table work
            '

            ' Chain Component
            Dim Chain As New JSCXMLRequestChain
            components.Add(Chain)

            ' timer object
            Dim tc As New JSCTimer()
            ' The handler name is built from the web-safe name, the same value substituted for
            ' $WPC_NAME$ in the script below.
            tc.HandlerName = "getData_" & [NameOf]
            tc.TimerMS = INITIAL_LOAD_MS
            tc.OneTime = True
            components.Add(tc)


            '
            ' the shared vars
            ' generally used to determine if we should call the update function
            Dim sv As New JSCSharedVars()
            ' Each variable is prefixed with the table's own name, so two tables on one page keep
            ' separate state. Initial values are script literals written as text, such as "0", "3"
            ' and "null".
            sv.AddVar([NameOf] & "_counter", "0")
            sv.AddVar([NameOf] & "_retries", "3")
            sv.AddVar([NameOf] & "_currentItem", "0")
            sv.AddVar([NameOf] & "_xmlResponseDoc", "null")
            sv.AddVar([NameOf] & "_pages", "null")
            components.Add(sv)

            '
            ' the functions
            '
            jsc = New JSCFunctions
            Dim fn As JSCFunctions = CType(jsc, JSCFunctions)

            Dim sourceFile As String = "table_js.txt"
            Dim errMsg As String = ""
            js = EmbeddedResource.GetFile(sourceFile, errMsg)
            '
            ' find URL of our data...
            '
            urlname = AutoLoadURL
            ' For an empty URL, the name comes from the same prefix and web-safe name that
            ' GetAdditionalFileList uses for the XML it writes.
            If urlname.Length = 0 Then
                urlname = outputFilePrefix & [NameOf] & ".xml"
            ElseIf Not urlname.StartsWith("http") Then
                urlname = outputFilePrefix & System.IO.Path.GetFileName(urlname)
            End If

            js = js.Replace("$WPC_NAME$", [NameOf])
            js = js.Replace("$MENU_URL$", urlname)


            ' The integers are converted to strings to fill the placeholders in the template.
            js = js.Replace("$ROW_COUNT$", NumberOfRows)
            js = js.Replace("$COL_COUNT$", NumberOfCols)

            '
            ' Javascript pieces to set default empty data
            '
            ' begin generated code
            Dim colNum As Integer = NumberOfCols
            ' Only the first four columns get a script line, for the cell spans {name}{row}_0 to
            ' {name}{row}_3. Columns after the fourth are not touched by the script.
            Dim js_set As String = ""
            ' Six tabs indent the second and later generated lines; the first line gets no indent.
            Dim spaceStr As String = vbTab & vbTab & vbTab & vbTab & vbTab & vbTab

            ' Clears each shown column of row a to "&nbsp;". The id built here, name + row + "_" +
            ' column, matches the span ids written by GeneratedHTML.
            js_set = "document.getElementById('$WPC_NAME$'+(a)+'_0').innerHTML = ""&nbsp;""" & vbCrLf

            If colNum > 1 Then
                js_set &= spaceStr & "document.getElementById('$WPC_NAME$'+(a)+'_1').innerHTML = ""&nbsp;""" & vbCrLf

                If colNum > 2 Then
                    js_set &= spaceStr & "document.getElementById('$WPC_NAME$'+(a)+'_2').innerHTML = ""&nbsp;""" & vbCrLf

                    If colNum > 3 Then
                        js_set &= spaceStr & "document.getElementById('$WPC_NAME$'+(a)+'_3').innerHTML = ""&nbsp;""" & vbCrLf
                    End If
                End If
            End If
            ' js_set is inserted after the $WPC_NAME$ pass over js has already run, so its own
            ' placeholders must be replaced here or the literal token would remain.
            js_set = js_set.Replace("$WPC_NAME$", [NameOf])
            js = js.Replace("$JS_SET_DEFAULT_TABLE_ITEMS$", js_set)


            ' now for real table cell data

            js_set = "document.getElementById('$WPC_NAME$'+(a)+'_0').innerHTML = x[a].childNodes[1].textContent;" & vbCrLf

            If colNum > 1 Then
                js_set &= spaceStr & "document.getElementById('$WPC_NAME$'+(a)+'_1').innerHTML = x[a].childNodes[3].textContent;" & vbCrLf

                If colNum > 2 Then
                    js_set &= spaceStr & "document.getElementById('$WPC_NAME$'+(a)+'_2').innerHTML = x[a].childNodes[5].textContent;" & vbCrLf

                    If colNum > 3 Then
                        js_set &= spaceStr & "document.getElementById('$WPC_NAME$'+(a)+'_3').innerHTML = x[a].childNodes[7].textContent;" & vbCrLf
                    End If
                End If
            End If
            js_set = js_set.Replace("$WPC_NAME$", [NameOf])
            js = js.Replace("$JS_SET_TABLE_ITEMS$", js_set)


            ' short reset counter - small number of retries between hard resets. Keep at 3 or 4.
            js = js.Replace("$SHORT_RESET$", 3)
            js = js.Replace("$UPDATE_MINUTES$", AutoLoadUpdateMinutes)

            ' now comment out update unless the data comes over http
            If urlname.Contains("http://") OrElse urlname.Contains("https://") Then
                js = js.Replace("$COMMENT_UPDATE$", "")
            Else
                ' "//" turns the remainder of that template line into a JavaScript comment.
                js = js.Replace("$COMMENT_UPDATE$", "//")
            End If

            ' now...  add the completed JS file to our JS component
            fn.AppendCode(js)

            components.Add(fn)
        End If

        Return (components)
    End Function

#End Region ' file and JS components

#Region "Generate HTML"

    ''' <summary>
    ''' Loads the HTML template and fills the name, table offset and cell-border placeholders. It
    ''' then builds one &lt;tr&gt; per row with one &lt;td&gt; per column into $TABLE_ROWS$. Edit
    ''' mode puts an input in each cell, and published mode puts a span the script can fill.
    ''' </summary>
    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim html As String = ""
        Dim convertedHeight As Integer
        Dim convertedWidth As Integer
        Dim convertedYoffset As Integer
        Dim convertedXoffset As Integer

        convertedHeight = cc.ConvertHeight(Height)
        convertedWidth = cc.ConvertWidth(Width)

        convertedYoffset = cc.ConvertHeight(TopY)
        convertedXoffset = cc.ConvertWidth(LeftX)

        ' some internals
        Dim [NameOf] = WebsiteUtil.WebSafeName(Name)
        ' Example: Height 240 with 8 rows gives 240 / 8 * 2 / 3 = 20 before conversion. When
        ' AutoTextHeight is False, this value is overwritten cell by cell in the loop.
        Dim fontSize = cc.ConvertHeight(Height / NumberOfRows * 2 / 3)

        Dim resName As String = "table_html.txt"
        Dim errMsg As String = ""
        html = EmbeddedResource.GetFile(resName, errMsg)
        '
        ' initial replacements
        '
        html = html.Replace("$WPC_NAME$", [NameOf])

        ' left and top coords for table
        Dim tableTop As Integer
        Dim tableLeft As Integer

        ' The offset is relative to the zone origin. With TablePadding.Left 10 and BorderSize 2,
        ' this gives ConvertX(8).
        tableLeft = cc.ConvertX(0 + (TablePadding.Left - BorderSize))
        tableTop = cc.ConvertY(0 + (TablePadding.Top - BorderSize))

        Dim tableHeight As Integer
        Dim tableWidth As Integer
        tableHeight = cc.ConvertHeight(Height - (TablePadding.Top + TablePadding.Bottom))
        tableWidth = cc.ConvertWidth(Width - (TablePadding.Left + TablePadding.Right))

        html = html.Replace("$TABLE_TOP$", tableTop)
        html = html.Replace("$TABLE_LEFT$", tableLeft)

        If EnableCellBorders Then
            html = html.Replace("$CELL_BORDERS$", 1)
        Else
            html = html.Replace("$CELL_BORDERS$", 0)
        End If


        ' now add our table rows/cells as needed
        Dim tr As Integer
        Dim tc As Integer
        Dim tableRows As String
        Dim lcp As LayoutTableCell
        Dim widthArray As New List(Of Integer)

        tableRows = ""

        ' Cell styling comes from TableCellProperties at the same row and column as the text from
        ' TableText.
        For tr = 0 To NumberOfRows - 1
            tableRows &= ControlChars.Tab & ControlChars.Tab & "<tr>" & vbCrLf

            For tc = 0 To (NumberOfCols - 1)
                lcp = Me.TableCellProperties.GetTableCellProperties(tr, tc)
                Dim textNum As String = "&nbsp;"

                ' do actual text
                If Not AutoLoad OrElse websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
                    textNum = Me.TableText.GetTableText(tr, tc)
                    If textNum = String.Empty Then
                        textNum = "&nbsp;"
                    End If
                End If

                ' for EditMode, what we are creating is:
                ' <td style=cell.style><input id="table1" style=array of table atributes, and style=array of text attributes  ></td>
                If EditMode = True Then
                    Dim s1 As String = ""
                    Dim StyleAttribText As String = ""

                    Dim ltp As LayoutTextProperties
                    ' IIf evaluates both branches and returns Object, so the enum values pass
                    ' through CInt. Each attribute independently takes the default or the cell's
                    ' own value.
                    Dim HAlign As LayoutTextProperties.HorizontalAlignments = CInt(IIf(lcp.UseDefaultAlignHoriz = True, TextProperties.AlignHoriz, lcp.AlignHoriz))
                    Dim VAlign As LayoutTextProperties.VerticalAlignments = CInt(IIf(lcp.UseDefaultAlignVert = True, TextProperties.AlignVert, lcp.AlignVert))

                    Dim FontStyle As String = IIf(lcp.UseDefaultFontStyle = True, TextProperties.FontStyle, lcp.FontStyle)
                    Dim FontWeight As String = IIf(lcp.UseDefaultFontWeight = True, TextProperties.FontWeight, lcp.FontWeight)
                    Dim FontFamily As String = IIf(lcp.UseDefaultFontFamily = True, TextProperties.FontFamily, lcp.FontFamily)
                    Dim FontColor As LayoutColor = CType(IIf(lcp.UseDefaultForegroundColor = True, ForegroundColor, lcp.ForegroundColor), LayoutColor)


                    ' Runs before ltp is built, so in edit mode the per-cell size is stored in ltp
                    ' too. MakeTextStyle, however, takes its size from its own argument.
                    If Not AutoTextHeight Then
                        fontSize = cc.ConvertHeight(CInt(IIf(lcp.UseDefaultFontSize = True, TextProperties.FontSize, lcp.FontSize)))
                    End If

                    ltp = New LayoutTextProperties(FontFamily, fontSize, FontWeight, FontStyle, HAlign, VAlign)



                    ' A text style is written only when at least one of style, family, weight or
                    ' alignment is overridden. A cell that overrides only its font size or colour
                    ' gets no inline text style.
                    If lcp.UseDefaultFontStyle = False OrElse lcp.UseDefaultFontFamily = False OrElse
                       lcp.UseDefaultFontWeight = False OrElse lcp.UseDefaultAlignVert = False OrElse
                       lcp.UseDefaultAlignHoriz = False Then
                        StyleAttribText = MakeTextStyle(ltp, FontColor.ToSystemColor, fontSize)
                    End If


                    If lcp.UseDefaultBackgroundColor = False Then
                        s1 &= String.Format(" background-color:{0};", lcp.BackgroundColor.ToHTMLHex)
                    End If

                    ' add padding style to this table cell
                    If lcp.UseDefaultTextPadding = False Then
                        s1 &= WebsiteUtil.MakePaddingStyle(cc.ConvertPadding(lcp.TextPadding))
                    End If

                    ' The placeholder becomes an empty value. Double quotes become &quot; because
                    ' the text sits inside a double-quoted value attribute.
                    Dim textNum2 As String = textNum
                    If textNum2 = "&nbsp;" Then
                        textNum2 = ""
                    End If
                    textNum2 = textNum2.Replace("""", "&quot;")

                    ' Widths go only on row 0, and the table is styled table-layout: fixed, which
                    ' takes column widths from the first row. Pixel widths are converted and get
                    ' "px"; any other unit is written unchanged with "%".
                    If tr = 0 AndAlso Not AutoWidth AndAlso tc < ColumnWidths.Count Then
                        Dim tcw As LayoutTableColumnWidth = ColumnWidths.Item(tc)
                        If Not tcw.AutoSize Then
                            s1 &= String.Format(" width:{0}{1}", IIf(tcw.WidthUnit = LayoutTableColumnWidth.WidthUnitTypes.pixels, cc.ConvertWidth(tcw.Width), tcw.Width), IIf(tcw.WidthUnit = LayoutTableColumnWidth.WidthUnitTypes.pixels, "px", "%"))
                        End If
                    End If
                    ' Example: zone "T1", row 2, column 3 gives id "iT1_2_3" when the web-safe
                    ' name is "T1".
                    tableRows &= String.Format(ControlChars.Tab & ControlChars.Tab & "<td style=""{0}"" >" &
                                                    "<input id=""i{1}_{2}_{3}"" style=""{4}"" type=""Text"" value=""{5}""></td>" & vbCrLf, s1, [NameOf], tr, tc, StyleAttribText, textNum2)
                Else
                    ' not edit mode.
                    Dim s1 As String = ""


                    Dim ltp As LayoutTextProperties
                    Dim HAlign As LayoutTextProperties.HorizontalAlignments = CInt(IIf(lcp.UseDefaultAlignHoriz = True, TextProperties.AlignHoriz, lcp.AlignHoriz))
                    Dim VAlign As LayoutTextProperties.VerticalAlignments = CInt(IIf(lcp.UseDefaultAlignVert = True, TextProperties.AlignVert, lcp.AlignVert))

                    Dim FontStyle As String = IIf(lcp.UseDefaultFontStyle = True, TextProperties.FontStyle, lcp.FontStyle)
                    Dim FontWeight As String = IIf(lcp.UseDefaultFontWeight = True, TextProperties.FontWeight, lcp.FontWeight)
                    Dim FontFamily As String = IIf(lcp.UseDefaultFontFamily = True, TextProperties.FontFamily, lcp.FontFamily)
                    Dim FontColor As LayoutColor = CType(IIf(lcp.UseDefaultForegroundColor = True, ForegroundColor, lcp.ForegroundColor), LayoutColor)


                    ltp = New LayoutTextProperties(FontFamily, fontSize, FontWeight, FontStyle, HAlign, VAlign)

                    ' Runs after ltp is built, but MakeTextStyle takes the size from the fontSize
                    ' argument, so the inline size is still the per-cell value.
                    If Not AutoTextHeight Then
                        fontSize = cc.ConvertHeight(CInt(IIf(lcp.UseDefaultFontSize = True, TextProperties.FontSize, lcp.FontSize)))
                    End If


                    If lcp.UseDefaultFontStyle = False OrElse lcp.UseDefaultFontFamily = False OrElse
                       lcp.UseDefaultFontWeight = False OrElse lcp.UseDefaultAlignVert = False OrElse
                       lcp.UseDefaultAlignHoriz = False Then
                        s1 = MakeTextStyle(ltp, FontColor.ToSystemColor, fontSize)
                    End If


                    If lcp.UseDefaultBackgroundColor = False Then
                        s1 &= String.Format(" background-color:{0};", lcp.BackgroundColor.ToHTMLHex)
                    End If


                    ' add padding style to this table cell
                    If lcp.UseDefaultTextPadding = False Then
                        s1 &= WebsiteUtil.MakePaddingStyle(cc.ConvertPadding(lcp.TextPadding))
                    End If

                    If tr = 0 AndAlso Not AutoWidth AndAlso tc < ColumnWidths.Count Then
                        Dim tcw As LayoutTableColumnWidth = ColumnWidths.Item(tc)
                        If Not tcw.AutoSize Then
                            s1 &= String.Format(" width:{0}{1}", IIf(tcw.WidthUnit = LayoutTableColumnWidth.WidthUnitTypes.pixels, cc.ConvertWidth(tcw.Width), tcw.Width), IIf(tcw.WidthUnit = LayoutTableColumnWidth.WidthUnitTypes.pixels, "px", "%"))
                        End If
                    End If

                    ' NOTE... I added <span id="...">TextNum<span> as an experiment
                    ' Probably should revert to <td id="....">TextNum<td> - but this is a little better.
                    '
                    tableRows &= String.Format(ControlChars.Tab & ControlChars.Tab & "<td style=""{0}"" >" &
                                                    "<span id=""{1}{2}_{3}"">{4}</span></td>" & vbCrLf,
                                                    s1, [NameOf], tr, tc, textNum)
                End If


            Next tc
            tableRows &= ControlChars.Tab & ControlChars.Tab & "</tr>" & vbCrLf
        Next tr
        ' The HTML template receives all rows at once through the single $TABLE_ROWS$ placeholder.
        html = html.Replace("$TABLE_ROWS$", tableRows)


        Return html
    End Function

    ''' <summary>
    ''' Returns a complete style="..." attribute holding only the family, weight and style that
    ''' differ from defaultLtp, or an empty string when all three match.
    ''' </summary>
    Private Function MakeColumnTextStyle(ByVal Ltp As LayoutTextProperties, ByVal defaultLtp As LayoutTextProperties) As String
        ' as above, 
        '
        Dim s As String = ""

        If Ltp.FontFamily <> defaultLtp.FontFamily Then
            s &= " font-family:" & LayoutTextProperties.htmlSafeFontFamily(Ltp.FontFamily) & ";"
        End If

        If Ltp.FontWeight <> defaultLtp.FontWeight Then
            s &= " font-weight:" & Ltp.FontWeight & ";"
        End If

        If Ltp.FontStyle <> defaultLtp.FontStyle Then
            s &= " font-style:" & Ltp.FontStyle & ";"
        End If

        If s.Length <> 0 Then
            s = " style=""" & s & """"
        End If

        Return s
    End Function

    '
    ' Shared function.
    '
    Public Shared Function ConvertXMLEntityReferences(ByVal instr As String) As String
        ' first we find all &#NNNNN; type of references
        ' then we do the ad-hoc ones
        '
        Dim xmlStart As Integer

        ' Decodes short decimal references such as "&#65;" first, then the five named XML
        ' entities. A failed or over-long numeric reference ends the numeric pass, so any numeric
        ' references after it stay encoded. Example: "&#x41;" fails TryParse on "x41" and is left
        ' as is.
        xmlStart = instr.IndexOf("&")

        ' no "&" in the string - quick exit
        If xmlStart = -1 Then
            Return instr
        End If

        xmlStart = instr.IndexOf("&#")
        If xmlStart <> -1 Then
            Dim xmlEnd As Integer
            Dim xmlStr, xmlMid As String
            Dim xmlValue As Integer = 0
            Do
                ' The semicolon is searched for from the "&#" position, so a ";" earlier in the
                ' string is not used.
                xmlEnd = instr.IndexOf(";", xmlStart)
                If xmlEnd = -1 Then
                    Exit Do ' no more
                End If

                ' only want to do short ones
                Dim xmlMidLength = xmlEnd - xmlStart - 1

                ' The length counts "#" plus the digits. At most 4 means at most three digits.
                ' Example: "&#65;" has length 3 and decodes to "A", but "&#8364;" has length 5 and
                ' stops the loop.
                If xmlMidLength > 4 Then
                    ' arbitrary "too long" assumption 
                    Exit Do
                End If

                ' Example: for "&#65;", xmlStart is 0 and xmlEnd is 4, giving xmlStr "&#65;" and
                ' xmlMid Substring(2, 2) = "65". Replace then changes every copy of that exact
                ' reference in the string.
                xmlStr = instr.Substring(xmlStart, xmlEnd - xmlStart + 1)
                xmlMid = instr.Substring(xmlStart + 2, xmlMidLength - 1)
                If Not Integer.TryParse(xmlMid, xmlValue) Then
                    Exit Do
                End If

                ' replace the xml with the actual value
                instr = instr.Replace(xmlStr, Chr(xmlValue))

                ' The search restarts from the beginning because the replacement shifts every
                ' later index.
                xmlStart = instr.IndexOf("&#")
            Loop While xmlStart >= 0
        End If

        xmlStart = instr.IndexOf("&")
        If xmlStart <> -1 Then
            ' Omit and & any other charaters...

            instr = instr.Replace("&lt;", "<")
            instr = instr.Replace("&gt;", ">")
            instr = instr.Replace("&quot;", Chr(34))
            instr = instr.Replace("&apos;", Chr(39)) '  Chr(39) is single quote
            ' "&amp;" is decoded last, so "&amp;lt;" becomes the literal "&lt;" rather than "<".
            instr = instr.Replace("&amp;", "&")
        End If

        Return instr


    End Function


#End Region ' generate HTML

#Region "Generate CSS Style"

    ' special make routine needed becuase LayoutTextProperties returns a
    ' Javascript string for html5, so we need to return a CSS attribute

    Private Function MakeTextStyle(ByVal lp As LayoutTextProperties, ByVal textcolor As Color, ByVal fontSize As Integer) As String
        ' Produces declarations for an inline style attribute. The alignment enum names are
        ' written as they are, so their member names must be valid CSS values.
        Dim c = ColorUtils.ColorToHTMLHex(textcolor)

        Return String.Format(" text-align:{0};" &
                          " vertical-align:{1};" &
                          " font-family:{2};" &
                          " font-size:{3}px;" &
                          " font-weight:{4};" &
                          " font-style:{5};" &
                          " color:{6};",
                          lp.AlignHoriz.ToString, lp.AlignVert.ToString, lp.htmlSafeFontFamily(lp.FontFamily),
                          fontSize, lp.FontWeight, lp.FontStyle, c)
    End Function

    ''' <summary>
    ''' Returns either an empty list or a single reference named "BackgroundImage". That name must
    ''' match the one SetExternalRef checks for.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim efrList As New List(Of ExternalFileRef)
        Dim efr As ExternalFileRef

        '
        ' at this point, we have one, the background image
        '
        If Me.BackgroundImage.FileName.Length <> 0 Then
            efr = New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            efrList.Add(efr)
        End If
        Return efrList
    End Function

    ''' <summary>
    ''' Any name other than "BackgroundImage" is ignored without error.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        '
        ' called to let us know we need to change a global file reference
        '
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    ''' <summary>
    ''' The four builders receive identical arguments and are independent of one another. The HTML,
    ''' styles, script and extra files are built in that order.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim ws = New WebsiteComponents With {
            .htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode),
            .styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode),
            .JSComponents = GetJSComponents(websiteType, boptsMask, cc, outputFilePrefix, EditMode),
            .AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
            }
        Return ws
    End Function

    ''' <summary>
    ''' Writes up to five rule blocks: the outer div, an optional text-opacity div, the table, its
    ''' td cells, and, in edit mode only, the inputs.
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim s As New StringBuilder("")
        ' A uniform padding of BorderSize is used as border widths. After conversion, the code
        ' treats an All value of -1 as sides that differ and writes per-side borders.
        Dim LP = New LayoutPadding(BorderSize)

        ' our ents....

        s.AppendLine()
        If IgnoreTextOpacity = False Then
            s.AppendLine(String.Format("div#{0}1", WebsiteUtil.WebSafeName(Name)))

        Else
            s.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        End If


        s.AppendLine("{")

        Dim bgFilename As String

        bgFilename = ""

        ' Precedence is background image, then gradient, then plain BackgroundColor. The image URL
        ' matches the file name written by GetAdditionalFileList.
        If BackgroundImage.FileName.Length <> 0 Then
            bgFilename = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            s.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(bgFilename,
                                                         Me.BackgroundColor, New LayoutPadding(0),
                                                         Me.BackgroundImageOptions))
        ElseIf Me.GradientEnable Then
            Dim g As LayoutGradient
            g = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor,
                        Me.GradientLastColor.ToSystemColor, Me.GradientMode)
            s.Append(WebsiteUtil.MakeCSSBackgroundStyle(g))
        Else
            s.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
        End If

        ' make border states: LP is our border
        s.AppendLine(" padding: 0px;")
        s.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))
        s.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        s.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        s.AppendLine(" position: absolute;")
        s.AppendLine(" display: table;")

        ' if we have a border defined, we need to use
        '
        Dim pa = cc.ConvertPadding(LP)
        Dim patot As Integer = pa.All

        ' For output types other than MP700, HTML preview and Android, the converted border is
        ' taken off the size. Example: a converted width of 400 with 4px on each side gives 392.
        If patot = 0 Then
            ' no border - normal settings
            s.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
            s.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        Else
            ' border width defined

            Select Case websiteType
                Case WebsiteCreator.WebSiteTypes.WEBSITE_MP700, WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW, WebsiteCreator.WebSiteTypes.WEBSITE_ANDROID
                    s.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
                    s.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
                Case Else
                    s.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width) - (pa.Left + pa.Right)))
                    s.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height) - (pa.Top + pa.Bottom)))
            End Select
        End If

        ' Border-box makes the border part of the declared width and height.
        If Me.BorderSize <> 0 Then
            s.AppendLine(String.Format(" box-sizing: border-box;"))
            If patot = -1 Then
                ' per side borders
                s.AppendLine(String.Format(" border-left: {0}px solid {1};", pa.Left, Me.BorderColor.ToHTMLHex))
                s.AppendLine(String.Format(" border-right: {0}px solid {1};", pa.Right, Me.BorderColor.ToHTMLHex))
                s.AppendLine(String.Format(" border-top: {0}px solid {1};", pa.Top, Me.BorderColor.ToHTMLHex))
                s.AppendLine(String.Format(" border-bottom: {0}px solid {1};", pa.Bottom, Me.BorderColor.ToHTMLHex))
            Else
                ' whole border
                s.AppendLine(String.Format(" border: {0}px solid {1};", patot, Me.BorderColor.ToHTMLHex))
            End If
        End If

        '
        ' Support four corner border radius
        '
        If Me.EnablePerCornerBorderRadius = True Then
            s.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopLeft)))
            s.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusTopRight)))
            s.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomLeft)))
            s.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(Me.BorderRadiusBottomRight)))
        Else
            If Me.BorderRadius <> 0 Then
                s.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(Me.BorderRadius)))
            End If
        End If

        ' InvariantCulture writes the decimal point as ".", for example 0.5, under any current
        ' culture.
        If Opacity < 1.0 Then
            s.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Opacity))
        End If

        s.AppendLine("}")
        s.AppendLine() ' blank

        ' The inner div is inset by BorderSize on every side before conversion. Example: Width 200
        ' and BorderSize 5 give ConvertWidth(190) and left ConvertX(LeftX + 5).
        If IgnoreTextOpacity = False Then
            ' foreground text, which can have different opacity
            ' just create the same again with fancy opacity


            s.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
            s.AppendLine("{")
            s.AppendLine(" padding: 0px;")
            s.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))
            s.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width - 2 * BorderSize)))
            s.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height - 2 * BorderSize)))
            s.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY + BorderSize)))
            s.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX + BorderSize)))
            s.AppendLine(String.Format(" position: absolute;"))
            s.AppendLine(String.Format(" display: table;"))
            If TextOpacity < 1.0 Then
                s.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", TextOpacity))
            End If

            s.AppendLine("}")
            s.AppendLine() ' blank
        End If

        s.AppendLine() ' add another blank line here for formatting


        '
        ' write table style sheet 
        '
        s.AppendLine(String.Format("table#{0}t", WebsiteUtil.WebSafeName(Name)))
        s.AppendLine("{")
        s.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))
        s.AppendLine(String.Format(" border: {0}px solid {1};", TableBorderSize, TableBorderColor.ToHTMLHex))

        s.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        s.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))

        s.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString()))
        s.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(TextProperties.FontFamily)))

        ' CInt rounds the quotient before conversion. Example: Height 100 with 8 rows gives 8.33,
        ' which becomes 8. GeneratedHTML converts the unrounded value.
        s.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(CInt(Height / NumberOfRows * 2 / 3))))

        s.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
        s.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))

        ' Fixed layout takes column widths from the first row, which is why GeneratedHTML writes
        ' widths only on row 0.
        s.AppendLine(String.Format(" table-layout: {0};", "fixed"))


        s.AppendLine("}")
        s.AppendLine() ' blank

        '
        ' here we just set defaults and provide classes that will override stuff...
        '
        s.AppendLine()
        ' These are the defaults; inline styles written on individual cells override them.
        s.AppendLine(String.Format("table#{0}t td", WebsiteUtil.WebSafeName(Name)))
        s.AppendLine("{")
        ' add whitespace here...
        s.AppendLine(" white-space:nowrap;")
        s.AppendLine(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(Me.TextPadding)))

        s.AppendLine(String.Format(" vertical-align: {0};", Me.TextProperties.AlignVert.ToString))
        s.AppendLine(String.Format(" text-align: {0};", Me.TextProperties.AlignHoriz.ToString))
        s.AppendLine(" margin:0;")
        s.AppendLine(" line-height: 1;")
        s.AppendLine("}")
        s.AppendLine()

        ' Example: Height 240 with 8 rows gives CInt(30) - 2 = 28 before conversion. The font size
        ' is two thirds of the converted value, written as a double with InvariantCulture.
        If EditMode = True Then
            ' we also want to go for the input class...
            s.AppendLine(String.Format("table#{0}t input", WebsiteUtil.WebSafeName(Name)))
            s.AppendLine()
            s.AppendLine("{")
            s.AppendLine(" display: table-cell;")
            s.AppendLine(String.Format(" text-align: {0};", Me.TextProperties.AlignHoriz.ToString))
            s.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(TextProperties.FontFamily)))

            ' The -2 handles a border (?) around the thing we surmise... 

            Dim HeightPx = cc.ConvertHeight(CInt(Me.Height / Me.NumberOfRows) - 2)

            s.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " font-size: {0}px;", CDbl(HeightPx * 2) / 3))

            s.AppendLine(String.Format(" font-weight: {0};", Me.TextProperties.FontWeight))
            s.AppendLine(String.Format(" font-style: {0};", Me.TextProperties.FontStyle))
            s.AppendLine(String.Format(" width: {0};", "100%"))
            s.AppendLine(String.Format(" height: {0}px;", HeightPx))
            s.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
            s.AppendLine(String.Format(" background: {0};", "transparent"))
            s.AppendLine(String.Format(" border-style: {0};", "none"))
            s.AppendLine(String.Format(" border: 1px solid {0};", ForegroundColor.ToHTMLHex))
            s.AppendLine(" padding:0;")
            s.AppendLine(" margin:0;")
            s.AppendLine("}")
            s.AppendLine()
        End If

        Return s.ToString()
    End Function

#End Region ' generate style

#Region "public helpers "

    ''' <summary>
    ''' Produces the id given to edit-mode inputs. For a web-safe name W, row 2 and column 3, the
    ''' result is "iW_2_3".
    ''' </summary>
    Shared Function GetInputTagName(ByVal NameOfZone As String, ByVal rowIndex As Integer, ByVal colIndex As Integer) As String
        Dim webname = WebsiteUtil.WebSafeName(NameOfZone)

        Return String.Format("i{0}_{1}_{2}", webname, rowIndex, colIndex)
    End Function
#End Region ' helpers

    ''' <summary>
    ''' Converts the stored design values in place, so each call scales them again. Border size and
    ''' radii keep their aspect ratio through ConvertMaintainRatio.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        TextPadding = TextPadding.ConvertCoordinates(cc)
        TextProperties = TextProperties.ConvertCoordinates(cc)
        BorderRadius = cc.ConvertMaintainRatio(BorderRadius)
        BorderSize = cc.ConvertMaintainRatio(BorderSize)

        BorderRadiusTopLeft = cc.ConvertMaintainRatio(BorderRadiusTopLeft)
        BorderRadiusTopRight = cc.ConvertMaintainRatio(BorderRadiusTopRight)
        BorderRadiusBottomLeft = cc.ConvertMaintainRatio(BorderRadiusBottomLeft)
        BorderRadiusBottomRight = cc.ConvertMaintainRatio(BorderRadiusBottomRight)

        ' iterate thru rows and column widths
        Dim row As Integer
        Dim col As Integer

        For row = 0 To Me.NumberOfRows - 1

            ' Column widths are converted only while row is 0, so with zero rows no column width
            ' is converted.
            For col = 0 To (Me.NumberOfCols - 1)
                ' column widths are shared by all rows - convert them once
                If row = 0 AndAlso col < Me.ColumnWidths.Count Then
                    ' Only pixel widths not marked AutoSize are converted. Auto-sized and percent
                    ' columns keep their stored value.
                    Dim tableColumnWidth As LayoutTableColumnWidth = Me.ColumnWidths.Item(col)
                    If tableColumnWidth.AutoSize = True OrElse tableColumnWidth.WidthUnit <> LayoutTableColumnWidth.WidthUnitTypes.pixels Then
                    Else
                        tableColumnWidth.Width = cc.ConvertWidth(tableColumnWidth.Width)
                    End If
                End If

                Dim lcp As LayoutTableCell
                lcp = Me.TableCellProperties.GetTableCellProperties(row, col)

                ' Each cell's FontSize is overwritten with the converted size of either the
                ' default or its own value. UseDefaultFontSize is left as it is, so cells that use
                ' the default still read TextProperties.FontSize when HTML is generated.
                If Not AutoTextHeight Then
                    ' don't scale table cell textproperties fontsize
                    '
                    lcp.FontSize = cc.ConvertHeight(CInt(IIf(lcp.UseDefaultFontSize = True, TextProperties.FontSize, lcp.FontSize)))
                End If
            Next col
        Next row

    End Sub

End Class
