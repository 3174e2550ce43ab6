' XML-serializable pair of name and id string attributes, both defaulting to empty strings.
Imports System.Xml.Serialization

Public Class vbschedule_item
    <XmlAttribute("name")>
    Public name As String = ""
    <XmlAttribute("id")>
    Public id As String = ""

    Public Sub New()
    End Sub

    Public Sub New(name As String, id As String)
        Me.name = name
        Me.id = id
    End Sub
End Class
