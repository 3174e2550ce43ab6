' XML-serializable schedule entry: the indices, start and end times and the sync flag become
' attributes, while each entry in day_items becomes a repeated day_item child.
Imports System.Xml.Serialization

Public Class sched_item_element
    <XmlAttribute("pindex")>
    Public pindex As Integer = -1
    <XmlAttribute("lindex")>
    Public lindex As Integer = -1
    <XmlAttribute("start")>
    Public start As DateTime
    <XmlAttribute("end")>
    Public endtime As DateTime
    ''' <summary>
    ''' Because there is no wrapper element, each list entry is written as its own day_item element
    ''' directly under this element.
    ''' </summary>
    <XmlElement("day_item")>
    Public day_items As New List(Of day_item_element)
    <XmlAttribute("sync")>
    Public sync As Integer = 0
    <XmlAttribute("cindex")>
    Public cindex As Integer = -1

    Public Sub New()
    End Sub

    ''' <summary>
    ''' This constructor leaves lindex and cindex at -1 and sync at 0.
    ''' </summary>
    Public Sub New(pindex As Integer, start As DateTime, endtime As DateTime)
        Me.pindex = pindex
        Me.start = start
        Me.endtime = endtime
    End Sub

    Public Sub New(pindex As Integer, lindex As Integer, start As DateTime, endtime As DateTime)
        Me.pindex = pindex
        Me.lindex = lindex
        Me.start = start
        Me.endtime = endtime
    End Sub

    Public Sub New(pindex As Integer, lindex As Integer, start As DateTime, endtime As DateTime, sync As Boolean, cIndex As Integer)
        Me.pindex = pindex
        Me.lindex = lindex
        Me.start = start
        Me.endtime = endtime
        ' The Boolean is stored as an integer, so True serializes as sync="1" and False as
        ' sync="0".
        Me.sync = If(sync, 1, 0)
        Me.cindex = cIndex
    End Sub

End Class
