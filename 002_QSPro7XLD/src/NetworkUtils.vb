Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.IO

Partial Class NetworkUtils


    ''' <summary>
    ''' ICMP packet (with everything in put into the IP data segment
    ''' </summary>
    Public Class IcmpPacket
        ''' <summary>
        ''' Serialize writes these fields in declaration order: 1 + 1 + 2 + 2 + 2 bytes of header,
        ''' then Data. The multi-byte fields go out in host byte order through BitConverter.
        ''' </summary>
        Public Type As Byte
        Public SubCode As Byte
        Public CheckSum As UInt16
        Public Identifier As UInt16
        Public SequenceNumber As UInt16
        Public Data() As Byte
    End Class


    ''' <summary> Internet Protocols that are most often encountered. </summary>
    Public Enum Protocol
        TCP = 6
        UDP = 17
        Unknown = -1
    End Enum


    ''' <summary> Gathers together the data that makes up an IP header.  I only
    ''' care about a few (no-one else would be able to read my data on the net).
    '''  All of the properties are read-only; to set the header data, pass
    '''    an array of bytes obtained from a read of the raw socket connection.</summary>
    ''' 
    Public Class IPHeader

        ''' <summary> IP header information as extracted from 'data' </summary>
        Private byVersionAndHeaderLength As Byte
        Private byDifferentiatedServices As Byte
        Private usTotalLength As UInt16
        Private usIdentification As UInt16
        Private usFlagsAndOffset As UInt16
        Private byTTL As Byte
        Private byProtocol As Byte
        Private sChecksum As Int16
        Private uiSourceIPAddress As UInt32
        Private uiDestinationIPAddress As UInt32
        Private byHeaderLength As Byte
        Private byIPData(4095) As Byte


        Public Sub New()
            Me.byVersionAndHeaderLength = 0
            Me.byDifferentiatedServices = 0
            Me.usTotalLength = 0
            Me.usIdentification = 0
            Me.usFlagsAndOffset = 0
            Me.byTTL = 0
            Me.byProtocol = 0
            Me.sChecksum = 0
            Me.uiSourceIPAddress = 0
            Me.uiDestinationIPAddress = 0
            Me.byHeaderLength = 0
        End Sub


        ''' <summary> Taking in an array of bytes, build an IPHeader object
        ''' from the bytes received. </summary>
        ''' 
        Public Sub New(ByVal byBuffer() As Byte, ByVal nReceived As Integer)
            ' Only the fixed 20-byte part is read field by field. Any options are skipped, because
            ' the data copy starts at the stated header length rather than at byte 20.
            Try
                Dim memoryStream As New MemoryStream(byBuffer, 0, nReceived)
                Dim binaryReader As New BinaryReader(memoryStream)

                ' The data is stored in the array in "Little Endian" format, meaning the
                '   Least Significant Byte (LSB) is in the lowest memory address of the
                '   system; most (all?) Intel CPU's (and clones) use LE.  However, the
                '   network follows "Big Endian" or Most Significant Byte (MSB) first.
                '   The .NET framework provides a method to convert the order of bytes
                '   in a 2- or 4-byte integer.

                Me.byVersionAndHeaderLength = binaryReader.ReadByte()
                Me.byDifferentiatedServices = binaryReader.ReadByte()
                ' ReadInt16 returns a signed Short, so values at or above 0x8000 come back
                ' negative. lUnsigned adds 65536 to them; wire bytes FF 00 give -256, which
                ' becomes 65280.
                Me.usTotalLength = lUnsigned(IPAddress.NetworkToHostOrder(binaryReader.ReadInt16()))
                Me.usIdentification = lUnsigned(IPAddress.NetworkToHostOrder(binaryReader.ReadInt16()))
                Me.usFlagsAndOffset = lUnsigned(IPAddress.NetworkToHostOrder(binaryReader.ReadInt16()))
                Me.byTTL = binaryReader.ReadByte()
                Me.byProtocol = binaryReader.ReadByte()
                Me.sChecksum = IPAddress.NetworkToHostOrder(binaryReader.ReadInt16())
                ' Addresses are read without a byte swap. The IPAddress(Long) constructor takes
                ' the octets in memory order, which is the order they arrived in.
                Dim addressUInt32 As UInt32 = binaryReader.ReadUInt32()
                Me.uiSourceIPAddress = addressUInt32
                Me.uiDestinationIPAddress = binaryReader.ReadUInt32()

                ' Worked example: 0x45 shifted left in a Byte drops the version and gives 0x50.
                ' Shifting right gives 0x05, and 5 words times 4 is 20 bytes.
                Me.byHeaderLength = Me.byVersionAndHeaderLength
                ' Version is the high 4 bits
                Me.byHeaderLength <<= 4
                ' Header length is the low 4 bits (count of 32-bit words)
                Me.byHeaderLength >>= 4
                ' Convert (word count) -> (byte count); this leaves byHeaderLength the
                '   same as the actual (byte count)
                Me.byHeaderLength = Me.byHeaderLength * 4

                ' The data buffer (the IP data, not the Icmp data) is the total data
                '   length less the number of header bytes.
                Array.Copy(byBuffer, CInt(Me.byHeaderLength), Me.byIPData, 0, Me.usTotalLength - Me.byHeaderLength)

            Catch ex As Exception
                ' Failures are shown to the user, not thrown, so the caller always gets an object.
                ' Any field not yet read keeps its default of zero.
                CodeProject.Dialog.MsgBox.Show(My.Forms.Main, ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Sub


        ''' <summary> IP v4 or v6? </summary>
        Public ReadOnly Property Version() As String
            Get
                If (Me.byVersionAndHeaderLength >> 4) = 4 Then
                    Return "IP v4"
                ElseIf (Me.byVersionAndHeaderLength >> 4) = 6 Then
                    Return "IP v6"
                Else
                    Return "Unknown"
                End If
            End Get
        End Property


        ''' <summary> Length of the IP header in bytes.  Typically 20 (5 4-byte words) </summary>
        Public ReadOnly Property HeaderLength() As String
            Get
                Return Me.byHeaderLength.ToString()
            End Get
        End Property


        ''' <summary> Length of the 1 data packet. </summary>
        Public ReadOnly Property MessageLength() As UInt16
            Get
                ' Example: 60 total minus a 20-byte header gives 40.
                Return (Me.usTotalLength - Me.byHeaderLength)
            End Get
        End Property


        ''' <summary> Type of service field. </summary>
        Public ReadOnly Property DifferentiatedServices() As String
            Get
                Return [String].Format("0x{0:x2} ({1})", Me.byDifferentiatedServices, Me.byDifferentiatedServices)
            End Get
        End Property


        ''' <summary> IP flags value.  May not be populated. </summary>
        Public ReadOnly Property Flags() As String
            Get
                ' Get the 3 highest order bits
                Select Case (Me.usFlagsAndOffset >> 13)
                    ' 0x4000 shifts down to 2 and 0x2000 shifts down to 1. Any other combination,
                    ' for example both bits set (3), is shown as its number.
                    Case 2
                        Return "Don't fragment"
                    Case 1
                        Return "More fragments to come"
                    Case Else
                        Return CInt(Me.usFlagsAndOffset >> 13).ToString()
                End Select
            End Get
        End Property


        ''' <summary> Fragment offset.  May not be present. </summary>
        Public ReadOnly Property FragmentationOffset() As String
            Get
                ' The shift runs on a UInt16, so the three flag bits fall off before the value
                ' widens to Integer. 0x2005 becomes 0x0028, then 5 after the right shift. Doing
                ' the shift on an Integer would keep the flags.
                Dim nOffset As Integer = (Me.usFlagsAndOffset << 3)
                ' Get 13 lowest order bits
                nOffset >>= 3
                Return (nOffset).ToString()
            End Get
        End Property


        ''' <summary> Time To Live; the number of hops this packet has experienced. </summary>
        Public ReadOnly Property TTL() As String
            Get
                Return Me.byTTL.ToString()
            End Get
        End Property


        ''' <summary> Protocol type contained in this header </summary>
        Public ReadOnly Property ProtocolType() As Protocol
            Get
                ' Any other protocol number, ICMP's 1 included, maps to Unknown.
                If Me.byProtocol = 6 Then
                    Return Protocol.TCP
                ElseIf Me.byProtocol = 17 Then
                    Return Protocol.UDP
                Else
                    Return Protocol.Unknown
                End If
            End Get
        End Property


        ''' <summary> Header checksum </summary>
        Public ReadOnly Property Checksum() As String
            Get
                ' x2 is only a minimum width; a 16-bit value prints up to four hex digits.
                Return [String].Format("0x{0:x2}", Me.sChecksum)
            End Get
        End Property


        ''' <summary> Source address </summary>
        Public ReadOnly Property SourceAddress() As IPAddress
            Get
                Return New IPAddress(Me.uiSourceIPAddress)
            End Get
        End Property


        ''' <summary> Destination address </summary>
        Public ReadOnly Property DestinationAddress() As IPAddress
            Get
                Return New IPAddress(Me.uiDestinationIPAddress)
            End Get
        End Property


        ''' <summary> Actual length of the datagram, header plus data </summary>
        Public ReadOnly Property TotalLength() As String
            Get
                Return Me.usTotalLength.ToString()
            End Get
        End Property


        ''' <summary> Identification value, generally unique </summary>
        Public ReadOnly Property Identification() As String
            Get
                Return Me.usIdentification.ToString()
            End Get
        End Property


        ''' <summary> The Data! </summary>
        Public ReadOnly Property Data() As Byte()
            Get
                Return Me.byIPData
            End Get
        End Property

        ''' <summary>
        ''' Maps -32768..-1 onto 32768..65535 (for example, -1 becomes 65535). Anything still
        ''' outside 0..65535 is reported and returns 0.
        ''' </summary>
        Private Shared Function lUnsigned(ByVal nSignedInt As Integer) As Long
            Dim lUnsignedInt As Long

            If nSignedInt < 0 Then
                lUnsignedInt = nSignedInt + 65536
            Else
                lUnsignedInt = nSignedInt
            End If

            If lUnsignedInt > 65535 Or lUnsignedInt < 0 Then
                CodeProject.Dialog.MsgBox.Show(My.Forms.Main, "Error in conversion from nSigned to Unsigned Integer", "")
                lUnsignedInt = 0
            End If

            Return lUnsignedInt
        End Function
    End Class


    Public Class Pinger
        Private Const SOCKET_ERROR As Integer = -1
        Private Const ICMP_ECHO As Integer = 8

        ''' <summary>
        ''' Starts as an empty header, so PingResults is never Nothing before the first ping.
        ''' </summary>
        Dim LastIPH As New IPHeader

        ''' <summary>
        ''' Returns the round trip in milliseconds, or -1 (SOCKET_ERROR) on a missing host, a
        ''' serialization mismatch or any receive failure. A raw ICMP socket needs administrator
        ''' rights on Windows.
        ''' </summary>
        Function GetPingTime(ByVal host As String) As Integer
            Dim Start As Integer = 0
            Dim recvbuf As Integer = 0
            Dim SendPacket As New IcmpPacket
            Dim Pingtime As Integer

            If host Is Nothing Then Return SOCKET_ERROR

            Dim icmpSocket As NET.Sockets.Socket = New Socket _
            (AddressFamily.InterNetwork, SocketType.Raw, ProtocolType.Icmp)
            Try
            ' A reply slower than 5000 ms makes ReceiveFrom throw; the Catch below turns that into
            ' -1.
            icmpSocket.ReceiveTimeout = 5000

            Dim hostDNS As IPHostEntry = Dns.GetHostByName(host) 'NOTE: Obsolete

            If hostDNS Is Nothing Then Return SOCKET_ERROR


            ' Only the first resolved address is pinged.
            Dim EndPointConnection As EndPoint = New IPEndPoint(hostDNS.AddressList(0), 0)
            Dim hostData As IPHostEntry = Dns.GetHostByName(Dns.GetHostName())
            ' ReceiveFrom takes this ByRef and overwrites it with the sender of the datagram.
            Dim messageEndPoint As Net.EndPoint = New IPEndPoint(hostData.AddressList(0), 0)
            Dim PacketSize As Integer = 0
            Dim RecvLoopCount As Integer = 0

            ' The body runs exactly once, because RecvLoopCount is 1 after the first pass.
            Do
                With SendPacket
                    .Type = ICMP_ECHO
                    .SubCode = 0
                    ' The checksum field must be zero while the checksum is computed over the
                    ' packet.
                    .CheckSum = UInt16.Parse("0")
                    .Identifier = UInt16.Parse("45")
                    .SequenceNumber = UInt16.Parse("0")
                    Dim PingData As Integer = 32
                    .Data = New Byte(PingData - 1) {}

                    Dim i As Integer
                    For i = 0 To PingData - 1
                        .Data(i) = CByte(Asc("#"c))
                    Next

                    ' 8 header bytes plus 32 data bytes gives 40. The size is kept even because
                    ' the checksum sums 16-bit words.
                    PacketSize = PingData + 8
                    If PacketSize Mod 2 = 1 Then
                        PacketSize += 1
                    End If

                    Dim PacketData(PacketSize - 1) As Byte
                    Dim nPacketData As Integer = 0

                    ' This first pass, with a zero checksum, only feeds the checksum; SendData is
                    ' rebuilt below with the real value.
                    nPacketData = Serialize(SendPacket, PacketData, PacketSize, PingData)

                    If nPacketData = SOCKET_ERROR Then
                        Return nPacketData
                    End If

                    ' 40 bytes gives Ceiling(40 / 2) = 20 words.
                    Dim nWords As Integer = System.Convert.ToInt32(Math.Ceiling(System.Convert.ToDouble(nPacketData) / 2))
                    Dim PacketWord(nWords - 1) As UShort
                    Dim i2 As Integer
                    Dim j As Integer = 0
                    For i2 = 0 To nWords - 1
                        ' Words are read in host byte order. The one's-complement sum does not
                        ' depend on byte order, and GetBytes writes it back in the same order, so
                        ' the bytes on the wire come out right.
                        PacketWord(i2) = BitConverter.ToUInt16(PacketData, j)
                        j += 2
                    Next

                    Dim cksum As UInt16 = checksum(PacketWord, nWords)
                    SendPacket.CheckSum = cksum

                    Dim SendData(PacketSize - 1) As Byte
                    nPacketData = Serialize(SendPacket, SendData, PacketSize, PingData)

                    If nPacketData = SOCKET_ERROR Then
                        Return nPacketData
                    End If

                    ' TickCount only moves at the system timer's resolution, so short round trips
                    ' are measured coarsely.
                    Start = Environment.TickCount
                    If (recvbuf = icmpSocket.SendTo(SendData, PacketSize, SocketFlags.None, EndPointConnection)) = SOCKET_ERROR Then
                        Return SOCKET_ERROR
                    End If
                    ' A raw IPv4 socket delivers the IP header in front of the ICMP reply; 256
                    ' bytes covers the 60-byte echo reply.
                    Dim ReceiveData(255) As Byte
                    recvbuf = 0
                    Try
                        Dim ihl As Integer = 0
                        Do
                            If Environment.TickCount - Start > icmpSocket.ReceiveTimeout Then Return SOCKET_ERROR
                            recvbuf = icmpSocket.ReceiveFrom(ReceiveData, 256, SocketFlags.None, messageEndPoint)
                            ihl = (ReceiveData(0) And &HF) * 4
                        Loop Until recvbuf >= ihl + 8 AndAlso ReceiveData(ihl) = 0 AndAlso BitConverter.ToUInt16(ReceiveData, ihl + 4) = SendPacket.Identifier
                        Dim DataIPH As New IPHeader(ReceiveData, recvbuf)
                        LastIPH = DataIPH
                    Catch ex As Exception
                        Return SOCKET_ERROR
                    End Try

                    If recvbuf = SOCKET_ERROR Then
                        Pingtime = SOCKET_ERROR
                    Else
                        Pingtime = Environment.TickCount - Start
                    End If
                    RecvLoopCount += 1
                End With
            Loop While RecvLoopCount <= 0
            Return Pingtime
            Finally
                icmpSocket.Close()
            End Try
        End Function

        ''' <summary>
        ''' Returns the byte count written, or -1 when it differs from PacketSize. Example: 1 + 1 +
        ''' 2 + 2 + 2 + 32 = 40.
        ''' </summary>
        Private Function Serialize(ByVal packet As IcmpPacket, ByVal Buffer() As Byte, ByVal PacketSize As Integer, ByVal PingData As Integer) As Integer
            Dim i As Integer = 0
            Dim Type(0) As Byte : Type(0) = packet.Type
            Dim SubCode(0) As Byte : SubCode(0) = packet.SubCode
            Dim CheckSum As Byte() = BitConverter.GetBytes(packet.CheckSum)
            Dim Identifier As Byte() = BitConverter.GetBytes(packet.Identifier)
            Dim SequenceNumber As Byte() = BitConverter.GetBytes(packet.SequenceNumber)
            Array.Copy(Type, 0, Buffer, i, Type.Length) : i += Type.Length
            Array.Copy(SubCode, 0, Buffer, i, SubCode.Length) : i += SubCode.Length
            Array.Copy(CheckSum, 0, Buffer, i, CheckSum.Length) : i += CheckSum.Length
            Array.Copy(Identifier, 0, Buffer, i, Identifier.Length) : i += Identifier.Length
            Array.Copy(SequenceNumber, 0, Buffer, i, SequenceNumber.Length) : i += SequenceNumber.Length
            Array.Copy(packet.Data, 0, Buffer, i, PingData) : i += PingData

            If i <> PacketSize Then Return SOCKET_ERROR

            Return i
        End Function

        ''' <summary>
        ''' One's-complement checksum: sum the words, fold the carries back into 16 bits, then
        ''' invert.
        ''' </summary>
        Private Function checksum(ByVal buffer As UInt16(), ByVal size As Integer) As UInt16
            Dim cksum As Integer = 0
            Dim i As Integer = 0

            While size > 0
                Dim temp = buffer(i)
                cksum += Convert.ToInt32(buffer(i))
                i += 1
                size -= 1
            End While

            ' Example: 0x12345 folds to 0x1 + 0x2345 = 0x2346.
            cksum = (cksum >> 16) + (cksum And &HFFFF)

            ' Adds any carry produced by the first fold.
            cksum += (cksum >> 16)

            ' Not on an Integer gives a negative number. For 0x2346 (9030) that is -9031.
            cksum = Not cksum

            ' lUnsigned adds 65536, so -9031 becomes 56505 (0xDCB9), which equals 0xFFFF - 0x2346.
            Dim answer As UInt16 = Convert.ToUInt16(lUnsigned(cksum))

            Return answer
        End Function

        ''' <summary>
        ''' Header of the last reply received. It stays as the empty header until a receive
        ''' succeeds.
        ''' </summary>
        Public ReadOnly Property PingResults As IPHeader
            Get
                Return LastIPH
            End Get
        End Property

        Private Shared Function lUnsigned(ByVal nSignedInt As Integer) As Long
            Dim lUnsignedInt As Long

            If nSignedInt < 0 Then
                lUnsignedInt = nSignedInt + 65536
            Else
                lUnsignedInt = nSignedInt
            End If

            If lUnsignedInt > 65535 Or lUnsignedInt < 0 Then
                CodeProject.Dialog.MsgBox.Show(My.Forms.Main, "Error in conversion from nSigned to Unsigned Integer", "")
                lUnsignedInt = 0
            End If

            Return lUnsignedInt
        End Function
    End Class
End Class
