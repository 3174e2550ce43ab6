' XML-serializable server entry written as id and addr attributes, where the address field is
' stored under the name addr.
Imports System.Xml.Serialization

Public Class server_item_element
    <XmlAttribute("id")>
    Public id As Integer = 0
    <XmlAttribute("addr")>
    Public address As String = ""

    Public Sub New()
    End Sub

    Public Sub New(id As Integer, address As String)
        Me.id = id
        Me.address = address
    End Sub
End Class
