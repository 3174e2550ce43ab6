''' <summary>
''' One plugin per zone type; GetZoneType should name the type that CreateZone returns.
''' </summary>
Public Interface ILayoutZonePlugin

    ''' <summary>
    ''' This is a general free form name that should be used to title a zone on the first creation
    ''' </summary>
    Function GetGeneralName() As String

    ''' <summary>
    ''' Create a new zone
    ''' </summary>
    Function CreateZone() As LayoutZone

    ''' <summary>
    ''' Returns the type for the zone this plugin represents
    ''' </summary>
    Function GetZoneType() As Type
End Interface
