Imports System.Net.Sockets
Imports System.Net
Imports System.Threading
Imports PlayerMP7XX
Imports System.Threading.WaitHandle

Public Class Scanner
    Public Class ScannedPlayer
        Public Ip As String = ""
        Public MAC As String = ""
        Public Sub New(ByVal ipstring As String, ByVal MACstring As String)
            Ip = ipstring
            MAC = MACstring
        End Sub
    End Class

    'get list of all IPs and masks that this computer has
    Public Class IPandMask
        Public IP As IPAddress
        Public Mask As IPAddress
    End Class

    Public Shared Function GetIPV4_IPsAndMasks() As List(Of IPandMask)
        Dim adapters As System.Net.NetworkInformation.NetworkInterface() = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces() 'get list of adapters
        Dim candidate As New List(Of IPandMask)
        If adapters Is Nothing Then Return candidate
        If adapters.Length < 1 Then Return candidate
        For Each adapter As System.Net.NetworkInformation.NetworkInterface In adapters 'loop all adapters
            Dim colllectionOfIPs As System.Net.NetworkInformation.UnicastIPAddressInformationCollection = adapter.GetIPProperties.UnicastAddresses 'get list of IPs
            If colllectionOfIPs Is Nothing Then Continue For
            For Each ipx As System.Net.NetworkInformation.UnicastIPAddressInformation In colllectionOfIPs 'loop all IPs
                If ipx.Address.AddressFamily = AddressFamily.InterNetwork Then    'only get ipv4 addresses
                    Dim toAdd As New IPandMask
                    toAdd.IP = ipx.Address
                    If toAdd.IP.AddressFamily = AddressFamily.InterNetwork Then
                        ' Addresses without a mask are skipped because no broadcast address can be
                        ' computed for them.
                        If Not IsNothing(ipx.IPv4Mask) Then
                            toAdd.Mask = ipx.IPv4Mask
                            candidate.Add(toAdd)
                        End If
                    End If
                End If
            Next
        Next
        Return candidate
    End Function

    'The idea is to broadcast SNMP request to specific range of IPs in the LAN. The range depends on subnet mask specific per IP.
    '
    'We can have several IPs in LAN, both virtual and physical. They have different IPs and usually masks, and we need to work with each of them
    'separately. However, network that corresponds to each IP can overlap with the network corresponding to one of the other IPs. To prevent
    'duplicate scan that can mixes thinks up, we only scan every network once

    Private playerList As New Concurrent.ConcurrentQueue(Of ScannedPlayer)
    Public Function PerformScan(ByVal timeout As Integer, ByVal secureCode As String) As ScannedPlayer()
        Dim myAddies As List(Of IPandMask) = GetIPV4_IPsAndMasks()
        Dim scanned As New List(Of String)
        Dim reqId As Integer = New Random().Next
        Dim resetEvents As New List(Of ManualResetEvent)
        Dim scanTimeout As Integer = 5000
        ' A timeout outside 500 to 10000 ms falls back to 5000 ms.
        If (timeout >= 500 And timeout <= 10000) Then scanTimeout = timeout

        'Flush queue
        Dim plr As ScannedPlayer = Nothing
        ' The queue belongs to the instance and outlives a scan, so earlier results are cleared
        ' before this one starts.
        Do While playerList.TryDequeue(plr) : Loop

        If myAddies.Count = 0 Then
            Return playerList.ToArray
        Else
            For Each ipm As IPandMask In myAddies
                Dim rawPacket As Byte() = (New SNMPCommanderNTW).Make2CPacket("1.3.6.1.4.1.38010.3.1.8.0", reqId)
                Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
                s.EnableBroadcast = True
                s.Close()
                'FO-67880
                If ipm.IP.ToString = "127.0.0.1" Then
                    Continue For
                End If
                Dim broadcast As IPAddress = CalculateBroadcastIP(ipm)
                ' Addresses on the same subnet give the same broadcast string, so each network is
                ' scanned once.
                If Not scanned.Contains(broadcast.ToString) Then
                    scanned.Add(broadcast.ToString)
                    Dim args As New IPScanArgs(broadcast, scanTimeout, "", reqId)
                    resetEvents.Add(args.resetEvent)
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf run_single_ip_scan, args)
                End If
            Next
            ' Blocks until every subnet scan has either failed to send or timed out waiting for
            ' answers.
            If resetEvents.Count > 0 Then WaitAll(resetEvents.ToArray)
            For Each ev As ManualResetEvent In resetEvents
                ev.Close()
            Next
            Return playerList.ToArray
        End If
    End Function

    Private Class IPScanArgs
        Public broadcast As IPAddress
        Public resetEvent As New ManualResetEvent(False)
        Public timeout As Integer = 1000
        Public secureCode As String = ""
        Public reqId As Integer = 0
        Public Sub New(ByVal broadcastIP As IPAddress, ByVal timeout As Integer, ByVal secureCode As String, ByVal reqId As Integer)
            broadcast = broadcastIP
            Me.timeout = timeout
            Me.secureCode = secureCode
            Me.reqId = reqId
        End Sub
    End Class

    Private Shared Function CalculateBroadcastIP(ByVal ipm As IPandMask) As IPAddress
        Dim ip As IPAddress = ipm.IP
        Dim mask As IPAddress = ipm.Mask
        Dim ipAddr As UInt32 = BitConverter.ToUInt32(ip.GetAddressBytes, 0)      'IP address as 32-bit
        Dim maskAddr As UInt32 = BitConverter.ToUInt32(mask.GetAddressBytes, 0)  'Mask as 32-bit
        Dim BroadcastAddr As UInt32 = (Not maskAddr) Or ipAddr       'BroadcastAddr as 32-bit
        Return New IPAddress(BitConverter.GetBytes(BroadcastAddr))
    End Function

    'This is the function that performs the scan itselft. One function execution performs one scan over
    'subnetwork specified by the broadcast ip (calculated elsewhere) and sets resetEvent on completion.
    'The results of the scan recived by other threads are added to playerList
    Private Sub run_single_ip_scan(ByVal obj As Object)

        Dim args As IPScanArgs = DirectCast(obj, IPScanArgs) 'Convert object to our special type
        Dim broadcast As IPAddress = args.broadcast
        Dim timeout As Integer = args.timeout
        Dim reqId As Integer = args.reqId
        Dim client As UdpClient = Nothing
        Dim snmp As New SNMPCommanderNTW

        'send request
        Dim rawPacket As Byte() = snmp.Make2CPacket("1.3.6.1.4.1.38010.3.1.8.0", reqId)
        Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
        s.EnableBroadcast = True
        s.Close()
        Try
            ' Port 161 is the standard SNMP agent port.
            Dim remoteEP As New IPEndPoint(broadcast, 161)
            client = New UdpClient
            client.EnableBroadcast = True
            client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            ' The timeout applies to each Receive call, so every answer that arrives restarts the
            ' wait and a stream of answers lengthens the scan.
            client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, args.timeout)
            client.Send(rawPacket, rawPacket.Length, remoteEP)
        Catch ex As Exception
            ' The event must be set even when sending fails, or WaitAll in PerformScan would block
            ' forever.
            args.resetEvent.Set()
            If Not IsNothing(client) Then client.Close()
            Exit Sub
        End Try

        'receive answers
        Dim recievedFrom As New IPEndPoint(IPAddress.Any, 0)
        Dim timedOut As Boolean = False
        Try
            While timedOut = False
                ' Receive throws once the receive timeout passes with no answer. That exception is
                ' what ends this loop, and Finally then closes the client and signals the caller.
                Dim rawData As Byte() = client.Receive(recievedFrom)
                Dim decoded As SNMPResult = snmp.Decode2CPacket(rawData)
                If decoded.ErrorType = SNMPErrorType.[OK] Then
                    Dim mac As String = ""
                    For Each c In decoded.resultMessage
                        ' Each element becomes at least two uppercase hex digits, e.g. 10 becomes
                        ' "0A".
                        mac &= Convert.ToInt16(c).ToString("X2")
                    Next
                    Dim ip As String = recievedFrom.ToString
                    Dim clean As Integer = ip.IndexOf(":"c)
                    ' The endpoint text is "address:port", so everything from the colon on is
                    ' dropped, leaving only the IPv4 address.
                    If (clean <> -1) Then ip = ip.Remove(clean)
                    Dim sp As New ScannedPlayer(ip, mac)
                    ' Several worker threads enqueue at once, which is why the list is a
                    ' ConcurrentQueue.
                    playerList.Enqueue(sp)
                End If
            End While
        Catch ex As Exception
            'nothing
        Finally
            client.Close()
            ' This runs on every exit after the send, so each queued scan signals exactly once.
            args.resetEvent.Set()
        End Try

    End Sub

End Class
