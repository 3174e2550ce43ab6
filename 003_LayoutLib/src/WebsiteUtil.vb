' Helpers that turn layout settings into text for generated web pages. Names are made web-safe by
' trimming, dropping parentheses and turning spaces into underscores. Padding, background colour,
' background image and gradient settings become CSS declarations, either as ready-made text or as
' key/value lists. KVPListToCSS serialises the list forms into a CSS block, and
' KVPListToJavascriptObject serialises them into a JavaScript object literal. Every member is
' Shared and the class holds no fields, so calls can be made in any order.
Imports System.Text

Public Class WebsiteUtil

    ''' <summary>
    ''' A static function that converts a human readable name to 
    ''' a website safe name
    ''' </summary>
    Public Shared Function WebSafeName(ByVal name As String) As String
        ' Trims first, then removes both parentheses and turns each remaining space into an
        ' underscore. For example, " My Page (2) " becomes "My_Page_2". Other characters pass
        ' through unchanged.
        Return name.Trim().Replace("(", "").Replace(")", "").Replace(" ", "_")
    End Function

    ''' <summary>
    ''' This will convert a WebSafeName back to an approximate Human Readable Name
    ''' </summary>
    Public Shared Function FromWebSafeName(ByVal websafename As String) As String
        ' Only undoes the space-to-underscore step, so "My_Page_2" gives "My Page 2". Removed
        ' parentheses are not restored, and underscores that were in the original name also become
        ' spaces.
        Return websafename.Replace("_"c, " "c)
    End Function


    ''' <summary>
    ''' Builds an inline style fragment on a single line, whereas MakeCSSPaddingStyle puts each
    ''' declaration on its own line.
    ''' </summary>
    Public Shared Function MakePaddingStyle(ByVal pd As LayoutPadding) As String
        Dim padstring As String = ""
        ' construct padding style line
        If pd.All <> -1 Then
            ' All of -1 marks sides that differ. Any other value, zero included, gives the
            ' shorthand; for example, All = 5 yields "padding:5px;".
            padstring = "padding:" & pd.All & "px;"
        Else
            ' With Top 1, Left 2, Bottom 3 and Right 4 this yields "padding-top:1px;
            ' padding-left:2px; padding-bottom:3px; padding-right:4px;". All four sides are
            ' written even when they are zero.
            padstring = "padding-top:" & pd.Top & "px; " & _
                "padding-left:" & pd.Left & "px; " & _
                "padding-bottom:" & pd.Bottom & "px; " & _
                "padding-right:" & pd.Right & "px;"
        End If
        Return padstring
    End Function

    ''' <summary>
    ''' Makes the same shorthand-or-sides choice as MakePaddingStyle, but each declaration starts
    ''' with a space and ends with CRLF, ready to sit inside a CSS rule block.
    ''' </summary>
    Public Shared Function MakeCSSPaddingStyle(ByVal pd As LayoutPadding) As String
        Dim padstring As String = ""
        ' construct padding style line
        If pd.All <> -1 Then
            padstring = String.Format(" padding:{0}px;{1}", pd.All, vbCrLf)
        Else
            padstring = String.Format(" padding-top: {0}px;{1}", pd.Top, vbCrLf) & _
                        String.Format(" padding-left: {0}px;{1}", pd.Left, vbCrLf) & _
                        String.Format(" padding-bottom: {0}px;{1}", pd.Bottom, vbCrLf) & _
                        String.Format(" padding-right: {0}px;{1}", pd.Right, vbCrLf)
        End If
        Return padstring
    End Function

    ''' <summary>
    ''' Returns CSS lines for an image background with its fill colour and position.
    ''' MakeCSSBackgroundWithImageStyleKVPList makes the same decisions but returns a list.
    ''' </summary>
    Public Shared Function MakeCSSBackgroundWithImageStyle(ByVal bgFileName As String, ByVal bgColor As LayoutColor, ByVal bgPadding As LayoutPadding, ByVal imgOpt As LayoutImageOptions) As String
        Dim sb As New StringBuilder("")
        ' With no image there is no output at all, so the colour is not written either;
        ' MakeCSSBackgroundStyle covers colour on its own.
        If bgFileName.Length = 0 Then Return ""
        ' Names containing a space are wrapped in double quotes, because an unquoted CSS url()
        ' cannot hold a space. For example, "my bg.png" becomes url("my bg.png").
        If bgFileName.Contains(" ") Then
            sb.AppendFormat(" background-image: url(""{0}"");", bgFileName)
        Else
            sb.AppendFormat(" background-image: url({0});", bgFileName)
        End If

        sb.AppendLine()
        ' The image is drawn once, and the colour fills whatever area the image does not cover.
        sb.AppendLine(" background-repeat: no-repeat;")
        sb.AppendFormat(" background-color: {0};", bgColor.ToHTMLHex())
        sb.AppendLine()

        ' Unscaled images are offset by the padding; every other resizing option centres the
        ' image.
        Select Case imgOpt.ResizingOption
            Case ResizingOptions.NoResize
                ' The offset is skipped only when All is exactly 0. All of -1 (differing sides)
                ' still passes, and then Left and Top give the offset; for example, Left 10 and
                ' Top 4 give "10px 4px".
                If bgPadding.All <> 0 Then
                    sb.AppendFormat(" background-position: {0}px {1}px;", bgPadding.Left, bgPadding.Top)
                    sb.AppendLine()
                End If
            Case Else
                sb.AppendFormat(" background-position: center center;")
                sb.AppendLine()
        End Select

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' A transparent colour produces an empty string, so nothing is added to the style.
    ''' </summary>
    Public Shared Function MakeCSSBackgroundStyle(ByVal bgColor As LayoutColor) As String
        If bgColor.IsTransparent = False Then
            Return String.Format(" background: {0};{1}", bgColor.ToHTMLHex(), vbCrLf)
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Emits two background-image lines per gradient: the prefixed -webkit form first and the
    ''' standard form second. Because the standard line comes later, it wins in browsers that
    ''' understand it.
    ''' </summary>
    Public Shared Function MakeCSSBackgroundStyle(ByVal lgb As LayoutGradient) As String
        If lgb.GradientMode = LayoutGradient.LayoutGradientMode.Vertical Then
            Return String.Format(" background-image: -webkit-gradient(linear, center top, center bottom, from({0}), to({1}) );{2}",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex, vbCrLf) &
                 String.Format(" background-image: linear-gradient(to bottom, {0} 0%, {1} 100%);{2}",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex, vbCrLf)
        ElseIf lgb.GradientMode = LayoutGradient.LayoutGradientMode.Horizontal Then
            Return String.Format(" background-image: -webkit-gradient(linear, left center, right center, from({0}), to({1}) );{2}",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex, vbCrLf) &
                   String.Format(" background-image: linear-gradient(to right, {0} 0%, {1} 100%);{2}",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex, vbCrLf)
        ElseIf lgb.GradientMode = LayoutGradient.LayoutGradientMode.Radial Then
            Return String.Format(" background-image: -webkit-radial-gradient(center, ellipse closest-side,{0} 0%, {1} 100%);{2}",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex, vbCrLf) &
                   String.Format(" background-image: radial-gradient(ellipse closest-side at center, {0} 0%, {1} 100%);{2}",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex, vbCrLf)
        End If


        ' Any other gradient mode yields no CSS.
        Return ""
    End Function

    ''' <summary>
    ''' Makes width and height include padding and border, adding the -moz- and -webkit- prefixed
    ''' forms as well.
    ''' </summary>
    Public Shared Function MakeCSSBorderBoxSizing() As String
        Return " box-sizing: border-box;" & vbCrLf & _
               " -moz-box-sizing: border-box;" & vbCrLf & _
               " -webkit-box-sizing: border-box;" & vbCrLf
    End Function

    ''' <summary>
    ''' True only for the Android and MP700 website types.
    ''' </summary>
    Public Shared Function IsAndroidOrMP700(ByVal websiteType As WebsiteCreator.WebSiteTypes) As Boolean
        Return websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_ANDROID OrElse websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_MP700
    End Function

    ''' <summary>
    ''' Mirrors MakeCSSBackgroundWithImageStyle as key/value pairs, without semicolons or line
    ''' breaks. An empty file name returns an empty list rather than an empty string.
    ''' </summary>
    Public Shared Function MakeCSSBackgroundWithImageStyleKVPList(ByVal bgFileName As String, ByVal bgColor As LayoutColor, ByVal bgPadding As LayoutPadding, ByVal imgOpt As LayoutImageOptions) As List(Of KeyValuePair(Of String, String))
        Dim Result As New List(Of KeyValuePair(Of String, String))

        If bgFileName.Length <> 0 Then
            If bgFileName.Contains(" ") Then
                Result.Add(New KeyValuePair(Of String, String)("background-image", String.Format("url(""{0}"")", bgFileName)))
            Else
                Result.Add(New KeyValuePair(Of String, String)("background-image", String.Format("url({0})", bgFileName)))
            End If

            Result.Add(New KeyValuePair(Of String, String)("background-repeat", "no-repeat"))
            Result.Add(New KeyValuePair(Of String, String)("background-color", String.Format("{0}", bgColor.ToHTMLHex())))

            Select Case imgOpt.ResizingOption
                Case ResizingOptions.NoResize
                    If bgPadding.All <> 0 Then
                        Result.Add(New KeyValuePair(Of String, String)("background-position", String.Format("{0}px {1}px", bgPadding.Left, bgPadding.Top)))
                    End If
                Case Else
                    Result.Add(New KeyValuePair(Of String, String)("background-position", "center center"))
            End Select
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Produces the same two declarations as the string version, in the same order. A List is used
    ''' because both entries share the key background-image, and a dictionary would keep only one of
    ''' them. An unmatched mode gives an empty list.
    ''' </summary>
    Public Shared Function MakeCSSBackgroundStyleKVPList(ByVal lgb As LayoutGradient) As List(Of KeyValuePair(Of String, String))
        Dim Result As New List(Of KeyValuePair(Of String, String))

        If lgb.GradientMode = LayoutGradient.LayoutGradientMode.Vertical Then
            Result.Add(New KeyValuePair(Of String, String)("background-image", String.Format("-webkit-gradient(linear, center top, center bottom, from({0}), to({1}) )",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex)))
            Result.Add(New KeyValuePair(Of String, String)("background-image", String.Format("linear-gradient(to bottom, {0} 0%, {1} 100%)",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex)))
        ElseIf lgb.GradientMode = LayoutGradient.LayoutGradientMode.Horizontal Then
            Result.Add(New KeyValuePair(Of String, String)("background-image", String.Format("-webkit-gradient(linear, left center, right center, from({0}), to({1}) )",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex)))
            Result.Add(New KeyValuePair(Of String, String)("background-image", String.Format("linear-gradient(to right, {0} 0%, {1} 100%)",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex)))
        ElseIf lgb.GradientMode = LayoutGradient.LayoutGradientMode.Radial Then
            Result.Add(New KeyValuePair(Of String, String)("background-image", String.Format("-webkit-radial-gradient(center, ellipse closest-side,{0} 0%, {1} 100%)",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex)))
            Result.Add(New KeyValuePair(Of String, String)("background-image", String.Format("radial-gradient(ellipse closest-side at center, {0} 0%, {1} 100%)",
                                 lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex)))
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Returns one pair keyed "background" for an opaque colour, otherwise an empty list.
    ''' </summary>
    Public Shared Function MakeCSSBackgroundStyleKVPList(ByVal bgColor As LayoutColor) As List(Of KeyValuePair(Of String, String))
        Dim Result As New List(Of KeyValuePair(Of String, String))

        If bgColor.IsTransparent = False Then
            Result.Add(New KeyValuePair(Of String, String)("background", bgColor.ToHTMLHex()))
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Serialises pairs in list order into a JavaScript object literal. Duplicate keys are all
    ''' written, in their original order.
    ''' </summary>
    Public Shared Function KVPListToJavascriptObject(ByVal ItemList As List(Of KeyValuePair(Of String, String))) As String
        Dim sb As New StringBuilder()
        sb.AppendLine("{")

        Dim first As Boolean = True
        ' Entries are joined by "," and a line break. Keys and values are written inside single
        ' quotes, with backslashes and apostrophes escaped. An empty list gives "{" and "}" on
        ' separate lines.
        For Each kv As KeyValuePair(Of String, String) In ItemList
            If (first) Then
                first = False
            Else
                sb.AppendLine(",")
            End If
            ' The last entry is followed directly by the closing brace with no comma. For example,
            ' [("a","1"),("b","2")] gives "{", then "'a':'1',", then "'b':'2'}".
            sb.AppendFormat("'{0}':'{1}'", JsQuoteEscape(kv.Key), JsQuoteEscape(kv.Value))
        Next

        sb.AppendLine("}")

        Return sb.ToString()
    End Function

    Private Shared Function JsQuoteEscape(ByVal s As String) As String
        ' Nothing passes through unchanged. Backslashes are doubled before quotes are escaped, so
        ' the backslash added for a quote is not doubled again; for example, it's becomes it\'s.
        If s Is Nothing Then Return s
        Return s.Replace("\", "\\").Replace("'", "\'")
    End Function

    ''' <summary>
    ''' Writes a CSS declaration block with one declaration per line, keys and values unescaped. The
    ''' closing brace follows the last declaration on its line, so a single color/red pair gives "{"
    ''' then "color:red;}".
    ''' </summary>
    Public Shared Function KVPListToCSS(ByVal ItemList As List(Of KeyValuePair(Of String, String))) As String
        Dim sb As New StringBuilder()
        sb.AppendLine("{")

        Dim first As Boolean = True
        For Each kv As KeyValuePair(Of String, String) In ItemList
            If (first) Then
                first = False
            Else
                sb.AppendLine()
            End If
            sb.AppendFormat("{0}:{1};", kv.Key, kv.Value)
        Next

        sb.AppendLine("}")

        Return sb.ToString()
    End Function

End Class
