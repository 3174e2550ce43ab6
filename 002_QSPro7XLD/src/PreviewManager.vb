' Keeps a process-wide cache of preview images, each keyed by a file name inside one preview
' directory, and creates those files from video, image or bitmap sources. Initialize must run
' first: it sets the directory, builds both dictionaries and loads the fallback "no preview"
' image. GeneratePreviews fills a separate temp set from the numbered files 00000001.jpg to
' 00000009.jpg. AssignTempPreview then copies a chosen temp file under a unique "pv" name and
' moves its image into the main set. Cleanup later deletes any "pv*.jpg" file on disk that is not
' in the main set.
Imports System.IO

Public Class PreviewManager
    ''' <summary>
    ''' Main cache of assigned previews, keyed by file name relative to mPreviewPath; Cleanup treats
    ''' these keys as the files to keep.
    ''' </summary>
    Private mPreviewList As Dictionary(Of String, PreviewImage)
    Private mNoPreviewImage As Bitmap = Nothing
    ''' <summary>
    ''' Candidates from the last GeneratePreviews call, keyed by their numbered temp file names; it
    ''' is cleared at the start of each run.
    ''' </summary>
    Private mTempPreviewList As Dictionary(Of String, PreviewImage)
    Private mPreviewPath As String = ""
    Private mNoPreviewImagePath As String = ""
    ''' <summary>
    ''' Shared singleton, created lazily by Instance; the constructor is Protected so callers go
    ''' through Instance.
    ''' </summary>
    Private Shared m_instance As PreviewManager
    Private mInitialized As Boolean = False
    Private mMPlayerPath As String = ""
    Private mFFmpegPath As String = ""

    Public Shared Function Instance() As PreviewManager
        If (m_instance Is Nothing) Then
            m_instance = New PreviewManager
        End If

        Return m_instance
    End Function

    Public Property MPlayerPath() As String
        Get
            Return mMPlayerPath
        End Get
        Set(ByVal value As String)
            mMPlayerPath = value
        End Set
    End Property
    Public Property FFmpegPath() As String
        Get
            Return mFFmpegPath
        End Get
        Set(ByVal value As String)
            mFFmpegPath = value
        End Set
    End Property
    ''' <summary>
    ''' Calling this again replaces both dictionaries, so every preview loaded before is forgotten
    ''' and would be removed by the next Cleanup.
    ''' </summary>
    Public Sub Initialize(ByVal previewDir As String, ByVal noPreviewImagePath As String, ByVal mplayer_path As String)
        mPreviewPath = previewDir
        mNoPreviewImagePath = noPreviewImagePath

        mPreviewList = New Dictionary(Of String, PreviewImage)
        mTempPreviewList = New Dictionary(Of String, PreviewImage)

        mMPlayerPath = mplayer_path


        ' A missing or unreadable fallback file leaves mNoPreviewImage as Nothing, and GetPreview
        ' then returns Nothing for unknown IDs.
        Try
            Dim mStream As MemoryStream = FileToMemStream(noPreviewImagePath)
            mNoPreviewImage = New Bitmap(mStream)
        Catch ex As Exception

        End Try

        If Not IsNothing(mNoPreviewImage) Then
            '//add the "NoPreview" image to the dictionary using the file name for look-up
            AddDictionaryItem(Path.GetFileName(mNoPreviewImagePath), mNoPreviewImage)
        End If

        mInitialized = True

    End Sub
    Protected Sub New()
        ' Do Not Use - must be Protected for Singleton class
    End Sub

    ReadOnly Property PreviewDir() As String
        Get
            Return mPreviewPath
        End Get
    End Property

    ReadOnly Property NoPreviewID() As String
        Get
            Return Path.GetFileName(mNoPreviewImagePath)
        End Get
    End Property

    Private Sub ClearDictionary()
        mPreviewList.Clear()
    End Sub

    Private Sub AddDictionaryItem(ByVal ID As String, ByVal Img As Image)
        Dim pi As New PreviewImage
        pi.ID = ID
        pi.Img = Img
        ' Dictionary.Add throws on a duplicate ID; callers such as AddPreview catch it and report
        ' failure.
        mPreviewList.Add(ID, pi)
    End Sub

    Private Sub RemoveDictionaryItem(ByVal ID As String)
        If mPreviewList.ContainsKey(ID) Then
            mPreviewList.Remove(ID)
        End If
    End Sub

    Private Sub ClearTempDictionary()
        mTempPreviewList.Clear()
    End Sub

    Private Sub AddTempDictionaryItem(ByVal ID As String, ByVal Img As Image)
        Dim pi As New PreviewImage
        pi.ID = ID
        pi.Img = Img
        mTempPreviewList.Add(ID, pi)
    End Sub

    Private Sub RemoveTempDictionaryItem(ByVal ID As String)
        If mTempPreviewList.ContainsKey(ID) Then
            mTempPreviewList.Remove(ID)
        End If
    End Sub

    ''' <summary>
    ''' Returns False for an empty ID, a duplicate ID or an unreadable image, but True when the file
    ''' simply does not exist, in which case nothing is added.
    ''' </summary>
    Public Function AddPreview(ByVal previewID As String) As Boolean
        If previewID.Length = 0 Then Return False

        Try
            Dim previewFile As String = Path.Combine(mPreviewPath, previewID)
            If File.Exists(previewFile) Then
                ' Loading through a MemoryStream copy means the Bitmap does not hold the file
                ' open, so the file can later be deleted or overwritten.
                Dim Img As Image = New Bitmap(FileToMemStream(previewFile))
                AddDictionaryItem(previewID, Img)
            End If
        Catch ex As Exception

            Return False
        End Try

        Return True
    End Function

    Private Function AddTempPreview(ByVal previewID As String, ByVal previewPath As String) As Boolean

        Try
            Dim Img As Image = New Bitmap(FileToMemStream(previewPath))
            AddTempDictionaryItem(previewID, Img)
        Catch ex As Exception

            Return False
        End Try

        Return True

    End Function

    Public Sub DeletePreview(ByVal previewID As String)
        RemoveDictionaryItem(previewID)
    End Sub

    ''' <summary>
    ''' Unknown IDs fall back to the shared "no preview" bitmap, so callers must not dispose the
    ''' result.
    ''' </summary>
    Public Function GetPreview(ByVal previewID As String) As Bitmap
        If mPreviewList.ContainsKey(previewID) Then
            Return CType(mPreviewList(previewID).Img, Bitmap)
        End If
        Return mNoPreviewImage
    End Function

    Private Function GetLocalPreviewList(ByVal previewDir) As List(Of String)
        Dim list As New List(Of String)

        If Not Directory.Exists(previewDir) Then Return list

        Try
            Dim dir As New DirectoryInfo(previewDir)
            Dim fi As FileInfo
            ' Only "pv*.jpg" names are listed, which matches GenerateUniquePreviewFileName; the
            ' numbered temp files never match, so Cleanup leaves them alone.
            For Each fi In dir.GetFiles("pv*.jpg")
                list.Add(fi.Name)
            Next
        Catch ex As Exception

        End Try

        Return list

    End Function

    Public Function GetTempPreview(ByVal filename As String) As Bitmap
        If mTempPreviewList.ContainsKey(filename) Then
            Return CType(mTempPreviewList(filename).Img, Bitmap)
        End If
        Return mNoPreviewImage
    End Function

    ''' <summary>
    ''' Returns the new ID, or "" when the file name is not in the temp set or the copy fails; the
    ''' temp entry is removed only after a successful copy.
    ''' </summary>
    Public Function AssignTempPreview(ByVal filename As String) As String
        '//called once user picks a preview from thumbnail list.
        '//assigns temp preview to album-holder and generates a unique preview ID
        If mTempPreviewList.ContainsKey(filename) Then
            Dim previewID As String = GenerateUniquePreviewFileName()
            Dim newPreviewFile As String = Path.Combine(mPreviewPath, previewID)
            Dim tempPrevFile As String = Path.Combine(mPreviewPath, filename)

            Try
                ' File.Copy does not overwrite, so if the generated ID already exists the copy
                ' throws and "" is returned.
                File.Copy(tempPrevFile, newPreviewFile)
            Catch ex As Exception

                Return ""
            End Try

            ' The same Image object moves from the temp set to the main set without being reloaded
            ' from disk.
            Dim Img As Image = mTempPreviewList(filename).Img
            AddDictionaryItem(previewID, Img)
            mTempPreviewList.Remove(filename)

            Return previewID


        End If
        Return ""
    End Function

    ''' <summary>
    ''' Reads the whole file into memory; on any failure it returns an empty stream, and
    ''' constructing a Bitmap from that throws, which the calling Try blocks catch.
    ''' </summary>
    Private Function FileToMemStream(ByVal SourceFile As String) As MemoryStream

        Dim Buffer(256) As Byte
        Try
            Dim FS As New FileStream(SourceFile, FileMode.Open, FileAccess.Read)
            Dim buff(FS.Length) As Byte
            FS.Read(buff, 0, FS.Length)

            Dim mStream As New MemoryStream(FS.Length)
            mStream.Write(buff, 0, FS.Length)

            FS.Close()

            Return mStream
        Catch ex As Exception
            Return New MemoryStream(0)
        End Try


    End Function

    Public Function GeneratePreviews(ByVal SourceFile As String, ByVal PreviewSet As Integer) As List(Of String)

        '//note - this generates temp previews in a local set known as the temp previews

        Dim previewPath As String = mPreviewPath
        Dim newPreviewList As New List(Of String)
        Dim LenSeconds As Double

        ' Earlier candidates are dropped before new ones are made, so GetTempPreview only sees
        ' this run's images.
        ClearTempDictionary()

        '//make sure the preview path exists
        If Not Directory.Exists(previewPath) Then
            Try
                Directory.CreateDirectory(previewPath)
            Catch e As Exception
                Return newPreviewList
            End Try
        End If

        '//create the previews
        Dim PreviewSource As String = SourceFile

        '//clear (pre-delete) any lingering temp preview images (check all possible temp names)
        For Each delFile In Directory.GetFiles(previewPath, "0000000?.jpg")
            Try
                File.Delete(delFile)
            Catch ex As Exception

            End Try
        Next

        GeneratePreviewImagesWithMP(PreviewSource, previewPath, "temp", PreviewSet, LenSeconds)

        ' Collects files in number order and stops at the first gap; for example, if only 00000001
        ' to 00000003 exist, the list has three names.
        For f As Integer = 1 To 9
            Dim fn As String = String.Format("0000000{0}.jpg", f)
            Dim ffn As String = Path.Combine(previewPath, fn)
            If Not File.Exists(ffn) Then Exit For
            newPreviewList.Add(fn)
            ' A file that fails to load still appears in the returned list, but GetTempPreview
            ' returns the fallback image for it.
            AddTempPreview(fn, ffn)
        Next

        Return newPreviewList

    End Function

    ''' <summary>
    ''' Ticks count 100 ns units, so dividing by 100000 gives 10 ms steps; for example 1,000,000,000
    ''' ticks becomes 10000, giving "pv2710.jpg". Names are unique only when calls are at least one
    ''' step apart.
    ''' </summary>
    Private Function GenerateUniquePreviewFileName() As String

        '//final preview name is based on the date & time of generation
        Dim dt As DateTime = Now()
        Dim pv As Long = dt.Ticks
        pv = pv / 100000
        Dim hex_str As String = String.Format("{0:x}", pv)

        Return "pv" + hex_str + ".jpg"

    End Function

    ''' <summary>
    ''' Returns the new ID on success, NoPreviewID when the directory or the duration lookup fails,
    ''' and "" when copying the generated frame fails. duration_in_seconds is set only on success.
    ''' </summary>
    Public Function AutoGenerateOnePreview(ByVal sourceFileName As String, ByVal percent As Integer, ByRef duration_in_seconds As Integer) As String
        '//one preview is automatically created
        '//unlike the GeneratePreview function, this one generates a preview and assigns it; the one-and-only

        Dim previewPath As String = mPreviewPath
        Dim newPreviewList As New List(Of String)
        Dim PreviewSource As String = sourceFileName
        Dim LenSeconds As Double = 0

        '//make sure the preview path exists
        If Not Directory.Exists(previewPath) Then
            Try
                Directory.CreateDirectory(previewPath)
            Catch e As Exception
                Return NoPreviewID
            End Try
        End If

        Dim previewID As String = GenerateUniquePreviewFileName()
        Try
            ' Removing the old first frame means that a failed generation makes the later copy
            ' throw, instead of reusing a frame from another source.
            File.Delete(Path.Combine(previewPath, "00000001.jpg"))
        Catch ex As Exception

        End Try
        '//create the preview
        Try
            ' IsMP4File always returns True, so the FFmpeg branch runs whenever FFmpegPath is set,
            ' and the MPlayer branch only when it is empty.
            If IsMP4File(sourceFileName) AndAlso mFFmpegPath.Length <> 0 Then
                '//use FFmpeg preview
                Dim ff_preview As New FFmpegPreviewer(mFFmpegPath)
                ' In this branch the percent value is passed straight through, while the MPlayer
                ' branch converts it to seconds first.
                Dim ff_props As Dictionary(Of FFmpegPreviewer.FileProps, String) = ff_preview.MakePreviews(1, percent, 0, PreviewSource, previewPath)
                If ff_props(FFmpegPreviewer.FileProps.fp_duration_secs).Length <> 0 Then
                    LenSeconds = Convert.ToDouble(ff_props(FFmpegPreviewer.FileProps.fp_duration_secs))
                Else
                    Return NoPreviewID
                End If
            Else
                '//use mplayer preview
                Dim preview As New MPlayerPreviewer(mMPlayerPath)
                Dim props As SortedList = preview.getFileProperties(PreviewSource)
                If props.ContainsKey("length") Then
                    LenSeconds = Convert.ToDouble(props.Item("length"))
                    ' VB "/" divides as floating point and the result rounds when stored; for
                    ' example, length 125.6 rounds to 126, times 10 percent gives 1260, and 12.6
                    ' is stored as 13 seconds.
                    Dim TenPercentSeconds As Integer = (Convert.ToInt32(LenSeconds) * percent) / 100
                    preview.MakePreviews(1, TenPercentSeconds, 0, PreviewSource, previewPath)
                Else
                    '//problem!!!
                    Return NoPreviewID
                End If
            End If
        Catch ex As Exception
            Return NoPreviewID
        End Try
        '//rename preview so that it matches our preview naming convention, just copy the preview
        Dim sourceImage As String = previewPath + "\" + previewID
        Dim destImage As String = previewPath + "\" + "00000001.jpg"
        Try
            ' Copies the generated first frame (destImage) to the new "pv" file (sourceImage), so
            ' the frame file keeps its temp name and is replaced on the next run.
            File.Copy(destImage, sourceImage)
        Catch ex As Exception
            Return ""
        End Try

        '//pass this back to calling proc so we can update the totals on the channel and folder lines
        duration_in_seconds = LenSeconds

        AddPreview(previewID)
        Return previewID


    End Function

    ''' <summary>
    ''' Out-of-range sets are forced to 9, so a previewSet of 12 passes 10 and 4 from row 9. Each
    ''' call asks the chosen previewer for 5 images written to outPath.
    ''' </summary>
    Private Function GeneratePreviewImagesWithMP(ByVal sourceFile As String, ByVal outPath As String, ByVal filePrefix As String, ByVal previewSet As Integer, ByRef LenSeconds As Double) As Integer

        Dim previewSettings(,) As Integer = New Integer(,) {{0, 2}, {0, 1}, {4, 3}, {8, 2}, {10, 4}, {0, 2}, {0, 1}, {4, 3}, {8, 2}, {10, 4}, {0, 2}}

        '//Previewset takes values from 0 onward - but just in case IMHO.
        If previewSet > 9 OrElse previewSet < 0 Then previewSet = 9

        Dim PreviewImages As Integer = 0
        Dim local_src_file_name As String = sourceFile
        Dim local_out_path As String = outPath
        If IsMP4File(local_src_file_name) AndAlso mFFmpegPath.Length <> 0 Then
            '//use FFmpeg preview
            Dim ff_preview As New FFmpegPreviewer(mFFmpegPath)
            Dim ff_props As Dictionary(Of FFmpegPreviewer.FileProps, String) = ff_preview.MakePreviews(5, previewSettings(previewSet, 0), previewSettings(previewSet, 1), local_src_file_name, local_out_path)
            If ff_props(FFmpegPreviewer.FileProps.fp_duration_secs).Length = 0 Then
                Return 0
            End If
        Else
            '//use mplayer preview
            Dim preview As New MPlayerPreviewer(mMPlayerPath)

            preview.MakePreviews(5, previewSettings(previewSet, 0), previewSettings(previewSet, 1), local_src_file_name, local_out_path)
        End If

        Return PreviewImages

    End Function

    ''' <summary>
    ''' Must run only after every assigned preview has been loaded with AddPreview, or the files of
    ''' unloaded previews are deleted. It also needs Initialize to have created mPreviewList.
    ''' </summary>
    Public Sub Cleanup()

        '//delete preview images that haven't been assigned but still exist within the preview directory
        '//(these come from prior processes that were committed to the preview directory)

        If mPreviewPath.Length <> 0 Then
            Dim LocalPreviewList As List(Of String) = GetLocalPreviewList(PreviewDir)
            For Each filename In LocalPreviewList
                If Not mPreviewList.ContainsKey(filename) Then
                    Try
                        ' Failures to delete, such as a locked file, are ignored, so the file
                        ' stays for a later pass.
                        File.Delete(PreviewDir + "\" + filename)
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes an 80x80-bounded JPEG thumbnail under a new unique ID, then reloads it through
    ''' AddPreview. The cached image is therefore separate from the disposed thumbnail.
    ''' </summary>
    Public Function GenerateImagePreview(ByVal sourceFileName As String) As String
        '//images need to be resized down here, too
        Dim previewPath As String = mPreviewPath
        Dim newBitMap As Bitmap = CreateThumbnail(sourceFileName, 80, 80)
        If newBitMap Is Nothing Then Return NoPreviewID

        '//make sure the preview path exists
        If Not Directory.Exists(previewPath) Then
            Try
                Directory.CreateDirectory(previewPath)
            Catch e As Exception
                Return NoPreviewID
            End Try
        End If

        Dim previewID As String = GenerateUniquePreviewFileName()
        Dim newPreviewFile As String = previewPath + "/" + previewID
        Try
            newBitMap.Save(newPreviewFile, System.Drawing.Imaging.ImageFormat.Jpeg)
        Catch ex As Exception
            newBitMap.Dispose()
            Return NoPreviewID
        End Try
        newBitMap.Dispose()
        AddPreview(previewID)

        Return previewID


    End Function

    ''' <summary>
    ''' Returns Nothing when the file cannot be opened as a bitmap, which GenerateImagePreview turns
    ''' into NoPreviewID.
    ''' </summary>
    Private Function CreateThumbnail(ByVal lcFilename As String, ByVal lnWidth As Integer, ByVal lnHeight As Integer) As System.Drawing.Bitmap
        Dim bmpOut As Bitmap = Nothing

        Try
            Dim loBMP As New Bitmap(lcFilename)
            Dim loFormat As System.Drawing.Imaging.ImageFormat = loBMP.RawFormat
            Dim lnRatio As Decimal
            Dim lnNewWidth As Integer = 0
            Dim lnNewHeight As Integer = 0


            ' Images smaller than the box on both sides are returned at their original size, not
            ' enlarged.
            If loBMP.Width < lnWidth AndAlso loBMP.Height < lnHeight Then
                Return loBMP
            End If

            ' The longer side is fitted to the box; for example, 400x200 gives a ratio of 0.2 and
            ' 80x40, while 200x400 gives 40x80. A square image takes the else branch, so 100x100
            ' becomes 80x80.
            If loBMP.Width > loBMP.Height Then
                lnRatio = CDec(lnWidth) / CDec(loBMP.Width)
                lnNewWidth = lnWidth
                Dim lnTemp As Decimal = CDec(loBMP.Height) * lnRatio
                lnNewHeight = Convert.ToInt32(lnTemp)
            Else
                lnRatio = CDec(lnHeight) / CDec(loBMP.Height)
                lnNewHeight = lnHeight
                Dim lnTemp As Decimal = CDec(loBMP.Width) * lnRatio
                lnNewWidth = Convert.ToInt32(lnTemp)
            End If


            bmpOut = New Bitmap(lnNewWidth, lnNewHeight)
            Dim g As Graphics = Graphics.FromImage(bmpOut)

            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            ' The white fill shows through any transparent areas, since JPEG output stores no
            ' alpha.
            g.FillRectangle(Brushes.White, 0, 0, lnNewWidth, lnNewHeight)
            g.DrawImage(loBMP, 0, 0, lnNewWidth, lnNewHeight)
            g.Dispose()

            loBMP.Dispose()

        Catch
            Return Nothing
        End Try

        Return bmpOut

    End Function

    Private Function IsMP4File(ByVal file As String) As Boolean
        '//for now return "true" always

        Dim r_val As Boolean = True

        Return r_val

    End Function

    ''' <summary>
    ''' Takes ownership of bmp: it is disposed on success and on save failure, so the caller must
    ''' not use it afterwards.
    ''' </summary>
    Public Function GeneratePreviewFromBitMap(ByVal bmp As Bitmap) As String
        '//images need to be resized down here, too
        Dim previewPath As String = mPreviewPath

        If bmp Is Nothing Then Return NoPreviewID

        '//make sure the preview path exists
        If Not Directory.Exists(previewPath) Then
            Try
                Directory.CreateDirectory(previewPath)
            Catch e As Exception
                Return NoPreviewID
            End Try
        End If

        Dim previewID As String = GenerateUniquePreviewFileName()
        Dim newPreviewFile As String = previewPath + "/" + previewID
        Dim newBitMap As Bitmap = bmp
        Try
            newBitMap.Save(newPreviewFile, System.Drawing.Imaging.ImageFormat.Jpeg)
        Catch ex As Exception
            newBitMap.Dispose()
            Return NoPreviewID
        End Try
        newBitMap.Dispose()
        AddPreview(previewID)

        Return previewID
    End Function

    ''' <summary>
    ''' Keeps the aspect ratio and fixes the height; for example, 640x480 with max_height 120 gives
    ''' a factor of 0.25 and a 160x120 result. The source is not disposed.
    ''' </summary>
    Public Shared Function SmartScaleImage(ByVal max_height As Integer, ByVal bm_source As Bitmap) As Bitmap
        Dim scaledHeight As Single = max_height

        Dim orig_height As Single = bm_source.Height
        Dim resize_factor As Single = scaledHeight / orig_height

        Dim scaledBitmap As New Bitmap(CType((bm_source.Width * resize_factor), Integer), CType((bm_source.Height * resize_factor), Integer))
        Dim scaledGraphics As Graphics = Graphics.FromImage(scaledBitmap)
        scaledGraphics.DrawImage(bm_source, 0, 0, scaledBitmap.Width + 1, scaledBitmap.Height + 1)
        scaledGraphics.Dispose()

        Return scaledBitmap
    End Function

    ''' <summary>
    ''' Behaves like GeneratePreviewFromBitMap: the bitmap is saved as JPEG under a new ID, disposed
    ''' in every case after the directory check, and reloaded from disk into the cache.
    ''' </summary>
    Public Function AddPreCreatedPreview(ByVal bmap As Bitmap) As String
        Dim previewPath As String = mPreviewPath

        If bmap Is Nothing Then Return NoPreviewID

        '//make sure the preview path exists
        If Not Directory.Exists(previewPath) Then
            Try
                Directory.CreateDirectory(previewPath)
            Catch e As Exception
                Return NoPreviewID
            End Try
        End If

        Dim previewID As String = GenerateUniquePreviewFileName()
        Dim newPreviewFile As String = previewPath + "/" + previewID
        Try
            bmap.Save(newPreviewFile, System.Drawing.Imaging.ImageFormat.Jpeg)
        Catch ex As Exception
            bmap.Dispose()
            Return NoPreviewID
        End Try
        bmap.Dispose()
        AddPreview(previewID)

        Return previewID
    End Function

    ReadOnly Property NoPreviewImage() As Bitmap
        Get
            Return mNoPreviewImage
        End Get
    End Property

    ''' <summary>
    ''' Rounds the reported duration to whole seconds, for example "187.52" becomes 188. Returns 0
    ''' when FFmpeg reports no duration.
    ''' </summary>
    Public Function GetMP3Duration(ByVal mp3file As String) As Integer
        Dim ff_preview As New FFmpegPreviewer(mFFmpegPath)
        Dim ff_props As Dictionary(Of FFmpegPreviewer.FileProps, String) = ff_preview.getFileProperties(mp3file)
        If ff_props(FFmpegPreviewer.FileProps.fp_duration_secs).Length <> 0 Then
            Return Convert.ToInt32(Convert.ToDouble(ff_props(FFmpegPreviewer.FileProps.fp_duration_secs)))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Always returns a width x height bitmap filled with FillColor. Without aspect ratio the
    ''' source is stretched; with it, the source is fitted inside and centered on the axis that has
    ''' spare room.
    ''' </summary>
    Public Shared Function ScaleImage(ByVal height As Integer, ByVal width As Integer, ByVal bm_source As Bitmap, ByVal MaintainAspectRatio As Boolean, ByVal FillColor As System.Drawing.Color) As Bitmap
        '//this code adapted from http://www.codeproject.com/KB/GDI-plus/imgresizoutperfgdiplus.aspx

        Dim scaled_height As Single = CSng(height)
        Dim scaled_width As Single = CSng(width)

        Dim orig_height As Single = bm_source.Height
        Dim orig_width As Single = bm_source.Width
        Dim resize_width_factor As Single = 1.0
        Dim resize_height_factor As Single = 1.0

        Dim center_horizontal As Boolean = False

        If Not MaintainAspectRatio Then
            resize_height_factor = scaled_height / orig_height
            resize_width_factor = scaled_width / orig_width
        Else
            'determine which dimension to maintain 1 to 1
            Dim target_aspect_ratio As Single = scaled_width / scaled_height
            Dim orig_aspect_ratio As Single = orig_width / orig_height
            ' A wider target fits the height; for example, a 160x90 target and a 400x400 source
            ' give a factor of 0.225 and a 90x90 draw. A narrower target fits the width; for
            ' example, an 800x200 source gives 0.2 and 160x40.
            If target_aspect_ratio > orig_aspect_ratio Then
                '//scale on height
                resize_height_factor = scaled_height / orig_height
                resize_width_factor = resize_height_factor
                center_horizontal = True
            Else
                resize_width_factor = scaled_width / orig_width
                resize_height_factor = resize_width_factor
            End If
        End If

        '//create the scaled bitmap
        Dim scaledBitmap As New Bitmap(width, height)
        Dim scaledGraphics As Graphics = Graphics.FromImage(scaledBitmap)
        scaledGraphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear

        '//now create the solid brush to drop in the letterbox margins
        Dim scaledBrush As New SolidBrush(FillColor)
        scaledGraphics.FillRectangle(scaledBrush, 0, 0, width, height)
        scaledBrush.Dispose()
        Dim draw_width As Integer = Convert.ToInt32(Math.Round(bm_source.Width * resize_width_factor, 0))
        Dim draw_height As Integer = Convert.ToInt32(Math.Round(bm_source.Height * resize_height_factor, 0))

        If Not MaintainAspectRatio Then
            scaledGraphics.DrawImage(bm_source, 0, 0, width, height)
        ElseIf center_horizontal Then
            ' Horizontal margin; in the 90x90 example it is (160-90)/2 = 35 pixels.
            Dim ctr As Integer = CType((scaledBitmap.Width - draw_width) / 2, Integer)
            scaledGraphics.DrawImage(bm_source, ctr, 0, draw_width, draw_height)
        Else
            ' Vertical margin; in the 160x40 example it is (90-40)/2 = 25 pixels.
            Dim ctr As Integer = CType((scaledBitmap.Height - draw_height) / 2, Integer)
            scaledGraphics.DrawImage(bm_source, 0, ctr, draw_width, draw_height)
        End If
        scaledGraphics.Dispose()

        Return scaledBitmap
    End Function

    ''' <summary>
    ''' Pairs a cache key with its image; both dictionaries store it, so AssignTempPreview can move
    ''' the image between them without reloading it.
    ''' </summary>
    Private Class PreviewImage
        Public ID As String
        Public Img As Image
    End Class
End Class
