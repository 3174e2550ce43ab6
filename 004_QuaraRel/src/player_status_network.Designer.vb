Option Strict On
Option Explicit On

Imports System
Imports System.Xml.Serialization

''' <summary>Player network element.</summary>
Public Class player_status_network

    <XmlAttribute("dhcp")> Public dhcp As String = ""
    <XmlAttribute("ip")> Public ip As String = ""
    <XmlAttribute("mask")> Public mask As String = ""
    <XmlAttribute("gw")> Public gw As String = ""

End Class
