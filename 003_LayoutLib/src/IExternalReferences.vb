''' <summary>
''' Lets a zone list its external file references and update one.
''' </summary>
Public Interface IExternalReferences
    Function GetExternalRefs() As List(Of ExternalFileRef)
    Sub SetExternalRef(ByVal efr As ExternalFileRef)
End Interface
