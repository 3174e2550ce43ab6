''' <summary>
''' Lets a zone list its action media references and update one.
''' </summary>
Public Interface IMediaReferences
    Function GetMediaReferences() As List(Of ActionMediaReference)
    Sub SetMediaReference(ByVal efr As ActionMediaReference)
End Interface
