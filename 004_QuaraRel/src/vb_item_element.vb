' XML-serializable item whose fields become short attributes: enb, vidx, type, tidx and dur.
Imports System.Xml.Serialization

Public Class vb_item_element
    <XmlAttribute("enb")>
    Public enable As Integer = 0
    <XmlAttribute("vidx")>
    Public vb_index As Integer = -1
    <XmlAttribute("type")>
    Public type As String = ""
    <XmlAttribute("tidx")>
    Public type_index As Integer = -1
    <XmlAttribute("dur")>
    Public dur As Integer = -1

    Public Sub New()
    End Sub

    Public Sub New(enable As Boolean, vb_index As Integer, type As String, type_index As Integer, dur As Integer)
        ' The Boolean becomes 1 or 0, so enb serializes as an integer, for example False gives
        ' enb="0".
        Me.enable = If(enable, 1, 0)
        Me.vb_index = vb_index
        Me.type = type
        Me.type_index = type_index
        Me.dur = dur
    End Sub

End Class
