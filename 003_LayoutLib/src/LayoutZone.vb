Imports System.Xml.Serialization

''' <summary>
''' Base of every zone of a layout: its name, position and size in canvas units, colours, zone set
''' class and display order. The zone kinds are listed for XML so that a canvas saves and loads with
''' its zones.
''' </summary>
<XmlInclude(GetType(LZAndroidCamera))>
<XmlInclude(GetType(LZButton))>
<XmlInclude(GetType(LZChangeArea))>
<XmlInclude(GetType(LZCustomClock))>
<XmlInclude(GetType(LZCustomCurrentWeather))>
<XmlInclude(GetType(LZCustomRss))>
<XmlInclude(GetType(LZCustomWeatherForecast))>
<XmlInclude(GetType(LZDecorativeText))>
<XmlInclude(GetType(LZFormattedText))>
<XmlInclude(GetType(LZHtmlWidget))>
<XmlInclude(GetType(LZImage))>
<XmlInclude(GetType(LZImageNew))>
<XmlInclude(GetType(LZImageViewer))>
<XmlInclude(GetType(LZLink))>
<XmlInclude(GetType(LZMP7XXStream))>
<XmlInclude(GetType(LZMultiZone))>
<XmlInclude(GetType(LZRssFeed2))>
<XmlInclude(GetType(LZScrollViewer))>
<XmlInclude(GetType(LZShape))>
<XmlInclude(GetType(LZSharedOverlay))>
<XmlInclude(GetType(LZSlideShowJQ))>
<XmlInclude(GetType(LZTable))>
<XmlInclude(GetType(LZText))>
<XmlInclude(GetType(LZTextScroller))>
<XmlInclude(GetType(LZTextTicker))>
<XmlInclude(GetType(LZTextTickerJQ))>
<XmlInclude(GetType(LZVideoHTML5))>
<XmlInclude(GetType(LZVideoMP700))>
<XmlInclude(GetType(LZVideoOverlay))>
<XmlInclude(GetType(LZWebsite))>
Public MustInherit Class LayoutZone
    Public Name As String = ""
    Public LeftX As Integer = 0
    Public TopY As Integer = 0
    Public Width As Integer = 0
    Public Height As Integer = 0
    Public BackgroundColor As New LayoutColor(Drawing.Color.Transparent)
    Public ForegroundColor As New LayoutColor(Drawing.Color.Black)
    ''' <summary>
    ''' Class attribute of the zone's element; zones sharing it are shown and hidden together.
    ''' </summary>
    Public ZoneSetClass As String = ""
    ''' <summary>
    ''' Order of the zone among its container's children.
    ''' </summary>
    Public DisplayIndex As Integer = 0

    ''' <summary>
    ''' Moves and scales the zone through cc; zones with more measures override this and call it
    ''' first.
    ''' </summary>
    Public Overridable Sub AdjustCoordinates(ByVal cc As CoordConvert)
        LeftX = cc.ConvertX(LeftX)
        TopY = cc.ConvertY(TopY)
        Width = cc.ConvertWidth(Width)
        Height = cc.ConvertHeight(Height)
    End Sub
End Class
