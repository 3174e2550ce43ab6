' Maps an XML update record (availability flag, version, installer and description) to public
' fields through XmlSerializer. Serialize writes the object as indented UTF-8 XML into memory and
' returns it as text. DeSerialize reads text back, and on any failure it returns a default
' instance with ParseError set instead of throwing, so callers check ParseError before trusting
' the other fields.
Imports System
Imports System.Xml
Imports System.Xml.Serialization


Public Class update
    ''' <summary>
    ''' Kept out of the XML, so it only reports the outcome of a local DeSerialize call.
    ''' </summary>
    <XmlIgnoreAttribute()> _
    Public ParseError As Boolean = False

    <XmlElement("update_available")> _
    Public update_available As Boolean

    <XmlElement("update_version")> _
    Public update_version As String

    <XmlElement("installer")> _
    Public installer As String

    <XmlElement("description")> _
    Public description As String

    'Serialize Procedure
    Public Function Serialize() As String
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream

        'Create the writer settings to use for our writer
        Dim _writerSettings As New XmlWriterSettings
        _writerSettings.NewLineChars = vbCrLf
        _writerSettings.Indent = True
        ' The parameterless UTF8Encoding writes no byte order mark, so the bytes decode directly
        ' to text at the return.
        _writerSettings.Encoding = New System.Text.UTF8Encoding

        'Create our writer using the stream and settings
        Dim writer As XmlWriter = XmlWriter.Create(ms, _writerSettings)

        Try
            Dim xs As New XmlSerializer(GetType(update))
            xs.Serialize(writer, Me)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Return UTF8ByteArrayToString(ms.ToArray)
    End Function


    'DeSerialize Procedure
    Public Shared Function DeSerialize(ByVal xmlString As String) As update
        Dim xs As New XmlSerializer(GetType(update))
        Dim reader As New System.IO.StringReader(xmlString)
        Dim obj As update
        Try
            Dim readerSettings As New XmlReaderSettings()
            ' A document that carries a DTD throws here, which ends in the catch below and sets
            ' ParseError.
            readerSettings.DtdProcessing = DtdProcessing.Prohibit
            readerSettings.XmlResolver = Nothing
            Using xmlReader As XmlReader = XmlReader.Create(reader, readerSettings)
                obj = CType(xs.Deserialize(xmlReader), update)
            End Using
        Catch ex As Exception
            ' Malformed XML or a wrong root element both end here, leaving all data fields at
            ' their defaults.
            obj = New update()
            obj.ParseError = True
        End Try
        reader.Close()
        Return obj
    End Function

    'Helper
    Private Function UTF8ByteArrayToString(ByVal characters As Byte()) As String
        Dim encoding As New System.Text.UTF8Encoding()
        Dim constructedString As String = encoding.GetString(characters)
        Return (constructedString)
    End Function

    Private Function StringToUTF8ByteArray(ByVal pXmlString As String) As Byte()
        Dim encoding As New System.Text.UTF8Encoding()
        Dim byteArray As Byte() = encoding.GetBytes(pXmlString)
        Return byteArray
    End Function
End Class
