' Turns two lists of zone set names into click script: each name becomes a jQuery class selector
' that is hidden or shown, one statement per line.
Option Strict On
Option Infer On
Imports System.Xml.Serialization

''' <summary>
''' LayoutClickAction that results in the changing of ZoneSets
''' </summary>
Public Class LCAZoneSetChange
    Inherits LayoutClickAction

    Public HideZoneSets As New List(Of String)
    Public ShowZoneSets As New List(Of String)

    Public Sub New()
    End Sub

    Public Overrides Function CreateOnClickCode() As String
        Dim sb As New System.Text.StringBuilder()
        For Each setName As String In HideZoneSets
            sb.AppendLine([String].Format("  $("".{0}"").hide();", setName))
        Next

        ' Shows come after hides, so a name in both lists ends visible; two empty lists give an
        ' empty string.
        For Each setName As String In ShowZoneSets
            sb.AppendLine([String].Format("  $("".{0}"").show();", setName))
        Next
        Return sb.ToString()
    End Function
End Class
