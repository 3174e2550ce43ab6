' StringWriter that reports a chosen encoding and uses CRLF line breaks.
Imports System.Text
Imports System.IO

Public Class XMLStringWriter
    Inherits System.IO.StringWriter

    Public Sub New(ByVal encoding As System.Text.Encoding)
        m_encoding = encoding
        Me.NewLine = vbCrLf
    End Sub
    Private m_encoding As System.Text.Encoding
    ''' <summary>
    ''' XmlWriter reads this for its declaration, replacing the base UTF-16 value.
    ''' </summary>
    Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
        Get
            Return m_encoding
        End Get
    End Property
End Class
