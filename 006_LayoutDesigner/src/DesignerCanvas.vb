''' <summary>
''' The canvas the layout's zones are designed on. Its children are DesignerItems; clicking the
''' empty canvas clears the selection.
''' </summary>
Public Class DesignerCanvas
    Inherits Canvas

    Private Shared mImageCache As New Dictionary(Of String, ImageSource)

    Public Property CF As New CanvasFormat
    Public Property CUserSettings As New LayoutDesignerSettings
    Public ReadOnly Property SelectionService As New SelectionService

    ''' <summary>
    ''' The image of a file, read once and kept, so the file is not held open.
    ''' </summary>
    Public Shared Function CachedImageSource(ByVal path As String) As ImageSource
        If Not mImageCache.ContainsKey(path) Then
            Dim bi As New Imaging.BitmapImage
            bi.BeginInit()
            bi.CacheOption = Imaging.BitmapCacheOption.OnLoad
            bi.UriSource = New Uri(path)
            bi.EndInit()
            mImageCache(path) = bi
        End If
        Return mImageCache(path)
    End Function

    ''' <summary>
    ''' Sizes the canvas to format (turned in portrait mode) and paints its background: the image
    ''' when it can be read, else the colour.
    ''' </summary>
    Public Sub ApplyFormat(ByVal format As CanvasFormat)
        CF = format
        If CF.PortraitMode Then
            Width = CF.CanvasHeight
            Height = CF.CanvasWidth
        Else
            Width = CF.CanvasWidth
            Height = CF.CanvasHeight
        End If

        Background = New SolidColorBrush(CF.CanvasBackgroundColor)
        If CF.CanvasBackgroundImage <> String.Empty Then
            Try
                Dim IB As New ImageBrush(CachedImageSource(CF.CanvasBackgroundImage))
                IB.TileMode = CF.BackgroundTileMode
                If CF.BackgroundTileMode = TileMode.Tile Then
                    IB.ViewportUnits = BrushMappingMode.Absolute
                    IB.Viewport = New Rect(0, 0, CF.TileModeImageSize.Width, CF.TileModeImageSize.Height)
                End If
                Background = IB
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub HideZoneInfoGrid(ByVal item As DesignerItem)
        If Not IsNothing(item.AssignedInfoGrid) Then
            item.AssignedInfoGrid.Visibility = Visibility.Collapsed
        End If
    End Sub

    Public Sub ShowZoneInfoGrid(ByVal item As DesignerItem)
        If Not IsNothing(item.AssignedInfoGrid) Then
            item.AssignedInfoGrid.Visibility = Visibility.Visible
        End If
    End Sub

    Protected Overrides Sub OnMouseLeftButtonDown(ByVal e As MouseButtonEventArgs)
        MyBase.OnMouseLeftButtonDown(e)
        If e.Source Is Me Then
            SelectionService.ClearSelection()
            Focus()
        End If
    End Sub
End Class
