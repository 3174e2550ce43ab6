' Turns an editable custom zone designer item into a read-only zone item that shows the source's
' child canvas, scaled by a Viewbox. ConvertToDorsaTiaWidget chooses the read-only zone type from
' the source's ZoneTypeName and creates the new item through DesignerItemFactory. It then strips
' info grids from the canvas and locks its children through RemoveInfoGridsAndSetChildrenReadonly.
' It records the source size in the new zone data, copies the background, and nests the canvas in
' a Viewbox inside the new item's zone border. A zone type it does not recognise comes back as the
' same source object.
Imports System.Windows.Controls

Public Class CustomZoneConversion

    Public Shared Sub RemoveInfoGridsAndSetChildrenReadonly(ByVal dc As DesignerCanvas)
        ' obj is typed only at run time, so the members used below are resolved late for each
        ' child.
        For Each obj In dc.Children
            If TypeOf (obj) Is DesignerItem Then
                If Not IsNothing(obj.AssignedInfoGrid) Then
                    ' The info grid is taken out of the item's own content panel, so it does not
                    ' appear inside the read-only copy.
                    obj.Content.Children.Remove(obj.AssignedInfoGrid)
                End If
            End If
            ' This sits outside the type check, so it is set on every child of the canvas, not
            ' only on DesignerItems.
            obj.ReadOnlyChild = True
        Next
    End Sub

    Public Shared Function ConvertToDorsaTiaWidget(ByVal diSource As DesignerItem) As DesignerItem
        Select Case diSource.ZoneTypeName
            Case "Custom_Zone"
                Dim di = DesignerItemFactory.CreateNewDesignerItem("ReadOnly_Custom_Zone")
                ' The same canvas object is later reparented into the new item's Viewbox, so the
                ' read-only zone shows this canvas and its children.
                Dim dc = diSource.GetChildCanvas(True)
                RemoveInfoGridsAndSetChildrenReadonly(dc)
                ' The zone data must be of the read-only type that the factory creates for this
                ' name, or the assignment fails at run time.
                Dim cr As ZDReadOnlyCustomZone = di.GetZoneData
                ' Convert.ToInt32 rounds half to even, so a width of 100.5 is stored as 100 and
                ' 101.5 as 102.
                cr.CustomZoneSourceWidth = Convert.ToInt32(diSource.Width)
                cr.CustomZoneSourceHeight = Convert.ToInt32(diSource.Height)
                di.SetZoneBackground(diSource)
                Dim myBorder = DesignerItem.GetZoneBorder(di)
                Dim vb As New Viewbox
                ' Giving the canvas the source's size fixes the Viewbox's reference size: a
                ' 400x300 design shown in a 200x150 zone is drawn at half scale.
                dc.Width = diSource.Width
                dc.Height = diSource.Height

                ' The canvas goes into the Viewbox first, and the Viewbox then becomes the
                ' border's only child, replacing whatever the border held before.
                vb.Child = dc
                myBorder.Child = vb

                ' The new item starts at the source size, so the first render is at a scale of 1.
                di.Width = diSource.Width
                di.Height = diSource.Height

                Return di

            Case "CustomCurrentWeather_Zone"
                Dim di = DesignerItemFactory.CreateNewDesignerItem("ReadOnly_CustomCurrentWeather_Zone")
                Dim dc = diSource.GetChildCanvas(True)
                RemoveInfoGridsAndSetChildrenReadonly(dc)
                ' Both weather zone types share ZDReadOnlyCustomWeather as their zone data.
                Dim cr As ZDReadOnlyCustomWeather = di.GetZoneData
                cr.CustomZoneSourceWidth = Convert.ToInt32(diSource.Width)
                cr.CustomZoneSourceHeight = Convert.ToInt32(diSource.Height)
                di.SetZoneBackground(diSource)
                Dim myBorder = DesignerItem.GetZoneBorder(di)
                Dim vb As New Viewbox
                dc.Width = diSource.Width
                dc.Height = diSource.Height

                vb.Child = dc
                myBorder.Child = vb

                di.Width = diSource.Width
                di.Height = diSource.Height

                Return di

            Case "CustomWeatherForecast_Zone"
                Dim di = DesignerItemFactory.CreateNewDesignerItem("ReadOnly_CustomWeatherForecast_Zone")
                Dim dc = diSource.GetChildCanvas(True)
                RemoveInfoGridsAndSetChildrenReadonly(dc)
                Dim czcr As ZDReadOnlyCustomWeather = di.GetZoneData
                czcr.CustomZoneSourceWidth = Convert.ToInt32(diSource.Width)
                czcr.CustomZoneSourceHeight = Convert.ToInt32(diSource.Height)
                di.SetZoneBackground(diSource)
                Dim myBorder = DesignerItem.GetZoneBorder(di)
                Dim vb As New Viewbox
                dc.Width = diSource.Width
                dc.Height = diSource.Height

                vb.Child = dc
                myBorder.Child = vb

                di.Width = diSource.Width
                di.Height = diSource.Height

                Return di

            Case "CustomRss_Zone"
                Dim di = DesignerItemFactory.CreateNewDesignerItem("ReadOnly_CustomRss_Zone")
                Dim dc = diSource.GetChildCanvas(True)
                RemoveInfoGridsAndSetChildrenReadonly(dc)
                Dim czcrss_cr As ZDReadOnlyCustomRss = di.GetZoneData
                czcrss_cr.CustomZoneSourceWidth = Convert.ToInt32(diSource.Width)
                czcrss_cr.CustomZoneSourceHeight = Convert.ToInt32(diSource.Height)
                di.SetZoneBackground(diSource)
                Dim myBorder = DesignerItem.GetZoneBorder(di)
                Dim vb As New Viewbox
                dc.Width = diSource.Width
                dc.Height = diSource.Height

                vb.Child = dc
                myBorder.Child = vb

                di.Width = diSource.Width
                di.Height = diSource.Height

                Return di
            Case "CustomClock_Zone"
                Dim di = DesignerItemFactory.CreateNewDesignerItem("ReadOnly_CustomClock_Zone")
                Dim dc = diSource.GetChildCanvas(True)
                RemoveInfoGridsAndSetChildrenReadonly(dc)
                Dim czcc_cr As ZDReadOnlyCustomClock = di.GetZoneData
                czcc_cr.CustomZoneSourceWidth = Convert.ToInt32(diSource.Width)
                czcc_cr.CustomZoneSourceHeight = Convert.ToInt32(diSource.Height)
                di.SetZoneBackground(diSource)
                Dim myBorder = DesignerItem.GetZoneBorder(di)
                Dim vb As New Viewbox
                dc.Width = diSource.Width
                dc.Height = diSource.Height

                vb.Child = dc
                myBorder.Child = vb

                di.Width = diSource.Width
                di.Height = diSource.Height

                Return di
            Case Else
                ' Any other zone type is passed through unconverted.
                Return diSource
        End Select
    End Function

End Class
