' Maps IPv4 addresses to MAC addresses through the Windows IP Helper functions, and finds local
' IPv4 addresses through the .NET network-interface APIs. GetRemoteMACAddress and ARPPing resolve
' a single address with SendARP and format the six returned bytes through MakeMacAddress.
' GetArpTable instead copies the whole cached table out of unmanaged memory into IpToMacAddress
' objects. DetermineLocalIP chains GetIPsAndMasks and CompareSubnet to pick the local address on
' the same subnet as a given address. IPConvert and ShowNetworkInterfaces stand alone.
Imports System.Runtime.InteropServices
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

''' <summary>
''' A class to house numerous networking utility functions
''' </summary>
Partial Class NetworkUtils
    Const NO_ERROR = 0

    '==============================================================================================
    '******* FRONT DECLS
    Private Structure MIB_IPNETROW
        ''' <summary>
        ''' PtrToStructure reads these fields in sequence, so their order and sizes must match the
        ''' native row: index, address length, an 8-byte physical address, the IPv4 address, then
        ''' the entry type.
        ''' </summary>
        Public dwIndex As Integer
        Public dwPhysAddrLen As Integer

        ''' <summary>
        ''' SizeConst keeps the 8 bytes inline, so every row has the same marshalled size; only the
        ''' first dwPhysAddrLen bytes hold the address.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Public bPhysAddr As Byte()
        Public dwAddr As Integer
        Public dwType As Integer
    End Structure

    ''' <summary>
    ''' Called first with a null buffer so that pdwSize receives the byte count needed, then again
    ''' with a buffer of that size; bOrder False leaves the rows unsorted.
    ''' </summary>
    Public Declare Function GetIpNetTable Lib "Iphlpapi" (ByVal pIpNetTable As IntPtr, ByRef pdwSize As Long, ByVal bOrder As Boolean) As Integer

    ''' <summary>
    ''' Returns 0 on success, with pMacAddr filled and PhyAddrLen set to the byte count written;
    ''' addresses are passed as UInt32 values built from the address bytes.
    ''' </summary>
    Private Declare Function SendARP Lib "iphlpapi.dll" (ByVal DestIP As UInt32, ByVal SrcIP As UInt32, ByVal pMacAddr() As Byte, ByRef PhyAddrLen As Integer) As Integer

    Public Shared Function GetRemoteMACAddress(ByVal sRemoteIP As String, ByRef sRemoteMacAddress As String, ByVal sDelimiter As String) As Boolean
        Dim RemoteIP As IPAddress
        Dim uRemoteIP As UInt32
        Dim RemoteMac(5) As Byte
        Dim MacLen As Long

        ' Convert String to IP
        Try
            RemoteIP = IPAddress.Parse(sRemoteIP)
        Catch e As Exception
            Return False
        End Try

        ' BitConverter reads the four address bytes in machine order, so on a little-endian host
        ' the bytes stay in network order in memory; for an IPv6 address only its first four bytes
        ' are read.
        uRemoteIP = BitConverter.ToUInt32(RemoteIP.GetAddressBytes(), 0)

        If uRemoteIP <> 0 Then
            ' MacLen tells SendARP how large RemoteMac is (six bytes).
            MacLen = 6
            If SendARP(uRemoteIP, 0, RemoteMac, MacLen) = 0 Then
                sRemoteMacAddress = MakeMacAddress(RemoteMac, sDelimiter)
                Return True
            End If
            Return False
        End If
        Return False
    End Function

    Private Shared Function MakeMacAddress(ByVal b() As Byte, ByVal sDelim As String) As String
        On Error GoTo L1
        Dim S As String = ""
        Dim i As Long


        ' Only a six-byte array is formatted; any other length returns an empty string. Hex drops
        ' leading zeros, so "00" is prefixed and two characters kept: byte 10 gives "A", then
        ' "00A", then "0A".
        If UBound(b) = 5 Then
            For i = 0 To 4
                S = S & Right("00" & Hex(b(i)), 2) & sDelim
            Next i
            S = S & Right("00" & Hex(b(5)), 2)
        End If

        Return S
L0:
        Exit Function
L1:
        ' A runtime error yields this text instead of an exception, so callers still return True
        ' with it as the MAC.
        MakeMacAddress = "(error building MAC address)"
        Resume L0
    End Function
    ' A function to convert a regular string IP address into a computer value (and back again)
    Public Shared Function IPConvert(ByVal IPAddress)
        Dim i As Integer
        ' If a numeric value has been passed, work out the IP address
        If IsNumeric(IPAddress) Then
            IPConvert = "0.0.0.0"
            For i = 1 To 4
                Dim NewOct As Integer = Int(IPAddress / (256 ^ (4 - i)))
                IPAddress = IPAddress - (NewOct * (256 ^ (4 - i)))
                If NewOct > 255 Then
                    ' Bad vibes, this is a bogus IP address :-(
                    IPConvert = "0.0.0.0"
                    Return IPConvert
                Else
                    If i = 1 Then
                        IPConvert = NewOct
                    Else
                        IPConvert = IPConvert & "." & NewOct
                    End If
                End If
            Next
        ElseIf UBound(Split(IPAddress, ".")) = 3 Then
            Dim LastPoint As Integer = 0
            Dim NextPoint As Integer
            For i = 1 To 4
                NextPoint = InStr(LastPoint + 1, IPAddress, ".", vbTextCompare)
                ' The last octet has no dot after it, so its end is set one past the string
                ' length.
                If i = 4 Then NextPoint = Len(IPAddress) + 1
                Dim NewOct As Integer = Int(Mid(IPAddress, LastPoint + 1, NextPoint - LastPoint - 1))
                If NewOct > 255 Then
                    ' Bad vibes, this is a bogus IP address :-(
                    IPConvert = "0"
                    Return IPConvert
                Else
                    LastPoint = NextPoint
                    IPConvert = ((NewOct Mod 256) * (256 ^ (4 - i))) + IPConvert
                End If
            Next i
        End If

        IPConvert = IPConvert

        Return IPConvert
    End Function


    Public Class IpToMacAddress
        Private m_IpAddress As IPAddress
        Private m_MacAddress As Byte()

        Public ReadOnly Property IpAddress() As IPAddress
            Get
                Return m_IpAddress
            End Get
        End Property

        Public ReadOnly Property MacAddress() As Byte()
            Get
                Return m_MacAddress
            End Get
        End Property

        Public Sub New(ByVal ip As IPAddress, ByVal mac As Byte())
            m_IpAddress = ip
            m_MacAddress = mac
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("IP={0} MAC={1}", _
            m_IpAddress, BitConverter.ToString(m_MacAddress))
        End Function
    End Class

    ' Read the ARP table
    Public Shared Function GetArpTable() As List(Of IpToMacAddress)
        Dim buffer As IntPtr = IntPtr.Zero
        Dim result As New List(Of IpToMacAddress)()

        Try
            Dim size As Integer = 0
            ' This first call only fills size; its return value is ignored.
            GetIpNetTable(IntPtr.Zero, size, False)

            buffer = Marshal.AllocCoTaskMem(size)

            Dim retVal As Integer = GetIpNetTable(buffer, size, False)
            ' 122 is ERROR_INSUFFICIENT_BUFFER: the table grew, so size now holds the new byte count.
            Do While retVal = 122
                Marshal.FreeCoTaskMem(buffer)
                ' Zeroing buffer before reallocating keeps the Finally block from freeing the old
                ' block a second time if AllocCoTaskMem throws.
                buffer = IntPtr.Zero
                buffer = Marshal.AllocCoTaskMem(size)
                retVal = GetIpNetTable(buffer, size, False)
            Loop
            If retVal <> NO_ERROR Then
                Return result
            End If

            ' The table begins with an Int32 row count, followed directly by the rows.
            Dim rows As Integer = Marshal.ReadInt32(buffer)

            ' Marshal.SizeOf on an Integer is 4, so nextRow points just past the count.
            Dim nextRow As New IntPtr(buffer.ToInt64() + Marshal.SizeOf(rows))

            Dim arpTable(rows - 1) As MIB_IPNETROW

            For i As Integer = 0 To rows - 1
                ' Row i starts at nextRow plus i times the marshalled size of MIB_IPNETROW.
                arpTable(i) = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(New System.IntPtr(nextRow.ToInt64() + (i * Marshal.SizeOf(GetType(MIB_IPNETROW)))), GetType(MIB_IPNETROW)), MIB_IPNETROW)

                ' Rows whose type is 2 are left out of the result; every other row is copied.
                If arpTable(i).dwType <> 2 Then
                    ' Only dwPhysAddrLen bytes are kept, so the MAC array length follows the entry
                    ' rather than the fixed 8.
                    Dim mac(arpTable(i).dwPhysAddrLen - 1) As Byte
                    Array.Copy(arpTable(i).bPhysAddr, mac, arpTable(i).dwPhysAddrLen)

                    ' dwAddr holds the address in network order; GetBytes on a little-endian host
                    ' turns it back into bytes in that same order for IPAddress.
                    Dim ip As New IPAddress(BitConverter.GetBytes(arpTable(i).dwAddr))

                    Dim tmp As New IpToMacAddress(ip, mac)

                    result.Add(tmp)
                End If
            Next
        Finally
            'make sure this happens even if we have errors
            If buffer <> IntPtr.Zero Then
                Marshal.FreeCoTaskMem(buffer)
            End If
        End Try

        Return result
    End Function

    ' Perform an ARP Ping
    Public Shared Function ARPPing(ByVal sRemoteIP As String, ByVal sLocalIP As String, ByRef sRemoteMacAddress As String, ByVal sDelimiter As String) As Boolean
        Dim RemoteIP, LocalIP As IPAddress
        Dim uRemoteIP, uLocalIP As UInt32
        Dim RemoteMac(5) As Byte
        Dim MacLen As Long

        Try
            RemoteIP = IPAddress.Parse(sRemoteIP)
            LocalIP = IPAddress.Parse(sLocalIP)
        Catch e As Exception
            Return False
        End Try

        uRemoteIP = BitConverter.ToUInt32(RemoteIP.GetAddressBytes(), 0)
        uLocalIP = BitConverter.ToUInt32(LocalIP.GetAddressBytes(), 0)

        ' Both addresses must be nonzero; the local address is passed as SendARP's source address.
        If uRemoteIP <> 0 AndAlso uLocalIP <> 0 Then
            MacLen = 6
            If SendARP(uRemoteIP, uLocalIP, RemoteMac, MacLen) = 0 Then
                sRemoteMacAddress = MakeMacAddress(RemoteMac, sDelimiter)
                Return True
            End If
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Return an array of available local IP addresses
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetLocalIPs() As IPAddress()
        ' Local addresses come from resolving this machine's own host name through DNS.
        Dim IPH As Net.IPHostEntry = Net.Dns.GetHostEntry(Net.Dns.GetHostName)
        Dim IP As Net.IPAddress
        Dim ValidIPs As New List(Of Net.IPAddress)

        For Each IP In IPH.AddressList
            ' The enum names are compared as strings; AddressFamily and ProtocolFamily both name
            ' IPv4 InterNetwork, so only IPv4 addresses are kept.
            If IP.AddressFamily.ToString = Sockets.ProtocolFamily.InterNetwork.ToString Then
                ValidIPs.Add(IP)
            End If
        Next
        Return ValidIPs.ToArray
    End Function

    ''' <summary>
    ''' Determine which local IP address is on the same subnet as the IP address passed in
    ''' </summary>
    ''' <param name="compareIP"></param>
    ''' <returns></returns>
    Public Shared Function DetermineLocalIP(ByVal compareIP As String) As String
        Dim ip1 As Net.IPAddress
        Dim ipsAndMasks As List(Of IPandMask)

        Try
            ip1 = Net.IPAddress.Parse(compareIP)
        Catch ex As Exception
            ' An unparseable address returns "", the same as when no subnet matches.
            Return ""
        End Try

        ipsAndMasks = GetIPsAndMasks()

        ' The first address in interface enumeration order whose subnet contains the input wins.
        For Each ipMask As IPandMask In ipsAndMasks
            If CompareSubnet(ip1, ipMask.IP, ipMask.Mask) Then
                Return ipMask.IP.ToString
            End If
        Next

        Return ""

    End Function

    Public Shared Function GetIPsAndMasks() As List(Of IPandMask)

        Dim interfaces() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()
        Dim ipsAndMasks As New List(Of IPandMask)

        If interfaces Is Nothing OrElse interfaces.Length < 1 Then
            Return ipsAndMasks
        End If

        For Each i As NetworkInterface In interfaces
            Dim properties As IPInterfaceProperties = i.GetIPProperties
            Dim unicasts As UnicastIPAddressInformationCollection = properties.UnicastAddresses

            If unicasts IsNot Nothing Then
                For Each u As UnicastIPAddressInformation In unicasts
                    If u.Address.AddressFamily = AddressFamily.InterNetwork Then
                        Dim IPandMask As New IPandMask()
                        IPandMask.IP = u.Address

                        ' Addresses without an IPv4 mask are dropped, so every returned entry
                        ' carries both IP and Mask.
                        If Not IsNothing(u.IPv4Mask) Then
                            IPandMask.Mask = u.IPv4Mask
                            ipsAndMasks.Add(IPandMask)
                        End If
                    End If
                Next
            End If
        Next

        Return ipsAndMasks
    End Function

    Public Shared Function CompareSubnet(ByVal ip1 As IPAddress, ByVal ip2 As IPAddress, ByVal subnetMask As IPAddress) As Boolean
        Dim ip1Integer As Byte() = ip1.GetAddressBytes()
        Dim ip2Integer As Byte() = ip2.GetAddressBytes()
        Dim subnetIntegner As Byte() = subnetMask.GetAddressBytes()

        ' Mismatched lengths, such as IPv6 against an IPv4 mask, return False before any byte is
        ' indexed.
        If ip1Integer.Length <> ip2Integer.Length OrElse ip1Integer.Length <> subnetIntegner.Length Then
            Return False
        End If

        For i As Integer = 0 To ip1Integer.Length - 1
            Dim ip1masked As Integer = ip1Integer(i) And subnetIntegner(i)
            Dim ip2masked As Integer = ip2Integer(i) And subnetIntegner(i)
            If ip1masked <> ip2masked Then
                Return False
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Builds a text report with one block per interface: description underlined with "=", type,
    ''' physical address, supported IP versions and each IPv4 address with its mask.
    ''' </summary>
    Public Shared Function ShowNetworkInterfaces() As String
        Dim interfaces() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()
        Dim info As String = ""

        If interfaces Is Nothing OrElse interfaces.Length < 1 Then
            info = "  No network interfaces found."
            Return info
        End If
        info = [String].Format("  Number of interfaces .................... : {0}", interfaces.Length)

        For Each i As NetworkInterface In interfaces
            ' ***** SHOW INTERFACE NAME ****

            Dim properties As IPInterfaceProperties = i.GetIPProperties

            ' ***** SHOW TYPE AND STATUS *****

            info += vbCrLf
            info += i.Description
            info += vbCrLf
            info += String.Empty.PadLeft(i.Description.Length, "="c)
            info += vbCrLf
            info += [String].Format("  Interface type .......................... : {0}", i.NetworkInterfaceType)
            info += vbCrLf
            info += [String].Format("  Physical Address ........................ : {0}", i.GetPhysicalAddress.ToString)
            info += vbCrLf
            info += vbCrLf

            ' ***** SHOW IP VERSION *****

            Dim versions As String = ""

            If i.Supports(NetworkInterfaceComponent.IPv4) Then
                versions = "IPv4"
            End If

            If i.Supports(NetworkInterfaceComponent.IPv6) Then
                ' The space is added only when both versions are supported, giving "IPv4 IPv6".
                If versions.Length > 0 Then
                    versions += " "
                End If
                versions += "IPv6"
            End If


            info += [String].Format("  IP version .............................. : {0}", versions)
            info += vbCrLf

            ' ***** SHOW UNICAST ADDRESSES *****


            Dim unicasts As UnicastIPAddressInformationCollection = properties.UnicastAddresses

            If unicasts IsNot Nothing Then
                For Each u As UnicastIPAddressInformation In unicasts
                    ' Only IPv4 unicast addresses are listed, matching the filter in
                    ' GetIPsAndMasks.
                    If u.Address.AddressFamily = AddressFamily.InterNetwork Then
                        info += [String].Format("  Unicast Address ......................... : {0}", u.Address)
                        info += vbCrLf
                        info += [String].Format("     Subnet Mask  ......................... : {0}", u.IPv4Mask)
                        info += vbCrLf
                    End If
                Next
            End If
            info += vbCrLf
        Next

        Return info

    End Function

    ''' <summary>
    ''' Plain holder filled by GetIPsAndMasks and read by DetermineLocalIP.
    ''' </summary>
    Class IPandMask
        Public IP As Net.IPAddress
        Public Mask As Net.IPAddress
    End Class

End Class
