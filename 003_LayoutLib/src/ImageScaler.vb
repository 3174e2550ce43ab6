' Shared helpers that load an image file or take a Bitmap, redraw it at a new pixel size with
' GDI+, and then save the result to a file or return it. The file-based methods return True on
' success and False if any step throws. After the Try block they dispose whatever image and
' Graphics objects they created, whether or not the work succeeded. Two methods keep the source's
' container format through RawFormat; the others pick PNG, GIF or JPEG, or always write JPEG. The
' ComputeMaintainAspectRatioSize overloads only work out sizes: the path overload loads the file
' to read its dimensions and hands them to the integer overload, which uses the same fit/fill
' ratio rule as ScaleImageMaintainFormatAndAspectRatio.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Public Class ImageScaler

    Private Const pixelFormat32bppCMYK As Integer = 8207

    ''' <summary>
    ''' Stretches the image to exactly Width x Height without keeping its aspect ratio and saves it
    ''' in the source's file format.
    ''' </summary>
    Public Shared Function ScaleImageMaintainFormat(ByVal OriginalImagePath As String, _
                            ByVal NewImagePath As String, _
                            ByVal Width As Integer, _
                            ByVal Height As Integer) As Boolean

        Dim newSize As System.Drawing.Size

        newSize = New System.Drawing.Size(Width, Height)
        ' The result starts as True and only the Catch turns it False.
        ScaleImageMaintainFormat = True


        Dim oldimage As System.Drawing.Image = Nothing
        Dim newimage As System.Drawing.Bitmap = Nothing
        Dim g As System.Drawing.Graphics = Nothing

        Try

            oldimage = System.Drawing.Image.FromFile(OriginalImagePath)

            Dim format As System.Drawing.Imaging.PixelFormat = oldimage.PixelFormat
            ' GDI+ cannot create a Graphics object on a bitmap with an indexed pixel format, so
            ' palette formats are replaced with 24bpp RGB. The test uses the enum name, so every
            ' format whose name contains "Indexed" matches.
            If format.ToString().Contains("Indexed") Then
                format = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            End If
            ' A source format equal to this constant is redrawn into 32bpp RGB; any other format
            ' is passed to the Bitmap constructor unchanged.
            If format = pixelFormat32bppCMYK Then
                format = System.Drawing.Imaging.PixelFormat.Format32bppRgb
            End If
            newimage = New Bitmap(newSize.Width, newSize.Height, format)


            'Create the new graphic Instance
            g = System.Drawing.Graphics.FromImage(newimage)
            ' Together with the two settings below, this favors quality over speed for the single
            ' DrawImage call.
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality

            ' set wrap mode to fix the edge artifact issue
            Dim ia As New ImageAttributes()
            ' TileFlipXY makes the resampler mirror source pixels past the edges instead of
            ' blending them with empty pixels, which would otherwise show as a faint border.
            ia.SetWrapMode(WrapMode.TileFlipXY)

            ' Draw this new image to the size of the bitmap instance
            g.DrawImage(oldimage, New Rectangle(New Point(0, 0), newSize), _
                0, 0, oldimage.Width, oldimage.Height, GraphicsUnit.Pixel, ia)

            ' Save this new image (in the original format)
            newimage.Save(NewImagePath, oldimage.RawFormat)

        Catch ex As Exception
            ' The exception is swallowed, so callers learn only that something failed, not what
            ' failed.
            ScaleImageMaintainFormat = False

        End Try

        ' Cleanup runs after the Try so it happens on both success and failure. Each object is
        ' checked first, because a throw can leave the later ones as Nothing.
        If Not IsNothing(newimage) Then
            newimage.Dispose()
        End If
        If Not IsNothing(g) Then
            g.Dispose()
        End If
        If Not IsNothing(oldimage) Then
            oldimage.Dispose()
        End If
    End Function

    ''' <summary>
    ''' Uses default Graphics quality settings and a default-format bitmap.
    ''' </summary>
    Public Shared Function ScaleImage(ByVal sourceFile As String, ByVal destFile As String, ByVal newWidth As Integer, ByVal newHeight As Integer) As Boolean
        ' returns false if anything goes wrong 
        ' does NOT maintain ratio    

        ScaleImage = True

        Dim OrgImage As System.Drawing.Image = Nothing
        Dim newimage As System.Drawing.Bitmap = Nothing
        Dim g As System.Drawing.Graphics = Nothing
        Try
            OrgImage = System.Drawing.Image.FromFile(sourceFile)

            newimage = New System.Drawing.Bitmap(newWidth, newHeight)
            g = System.Drawing.Graphics.FromImage(newimage)
            ' Drawing one pixel past the right and bottom edges makes the scaled image cover the
            ' destination's last column and row, which default interpolation can leave partly
            ' blank.
            g.DrawImage(OrgImage, 0, 0, newimage.Width + 1, newimage.Height + 1)


            ' The encoder is chosen from the source file's extension, not from destFile's. ".png"
            ' or ".gif" in any letter case keep that format; anything else, including no
            ' extension, is written as JPEG.
            Dim ext As String = System.IO.Path.GetExtension(sourceFile)
            If String.Compare(ext, ".png", True) = 0 Then
                newimage.Save(destFile, System.Drawing.Imaging.ImageFormat.Png)
            ElseIf String.Compare(ext, ".gif", True) = 0 Then
                newimage.Save(destFile, System.Drawing.Imaging.ImageFormat.Gif)
            Else
                newimage.Save(destFile, System.Drawing.Imaging.ImageFormat.Jpeg)
            End If

        Catch ex As Exception
            ScaleImage = False

        End Try

        If Not IsNothing(OrgImage) Then
            OrgImage.Dispose()
        End If
        If Not IsNothing(g) Then
            g.Dispose()
        End If
        If Not IsNothing(newimage) Then
            newimage.Dispose()
        End If
    End Function

    ' scale image by factor
    Public Shared Function ScaleImageByFactor(ByVal sourceFile As String, ByVal destFile As String, ByVal widthFactor As Single, ByVal heightFactor As Single) As Boolean
        ' returns false if anything goes wrong 
        ' does NOT maintain ratio    

        Dim W As Integer
        Dim H As Integer

        ScaleImageByFactor = True

        Dim orgImage As System.Drawing.Image = Nothing
        Dim g As System.Drawing.Graphics = Nothing
        Dim newimage As System.Drawing.Bitmap = Nothing
        Try
            orgImage = System.Drawing.Image.FromFile(sourceFile)

            ' Example: a 641x480 source with both factors 0.5 gives 320.5 and 240. Math.Round
            ' rounds halves to the even value, so W = 320 and H = 240. A factor that yields 0 or a
            ' negative size makes the Bitmap constructor throw, and the method returns False.
            W = Math.Round(Convert.ToSingle(orgImage.Width) * widthFactor, 0)
            H = Math.Round(Convert.ToSingle(orgImage.Height) * heightFactor, 0)

            newimage = New System.Drawing.Bitmap(W, H)
            g = System.Drawing.Graphics.FromImage(newimage)
            g.DrawImage(orgImage, 0, 0, newimage.Width + 1, newimage.Height + 1)


            ' The output is always JPEG, whatever the source or destFile extension.
            newimage.Save(destFile, System.Drawing.Imaging.ImageFormat.Jpeg)


        Catch ex As Exception
            ScaleImageByFactor = False

        End Try

        If Not IsNothing(orgImage) Then
            orgImage.Dispose()
        End If

        If Not IsNothing(g) Then
            g.Dispose()
        End If
        If Not IsNothing(newimage) Then
            newimage.Dispose()
        End If
    End Function

    ' scale image by factor
    Public Shared Function ScaleImageByFactor(ByVal scale_factor As Single, ByVal bm_source As Bitmap) As Bitmap

        ' CInt rounds to the nearest integer, with halves going to even; for example, 150x100 at
        ' 1.5 gives 225x150. There is no Try here, so errors such as a zero size propagate. The
        ' caller owns the returned bitmap, and bm_source is left untouched.
        Dim bm_dest As New Bitmap(CInt(bm_source.Width * scale_factor), CInt(bm_source.Height * scale_factor))
        Dim g As Graphics = Graphics.FromImage(bm_dest)
        g.DrawImage(bm_source, 0, 0, bm_dest.Width + 1, bm_dest.Height + 1)
        g.Dispose()

        Return bm_dest

    End Function

    Public Shared Function ResizeImage(ByVal newWidth As Integer, ByVal newHeight As Integer, ByVal bm_source As Bitmap) As Bitmap
        ' does NOT maintain ratio    

        If newWidth <= 0 Then
            ' Clamping to 1 keeps the Bitmap constructor from throwing on zero or negative sizes.
            newWidth = 1
        End If
        If newHeight <= 0 Then
            newHeight = 1
        End If

        Dim bm_dest As New Bitmap(newWidth, newHeight)
        Dim g As Graphics = Graphics.FromImage(bm_dest)
        g.DrawImage(bm_source, 0, 0, bm_dest.Width + 1, bm_dest.Height + 1)
        g.Dispose()

        Return bm_dest

    End Function


    ''' <summary>
    ''' Scales the image to fit inside (Fill False) or to cover (Fill True) NewWidth x NewHeight
    ''' while keeping its aspect ratio. The saved image has the scaled size, not the container size,
    ''' so nothing is cropped or padded.
    ''' </summary>
    Public Shared Function ScaleImageMaintainFormatAndAspectRatio(ByVal OriginalImagePath As String, _
                            ByVal NewImagePath As String, _
                            ByVal NewWidth As Integer, _
                            ByVal NewHeight As Integer, _
                            ByVal Fill As Boolean) As Boolean


        Dim Ratio As Double
        Dim scaledWidth As Double
        Dim scaledHeight As Double
        Dim oldWidth As Double
        Dim oldHeight As Double
        Dim WidthRatio As Double
        Dim HeightRatio As Double
        Dim startx As Double
        Dim starty As Double
        ScaleImageMaintainFormatAndAspectRatio = True


        Dim oldimage As System.Drawing.Image = Nothing
        Dim newimage As System.Drawing.Bitmap = Nothing
        Dim g As System.Drawing.Graphics = Nothing

        Try

            oldimage = System.Drawing.Image.FromFile(OriginalImagePath)

            Dim format As System.Drawing.Imaging.PixelFormat = oldimage.PixelFormat
            If format.ToString().Contains("Indexed") Then
                format = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            End If


            Dim fillContainer As Boolean = Fill
            oldWidth = oldimage.Width
            oldHeight = oldimage.Height
            Dim ResultSize As Drawing.Size

            Ratio = 0.0

            WidthRatio = 0.0
            HeightRatio = 0.0
            ' VB's / operator divides as Double, so these ratios keep their fractions.
            WidthRatio = NewWidth / oldWidth
            HeightRatio = NewHeight / oldHeight
            If fillContainer = False Then
                ' Example: fitting 800x600 into 400x400 gives WidthRatio 0.5 and HeightRatio
                ' 0.667; fit takes 0.5 and yields 400x300.
                Ratio = Math.Min(HeightRatio, WidthRatio)

            Else
                ' With the same input, fill takes 0.667 and yields 533x400, so one side overshoots
                ' the container.
                Ratio = Math.Max(HeightRatio, WidthRatio)

                ' calc x and y so that scaled image "bleeds" off the edges
                ' and keep image positioned in the center of space
                startx = (NewHeight - (oldHeight * Ratio)) / 2
                starty = (NewWidth - (oldWidth * Ratio)) / 2

            End If
            scaledWidth = Math.Round(oldWidth * Ratio)
            scaledHeight = Math.Round(oldHeight * Ratio)


            ResultSize = New Drawing.Size(scaledWidth, scaledHeight)
            ' The source's pixel format is kept, except that indexed formats became 24bpp RGB
            ' above.
            newimage = New Bitmap(ResultSize.Width, ResultSize.Height, format)


            'Create the new graphic Instance
            g = System.Drawing.Graphics.FromImage(newimage)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality

            ' set wrap mode to fix the edge artifact issue
            Dim ia As New ImageAttributes()
            ia.SetWrapMode(WrapMode.TileFlipXY)

            ' Draw this new image to the size of the bitmap instance
            g.DrawImage(oldimage, New Rectangle(New Point(0, 0), ResultSize), _
                0, 0, oldimage.Width, oldimage.Height, GraphicsUnit.Pixel, ia)

            ' Save this new image (in the original format)
            newimage.Save(NewImagePath, oldimage.RawFormat)

        Catch ex As Exception
            ScaleImageMaintainFormatAndAspectRatio = False

        End Try
        If Not IsNothing(newimage) Then
            newimage.Dispose()
        End If

        If Not IsNothing(g) Then
            g.Dispose()
        End If

        If Not IsNothing(oldimage) Then
            oldimage.Dispose()
        End If
    End Function

    Public Shared Function ComputeMaintainAspectRatioSize(ByVal originalImagePath As String, _
                            ByVal containerWidth As Integer, _
                            ByVal containerHeight As Integer, _
                            ByVal needToFill As Boolean) As LayoutSize

        Dim oldimage As System.Drawing.Image = Nothing

        Try
            oldimage = System.Drawing.Image.FromFile(originalImagePath)
        Catch
            ' A missing or unreadable file yields a 0x0 size instead of an exception.
            Return New LayoutSize(0, 0)

        End Try

        ' The image is loaded only to read its pixel dimensions.
        Dim resultSize As LayoutSize = ComputeMaintainAspectRatioSize(oldimage.Width, oldimage.Height, _
                containerWidth, containerHeight, needToFill)
        oldimage.Dispose()

        Return resultSize

    End Function


    Public Shared Function ComputeMaintainAspectRatioSize(ByVal originalImageWidth As Integer, _
                        ByVal originalImageHeight As Integer, _
                        ByVal containerWidth As Integer, _
                        ByVal containerHeight As Integer, _
                        ByVal needToFill As Boolean) As LayoutSize

        Dim oldWidth As Integer = originalImageWidth
        Dim oldHeight As Integer = originalImageHeight
        Dim fillContainer As Boolean = needToFill
        Dim Ratio As Double = 0
        Dim WidthRatio As Double = 0
        Dim HeightRatio As Double = 0
        ' A zero or negative source dimension leaves that ratio at 0 instead of dividing by zero.
        ' In fit mode, Min then gives 0x0. In fill mode, the other ratio is used, but the zero
        ' side still scales to 0.
        If oldWidth > 0 Then
            WidthRatio = containerWidth / oldWidth
        End If
        If oldHeight > 0 Then
            HeightRatio = containerHeight / oldHeight
        End If

        If fillContainer = False Then
            Ratio = Math.Min(HeightRatio, WidthRatio)
        Else
            Ratio = Math.Max(HeightRatio, WidthRatio)
        End If
        ' Math.Round returns a Double that is converted to Integer implicitly; halves round to
        ' even.
        Dim newWidth As Integer = Math.Round(oldWidth * Ratio)
        Dim newHeight As Integer = Math.Round(oldHeight * Ratio)

        Return New LayoutSize(newWidth, newHeight)

    End Function


End Class 'ImageScaler
