''' <summary>
''' Format of the designer canvas: its landscape size (PortraitMode turns it), background and grid.
''' </summary>
Public Class CanvasFormat
    Public Property PortraitMode As Boolean = False
    Public Property CanvasWidth As Integer = 1280
    Public Property CanvasHeight As Integer = 720
    Public Property CanvasBackgroundImage As String = ""
    Public Property CanvasBackgroundColor As Color = Colors.Transparent
    Public Property BackgroundTileMode As TileMode = TileMode.None
    Public Property TileModeScaleImage As Boolean = False
    Public Property TileModeImageSize As Size = New Size(100, 100)
    Public Property SnapToGrid As Boolean = False
    Public Property GridWidth As Integer = 10
    Public Property GridHeight As Integer = 10

    ''' <summary>
    ''' The format of a layout. A portrait layout holds its portrait size, so it is turned back here.
    ''' </summary>
    Public Shared Function FromLayoutCanvas(ByVal lc As LayoutLib.LayoutCanvas) As CanvasFormat
        Dim cf As New CanvasFormat
        cf.PortraitMode = lc.PortraitMode
        If lc.PortraitMode Then
            cf.CanvasWidth = lc.CanvasHeight
            cf.CanvasHeight = lc.CanvasWidth
        Else
            cf.CanvasWidth = lc.CanvasWidth
            cf.CanvasHeight = lc.CanvasHeight
        End If
        cf.CanvasBackgroundImage = lc.BackgroundImage.FileName
        Dim c As System.Drawing.Color = lc.BackgroundColor.LColor
        cf.CanvasBackgroundColor = Color.FromArgb(c.A, c.R, c.G, c.B)
        If lc.BackgroundTileMode Then
            cf.BackgroundTileMode = TileMode.Tile
        End If
        cf.TileModeScaleImage = lc.BackgroundTileScale
        cf.TileModeImageSize = New Size(lc.BackgroundTileSize.Width, lc.BackgroundTileSize.Height)
        Return cf
    End Function
End Class
