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
        ' Message goes between single quotes unchanged; a null Message formats as empty,
        ' giving alert('').
        Return [String].Format("  alert('{0}');", Message)
    End Function
End Class
