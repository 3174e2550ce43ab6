' Turns designer canvases into images by building a fresh Canvas that holds cloned copies of each
' item's zone border, placed at the item's position, and rendering that copy instead of the live
' designer surface. MakeRenderableCanvas and RecurseDesignerItem produce the flattened copy for
' one canvas, while MakeBitmapSourceAddCanvas builds one from a base canvas plus an optional top
' canvas. The copies are then scaled into a BitmapSource, converted to a System.Drawing.Bitmap, or
' written straight to a PNG file. Every render path calls Measure and Arrange on its canvas first,
' because an element that has not been laid out reports zero ActualWidth and ActualHeight.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Xml
Imports System.Windows.Markup

Public Class RealViewImage

    ''' <summary>
    ''' Pixel size is the canvas's on-screen size times scaleFactor, rounded with Math.Round's
    ''' default to-even rule: an ActualWidth of 800 at 1.5 gives 1200, and a product of 2.5 rounds
    ''' to 2.
    ''' </summary>
    Public Shared Function MakeRealViewImage(myCanvas As Canvas, CF As CanvasFormat, scaleFactor As Double) As System.Drawing.Bitmap
        Dim pixelWidth As Integer = System.Convert.ToInt32(Math.Round(myCanvas.ActualWidth * scaleFactor, 0))
        Dim pixelHeight As Integer = System.Convert.ToInt32(Math.Round(myCanvas.ActualHeight * scaleFactor, 0))
        Return MakeRealViewImage(pixelWidth, pixelHeight, myCanvas, CF)
    End Function


    ''' <summary>
    ''' Renders the flattened canvas to a BitmapSource at the given pixel size, then converts it to
    ''' a GDI+ bitmap.
    ''' </summary>
    Private Shared Function MakeRealViewImage(pixelWidth As Integer, pixelHeight As Integer, myCanvas As Canvas, CF As CanvasFormat) As System.Drawing.Bitmap
        Return BitmapFromSource(MakeBitmapSource(pixelWidth, pixelHeight, myCanvas, CF))
    End Function

    ''' <summary>
    ''' Uses the same pixel-size rule as MakeRealViewImage, taken from the base canvas. Passing
    ''' False for useTopCanvasBackground means the background always comes from baseCF here.
    ''' </summary>
    Public Shared Function MakeRealViewImageAddCanvas(baseCanvas As Canvas, baseCF As CanvasFormat, topCanvas As DesignerCanvas, topCF As CanvasFormat, scaleFactor As Double) As System.Drawing.Bitmap
        Dim pixelWidth As Integer = System.Convert.ToInt32(Math.Round(baseCanvas.ActualWidth * scaleFactor, 0))
        Dim pixelHeight As Integer = System.Convert.ToInt32(Math.Round(baseCanvas.ActualHeight * scaleFactor, 0))
        Return BitmapFromSource(MakeBitmapSourceAddCanvas(pixelWidth, pixelHeight, baseCanvas, baseCF, topCanvas, topCF, False))
    End Function

    ''' <summary>
    ''' Round-trips the WPF image through an in-memory BMP so that System.Drawing can read it.
    ''' </summary>
    Private Shared Function BitmapFromSource(bitmapsource As BitmapSource) As System.Drawing.Bitmap
        Dim bitmap As System.Drawing.Bitmap
        Dim ret As System.Drawing.Bitmap
        Using outStream As New MemoryStream()
            Dim enc As New BmpBitmapEncoder()
            enc.Frames.Add(BitmapFrame.Create(bitmapsource))
            enc.Save(outStream)
            bitmap = New System.Drawing.Bitmap(outStream)

            ' A GDI+ bitmap loaded from a stream depends on that stream for its lifetime. A copy
            ' is therefore made before the MemoryStream is disposed at End Using, and only the
            ' copy is returned.
            ret = New System.Drawing.Bitmap(bitmap)
            bitmap.Dispose()
        End Using
        Return ret
    End Function

    ''' <summary>
    ''' Renders a single item's zone border onto a transparent canvas of the item's scaled size and
    ''' saves it as PNG. It returns False only when creating or writing the file fails, since
    ''' rendering happens outside the Try. Example: a 200 x 100 item at scaleFactor 1.5 becomes a
    ''' 300 x 150 image.
    ''' </summary>
    Public Shared Function ImageFromZone(di As DesignerItem, outputFile As String, Optional scaleFactor As Double = 1.0) As Boolean
        Dim pixelWidth As Integer
        Dim pixelHeight As Integer
        If scaleFactor = 1 Then
            pixelWidth = System.Convert.ToInt32(Math.Round(di.Width, 0))
            pixelHeight = System.Convert.ToInt32(Math.Round(di.Height, 0))
        Else
            pixelWidth = System.Convert.ToInt32(Math.Round(di.Width * scaleFactor, 0))
            pixelHeight = System.Convert.ToInt32(Math.Round(di.Height * scaleFactor, 0))
        End If

        Dim myCanvas As New Canvas()
        myCanvas.Width = pixelWidth
        myCanvas.Height = pixelHeight

        Dim childBorder As Border = Nothing
        Dim zoneBorder = DesignerItem.GetZoneBorder(di)
        If Not IsNothing(zoneBorder) Then
            ' The border is cloned through a XAML save-and-load round trip because a WPF element
            ' can have only one parent, and the original still belongs to the designer item.
            Dim s As String = XamlWriter.Save(zoneBorder)
            childBorder = DirectCast(XamlReader.Load(XmlReader.Create(New StringReader(s))), Border)
            childBorder.Width = di.Width
            childBorder.Height = di.Height
            ' Opacity is forced to 1 here, unlike the canvas renders, which use the item's
            ' ZoneOpacity.
            childBorder.Opacity = 1.0
            If scaleFactor <> 1 Then
                ' The border keeps the item's unscaled size, and a LayoutTransform stretches it to
                ' fill the pixel canvas. A 200 x 100 item at 300 x 150 gets factors of 1.5 and
                ' 1.5.
                childBorder.LayoutTransform = New ScaleTransform(pixelWidth / di.Width, pixelHeight / di.Height)
            End If
            Canvas.SetLeft(childBorder, 0)
            Canvas.SetTop(childBorder, 0)
            myCanvas.Children.Add(childBorder)
        End If

        Dim mySize As Size = New Size(pixelWidth, pixelHeight)
        myCanvas.Measure(mySize)
        myCanvas.Arrange(New Rect(mySize))

        myCanvas.Background = New SolidColorBrush(Colors.Transparent)

        Dim surface As Canvas = myCanvas
        Dim bm As New RenderTargetBitmap(pixelWidth, pixelHeight, 96, 96, PixelFormats.Pbgra32)
        bm.Render(surface)

        Try
            Using fs = New FileStream(outputFile, FileMode.Create)
                Dim encoder As New PngBitmapEncoder()
                encoder.Frames.Add(BitmapFrame.Create(bm))
                encoder.Save(fs)
            End Using
        Catch ex As Exception
            'Ignore intentionally
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Saves a live canvas to PNG at its explicit Width and Height, one pixel per unit at 96 DPI.
    ''' </summary>
    Public Sub ExportToPng(path As Uri, surface As Canvas)
        'Add output of screen
        If Not path Is Nothing Then
            'Save current canvas transform
            Dim transform As Transform = surface.LayoutTransform
            'reset current transform (in case it is scaled or rotated)
            surface.LayoutTransform = Nothing
            ' The Finally restores the saved LayoutTransform even if layout, rendering or writing
            ' throws, so the surface's zoom or rotation comes back either way.
            Try
            'Get the size of canvas
            Dim size As New Size(surface.Width, surface.Height)
            'Measure and arrange the surface
            'VERY IMPORTANT
            surface.Measure(size)
            surface.Arrange(New Rect(size))
            'Create a render bitmap and push the surface to it
            Dim renderBitmap = New RenderTargetBitmap(CType(size.Width, Integer), CType(size.Height, Integer), 96.0, 96.0, PixelFormats.Pbgra32)
            renderBitmap.Render(surface)
            'Create a file stream for saving image
            Using outStream = New FileStream(path.LocalPath, FileMode.Create)
                Dim encoder = New PngBitmapEncoder()
                'push the rendered bitmap to it
                encoder.Frames.Add(BitmapFrame.Create(renderBitmap))
                'save the image into the filestream
                encoder.Save(outStream)
            End Using
            Finally
            'Restore previously saved layout
            surface.LayoutTransform = transform
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the flattened copy unrendered, built by the same rules the image exports use.
    ''' </summary>
    Public Shared Function MakePrintableCanvas(myCanvas As Canvas, CF As CanvasFormat) As Canvas
        Return MakeRenderableCanvas(myCanvas, CF)
    End Function

    ''' <summary>
    ''' Adds clones of a designer item's zone border to mainCanvas; for an item with a child canvas,
    ''' it also adds those of its descendants. Offsets accumulate down the tree: a child at Left 20
    ''' inside a parent at Left 100 and offset 0 lands at 120, and the child's own children are
    ''' offset by 120.
    ''' </summary>
    Public Shared Sub RecurseDesignerItem(ByRef mainCanvas As Canvas, di As DesignerItem, offsetX As Double, offsetY As Double)
        Dim childCanvas = di.GetChildCanvas(True)
        If Not IsNothing(childCanvas) Then

            Dim childBorder As Border = Nothing
            Dim zoneBorder = DesignerItem.GetZoneBorder(di)
            If Not IsNothing(zoneBorder) Then
                Dim s As String = XamlWriter.Save(zoneBorder)
                childBorder = DirectCast(XamlReader.Load(XmlReader.Create(New StringReader(s))), Border)
                childBorder.Width = di.Width
                childBorder.Height = di.Height
                childBorder.Opacity = di.ZoneOpacity
                Canvas.SetLeft(childBorder, Canvas.GetLeft(di) + offsetX)
                Canvas.SetTop(childBorder, Canvas.GetTop(di) + offsetY)
                mainCanvas.Children.Add(childBorder)
            End If

            ' Children are visited in ascending ZIndex order, so within this parent higher-ZIndex
            ' items are added later and draw on top. Items whose IsGroup is true are skipped, as
            ' at the top level.
            For Each canvaschilditem As DesignerItem In (From item In childCanvas.Children.Cast(Of Object)() Where TypeOf item Is DesignerItem AndAlso item.IsGroup = False Order By Panel.GetZIndex(TryCast(item, DesignerItem)) Select TryCast(item, DesignerItem)).ToList()
                RecurseDesignerItem(mainCanvas, canvaschilditem, Canvas.GetLeft(di) + offsetX, Canvas.GetTop(di) + offsetY)
            Next

            ' The child canvas obtained with GetChildCanvas(True) is passed back to the item
            ' through SetChildCanvas once its children have been read.
            di.SetChildCanvas(childCanvas)
        Else

            ' An item without a child canvas contributes only its own zone border.
            Dim childBorder As Border = Nothing
            Dim zoneBorder = DesignerItem.GetZoneBorder(di)
            If Not IsNothing(zoneBorder) Then
                Dim s As String = XamlWriter.Save(zoneBorder)
                childBorder = DirectCast(XamlReader.Load(XmlReader.Create(New StringReader(s))), Border)
                childBorder.Width = di.Width
                childBorder.Height = di.Height
                childBorder.Opacity = di.ZoneOpacity
                Canvas.SetLeft(childBorder, Canvas.GetLeft(di) + offsetX)
                Canvas.SetTop(childBorder, Canvas.GetTop(di) + offsetY)
                mainCanvas.Children.Add(childBorder)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The copy is sized from CanvasFormat rather than from the designer canvas, with width and
    ''' height swapped in portrait mode: a 1920 x 1080 format becomes 1080 x 1920. It keeps the
    ''' designer canvas's background brush and walks top-level non-group items in ZIndex order.
    ''' </summary>
    Private Shared Function MakeRenderableCanvas(myCanvas As DesignerCanvas, CF As CanvasFormat) As Canvas
        Dim sortedDesignerItems = From item In myCanvas.Children.Cast(Of Object)() Where TypeOf item Is DesignerItem AndAlso item.IsGroup = False Order By Panel.GetZIndex(TryCast(item, DesignerItem)) Select TryCast(item, DesignerItem)

        Dim newCanvas As New Canvas()
        If CF.PortraitMode Then
            newCanvas.Width = CF.CanvasHeight
            newCanvas.Height = CF.CanvasWidth
        Else
            newCanvas.Width = CF.CanvasWidth
            newCanvas.Height = CF.CanvasHeight
        End If

        newCanvas.Background = myCanvas.Background

        For Each di As DesignerItem In sortedDesignerItems.ToList()
            RecurseDesignerItem(newCanvas, di, 0, 0)

        Next

        Return newCanvas
    End Function

    ''' <summary>
    ''' Lays the flattened copy out at the pixel size and paints it with a VisualBrush into a
    ''' rectangle of its own ActualWidth and ActualHeight. It then scales that drawing to the pixel
    ''' size. Example: a 1920 x 1080 copy rendered at 960 x 540 gets a ScaleTransform of 0.5 in both
    ''' directions.
    ''' </summary>
    Public Shared Function MakeBitmapSource(pixelWidth As Integer, pixelHeight As Integer, myCanvas As DesignerCanvas, CF As CanvasFormat) As BitmapSource
        Dim newCanvas As Canvas = MakeRenderableCanvas(myCanvas, CF)

        Dim mySize As Size = New Size(pixelWidth, pixelHeight)
        newCanvas.Measure(mySize)
        newCanvas.Arrange(New Rect(mySize))

        Dim renderTargetBitmap As New RenderTargetBitmap(pixelWidth, pixelHeight, _
            96, 96, PixelFormats.[Default])

        Dim drawingVisual As New DrawingVisual()
        Using context As DrawingContext = drawingVisual.RenderOpen()

            Dim visualBrush As New VisualBrush(newCanvas)
            context.DrawRectangle(visualBrush, Nothing, New Rect(New Point(), New Size(newCanvas.ActualWidth, newCanvas.ActualHeight)))
        End Using

        drawingVisual.Transform = New ScaleTransform(pixelWidth / newCanvas.ActualWidth, pixelHeight / newCanvas.ActualHeight)
        renderTargetBitmap.Render(drawingVisual)

        Return renderTargetBitmap
    End Function

    ''' <summary>
    ''' Builds its copy without recursion: only the top-level items of the base canvas, then of
    ''' topCanvas, contribute zone borders. Unlike MakeRenderableCanvas, it does not filter out
    ''' group items. The result is rendered with the same VisualBrush-and-scale steps as
    ''' MakeBitmapSource.
    ''' </summary>
    Public Shared Function MakeBitmapSourceAddCanvas(pixelWidth As Integer, pixelHeight As Integer, myCanvas As DesignerCanvas, CF As CanvasFormat, topCanvas As DesignerCanvas, topCF As CanvasFormat, useTopCanvasBackground As Boolean) As BitmapSource

        Dim sortedDesignerItems = From item In myCanvas.Children.Cast(Of Object)() Where TypeOf item Is DesignerItem Order By Panel.GetZIndex(TryCast(item, DesignerItem)) Select TryCast(item, DesignerItem)

        Dim newCanvas As New Canvas()
        If CF.PortraitMode Then
            newCanvas.Width = CF.CanvasHeight
            newCanvas.Height = CF.CanvasWidth
        Else
            newCanvas.Width = CF.CanvasWidth
            newCanvas.Height = CF.CanvasHeight
        End If

        ' topCF supplies the background only when useTopCanvasBackground is True and topCF has an
        ' image or a non-transparent color. Otherwise the base image is used, and failing that the
        ' base color. Within the chosen format, an image wins over a color.
        If useTopCanvasBackground AndAlso (topCF.CanvasBackgroundImage <> String.Empty OrElse topCF.CanvasBackgroundColor <> Colors.Transparent) Then
            With topCF
                If .CanvasBackgroundImage <> String.Empty Then
                    Dim IB As New ImageBrush
                    ' If loading the image or reading its size throws, the exception is swallowed
                    ' and the canvas keeps no background.
                    Try
                        IB.ImageSource = DesignerCanvas.CachedImageSource(.CanvasBackgroundImage)
                        IB.TileMode = .BackgroundTileMode
                        ' In tile mode the viewport is absolute. Each tile therefore takes either
                        ' TileModeImageSize or the image's own pixel size, rather than a fraction
                        ' of the canvas.
                        If .BackgroundTileMode = System.Windows.Media.TileMode.Tile Then
                            IB.ViewportUnits = BrushMappingMode.Absolute
                            If .TileModeScaleImage Then
                                IB.Viewport = New System.Windows.Rect(0, 0, .TileModeImageSize.Width, .TileModeImageSize.Height)
                            Else
                                Dim bitmapImage As System.Windows.Media.Imaging.BitmapImage = CType(IB.ImageSource, System.Windows.Media.Imaging.BitmapImage)
                                IB.Viewport = New System.Windows.Rect(0, 0, bitmapImage.PixelWidth, bitmapImage.PixelHeight)
                            End If
                        End If
                        newCanvas.Background = IB
                    Catch ex As Exception
                    End Try
                Else
                    newCanvas.Background = New SolidColorBrush(.CanvasBackgroundColor)
                End If
            End With
        ElseIf CF.CanvasBackgroundImage <> String.Empty Then
            Dim IB As New ImageBrush
            Try
                IB.ImageSource = DesignerCanvas.CachedImageSource(CF.CanvasBackgroundImage)
                IB.TileMode = CF.BackgroundTileMode
                If CF.BackgroundTileMode = System.Windows.Media.TileMode.Tile Then
                    IB.ViewportUnits = BrushMappingMode.Absolute
                    If CF.TileModeScaleImage Then
                        IB.Viewport = New System.Windows.Rect(0, 0, CF.TileModeImageSize.Width, CF.TileModeImageSize.Height)
                    Else
                        Dim bitmapImage As System.Windows.Media.Imaging.BitmapImage = CType(IB.ImageSource, System.Windows.Media.Imaging.BitmapImage)
                        IB.Viewport = New System.Windows.Rect(0, 0, bitmapImage.PixelWidth, bitmapImage.PixelHeight)
                    End If

                End If
                newCanvas.Background = IB
            Catch ex As Exception
            End Try
        Else
            newCanvas.Background = New SolidColorBrush(CF.CanvasBackgroundColor)
        End If


        For Each di As DesignerItem In sortedDesignerItems.ToList()

            Dim childBorder As Border = Nothing
            Dim zoneBorder = DesignerItem.GetZoneBorder(di)
            If Not IsNothing(zoneBorder) Then
                Dim s As String = XamlWriter.Save(zoneBorder)
                childBorder = DirectCast(XamlReader.Load(XmlReader.Create(New StringReader(s))), Border)
                childBorder.Width = di.Width
                childBorder.Height = di.Height
                childBorder.Opacity = di.ZoneOpacity
                Canvas.SetLeft(childBorder, Canvas.GetLeft(di))
                Canvas.SetTop(childBorder, Canvas.GetTop(di))
                newCanvas.Children.Add(childBorder)
            End If

        Next

        ' Top-canvas items are added after all base items, so they draw above them regardless of
        ' ZIndex.
        If Not IsNothing(topCanvas) Then
            Dim sortedDesignerItems2 = From item In topCanvas.Children.Cast(Of Object)() Where TypeOf item Is DesignerItem Order By Panel.GetZIndex(TryCast(item, DesignerItem)) Select TryCast(item, DesignerItem)
            For Each di As DesignerItem In sortedDesignerItems2.ToList()
                Dim childBorder As Border = Nothing
                Dim zoneBorder = DesignerItem.GetZoneBorder(di)
                If Not IsNothing(zoneBorder) Then
                    Dim s As String = XamlWriter.Save(zoneBorder)
                    childBorder = DirectCast(XamlReader.Load(XmlReader.Create(New StringReader(s))), Border)
                    childBorder.Width = di.Width
                    childBorder.Height = di.Height
                    childBorder.Opacity = di.ZoneOpacity
                    Canvas.SetLeft(childBorder, Canvas.GetLeft(di))
                    Canvas.SetTop(childBorder, Canvas.GetTop(di))
                    newCanvas.Children.Add(childBorder)
                End If
            Next
        End If

        Dim mySize As Size = New Size(pixelWidth, pixelHeight)
        newCanvas.Measure(mySize)
        newCanvas.Arrange(New Rect(mySize))

        Dim renderTargetBitmap As New RenderTargetBitmap(pixelWidth, pixelHeight, _
            96, 96, PixelFormats.[Default])

        Dim drawingVisual As New DrawingVisual()
        Using context As DrawingContext = drawingVisual.RenderOpen()

            Dim visualBrush As New VisualBrush(newCanvas)
            context.DrawRectangle(visualBrush, Nothing, New Rect(New Point(), New Size(newCanvas.ActualWidth, newCanvas.ActualHeight)))
        End Using

        drawingVisual.Transform = New ScaleTransform(pixelWidth / newCanvas.ActualWidth, pixelHeight / newCanvas.ActualHeight)
        renderTargetBitmap.Render(drawingVisual)

        Return renderTargetBitmap
    End Function

    ''' <summary>
    ''' Builds the flattened copy and renders it directly at 96 DPI without a scale transform. As a
    ''' result, scaleFactor sets the bitmap size from the designer canvas's ActualWidth and
    ''' ActualHeight, but not the size at which items are drawn. Returns False only if the file
    ''' cannot be created or written.
    ''' </summary>
    Public Shared Function CreatePNG(myCanvas As Canvas, CF As CanvasFormat, scaleFactor As Double, outputfile As String) As Boolean
        Dim pixelWidth As Integer = System.Convert.ToInt32(Math.Round(myCanvas.ActualWidth * scaleFactor, 0))
        Dim pixelHeight As Integer = System.Convert.ToInt32(Math.Round(myCanvas.ActualHeight * scaleFactor, 0))

        Dim newCanvas As Canvas = MakeRenderableCanvas(myCanvas, CF)

        Dim mySize As Size = New Size(pixelWidth, pixelHeight)
        newCanvas.Measure(mySize)
        newCanvas.Arrange(New Rect(mySize))

        Dim surface As Canvas = newCanvas
        Dim bm As New RenderTargetBitmap(pixelWidth, pixelHeight, 96, 96, PixelFormats.Pbgra32)
        bm.Render(surface)

        Try
            Using fs = New FileStream(outputfile, FileMode.Create)
                Dim encoder As New PngBitmapEncoder()
                encoder.Frames.Add(BitmapFrame.Create(bm))
                encoder.Save(fs)
            End Using
        Catch ex As Exception
            'Ignore intentionally
            Return False
        End Try

        Return True
    End Function

End Class
