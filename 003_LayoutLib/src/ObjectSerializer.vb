' Converts objects to and from XML strings with XmlSerializer, through three pairs of overloads:
' default root, custom root name, and custom root with extra known types. The root-name overloads
' fetch serializers through GetSerializer, which keeps one per type, root and extra-type set in a
' shared cache; the plain overloads build a new serializer on each call. Output is indented XML
' with no declaration and no namespace prefixes. Every DeSerialize returns Nothing instead of
' throwing when the input cannot be read.
Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO
Imports System.Text

Public Class ObjectSerializer
    ''' <summary>
    ''' Shared by all threads, so every read and write happens inside the SyncLock in GetSerializer.
    ''' </summary>
    Private Shared ReadOnly serializerCache As New Dictionary(Of String, XmlSerializer)

    ''' <summary>
    ''' Builds a key from a mode letter (E with extra types, R without), the type's
    ''' assembly-qualified name, the root name and each extra type, separated by NUL characters so
    ''' adjacent parts cannot merge. For example, a root of Zone with no extras gives R, NUL, the
    ''' type name, NUL, Zone. XmlSerializer instances made with a root override are not reused by
    ''' the framework, so caching avoids building a new one per call.
    ''' </summary>
    Private Shared Function GetSerializer(ByVal type As Type, ByVal rootname As String, ByVal extraTypes() As Type, ByVal withExtra As Boolean) As XmlSerializer
        Dim key As New StringBuilder(If(withExtra, "E", "R"))
        key.Append(vbNullChar).Append(type.AssemblyQualifiedName).Append(vbNullChar).Append(rootname)
        If extraTypes IsNot Nothing Then
            For Each t As Type In extraTypes
                ' A Nothing entry adds an empty segment, keeping the segment count equal to the
                ' array length.
                key.Append(vbNullChar).Append(If(t Is Nothing, "", t.AssemblyQualifiedName))
            Next
        End If
        SyncLock serializerCache
            Dim ser As XmlSerializer = Nothing
            If Not serializerCache.TryGetValue(key.ToString, ser) Then
                Dim xroot As New XmlRootAttribute(rootname)
                If withExtra Then
                    ser = New XmlSerializer(type, New XmlAttributeOverrides, extraTypes, xroot, "")
                Else
                    ser = New XmlSerializer(type, xroot)
                End If
                serializerCache(key.ToString) = ser
            End If
            Return ser
        End SyncLock
    End Function
    ''' <summary>
    ''' ObjectToSerialize must not be Nothing, since GetType is called on it.
    ''' </summary>
    Public Shared Function Serialize(ByVal ObjectToSerialize As Object) As String
        Dim objectType = ObjectToSerialize.GetType
        Dim ser As New XmlSerializer(objectType)

        Dim settings As XmlWriterSettings = New XmlWriterSettings
        settings.OmitXmlDeclaration = True
        settings.Indent = True
        settings.Encoding = Encoding.UTF8

        Dim sw As New XMLStringWriter(Encoding.UTF8)

        Dim xw As XmlWriter = XmlWriter.Create(sw, settings)
        Dim xns As New XmlSerializerNamespaces
        ' Mapping the empty prefix to the empty namespace stops the writer adding xsi and xsd
        ' namespace declarations to the root.
        xns.Add(String.Empty, String.Empty)
        ser.Serialize(xw, ObjectToSerialize, xns)
        Return sw.ToString
    End Function
    Public Shared Function DeSerialize(ByVal type As Type, ByVal xmlString As String) As Object

        ' Get the needed serializer type
        Dim ser As New XmlSerializer(type)

        ' We need a stream to read from...
        Dim s As New StringReader(xmlString)

        ' ...so that we can deserialize from it.
        Dim o As Object
        ' Any failure, from malformed XML to a wrong root element, is caught and reported as
        ' Nothing.
        Try
            o = ser.Deserialize(s)
        Catch ex As Exception
            o = Nothing
        End Try

        ' Clean up the temporary stream object
        s.Close()

        ' Return object, just like the old method
        Return o
    End Function

    Public Shared Function Serialize(ByVal ObjectToSerialize As Object, ByVal rootname As String) As String
        Dim objectType = ObjectToSerialize.GetType
        Dim ser As XmlSerializer = GetSerializer(objectType, rootname, Nothing, False)

        Dim settings As XmlWriterSettings = New XmlWriterSettings
        settings.OmitXmlDeclaration = True
        settings.Indent = True
        settings.Encoding = Encoding.UTF8

        Dim sw As New XMLStringWriter(Encoding.UTF8)

        Dim xw As XmlWriter = XmlWriter.Create(sw, settings)
        Dim xns As New XmlSerializerNamespaces
        xns.Add(String.Empty, String.Empty)
        ser.Serialize(xw, ObjectToSerialize, xns)
        Return sw.ToString
    End Function
    ''' <summary>
    ''' The rootname must match the one used by the matching Serialize; otherwise deserialization
    ''' fails and Nothing is returned.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal type As Type, ByVal xmlString As String, ByVal rootname As String) As Object
        ' Get the needed serializer type
        Dim ser As XmlSerializer = GetSerializer(type, rootname, Nothing, False)

        ' We need a stream to read from...
        Dim s As New StringReader(xmlString)

        ' ...so that we can deserialize from it.
        Dim o As Object
        Try
            o = ser.Deserialize(s)
        Catch ex As Exception
            o = Nothing
        End Try

        ' Clean up the temporary stream object
        s.Close()

        ' Return object, just like the old method
        Return o

    End Function

    Public Shared Function Serialize(ByVal ObjectToSerialize As Object, ByVal rootname As String, ByVal extraTypes() As Type) As String
        Dim objectType = ObjectToSerialize.GetType
        Dim ser As XmlSerializer = GetSerializer(objectType, rootname, extraTypes, True)

        Dim settings As XmlWriterSettings = New XmlWriterSettings
        settings.OmitXmlDeclaration = True
        settings.Indent = True
        settings.Encoding = Encoding.UTF8

        Dim sw As New XMLStringWriter(Encoding.UTF8)

        Dim xw As XmlWriter = XmlWriter.Create(sw, settings)
        Dim xns As New XmlSerializerNamespaces
        xns.Add(String.Empty, String.Empty)
        ser.Serialize(xw, ObjectToSerialize, xns)
        Return sw.ToString
    End Function
    Public Shared Function DeSerialize(ByVal type As Type, ByVal xmlString As String, ByVal rootname As String, ByVal extraTypes() As Type) As Object
        ' Get the needed serializer type
        Dim ser As XmlSerializer = GetSerializer(type, rootname, extraTypes, True)

        ' We need a stream to read from...
        Dim s As New StringReader(xmlString)

        ' ...so that we can deserialize from it.
        Dim o As Object
        Try
            o = ser.Deserialize(s)
        Catch ex As Exception
            o = Nothing
        End Try

        ' Clean up the temporary stream object
        s.Close()

        ' Return object, just like the old method
        Return o

    End Function
End Class
