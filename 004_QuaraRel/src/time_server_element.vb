' XML-serializable holder of one server attribute, which defaults to an empty string.
Imports System.Xml.Serialization

Public Class time_server_element
    <XmlAttribute("server")>
    Public server As String = ""

    Public Sub New()
    End Sub

    Public Sub New([server] As String)
        Me.server = [server]
    End Sub

End Class
