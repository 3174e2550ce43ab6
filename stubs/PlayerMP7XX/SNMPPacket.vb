' Stands in for the player SDK: the SNMP v2c message coder (BER), also used by the media-player stand-in.
''' <summary>
''' One variable binding: a numeric OID and its value. Value holds a Long for INTEGER, Counter32, Gauge32 and TimeTicks,
''' a Byte() for OCTET STRING and IpAddress, the dotted text for an OBJECT IDENTIFIER, and Nothing for NULL and for the
''' v2c exceptions noSuchObject, noSuchInstance and endOfMibView.
''' </summary>
Public Class SNMPVarBind
    Public OID As String
    Public Tag As Byte = SNMPPacket.TagNull
    Public Value As Object

    Public Sub New(ByVal oid As String, ByVal tag As Byte, ByVal value As Object)
        Me.OID = oid
        Me.Tag = tag
        Me.Value = value
    End Sub
End Class

''' <summary>
''' An SNMP message: version, community and one PDU (request id, error status, error index, variable bindings).
''' </summary>
Public Class SNMPPacket
    Public Const GetRequest As Byte = &HA0
    Public Const GetNextRequest As Byte = &HA1
    Public Const Response As Byte = &HA2
    Public Const SetRequest As Byte = &HA3

    Public Const TagInteger As Byte = &H2
    Public Const TagOctetString As Byte = &H4
    Public Const TagNull As Byte = &H5
    Public Const TagOID As Byte = &H6
    Public Const TagSequence As Byte = &H30
    Public Const TagIpAddress As Byte = &H40
    Public Const TagCounter32 As Byte = &H41
    Public Const TagGauge32 As Byte = &H42
    Public Const TagTimeTicks As Byte = &H43
    Public Const TagNoSuchObject As Byte = &H80
    Public Const TagNoSuchInstance As Byte = &H81
    Public Const TagEndOfMibView As Byte = &H82

    ' error-status values (RFC 3416)
    Public Const ErrNoError As Integer = 0
    Public Const ErrNoSuchName As Integer = 2
    Public Const ErrBadValue As Integer = 3
    Public Const ErrGenErr As Integer = 5
    Public Const ErrWrongType As Integer = 7
    Public Const ErrWrongValue As Integer = 10
    Public Const ErrNotWritable As Integer = 17

    ''' <summary>
    ''' Octet strings map one character per byte.
    ''' </summary>
    Public Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    Public Version As Integer = 1   ' 1 = v2c
    Public Community As String = "public"
    Public PduType As Byte = GetRequest
    Public RequestId As Integer
    Public ErrorStatus As Integer
    Public ErrorIndex As Integer
    Public VarBinds As New List(Of SNMPVarBind)

    Public Function Encode() As Byte()
        Dim binds As New List(Of Byte)
        For Each vb As SNMPVarBind In VarBinds
            Dim one As New List(Of Byte)
            one.AddRange(TLV(TagOID, EncodeOID(vb.OID)))
            one.AddRange(TLV(vb.Tag, EncodeValue(vb)))
            binds.AddRange(TLV(TagSequence, one.ToArray()))
        Next
        Dim pdu As New List(Of Byte)
        pdu.AddRange(TLV(TagInteger, EncodeInteger(RequestId)))
        pdu.AddRange(TLV(TagInteger, EncodeInteger(ErrorStatus)))
        pdu.AddRange(TLV(TagInteger, EncodeInteger(ErrorIndex)))
        pdu.AddRange(TLV(TagSequence, binds.ToArray()))
        Dim msg As New List(Of Byte)
        msg.AddRange(TLV(TagInteger, EncodeInteger(Version)))
        msg.AddRange(TLV(TagOctetString, Latin1.GetBytes(Community)))
        msg.AddRange(TLV(PduType, pdu.ToArray()))
        Return TLV(TagSequence, msg.ToArray())
    End Function

    ''' <summary>
    ''' Reads a message; throws FormatException when the bytes are not one.
    ''' </summary>
    Public Shared Function Decode(ByVal data As Byte()) As SNMPPacket
        Dim p As New SNMPPacket
        Dim pos As Integer = 0
        Dim msg As Byte() = ReadTLV(data, pos, TagSequence)
        pos = 0
        p.Version = CInt(DecodeInteger(ReadTLV(msg, pos, TagInteger)))
        p.Community = Latin1.GetString(ReadTLV(msg, pos, TagOctetString))
        If pos >= msg.Length Then Throw New FormatException("no PDU")
        p.PduType = msg(pos)
        Dim pdu As Byte() = ReadTLV(msg, pos, p.PduType)
        pos = 0
        p.RequestId = CInt(DecodeInteger(ReadTLV(pdu, pos, TagInteger)))
        p.ErrorStatus = CInt(DecodeInteger(ReadTLV(pdu, pos, TagInteger)))
        p.ErrorIndex = CInt(DecodeInteger(ReadTLV(pdu, pos, TagInteger)))
        Dim binds As Byte() = ReadTLV(pdu, pos, TagSequence)
        pos = 0
        While pos < binds.Length
            Dim one As Byte() = ReadTLV(binds, pos, TagSequence)
            Dim p2 As Integer = 0
            Dim oid As String = DecodeOID(ReadTLV(one, p2, TagOID))
            If p2 >= one.Length Then Throw New FormatException("no value")
            Dim tag As Byte = one(p2)
            Dim content As Byte() = ReadTLV(one, p2, tag)
            p.VarBinds.Add(New SNMPVarBind(oid, tag, DecodeValue(tag, content)))
        End While
        Return p
    End Function

    ''' <summary>
    ''' A value as the commander's callers read it: numbers in decimal, octet strings one character per byte, addresses
    ''' and OIDs dotted.
    ''' </summary>
    Public Shared Function ValueText(ByVal vb As SNMPVarBind) As String
        Select Case vb.Tag
            Case TagInteger, TagCounter32, TagGauge32, TagTimeTicks
                Return CLng(vb.Value).ToString()
            Case TagOctetString
                Return Latin1.GetString(CType(vb.Value, Byte()))
            Case TagIpAddress
                Return String.Join(".", Array.ConvertAll(CType(vb.Value, Byte()), Function(b As Byte) b.ToString()))
            Case TagOID
                Return CStr(vb.Value)
            Case Else
                Return ""
        End Select
    End Function

    Private Shared Function EncodeValue(ByVal vb As SNMPVarBind) As Byte()
        Select Case vb.Tag
            Case TagInteger
                Return EncodeInteger(CLng(vb.Value))
            Case TagCounter32, TagGauge32, TagTimeTicks
                Return EncodeInteger(CLng(vb.Value) And &HFFFFFFFFL)
            Case TagOctetString, TagIpAddress
                Return CType(vb.Value, Byte())
            Case TagOID
                Return EncodeOID(CStr(vb.Value))
            Case Else
                Return New Byte() {}
        End Select
    End Function

    Private Shared Function DecodeValue(ByVal tag As Byte, ByVal content As Byte()) As Object
        Select Case tag
            Case TagInteger
                Return DecodeInteger(content)
            Case TagCounter32, TagGauge32, TagTimeTicks
                Return DecodeInteger(content) And &HFFFFFFFFL
            Case TagOctetString, TagIpAddress
                Return content
            Case TagOID
                Return DecodeOID(content)
            ' Any tag not listed above gives Nothing here, and EncodeValue sends it with empty
            ' content. That includes Counter64 (&H46), which SNMPv2c defines as a 64-bit counter.
            Case Else
                Return Nothing
        End Select
    End Function

    Private Shared Function TLV(ByVal tag As Byte, ByVal content As Byte()) As Byte()
        Dim r As New List(Of Byte)
        r.Add(tag)
        Dim n As Integer = content.Length
        If n < &H80 Then
            r.Add(CByte(n))
        ElseIf n < &H100 Then
            r.Add(&H81)
            r.Add(CByte(n))
        Else
            ' Only one or two length octets are written here. Content of 65536 bytes or more is
            ' not handled, whereas BER's long form allows further length octets.
            r.Add(&H82)
            r.Add(CByte(n >> 8))
            r.Add(CByte(n And &HFF))
        End If
        r.AddRange(content)
        Return r.ToArray()
    End Function

    Private Shared Function ReadTLV(ByVal data As Byte(), ByRef pos As Integer, ByVal expectedTag As Byte) As Byte()
        If pos + 2 > data.Length OrElse data(pos) <> expectedTag Then Throw New FormatException("unexpected tag")
        pos += 1
        Dim n As Integer = data(pos)
        pos += 1
        If n >= &H80 Then
            Dim count As Integer = n And &H7F
            If count < 1 OrElse count > 3 OrElse pos + count > data.Length Then Throw New FormatException("bad length")
            n = 0
            For i As Integer = 1 To count
                n = (n << 8) Or data(pos)
                pos += 1
            Next
        End If
        If pos + n > data.Length Then Throw New FormatException("truncated")
        Dim content(n - 1) As Byte
        Array.Copy(data, pos, content, 0, n)
        pos += n
        Return content
    End Function

    Private Shared Function EncodeInteger(ByVal value As Long) As Byte()
        Dim bytes As New List(Of Byte)
        Do
            bytes.Insert(0, CByte(value And &HFF))
            value >>= 8
        Loop Until (value = 0 AndAlso (bytes(0) And &H80) = 0) OrElse (value = -1 AndAlso (bytes(0) And &H80) <> 0)
        Return bytes.ToArray()
    End Function

    Private Shared Function DecodeInteger(ByVal content As Byte()) As Long
        If content.Length = 0 OrElse content.Length > 8 Then Throw New FormatException("bad integer")
        Dim value As Long = If((content(0) And &H80) <> 0, -1L, 0L)
        For Each b As Byte In content
            value = (value << 8) Or b
        Next
        Return value
    End Function

    Private Shared Function EncodeOID(ByVal oid As String) As Byte()
        Dim arcs As Long() = Array.ConvertAll(oid.Split("."c), Function(s As String) Long.Parse(s))
        If arcs.Length < 2 Then Throw New FormatException("OID needs two arcs: " & oid)
        Dim r As New List(Of Byte)
        For i As Integer = 1 To arcs.Length - 1
            ' the first two arcs share one number
            Dim arc As Long = If(i = 1, arcs(0) * 40 + arcs(1), arcs(i))
            Dim chunk As New List(Of Byte)
            chunk.Add(CByte(arc And &H7F))
            arc >>= 7
            While arc > 0
                chunk.Insert(0, CByte((arc And &H7F) Or &H80))
                arc >>= 7
            End While
            r.AddRange(chunk)
        Next
        Return r.ToArray()
    End Function

    Private Shared Function DecodeOID(ByVal content As Byte()) As String
        Dim arcs As New List(Of Long)
        Dim arc As Long = 0
        For Each b As Byte In content
            arc = (arc << 7) Or (b And &H7F)
            If (b And &H80) = 0 Then
                If arcs.Count = 0 Then
                    arcs.Add(Math.Min(arc \ 40, 2))
                    arcs.Add(arc - arcs(0) * 40)
                Else
                    arcs.Add(arc)
                End If
                arc = 0
            End If
        Next
        Return String.Join(".", arcs)
    End Function
End Class
