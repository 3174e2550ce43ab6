''' <summary>
''' Reads and writes the designer's layout file, and turns a layout into the website a player
''' shows. The layout file is a zip holding the LayoutCanvas XML (LAYOUT_ENTRY) and the files the
''' layout uses, in images, fonts and other, the folders the host unpacks it by.
''' </summary>
Public Class LayoutCanvasConversion

    Public Const LAYOUT_ENTRY As String = "LayoutCanvas.xml"

    Public Class PublishOptionsLayout
        Public LayoutName As String = ""
        ''' <summary>
        ''' Playlist the layout's video zone plays.
        ''' </summary>
        Public PlaylistName As String = ""
        ''' <summary>
        ''' The website goes to its Html folder, as &lt;WebSafeName(LayoutName)&gt;.html.
        ''' </summary>
        Public PublishFolder As String = ""
        Public PublishType As String = ""
    End Class

    Public Class PublishResults
        ''' <summary>
        ''' The media the layout's actions play, for the host to send along.
        ''' </summary>
        Public MediaItems As New List(Of MediaItem)
    End Class

    ''' <summary>
    ''' layoutText is a layout file path or the layout XML itself. Writes the layout's website to
    ''' PublishFolder\Html and lists its media in results.MediaItems.
    ''' </summary>
    Public Shared Function PublishLayout(ByVal layoutText As String, ByVal options As PublishOptionsLayout, ByVal results As PublishResults, ByRef errmsg As String) As Boolean
        Dim tempDir As String = FileIOUtils.MakeRandomTempDirectory()
        If tempDir = String.Empty Then
            errmsg = "Cannot create temporary folder"
            Return False
        End If

        Dim result As Boolean = False
        Dim lc As LayoutLib.LayoutCanvas = ReadLayoutFile(layoutText, tempDir, errmsg)
        If Not IsNothing(lc) Then
            lc.CanvasName = options.LayoutName
            SetVideoPlaylist(lc, options.PlaylistName)
            For Each amr As LayoutLib.ActionMediaReference In lc.GetActionMediaReferences()
                results.MediaItems.Add(New MediaItem(amr))
            Next

            ' The player's page: scripted, with a shared overlay and the fonts embedded.
            Dim wd As New LayoutLib.WebsiteDef
            wd.wsType = LayoutLib.WebsiteCreator.WebSiteTypes.WEBSITE_MP700
            wd.SharedOverlay = True
            wd.baseName = LayoutLib.WebsiteUtil.WebSafeName(options.LayoutName)
            wd.HtmlTitle = options.LayoutName
            wd.Height = lc.CanvasHeight
            wd.Width = lc.CanvasWidth
            wd.UseFontFace = True
            Dim htmlDir As String = IO.Path.Combine(options.PublishFolder, "Html")
            Try
                IO.Directory.CreateDirectory(htmlDir)
                result = New LayoutLib.WebsiteCreator().GenerateWebSite(lc, wd, htmlDir, errmsg)
            Catch ex As Exception
                errmsg = ex.Message
            End Try
        End If

        DeleteFolder(tempDir)
        Return result
    End Function

    ''' <summary>
    ''' The first MP7XX video zone plays playlistName.
    ''' </summary>
    Public Shared Sub SetVideoPlaylist(ByVal lc As LayoutLib.LayoutCanvas, ByVal playlistName As String)
        For Each lz As LayoutLib.LayoutZone In lc.LayoutZones
            If TypeOf lz Is LayoutLib.LZVideoMP700 Then
                CType(lz, LayoutLib.LZVideoMP700).PlaylistName = playlistName
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes lc and the files it uses to ldfile (see the class summary). Files that do not exist
    ''' are left out.
    ''' </summary>
    Public Shared Function WriteLayoutFile(ByVal lc As LayoutLib.LayoutCanvas, ByVal ldfile As String, ByRef errmsg As String) As Boolean
        Dim tempDir As String = FileIOUtils.MakeRandomTempDirectory()
        If tempDir = String.Empty Then
            errmsg = "Cannot create temporary folder"
            Return False
        End If

        Dim result As Boolean = False
        Try
            VisitExternalRefs(lc, Sub(owner, efr, folder)
                                      If efr.FileName.Length <> 0 AndAlso IO.File.Exists(efr.FileName) Then
                                          IO.Directory.CreateDirectory(IO.Path.Combine(tempDir, folder))
                                          IO.File.Copy(efr.FileName, IO.Path.Combine(tempDir, folder, IO.Path.GetFileName(efr.FileName)), True)
                                      End If
                                  End Sub)
            If LayoutLib.FileUtils.StringToFile(lc.Serialize(), IO.Path.Combine(tempDir, LAYOUT_ENTRY)) Then
                Dim zipper As New ICSharpCode.SharpZipLib.Zip.FastZip
                zipper.CreateZip(ldfile, tempDir, True, "")
                result = True
            Else
                errmsg = "Failed to write the layout"
            End If
        Catch ex As Exception
            errmsg = ex.Message
        End Try

        DeleteFolder(tempDir)
        Return result
    End Function

    ''' <summary>
    ''' layoutText is the layout XML itself (it starts with "&lt;?xml") or a layout file, which is
    ''' unpacked into tempDir with the layout's files pointed there. Returns Nothing with errmsg set
    ''' on failure.
    ''' </summary>
    Public Shared Function ReadLayoutFile(ByVal layoutText As String, ByVal tempDir As String, ByRef errmsg As String) As LayoutLib.LayoutCanvas
        If layoutText.StartsWith("<?xml") Then
            Dim inline As LayoutLib.LayoutCanvas = LayoutLib.LayoutCanvas.DeSerialize(layoutText)
            If IsNothing(inline) Then errmsg = "Invalid layout"
            Return inline
        End If

        Try
            Dim zipper As New ICSharpCode.SharpZipLib.Zip.FastZip
            zipper.ExtractZip(layoutText, tempDir, "")
        Catch ex As Exception
            errmsg = "Failed to extract layout files."
            Return Nothing
        End Try

        Dim lc As LayoutLib.LayoutCanvas = LayoutLib.LayoutCanvas.DeSerialize(LayoutLib.FileUtils.FileToString(IO.Path.Combine(tempDir, LAYOUT_ENTRY)))
        If IsNothing(lc) Then
            errmsg = "Invalid layout file: " & layoutText
            Return Nothing
        End If

        VisitExternalRefs(lc, Sub(owner, efr, folder)
                                  Dim unpacked As String = IO.Path.Combine(tempDir, folder, IO.Path.GetFileName(efr.FileName))
                                  If efr.FileName.Length <> 0 AndAlso IO.File.Exists(unpacked) Then
                                      efr.FileName = unpacked
                                      owner.SetExternalRef(efr)
                                  End If
                              End Sub)
        Return lc
    End Function

    ''' <summary>
    ''' Calls visit for each file reference of the canvas and its zones, with the folder the file
    ''' goes to: images for images, other for names holding "Additional", fonts for the rest.
    ''' </summary>
    Private Shared Sub VisitExternalRefs(ByVal lc As LayoutLib.LayoutCanvas, ByVal visit As Action(Of LayoutLib.IExternalReferences, LayoutLib.ExternalFileRef, String))
        For Each efr As LayoutLib.ExternalFileRef In lc.GetExternalRefs()
            If efr.Name = "BackgroundImage" OrElse efr.Name = "ForegroundImage" Then
                visit(lc, efr, "images")
            Else
                visit(lc, efr, "fonts")
            End If
        Next
        For Each lz As LayoutLib.LayoutZone In lc.LayoutZones
            Dim owner As LayoutLib.IExternalReferences = TryCast(lz, LayoutLib.IExternalReferences)
            If Not IsNothing(owner) Then
                For Each efr As LayoutLib.ExternalFileRef In owner.GetExternalRefs()
                    If efr.Name.Contains("Image") Then
                        visit(owner, efr, "images")
                    ElseIf efr.Name.Contains("Additional") Then
                        visit(owner, efr, "other")
                    Else
                        visit(owner, efr, "fonts")
                    End If
                Next
            End If
        Next
    End Sub

    Friend Shared Sub DeleteFolder(ByVal folder As String)
        Try
            IO.Directory.Delete(folder, True)
        Catch ex As Exception
        End Try
    End Sub
End Class
