' Places an overlay object above the other zones. The CSS targets the object element inside the
' zone's div, giving it absolute position, the converted size and z-index 9999. The HTML comes
' from the embedded template mp700_overlay_html.txt with the zone name filled in. The script comes
' from mp700_overlay_js.txt, filled with OverlayFileName, the zone name and opacity 0, followed by
' an init call to playHtmlTag_<name>(). For the HTML preview site type no script components are
' assigned. The zone reports no external references and no additional files.
Option Explicit On
Option Strict On

Imports System.Text

Public Class LZSharedOverlay
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    ''' <summary>
    ''' Substituted into the script template as $OVERLAY_HTML_FILE$. It isn't rescaled by
    ''' AdjustCoordinates and isn't reported by GetExternalRefs.
    ''' </summary>
    Public OverlayFileName As String

#Region "Form Generation"

    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim sb As New Text.StringBuilder("")
        sb.AppendLine()
        sb.AppendLine(String.Format("div#{0} object", WebsiteUtil.WebSafeName(Name)))
        sb.AppendLine("{")
        sb.AppendLine(" padding: 0px;")
        sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))
        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        sb.AppendLine(String.Format(" position: absolute;"))
        ' set max z-index -- we want this in the front
        sb.AppendLine(String.Format(" z-index:9999;"))
        sb.AppendLine("}")
        Return sb.ToString()
    End Function

    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim filename As String = "mp700_overlay_html.txt"
        Dim tempText As String = ""
        Dim outputhtml = EmbeddedResource.GetFile(filename, tempText)

        outputhtml = outputhtml.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
        Return outputhtml
    End Function

    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal overlayFileName As String) As List(Of WebFile)
        Dim userFilesToImport As List(Of WebFile) = New List(Of WebFile)
        Return userFilesToImport
    End Function

#End Region 'Form Generation


    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim retList As New List(Of ExternalFileRef)
        Return retList
    End Function

    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
    End Sub

    Public Overrides Sub AdjustCoordinates(ByVal cc As LayoutLib.CoordConvert)
        MyBase.AdjustCoordinates(cc)
    End Sub

    '' provide the java script component for the tag
    Private Function GetJSComponents(ByVal cc As CoordConvert, ByVal overlayFileName As String) As List(Of JSComponent)
        Dim lzJSC As New List(Of JSComponent)

        Dim webSafeName As String = WebsiteUtil.WebSafeName(Name)
        Dim zjs As New JSCFunctions
        Dim str As String
        Dim filena As String = "mp700_overlay_js.txt"
        Dim tempText As String = ""
        str = EmbeddedResource.GetFile(filena, tempText)

        '' link up variables in the template javascript
        str = str.Replace("$OVERLAY_HTML_FILE$", overlayFileName)
        str = str.Replace("$WPC_NAME$", webSafeName)
        ' The plugin opacity placeholder is always replaced with "0".
        str = str.Replace("$PLUGIN_OPACITY$", CStr(0))

        zjs.AppendCode(str)
        lzJSC.Add(zjs)

        Dim initJS As New JSCInitCode
        Dim initcode As String = ""
        ' The called function name uses the same web-safe name that was substituted for $WPC_NAME$
        ' in the script.
        initcode = String.Format("playHtmlTag_{0}();{1}", webSafeName, vbCrLf)
        initJS.SetCode(initcode)

        lzJSC.Add(initJS)

        Return lzJSC
    End Function


    '' returns the final assembled html, styles, additional files for this panel
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim returnVal As WebsiteComponents = New WebsiteComponents
        returnVal.htmlText = GeneratedHTML(cc, outputFilePrefix)
        returnVal.styles = GeneratedStyles(cc, outputFilePrefix)
        ' For WEBSITE_HTML_PREVIEW the overlay script is skipped, so no JSComponents list is
        ' assigned here.
        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            returnVal.JSComponents = GetJSComponents(cc, OverlayFileName)
        End If

        returnVal.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix, OverlayFileName)
        Return returnVal
    End Function

End Class
