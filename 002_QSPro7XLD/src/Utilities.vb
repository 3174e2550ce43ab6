''' <summary>
''' Static helpers that convert between strings and bytes, dump bytes as text, move DataSet contents
''' to and from XML strings, check IPv4 and port text, and format byte counts with unit suffixes.
''' Each helper stands alone and none keeps state. The XML helpers catch every exception and return
''' Nothing, an empty string or False instead of throwing. IsAscii is the only instance member, so
''' calling it needs a Utilities object.
''' </summary>
Public Class Utilities

    Public Shared Function BinaryDataToString() As String
        Return Nothing
    End Function

    Public Shared Function StringToByteArray(str As String) As Byte()
        ' ASCIIEncoding turns any character above 127 into "?", so "é" becomes byte &H3F.
        Dim encoding As New System.Text.ASCIIEncoding()
        Return encoding.GetBytes(str)

    End Function

    Public Shared Function ByteArrayToString(dBytes() As Byte) As String
        ' Decode bytes into a String
        Dim encoding As New System.Text.ASCIIEncoding()
        ' Bytes above &H7F decode as "?".
        Return encoding.GetString(dBytes)

    End Function

    Public Shared Function ByteArrayToHexString(byteArray() As Byte) As String

        Dim gmaByteArray As New System.Text.StringBuilder

        For i As Integer = 0 To byteArray.Length - 1
            ' For {&H0A, &HFF} the result is "0Ah FFh ", including a trailing space.
            gmaByteArray.Append(byteArray(i).ToString("X2") & "h ") ' Two characters "0-9","A-F"
        Next

        Return gmaByteArray.ToString
    End Function

    Public Shared Function ByteArrayToMixedHexAscii(byteArray() As Byte) As String

        Dim mixedString As New System.Text.StringBuilder

        For i As Integer = 0 To byteArray.Length - 1
            ' The 20 is decimal, so bytes 0–19 and 128–255 print as hex and bytes 20–127 print as
            ' characters. For {&H41, &H05} the result is "A05h ".
            If byteArray(i) < 20 Or byteArray(i) > &H7F Then
                mixedString.Append(byteArray(i).ToString("X2") & "h ") ' Two characters "0-9","A-F"
            Else
                mixedString.Append(Chr(byteArray(i)))
            End If
        Next

        Return mixedString.ToString
    End Function

    Public Function IsAscii(str As String) As Boolean
        ' Check if the string contain unicode characters.  
        ' Unicode characters have the value greater than 127.    

        For Each ch As Char In str.ToCharArray()
            ' If char is not an Ascii character.  
            ' then return false.  
            If (AscW(ch) > 127) Then
                ' Returns at the first character above 127. An empty string returns True.
                Return False
            End If
        Next

        ' If all the characters in the string are  
        ' regular character then return true.  
        Return True
    End Function

    Public Shared Function ConvertXMLToDataSet(xmlData As String) As System.Data.DataSet
        Try
            Dim xmlDS As New System.Data.DataSet()
            Dim stream As System.IO.StringReader = New _
            System.IO.StringReader(xmlData)
            Dim reader As System.Xml.XmlTextReader = New _
            System.Xml.XmlTextReader(stream)
            ' With no resolver, the reader does not fetch external DTDs or entities that the XML
            ' refers to.
            reader.XmlResolver = Nothing
            xmlDS.ReadXml(reader)
            reader.Close()
            Return xmlDS
        Catch
            ' Any parse failure returns Nothing, so callers must check for it before use.
            Return Nothing
        End Try
    End Function

    Public Shared Function ConvertDataSetToXML(xmlDS As System.Data.DataSet) As String
        Try
            Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim writer As System.Xml.XmlTextWriter = New System.Xml.XmlTextWriter(stream, System.Text.Encoding.Unicode)
            xmlDS.WriteXml(writer)
            ' The bytes are read back from the start of the stream and decoded with
            ' UnicodeEncoding, which matches the writer's UTF-16 encoding.
            Dim count As Integer = CInt(stream.Length)
            Dim arr() As Byte = New Byte(count - 1) {}
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            stream.Read(arr, 0, count)
            Dim utf As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
            writer.Close()
            Return utf.GetString(arr).Trim
        Catch
            Return String.Empty
        End Try

    End Function

    Public Shared Function ValidateIPAddress(ByVal str As String) As Boolean
        Dim pattern As String = "^(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\z"

        If Not System.Text.RegularExpressions.Regex.Match(str, pattern).Success Then
            Return False
        Else
            Return True
        End If

    End Function

    Public Shared Function ValidatePort(portstr As String) As Boolean

        ' The string must start with a digit and parse whole as an Integer, so "8x" or a number
        ' too large is refused. Accepted range is 1 to 65535.
        Dim port As Integer
        If Char.IsDigit(CChar(portstr)) AndAlso Integer.TryParse(portstr, port) Then
            ' Leading zeros parse away, so "080" is accepted as port 80.
            If port > &HFFFF Or port < 1 Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function

    Public Shared Function App_Path() As String

        Return AppDomain.CurrentDomain.BaseDirectory

    End Function

    Public Shared Function WriteXMLToDataSet(xmlData As String, ByRef ds As DataSet) As Boolean
        ' The data set is cleared before parsing, whatever the outcome, so its old rows never
        ' survive the call.
        ClearTable(ds)
        Try
            Dim stream As System.IO.StringReader = New _
            System.IO.StringReader(xmlData)
            Dim reader As System.Xml.XmlTextReader = New _
            System.Xml.XmlTextReader(stream)
            reader.XmlResolver = Nothing
            ds.ReadXml(reader)
            reader.Close()
            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Only DataException is swallowed. Any other exception, including a Nothing argument, reaches
    ''' the caller.
    ''' </summary>
    Public Shared Sub ClearTable(table As DataSet)
        Try
            table.Clear()
        Catch ex As DataException
            ' Handle exception caused by a datatable object being in use.
        End Try
    End Sub

    ''' <summary>
    ''' Divides by the unit size over 100 to keep hundredths, then uses the digit count to show
    ''' three significant digits, truncating rather than rounding. For example, 1,234,567 \ 10,000 =
    ''' 123 gives "1.23 MB", 12,345,678 gives 1234 and "12.3 MB", and 123,456,789 gives 12345 and
    ''' "123 MB".
    ''' </summary>
    Public Shared Function FormatBigNumber(number As Long) As String
        Dim inValue As Long = number
        Dim outValue As String = ""

        Select Case inValue
            'Terabyte 1 000 000 000 000
            Case Is >= 1000000000000
                ' 1,500,000,000,000 \ 10^10 = 150, which has three digits, so it becomes "1.50
                ' TB".
                outValue = CStr(inValue \ 10000000000)
                If outValue.Length = 5 Then
                    outValue = outValue.Substring(0, 3)
                ElseIf outValue.Length = 4 Then
                    outValue = outValue.Substring(0, 3)
                    outValue = outValue.Insert(2, ".")
                Else
                    outValue = outValue.Insert(1, ".")
                End If
                outValue &= " TB"
                'Gigabyte 1 000 000 000
            Case Is >= 1000000000
                outValue = CStr(inValue \ 10000000)
                If outValue.Length = 5 Then
                    outValue = outValue.Substring(0, 3)
                ElseIf outValue.Length = 4 Then
                    outValue = outValue.Substring(0, 3)
                    outValue = outValue.Insert(2, ".")
                Else
                    outValue = outValue.Insert(1, ".")
                End If
                outValue &= " GB"
            Case Is >= 1000000
                outValue = CStr(inValue \ 10000)
                If outValue.Length = 5 Then
                    outValue = outValue.Substring(0, 3)
                ElseIf outValue.Length = 4 Then
                    outValue = outValue.Substring(0, 3)
                    outValue = outValue.Insert(2, ".")
                Else
                    outValue = outValue.Insert(1, ".")
                End If
                outValue &= " MB"
            Case Is >= 1000
                ' 1500 \ 10 = 150 gives "1.50 KB", and 999,999 \ 10 = 99999 gives "999 KB".
                outValue = CStr(inValue \ 10)
                If outValue.Length = 5 Then
                    outValue = outValue.Substring(0, 3)
                ElseIf outValue.Length = 4 Then
                    outValue = outValue.Substring(0, 3)
                    outValue = outValue.Insert(2, ".")
                Else
                    outValue = outValue.Insert(1, ".")
                End If
                outValue &= " KB"
            Case Else
                ' Values below 1000, including zero and negatives, are shown unscaled, such as
                ' "999 bytes".
                outValue = CStr(inValue) & " bytes"

        End Select

        Return outValue


    End Function


End Class
