''' <summary>
''' Makes DesignerItems: for a zone of the layout, for a new zone of a LayoutLib kind, or for a
''' read-only widget made from a custom zone.
''' </summary>
Public Class DesignerItemFactory

    ''' <summary>
    ''' typeName is a LayoutLib zone class name (one of ZoneKinds) or a ReadOnly_ widget name.
    ''' </summary>
    Public Shared Function CreateNewDesignerItem(ByVal typeName As String) As DesignerItem
        Select Case typeName
            Case "ReadOnly_Custom_Zone"
                Return New DesignerItem(typeName, New ZDReadOnlyCustomZone)
            Case "ReadOnly_CustomCurrentWeather_Zone", "ReadOnly_CustomWeatherForecast_Zone"
                Return New DesignerItem(typeName, New ZDReadOnlyCustomWeather)
            Case "ReadOnly_CustomRss_Zone"
                Return New DesignerItem(typeName, New ZDReadOnlyCustomRss)
            Case "ReadOnly_CustomClock_Zone"
                Return New DesignerItem(typeName, New ZDReadOnlyCustomClock)
        End Select
        Dim zoneType As Type = GetType(LayoutLib.LayoutZone).Assembly.GetType("LayoutLib." & typeName, True)
        Return CreateDesignerItem(CType(Activator.CreateInstance(zoneType), LayoutLib.LayoutZone))
    End Function

    ''' <summary>
    ''' An item showing zone at its place, size, order and background colour.
    ''' </summary>
    Public Shared Function CreateDesignerItem(ByVal zone As LayoutLib.LayoutZone) As DesignerItem
        Dim di As New DesignerItem(zone.GetType().Name, zone)
        Canvas.SetLeft(di, zone.LeftX)
        Canvas.SetTop(di, zone.TopY)
        di.Width = Math.Max(zone.Width, di.MinWidth)
        di.Height = Math.Max(zone.Height, di.MinHeight)
        Panel.SetZIndex(di, zone.DisplayIndex)
        Dim c As System.Drawing.Color = zone.BackgroundColor.LColor
        DesignerItem.GetZoneBorder(di).Background = New SolidColorBrush(Color.FromArgb(c.A, c.R, c.G, c.B))
        Return di
    End Function

    ''' <summary>
    ''' The zone kinds a layout can hold (those LayoutZone lists for XML), sorted. Without
    ''' interactivity the kinds that take clicks are left out.
    ''' </summary>
    Public Shared Function ZoneKinds(ByVal interactive As Boolean) As List(Of String)
        Dim kinds As New List(Of String)
        For Each xi As Xml.Serialization.XmlIncludeAttribute In GetType(LayoutLib.LayoutZone).GetCustomAttributes(GetType(Xml.Serialization.XmlIncludeAttribute), False)
            If interactive OrElse Not GetType(LayoutLib.IInteractive).IsAssignableFrom(xi.Type) Then
                kinds.Add(xi.Type.Name)
            End If
        Next
        kinds.Sort()
        Return kinds
    End Function
End Class
