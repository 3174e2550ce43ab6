''' <summary>
''' Zones implementing this pair a property name with a data name and an enabled flag; removal is by
''' property name.
''' </summary>
Public Interface IDynamicData
    ''' <summary>
    ''' Return a list of available dynamic data properties
    ''' </summary>
    Function GetDynamicDataProperties() As List(Of DynamicDataProperty)

    ''' <summary>
    ''' Add a dynamic data property
    ''' </summary>
    Sub AddDynamicDataProperty(ByVal PropertyName As String, ByVal DataName As String, ByVal Enabled As Boolean)

    ''' <summary>
    ''' Remove a dynamic data property
    ''' </summary>
    Sub RemoveDynamicDataProperty(ByVal PropertyName As String)

    ''' <summary>
    ''' Remove all dynamic data properties
    ''' </summary>
    Sub RemoveAllDynamicDataProperties()
End Interface
