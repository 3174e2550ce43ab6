''' <summary>
''' Zone data of a read-only widget made from a custom zone: the size of that custom zone, which the
''' widget's content is scaled from.
''' </summary>
Public Class ZDReadOnlyCustomZone
    Public CustomZoneSourceWidth As Integer = 0
    Public CustomZoneSourceHeight As Integer = 0
End Class

''' <summary>
''' Current weather and weather forecast widgets.
''' </summary>
Public Class ZDReadOnlyCustomWeather
    Inherits ZDReadOnlyCustomZone
End Class

Public Class ZDReadOnlyCustomRss
    Inherits ZDReadOnlyCustomZone
End Class

Public Class ZDReadOnlyCustomClock
    Inherits ZDReadOnlyCustomZone
End Class
