' Sets up an indented ASCII XmlTextWriter over an in-memory buffer, flushes it and decodes the
' buffer back to a string; any exception returns a fixed text instead.
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.IO, System.Text

Public Class HTMLFormatter

    Public Shared Function JEFFWRITE(ByVal html As String) As String
        Dim sb As New MemoryStream
        Try
            Dim writer As New XmlTextWriter(sb, System.Text.Encoding.ASCII)
            writer.Formatting = Formatting.Indented
            Dim doc As New XmlDocument()
            writer.Flush()
            Return New ASCIIEncoding().GetString(sb.ToArray())
        Catch ex As Exception
            Return "what the"
        End Try
    End Function

End Class
