' StringWriter that reports an encoding chosen by the caller and ends lines with CRLF.
Imports System.IO
Imports System.Text

Public Class XMLStringWriter
    Inherits StringWriter

    Private m_encoding As Encoding
    Public Sub New(encoding As Encoding)
        m_encoding = encoding
        Me.NewLine = vbCrLf
    End Sub

    ''' <summary>
    ''' XML writers declare this encoding instead of StringWriter's UTF-16 default.
    ''' </summary>
    Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
        Get
            Return Me.m_encoding
        End Get
    End Property
End Class
