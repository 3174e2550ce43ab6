''' <summary>
''' Writes and reads the simple elements of the designer's own XML files (recent files, custom
''' zones). A list is one Item element per entry.
''' </summary>
Public Class ZCXml

    Public Shared Function CreateXElement(ByVal name As String, ByVal value As String) As XElement
        Return New XElement(name, value)
    End Function

    Public Shared Function CreateXElement(ByVal name As String, ByVal values As List(Of String)) As XElement
        Return New XElement(name, From v In values Select New XElement("Item", v))
    End Function

    ''' <summary>
    ''' A missing element (Nothing) leaves value as it was.
    ''' </summary>
    Public Shared Sub ParseXElement(ByVal element As XElement, ByRef value As String)
        If Not IsNothing(element) Then
            value = element.Value
        End If
    End Sub

    ''' <summary>
    ''' values is refilled from the element's Item entries; a missing element leaves it as it was.
    ''' </summary>
    Public Shared Sub ParseXElement(ByVal element As XElement, ByRef values As List(Of String))
        If IsNothing(element) Then
            Return
        End If
        values.Clear()
        For Each item As XElement In element.Elements("Item")
            values.Add(item.Value)
        Next
    End Sub
End Class
