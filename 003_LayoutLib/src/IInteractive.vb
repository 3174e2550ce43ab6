''' <summary>
''' Implemented by zones that carry click actions, with a separate list for end-of-file events.
''' </summary>
Public Interface IInteractive
    ''' <summary>
    ''' Returns a list of LayoutClickActions for this zone
    ''' </summary>
    Function GetActionList() As List(Of LayoutClickAction)

    ''' <summary>
    ''' Returns a list of LayoutClickActions for this zone
    ''' from the EndOfFile Events
    ''' </summary>
    Function GetEOFActionList() As List(Of LayoutClickAction)

End Interface
