Imports System.IO
Imports LayoutLib

''' <summary>
''' Layout exchange in the old format: a zip holding the layout as LayoutCanvas XML (LayoutCanvas.xml),
''' its description (description.txt), its preview (preview.jpg) and the files it references in
''' images\, fonts\ and other\, the same folders a layout's .ld file holds. An imported zip is
''' kept as the layout's .ld file, so publishing finds the files the usual way.
''' </summary>
Public Class LayoutImportExport

    Private Const LAYOUT_ENTRY As String = "LayoutCanvas.xml"
    Private Const DESCRIPTION_ENTRY As String = "description.txt"
    Private Const PREVIEW_ENTRY As String = "preview.jpg"

    ''' <summary>
    ''' Writes the named layout to a zip the user picks. errormsg is "operation canceled" when the
    ''' user cancels the file box.
    ''' </summary>
    Public Shared Function NewPerformZENVAFENExport(ByVal dm As DataManagerQS, ByVal layoutName As String, ByRef errormsg As String) As Boolean
        Dim DTI As DTTemplateInfo = dm.DataTableTemplateInfo
        Dim dr As DataRow = DTI.Table.Rows.Find(layoutName)
        If IsNothing(dr) Then
            errormsg = "layout not found"
            Return False
        End If

        Dim savefile As New SaveFileDialog
        savefile.FileName = layoutName & ".zip"
        savefile.Filter = "Zip file | *.zip"
        savefile.OverwritePrompt = True
        If savefile.ShowDialog <> DialogResult.OK Then
            errormsg = "operation canceled"
            Return False
        End If

        Dim tmpDir As String = TempFolder.CreateEmptyRandomTempFolder(errormsg)
        If tmpDir.Length = 0 Then Return False

        Try
            Dim lc As LayoutCanvas = LayoutCanvas.DeSerialize(CType(DTI.GetData(dr, DTTemplateInfo.cIndex.template_data, ""), String))
            lc.CanvasName = layoutName
            Dim ldfile As String = CType(DTI.GetData(dr, DTTemplateInfo.cIndex.template_base, ""), String)
            ' A layout kept inline as XML points at its files where they are, so they are copied
            ' in; a .ld file already holds them.
            If ldfile.StartsWith("<?xml") Then
                CopyReferencedFiles(lc, tmpDir)
            ElseIf Not LayoutUtils.AdjustLayoutCanvasExternalReferences(lc, ldfile, tmpDir, errormsg) Then
                Return False
            End If

            FileUtils.StringToFile(lc.Serialize(), Path.Combine(tmpDir, LAYOUT_ENTRY))
            FileUtils.StringToFile(CType(DTI.GetData(dr, DTTemplateInfo.cIndex.description, ""), String), Path.Combine(tmpDir, DESCRIPTION_ENTRY))
            Dim pv As Bitmap = PreviewManager.Instance.GetPreview(CType(DTI.GetData(dr, DTTemplateInfo.cIndex.preview_id, ""), String))
            If Not IsNothing(pv) AndAlso Not pv Is PreviewManager.Instance.NoPreviewImage Then
                pv.Save(Path.Combine(tmpDir, PREVIEW_ENTRY), System.Drawing.Imaging.ImageFormat.Jpeg)
            End If

            Dim zipper As New ICSharpCode.SharpZipLib.Zip.FastZip
            zipper.CreateZip(savefile.FileName, tmpDir, True, "")
        Catch ex As Exception
            errormsg = ex.Message
            Return False
        Finally
            Util.DeleteDirAndSubDirs(tmpDir)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Adds a layout from a zip written by NewPerformZENVAFENExport. msg is "import canceled" when
    ''' the user cancels the file box.
    ''' </summary>
    Public Shared Function PerformImport(ByVal dm As DataManagerQS, ByRef msg As String) As Boolean
        Dim openfile As New OpenFileDialog
        openfile.Filter = "Zip file | *.zip"
        If openfile.ShowDialog <> DialogResult.OK Then
            msg = "import canceled"
            Return False
        End If

        Dim tmpDir As String = TempFolder.CreateEmptyRandomTempFolder(msg)
        If tmpDir.Length = 0 Then Return False

        Dim ldfile As String = ""
        Try
            Dim zipper As New ICSharpCode.SharpZipLib.Zip.FastZip
            zipper.ExtractZip(openfile.FileName, tmpDir, "")
            Dim layoutFile As String = Path.Combine(tmpDir, LAYOUT_ENTRY)
            If Not File.Exists(layoutFile) Then
                msg = "the file is not an exported layout"
                Return False
            End If
            Dim lc As LayoutCanvas = LayoutCanvas.DeSerialize(FileUtils.FileToString(layoutFile))
            Dim desc As String = ""
            If File.Exists(Path.Combine(tmpDir, DESCRIPTION_ENTRY)) Then
                desc = FileUtils.FileToString(Path.Combine(tmpDir, DESCRIPTION_ENTRY))
            End If
            Dim previewID As String = PreviewManager.Instance.NoPreviewID
            If File.Exists(Path.Combine(tmpDir, PREVIEW_ENTRY)) Then
                Using bmp As New Bitmap(Path.Combine(tmpDir, PREVIEW_ENTRY))
                    previewID = PreviewManager.Instance.GeneratePreviewFromBitMap(New Bitmap(bmp))
                End Using
            End If

            Dim layoutDir As String = Path.Combine(Path.GetDirectoryName(Application.UserAppDataPath), "layouts")
            Directory.CreateDirectory(layoutDir)
            ldfile = Path.Combine(layoutDir, Path.GetFileNameWithoutExtension(Path.GetRandomFileName()) & ".ld")
            File.Copy(openfile.FileName, ldfile)

            If lc.CanvasName.Length = 0 Then lc.CanvasName = Path.GetFileNameWithoutExtension(openfile.FileName)
            If Not AddLayoutRow(dm, lc, desc, ldfile, previewID, msg) Then
                File.Delete(ldfile)
                Return False
            End If
        Catch ex As Exception
            msg = ex.Message
            If ldfile.Length AndAlso File.Exists(ldfile) Then File.Delete(ldfile)
            Return False
        Finally
            Util.DeleteDirAndSubDirs(tmpDir)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Adds one of the sample layouts from the templates folder (made ready by
    ''' LayoutUtils.SetImagesPathsForLayoutSamples). A sample points at its images in that folder,
    ''' so it is kept inline as XML.
    ''' </summary>
    Public Shared Function PerformImportSample(ByVal dm As DataManagerQS, ByRef msg As String) As Boolean
        Dim openfile As New OpenFileDialog
        openfile.InitialDirectory = Path.Combine(Application.StartupPath, "templates")
        openfile.Filter = "Layout sample | *.xml"
        If openfile.ShowDialog <> DialogResult.OK Then
            msg = "import canceled"
            Return False
        End If
        Try
            Dim lc As LayoutCanvas = LayoutCanvas.DeSerialize(FileUtils.FileToString(openfile.FileName))
            lc.CanvasName = Path.GetFileNameWithoutExtension(openfile.FileName)
            Return AddLayoutRow(dm, lc, "", Nothing, PreviewManager.Instance.NoPreviewID, msg)
        Catch ex As Exception
            msg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a tbl_template row under the canvas name, or under the first free "Copy N of" name
    ''' when that is taken. ldfile Nothing keeps the layout inline.
    ''' </summary>
    Private Shared Function AddLayoutRow(ByVal dm As DataManagerQS, ByVal lc As LayoutCanvas, ByVal desc As String, ByVal ldfile As String, ByVal previewID As String, ByRef msg As String) As Boolean
        Dim DTI As DTTemplateInfo = dm.DataTableTemplateInfo
        Dim newName As String = lc.CanvasName
        Dim n As Integer = 0
        While Not IsNothing(DTI.Table.Rows.Find(newName))
            n += 1
            newName = String.Format("Copy {0} of {1}", n, lc.CanvasName)
        End While
        lc.CanvasName = newName
        Dim layoutXml As String = lc.Serialize()

        Dim dr As DataRow = DTI.Table.NewRow()
        dr(DTTemplateInfo.cIndex.template_name) = newName
        dr(DTTemplateInfo.cIndex.description) = desc
        dr(DTTemplateInfo.cIndex.template_data) = layoutXml
        If IsNothing(ldfile) Then
            dr(DTTemplateInfo.cIndex.template_base) = layoutXml
        Else
            dr(DTTemplateInfo.cIndex.template_base) = ldfile
        End If
        dr(DTTemplateInfo.cIndex.preview_id) = previewID
        DTI.Table.Rows.Add(dr)

        Dim errstr As String = ""
        If Not DTI.ApplyChangesToDB(errstr) Then
            msg = "database error! " & errstr
            DTI.Table.RejectChanges()
            Return False
        End If
        Main.LayoutUpdated()
        Return True
    End Function

    ''' <summary>
    ''' Copies each file the canvas and its zones reference into the folder of an export, sorted
    ''' into images\, fonts\ and other\ by the rule LayoutUtils.AdjustLayoutCanvasExternalReferences
    ''' reads them back with. Missing files are left out.
    ''' </summary>
    Private Shared Sub CopyReferencedFiles(ByVal lc As LayoutCanvas, ByVal destDir As String)
        Dim refs As New List(Of KeyValuePair(Of String, String))
        For Each exref As ExternalFileRef In lc.GetExternalRefs
            If exref.Name = "BackgroundImage" OrElse exref.Name = "ForegroundImage" Then
                refs.Add(New KeyValuePair(Of String, String)("images", exref.FileName))
            Else
                refs.Add(New KeyValuePair(Of String, String)("fonts", exref.FileName))
            End If
        Next
        For Each lz As LayoutZone In lc.LayoutZones
            If TypeOf lz Is IExternalReferences Then
                For Each refby As ExternalFileRef In CType(lz, IExternalReferences).GetExternalRefs
                    If refby.Name.Contains("Image") Then
                        refs.Add(New KeyValuePair(Of String, String)("images", refby.FileName))
                    ElseIf refby.Name.Contains("Additional") Then
                        refs.Add(New KeyValuePair(Of String, String)("other", refby.FileName))
                    Else
                        refs.Add(New KeyValuePair(Of String, String)("fonts", refby.FileName))
                    End If
                Next
            End If
        Next
        For Each kv As KeyValuePair(Of String, String) In refs
            If kv.Value.Length AndAlso File.Exists(kv.Value) Then
                Dim subDir As String = Path.Combine(destDir, kv.Key)
                Directory.CreateDirectory(subDir)
                File.Copy(kv.Value, Path.Combine(subDir, Path.GetFileName(kv.Value)), True)
            End If
        Next
    End Sub

End Class
