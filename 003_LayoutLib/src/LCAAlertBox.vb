Option Strict On
Option Infer On
Imports System.Xml.Serialization

''' <summary>
''' layoutClickAction that represents a javascript alert
''' </summary>
Public Class LCAAlertBox
    Inherits LayoutClickAction

    Public Message As String

    Public Sub New()
    End Sub

    Public Overrides Function CreateOnClickCode() As String
        ' Message goes between single quotes with backslashes, quotes and line breaks escaped;
        ' a null Message formats as empty, giving alert('').
        Return [String].Format("  alert('{0}');", EscapeForScript(Message))
    End Function

    Private Shared Function EscapeForScript(ByVal text As String) As String
        If text Is Nothing Then Return ""
        Return text.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") _
            .Replace(ChrW(&H2028), "\u2028").Replace(ChrW(&H2029), "\u2029")
    End Function
End Class
