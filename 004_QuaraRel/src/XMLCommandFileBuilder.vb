' Defines a public class that has only a parameterless constructor and no members.
Imports System.Xml.Serialization

Public Class XMLCommandFileBuilder

    Public Sub New()

    End Sub

End Class
