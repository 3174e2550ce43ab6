' Renders a container zone whose output is the merged output of other zones.
' CreateWebsiteComponents opens a div named with the zone's web-safe name. It then walks every
' LZMultiZone in ChangeAreas and each zone inside it, nesting their HTML in the div. Their styles,
' JS components and files are appended to the container's own, which are empty.
Imports System.Text

Public Class LZChangeArea
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IWebsiteCreator

    ''' <summary>
    ''' Groups of zones, rendered in list order inside this zone's div.
    ''' </summary>
    Public ChangeAreas As New List(Of LZMultiZone)

    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Return ""
    End Function


    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim afList As New List(Of WebFile)
        Return afList
    End Function

    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        ' The container itself references no files, so there is nothing to report or replace.
        Return New List(Of ExternalFileRef)

    End Function

    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef

    End Sub

    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wsc As New WebsiteComponents()

        wsc.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wsc.JSComponents = New List(Of JSComponent)
        wsc.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

        ' Now iterate through all the zones in a multizone to get the html
        Dim newHtml As New StringBuilder
        Dim safeName As String = WebsiteUtil.WebSafeName(Me.Name)
        newHtml.AppendLine(String.Format("    <div id=""{0}"">", safeName))

        ' Now iterate through all the zones in a multizone
        For Each mz As LZMultiZone In Me.ChangeAreas
            For Each z As LayoutZone In mz.LayoutZones
                ' Each nested zone must implement IWebsiteCreator, or CType throws
                ' InvalidCastException. Nested zones get outputFilePrefix, '_' and this zone's
                ' safe name as their prefix: 'out' and 'area1' give 'out_area1', so an image
                ' bg.png is exported as 'out_area1bg.png'.
                Dim lcomponents As WebsiteComponents = CType(z, IWebsiteCreator).CreateWebsiteComponents(websiteType, boptsMask, cc, String.Format("{0}_{1}", outputFilePrefix, safeName), EditMode)
                newHtml.Append(lcomponents.htmlText)
                wsc.styles &= lcomponents.styles
                wsc.JSComponents.AddRange(lcomponents.JSComponents)
                wsc.AdditionalFiles.AddRange(lcomponents.AdditionalFiles)
            Next
        Next

        newHtml.AppendLine("    </div>")
        wsc.htmlText = newHtml.ToString()
        Return wsc
    End Function

End Class
