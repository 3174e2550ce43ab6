' XML-serializable reboot setting, written as enable and time attributes, where enable defaults to
' False.
Imports System.Xml.Serialization

Public Class reboot_element
    <XmlAttribute("enable")>
    Public enable As Boolean = False
    <XmlAttribute("time")>
    Public time As String

    Public Sub New()
    End Sub

    Public Sub New(enable As Boolean, time As String)
        Me.enable = enable
        Me.time = time
    End Sub

End Class
