' XML-serializable holder of an integer tz attribute, set from the timezone constructor argument.
Imports System.Xml.Serialization

Public Class timezone_element
    <XmlAttribute("tz")>
    Public tz As Integer = 0

    Public Sub New()
    End Sub

    Public Sub New(timezone As Integer)
        tz = timezone
    End Sub

End Class
