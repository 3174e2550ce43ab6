' Generates the web output for a zone that cycles through a list of text lines on a timer.
' CreateWebsiteComponents copies this zone's position, size, style and first line into a new
' LZText and takes that object's output. For non-preview sites it then replaces the script part
' with its own components. Those components are a repeating timer, shared variables holding the
' current index and the array of entries, and a handler that advances the index and writes the
' entry into the page. AdjustCoordinates rescales stored sizes in place.
Imports System.Drawing

''' <summary>
''' Implements IExternalReferences so the background image file can be listed and relinked by the
''' name "BackgroundImage".
''' </summary>
Public Class LZTextTicker
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    ' Note: Many attributes in the base layout zone apply such as background color, background image
    'Attributes unique to TickerView
    Public TextList As New List(Of String)
    Public TextPadding As LayoutPadding = New LayoutPadding(0, 0, 0, 0) ' This is Top, bottom, Left, Right defined in layout Pixels
    Public TextProperties As LayoutTextProperties = New LayoutTextProperties()
    Public BackgroundImage As LayoutImage = New LayoutImage()
    Public BackgroundImageOptions As LayoutImageOptions = New LayoutImageOptions()
    Public BackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
    ' Attributes unique to TextTicker
    Public TimerMS As Integer = 20500
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientFirstColor As New LayoutColor(Color.Black)
    Public GradientLastColor As New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0


    ''' <summary>
    ''' Returns the timer, the shared variables and the handler function, in that order. The timer's
    ''' HandlerName must equal the function name written below.
    ''' </summary>
    Private Function GetJSComponents(outputFilePrefix As String) As List(Of JSComponent)
        Dim componentList As New List(Of JSComponent)
        Dim safeName = WebsiteUtil.WebSafeName(Name)

        ' one timer component for all of the TextTicker
        Dim timerComponent As New JSCTimer()
        timerComponent.HandlerName = "timer_" + safeName
        timerComponent.TimerMS = TimerMS
        ' False makes the timer repeat instead of firing once.
        timerComponent.OneTime = False
        componentList.Add(timerComponent)

        Dim jscShared As New JSCSharedVars
        ' Starts at 0 to match the first entry shown statically, so the first tick displays entry
        ' 1.
        jscShared.AddVar(safeName + "_currentItem", "0")
        ' format text into a Java array initialized
        Dim jsEntriesInit As String = "["""
        Dim bFirst As Boolean = True
        For Each line In TextList
            If bFirst = True Then
                bFirst = False
            Else
                ' Closes the previous string, adds a comma and a line break, and opens the next
                ' string.
                jsEntriesInit += """," + vbCrLf + """"
            End If
            jsEntriesInit += ToolBox.MakeHTMLSafeText(line)
        Next
        jsEntriesInit += """]"
        jscShared.AddVar(safeName + "_entries", jsEntriesInit)
        componentList.Add(jscShared)

        ' now create timer's handler.
        Dim jsCalcFuncs As New JSCFunctions()
        jsCalcFuncs.AddLine("function timer_" + safeName + "()")
        jsCalcFuncs.AddLine("{")
        Dim calcTimeHandlerString As String = CreateTimerCode()
        jsCalcFuncs.AppendCode(calcTimeHandlerString)
        jsCalcFuncs.AddLine("}")
        jsCalcFuncs.AddLine("")
        componentList.Add(jsCalcFuncs)

        Return componentList
    End Function

    ''' <summary>
    ''' Increments before displaying and wraps to 0 on reaching the array length. With three entries
    ''' the index runs 1, 2, 0, 1, and so on. With one entry it stays at 0. The target is the
    ''' element whose id is "p" followed by the safe name.
    ''' </summary>
    Private Function CreateTimerCode() As String
        Dim s As String = ""
        Dim safeName = WebsiteUtil.WebSafeName(Name)

        s = safeName + "_currentItem++;" + vbCrLf
        s += "if (" + safeName + "_currentItem == " + safeName + "_entries.length) {" + vbCrLf
        s += safeName + "_currentItem = 0;" + vbCrLf
        s += "}" + vbCrLf
        s += "var tgt = document.getElementById(""p" + safeName + """);" + vbCrLf
        s += "tgt.innerHTML = """";" + vbCrLf
        s += "tgt.innerHTML = " + safeName + "_entries[" + safeName + "_currentItem];" + vbCrLf
        Return s
    End Function

    ''' <summary>
    ''' Returns an empty list when there is no background image, and otherwise one entry named
    ''' "BackgroundImage".
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim theList As New List(Of ExternalFileRef)
        If BackgroundImage.FileName.Length <> 0 Then
            Dim refListItem As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            theList.Add(refListItem)
        End If
        Return theList
    End Function

    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' Any other reference name is ignored. The name must match the one produced by
        ' GetExternalRefs.
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    ''' <summary>
    ''' Delegates HTML, CSS and file generation to a temporary LZText built from this zone's
    ''' settings. This zone only supplies the rotating script.
    ''' </summary>
    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes,
                                            boptsMask As Integer,
                                            ByVal cc As CoordConvert,
                                            outputFilePrefix As String,
                                            EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

        Dim wc As WebsiteComponents
        Dim lzt As New LZText()
        lzt.BackgroundColor = BackgroundColor
        lzt.BackgroundImage = BackgroundImage
        lzt.BackgroundImageOptions = BackgroundImageOptions
        lzt.BackgroundImagePadding = BackgroundImagePadding
        lzt.ForegroundColor = ForegroundColor
        lzt.Height = Height
        lzt.LeftX = LeftX
        lzt.Name = Name
        ' An empty list renders an empty initial text instead of failing on index 0.
        If TextList.Count <> 0 Then
            lzt.Text = TextList(0)
        Else
            lzt.Text = ""
        End If
        lzt.TextProperties = TextProperties
        lzt.TextPadding = TextPadding
        lzt.TopY = TopY
        lzt.Width = Width
        lzt.Opacity = Opacity
        lzt.BorderRadius = BorderRadius
        lzt.BorderSize = BorderSize
        lzt.BorderColor = BorderColor
        lzt.GradientEnable = GradientEnable
        lzt.GradientFirstColor = GradientFirstColor
        lzt.GradientLastColor = GradientLastColor
        lzt.GradientMode = GradientMode
        lzt.EnablePerCornerBorderRadius = EnablePerCornerBorderRadius
        lzt.BorderRadiusTopLeft = BorderRadiusTopLeft
        lzt.BorderRadiusTopRight = BorderRadiusTopRight
        lzt.BorderRadiusBottomLeft = BorderRadiusBottomLeft
        lzt.BorderRadiusBottomRight = BorderRadiusBottomRight

        ' Always passes False for EditMode to the LZText, whatever the caller passed.
        wc = lzt.CreateWebsiteComponents(websiteType, boptsMask, cc, outputFilePrefix, False)
        ' Overwrites any script components returned by the LZText. Preview output keeps them and
        ' shows only the first entry.
        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            wc.JSComponents = GetJSComponents(outputFilePrefix)
        End If

        Return wc
    End Function

    ''' <summary>
    ''' Also converts BackgroundImagePadding, which is passed on to the LZText.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        TextPadding = TextPadding.ConvertCoordinates(cc)
        BackgroundImagePadding = BackgroundImagePadding.ConvertCoordinates(cc)
        TextProperties = TextProperties.ConvertCoordinates(cc)

        ' we just average the ratio to keep the shape of a corner radius.
        Me.BorderRadius = cc.ConvertMaintainRatio(Me.BorderRadius)
        Me.BorderSize = cc.ConvertMaintainRatio(Me.BorderSize)

        Me.BorderRadiusTopLeft = cc.ConvertMaintainRatio(Me.BorderRadiusTopLeft)
        Me.BorderRadiusTopRight = cc.ConvertMaintainRatio(Me.BorderRadiusTopRight)
        Me.BorderRadiusBottomLeft = cc.ConvertMaintainRatio(Me.BorderRadiusBottomLeft)
        Me.BorderRadiusBottomRight = cc.ConvertMaintainRatio(Me.BorderRadiusBottomRight)
    End Sub

End Class
