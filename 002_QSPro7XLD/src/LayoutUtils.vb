Imports System.Xml
Imports System.IO
Imports LayoutLib
''' <summary>
''' Shared helpers that re-point a layout's files to an extraction folder, export layouts as web
''' pages and prepare sample templates.
''' </summary>
Public Class LayoutUtils

    '---------------------------------------------------------------------------------------
    ' Procedure: AdjustLayoutCanvasExternalReferences
    ' DateTime:  3/24/2011 12:00
    ' Purpose:   Adjusts the LayoutCanvas for the new location of all referenced files in the
    '            ld file.    
    '---------------------------------------------------------------------------------------
    Public Shared Function AdjustLayoutCanvasExternalReferences(ByRef LC As LayoutCanvas, ByVal ldfile As String, ByVal TempDir As String, ByRef errmsg As String) As Boolean

        'Make sure all files have been copied to the temp dir
        Dim zipper As New ICSharpCode.SharpZipLib.Zip.FastZip
        ' Extraction has to happen first. The paths rewritten below point into TempDir, and the
        ' files only exist there once the archive has been unpacked.
        Try
            zipper.ExtractZip(ldfile, TempDir, "")
        Catch ex As Exception
            ' The exception is discarded. The failure is reported only through errmsg and a False
            ' return, and the canvas is left untouched.
            errmsg = "Failed to extract layout files."
            Return False 'error
        End Try

        'First extract all reference the canvas by going to the zones and getting all 
        Dim LCExRefs As List(Of ExternalFileRef) = LC.GetExternalRefs

        ' Only the file name of each stored path is kept. For example, C:\art\logo.png becomes
        ' TempDir\images\logo.png, so two references with the same file name from different
        ' folders end up at one target file.
        For Each exref As ExternalFileRef In LCExRefs
            If exref.Name = "BackgroundImage" OrElse exref.Name = "ForegroundImage" Then
                'adjust it to the new path
                exref.FileName = Path.Combine(TempDir, "images", Path.GetFileName(exref.FileName))
                ' The changed reference is written back through SetExternalRef rather than relying
                ' on the loop variable.
                LC.SetExternalRef(exref)

            Else 'the only other external ref file for the canvas is custom font
                'adjust it to the new path
                exref.FileName = Path.Combine(TempDir, "fonts", Path.GetFileName(exref.FileName))
                LC.SetExternalRef(exref)

            End If
        Next

        'Second extract all references from the zones on the layoutcanvas
        Dim zoneExRefs As New List(Of ExternalFileRef)
        For Each lz As LayoutZone In LC.LayoutZones
            ' Zones that do not implement IExternalReferences are skipped.
            If TypeOf lz Is IExternalReferences Then 'only certain zones have external refs
                Dim exref As IExternalReferences = lz
                Dim ieRef As List(Of ExternalFileRef) = exref.GetExternalRefs
                ' A Count of zero converts to False, so a zone with no references is passed over.
                If ieRef.Count Then
                    For Each refby As ExternalFileRef In ieRef
                        ' Order matters here. A name containing "Image" goes to images even if it
                        ' also contains "Additional", and any name matching neither goes to fonts.
                        ' Both checks are case-sensitive.
                        If refby.Name.Contains("Image") Then
                            'adjust it to the new path
                            refby.FileName = Path.Combine(TempDir, "images", Path.GetFileName(refby.FileName))
                            exref.SetExternalRef(refby)
                        ElseIf refby.Name.Contains("Additional") Then
                            'adjust it to the new path
                            refby.FileName = Path.Combine(TempDir, "other", Path.GetFileName(refby.FileName))
                            exref.SetExternalRef(refby)
                        Else 'the only other external ref file for the canvas is custom font
                            'adjust it to the new path
                            refby.FileName = Path.Combine(TempDir, "fonts", Path.GetFileName(refby.FileName))
                            exref.SetExternalRef(refby)
                        End If
                    Next
                End If
            End If
        Next

        ' Once extraction succeeds, the method returns True; the path rewriting reports no
        ' failures of its own.
        Return True

    End Function 'AdjustLayoutCanvasExternalReferences


    '---------------------------------------------------------------------------------------
    ' Procedure: ConvertLayoutToWebsite
    ' DateTime:  8/21/2012 9:27 AM
    ' Purpose:   Generate a website from the passed layout for offline viewing
    '---------------------------------------------------------------------------------------
    Public Shared Function ConvertLayoutToWebsite(ByVal lc As LayoutLib.LayoutCanvas, ByVal layout_name As String, ByVal outputFolder As String, ByRef errmsg As String, Optional ByVal basename As String = "") As Boolean

        ' Builds a Js-type site with a shared overlay and embedded fonts, sized to the canvas.
        Dim websitecreator As New LayoutLib.WebsiteCreator
        Dim options As New LayoutLib.WebsiteDef

        'get defaults
        options.wsType = LayoutLib.WebsiteCreator.WebSiteTypes.WEBSITE_MP700
        options.SharedOverlay = True
        ' An empty basename falls back to a web-safe form of the layout name. The HTML title
        ' always uses the unchanged layout name.
        If basename.Length Then
            options.baseName = basename
        Else
            options.baseName = LayoutLib.WebsiteUtil.WebSafeName(layout_name)
        End If

        options.HtmlTitle = layout_name
        options.Height = lc.CanvasHeight
        options.Width = lc.CanvasWidth
        options.UseFontFace = True     'let fonts be embedded 

        ' Success and errmsg are passed straight through from GenerateWebSite.
        Dim result As Boolean = websitecreator.GenerateWebSite(lc, options, outputFolder, errmsg)

        Return result

    End Function 'ConvertLayoutToWebsite

    '---------------------------------------------------------------------------------------
    ' Procedure: SetImagesPathsForLayoutSamples
    ' DateTime:  10/7/2013 9:40 AM
    ' Purpose:   We can't set the images path in the .ld files because of original layouts and layouts
    '            in QS are opened by the user. To get layout samples converted to real layouts in the template folder
    '            A layout samples is saved as a .xm_ to prevent it from being displayed in layout selection 
    '            during an update. This file is renamed to .xml to the path in the image url is change to the current.
    '            The path saved in the are in the form of '#LayoutImagePath#\image.jpg'
    '---------------------------------------------------------------------------------------
    Public Shared Function SetImagesPathsForLayoutSamples() As Boolean

        ' Templates live under the application's start-up folder. The same path is what replaces
        ' #LayoutImagePath# in each sample.
        Dim templatesLocation As String = Application.StartupPath & "\templates"
        'Get the template location
        Try
            Dim dirTemplates As New DirectoryInfo(templatesLocation)

            ''Get all files in templates folder. 
            ''Get all the names of files with xm_ extension.
            Dim tDirInfo() As FileInfo = dirTemplates.GetFiles("*.xm_", SearchOption.AllDirectories)
            For Each fInfo As FileInfo In tDirInfo
                Dim fname As String = fInfo.FullName
                Dim text As String = ""
                Dim errmsg As String = ""

                'Get the text from the file
                text = FileUtils.FileToString(fname, errmsg)
                ' An empty or unreadable file is skipped and left as .xm_, so a later run will try
                ' it again.
                If text.Length Then 'error if errmsg.Length

                    'Replace the paths with the current location
                    Dim newText As String = text.Replace("#LayoutImagePath#", templatesLocation)

                    'Convert the name to .xml from .xm_
                    Dim newfilename As String = fname.Replace(".xm_", ".xml")

                    'Create a new file with the updated contents
                    If FileUtils.StringToFile(newText, newfilename) Then

                        'Delete the .xm_ file
                        fInfo.Delete()

                    End If

                End If
            Next 'fInfo In tDirInfo
        Catch ex As Exception
            ' Any exception stops the loop. Files already converted stay converted.
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Same as ConvertLayoutToWebsite, except it builds a Normal-type site with no shared overlay,
    ''' and the caller chooses whether scrollbars are hidden.
    ''' </summary>
    Public Shared Function ConvertLayoutToNormalWebsite(ByVal lc As LayoutLib.LayoutCanvas, ByVal layout_name As String, ByVal outputFolder As String, ByVal hideScrollBars As Boolean, ByRef errmsg As String, Optional ByVal basename As String = "") As Boolean

        Dim websitecreator As New LayoutLib.WebsiteCreator
        Dim options As New LayoutLib.WebsiteDef

        'get defaults
        options.wsType = LayoutLib.WebsiteCreator.WebSiteTypes.WEBSITE_NORMAL
        options.SharedOverlay = False        ' we're not in a shared zone, bootstrap is the overlay
        If basename.Length Then
            options.baseName = basename
        Else
            options.baseName = LayoutLib.WebsiteUtil.WebSafeName(layout_name)
        End If

        options.HtmlTitle = layout_name
        options.Height = lc.CanvasHeight
        options.Width = lc.CanvasWidth
        options.UseFontFace = True         'let fonts be embedded 
        options.HideScrollbars = hideScrollBars

        Dim result As Boolean = websitecreator.GenerateWebSite(lc, options, outputFolder, errmsg)

        Return result

    End Function 'ConvertLayoutToNormalWebsite

End Class
