Option Strict On
Option Infer On
Imports System.Xml.Serialization

''' <summary>
''' Class for a LayoutClickAction that results in all ZoneSets
''' be hidden
''' </summary>
''' <remarks></remarks>
Public Class LCAHideAllZoneSets
    Inherits LayoutClickAction

    Public Sub New()
    End Sub


    Public Overrides Function CreateOnClickCode() As String
        Dim sb As New System.Text.StringBuilder()
        ' zoneSetHideAll is not defined here; GetJSComponents supplies the component that goes
        ' with it.
        sb.Append("  zoneSetHideAll();")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Pairs this action with JSCZoneSetCommands so that the zone set script is added along
    ''' with the click code.
    ''' </summary>
    Public Overrides Function GetJSComponents() As List(Of JSComponent)
        Dim res As New List(Of JSComponent)
        res.Add(New JSCZoneSetCommands())
        Return res
    End Function


End Class
