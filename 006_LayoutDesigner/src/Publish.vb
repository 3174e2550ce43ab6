''' <summary>
''' Exports a layout for exchange: a zip of the same form as the designer's layout file.
''' </summary>
Public Class Publish

    Public Class PerformZENVAFEN2ExportFromLDParmeters
        Public layoutName As String = ""
        ''' <summary>
        ''' Playlist the exported layout's video zone plays.
        ''' </summary>
        Public playlistName As String = ""
        ''' <summary>
        ''' The layout file, or the layout XML itself.
        ''' </summary>
        Public ldfile As String = ""
    End Class

    ''' <summary>
    ''' Writes the layout of eo with the files it uses to zipFile. Returns False with errmsg set on
    ''' failure.
    ''' </summary>
    Public Shared Function PerformZENVAFEN2ExportFromLD(ByVal eo As PerformZENVAFEN2ExportFromLDParmeters, ByVal zipFile As String, ByRef errmsg As String) As Boolean
        Dim tempDir As String = FileIOUtils.MakeRandomTempDirectory()
        If tempDir = String.Empty Then
            errmsg = "Cannot create temporary folder"
            Return False
        End If

        Dim result As Boolean = False
        Dim lc As LayoutLib.LayoutCanvas = LayoutCanvasConversion.ReadLayoutFile(eo.ldfile, tempDir, errmsg)
        If Not IsNothing(lc) Then
            lc.CanvasName = eo.layoutName
            LayoutCanvasConversion.SetVideoPlaylist(lc, eo.playlistName)
            result = LayoutCanvasConversion.WriteLayoutFile(lc, zipFile, errmsg)
        End If

        LayoutCanvasConversion.DeleteFolder(tempDir)
        Return result
    End Function
End Class
