Option Strict On
Option Infer On
Imports System.Xml.Serialization

''' <summary>
''' Laout click action to go to a URL
''' </summary>
Public Class LCAGoTo
    Inherits LayoutClickAction
    Public Url As String

    Public Sub New()
    End Sub

    Public Overrides Function CreateOnClickCode() As String
        ' Url goes between single quotes with its backslashes and apostrophes escaped; a null Url
        ' formats as empty, giving location.href=''.
        Return [String].Format("  location.href='{0}';", If(Url, "").Replace("\", "\\").Replace("'", "\'"))
    End Function
End Class
