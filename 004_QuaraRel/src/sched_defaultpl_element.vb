' XML-serializable holder of one pindex attribute, which defaults to 0 when it is not set.
Imports System.Xml.Serialization

Public Class sched_defaultpl_element
    <XmlAttribute("pindex")>
    Public pindex As Integer = 0

    Public Sub New()
    End Sub

    Public Sub New(pindex As Integer)
        Me.pindex = pindex
    End Sub

End Class
